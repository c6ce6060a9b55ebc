' Turns menu, map and tree commands into communication actions and hands them to the system's
' communication manager. HandleCommunicationCommand is the entry point. When the manager reports
' Ready, it routes the command by its level to the system, site or controller handler, and that
' handler picks a case by the command value. Most cases build a new CommAction with an action
' type, a target device, a device type and port settings, sometimes filling it from a modal dialog
' first, then store it in priam.ComMGR.ActiveCommand and call ExecuteCommCommand. A dialog closed
' with anything but OK ends the handler without sending, and each handler's exceptions go to the
' module's shared error handler rather than back to the caller.
Imports App.Irrigation
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSTools
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports ControllerEmulation
Imports L337Toolkit

Public Module GUICommCommands

    ''' <summary>
    ''' Shared by the four public handlers. Each of their Catch blocks passes the exception here
    ''' with True, so a failed cast on the selected tree node, a dialog error or a manager error is
    ''' reported here and does not propagate to whoever raised the command.
    ''' </summary>
    Private ReadOnly _errorHandler As _
        UnexpectedExceptionHandler = New UnexpectedExceptionHandler("GUICommCommands")
    Dim WithEvents _frmFlowDetail As frmDisplayedFlowPoints

    ''' <summary>
    ''' Sends controller-level commands for the item held by cmdrTN. Most cases cast cmdrTN.IMMSItem
    ''' to ControllerBase, BController, ACCController or IController. A node of another type raises
    ''' InvalidCastException, which the Catch below reports, and no command reaches the
    ''' communication manager. ctrl, progIdx and showfrmprogonce are read only by the program
    ''' diagnostic. A Command value not listed here does nothing.
    ''' </summary>
    Public Sub HandleControllerCommand(ByVal imscmd As IMMSCommand, _
                                            ByVal cmdrTN As CommanderTreenode, _
                                            ByVal priam As IMMSSystem, _
                                            Optional ByVal ctrl As ControllerBase = Nothing, _
                                            Optional ByVal progIdx As Integer = 0, Optional ByVal showfrmprogonce As Boolean = False)

        ' Every path below ends in one of three ways: it sends one command, it leaves through Exit
        ' Sub, or it jumps to Exit_Sub after the Try. Exceptions from casts, dialogs or the
        ' manager all land in the single Catch at the end.
        Try
            ' Declared once per call, but each sending case assigns its own New instance, so no
            ' data from another case or an earlier call is carried over.
            Dim CmdAction As CommAction
            Select Case imscmd.Command
                Case IMMSEnums.IMMSMenuCommand_e.btnAllStopACC
                    CmdAction = New CommAction
                    CmdAction.DevType = DeviceType_e.ACC
                    CmdAction.Action = CommActionType_e.StartStopAllACCFlow
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Cast to ControllerBase rather than a concrete type so both ACC and
                    ' conventional controllers reach the site lookup. The ACC port settings chosen
                    ' next are replaced below when the item is a BController.
                    Dim sacc As SiteBase = CType(cmdrTN.IMMSItem, ControllerBase).Site
                    CmdAction.PortSettings = GetACCSitePortSettings(sacc)
                    ' The STOP a conventional controller's model change sends goes to the
                    ' conventional manager, over its site's port.
                    If TypeOf (cmdrTN.IMMSItem) Is BController Then
                        CmdAction.DevType = DeviceType_e.Conventional
                        CmdAction.PortSettings = GetPortSettings(sacc)
                    End If
                    ' ExecuteCommCommand takes no arguments, so ActiveCommand must be assigned
                    ' before it is called. The CType is a cast to the type CmdAction already has,
                    ' and the same two-step hand-off closes every sending case in the module.
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()
                Case IMMSEnums.IMMSMenuCommand_e.btnClearETFault
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.ClearSensorFault
                    CmdAction.DevType = DeviceType_e.Conventional
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Casts DevRef to BController, so only a conventional controller passes. An
                    ' ACC controller raises InvalidCastException here, before ActiveCommand is
                    ' touched.
                    Dim Site As SiteBase = CType(CmdAction.DevRef, BController).Site
                    CmdAction.PortSettings = GetPortSettings(Site)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()
                Case IMMSEnums.IMMSMenuCommand_e.btnClearETHiFlowMP
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.ClearHighFlowWarning
                    CmdAction.DevType = DeviceType_e.ACC
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Two casts in a row: the item must be an ACCController and its Site must be a
                    ' SiteACC. If either fails, InvalidCastException ends the case before anything
                    ' is queued.
                    Dim sacc As SiteACC = CType(CType(CmdAction.DevRef, ACCController).Site, SiteACC)
                    CmdAction.PortSettings = GetACCSitePortSettings(sacc)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()
                Case IMMSEnums.IMMSMenuCommand_e.btnClearSiteHiFlow
                    CmdAction = New CommAction
                    ' Within the controller handler, SwitchToHomeScreen is cleared only by this
                    ' case and the four sensor enable cases. Every other controller case leaves
                    ' whatever value a new CommAction starts with.
                    CmdAction.SwitchToHomeScreen = False
                    CmdAction.Action = CommActionType_e.ClearSiteHiFlow
                    CmdAction.DevType = DeviceType_e.ACC
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    Dim sacc As SiteBase = CType(cmdrTN.IMMSItem, ControllerBase).Site
                    CmdAction.PortSettings = GetACCSitePortSettings(sacc)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()
                Case IMMSEnums.IMMSMenuCommand_e.btnClickDoorLatch
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.ClickDoorLatch
                    ' DevType is fixed to ACC with no test of the controller type. Only the
                    ' ControllerBase cast below can reject the item, so a conventional controller
                    ' is still sent as an ACC door latch action.
                    CmdAction.DevType = DeviceType_e.ACC
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    Dim site As SiteBase = CType(cmdrTN.IMMSItem, ControllerBase).Site
                    CmdAction.PortSettings = GetACCSitePortSettings(site)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()
                Case IMMSEnums.IMMSMenuCommand_e.btnCntrlCommOnOff
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.CntrlCommOnOff
                    CmdAction.DevType = DeviceType_e.Conventional
                    CmdAction.DevRef = cmdrTN.IMMSItem

                    Dim frmdoo As New frmOnOff
                    ' The map offers on/off on ACC controllers too; they go to the ACC manager.
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then CmdAction.DevType = DeviceType_e.ACC
                    CmdAction.PortSettings = GetPortSettings(CType(CmdAction.DevRef, ControllerBase).Site)

                    frmdoo.StartPosition = FormStartPosition.CenterScreen

                    frmdoo.CommandObject = CType(CmdAction.DevRef, ISystemDevice)
                    ' Any result but OK disposes the dialog and jumps to Exit_Sub past the Catch,
                    ' so no command is queued. Only OK continues to the send.
                    If frmdoo.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        frmdoo.Dispose()
                        GoTo Exit_Sub
                    End If
                    ' A failure while disposing is swallowed so the on/off choice already made is
                    ' still sent. OnOffData is read from the form after this Dispose call.
                    Try
                        If frmdoo IsNot Nothing Then frmdoo.Dispose()
                    Catch ex As Exception
                    End Try
                    CmdAction.CmdData = frmdoo.OnOffData
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnCntrlOffDays
                    ' The dialog runs before any CommAction exists, so a cancelled off-days choice
                    ' leaves nothing half-built.
                    Dim setoffdays As New frmACCOffDays()
                    ' IsSiCi is set only for this controller off-days dialog. The lock-off-days
                    ' case below shows the same form without it and without centring.
                    setoffdays.IsSiCi = True
                    setoffdays.StartPosition = FormStartPosition.CenterScreen

                    If setoffdays.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        setoffdays.Dispose()
                        GoTo Exit_Sub
                    End If
                    Try
                        If setoffdays IsNot Nothing Then setoffdays.Dispose()
                    Catch ex As Exception
                    End Try
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.CntrlOffDays
                    CmdAction.DevType = DeviceType_e.Conventional
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' The menus offer these off days on ACC controllers as well: they go to the ACC
                    ' manager over their site's port, as the lock-off-days case below sends them.
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then CmdAction.DevType = DeviceType_e.ACC
                    CmdAction.PortSettings = GetPortSettings(CType(CmdAction.DevRef, ControllerBase).Site)
                    ' DaysOFF becomes the payload. It is read from the dialog after the Dispose in
                    ' the Try above.
                    CmdAction.CmdData = setoffdays.DaysOFF
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()
                Case IMMSEnums.IMMSMenuCommand_e.btnCntrlReadCurrents
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.CntrlReadCurrents
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Only an ACC controller gets DevType and PortSettings here. For any other
                    ' item both stay as a new CommAction holds them, and the action is still
                    ' queued with them unset.
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnCntrlProgAdvance

                Case IMMSEnums.IMMSMenuCommand_e.btnCntrLockOffDays
                    Dim setoffdays As New frmACCOffDays()
                    ' Same off-days form as btnCntrlOffDays, shown without IsSiCi. A result other
                    ' than OK ends the handler before the action is built.
                    If setoffdays.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        setoffdays.Dispose()
                        GoTo Exit_Sub
                    End If
                    Try
                        If setoffdays IsNot Nothing Then setoffdays.Dispose()
                    Catch ex As Exception
                    End Try
                    CmdAction = New CommAction
                    CmdAction.CmdData = setoffdays.DaysOFF
                    CmdAction.Action = CommActionType_e.CntrlLockOffDays
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Same ACC-only setup as the read-currents case. For a non-ACC controller, the
                    ' lock-off days are sent with DevType and PortSettings left untouched.
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnCntrReqTest
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.CntrReqTest
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' The test request uses the ACC-only setup of the neighbouring cases: type and
                    ' port are filled in only when the item is an ACCController.
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnCntrSetClockBy
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.CntrSetClockBy
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Setting the clock by an offset follows the same ACC-only pattern. No payload
                    ' is attached, so CmdData keeps its initial value.
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnCntrSetClockTo
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.CntrSetClockTo
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' The set-clock-to case mirrors set-clock-by, with only the action type
                    ' changed.
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnCntrVarySystemVoltage
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.CntrVarySystemVoltage
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' The voltage variation request also fills type and port only for an
                    ' ACCController, and it carries no CmdData.
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()
                Case IMMSEnums.IMMSMenuCommand_e.btnCommStat
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.DiagCommStat
                    CmdAction.DevType = DeviceType_e.Conventional
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' The communication statistics diagnostic accepts only a BController, because
                    ' of this cast. Any other item is reported through the Catch and nothing is
                    ' sent.
                    Dim Site As SiteBase = CType(CmdAction.DevRef, BController).Site
                    CmdAction.PortSettings = GetPortSettings(Site)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnDiagFlow
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.DiagFlow
                    CmdAction.DevType = DeviceType_e.Conventional
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' The flow diagnostic has the same BController-only cast and the site-based
                    ' conventional port settings as the statistics case above.
                    Dim Site As SiteBase = CType(CmdAction.DevRef, BController).Site
                    CmdAction.PortSettings = GetPortSettings(Site)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnDiagProgram
                    Dim progSelector As New frmProgramSel()
                    progSelector.StartPosition = FormStartPosition.CenterScreen
                    ' With showfrmprogonce True, this selector is shown through its ShowDialog
                    ' overload that takes ctrl and progIdx. Otherwise the new instance is disposed
                    ' at once and CommandHandlers.ShowProgramSelector supplies the form for the
                    ' tree node.
                    If (showfrmprogonce) Then
                        progSelector.ShowDialog(ctrl, progIdx)
                    Else
                        progSelector.Dispose()
                        ' The returned object is cast to frmProgramSel. The checks below read
                        ' Cancelled and SelectedProgram from it straight away, whichever branch
                        ' produced it.
                        progSelector = CType(CommandHandlers.ShowProgramSelector(cmdrTN), frmProgramSel)
                    End If
                    ' A cancelled selector, or one with no program picked, ends the handler
                    ' without sending. OrElse skips the SelectedProgram test once Cancelled is
                    ' True.
                    If progSelector.Cancelled OrElse progSelector.SelectedProgram Is Nothing Then
                        progSelector.Dispose()
                        GoTo Exit_Sub
                    End If
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.DiagProgram
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.CmdData = progSelector.SelectedProgram
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                    Else
                        CmdAction.DevType = DeviceType_e.Conventional
                        ' For a non-ACC controller, the port settings come from the controller
                        ' itself here, not from its Site as in most other controller cases.
                        CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                    End If
                    Try
                        If progSelector IsNot Nothing Then progSelector.Dispose()
                    Catch ex As Exception
                    End Try
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnDiagStation
                    ' Without a Tag, the station comes from the station selector dialog. With a
                    ' Tag, the Tag itself becomes CmdData and only the runtime is asked for.
                    If imscmd.Tag Is Nothing Then
                        Dim frmstat As frmStationSel = CommandHandlers.ShowStationSelector(cmdrTN)
                        ' ShowStationSelector returns the form, and its DialogResult decides. Any
                        ' result but OK skips the send, and the form is disposed below in both
                        ' outcomes.
                        If frmstat.DialogResult = Windows.Forms.DialogResult.OK Then
                            CmdAction = New CommAction
                            CmdAction.Action = CommActionType_e.DiagStation
                            CmdAction.DevRef = cmdrTN.IMMSItem
                            CmdAction.CmdData = frmstat.SelectedStation
                            If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                                CmdAction.DevType = DeviceType_e.ACC
                                CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                                ' ACC runtimes are stored as entered, while conventional ones are
                                ' multiplied by 60 into seconds. CShort throws OverflowException
                                ' above 32767, so a conventional runtime of 547 (547 × 60 = 32820)
                                ' is reported by the Catch and never sent.
                                frmstat.SelectedStation.RuntimeInSeconds = CShort(frmstat.Runtime)
                            Else
                                frmstat.SelectedStation.RuntimeInSeconds = CShort(frmstat.Runtime * 60)
                                CmdAction.DevType = DeviceType_e.Conventional
                                CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                            End If
                            priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                            priam.ComMGR.ExecuteCommCommand()
                        End If
                        frmstat.Dispose()
                    Else
                        ' The tagged path casts the item to ControllerBase before any dialog, so a
                        ' node that is not a controller fails here without showing the runtime
                        ' form.
                        Dim ctrlr As ControllerBase = CType(cmdrTN.IMMSItem, ControllerBase)
                        CmdAction = New CommAction()
                        CmdAction.Action = CommActionType_e.DiagStation
                        CmdAction.DevRef = cmdrTN.IMMSItem
                        CmdAction.CmdData = imscmd.Tag
                        Using setTime As New frmInputSetting()
                        setTime.Controller = ctrlr
                        ' The allowed range follows the controller held by cmdrTN.IMMSItem: 1 to
                        ' 360 for an ACC controller and 1 to 30 for any other controller.
                        If TypeOf (ctrlr) Is ACCController Then
                            setTime.Min = 1
                            setTime.Max = 360
                        Else
                            setTime.Min = 1
                            setTime.Max = 30
                        End If
                        ' Only OK sends. The Using block disposes the runtime form on every path
                        ' out, including an exception thrown while building the command.
                        If setTime.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ' Runtime is converted with CInt and then scaled as in the untagged
                            ' path. An ACC value is kept as given, up to 360, and a conventional
                            ' one is multiplied by 60, so the maximum of 30 becomes 1800.
                            Dim minutes As Integer = CInt(setTime.Runtime)
                            If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                                CmdAction.DevType = DeviceType_e.ACC
                                CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                                ' DirectCast needs the Tag to implement IManualStationStart. Any
                                ' other Tag raises InvalidCastException after the user has already
                                ' confirmed the runtime.
                                DirectCast(CmdAction.CmdData, IManualStationStart).RuntimeInSeconds = CShort(minutes)
                            Else
                                DirectCast(CmdAction.CmdData, IManualStationStart).RuntimeInSeconds = CShort(minutes * 60)
                                CmdAction.DevType = DeviceType_e.Conventional
                                CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                            End If
                            priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                            priam.ComMGR.ExecuteCommCommand()
                        End If
                        End Using
                    End If


                Case IMMSEnums.IMMSMenuCommand_e.btnCntrlSeasonalAdjust
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.CntrlSeasonalAdjust
                    CmdAction.DevRef = cmdrTN.IMMSItem

                    Dim AVF As frmSetSeasonAdjust
                    AVF = New frmSetSeasonAdjust

                    ' The dialog's starting value follows the controller type. The controller's
                    ' current SeasonAdjust seeds the ACC default or the legacy default, never
                    ' both.
                    If TypeOf cmdrTN.IMMSItem Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                        AVF.DefaultACCSeasonAdjust = DirectCast(CmdAction.DevRef, ControllerBase).SeasonAdjust
                    Else
                        CmdAction.DevType = DeviceType_e.Conventional
                        CmdAction.PortSettings = GetPortSettings(CType(CmdAction.DevRef, BController).Site)
                        AVF.DefaultLegacySeasonAdjust = DirectCast(CmdAction.DevRef, ControllerBase).SeasonAdjust
                    End If
                    ' The dialog receives CmdAction itself, and this case assigns no CmdData of
                    ' its own. The site case, by contrast, copies SeasonAdjustValues after its
                    ' dialog closes.
                    AVF.ShowDialog(CmdAction)
                    If AVF.DialogResult <> Windows.Forms.DialogResult.OK Then
                        AVF.Dispose()
                        GoTo Exit_Sub
                    End If
                    Try
                        If AVF IsNot Nothing Then AVF.Dispose()
                    Catch ex As Exception
                    End Try
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()
                    ' update the program dialog no matter what object was selected for seasonal adjust
                    priam.UpdateProgramHeader()

                ' The four enable cases target imscmd.ObjectRef instead of the tree node, as a
                ' Sensor device, and take ACC site port settings from that object. They differ
                ' only in the action type.
                Case IMMSEnums.IMMSMenuCommand_e.btnEnableET
                    CmdAction = New CommAction
                    CmdAction.SwitchToHomeScreen = False
                    CmdAction.Action = CommActionType_e.EnableOrDisableET
                    CmdAction.DevRef = imscmd.ObjectRef
                    CmdAction.DevType = DeviceType_e.Sensor
                    CmdAction.PortSettings = GetACCSitePortSettings(CmdAction.DevRef)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnEnableFlow
                    CmdAction = New CommAction
                    CmdAction.SwitchToHomeScreen = False
                    CmdAction.Action = CommActionType_e.EnableOrDisableFlow
                    CmdAction.DevRef = imscmd.ObjectRef
                    CmdAction.DevType = DeviceType_e.Sensor
                    CmdAction.PortSettings = GetACCSitePortSettings(CmdAction.DevRef)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnEnablePressure
                    CmdAction = New CommAction
                    CmdAction.SwitchToHomeScreen = False
                    CmdAction.Action = CommActionType_e.EnableOrDisablePress
                    CmdAction.DevRef = imscmd.ObjectRef
                    CmdAction.DevType = DeviceType_e.Sensor
                    CmdAction.PortSettings = GetACCSitePortSettings(CmdAction.DevRef)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnEnableSensor
                    CmdAction = New CommAction
                    CmdAction.SwitchToHomeScreen = False
                    CmdAction.Action = CommActionType_e.EnableOrDisableSensor
                    CmdAction.DevRef = imscmd.ObjectRef
                    CmdAction.DevType = DeviceType_e.Sensor
                    CmdAction.PortSettings = GetACCSitePortSettings(CmdAction.DevRef)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                ' Show flow point and read flow point choose ACC or conventional from the item. A
                ' non-ACC item must be a BController, or the cast in the Else branch throws and
                ' nothing is sent.
                Case IMMSEnums.IMMSMenuCommand_e.btnFloMV
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.ShowFlowPoint
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                    Else
                        CmdAction.DevType = DeviceType_e.Conventional
                        CmdAction.PortSettings = GetPortSettings(CType(CmdAction.DevRef, BController).Site)
                    End If

                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnReadFloMV
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.ReadFlowPoint
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, ACCController).Site)
                    Else
                        CmdAction.DevType = DeviceType_e.Conventional
                        CmdAction.PortSettings = GetPortSettings(CType(CmdAction.DevRef, BController).Site)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnImmediate
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.ImmediateIrrigation
                    CmdAction.DevType = DeviceType_e.ACC
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Immediate irrigation is sent with DevType fixed to ACC and port settings
                    ' from the controller's Site. Only the ControllerBase cast can reject the
                    ' item.
                    Dim Site As SiteBase = CType(cmdrTN.IMMSItem, ControllerBase).Site
                    CmdAction.PortSettings = GetACCSitePortSettings(Site)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnSetClock
                    CmdAction = New CommAction
                    CmdAction.DevType = DeviceType_e.ACC
                    CmdAction.Action = CommActionType_e.SetACCClockToPC
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Setting the ACC clock from the PC follows the same fixed ACC setup as
                    ' immediate irrigation.
                    Dim Site As SiteBase = CType(cmdrTN.IMMSItem, ControllerBase).Site
                    CmdAction.PortSettings = GetACCSitePortSettings(Site)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.CommControllerSynch_e, IMMSEnums.IMMSMenuCommand_e.CommControllerClearDisplayMessages_e, _
                     IMMSEnums.IMMSMenuCommand_e.CommControllerSetPauseMode_e, IMMSEnums.IMMSMenuCommand_e.CommControllerCancelPauseMode_e, _
                     IMMSEnums.IMMSMenuCommand_e.CommControllerCancelProgrammableOff_e, IMMSEnums.IMMSMenuCommand_e.CommControllerRepair_e, _
                     IMMSEnums.IMMSMenuCommand_e.CommControllerConfigure_e, IMMSEnums.IMMSMenuCommand_e.CommControllerConfigureFlowSensor_e, _
                     IMMSEnums.IMMSMenuCommand_e.CommControllerRetrieveETandRainAccumulations, IMMSEnums.IMMSMenuCommand_e.CommControllerRainOff_e
                    ' This version's controller commands from the menus, map and settings screens:
                    ' each sends the controller action of its name.
                    CmdAction = New CommAction
                    ' CommActionOf has a mapping for every command listed in this Case, so Action
                    ' never falls to the enum's zero value here.
                    CmdAction.Action = CommActionOf(imscmd.Command)
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    If TypeOf (cmdrTN.IMMSItem) Is ACCController Then
                        CmdAction.DevType = DeviceType_e.ACC
                    Else
                        CmdAction.DevType = DeviceType_e.Conventional
                    End If
                    ' Both controller kinds use GetPortSettings on their Site in this group. Most
                    ' single cases above use GetACCSitePortSettings for an ACC controller instead.
                    CmdAction.PortSettings = GetPortSettings(CType(CmdAction.DevRef, ControllerBase).Site)
                    ' Rain off asks for its days first, as the site and system rain off do.
                    If CmdAction.Action = CommActionType_e.ControllerRainOff Then
                        Dim rainOff As New frmRainOffDays
                        rainOff.StartPosition = FormStartPosition.CenterScreen
                        rainOff.CommandObject = CType(CmdAction.DevRef, ISystemDevice)
                        ' Cancelling the days dialog ends the handler with the action built but
                        ' never placed in ActiveCommand.
                        If rainOff.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                            rainOff.Dispose()
                            GoTo Exit_Sub
                        End If
                        CmdAction.CmdData = rainOff.RainOffDays
                        rainOff.Dispose()
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.CommControllerRunCustomManual_e, IMMSEnums.IMMSMenuCommand_e.CommControllerSendCustomManual_e, _
                     IMMSEnums.IMMSMenuCommand_e.CommControllerStartCustomManual_e, IMMSEnums.IMMSMenuCommand_e.CommControllerSendCustomManuals_e
                    ' The custom manual screen's commands carry their manual, or to send them all
                    ' the ACC controller, in ObjectRef; no tree node comes with them.
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionOf(imscmd.Command)
                    ' DevRef is the ObjectRef itself, so the manager receives either the
                    ' CustomManual or the controller as the device, always typed ACC.
                    CmdAction.DevRef = imscmd.ObjectRef
                    CmdAction.DevType = DeviceType_e.ACC
                    ' When a CustomManual is passed, port settings come from its Controller. Any
                    ' other ObjectRef is handed to GetACCSitePortSettings directly.
                    If TypeOf imscmd.ObjectRef Is CustomManual Then
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(imscmd.ObjectRef, CustomManual).Controller)
                    Else
                        CmdAction.PortSettings = GetACCSitePortSettings(imscmd.ObjectRef)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.ControllerFlowTotals
                    ' The map's flow totals of a controller, read as the flow totals screen reads
                    ' them for the controllers it lists.
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.DO_ACCESS_GET_FLOW_TOTALS
                    ' The system, not the controller, is the device here. The controller travels
                    ' as the single entry of a FlowTotalsParameters, with ISACCOnly set, and no
                    ' PortSettings is assigned.
                    CmdAction.DevRef = priam
                    CmdAction.DevType = DeviceType_e.System
                    Dim flowTotals As New FlowTotalsParameters
                    ' The CType to IController throws for an item that does not implement it, so
                    ' only such nodes can request flow totals.
                    flowTotals.Add(CType(cmdrTN.IMMSItem, IController))
                    CmdAction.CmdData = flowTotals
                    CmdAction.ISACCOnly = True
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnShowFlowPoints

                    Using dlgshowFlow As New frmDisplayedFlowPoints()

                        ' Checked inside the Using, so Exit Sub still disposes the dialog created
                        ' just above.
                        If cmdrTN Is Nothing OrElse cmdrTN.IMMSItem Is Nothing Then
                            Exit Sub
                        End If
                        ' Shown modally with the system and the controller. This case queues no
                        ' command of its own.
                        dlgshowFlow.ShowDialog(priam, CType(cmdrTN.IMMSItem, IController))
                    End Using

                Case IMMSEnums.IMMSMenuCommand_e.Cancel
                    Exit Sub

                Case IMMSEnums.IMMSMenuCommand_e.btnAddSensor,
                    IMMSEnums.IMMSMenuCommand_e.btnSetAlert,
                    IMMSEnums.IMMSMenuCommand_e.btnClearAllET_SiteHiFlowLock_SensorDeviceAlerts,
                    IMMSEnums.IMMSMenuCommand_e.btnSetStartTime,
                    IMMSEnums.IMMSMenuCommand_e.btnHIstop,
                    IMMSEnums.IMMSMenuCommand_e.btnDiagnostic,
                    IMMSEnums.IMMSMenuCommand_e.btnRTuploading,
                    IMMSEnums.IMMSMenuCommand_e.btnRTuploadAll
                    ' These commands, like Cancel above, return at once, and no CommAction is
                    ' built for them in this handler.
                    Exit Sub
            End Select

        Catch ex As Exception
            ' Cancelled dialogs never reach this Catch: they jump to Exit_Sub, which sits after
            ' End Try.
            _errorHandler.HandleException(ex, True)
        End Try
' GoTo from inside the Try lands here, so every cancelled path simply returns without touching the
' error handler.
Exit_Sub:
    End Sub

    ''' <summary>
    ''' Sends site-level commands for the site held by cmdrTN.IMMSItem. Most cases test the type: a
    ''' SiteACC uses GetACCSitePortSettings and another SiteBase uses GetPortSettings. Lock off
    ''' days, purge and read currents cast straight to SiteACC, so on any other site they fail with
    ''' InvalidCastException, which the Catch reports. A command value not listed does nothing.
    ''' </summary>
    Public Sub HandleSiteCommand(ByVal imscmd As IMMSCommand, _
                                            ByVal cmdrTN As CommanderTreenode, _
                                            ByVal priam As IMMSSystem, _
                                            Optional ByVal ctrl As ControllerBase = Nothing, _
                                            Optional ByVal progIdx As Integer = 0, Optional ByVal showfrmprogonce As Boolean = False)
        Try
            Dim CmdAction As CommAction
            Select Case imscmd.Command
                Case IMMSEnums.IMMSMenuCommand_e.btnAllMasterON
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.StartStopMasterValves
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' SiteACC is tested before SiteBase. If SiteACC derives from SiteBase, this
                    ' order is what keeps ACC sites out of the conventional branch. An item that
                    ' is neither gets no DevType or PortSettings and is still sent.
                    If TypeOf (cmdrTN.IMMSItem) Is SiteACC Then
                        CmdAction.DevType = DeviceType_e.SiteACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CmdAction.DevRef)
                    ElseIf TypeOf (cmdrTN.IMMSItem) Is SiteBase Then
                        CmdAction.DevType = DeviceType_e.SiteConventional
                        CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnAllStop
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.AllStop
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Same SiteACC-then-SiteBase test as the master valve case, applied before the
                    ' on/off dialog is shown.
                    If TypeOf (cmdrTN.IMMSItem) Is SiteACC Then
                        CmdAction.DevType = DeviceType_e.SiteACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CmdAction.DevRef)
                    ElseIf TypeOf (cmdrTN.IMMSItem) Is SiteBase Then
                        CmdAction.DevType = DeviceType_e.SiteConventional
                        CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                    End If
                    ' The on/off dialog runs after the target is set up, with the site as
                    ' CommandObject. Only OK sends, with OnOffData as the payload.
                    Dim onoffdlg As New frmOnOff
                    onoffdlg.StartPosition = FormStartPosition.CenterScreen
                    onoffdlg.CommandObject = CType(CmdAction.DevRef, ISystemDevice)
                    If onoffdlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        onoffdlg.Dispose()
                        GoTo Exit_Sub
                    End If
                    CmdAction.CmdData = onoffdlg.OnOffData
                    onoffdlg.Dispose()
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnGoOut
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SiteRainOffDays
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Only a SiteConventional site acts on this command. For any other site the
                    ' case ends with no dialog and no send.
                    If TypeOf (cmdrTN.IMMSItem) Is SiteConventional Then
                        CmdAction.DevType = DeviceType_e.SiteConventional
                        CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                        Dim out As New frmRainOffDays

                        out.StartPosition = FormStartPosition.CenterScreen
                        out.CommandObject = CType(CmdAction.DevRef, ISystemDevice)
                        ' OK stores the rain-off days and sends. Any other result skips the send,
                        ' but the form is disposed either way.
                        If out.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            CmdAction.CmdData = out.RainOffDays
                            priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                            priam.ComMGR.ExecuteCommCommand()
                        End If
                        out.Dispose()
                    End If

                Case IMMSEnums.IMMSMenuCommand_e.btnPOut2
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SiteSeasonalAdjust
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Anything that is not a SiteACC, including a node that is not a site, goes
                    ' down the conventional branch here.
                    If TypeOf (cmdrTN.IMMSItem) Is SiteACC Then
                        CmdAction.DevType = DeviceType_e.SiteACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CmdAction.DevRef)
                    Else
                        CmdAction.DevType = DeviceType_e.SiteConventional
                        CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                    End If
                    Dim AVD As New frmSetSeasonAdjust

                    ' Both defaults are fixed at 100 here, instead of being read from the site the
                    ' way the controller case reads SeasonAdjust.
                    AVD.DefaultACCSeasonAdjust = 100
                    AVD.DefaultLegacySeasonAdjust = 100
                    AVD.ShowDialog(CmdAction)
                    If AVD.DialogResult <> Windows.Forms.DialogResult.OK Then
                        AVD.Dispose()
                        GoTo Exit_Sub
                    Else
                        ' The adjustment values are copied from the dialog before it is disposed,
                        ' then sent as the payload.
                        CmdAction.CmdData = AVD.SeasonAdjustValues
                        AVD.Dispose()
                        priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                        priam.ComMGR.ExecuteCommCommand()
                    End If

                Case IMMSEnums.IMMSMenuCommand_e.btnSiteClearFaults
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SiteClearFaults
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Fault clearing uses the same SiteACC-then-SiteBase test, and no payload is
                    ' attached.
                    If TypeOf (cmdrTN.IMMSItem) Is SiteACC Then
                        CmdAction.DevType = DeviceType_e.SiteACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CmdAction.DevRef)
                    ElseIf TypeOf (cmdrTN.IMMSItem) Is SiteBase Then
                        CmdAction.DevType = DeviceType_e.SiteConventional
                        CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnGOut2
                    Dim out As New frmACCOffDays

                    ' The dialog comes first: the CommAction is built only after OK, and DaysOFF
                    ' is read before Dispose.
                    If out.ShowDialog <> Windows.Forms.DialogResult.OK Then
                        out.Dispose()
                        GoTo Exit_Sub
                    End If
                    CmdAction = New CommAction
                    CmdAction.CmdData = out.DaysOFF
                    out.Dispose()
                    CmdAction.Action = CommActionType_e.SiteOffDays
                    CmdAction.DevRef = cmdrTN.IMMSItem

                    ' Only a SiteACC gets DevType and PortSettings. Another site type is queued
                    ' with both left as a new CommAction holds them.
                    If TypeOf (cmdrTN.IMMSItem) Is SiteACC Then
                        CmdAction.DevType = DeviceType_e.SiteACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CType(CmdAction.DevRef, SiteACC))
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnSiteLockOffDays
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SiteLockOffDays
                    CmdAction.DevType = DeviceType_e.SiteACC
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' A direct cast to SiteACC: a conventional site throws InvalidCastException
                    ' here and nothing is sent.
                    Dim acc As SiteACC = CType(cmdrTN.IMMSItem, SiteACC)
                    CmdAction.PortSettings = GetACCSitePortSettings(acc)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnPurgeSystem
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SitePurgeSystem
                    CmdAction.DevType = DeviceType_e.SiteACC
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' The purge request has the same SiteACC-only cast and fixed SiteACC type as
                    ' lock off days.
                    Dim acc As SiteACC = CType(cmdrTN.IMMSItem, SiteACC)
                    CmdAction.PortSettings = GetACCSitePortSettings(acc)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnResetPumpDelay
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SiteResetPumpDelay
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Resetting the pump delay uses the two-way type test, so conventional sites
                    ' are accepted as well.
                    If TypeOf (cmdrTN.IMMSItem) Is SiteACC Then
                        CmdAction.DevType = DeviceType_e.SiteACC
                        CmdAction.PortSettings = GetACCSitePortSettings(CmdAction.DevRef)
                    ElseIf TypeOf (cmdrTN.IMMSItem) Is SiteBase Then
                        CmdAction.DevType = DeviceType_e.SiteConventional
                        CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                    End If
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnSiteReadCurrents
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SiteReadCurrents
                    CmdAction.DevType = DeviceType_e.SiteACC
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    ' Read currents casts to SiteACC too, so this request reaches ACC sites only.
                    Dim acc As SiteACC = CType(cmdrTN.IMMSItem, SiteACC)
                    CmdAction.PortSettings = GetACCSitePortSettings(acc)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnMasterVOnOFF

                Case IMMSEnums.IMMSMenuCommand_e.CommSiteDateTime_e, IMMSEnums.IMMSMenuCommand_e.CommSiteCommCheck_e, _
                     IMMSEnums.IMMSMenuCommand_e.CommSiteCancelProgrammableOff_e, IMMSEnums.IMMSMenuCommand_e.CommSiteStopIrrigation_e, _
                     IMMSEnums.IMMSMenuCommand_e.CommSiteSynch_e
                    ' This version's site commands from the menus: each sends the site action of
                    ' its name.
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionOf(imscmd.Command)
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    If TypeOf (cmdrTN.IMMSItem) Is SiteACC Then
                        CmdAction.DevType = DeviceType_e.SiteACC
                    Else
                        CmdAction.DevType = DeviceType_e.SiteConventional
                    End If
                    ' Both site kinds use GetPortSettings on the site itself in this group, unlike
                    ' the type-tested cases above, which use GetACCSitePortSettings for a SiteACC.
                    CmdAction.PortSettings = GetPortSettings(CmdAction.DevRef)
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

            End Select

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
Exit_Sub:
    End Sub

    ''' <summary>
    ''' The action each of this version's system, site and controller commands sends, for the
    ''' commands the other version's Cases don't cover.
    ''' </summary>
    Private Function CommActionOf(ByVal command As IMMSEnums.IMMSMenuCommand_e) As CommActionType_e
        ' Each Case returns the action of the matching name. With no match, the Function ends
        ' without a Return and yields the zero value of CommActionType_e. The callers pass only
        ' the 19 commands listed: 10 controller commands, 4 custom manual commands and 5 site
        ' commands.
        Select Case command
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerSynch_e : Return CommActionType_e.ControllerSynch
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerClearDisplayMessages_e : Return CommActionType_e.ControllerClearDisplayMessages
            ' The names differ between the two enums: SetPauseMode maps to
            ' ControllerPauseIrrigation and CancelPauseMode to ControllerCancelPauseIrrigation.
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerSetPauseMode_e : Return CommActionType_e.ControllerPauseIrrigation
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerCancelPauseMode_e : Return CommActionType_e.ControllerCancelPauseIrrigation
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerCancelProgrammableOff_e : Return CommActionType_e.ControllerCancelProgrammableOff
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerRepair_e : Return CommActionType_e.ControllerRepair
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerConfigure_e : Return CommActionType_e.ControllerConfigure
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerConfigureFlowSensor_e : Return CommActionType_e.ControllerConfigureFlowSensor
            ' The ET and rain retrieval command maps to ControllerGetETandRainAccumulation,
            ' singular, and carries no payload from this module.
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerRetrieveETandRainAccumulations : Return CommActionType_e.ControllerGetETandRainAccumulation
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerRainOff_e : Return CommActionType_e.ControllerRainOff
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerRunCustomManual_e : Return CommActionType_e.ControllerRunCustomManual
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerSendCustomManual_e : Return CommActionType_e.ControllerSendCustomManual
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerStartCustomManual_e : Return CommActionType_e.ControllerStartCustomManual
            ' The plural SendCustomManuals command maps to ControllerSendAllCustomManuals. Its
            ' ObjectRef is the controller, not a CustomManual.
            Case IMMSEnums.IMMSMenuCommand_e.CommControllerSendCustomManuals_e : Return CommActionType_e.ControllerSendAllCustomManuals
            Case IMMSEnums.IMMSMenuCommand_e.CommSiteDateTime_e : Return CommActionType_e.SiteDatetime
            Case IMMSEnums.IMMSMenuCommand_e.CommSiteCommCheck_e : Return CommActionType_e.SiteCommCheck
            Case IMMSEnums.IMMSMenuCommand_e.CommSiteCancelProgrammableOff_e : Return CommActionType_e.SiteCancelProgrammableOff
            Case IMMSEnums.IMMSMenuCommand_e.CommSiteStopIrrigation_e : Return CommActionType_e.SiteStopIrrigation
            Case IMMSEnums.IMMSMenuCommand_e.CommSiteSynch_e : Return CommActionType_e.SiteSynch
        End Select
    End Function

    ''' <summary>
    ''' Sends system-wide commands for the IMMSSystem at cmdrTN.IMMSItem. Every case sets DevType to
    ''' System and none sets PortSettings. Apart from btnGOut1, each case returns without sending
    ''' unless the item is non-null and an IMMSSystem.
    ''' </summary>
    Public Sub HandleSystemCommand(ByVal imscmd As IMMSCommand, _
                                            ByVal cmdrTN As CommanderTreenode, _
                                            ByVal priam As IMMSSystem, _
                                            Optional ByVal ctrl As ControllerBase = Nothing, _
                                            Optional ByVal progIdx As Integer = 0, Optional ByVal showfrmprogonce As Boolean = False)
        Try
            Dim CmdAction As CommAction
            Select Case imscmd.Command
                Case IMMSEnums.IMMSMenuCommand_e.btnSynch
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.AutoSyncSystem
                    ' The CommAction is created before this test, so a wrong node just drops it.
                    ' Exit Sub from inside the Try returns without reaching the Catch.
                    If cmdrTN.IMMSItem Is Nothing OrElse Not TypeOf (cmdrTN.IMMSItem) Is IMMSSystem Then
                        Exit Sub
                    End If
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.DevType = DeviceType_e.System
                    ' IsAutoSync is set only by btnSynch. btnSyncAddr sends the same
                    ' AutoSyncSystem action without it.
                    CmdAction.IsAutoSync = True
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnAllStopSys
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.StopSystemFlow
                    If cmdrTN.IMMSItem Is Nothing OrElse Not TypeOf (cmdrTN.IMMSItem) Is IMMSSystem Then
                        Exit Sub
                    End If
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.DevType = DeviceType_e.System
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnClearAllFaults
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.ClearSystemFaults
                    If cmdrTN.IMMSItem Is Nothing OrElse Not TypeOf (cmdrTN.IMMSItem) Is IMMSSystem Then
                        Exit Sub
                    End If
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.DevType = DeviceType_e.System
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnGOut3
                    ' global ON/OFF
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SystemOnOff
                    If cmdrTN.IMMSItem Is Nothing OrElse Not TypeOf (cmdrTN.IMMSItem) Is IMMSSystem Then
                        Exit Sub
                    End If
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.DevType = DeviceType_e.System
                    Using frmOO As New frmOnOff
                    ' The dialog gets priam as SystemObject, while DevRef is the tree item. These
                    ' are the same object only when the node holds that system.
                    frmOO.SystemObject = priam
                    frmOO.StartPosition = FormStartPosition.CenterScreen
                    If frmOO.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        CmdAction.CmdData = frmOO.OnOffData
                        priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                        priam.ComMGR.ExecuteCommCommand()
                    End If
                    End Using

                Case IMMSEnums.IMMSMenuCommand_e.btnGOut1
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SystemRainOffDays
                    ' No IMMSSystem test in this case. The CType below throws for an item that
                    ' does not implement ISystemDevice, while a Nothing item converts to Nothing
                    ' and reaches the dialog.
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.DevType = DeviceType_e.System
                    Using out As New frmRainOffDays
                    out.CommandObject = CType(CmdAction.DevRef, ISystemDevice)
                    out.StartPosition = FormStartPosition.CenterScreen
                    If out.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        CmdAction.CmdData = out.RainOffDays
                        priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                        priam.ComMGR.ExecuteCommCommand()
                    End If
                    End Using
                Case IMMSEnums.IMMSMenuCommand_e.btnSeasonalAdjust
                    ' control for system new value
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SystemSeasonalAdjust
                    If cmdrTN.IMMSItem Is Nothing OrElse Not TypeOf (cmdrTN.IMMSItem) Is IMMSSystem Then
                        Exit Sub
                    End If
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.DevType = DeviceType_e.System
                    Dim AVD As New frmSetSeasonAdjust

                    AVD.DefaultACCSeasonAdjust = 100
                    AVD.DefaultLegacySeasonAdjust = 100
                    ' As in the controller case, the dialog works on CmdAction directly and no
                    ' CmdData is set here. Both defaults start at 100.
                    AVD.ShowDialog(CmdAction)
                    If AVD.DialogResult <> Windows.Forms.DialogResult.OK Then
                        AVD.Dispose()
                        GoTo Exit_Sub
                    Else
                        AVD.Dispose()
                        priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                        priam.ComMGR.ExecuteCommCommand()
                    End If

                Case IMMSEnums.IMMSMenuCommand_e.btnAllMasterONSys
                    ' control all master valves on
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SystemMVOnOff
                    If cmdrTN.IMMSItem Is Nothing OrElse Not TypeOf (cmdrTN.IMMSItem) Is IMMSSystem Then
                        Exit Sub
                    End If
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.DevType = DeviceType_e.System
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.CommSystemDateTime_e
                    CmdAction = New CommAction
                    CmdAction.Action = CommActionType_e.SystemDateTime
                    If cmdrTN.IMMSItem Is Nothing OrElse Not TypeOf (cmdrTN.IMMSItem) Is IMMSSystem Then
                        Exit Sub
                    End If
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.DevType = DeviceType_e.System
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

                Case IMMSEnums.IMMSMenuCommand_e.btnSyncAddr
                    CmdAction = New CommAction
                    ' The same AutoSyncSystem action as btnSynch, sent without IsAutoSync.
                    CmdAction.Action = CommActionType_e.AutoSyncSystem
                    If cmdrTN.IMMSItem Is Nothing OrElse Not TypeOf (cmdrTN.IMMSItem) Is IMMSSystem Then
                        Exit Sub
                    End If
                    CmdAction.DevRef = cmdrTN.IMMSItem
                    CmdAction.DevType = DeviceType_e.System
                    priam.ComMGR.ActiveCommand = CType(CmdAction, CommAction)
                    priam.ComMGR.ExecuteCommCommand()

            End Select

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
Exit_Sub:
    End Sub

    ''' <summary>
    ''' This receives IMMSCommand objects from the commander treenode and prepares
    ''' them to be placed on the Port's queue for execution.
    ''' </summary>
    ''' <param name="imscmd"></param>
    ''' <param name="cmdrTN"></param>
    ''' <param name="priam"></param>
    ''' <remarks></remarks>
    Public Sub HandleCommunicationCommand(ByVal imscmd As IMMSCommand, _
        ByVal cmdrTN As CommanderTreenode, _
        ByVal priam As IMMSSystem, _
        Optional ByVal ctrl As ControllerBase = Nothing, _
        Optional ByVal progIdx As Integer = 0, Optional ByVal showfrmprogonce As Boolean = False)
        Try
            ' A command that arrives while ComStatus is anything but Ready is dropped without
            ' notice, and no handler is called.
            If priam.ComMGR.ComStatus = CommStatus.Ready Then
                ' copy the command information into the 'Active' command 
                ' structure
                Select Case imscmd.Level
                    ' A Level other than these three falls through the Select, and nothing is
                    ' sent.
                    Case IMMSEnums.IMMSCommandType_e.SystemControl
                        HandleSystemCommand(imscmd, cmdrTN, priam, ctrl, progIdx, showfrmprogonce)
                    Case IMMSEnums.IMMSCommandType_e.SiteControl
                        HandleSiteCommand(imscmd, cmdrTN, priam, ctrl, progIdx, showfrmprogonce)
                    Case IMMSEnums.IMMSCommandType_e.ControllerControl
                        HandleControllerCommand(imscmd, cmdrTN, priam, ctrl, progIdx, showfrmprogonce)
                End Select
            End If
        Catch ex As Exception
            ' Each handler already catches its own exceptions, so this Catch mainly covers the
            ' ComStatus read and the dispatch itself.
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
End Module
