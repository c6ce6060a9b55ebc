' Holds the settings for one controller verification run: the chosen controllers, a start and end
' date, a report type and an AnalysisManager for the system. The constructor builds the manager
' from the system and copies only the ControllerBase items from the supplied collection. By
' default the report type is System_e and both dates are the moment of construction.
Imports System
Imports IMSCore.CoreFramework

Public Class VerificationManager
    Private handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSTools")
    Private _selectedControllers As New List(Of ControllerBase)
    Private _analysisMGR As AnalysisManager
    Private _startDate As DateTime = Now()
    Private _endDate As DateTime = Now()
    Private _reportType As IMMSTools.VerificationReportType_e = IMMSTools.VerificationReportType_e.System_e

    Public Property ReportType() As IMMSTools.VerificationReportType_e
        Get
            Return _reportType
        End Get
        Set(ByVal value As IMMSTools.VerificationReportType_e)
            _reportType = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's list object itself, so later changes the caller makes to that
    ''' list appear here too.
    ''' </summary>
    Public Property SelectedControllers() As List(Of ControllerBase)
        Get
            Return _selectedControllers
        End Get
        Set(ByVal value As List(Of ControllerBase))
            _selectedControllers = value
        End Set
    End Property

    Public Property StartDate() As DateTime
        Get
            Return _startDate
        End Get
        Set(ByVal value As DateTime)
            _startDate = value
        End Set
    End Property

    Public Property EndDate() As DateTime
        Get
            Return _endDate
        End Get
        Set(ByVal value As DateTime)
            _endDate = value
        End Set
    End Property

    Public Property AnalysisMGR() As AnalysisManager
        Get
            Return _analysisMGR
        End Get
        Set(ByVal value As AnalysisManager)
            _analysisMGR = value
        End Set
    End Property

    ''' <summary>
    ''' The AnalysisManager is created outside the Try, so a failure there reaches the caller. In
    ''' the loop, items that are not ControllerBase are skipped. An exception in the loop, such as a
    ''' Nothing collection, is swallowed, and any controllers already added stay in the list.
    ''' </summary>
    Public Sub New(ByVal sys As IMMSSystem, ByVal ictlrs As ICollection)
        _analysisMGR = New AnalysisManager(sys, Nothing)

        Try
            Dim ctlr As Object
            For Each ctlr In ictlrs
                If TypeOf (ctlr) Is ControllerBase Then
                    Me.SelectedControllers.Add(CType(ctlr, ControllerBase))
                End If
            Next ctlr
        Catch ex As Exception
        End Try
    End Sub

End Class
