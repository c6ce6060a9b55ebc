' Reads alarms, flow and active-station status from an ACC controller, and runs manual commands on
' it: custom manuals, single-station starts, program runs and stop irrigation. Each Execute method
' opens the link, checks the controller address and reads the controller version into the shared
' _accRevision before it sends its CommServer command. After a successful command it calls
' PerformModeAlarmCom to refresh status, and it always disconnects in its Finally block.
' ReadModeAlarmsViaSerialOrTCP fills the shared log arrays and _LastCheckedCurrentFlow, then
' writes mode alarms, current flow and the active-station list onto the controller.
#Region " Imports "

Imports System.Threading

Imports AccServerCore
Imports AccServerCore.AccCoreFramework

Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.shdRef

Imports DraraRen
Imports DraraRen.EnumsAndTypes

Imports IMSCore.CoreFramework
Imports IMSCore.IMMSDBAccess
Imports IMSCore.IMMSTools
Imports IMSCore.IMMSMessaging

Imports L337Toolkit

Imports System.IO.Ports
Imports System.Text
Imports ETCalc.ETCalcManager

#End Region

Partial Public Class ACCComManager
    Implements IACCComServer

#Region " Members "

    ''' <summary>
    ''' Station event logs from the latest status read. They are reset to Nothing on every read and
    ''' refilled only on alarm-and-status or sync commands.
    ''' </summary>
    Private _CurrentStationEventLogs() As AccServerCore.AccCoreFramework.structStationEventLog
    ''' <summary>
    ''' System event logs from the latest status read. They follow the same reset and refill rule as
    ''' the station logs.
    ''' </summary>
    Private _CurrentSystemEventLogs() As AccServerCore.AccCoreFramework.structSystemEventLog
    ''' <summary>
    ''' Total flow from the latest active-station read, in the controller's raw unit. It is
    ''' converted only for the GUI message.
    ''' </summary>
    Private _LastCheckedCurrentFlow As Single
    ''' <summary>
    ''' Controller version written by GetControllerVersion in each manual-command method before any
    ''' command is sent.
    ''' </summary>
    Private _accRevision As AccServerCore.AccCoreFramework.structVersion

#End Region


    ''' <summary>
    ''' Returns True only when three things succeed: the active-station read, the log read, and,
    ''' where a flow meter is configured, the flow settings sync. cma receives the raw mode alarms
    ''' and alarmL the alarm log. An exception goes to the handler, and the function then ends
    ''' without a Return, giving the Boolean default False.
    ''' </summary>
    Private Function ReadModeAlarmsViaSerialOrTCP(ByVal controller As IMSCore.CoreFramework.ACCController, _
                                                  ByRef cma As AccServerCore.AccCoreFramework.structModeAlarms, _
                                                  ByRef alarmL() As AccServerCore.AccCoreFramework.structAlarmEventLog, _
                                                  ByRef stationL() As AccServerCore.AccCoreFramework.structStationEventLog, _
                                                  ByRef systemL() As AccServerCore.AccCoreFramework.structSystemEventLog, _
                                                  ByVal syncStationData As Boolean, _
                                                  Optional ByVal syncAlarms As Boolean = False, _
                                                  Optional ByVal flowTotalsSettings As FlowTotalsParameters = Nothing, _
                                                  Optional ByVal getVersion As Boolean = False) As Boolean

        ' Every early Return False below leaves the shared logs and controller data as far as they
        ' had been updated at that point.
        Try

            ' Stays False unless RetrieveControllerActiveStations succeeds, so a failed
            ' active-station read fails the whole call.
            Dim m_oResult As Boolean

            ' Starts True so that a controller without a flow meter, or with meter type NONE, does
            ' not fail the result.
            Dim difSuccess As Boolean = True
            Dim syncAlarmsWasOk As Boolean = True

            ' This CommAction carries the controller and its site port settings. It is reused for
            ' flow detail retrieval, the settings sync and the active-station read.
            Dim oCommAction = New CommAction
            oCommAction.DevRef = controller
            oCommAction.PortSettings = GetACCSitePortSettings(controller)

            'Set the action
            oCommAction.Action = CommActionType_e.COMM_ACTION_READ_MODE_ALARMS

            'Connect to device
            'ONLY IF COM Port
            If (oCommAction.PortSettings.ConnectionType <> GlobalUtility.CommConnectionType.TCPIP) And (oCommAction.PortSettings.ConnectionType <> GlobalUtility.CommConnectionType.UDP) Then
                ' Serial path: an already open COM port is reused. The port is only opened when
                ' closed, and a failed open ends the call with False.
                If Not AccCommServer.ComPortRef.IsOpen Then
                    If Not _connect(oCommAction.PortSettings, False) Then
                        Return False
                    End If
                End If
            Else
                ' TCP/UDP path: the code waits 1500 ms before and after connectTCP and does not
                ' test a result. A link that did not come up is only caught by the later
                ' CommErrorOccurred check and the reads.
                If Not AccCommServer.IsTCPConnected Then
                    delay_ms(1500)
                    AccCommServer.connectTCP(oCommAction.PortSettings.IpPort, oCommAction.PortSettings.IpAddress)
                    delay_ms(1500)
                End If
            End If

            'Get revision on first sync IF NEEDED
            Dim revision As AccServerCore.AccCoreFramework.structVersion
            ' The version read is kept in a local that nothing uses afterwards. Only its success
            ' matters: a failure stops the call before any log is read.
            If getVersion Then
                'Some ACC syncs DO NOT reinitialize this data; go and get again for this one
                If Not GetControllerVersion(controller, revision, True, True) Then
                    'NOT OK !!! Stop the SYNC
                    Return False
                End If
            End If

            'Should power check be performed?
            If CommErrorOccurred() Then

                'Power is not ok
                Return False

            End If

            ' Copies the programmed shutdown days from _EventModeGlobals onto the controller
            ' before the logs are read.
            controller.ProgrammableOffDays = _EventModeGlobals.ProgrammedShutdownDays

            ' Clears the outputs so that a failing read cannot leave data from an earlier call
            ' behind.
            alarmL = Nothing
            _CurrentStationEventLogs = Nothing
            _CurrentSystemEventLogs = Nothing
            _CurrentSystemEventLogs = Nothing

            'Get mode alarms
            '==================================================================================================

            'Syncing the alarms if enabled
            If ActiveCommand.IsForAlarmAndStatus Or ActiveCommand.IsForSync Then
                ' For alarm-and-status or sync commands, the alarm, station and system logs are
                ' read together and then processed. Their success decides syncAlarmsWasOk.
                syncAlarmsWasOk = ReadSystemLogsFromAccController(controller, alarmL, _CurrentStationEventLogs, _CurrentSystemEventLogs)
                ProcessEvents(controller, alarmL, _CurrentStationEventLogs, _CurrentSystemEventLogs)
            Else
                ' For any other command only the alarm log is read and processed. The station and
                ' system arrays stay Nothing.
                syncAlarmsWasOk = ReadAlarmLogFromAccController(controller, alarmL)
                ProcessAlarmEventLog(controller, alarmL)
            End If

            'Change the water flow unit for display in description box
            Dim conv As Single = 1
            Dim FlowUnitStr As String
            ' Chooses the factor that converts the raw flow for display. For example, a raw 10
            ' shows as 10 for GPM, 37.85 for LPM and about 2.27 for cubic metres. Any other unit
            ' keeps conv at 1.
            Select Case controller.Site.System.WaterFlowUnit

                Case ControllerEmulation.FlowUnit_e.GPM
                    FlowUnitStr = I18n.GetString("FRMD_GPM_333")
                Case ControllerEmulation.FlowUnit_e.LPM
                    ' 3.785 litres per US gallon, so GPM becomes litres per minute.
                    conv = 3.785F
                    FlowUnitStr = I18n.GetString("MDLD_LPM_382")
                Case ControllerEmulation.FlowUnit_e.CubicMeters
                    ' 3.785 L × 60 min / 1000 gives 0.2271, which turns gallons per minute into
                    ' cubic metres per hour.
                    conv = 0.2271247F
                    FlowUnitStr = UNITS_M3PH

            End Select

            'Sync Flow components only for flow sync
            If ComCancelled Then
                ' A cancel is honoured after the logs are read but before any flow work. The
                ' result is False even though the logs were already processed.
                Return False
            End If

            If CommErrorOccurred() Then
                Return False
            End If

            'The Object should NOT be nothing if we have a flow meter
            If controller.FlowMeter IsNot Nothing Then

                ' For these five actions, missing daily flow detail is backfilled. A mode-alarm
                ' read does this only when the site's GetFlowTotalsAtAlarmSync is set; the other
                ' four do it whenever a meter type is set. Any other action skips the backfill but
                ' still reaches the settings sync below.
                Select Case ActiveCommand.Action

                    Case _
                        CommActionType_e.COMM_ACTION_GET_FLOW, _
                        CommActionType_e.COMM_ACTION_START_IRRIGATION_FOR_X_HRS_XX_MINS, _
                        CommActionType_e.COMM_ACTION_INFINITY_STATION_START, _
                        CommActionType_e.COMM_ACTION_READ_FLOW_TOTALS_FROM_ACC_ONLY, _
                        CommActionType_e.COMM_ACTION_READ_MODE_ALARMS

                        If ActiveCommand.Action = CommActionType_e.COMM_ACTION_READ_MODE_ALARMS Then
                            If controller.Site.System.GetFlowTotalsAtAlarmSync Then
                                If controller.FlowMeter.FlowMeterType <> IMSCore.IMMSEnums.FlowMeterType_e.NONE Then
                                    ' Walks from ACCFlowDetailDays days ago up to yesterday,
                                    ' oldest first; with 3 it visits today-3, today-2 and today-1.
                                    ' Today is never included, and a value below 1 runs no
                                    ' iteration.
                                    For i As Integer = ApplicationFeaturesManager.ACCFlowDetailDays To 1 Step -1
                                        Dim missingReadDt As Date = Now.Date.AddDays(-i)
                                        ' Detail for a day is requested only when RecordExists
                                        ' returns True for that date.
                                        If RecordExists(controller, missingReadDt) Then
                                            Dim flow4850 As ControllerEmulation.SharedLib.ACCFlowDataPoints = RetrieveFlowDetailForDay(oCommAction, controller, missingReadDt)
                                        End If
                                    Next i
                                End If
                            End If
                        Else
                            ' Same backfill as above, for the non-mode-alarm actions, without the
                            ' site setting.
                            If controller.FlowMeter.FlowMeterType <> IMSCore.IMMSEnums.FlowMeterType_e.NONE Then
                                For i As Integer = ApplicationFeaturesManager.ACCFlowDetailDays To 1 Step -1
                                    Dim missingReadDt As Date = Now.Date.AddDays(-i)
                                    If RecordExists(controller, missingReadDt) Then
                                        Dim flow4850 As ControllerEmulation.SharedLib.ACCFlowDataPoints = RetrieveFlowDetailForDay(oCommAction, controller, missingReadDt)
                                    End If
                                Next i
                            End If
                        End If

                End Select

                ' The settings sync runs only for a real meter type. Its result is the only source
                ' of a flow-related failure.
                If controller.FlowMeter.FlowMeterType <> IMSCore.IMMSEnums.FlowMeterType_e.NONE Then
                    difSuccess = SyncSettingsSingleController(controller, oCommAction, syncAlarms, flowTotalsSettings)
                End If

            End If

            'Get active stations (only for supported operations)
            Dim cActiveStations As AccServerCore.AccCoreFramework.structActiveStations
            ' Runs whether or not the earlier steps succeeded. It supplies the mode alarms, the
            ' current total flow and the active-station list.
            Dim successAS As Boolean = RetrieveControllerActiveStations(CType(oCommAction, CommAction), cActiveStations)

            If successAS Then

                Dim ctrlModeAlarms As New ACCModeAlarms

                m_oResult = True

                cma = cActiveStations.ModeAlarm

                ' The converted alarms are linked back to the controller and stored before the
                ' event fires, so handlers of ControllerModeAlarmsRetrieved see them on the
                ' controller.
                ctrlModeAlarms = ConvertModeAlarms(cma)

                'Save alarms to controller
                ctrlModeAlarms.Controller = controller

                controller.ModeAlarms = ctrlModeAlarms

                'Call the mode alarm...
                RaiseEvent ControllerModeAlarmsRetrieved(Me, controller)

                ' The snapshot keeps the raw value as a string, while the GUI line below shows it
                ' multiplied by conv.
                _LastCheckedCurrentFlow = cActiveStations.CurrentTotalFlow

                'Sync Active Stations to Software
                controller.LastComStatusSnapshot.LastCheckedCurrentFlow = CStr(_LastCheckedCurrentFlow)

                ' "N" uses the thread culture's separators; for example, 1234.5 GPM shown as LPM
                ' is 4672.5825, displayed as "4,672.58" under en-US.
                Dim culture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

                UpdateGUI("ACTUAL FLOW = " & CStr((_LastCheckedCurrentFlow * conv).ToString("N", culture)), CommMSGType_e.COMM_TYPE_DEBUG, controller.Site, controller, True)

            End If


            ' The list is cleared on every call, so a failed active-station read leaves it empty
            ' rather than stale.
            controller.LastComStatusSnapshot.ActiveList.Clear()

            If cActiveStations.ActiveStations IsNot Nothing Then
                ' Each entry becomes a station number with a zero-padded name; 7 gives "007", and
                ' 1234 stays "1234". An entry that fails conversion is skipped, and the loop
                ' carries on.
                For i As Int32 = 0 To cActiveStations.ActiveStations.Length - 1

                    Try
                        Dim StationNbr As Integer = CType(cActiveStations.ActiveStations(i), Integer)

                        Dim asSSGItem As New ActiveStationSSGItem
                        asSSGItem.Name = I18n.GetString("FRMA_STATION_871") & " " & Format(StationNbr, "000")
                        asSSGItem.Number = StationNbr
                        controller.LastComStatusSnapshot.ActiveList.Add(asSSGItem)
                    Catch ex As Exception
                    End Try

                Next
            End If

            'Get the station size
            controller.TrueStationSize = CType(_EventModeGlobals.NumberOfStations, String)


            ' Any one failed flag fails the call. Mode alarms, flow and the active list may
            ' already have been written by then. The error message depends on whether the command
            ' is for alarm and status.
            If Not m_oResult Or Not syncAlarmsWasOk Or Not difSuccess Then

                If ActiveCommand.IsForAlarmAndStatus Then
                    'SYNCUI
                    UpdateGUI(I18n.GetString("SYNC_RETRIEV_783"), CommMSGType_e.COMM_TYPE_ERROR, controller.Site, controller, False)
                Else
                    'SYNCUI
                    UpdateGUI(I18n.GetString("SYNC_RETRIEV_784"), CommMSGType_e.COMM_TYPE_ERROR, controller.Site, controller, False)
                End If

                Return False
            End If

            'SYNCUI
            If ActiveCommand.IsForAlarmAndStatus Then
                ' Success message. Like the error message above, its text depends on the command
                ' type.
                UpdateGUI(I18n.GetString("SYNC_RETRIEV_785"), CommMSGType_e.COMM_TYPE_DEBUG, controller.Site, controller, False)
            Else
                UpdateGUI(I18n.GetString("SYNC_RETRIEV_786"), CommMSGType_e.COMM_TYPE_DEBUG, controller.Site, controller, False)
            End If

            ' Reached only when the active stations, the logs and the flow settings sync all
            ' succeeded.
            Return True
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Runs a custom manual whose CustomManual object is in oCommand.DevRef. It connects first,
    ''' then runs the address check, the version read and IsCustomManualValid. With onlyConnect True
    ''' it sends CustomManualStart; with False it sends nothing and only reports and refreshes. It
    ''' returns OK_HAS_SYNCED_FLOW_TOTALS only when PerformModeAlarmCom succeeds.
    ''' </summary>
    Private Function ExecuteETCommander(ByVal oCommand As CommAction, Optional ByVal onlyConnect As Boolean = False) As CommActionResult_e

        Dim PortSettings As mdlDeclarations.PortSettings = oCommand.PortSettings

        Try

            'Get the controller ref
            If oCommand Is Nothing Then
                Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
            End If
            ' If DevRef is not a CustomManual, the cast throws. The exception goes to the handler,
            ' and Finally still disconnects.
            Dim controller As ACCController = ((CType(oCommand.DevRef, CustomManual)).Controller)

            Dim CustomManual As CustomManual = CType(oCommand.DevRef, CustomManual)

            'Update the status box
            UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_788"), GetFormattedControllerName(CustomManual.Controller, False), CustomManual.LocalID), CommMSGType_e.COMM_TYPE_INFO, controller.Site, controller, False)

            ' Here the link is opened before CheckControllerAddress. The station and program starts call
            ' CheckControllerAddress before connecting.
            If _connect(PortSettings, False) Then

                'Requested command error, sending stop irrigation command
                If CheckControllerAddress(oCommand.Action, oCommand, controller) Then
                    ' A True result from CheckControllerAddress aborts the command with an error
                    ' after pending window events are processed.
                    ProcessWindowsEvents()
                    Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
                End If

                ProcessWindowsEvents()
                ' The version is read into the shared _accRevision; a failure aborts before
                ' anything is sent to the controller.
                If Not GetControllerVersion(controller, _accRevision, True, True) Then
                    Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
                End If


                'Now process the custom manual
                If IsCustomManualValid(CType(oCommand.DevRef, CustomManual)) Then

                    'Controller requested is supported for the custom manual,

                    'Update the status box
                    UpdateGUI(String.Format(I18n.GetString("SYNC_0CUSTOM_789"), GetFormattedControllerName(CustomManual.Controller, False), CustomManual.LocalID), CommMSGType_e.COMM_TYPE_DEBUG, Nothing, Nothing, False)

                    ' Only this branch sends a command to the controller; the Else branch below
                    ' goes straight to the status refresh.
                    If onlyConnect Then

                        'Execute the action
                        UpdateGUI(I18n.GetString("SYNC_SENDING_790"), CommMSGType_e.COMM_TYPE_WARNING, controller.Site, controller, False)

                        ProcessWindowsEvents()

                        ' The address is converted to Short and LocalID to Byte. A LocalID above
                        ' 255 throws an OverflowException, which the Catch block handles.
                        If CommServer.CustomManualStart(CType(controller.ControllerAddress, Short), CType(CustomManual.LocalID, Byte), 1, Nothing) Then

                            'SYNCUI
                            UpdateGUI(String.Format(I18n.GetString("SYNC_0CUSTOM_791"), GetFormattedControllerName(CustomManual.Controller, False), CustomManual.LocalID), CommMSGType_e.COMM_TYPE_DEBUG, Nothing, Nothing, False)

                            ' The status refresh decides the result even though the start command
                            ' was accepted.
                            If PerformModeAlarmCom(controller, Nothing) Then
                                Return CommActionResult_e.COMM_ACTION_RESULT_OK_HAS_SYNCED_FLOW_TOTALS
                            Else
                                Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
                            End If

                        End If

                        ' The start command was rejected: the action-specific GUI update is
                        ' followed by an error message, and the call returns an error.
                        UpdateGUI(CommActionType_e.COMM_ACTION_CUSTOM_MANUAL_START, controller, controller.Site, controller, Nothing, "")
                        UpdateGUI(String.Format(I18n.GetString("SYNC_0CUSTOM_792"), GetFormattedControllerName(CustomManual.Controller, False), CustomManual.LocalID), CommMSGType_e.COMM_TYPE_ERROR, Nothing, Nothing, False)
                        Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
                    Else

                        ' No command is sent here; the success message and refresh follow whatever
                        ' the controller is already doing.
                        UpdateGUI(String.Format(I18n.GetString("SYNC_0CUSTOM_791"), GetFormattedControllerName(CustomManual.Controller, False), CustomManual.LocalID), CommMSGType_e.COMM_TYPE_DEBUG, Nothing, Nothing, False)

                        If PerformModeAlarmCom(controller, Nothing) Then
                            Return CommActionResult_e.COMM_ACTION_RESULT_OK_HAS_SYNCED_FLOW_TOTALS

                        Else
                            Return CommActionResult_e.COMM_ACTION_RESULT_ERROR

                        End If
                    End If

                Else

                    'Controller requested is NOT supported for the custom manual
                    UpdateGUI(CommActionType_e.COMM_ACTION_CUSTOM_MANUAL, controller, controller.Site, controller, Nothing, "")

                    'Update the status box
                    UpdateGUI(String.Format(I18n.GetString("SYNC_0CUSTOM_794"), GetFormattedControllerName(CustomManual.Controller, False), CustomManual.LocalID), CommMSGType_e.COMM_TYPE_ERROR, Nothing, Nothing, False)

                    ' An invalid custom manual is reported and returns an error without anything
                    ' being sent.
                    Return CommActionResult_e.COMM_ACTION_RESULT_ERROR

                End If

            End If

            ' Reached only when _connect fails.
            Return CommActionResult_e.COMM_ACTION_RESULT_ERROR

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            ' Runs on every path, including early returns and exceptions, so the port is released
            ' after each custom manual attempt.
            Disconnect(PortSettings)
        End Try

    End Function

    ''' <summary>
    ''' Starts one device manually for RuntimeInSeconds. The device is mapped to a controller
    ''' number, the address is checked before connecting, and the version is read. After an accepted
    ''' ManualOneStationStart the method waits 2.5 s, then returns the outcome of
    ''' PerformModeAlarmCom.
    ''' </summary>
    Private Function ExecuteManualStationStart(ByVal oCommand As CommAction) As CommActionResult_e

        Dim PortSettings As mdlDeclarations.PortSettings = oCommand.PortSettings

        Try

            If oCommand Is Nothing Then
                Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
            End If

            If oCommand.CmdData Is Nothing Then
                Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
            End If

            ' DevRef must be the ACCController here, unlike ExecuteETCommander, where it is a
            ' CustomManual.
            Dim controller As ACCController = (CType(oCommand.DevRef, ACCController))

            Dim SystemDevice As ISystemDevice = (CType(oCommand.CmdData, ISystemDevice))
            ' CmdData must implement both ISystemDevice and IManualStationStart. A failed cast
            ' goes to the Catch block.
            Dim manualStart As IManualStationStart = CType(oCommand.CmdData, IManualStationStart)
            Dim nbr As Int32

            ' Number mapping: an SSG is LocalID + 512, so 3 gives 515. A PMV numbered 1 or 2
            ' becomes 241 or 242. A Station uses its LocalID. Any other type, or any other PMV
            ' number, leaves nbr at 0.
            If TypeOf (SystemDevice) Is SSG Then
                nbr = CType(SystemDevice, IMSCore.CoreFramework.SSG).LocalID + 512

            ElseIf TypeOf (SystemDevice) Is PMVObject Then

                If CType(SystemDevice, IMSCore.CoreFramework.PMVObject).Number = 1 Then
                    nbr = 241
                ElseIf CType(SystemDevice, IMSCore.CoreFramework.PMVObject).Number = 2 Then
                    nbr = 242
                End If

            ElseIf TypeOf (SystemDevice) Is Station Then

                nbr = CType(SystemDevice, IMSCore.CoreFramework.Station).LocalID

            End If

            ' The runtime is carried as Short seconds. The branches below read it again from the
            ' same CmdData object.
            Dim runtimeInSeconds As Short = CType(SystemDevice, IManualStationStart).RuntimeInSeconds

            If TypeOf (oCommand.CmdData) Is PMVObject Then
                runtimeInSeconds = manualStart.RuntimeInSeconds
            ElseIf TypeOf (oCommand.CmdData) Is SSG Then
                runtimeInSeconds = manualStart.RuntimeInSeconds
            ElseIf TypeOf (oCommand.CmdData) Is Station Then
                runtimeInSeconds = manualStart.RuntimeInSeconds
            End If

            'Update the status box
            UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_795"), nbr), CommMSGType_e.COMM_TYPE_INFO, controller.Site, controller, False)

            ' Unlike ExecuteETCommander, the address is checked before the link is opened, so an
            ' address failure never connects.
            If CheckControllerAddress(oCommand.Action, oCommand, controller) Then
                ProcessWindowsEvents()
                Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
            End If

            If _connect(PortSettings, False) Then

                ProcessWindowsEvents()
                If Not GetControllerVersion(controller, _accRevision, True, True) Then
                    Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
                End If

                ' nbr is converted to Short for the controller call, together with the runtime in
                ' seconds.
                If CommServer.ManualOneStationStart(CType(controller.ControllerAddress, Short), CType(nbr, Short), runtimeInSeconds, Nothing) Then

                    ' Waits 2.5 s after an accepted start before refreshing status.
                    delay_ms(2500)

                    'SYNCUI
                    UpdateGUI(I18n.GetString("SYNC_STARTST_796"), CommMSGType_e.COMM_TYPE_DEBUG, controller.Site, controller, False)


                    If PerformModeAlarmCom(controller, Nothing) Then
                        Return CommActionResult_e.COMM_ACTION_RESULT_OK_HAS_SYNCED_FLOW_TOTALS
                    Else
                        Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
                    End If

                Else
                    ' The start was rejected: the action-specific GUI update and an error message
                    ' are shown, and no status refresh is done.
                    UpdateGUI(CommActionType_e.COMM_ACTION_MANUAL_STATION_START, controller, controller.Site, controller, Nothing, "")
                    UpdateGUI(I18n.GetString("SYNC_STARTST_797"), CommMSGType_e.COMM_TYPE_ERROR, Nothing, Nothing, False)
                    Return CommActionResult_e.COMM_ACTION_RESULT_ERROR

                End If

            End If

            ' Reached only when _connect fails.
            Return CommActionResult_e.COMM_ACTION_RESULT_ERROR


        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            ' Disconnects on every path, including the early address and version failures.
            Disconnect(PortSettings)
        End Try

    End Function

    ''' <summary>
    ''' Starts a program by zero-based index, optionally from a given starting device. The null
    ''' checks sit outside Try, so those early returns skip the Finally disconnect. A ProgramIndex
    ''' of 0 makes CByte throw inside Try, which the handler catches.
    ''' </summary>
    Private Function ExecuteRunProgram(ByVal oCommand As CommAction) As CommActionResult_e

        Dim programSystemDevice As ControllerEmulation.IStationDevice

        If oCommand Is Nothing Then
            Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
        End If

        If oCommand.CmdData Is Nothing Then
            Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
        End If

        Dim PortSettings As mdlDeclarations.PortSettings = oCommand.PortSettings

        Try


            'Get the controller ref
            Dim controller As ACCController = (CType(oCommand.DevRef, ACCController))

            Dim program As ProgramBase = CType(oCommand.CmdData, ProgramBase)

            'IMMS program is from 1 to x
            Dim programIndex As Byte = CByte((program.ProgramIndex - 1))

            'If a specific station is selected as the starting point, the number of that station is passed.
            'The station number is the local ID number of that station
            Dim program_station_id As Short
            ' With no starting point the id is 0, which is also the id a starting station with
            ' LocalID 1 produces.
            If program.RunProgramStartingPoint Is Nothing Then
                program_station_id = 0
            Else

                programSystemDevice = program.RunProgramStartingPoint

                ' The starting station is converted to a zero-based id; LocalID 5 gives 4.
                program_station_id = CType((program.RunProgramStartingPoint.LocalID - 1), Short)

            End If


            'Update the status box
            UpdateGUI(I18n.GetString("SYNC_SENDING_798"), CommMSGType_e.COMM_TYPE_INFO, controller.Site, controller, False)


            If CheckControllerAddress(oCommand.Action, oCommand, controller) Then
                ProcessWindowsEvents()
                Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
            End If

            If _connect(PortSettings, False) Then

                ProcessWindowsEvents()
                If Not GetControllerVersion(controller, _accRevision, True, True) Then
                    Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
                End If

                ' An SSG starting point gets 512 added after connecting; SSG LocalID 3 gives 2 +
                ' 512 = 514.
                If programSystemDevice IsNot Nothing Then
                    If TypeOf (programSystemDevice) Is SSG Then
                        program_station_id = CType((program_station_id + 512), Short)
                    End If
                End If


                ' The program index goes as Byte and the starting id as Short.
                If CommServer.ManualProgramStart(CType(controller.ControllerAddress, Short), CType(programIndex, Byte), program_station_id, Nothing) Then

                    UpdateGUI(I18n.GetString("SYNC_MANUALP_799"), CommMSGType_e.COMM_TYPE_DEBUG, Nothing, Nothing, False)

                    ' Waits 2.5 s after an accepted program start, then refreshes status.
                    delay_ms(2500)

                    If PerformModeAlarmCom(controller, Nothing) Then
                        Return CommActionResult_e.COMM_ACTION_RESULT_OK_HAS_SYNCED_FLOW_TOTALS
                    Else
                        Return CommActionResult_e.COMM_ACTION_RESULT_ERROR
                    End If

                Else
                    ' The program start was rejected: the failure is reported, and an error is
                    ' returned without a refresh.
                    UpdateGUI(CommActionType_e.COMM_ACTION_RUN_PROGRAM, controller, controller.Site, controller, Nothing, "")
                    UpdateGUI(I18n.GetString("SYNC_MANUALP_800"), CommMSGType_e.COMM_TYPE_ERROR, Nothing, Nothing, False)
                    Return CommActionResult_e.COMM_ACTION_RESULT_ERROR

                End If

            End If

            ' Reached only when _connect fails; every other path has returned earlier.
            LogActionResults(PortSettings, oCommand, controller.Site, controller)

            Return CommActionResult_e.COMM_ACTION_RESULT_ERROR

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        Finally
            ' Disconnects on every path inside Try, including exceptions.
            Disconnect(PortSettings)
        End Try

    End Function

    ''' <summary>
    ''' Stops irrigation over a link that must already be open; this method neither connects nor
    ''' disconnects. After an accepted stop it waits 2.5 s and returns the result of
    ''' PerformModeAlarmCom. An exception is handled, and the function then returns the default
    ''' False.
    ''' </summary>
    Private Function ExecuteStopIrrigation(ByVal controller As ACCController) As Boolean

        Try

            ProcessWindowsEvents()

            'Execute the stop irrigation
            If CommServer.StopIrrigation(CType(controller.ControllerAddress, Short), Nothing) Then

                UpdateGUI(I18n.GetString("SYNC_STOPIRR_801"), CommMSGType_e.COMM_TYPE_DEBUG, controller.Site, controller, False)

                delay_ms(2500)

                If PerformModeAlarmCom(controller, Nothing) Then
                    Return True
                Else
                    Return False
                End If

            Else

                ' The stop was rejected: the action-specific GUI update comes first, then the
                ' error message.
                UpdateGUI(CommActionType_e.COMM_ACTION_STOP_IRRIGATION, controller, controller.Site, controller, Nothing, "")

                'SYNCUI
                UpdateGUI(I18n.GetString("SYNC_STOPIRR_802"), CommMSGType_e.COMM_TYPE_ERROR, controller.Site, controller, False)

                Return False

            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try


    End Function

End Class
