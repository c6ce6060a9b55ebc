' Runs controller command actions against an ACC controller and reports each step's progress
' through UpdateGUI with localized messages. Every Proc function except ProcGetModeAlarms follows
' the same sequence: it casts the action's DevRef to an ACCController, opens the port with
' _connect, checks the address with CheckControllerAddress, and reads the version into
' DeviceVersion. It then runs its own command, ends with a mode/alarm read, and calls Disconnect
' in Finally so the port is released on every exit. The class-level buffers and version structures
' below are shared by all these actions and are overwritten by each one. The flow helpers set a
' flow category on the structure before querying CommServer.GetFlowTotals.
Option Explicit On
Option Strict On
Imports GenericCommManager
Imports IMSCore.CoreFramework
Imports AccServerCore
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlShared

Partial Public Class ACCComManager
    Implements IACCComServer

#Region " Local Variables "
    ''' <summary>
    ''' These buffers are class fields shared by every action here that calls ReadModeAlarmsViaSerialOrTCP, so
    ''' their contents persist from one action to the next.
    ''' </summary>
    Private _
        ModeAlarms _
        As AccCoreFramework.structModeAlarms

    ''' <summary>
    ''' Alarm event log buffer, passed by reference to ReadModeAlarmsViaSerialOrTCP together with
    ''' the station and system log buffers. No code here sizes or clears these arrays, so whatever
    ''' the last read left in them stays there.
    ''' </summary>
    Private _
        AlarmLogs _
        As _
        AccCoreFramework.structAlarmEventLog( _
            )

    Private _
        StationLogs _
        As _
        AccCoreFramework.structStationEventLog( _
            )

    Private _
        SystemLogs _
        As _
        AccCoreFramework.structSystemEventLog( _
            )

    ''' <summary>
    ''' Filled by GetControllerVersion at the start of every action that connects. Each call
    ''' replaces the previous controller's values.
    ''' </summary>
    Private _
        DeviceVersion As _
        AccCoreFramework.structVersion

    ''' <summary>
    ''' Used only by ProcSendFPGlobals, where m_dlSoundFacepack receives it and its FirmwareVersion
    ''' and EngineeringRevision are then formatted into the build string shown to the user.
    ''' </summary>
    Private _
        Version As _
        AccCoreFramework.structVersion

#End Region

#Region " Actions "

#Region " GetModeAlarms "

    ''' <summary>
    ''' Unlike the other actions, this one neither opens nor closes a port. It only runs
    ''' ReadModeAlarmsViaSerialOrTCP on the shared buffers, with all three boolean flags set to
    ''' True.
    ''' </summary>
    Private Function ProcGetModeAlarms(ByVal action As CommAction) As CommActionResult_e
        Try
            Dim cont As ACCController = CType(action.DevRef, ACCController)

            ' Presetting Failed matters for the exception path: the Catch block assigns no result,
            ' so an exception still makes the function return Failed.
            ProcGetModeAlarms = CommActionResult_e.Failed

            '  Retrieve information regardless of
            '  retrieval status of all other controllers
            FlowTotals.Category = AccCoreFramework.enumFlowCategory.FieldController

            If (Not ReadModeAlarmsViaSerialOrTCP(cont, ModeAlarms, _
                AlarmLogs, StationLogs, SystemLogs, True, True, Nothing _
                , True)) Then
                ProcGetModeAlarms = CommActionResult_e.Failed
                Exit Function
            End If
            Return CommActionResult_e.OK
        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
        End Try
    End Function

#End Region

#Region " GetFLowData "
    ''' <summary>
    ''' Tags the structure as FieldController, then fills it from CommServer using the controller
    ''' address converted to Short. Any exception, including one from that conversion, goes to
    ''' mUnknownExceptionHandler and the function returns False, the Boolean default.
    ''' </summary>
    Private Function GetFlowTotals(ByVal cont As IMSCore.CoreFramework.ACCController, ByRef FlowTotals As AccCoreFramework.structFlowTotals) As Boolean
        Try
            FlowTotals.Category = AccCoreFramework.enumFlowCategory.FieldController

            If CommServer.GetFlowTotals(CType(cont.ControllerAddress, Short), FlowTotals, Nothing) = True Then
                Return True
            Else
                Return False
            End If
        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
        End Try
    End Function

    ''' <summary>
    ''' Same query as GetFlowTotals, but the category is set to Program before the call. That
    ''' category is what selects the totals returned in the ByRef structure. An exception yields
    ''' False.
    ''' </summary>
    Private Function StoreFlowData(ByVal cont As IMSCore.CoreFramework.ACCController, ByRef FlowTotals As AccCoreFramework.structFlowTotals) As Boolean
        Dim Result As Boolean

        Try
            FlowTotals.Category = AccCoreFramework.enumFlowCategory.Program

            Result = CommServer.GetFlowTotals(CType(cont.ControllerAddress, Short), FlowTotals, Nothing)

            Return Result
        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
        End Try
    End Function

    ''' <summary>
    ''' Queries totals with the SSG category and returns the CommServer result directly. An
    ''' exception yields False.
    ''' </summary>
    Private Function CustomerFlowData(ByVal cont As IMSCore.CoreFramework.ACCController, ByRef FlowTotals As AccCoreFramework.structFlowTotals) As Boolean
        Try
            FlowTotals.Category = AccCoreFramework.enumFlowCategory.SSG

            Return CommServer.GetFlowTotals(CType(cont.ControllerAddress, Short), FlowTotals, Nothing)
        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
        End Try
    End Function

    ''' <summary>
    ''' Queries totals with the Station category. As with the other helpers, the caller's structure
    ''' is changed in place, and its Category stays set even when the call fails.
    ''' </summary>
    Private Function FieldTechnicianFlowData(ByVal cont As IMSCore.CoreFramework.ACCController, ByRef FlowTotals As AccCoreFramework.structFlowTotals) As Boolean
        Try
            FlowTotals.Category = AccCoreFramework.enumFlowCategory.Station

            Return CommServer.GetFlowTotals(CType(cont.ControllerAddress, Short), FlowTotals, Nothing)
        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
        End Try
    End Function
#End Region

#Region " Synch ACC Clock "

    ''' <summary>
    ''' Steps run in this order: open the port, run CheckControllerAddress, read the version, store the season
    ''' value on the controller, send it, then read flow totals. Every early Return still
    ''' disconnects in Finally.
    ''' </summary>
    Private Function ProcSynchACCclock(ByVal action As CommAction) As CommActionResult_e
        Dim portset As PortSettings = action.PortSettings, SeasonValues As SeasonAdjustValues

        Try
            If action Is Nothing Then
                Return CommActionResult_e.Failed
            Else

                Dim cont As ACCController = CType(action.DevRef, ACCController)

                ' With no CmdData, SeasonValues keeps its default, and the check after
                ' _connect then ends the action.
                SeasonValues = CType(If(action.CmdData Is Nothing, SeasonValues, action.CmdData), SeasonAdjustValues)

                ' initialize connection
                If _connect(portset, False) Then       ' Attempt to connect to the controller
                    If action.CmdData Is Nothing Then Exit Function

                    UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_615"), SeasonValues.AccSeasonAdjust), _
                           CommMSGType_e.Normal, cont.Site, cont, False)
                    ' A True result from CheckControllerAddress ends the action as Failed.
                    If CheckControllerAddress(action.Action, action, cont) Then
                        ProcessWindowsEvents()
                        Return CommActionResult_e.Failed
                    Else
                        ' The season value is stored on cont before SetGlobalSeasonalAdjust runs
                        ' because that call receives only the controller. Without the assignment,
                        ' it would send whatever SeasonAdjust cont already held. A failed version
                        ' read ends the action before anything is sent.
                        If Not GetControllerVersion(cont, DeviceVersion, True, True) Then Return CommActionResult_e.Failed
                        'at this point Device version is up to date
                        ProcessWindowsEvents()
                        ' Save the current season adjust 
                        cont.SeasonAdjust = SeasonValues.AccSeasonAdjust
                        ' replace the season adjust value from dialog box that is being sent
                        If SetGlobalSeasonalAdjust(cont) Then
                            ' The send succeeded, so flow and alarm data are read next. Only the
                            ' result of that read decides between OK and Failed.
                            UpdateGUI(I18n.GetString("SYNC_SEASONA_616"), CommMSGType_e.Good, cont.Site, cont, False)
                            If PerformModeAlarmCom(cont, CType(Nothing, FlowTotalsParameters)) Then
                                Return CommActionResult_e.OK
                            Else
                                Return CommActionResult_e.Failed
                            End If
                        Else
                            ' On a failed send, a Bad message is posted, then UpdateGUI is given
                            ' the GetSeasonAdjust action type for this controller.
                            UpdateGUI(I18n.GetString("SYNC_SEASONA_617"), CommMSGType_e.Bad, Nothing, Nothing, False)

                            UpdateGUI(CommActionType_e.GetSeasonAdjust, cont, cont.Site, cont, Nothing, "")
                            Return CommActionResult_e.Failed
                        End If
                    End If
                Else
                    Return CommActionResult_e.Failed
                End If
            End If
        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
        Finally
            Disconnect(portset)
        End Try
    End Function
#End Region

#Region " GetNewClock "
    ''' <summary>
    ''' Unlike the other actions, the clock, read-name and set-name steps do not stop the action
    ''' when they fail. Each failure clears Result and the next step still runs, so one bad step
    ''' does not skip the rest.
    ''' </summary>
    Private Function ProcGetNewClock(ByVal action As CommAction) As CommActionResult_e
        Dim portset As PortSettings = action.PortSettings
        Dim Result As Boolean

        Try
            Dim cont As ACCController = CType(action.DevRef, ACCController)

            ' Starts True and can only be cleared, so the final result is OK only if every step,
            ' including the mode/alarm read, succeeds.
            Result = True

            '   Connect to controller and verify
            If _connect(portset, False) Then
                UpdateGUI(I18n.GetString("SYNC_SENDING_618"), CommMSGType_e.Normal, cont.Site, cont, False)
                If CheckControllerAddress(action.Action, action, cont) Then
                    ProcessWindowsEvents()
                    Return CommActionResult_e.Failed
                End If

                ProcessWindowsEvents()
                ' The address check and the version read are the only steps here that end the
                ' action at once.
                If Not GetControllerVersion(cont, DeviceVersion, True, True) Then Return CommActionResult_e.Failed

                '   Get the current clock value from ACC.
                If GetNewClock(cont) Then
                    UpdateGUI(I18n.GetString("SYNC_COMMAND_619"), CommMSGType_e.Good, Nothing, Nothing, False)
                Else
                    ' Failure handling used throughout this action: UpdateGUI receives the action
                    ' type of the failed step, here GetNewClock, then a Bad message is posted and
                    ' Result is cleared.
                    UpdateGUI(CommActionType_e.GetNewClock, cont, cont.Site, cont, Nothing, "")
                    UpdateGUI(I18n.GetString("SYNC_COMMAND_620"), CommMSGType_e.Bad, Nothing, Nothing, False)
                    Result = False
                End If

                UpdateGUI(I18n.GetString("SYNC_SENDING_621"), CommMSGType_e.Info, cont.Site, cont, False)
                ProcessWindowsEvents()
                ' Reads the controller name. A failure is reported with the DoUploadACCData action
                ' type.
                If GetControllerName(cont) Then
                    UpdateGUI(I18n.GetString("SYNC_COMMAND_619"), CommMSGType_e.Good, Nothing, Nothing, False)
                Else
                    UpdateGUI(CommActionType_e.DoUploadACCData, cont, cont.Site, cont, Nothing, "")
                    UpdateGUI(I18n.GetString("SYNC_COMMAND_620"), CommMSGType_e.Bad, Nothing, Nothing, False)
                    Result = False
                End If

                UpdateGUI(I18n.GetString("SYNC_SENDING_622"), CommMSGType_e.Info, cont.Site, cont, False)
                '   Set the controller name on the ACC to match the actual name stored in site.
                ProcessWindowsEvents()
                If SetControllerName(cont) Then
                    UpdateGUI(I18n.GetString("SYNC_COMMAND_619"), CommMSGType_e.Good, Nothing, Nothing, False)
                Else
                    UpdateGUI(CommActionType_e.DoSetAccControllerName, cont, cont.Site, cont, Nothing, "")
                    UpdateGUI(I18n.GetString("SYNC_COMMAND_620"), CommMSGType_e.Bad, Nothing, Nothing, False)
                    Result = False
                End If

                ' Waits 1500 ms, that is 1.5 seconds, after the name is written and before the
                ' mode/alarm read begins.
                delay_ms(1500)

                '   Retrieve information regardless of
                '   retrieval status of all other controllers
                Result = PerformModeAlarmCom(cont, CType(Nothing, FlowTotalsParameters)) AndAlso Result

                ' PerformModeAlarmCom sits on the left of AndAlso in the statement above, so it
                ' runs even when Result is already False. If the operands were swapped, a failed
                ' earlier step would skip the data read. Example: the clock fails and the read
                ' succeeds, giving True AndAlso False = False, so the action returns Failed.
                If Result Then
                    Return CommActionResult_e.OK
                Else
                    Return CommActionResult_e.Failed
                End If
            Else
                Return CommActionResult_e.Failed
            End If
        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
        Finally
            Disconnect(portset)
        End Try
    End Function
#End Region

#Region " Synch Pump Mode "

    ''' <summary>
    ''' Checks that the controller is in the expected mode and that pump access master is set. Only
    ''' when both hold does it read mode/alarm data. Either failing condition ends the action as
    ''' Failed.
    ''' </summary>
    Private Function ProcSynchPumpMode(ByVal action As CommAction) As CommActionResult_e
        Dim portset As PortSettings = action.PortSettings
        Try

            Dim cont As ACCController = CType(action.DevRef, ACCController)

            '   Connect to controller and verify
            If _connect(portset, False) Then
                UpdateGUI(I18n.GetString("SYNC_SENDING_623"), CommMSGType_e.Normal, cont.Site, cont, False)
                If CheckControllerAddress(action.Action, action, cont) Then
                    ProcessWindowsEvents()
                    Return CommActionResult_e.Failed
                End If
                ProcessWindowsEvents()
                If Not GetControllerVersion(cont, DeviceVersion, True, True) Then Return CommActionResult_e.Failed
                ' When the mode check fails, the ClearPumpMode action type is passed to UpdateGUI
                ' and the action ends without reading any data.
                If (IsControllerMode(cont)) Then
                    'controller is the mode that should be
                    'it is up to date, so connect only check for flows                       
                    UpdateGUI(I18n.GetString("SYNC_SENDING_624"), CommMSGType_e.Good, Nothing, Nothing, False)
                    UpdateGUI(String.Format(I18n.GetString("SYNC_SENDING_625"), IMSCore.IMMSTools.GetFormattedControllerName(cont, False)), CommMSGType_e.Info, cont.Site, cont, False)

                    ' check for a password on the pump
                    ProcessWindowsEvents()
                    ' When IsPumpAccessMaster returns False, UpdateGUI receives the
                    ' SetPumpAccessMaster action type, a Bad message is posted, and the mode/alarm
                    ' read is skipped.
                    If (Not IsPumpAccessMaster(cont)) Then
                        'Need to enter in the password
                        UpdateGUI(CommActionType_e.SetPumpAccessMaster, cont, cont.Site, cont, Nothing, "")

                        UpdateGUI(I18n.GetString("SYNC_PUMPMAS_626"), CommMSGType_e.Bad, cont.Site, cont, False)
                        Return CommActionResult_e.Failed
                    Else
                        UpdateGUI(I18n.GetString("SYNC_PUMPMAS_627"), CommMSGType_e.Good, cont.Site, cont, False)
                        If PerformModeAlarmCom(cont, CType(Nothing, FlowTotalsParameters)) Then
                            Return CommActionResult_e.OK
                        Else
                            Return CommActionResult_e.Failed
                        End If
                    End If

                Else
                    UpdateGUI(CommActionType_e.ClearPumpMode, cont, cont.Site, cont, Nothing, "")
                    UpdateGUI(I18n.GetString("SYNC_SENDING_628"), CommMSGType_e.Bad, cont.Site, cont, False)
                    Return CommActionResult_e.Failed
                End If
            Else
                Return CommActionResult_e.Failed
            End If
        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
        Finally
            Disconnect(portset)
        End Try
    End Function
#End Region

#Region " Clear Display "

    ''' <summary>
    ''' Unlike the other actions here, ACTIVECONTROLLER is set and CheckControllerAddress runs before the port
    ''' is opened.
    ''' </summary>
    Private Function ProcClearDisplay(ByVal action As CommAction) As CommActionResult_e
        Dim portset As PortSettings = action.PortSettings
        Try

            ' ACTIVECONTROLLER is assigned before the address check and before any connection
            ' attempt, so it is set even when the action then fails.
            Dim cont As ACCController = CType(action.DevRef, ACCController)

            '   Ready a connection with the controller.
            ACTIVECONTROLLER = cont


            '   If a callback was specified then use it
            If CheckControllerAddress(action.Action, action, cont) Then
                ProcessWindowsEvents()
                Return CommActionResult_e.Failed
            End If

            '   Connect to the controller.
            If _connect(portset, False) Then
                '   Get the version number of the controller.
                ProcessWindowsEvents()
                UpdateGUI(I18n.GetString("SYNC_SENDING_629"), CommMSGType_e.Normal, cont.Site, cont, False)
                ' Only when the version read succeeds is ClearDisplay sent, addressed by the
                ' controller address converted to Short.
                If Not GetControllerVersion(cont, DeviceVersion, True, True) Then Return CommActionResult_e.Failed

                '   Clear the display of the controller.
                If CommServer.ClearDisplay(CType(cont.ControllerAddress, Short), Nothing) Then
                    UpdateGUI(I18n.GetString("SYNC_CLEARDI_630"), CommMSGType_e.Good, cont.Site, cont, False)
                    '   Begin collecting data from ACC.
                    '   Retrieve information regardless of
                    '   retrieval status of all other controllers

                    If ReadModeAlarmsViaSerialOrTCP(cont, ModeAlarms, AlarmLogs, _
                                StationLogs, SystemLogs, False, False, Nothing, False) Then
                        Return CommActionResult_e.OK
                    Else
                        Return CommActionResult_e.Failed
                    End If

                Else
                    UpdateGUI(CommActionType_e.DoClearACCDisplay, cont, cont.Site, cont, Nothing, "")
                    UpdateGUI(I18n.GetString("SYNC_CLEARDI_631"), CommMSGType_e.Bad, cont.Site, cont, False)
                    Return CommActionResult_e.Failed
                End If
            Else
                ' Only this action reports a connect failure with the port description. Exit
                ' Function then returns the default result, and Finally still disconnects.
                UpdateGUI(String.Format(I18n.GetString("SYNC_PROBLEM_492"), GetPortDescription(action.PortSettings)), CommMSGType_e.Bad, Nothing, Nothing, False)
                Exit Function
            End If

        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
        Finally
            Disconnect(portset)
        End Try
    End Function
#End Region

#Region " SendGlobalParameters "

    ''' <summary>
    ''' Sends global parameters through GlobalSYNCStateMachine after the address check, the connect,
    ''' the version read and m_dlSoundFacepack. The mode/alarm read runs only when the globals were
    ''' sent OK.
    ''' </summary>
    Private Function ProcSendFPGlobals(ByVal action As CommAction) As CommActionResult_e
        Dim portset As PortSettings = action.PortSettings
        Dim Result As SendGlobalsResult
        Dim Success As Boolean

        Try
            Dim cont As ACCController = CType(action.DevRef, ACCController)
            'Try connect to the FPL 
            Success = True
            UpdateGUI(I18n.GetString("SYNC_SENDING_632"), CommMSGType_e.Normal, cont.Site, cont, False)

            If CheckControllerAddress(action.Action, action, cont) Then
                ProcessWindowsEvents()
                Return CommActionResult_e.Failed
            End If

            If _connect(portset, False) Then
                ProcessWindowsEvents()
                ' The last flag passed to GetControllerVersion is False here, while every other
                ' action in this class passes True.
                If Not GetControllerVersion(cont, DeviceVersion, True, False) Then Return CommActionResult_e.Failed


                ' m_dlSoundFacepack receives the Version structure, and the build string below is
                ' formatted from Version afterwards, not from DeviceVersion.
                If Not m_dlSoundFacepack(action, cont.ControllerAddress, Version) Then
                    Return CommActionResult_e.Failed
                End If
                Dim firmBuild As String = CStr(Version.FirmwareVersion / 100)
                ' Worked example: FirmwareVersion 123 gives 1.23 as "1.23" in N2 format.
                ' EngineeringRevision 45 gives 0.045, "0.045" in N3 format, whose last three
                ' characters are "045". The result is "1.23.045". The decimal separator follows
                ' the current culture.
                firmBuild = Format(Val(Version.FirmwareVersion) / 100, "N2") & "." & Right(Format(Version.EngineeringRevision / 1000, "N3"), 3)

                UpdateGUI(String.Format(I18n.GetString("SYNC_FACEPAC_633"), firmBuild), CommMSGType_e.Good, cont.Site, cont, False)
                Result = GlobalSYNCStateMachine(cont)

                ' Any result other than OK or Failed takes the second branch, which is reported as
                ' the wrong controller. Both branches clear Success and fall through to the check
                ' below.
                If Result <> SendGlobalsResult.OK Then
                    If Result = SendGlobalsResult.Failed Then
                        Success = False

                        UpdateGUI(CommActionType_e.SetAccGlobalParams, cont, cont.Site, cont, Nothing, "")

                        UpdateGUI(I18n.GetString("SYNC_SETGLOB_634"), CommMSGType_e.Bad, Nothing, Nothing, False)
                    Else
                        Success = False

                        '   This is not the correct ACC.
                        UpdateGUI(CommActionType_e.SetAccGlobalParams, cont, cont.Site, cont, Nothing, "")
                        UpdateGUI(I18n.GetString("SYNC_CONTROL_635"), CommMSGType_e.Bad, cont.Site, cont, True)

                    End If
                Else
                    UpdateGUI(I18n.GetString("SYNC_SETGLOB_636"), CommMSGType_e.Good, Nothing, Nothing, False)
                    If Not PerformModeAlarmCom(cont, CType(Nothing, FlowTotalsParameters)) Then
                        Return CommActionResult_e.Failed
                    Else
                        Return CommActionResult_e.OK
                    End If
                End If
            Else
                '   Failed to connect to controller.
                Success = False
            End If

            ' OK is returned here only when Success stays True. The paths that clear Success skip
            ' this return and leave the function without setting a result.
            If Success Then
                Return CommActionResult_e.OK
            End If

        Catch excep As Exception
            mUnknownExceptionHandler.HandleException(excep, True)
            ' This action returns Failed explicitly after handling an exception, and Finally still
            ' disconnects.
            Return CommActionResult_e.Failed
        Finally
            Disconnect(portset)
        End Try
    End Function
#End Region

#End Region


End Class
