' Form that holds a summary DataSet and a server path supplied by its caller; any exception raised
' during its Load event goes to the form's named exception handler.
Option Compare Text

Imports L337Toolkit

Public Class frmIrrigationSummaryReport

    Private _exceptionhandler As New UnexpectedExceptionHandler("frmIrrigationSummaryReport")
    ''' <summary>
    ''' Starts as an empty DataSet rather than Nothing, so SummaryDataset returns a usable object
    ''' until a caller assigns another one.
    ''' </summary>
    Private _summaryDataset As DataSet = New DataSet

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Properties"

    Public Property ServerPath() As String
    Public Property SummaryDataset() As DataSet
        Get
            Return _summaryDataset
        End Get
        Set(ByVal value As DataSet)
            _summaryDataset = value
        End Set
    End Property

#End Region

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            _exceptionhandler.HandleException(ex, True)
        End Try
    End Sub

End Class
