Imports AccServerCore.AccCoreFramework
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports IMSCore
Imports IMSCore.CoreFramework

Partial Public Class ACCComManager

    ''' <summary>
    ''' The stop test the steps make after their cancel test: True when the comm server's last
    ''' command ended in an error, so the remaining steps are skipped.
    ''' </summary>
    Private Function CommErrorOccurred() As Boolean
        Return AccCommServer.LastCommError <> AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError
    End Function

#Region "Comm jobs handed on whole"

    ''' <summary>
    ''' The comm jobs ExecuteCommCommand hands on as they are: each handler takes the command
    ''' itself. Returns False when the action has no handler here.
    ''' </summary>
    Private Function ExecuteCommJob(ByVal cmd As CommAction, ByRef result As CommActionResult_e) As Boolean
        Select Case cmd.Action
            Case CommActionType_e.ControllerSeasonAdjust : result = ProcSynchACCclock(cmd)
            Case CommActionType_e.SiteSeasonAdjust : result = PerformSeasonalAdjustmentAllControllers(cmd)
            Case CommActionType_e.SystemSeasonAjust : result = SendSeasonAdjust(cmd)
            Case CommActionType_e.SystemRainOff : result = SendRainOffDays(cmd)
            Case CommActionType_e.SystemDateTime, CommActionType_e.SystemSynch, CommActionType_e.AutoSyncCheck : result = SendGlobalData(cmd)
            Case CommActionType_e.AlarmSyncCheck : result = RetrieveModeAlarmsAllSites(cmd)
            Case CommActionType_e.SystemGetSelectiveFlowTotals : result = ReadFlowTotals(cmd)
            Case CommActionType_e.SiteCommCheck : result = PerformSynchronization(cmd)
            Case CommActionType_e.SiteCancelProgrammableOff, CommActionType_e.SiteProgrammableOff : result = CancelProgrammableDaysOff(cmd)
            Case CommActionType_e.SiteRainOff : result = CancelProgrammableDaysOff(cmd, CType(cmd.DevRef, SiteACC), CType(cmd.CmdData, RainOffDays).ACCProgrammableOffDays)
            Case CommActionType_e.SiteOnOff : result = SiteOnOff(cmd, CType(cmd.DevRef, SiteACC), CType(cmd.CmdData, OnOffCommandData))
            Case CommActionType_e.ControllerClearDisplayMessages : result = ProcClearDisplay(cmd)
            Case CommActionType_e.ControllerGetAlarmsAndStatus, CommActionType_e.ControllerGetCurrentFlow, CommActionType_e.ControllerComCheck : result = ProcGetModeAlarms(cmd)
            Case CommActionType_e.ControllerStopStations, CommActionType_e.SiteStopIrrigation, CommActionType_e.SystemStopStations : result = StopStations(cmd)
            Case CommActionType_e.GetNewClock : result = ProcGetNewClock(cmd)
            Case CommActionType_e.CMD_SEND_GLOBALS_ACC : result = ProcSendFPGlobals(cmd)
            Case CommActionType_e.CMD_PERFORM_IMMEDIATE_ACTION : result = PerformImmediateAction(cmd)
            Case CommActionType_e.COM_Acknowledge_AlarmsClear_Command, CommActionType_e.COM_Acknowledge_AlarmsResume_Command,
                 CommActionType_e.COM_Acknowledge_AlarmsSTOP_Command, CommActionType_e.COM_Acknowledge_Resend_Alarm_Command,
                 CommActionType_e.COM_Acknowledge_All_AlarmsClear_Command, CommActionType_e.COM_Acknowledge_All_AlarmsResume_Command,
                 CommActionType_e.COM_Acknowledge_All_AlarmsSTOP_Command, CommActionType_e.COM_Acknowledge_All_Resend_Alarm_Command
                result = PerformControllerCommand(cmd)
            Case CommActionType_e.ModemHangup : result = DisableModem(cmd)
            Case CommActionType_e.ControllerRunProgram : result = ExecuteRunProgram(cmd)
            Case CommActionType_e.ControllerRunStation : result = ExecuteManualStationStart(cmd)
            Case CommActionType_e.ControllerStartCustomManual : result = ExecuteETCommander(cmd, True)
            Case CommActionType_e.ControllerRunCustomManual : result = If(m_dlUploadComplete(cmd) = CommActionResult_e.Success, ExecuteETCommander(cmd, True), CommActionResult_e.Failed)
            Case CommActionType_e.ControllerRetrieveCustomManual : result = RetrieveCustomManual(cmd, CType(cmd.DevRef, CustomManual).Controller, True)
            Case CommActionType_e.ControllerProgrammableOff : result = ACC_enableProgrammableOffDaysCommListener(cmd)
            Case CommActionType_e.ControllerOnOff : result = ControllerOffDays(cmd, If(CType(cmd.CmdData, OnOffCommandData).IsOffCommand, CType(cmd.CmdData, OnOffCommandData).ACCProgOffDays, 0))
            Case CommActionType_e.ControllerRainOff : result = ControllerOffDays(cmd, CType(cmd.CmdData, RainOffDays).ACCProgrammableOffDays)
            Case CommActionType_e.ControllerCancelProgrammableOff : result = AccCancelProgrammableDaysOffCommListener(cmd)
            Case CommActionType_e.ControllerPauseIrrigation : result = AccPauseIrrigationCommListener(cmd)
            Case CommActionType_e.ControllerCancelPauseIrrigation : result = AccMainCancelPICommListener(cmd)
            Case CommActionType_e.DoUploadACCData, CommActionType_e.ControllerSendAllCustomManuals : result = m_dlFacepackDownload(cmd)
            Case CommActionType_e.ReturnAvailablePorts : result = If(GetValidPorts(cmd), CommActionResult_e.Success, CommActionResult_e.Failed)
            Case CommActionType_e.ResetSyncFlag : result = ResetSyncFlags(cmd)
            Case CommActionType_e.ControllerConfigureFlowSensor : result = SendFlowSensorConfiguration(cmd)
            Case CommActionType_e.SystemGetETandRainAccumulation : result = If(_getETandRainFromSources(cmd), CommActionResult_e.Success, CommActionResult_e.Failed)
            Case Else : Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' A site's on/off: on sends the globals to its controllers, off sets their programmed days
    ''' off, as the system's on/off does for each ACC site.
    ''' </summary>
    Private Function SiteOnOff(ByVal cmd As CommAction, ByVal site As SiteACC, ByVal onOff As OnOffCommandData) As CommActionResult_e
        If onOff.IsOffCommand Then Return CancelProgrammableDaysOff(cmd, site, onOff.ACCProgOffDays)
        Return SendGlobals(cmd, site)
    End Function

    ''' <summary>
    ''' A controller's days off (0 cancels them), sent as a programmable days off command.
    ''' </summary>
    Private Function ControllerOffDays(ByVal cmd As CommAction, ByVal days As Integer) As CommActionResult_e
        Return ACC_enableProgrammableOffDaysCommListener(New CommAction With {.Action = cmd.Action, .DevRef = cmd.DevRef, .PortSettings = cmd.PortSettings, .CmdData = days})
    End Function

    ''' <summary>
    ''' Stops irrigation on the command's controller, or on every controller of its site or of the
    ''' system's ACC sites, over each site's port.
    ''' </summary>
    Private Function StopStations(ByVal cmd As CommAction) As CommActionResult_e
        Dim controller As ACCController = TryCast(cmd.DevRef, ACCController)
        Dim sites As IEnumerable = If(controller IsNot Nothing, New SiteBase() {controller.Site}, If(TypeOf cmd.DevRef Is SiteBase, New SiteBase() {CType(cmd.DevRef, SiteBase)}, CType(cmd.DevRef, IMMSSystem).SystemSites))
        Dim allStopped As Boolean = True
        For Each site As SiteBase In sites
            If Not TypeOf site Is SiteACC Then Continue For
            Dim port As PortSettings = IMMSTools.GetACCSitePortSettings(site)
            If _connect(port, False) Then
                For Each acc As ACCController In site.SiteControllers
                    If (controller Is Nothing OrElse acc Is controller) AndAlso IsValidSiteForUpload(acc) AndAlso Not ExecuteStopIrrigation(acc) Then allStopped = False
                Next
            Else
                allStopped = False
            End If
            Disconnect(port)
        Next
        Return If(allStopped, CommActionResult_e.Success, CommActionResult_e.Failed)
    End Function

    ''' <summary>
    ''' The flow totals of the controllers the command lists, each read with its mode alarms over
    ''' its site's port.
    ''' </summary>
    Private Function ReadFlowTotals(ByVal cmd As CommAction) As CommActionResult_e
        Dim allRead As Boolean = True
        For Each acc As ACCController In CType(cmd.CmdData, FlowTotalsParameters)
            Dim port As PortSettings = IMMSTools.GetACCSitePortSettings(acc)
            If Not (_connect(port, False) AndAlso PerformModeAlarmCom(acc, CType(cmd.CmdData, FlowTotalsParameters))) Then allRead = False
            Disconnect(port)
        Next
        Return If(allRead, CommActionResult_e.Success, CommActionResult_e.Failed)
    End Function

    ''' <summary>
    ''' The alarm sync of the system: the mode alarms of every ACC site's controllers.
    ''' </summary>
    Private Function RetrieveModeAlarmsAllSites(ByVal cmd As CommAction) As CommActionResult_e
        Dim result As CommActionResult_e = CommActionResult_e.Success
        For Each site As SiteBase In CType(cmd.DevRef, IMMSSystem).SystemSites
            If TypeOf site Is SiteACC AndAlso RetrieveModeAlarmsAllControllers(New CommAction With {.Action = cmd.Action, .DevRef = site, .PortSettings = IMMSTools.GetACCSitePortSettings(site)}) <> CommActionResult_e.Success Then
                result = CommActionResult_e.Failed
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' The end of a comm job the ACC comm server has no command for: the command is posted as a
    ''' failure item, as a failed command is, and the job fails.
    ''' </summary>
    Private Function CommandNotAvailable(ByVal cmd As CommAction) As CommActionResult_e
        Dim controller As ControllerBase = TryCast(cmd.DevRef, ControllerBase)
        Dim site As SiteBase = If(controller IsNot Nothing, controller.Site, TryCast(cmd.DevRef, SiteBase))
        UpdateGUI(cmd.Action, cmd.DevRef, site, controller, Nothing, "")
        Return CommActionResult_e.Failed
    End Function

    ' Jobs of other controller families that ExecuteCommCommand lists; the ACC comm server has
    ' no command for them, so each ends as a failed command.
    Private Function ExecuteSetupTBBSoftwareActivation(ByVal cmd As CommAction) As Boolean
        Return CommandNotAvailable(cmd) = CommActionResult_e.Success
    End Function
    Private Function SendETSoftwareConfiguration(ByVal cmd As CommAction, ByVal controller As ControllerBase, ByVal notify As Boolean) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendETGroundHardwired(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendETGroundPrimaryOnline(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendETMeasureHardwired(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendModeAlarms(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendAllowAccess(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function RetrieveTBBSoftwareActivation(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendTBBSoftwareActivation(ByVal cmd As CommAction, ByVal notify As Boolean) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendSSPReadyActivate(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendParameters(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendRoundRobin(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendSchedule(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendProgramming(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendManualMode(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendRetrieveETBathThreshold(ByVal cmd As CommAction, ByVal controller As ACCController) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendETRemoteSensorInputs(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendLanguage(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SetupETCustomComponent(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendSiteTimeSignal(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function RetrieveSiteTimeSignal(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendETSiteSettings(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function RetrieveAccessSecurityCode(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function RetrievePasscode(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendPasscode(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function InitiateHardwire(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function ConnectHyperTerminal(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function UpdateFirmware(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function RetrieveZigBeeNetworkAddress(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function SendZigBeeNetworkAddress(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function
    Private Function PerformLoopbackCheck(ByVal cmd As CommAction) As CommActionResult_e
        Return CommandNotAvailable(cmd)
    End Function

    ''' <summary>Sends the controller's settings, as a single-controller synchronisation does.</summary>
    Private Function UpdateController(ByVal cmd As CommAction, ByVal acc As ACCController) As Boolean
        ActiveController = acc
        Return ConnectAndSynchronize(cmd, False)
    End Function

    ''' <summary>
    ''' Raises every send flag of the command's controller, then synchronises it, so its whole
    ''' configuration is sent.
    ''' </summary>
    Private Function ResetSyncFlags(ByVal cmd As CommAction) As CommActionResult_e
        ActiveController = CType(cmd.DevRef, ACCController)
        ACCController.ResetSyncFlags(ActiveController)
        Return If(ConnectAndSynchronize(cmd, True, True), CommActionResult_e.Success, CommActionResult_e.Failed)
    End Function

    ''' <summary>Sends the controller's flow sensor and its sensors' configuration over the site's port.</summary>
    Private Function SendFlowSensorConfiguration(ByVal cmd As CommAction) As CommActionResult_e
        Dim acc As ACCController = CType(cmd.DevRef, ACCController)
        Dim port As PortSettings = IMMSTools.GetACCSitePortSettings(acc)
        Dim isSent As Boolean = _connect(port, False) AndAlso SetControllerFlowSensor(acc) AndAlso SyncSensorConfiguration(acc)
        Disconnect(port)
        Return If(isSent, CommActionResult_e.Success, CommActionResult_e.Failed)
    End Function

    ''' <summary>Reads the controller's globals, which hold its current mode, over the site's port.</summary>
    Private Function RetrieveCurrentMode(ByVal cmd As CommAction) As CommActionResult_e
        Dim acc As ACCController = TryCast(cmd.DevRef, ACCController)
        If acc Is Nothing OrElse Not _connect(IMMSTools.GetACCSitePortSettings(acc), False) OrElse Not LoadControllerGlobals(acc) Then Return CommandNotAvailable(cmd)
        Return CommActionResult_e.Success
    End Function

    ''' <summary>Clears the loopback flag so the next exchange on the port sets it afresh.</summary>
    Private Sub ResetPortFlags()
        AccCommServer.ACoreRef.LoopBackDeviceDetected = False
    End Sub

    ''' <summary>True when the command's port can be opened; it is closed again at once.</summary>
    Private Function TestPort(ByVal cmd As CommAction) As Boolean
        Dim isOpen As Boolean = _connect(cmd.PortSettings, False)
        Disconnect(cmd.PortSettings)
        Return isOpen
    End Function

#End Region

#Region "Controller steps"

    ''' <summary>
    ''' Acknowledges the alarm the active command names: STOP stops irrigation, CLEAR clears the
    ''' display, RESUME ends the suspension; a resend only reads the alarms again. With
    ''' readAlarms the mode alarms are read back afterwards.
    ''' </summary>
    Private Function CommandAcknowledgeAlarm(ByVal cntrlr As ACCController, ByVal readAlarms As Boolean) As Boolean
        Dim address As Short = CShort(cntrlr.ControllerAddress)
        Dim isDone As Boolean = True
        Select Case ActiveCommand.Action
            Case CommActionType_e.COM_Acknowledge_AlarmsSTOP_Command, CommActionType_e.COM_Acknowledge_All_AlarmsSTOP_Command
                isDone = CommServer.StopIrrigation(address)
            Case CommActionType_e.COM_Acknowledge_AlarmsClear_Command, CommActionType_e.COM_Acknowledge_All_AlarmsClear_Command
                isDone = CommServer.ClearDisplay(address)
            Case CommActionType_e.COM_Acknowledge_AlarmsResume_Command, CommActionType_e.COM_Acknowledge_All_AlarmsResume_Command
                isDone = CommServer.CancelSuspendIrrigation(address)
        End Select
        If isDone AndAlso readAlarms Then isDone = PerformModeAlarmCom(cntrlr, Nothing)
        Return isDone
    End Function

    ''' <summary>Turns the controller's communication off (mutes it).</summary>
    Private Function DisableComToSite(ByVal acc As ACCController) As Boolean
        Return CommServer.Mute(acc.ControllerAddress)
    End Function

    ''' <summary>
    ''' The exchange that follows a season adjust stored on the controller: the value is sent.
    ''' </summary>
    Private Function EstablishConnection(ByVal acc As ACCController) As Boolean
        Return SetGlobalSeasonalAdjust(acc)
    End Function

    ''' <summary>Requests the controller's current status (mode alarms and logs).</summary>
    Private Function GetControllerStatus(ByVal acc As ACCController, ByVal isSync As Boolean) As Boolean
        Return PerformModeAlarmCom(acc, Nothing)
    End Function

    ''' <summary>Reads the controller's clock with its globals.</summary>
    Private Function GetNewClock(ByVal cont As ACCController) As Boolean
        Return LoadControllerGlobals(cont)
    End Function

    ' The ACC holds no controller name and no pump access password that the comm server can
    ' read or set, so these steps fail and the caller queues the correction.
    Private Function GetControllerName(ByVal cont As ACCController) As Boolean
        Return False
    End Function
    Private Function SetControllerName(ByVal cont As ACCController) As Boolean
        Return False
    End Function
    Private Function IsPumpAccessMaster(ByVal cont As ACCController) As Boolean
        Return False
    End Function

    ''' <summary>True when the controller runs in the stack mode set for it.</summary>
    Private Function IsControllerMode(ByVal cont As ACCController) As Boolean
        Return LoadControllerGlobals(cont) AndAlso CInt(_EventModeGlobals.StackMode) = CInt(cont.ControllerMode)
    End Function

    ''' <summary>
    ''' Stamps the controller and its site with the time of this communication; with
    ''' storeFlowTotals the controller-level flow totals are stored under that time.
    ''' </summary>
    Private Sub UpdateLastCommTimeDB(ByVal acc As ACCController, ByVal storeFlowTotals As Boolean)
        acc.LastCommTimeRaw = Now
        acc.LastCommTime = Now.ToShortDateString & " @ " & Now.ToLongTimeString
        acc.Site.LastCommTime = acc.LastCommTime
        If storeFlowTotals Then IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddACCControllerLevelFlowHistories(Nothing, acc)
    End Sub

    ''' <summary>
    ''' Sends the controller its global data at once and marks the download. The list is the set
    ''' of controllers the action was given, or Nothing for all.
    ''' </summary>
    Private Function DownloadImmediateSafes(ByVal acc As ACCController, ByVal devices As IList) As Boolean
        acc.DownloadSucceeded = GlobalSYNCStateMachine(acc) = SendGlobalsResult.OK
        Return acc.DownloadSucceeded
    End Function

    ''' <summary>Sends the PC's date and time to the controller with its globals.</summary>
    Private Function SendDateTimeToController(ByVal acc As ACCController) As SendGlobalsResult
        Return GlobalSYNCStateMachine(acc)
    End Function

    ''' <summary>
    ''' Reads the flow detail of the last ACCFlowDetailDays days (or from fromDate) day by day;
    ''' each day is stored as it arrives. False when a day's read ended in a comm error.
    ''' </summary>
    Private Function SaveACCFlowDetail(ByVal acc As ACCController, ByVal fromDate As Nullable(Of Date)) As Boolean
        Dim firstDay As Date = If(fromDate.HasValue, fromDate.Value.Date, Today.AddDays(1 - mdlApplicationFeatures.ApplicationFeaturesManager.ACCFlowDetailDays))
        Dim isSaved As Boolean = True
        For dayIndex As Integer = 0 To CInt((Today - firstDay).TotalDays)
            If ComCancelled Then Return False
            If RetrieveFlowDetailForDay(ActiveCommand, acc, firstDay.AddDays(dayIndex)) Is Nothing AndAlso CommErrorOccurred() Then isSaved = False
        Next
        Return isSaved
    End Function

    ''' <summary>Reads the controller's mode alarms and event logs and hands them on.</summary>
    Private Sub RetrieveEventCount(ByVal acc As ACCController)
        PerformModeAlarmCom(acc, Nothing)
    End Sub

    ''' <summary>
    ''' Hands the mode alarms the listener just read (m_ModeAlarms) to the controller and its
    ''' listeners, as PerformModeAlarmCom does, and stamps the communication time.
    ''' </summary>
    Private Sub SyncSiteClientInfo(ByVal controller As ACCController, ByVal daysOffCancelled As Boolean)
        Dim modeAlarms As ACCModeAlarms = ConvertModeAlarms(m_ModeAlarms)
        modeAlarms.Controller = controller
        controller.ModeAlarms = modeAlarms
        RaiseEvent ControllerModeAlarmsRetrieved(Me, controller)
        UpdateLastCommTimeDB(controller, False)
    End Sub

    ''' <summary>Reads the current status of a listener controller.</summary>
    Private Function ConfigureFenlazoCurrent(ByVal controller As ACCController) As Boolean
        Return PerformModeAlarmCom(controller, Nothing)
    End Function

    ''' <summary>A custom manual can be started when it belongs to a controller and holds events.</summary>
    Private Function IsCustomManualValid(ByVal cm As CustomManual) As Boolean
        Return cm IsNot Nothing AndAlso cm.Controller IsNot Nothing AndAlso cm.CustomManualEvents.Count > 0
    End Function

    ''' <summary>Reads the station parameters of the retrieved controller's stations.</summary>
    Private Function SetupACCStationParameters(ByVal retrieved As ACCControllerRetrieved, ByRef stationParam As structStationParameters, ByVal stationCount As Integer) As Boolean
        stationParam.Count = CByte(stationCount)
        Return CommServer.GetStationParameters(CShort(retrieved.ControllerAddress), stationParam)
    End Function

    ''' <summary>True once the manager has no comm server left to retry on.</summary>
    Private Function Disposed() As Boolean
        Return CommServer Is Nothing
    End Function

    ''' <summary>The system event buffer of the ET retrieval; it is cleared before each station log.</summary>
    Private Events() As structSystemEventLog

    ''' <summary>The synchronisation is over once no command is active.</summary>
    Private ReadOnly Property SyncFinished() As Boolean
        Get
            Return ActiveCommand Is Nothing
        End Get
    End Property

    ''' <summary>Clears the last sent and returned messages before the next command goes out.</summary>
    Private Sub InitLastAttemptedCommand()
        AccCommServer.ClearLastSentAndReturned()
    End Sub

    ' The ACC controller holds no water budgets, water windows or global pump program, so none
    ' is pending; nor does it report pressure.
    Private Function SendWaterBudgets(ByVal o As ACCController) As Boolean
        Return False
    End Function
    Private Function SendWaterWindows(ByVal o As ACCController) As Boolean
        Return False
    End Function
    Private Function m_dlHasGlobalPumpProgram(ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function m_dlSendGlobalPumpProgram(ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function m_dlRetrievePressureData(ByVal controller As ACCController) As Boolean
        Return False
    End Function

    ''' <summary>Logs the flow unit the retrieval reads the controller's flows in.</summary>
    Private Sub SaveMulti(ByVal controller As ACCController)
        WriteToCommLog(controller.FullName & ": flow unit " & controller.WaterFlowUnits.ToString, False, controller.HasSeparateDebugFile)
    End Sub

    ''' <summary>Flows read from the controller are in its own unit: the factor applied is 1.</summary>
    Private Sub SetMultiplier(ByVal controller As ACCController)
        WriteToCommLog(controller.FullName & ": flow multiplier 1", False, controller.HasSeparateDebugFile)
    End Sub

    ''' <summary>Marks the retrieved copy, now attached to its controller, as retrieved.</summary>
    Private Sub InformTransfered(ByVal retrieved As ACCControllerRetrieved, ByVal controller As ACCController)
        retrieved.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Retrieved
        UpdateGUI(controller.FullName & ": " & I18n.GetString("SYNC_COMMAND_619"), CommMSGType_e.Debug, controller.Site, controller)
    End Sub

    ''' <summary>
    ''' Copies a program read from the controller onto its program: the overlap setting, the
    ''' schedule, the season adjust and the station delay, the reverse of SyncProgramData.
    ''' </summary>
    Private Sub ProcessCoreProgramData(ByVal program As structFCPProgram, ByVal acp As ACCProgram)
        acp.ProgramStackOverlapSetting = CType(program.Mode, ControllerEmulation.ProgramStackOverlapSetting)
        Select Case program.SchedType
            Case enumScheduleType.DayOfWeek
                acp.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.Weekday
                acp.ProgramSchedule.dayOfWeek = New Boolean() {program.Sunday, program.Monday, program.Tuesday, program.Wednesday, program.Thursday, program.Friday, program.Saturday}
            Case enumScheduleType.OddEven
                acp.ProgramSchedule.SchedMode = If(program.OddEven = enumOddEvenType.OddDays, IMMSEnums.ScheduleMode.OddEvenXDay, IMMSEnums.ScheduleMode.OddEvenDay)
            Case enumScheduleType.Interval
                acp.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.Interval
        End Select
        acp.ProgramSchedule.IntervalLength = program.IntervalLength
        acp.ProgramSchedule.RemainingDay = program.IntervalNextWater
        acp.SeasonAdjustMode = If(program.UseGlobalSeasonalAdjust, IMMSEnums.ACCSeasonAdjustMode.GlobalSetting, IMMSEnums.ACCSeasonAdjustMode.ProgramLevelSeasonAdjust_e)
        If Not program.UseGlobalSeasonalAdjust Then acp.SeasonAdjust = program.SeasonAdjust
        acp.StationDelay = program.StationAdvanceDelay
    End Sub

#End Region

#Region "Retries"

    ' Retries of sends the ACC comm server has: the station configuration and a program.
    Private Function SendConfiguration(ByVal controller As ACCController) As Boolean
        Return SetupACCTXStationParameters(controller)
    End Function
    Private Function SendProgram(ByVal controller As ACCController, ByVal program As ACCProgram) As Boolean
        Return SyncProgramData(program)
    End Function

    ' Retries of other controller families' sends: the ACC comm server has no such command, so
    ' the retry fails and the failure stays listed.
    Private Function RetrieveHourlyData(ByVal retrieved As ACCControllerRetrieved, ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function SendNetselTones(ByVal controller As ACCController, Optional ByVal notify As Boolean = True) As Boolean
        Return False
    End Function
    Private Function SendConditions(ByVal controller As ACCController, Optional ByVal notify As Boolean = True) As Boolean
        Return False
    End Function
    Private Function SendSecuritySetup(ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function SendDeadbandCoils(ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function SendCalendar(ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function SendAnalogCalibration(ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function SendShedSetup(ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function SendCommand(ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function SendCalibration(ByVal program As ACCProgram) As Boolean
        Return False
    End Function
    Private Function SendSeasonFinal(ByVal controller As ACCController) As Boolean
        Return False
    End Function
    Private Function RequestSeasonFinal(ByVal controller As ACCController) As Boolean
        Return False
    End Function

#End Region

End Class
