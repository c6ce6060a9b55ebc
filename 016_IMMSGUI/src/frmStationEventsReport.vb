' Shows a Crystal Reports station report for whichever controller is assigned through the
' Controller property. Assigning a controller runs LoadReport. LoadReport detaches and disposes
' any earlier report, queries the table or view that matches the controller type, and fills the
' matching typed dataset. It then binds that dataset to a new report, filtered by the controller's
' ID. Report objects stay in fields so that ReleaseReports can dispose them on the next load and
' when the form is disposed. Errors go to the form's exception handler rather than to the caller.
#Region " IMPORTS "

Imports System.Data
Imports System.Data.SqlClient

Imports L337Toolkit
Imports IMSCore.CoreFramework

#End Region

Public Class frmStationEventsReport

#Region " PRIVATE REGION "

    ''' <summary>
    ''' Every Catch block in this form hands its exception here instead of letting it reach the
    ''' caller.
    ''' </summary>
    Private _ExceptionHandler As New UnexpectedExceptionHandler("frmStationEventsReport")

    ' Report Objects and Data sets
    Private WithEvents _Controller As ControllerBase

    ''' <summary>
    ''' Report and typed dataset pairs, one pair per controller family. LoadReport fills only the
    ''' pair for the current controller type, and ReleaseReports disposes the report objects.
    ''' </summary>
    Private _crStationEvents As crStationEvents
    Private _dsStationEvents As dsStationEvents
    Private _dsProcStations As dsProcStations
    Private _crProcStations As crProcStations
    Private _dsICCStations As dsICCStations
    Private _crICCStations As crICCStations
    Private _dsSRCStations As dsSRCStations
    Private _crSRCStations As crSRCStations

#End Region

#Region " PUBLIC REGION "

#Region " METHODS "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Only detaches the report from the viewer. The report object stays in its field until the
    ''' next LoadReport or until the form is disposed.
    ''' </summary>
    Public Sub ClearReport()
        Try
            If Not Me.StationEventsViewer.ReportSource Is Nothing Then
                Me.StationEventsViewer.ReportSource = Nothing
            End If
        Catch ex As Exception
            ' no exception needs to be thrown
            _ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " PROPERTIES "

    Public Property Controller() As IMSCore.CoreFramework.ControllerBase
        Get
            Return _Controller
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.ControllerBase)
            ' Every assignment reloads, even when the same controller is set again. Assigning
            ' Nothing makes LoadReport fail when it reads ControllerType, and that exception goes
            ' to the handler.
            _Controller = Value
            LoadReport()
        End Set
    End Property

#End Region

#End Region

#Region " PRIVATE METHODS "

    ''' <summary>
    ''' Each call rebuilds the report from scratch: clear the viewer, dispose the old reports,
    ''' query, fill, filter, bind.
    ''' </summary>
    Private Sub LoadReport()
        Try
            ' The viewer is detached before ReleaseReports runs, so it never holds a report that
            ' is being disposed.
            If Not (StationEventsViewer.ReportSource Is Nothing) Then
                StationEventsViewer.ReportSource = Nothing
            End If
            ReleaseReports()

            Dim strSQL As String
            Dim rpView As String
            ' The Using block closes the connection even when Fill or report setup throws.
            Using cn As SqlConnection = New SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

                If (cn.State = ConnectionState.Closed) Then
                    cn.Open()
                End If

                ' The first Select picks the source. ACC and ACCDecoder both read StationEvents,
                ' while PROC, ICC and SRC each read their own view.
                Select Case _Controller.ControllerType
                    Case IMSCore.IMMSEnums.ControllerType_e.ACC, IMSCore.IMMSEnums.ControllerType_e.ACCDecoder
                        strSQL = "Select * from StationEvents "
                    Case IMSCore.IMMSEnums.ControllerType_e.PROC
                        strSQL = "Select * from vw_ProcStations "
                    Case IMSCore.IMMSEnums.ControllerType_e.ControllerType_ICC
                        strSQL = "Select * from vw_ICCStations "
                    Case IMSCore.IMMSEnums.ControllerType_e.ControllerType_SRC
                        strSQL = "Select * from vw_SRCStations "
                End Select

                ' The connection is already open, so Fill uses it as found and leaves it open.
                Dim da As New SqlDataAdapter(strSQL, cn)

                Select Case _Controller.ControllerType
                    Case IMSCore.IMMSEnums.ControllerType_e.ACC, IMSCore.IMMSEnums.ControllerType_e.ACCDecoder
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''
                        '''' Report for MCC 4000
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''

                        _dsStationEvents = New dsStationEvents
                        _crStationEvents = New crStationEvents

                        ' With constraints off, Fill can load every row the query returns even if
                        ' some rows break the typed dataset's keys or constraints.
                        _dsStationEvents.EnforceConstraints = False
                        ' The table name routes the rows into the dataset table that the selection
                        ' formula names.
                        da.Fill(_dsStationEvents, "StationEvents")

                        _crStationEvents.SetDataSource(_dsStationEvents)

                        ' The query returns all rows, and Crystal keeps only this controller's
                        ' rows. For a ControllerID of 7 the formula reads
                        ' {StationEvents.ControllerID} = 7.
                        rpView = "{StationEvents.ControllerID} = " & _Controller.ControllerID
                        _crStationEvents.DataDefinition.RecordSelectionFormula = rpView
                        _crStationEvents.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Portrait

                        StationEventsViewer.ReportSource = _crStationEvents

                    Case IMSCore.IMMSEnums.ControllerType_e.PROC

                        ''''''''''''''''''''''''''''''''''''''''''''''''''''
                        '''' Report for Process Controller
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''

                        _dsProcStations = New dsProcStations
                        _crProcStations = New crProcStations

                        _dsProcStations.EnforceConstraints = False
                        da.Fill(_dsProcStations, "vw_ProcStations")

                        _crProcStations.SetDataSource(_dsProcStations)

                        rpView = "{vw_ProcStations.ControllerID} = " & _Controller.ControllerID
                        _crProcStations.DataDefinition.RecordSelectionFormula = rpView
                        _crProcStations.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Portrait

                        StationEventsViewer.ReportSource = _crProcStations

                    Case IMSCore.IMMSEnums.ControllerType_e.ControllerType_ICC

                        ''''''''''''''''''''''''''''''''''''''''''''''''
                        '''' Report for ICC
                        ''''''''''''''''''''''''''''''''''''''''''''''''

                        _dsICCStations = New dsICCStations
                        _crICCStations = New crICCStations

                        _dsICCStations.EnforceConstraints = False
                        da.Fill(_dsICCStations, "vw_ICCStations")

                        _crICCStations.SetDataSource(_dsICCStations)

                        rpView = "{vw_ICCStations.ControllerID} = " & _Controller.ControllerID
                        _crICCStations.DataDefinition.RecordSelectionFormula = rpView
                        _crICCStations.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Portrait

                        StationEventsViewer.ReportSource = _crICCStations

                    Case IMSCore.IMMSEnums.ControllerType_e.ControllerType_SRC

                        ''''''''''''''''''''''''''''''''''''''''''''''''
                        '''' Report for SRC
                        ''''''''''''''''''''''''''''''''''''''''''''''''

                        _dsSRCStations = New dsSRCStations
                        _crSRCStations = New crSRCStations

                        _dsSRCStations.EnforceConstraints = False

                        da.Fill(_dsSRCStations, "vw_SRCStations")

                        _crSRCStations.SetDataSource(_dsSRCStations)

                        rpView = "{vw_SRCStations.ControllerID} = " & _Controller.ControllerID
                        _crSRCStations.DataDefinition.RecordSelectionFormula = rpView
                        ' This case leaves paper orientation at whatever the report object holds.
                        StationEventsViewer.ReportSource = _crSRCStations

                End Select

                ' Runs after whichever case was taken.
                StationEventsViewer.Zoom(100)
                cn.Close()
            End Using

        Catch ex As Exception
            _ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes each report and sets its field to Nothing, so repeated calls do nothing more. The
    ''' datasets remain referenced until LoadReport replaces them.
    ''' </summary>
    Private Sub ReleaseReports()
        If _crStationEvents IsNot Nothing Then _crStationEvents.Dispose() : _crStationEvents = Nothing
        If _crProcStations IsNot Nothing Then _crProcStations.Dispose() : _crProcStations = Nothing
        If _crICCStations IsNot Nothing Then _crICCStations.Dispose() : _crICCStations = Nothing
        If _crSRCStations IsNot Nothing Then _crSRCStations.Dispose() : _crSRCStations = Nothing
    End Sub

    ''' <summary>
    ''' Ties report cleanup to the form's own disposal.
    ''' </summary>
    Private Sub frmStationEventsReport_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ReleaseReports()
    End Sub

#End Region

End Class
