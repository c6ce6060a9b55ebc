Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Threading
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports DraraRen.GlobalUtility
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEvents
Imports IMSCore.IMMSTools
Imports GenericCommManager
Imports AccServerCore.AccCoreFramework
Imports System.Data.OleDb
Imports ControllerEmulation.SharedLib

Partial Public Class ACCComManager
  Implements IACCComServer

#Region "Miscelaneous Members"

  Private currModeAlarmsLogs As structModeAlarms
  Private cStationsActivatedLogs() As structAlarmEventLog
  Private cStationEventLogs() As structStationEventLog
  Private cSystemEventLogs() As structSystemEventLog

#End Region

#Region "Declarations"

  ''' <summary>
  ''' Set to 2 while a controller is being worked on and back to 0 after the site loop.
  ''' </summary>
  Private currentControllerSyncState As Integer


  Private NewCurrentAccFlowTotals As structFlowTotals
  Private NewCurrentAccProgramFlowTotals As structFlowTotals
  Private NewCurrentAccStnFlowTotals As structFlowTotals
  Private NewCurrentAccSSGFlowTotals As structFlowTotals
  Private controllerVersion As structVersion

#End Region

#Region "Private Functions"

  ' Purpose   : Sends the season adjustment read from the mobile
  '             to all controllers of the site
  ' Inputs    : o.DevRef is the site, o.CmdData the season adjust values
  ' Outputs   : Result of the action
  Private Function PerformSeasonalAdjustmentAllControllers(ByVal o As CommAction) As CommActionResult_e
    ' Port is read outside the Try so the Finally block can always disconnect it, including after
    ' an Exit Function.
    Dim Port As PortSettings = o.PortSettings
    Try

      Dim conReadData As SeasonAdjustValues

      Try
        ' Check the criteria
        ' Is device reference nothing?
        If o.DevRef Is Nothing Then
          PerformSeasonalAdjustmentAllControllers = CommActionResult_e.Unsuccessful
          Exit Function
        End If

        ' The basic action info
        Dim conSite As SiteACC = CType(o.DevRef, SiteACC)
        Dim mctrlFound As ControllerBase ' The controller within this site
        Dim iCPtr As Integer
        ' Starts True and is only ever cleared. A failed controller does not stop the loop, and an
        ' empty site or a site with no controller on the ACC network counts as success.
        Dim m_HasNoErrors As Boolean = True

        ' The data to be sent
        conReadData = CType(o.CmdData, SeasonAdjustValues)

        ' Start
        If _connect(Port, False) Then

          UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_556"), conSite.SiteName), CommMSGType_e.Information, conSite, Nothing, False)

          ' Perform the season adjustment on all controllers of the site
          If conSite.SiteControllers.Count > 0 Then
            For iCPtr = 0 To conSite.SiteControllers.Count - 1
              ' v3.0.59 now use mctrlFound instead of conSite.SiteControllers.Item(iCPtr)
              mctrlFound = conSite.SiteControllers.Item(iCPtr)
              ' Controllers not on the ACC network are skipped and have no effect on the result.
              If IsValidSiteForUpload(mctrlFound) Then
                currentControllerSyncState = 2
                UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_552"), GetFormattedControllerName(mctrlFound, False), conReadData.AccSeasonAdjust), CommMSGType_e.Information, conSite, mctrlFound, False)
                ' Work on a controller runs only when CheckControllerAddress returns False. A True
                ' result skips the controller and marks the whole run as failed. ProcessWindowsEvents
                ' runs on both branches.
                If Not CheckControllerAddress(CommActionType_e.ACC_T_GetAccVariableFlowTotals, o, mctrlFound) Then
                  ProcessWindowsEvents()

                  ' The new value is stored on the controller object before the version request
                  ' and the connection, so it stays set even when those later steps fail.
                  mctrlFound.SeasonAdjust = conReadData.AccSeasonAdjust
                  If Not GetControllerVersion(CType(mctrlFound, ACCController), controllerVersion, True, True) Then
                    m_HasNoErrors = False

                  'v4.0.12
                  'ESTABLISH CONNECTION TO ACC CONTROLLER
                  ElseIf EstablishConnection(CType(mctrlFound, ACCController)) Then
                    UpdateGUI(I18n.GetString("SYNC_SEASONA_557"), CommMSGType_e.Success, mctrlFound.Site, mctrlFound, False)
                    PerformModeAlarmCom(CType(mctrlFound, ACCController), Nothing)
                  Else
                    ' v3.0.14
                    UpdateGUI(CommActionType_e.ACC_T_Disconnect, mctrlFound, mctrlFound.Site, mctrlFound, Nothing, "")
                    UpdateGUI(I18n.GetString("SYNC_SEASONA_558"), CommMSGType_e.ErrorMessage, mctrlFound.Site, mctrlFound, False)
                    m_HasNoErrors = False
                  End If
                Else
                  ProcessWindowsEvents()
                  m_HasNoErrors = False

                End If
              End If
            Next
          End If
          currentControllerSyncState = 0
        Else
          m_HasNoErrors = False
        End If


        ' Return the result
        If m_HasNoErrors Then
          PerformSeasonalAdjustmentAllControllers = CommActionResult_e.Successful
        Else
          PerformSeasonalAdjustmentAllControllers = CommActionResult_e.Unsuccessful
        End If
      Catch ex As Exception
        ' The exception is handled here, so the function returns the default enum value and the
        ' sync state is not reset to 0.
        mUnknownExceptionHandler.HandleException(ex, True)
      End Try
    Finally
      ' Attempt disconnect from the port
      ' v4.0.12
      Disconnect(Port)
    End Try

  End Function

  ' v4.0.86
  ' Purpose   : This function will synchronize all controllers of the site
  '             and request for each controller's current status
  ' Inputs    : o.DevRef is the site, port settings
  ' Outputs   : Result of the action
  Private Function PerformSynchronization(ByVal o As CommAction) As CommActionResult_e
    ' Initial values
    Dim Port As PortSettings = o.PortSettings
    Try

      Dim m_HasNoErrors As Boolean = True

      Try
        ' Check the criteria
        ' Is device reference nothing?
        If o.DevRef Is Nothing Then
          ' v4.0.86
          'SYNCHRONIZING ACTIVE STATIONS AND FLAGGED AS ACTIVE STATIONS ONLY WOULD NOT WORK IN ACC
          ' v3.0.25
          PerformSynchronization = CommActionResult_e.Unsuccessful
          Exit Function
        End If


        ' Device reference must be a site
        Dim ConSite As SiteACC = CType(o.DevRef, SiteACC)

        If _connect(Port, False) Then
          UpdateGUI(String.Format(I18n.GetString("SYNC_PERFORM_559"), ConSite.SiteName), CommMSGType_e.Information, ConSite, Nothing, False)
          If ConSite.SiteControllers.Count > 0 Then

            Dim iPtr As Integer ' General purpose integer index variable
            Dim mctrl As ControllerBase

            For iPtr = 0 To ConSite.SiteControllers.Count - 1
              mctrl = ConSite.SiteControllers.Item(iPtr)
              If IsValidSiteForUpload(mctrl) Then
                currentControllerSyncState = 2

                UpdateGUI(String.Format(I18n.GetString("SYNC_PERFORM_559"), GetFormattedControllerName(mctrl, False)), CommMSGType_e.Information, ConSite, mctrl, False)
                If Not CheckControllerAddress(CommActionType_e.ACC_T_GetAccVariableFlowTotals, o, mctrl) Then
                  ProcessWindowsEvents()

                  ' Version is read first; the status is requested only if the version succeeds.
                  ' Either failure raises SyncFailed for that controller and continues with the
                  ' next.
                  If Not GetControllerVersion(CType(mctrl, ACCController), controllerVersion, True, False) Then
                    UpdateGUI(CommActionType_e.ACC_T_SyncFailed, mctrl, mctrl.Site, mctrl, Nothing, "")
                    m_HasNoErrors = False
                  ElseIf Not GetControllerStatus(CType(mctrl, ACCController), True) Then
                    ' Request for status failed
                    UpdateGUI(CommActionType_e.ACC_T_SyncFailed, mctrl, mctrl.Site, mctrl, Nothing, "")
                    m_HasNoErrors = False
                  End If
                Else
                  ProcessWindowsEvents()
                  m_HasNoErrors = False

                End If

              End If
            Next
          End If
          currentControllerSyncState = 0
        Else
          ' Serial port can't connect
          m_HasNoErrors = False
        End If

        ' Return the result
        If m_HasNoErrors Then
          PerformSynchronization = CommActionResult_e.Successful
        Else
          PerformSynchronization = CommActionResult_e.Unsuccessful
        End If
      Catch ex As Exception
        mUnknownExceptionHandler.HandleException(ex, True)

      End Try
    Finally
      ' Attempt disconnect from the port
      ' v4.0.12
      Disconnect(Port)

    End Try

  End Function

  ' Purpose   : Retrieves the mode alarms of all controllers of the site
  ' Inputs    : o.DevRef is the site, port settings
  ' Outputs   : Result of the action
  Private Function RetrieveModeAlarmsAllControllers(ByVal o As CommAction) As CommActionResult_e
    Dim Port As PortSettings = o.PortSettings
    Try

      Dim m_HasNoErrors As Boolean

      Try
        ' Is device reference nothing?
        If o.DevRef Is Nothing Then
          RetrieveModeAlarmsAllControllers = CommActionResult_e.Unsuccessful
          Exit Function
        End If

        ' Device reference must be a site
        Dim ConSite As SiteACC = CType(o.DevRef, SiteACC)
        m_HasNoErrors = True

        If _connect(Port, False) Then
          UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_560"), ConSite.SiteName), CommMSGType_e.Information, ConSite, Nothing, False)
          If ConSite.SiteControllers.Count > 0 Then

            Dim iPtr As Integer
            Dim mctrl As ACCController
            Dim retrievedModeAlarms As ACCModeAlarms

            For iPtr = 0 To ConSite.SiteControllers.Count - 1
              mctrl = CType(ConSite.SiteControllers.Item(iPtr), ACCController)
              If IsValidSiteForUpload(mctrl) Then
                currentControllerSyncState = 2

                ' The incoming action type is requested here, unlike the other site-wide actions,
                ' which request the flow totals action.
                If Not CheckControllerAddress(o.Action, o, mctrl) Then
                  ProcessWindowsEvents()

                  If Not GetControllerVersion(mctrl, controllerVersion, True, True) Then
                    m_HasNoErrors = False
                  Else
                    ' Retrieve the mode alarms and logs
                    If ReadModeAlarmsViaSerialOrTCP(mctrl, currModeAlarmsLogs, cStationsActivatedLogs, cStationEventLogs, cSystemEventLogs, False, False, Nothing, False) Then
                      retrievedModeAlarms = New ACCModeAlarms
                      retrievedModeAlarms = ConvertModeAlarms(currModeAlarmsLogs)
                      retrievedModeAlarms.Controller = mctrl
                      mctrl.ModeAlarms = retrievedModeAlarms
                      ' Raised only after ModeAlarms is assigned, so handlers see the new alarms.
                      RaiseEvent ControllerModeAlarmsRetrieved(Me, mctrl)
                    Else
                      ' Cleared on failure so alarms from an earlier retrieval are not kept for
                      ' this controller.
                      mctrl.ModeAlarms = Nothing
                      m_HasNoErrors = False
                    End If
                  End If
                Else
                  ProcessWindowsEvents()
                  m_HasNoErrors = False
                End If

              End If
            Next
          End If

          ' Return the result
          If m_HasNoErrors Then
            RetrieveModeAlarmsAllControllers = CommActionResult_e.Successful
          Else
            RetrieveModeAlarmsAllControllers = CommActionResult_e.Unsuccessful
          End If
        Else
          ' Serial port can't connect
          RetrieveModeAlarmsAllControllers = CommActionResult_e.Unsuccessful
        End If
      Catch ex As Exception
        mUnknownExceptionHandler.HandleException(ex, True)
      End Try
    Finally
      ' Attempt disconnect from the port
      Disconnect(Port)
    End Try

  End Function

  Private Function RetrieveControllerActiveStations(ByVal o As CommAction, ByRef retrievedCtrlActiveStations As structActiveStations) As Boolean
    Try
      ' Retrieve active stations
      Dim conController As ACCController = CType(o.DevRef, ACCController)
      ' CShort throws if the address is outside the Short range. The handler then leaves the
      ' result False.
      If CommServer.GetActiveStations(CShort(conController.ControllerAddress), retrievedCtrlActiveStations, AccCore.CommErrors.NoError) Then
        RetrieveControllerActiveStations = True
      Else
        RetrieveControllerActiveStations = False
      End If
    Catch ex As Exception
      mUnknownExceptionHandler.HandleException(ex, True)
    End Try
  End Function

  Private Function RecordExists(ByVal con As ACCController, ByVal strDate As DateTime) As Boolean
    Try
      Dim strConn As String
      strConn = ApplicationFeaturesManager.CurrentConnectionString
      Using cn As New SqlConnection(strConn)
        If cn.State <> ConnectionState.Open Then
          cn.Open()
        End If

        Using cm As New SqlCommand

          cm.CommandTimeout = IMMSCommandTimeout

          cm.CommandText = "select count(*) from ACCFlowDetailPoints where controllerid = @ControllerID and ReportDate = @ReportDate"
          cm.Parameters.AddWithValue("@ControllerID", con.ControllerID)
          ' ReportDate is matched as text in the sortable pattern, year-month-day then
          ' hour:minute:second, so the time part of strDate must match to the second.
          cm.Parameters.AddWithValue("@ReportDate", Format(strDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern))
          cm.Connection = cn

          Dim myRecordCount As Object
          myRecordCount = cm.ExecuteScalar
          ' Returns True while fewer than 1441 rows exist for this controller and date, and False
          ' from 1441 rows up; for example 1440 rows gives True and 1441 gives False.
          If CInt(myRecordCount) < 1441 Then
            Return True
          Else
            Return False
          End If
        End Using
      End Using

    Catch ex As Exception
      ' On any exception no value is returned, so the function returns False.
      mUnknownExceptionHandler.HandleException(ex, True)
    End Try

  End Function


  Private Function SyncSettingsSingleController(ByVal o As ACCController, ByVal T As CommAction, Optional ByVal isSyncingAllActiveStations As Boolean = False, _
                                           Optional ByVal FlowTParams As FlowTotalsParameters = Nothing) As Boolean
    Dim cnt As Integer
    Try
      SyncSettingsSingleController = False

      ' The four totals are recreated on every call so that values from the previously synced
      ' controller never carry over.
      NewCurrentAccFlowTotals = New structFlowTotals
      NewCurrentAccProgramFlowTotals = New structFlowTotals
      NewCurrentAccStnFlowTotals = New structFlowTotals
      NewCurrentAccSSGFlowTotals = New structFlowTotals



      UpdateGUI(I18n.GetString("SYNC_RETRIEV_561"), CommMSGType_e.Information, o.Site, o, True)

      ' A True result means this controller is not synced: the manager state is reset and the
      ' method returns False without fetching any flow totals.
      If CheckControllerAddress(T.Action, T, o) Then
        ProcessWindowsEvents()
        SyncSettingsSingleController = False
        Exit Function
      End If

      ProcessWindowsEvents()


      ' Sync and alarm-and-status commands take the fixed path below. Other commands use the
      ' categories in FlowTParams, or fetch controller totals only when FlowTParams is Nothing.
      If ActiveCommand.IsForSync = True Or ActiveCommand.IsForAlarmAndStatus Then

        ' v4.0.63 begin
        ' Porting from ACC2
        ' Check if this command is for alarm and status
        If ActiveCommand.Action = CommActionType_e.AccGetAlarmAndStatus Then
          ' Check if the flow totals at alarm sync is activated
          If o.Site.System.GetFlowTotalsAtAlarmSync Then
            ' Start sync flow
            SYNC_FLOWTOT(o, isSyncingAllActiveStations)
            ' Check if sync was cancelled
            If ComCancelled Then
              ' Cancellation is checked before the comm error, so a cancelled run returns False
              ' even if no error was recorded.
              SyncSettingsSingleController = False
              Exit Function
            End If

            If Not CommErrorOccurred() Then
              ' Sync program flows
              SyncProgramFlowTotals(o)
              ' Check if sync was cancelled
              If ComCancelled Then
                SyncSettingsSingleController = False
                Exit Function
              End If

              If Not CommErrorOccurred() Then
                ' Sync station group flows
                SyncStationGroupFlowTotals(o)
                ' Check if sync was cancelled
                If ComCancelled Then
                  SyncSettingsSingleController = False
                  Exit Function
                End If

                If Not CommErrorOccurred() Then
                  SyncSSGFlowTotals(o)
                  ' Check if sync was cancelled
                  If ComCancelled Then
                    SyncSettingsSingleController = False
                    Exit Function
                  End If

                  If CommErrorOccurred() Then
                    ' Abort
                    SyncSettingsSingleController = False
                    Exit Function
                  End If
                Else
                  ' Abort
                  SyncSettingsSingleController = False
                  Exit Function
                End If
              Else
                ' Abort
                SyncSettingsSingleController = False
                Exit Function
              End If
            Else
              ' Abort
              SyncSettingsSingleController = False
              Exit Function
            End If
          Else
            ' v3.0.62
            ' Flow totals at alarm sync not activated: sync controller flow only
            SYNC_FLOWTOT(o, isSyncingAllActiveStations)
            ' Check if sync was cancelled
            If ComCancelled Then
              SyncSettingsSingleController = False
              Exit Function
            End If

            If CommErrorOccurred() Then
              ' Abort
              SyncSettingsSingleController = False
              Exit Function
            End If
          End If
        Else
          ' Sync flow
          SYNC_FLOWTOT(o, isSyncingAllActiveStations)
          ' Check if sync was cancelled
          If ComCancelled Then
            SyncSettingsSingleController = False
            Exit Function
          End If

          If CommErrorOccurred() Then
            ' Abort
            SyncSettingsSingleController = False
            Exit Function
          End If

          ' Sync program flows
          SyncProgramFlowTotals(o)
          ' Check if sync was cancelled
          If ComCancelled Then
            SyncSettingsSingleController = False
            Exit Function
          End If

          If CommErrorOccurred() Then
            ' Abort
            SyncSettingsSingleController = False
            Exit Function
          End If

          ' Sync station group flows
          SyncStationGroupFlowTotals(o)
          ' Check if sync was cancelled
          If ComCancelled Then
            SyncSettingsSingleController = False
            Exit Function
          End If

          If CommErrorOccurred() Then
            ' Abort
            SyncSettingsSingleController = False
            Exit Function
          End If

          SyncSSGFlowTotals(o)
          ' Check if sync was cancelled
          If ComCancelled Then
            SyncSettingsSingleController = False
            Exit Function
          End If

          If CommErrorOccurred() Then
            ' Abort
            SyncSettingsSingleController = False
            Exit Function
          End If
        End If
        ' v4.0.63 end

      Else
        If Not FlowTParams Is Nothing Then
          If FlowTParams.Categories.ForController Then
            ' Sync flow
            SYNC_FLOWTOT(o, isSyncingAllActiveStations)
            ' Check if sync was cancelled
            If ComCancelled Then
              SyncSettingsSingleController = False
              Exit Function
            End If

            If CommErrorOccurred() Then
              ' Abort
              SyncSettingsSingleController = False
              Exit Function
            End If
          End If

          If FlowTParams.Categories.ForProgram Then
            SyncProgramFlowTotals(o)
            ' Check if sync was cancelled
            If ComCancelled Then
              SyncSettingsSingleController = False
              Exit Function
            End If

            If CommErrorOccurred() Then
              ' Abort
              SyncSettingsSingleController = False
              Exit Function
            End If
          End If


          If FlowTParams.Categories.ForStation Then
            SyncStationGroupFlowTotals(o)
            ' Check if sync was cancelled
            If ComCancelled Then
              SyncSettingsSingleController = False
              Exit Function
            End If

            If CommErrorOccurred() Then
              ' Abort
              SyncSettingsSingleController = False
              Exit Function
            End If
          End If

          If FlowTParams.Categories.ForSSG Then
            SyncSSGFlowTotals(o)
            ' Check if sync was cancelled
            If ComCancelled Then
              SyncSettingsSingleController = False
              Exit Function
            End If

            If CommErrorOccurred() Then
              ' Abort
              SyncSettingsSingleController = False
              Exit Function
            End If
          End If
        Else
          ' Sync flow
          SYNC_FLOWTOT(o, isSyncingAllActiveStations)
          ' Check if sync was cancelled
          If ComCancelled Then
            SyncSettingsSingleController = False
            Exit Function
          End If

          If CommErrorOccurred() Then
            ' Abort
            SyncSettingsSingleController = False
            Exit Function
          End If
        End If


      End If

      ' The manager state is reset again after the last flow step, before reporting success.
      ProcessWindowsEvents()

      SyncSettingsSingleController = True


    Catch ex As Exception
      ' cnt is never assigned in this method, so this resets the sync state to 0.
      currentControllerSyncState = cnt
      mUnknownExceptionHandler.HandleException(ex, True)
      SyncSettingsSingleController = False
    End Try
  End Function


  Private Sub SyncSSGFlowTotals(ByVal o As ACCController)

    Try

      ' Totals are stored only when the retrieve succeeds and LastComStatusSnapshot is set.
      ' Otherwise the fetched values are not written to the controller.
      If CustomerFlowData(o, NewCurrentAccSSGFlowTotals) Then
        UpdateGUI(I18n.GetString("SYNC_GETFLOW_562"), CommMSGType_e.Success, Nothing, Nothing, False)

        ' The date and time request runs before the timestamps are set, but the stamps below come
        ' from the local clock.
        ResetTimeoutCounter(o)
        If Not o.LastComStatusSnapshot Is Nothing Then

          ' ALWAYS SET THE FLOW TOTAL DATE AND TIME TO THE SAME VALUE AS THE COMM OBJECT
          '---------------------------------------------------------------
          ' Use the current date
          NewCurrentAccSSGFlowTotals.CommDate = Now.Date
          ' Set the current time
          NewCurrentAccSSGFlowTotals.CommTime = Now
          o.SSGLevelFlowTotals = NewCurrentAccSSGFlowTotals

        End If
      Else
        UpdateGUI(I18n.GetString("SYNC_GETFLOW_563"), CommMSGType_e.ErrorMessage, Nothing, Nothing, False)
        ' On a failed retrieve the connection is dropped, and the caller then checks
        ' CommErrorOccurred before going on to the next step.
        SetTimeoutToFailure(o)
      End If
    Catch ex As Exception
      mUnknownExceptionHandler.HandleException(ex, True)
    End Try
  End Sub


  Private Sub SyncStationGroupFlowTotals(ByVal o As ACCController)

    Dim x1 As New structFlowTotals


    Try

      ' This clears the station flow summary before the retrieve, so a failed retrieve leaves it
      ' empty. LastComStatusSnapshot must already be set here, because the Nothing check comes
      ' only after the retrieve.
      o.LastComStatusSnapshot.LastFlowSummaryStations = x1

      If FieldTechnicianFlowData(o, NewCurrentAccStnFlowTotals) Then
        UpdateGUI(I18n.GetString("SYNC_GETFLOW_564"), CommMSGType_e.Success, Nothing, Nothing, False)

        ResetTimeoutCounter(o)
        If Not o.LastComStatusSnapshot Is Nothing Then

          ' ALWAYS SET THE FLOW TOTAL DATE AND TIME TO THE SAME VALUE AS THE COMM OBJECT
          '---------------------------------------------------------------
          ' Use the current date
          NewCurrentAccStnFlowTotals.CommDate = Now.Date
          ' Set the current time
          NewCurrentAccStnFlowTotals.CommTime = Now
          o.StationLevelFlowTotals = NewCurrentAccStnFlowTotals
        End If
      Else
        UpdateGUI(I18n.GetString("SYNC_GETFLOW_565"), CommMSGType_e.ErrorMessage, Nothing, Nothing, False)
        SetTimeoutToFailure(o)
      End If
    Catch ex As Exception
      mUnknownExceptionHandler.HandleException(ex, True)
    End Try

  End Sub


  Private Sub SyncProgramFlowTotals(ByVal o As ACCController)

    Try
      Dim tempProgram As ACCProgram

      If StoreFlowData(o, NewCurrentAccProgramFlowTotals) Then
        UpdateGUI(I18n.GetString("SYNC_GETFLOW_566"), CommMSGType_e.Success, Nothing, Nothing, False)

        ResetTimeoutCounter(o)
        If Not o.LastComStatusSnapshot Is Nothing Then

          ' ALWAYS SET THE FLOW TOTAL DATE AND TIME TO THE SAME VALUE AS THE COMM OBJECT
          '---------------------------------------------------------------
          ' Update the specific timestamp variables here
          ' Use the current date
          For Each tempProgram In o.ProgramsList
            ' Every program gets a new FlowSummary, so values from an earlier sync are replaced,
            ' not merged.
            tempProgram.FlowSummary = New FlowSummary
            ' ProgramIndex is one-based and the totals are indexed from zero, so ProgramIndex 1
            ' reads slot 0 and ProgramIndex 3 reads slot 2.
            tempProgram.FlowSummary.InitFlowValues(NewCurrentAccProgramFlowTotals, tempProgram.ProgramIndex - 1)
            tempProgram.FlowSummary.CommDate = Now.Date
            ' Set the current time
            tempProgram.FlowSummary.CommTime = Now
          Next
          ' The data status is marked partly available only after every program's flow summary has
          ' been filled.
          o.Site.System.DataStatus = DataStatus_e.PartAvailable
        End If
      Else
        UpdateGUI(I18n.GetString("SYNC_GETFLOW_567"), CommMSGType_e.ErrorMessage, Nothing, Nothing, False)   ' Comm Error!
        SetTimeoutToFailure(o)
      End If
    Catch ex As Exception
      mUnknownExceptionHandler.HandleException(ex, True)
    End Try
  End Sub

#End Region


End Class
