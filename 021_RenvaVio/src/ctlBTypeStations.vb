Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' User control that shows the station list of one BController in a grid.
''' </summary>
Public Class ctlBTypeStations

#Region " GLOBALS "
    'Create an instance of the Global Exception Handler
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlBTypeStations")
#End Region

#Region " BASE CLASS COMPONENTS "

    Private Sub Init()
        Try
            'Initialize components if there are any
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region " GLOBAL VARIABLE DECLARATION "
    Private mBController As BController
#End Region
    Public Property Controller() As BController
        Get
            Return mBController
        End Get
        Set(ByVal Value As BController)
            mBController = Value
            ' The grid is rebound on every assignment, even when the same controller is assigned
            ' again.
            RefreshStationView()
        End Set
    End Property
#Region "Refresh Data Injector Info: Start"
    Private Sub RefreshStationView()
        Try
            ' Assigning Nothing clears the grid.
            If mBController Is Nothing Then
                grdStations.DataSource = Nothing
                Exit Sub
            End If
            grdStations.DataSource = mBController.StationList
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " CONSTRUCTOR / DECONSTRUCTOR "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Init()

    End Sub

#End Region

End Class
