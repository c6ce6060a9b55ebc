' Handles the main window's menu clicks and control events: it switches between the overview,
' home, programming, analysis and settings screens, and it builds controller commands for the
' command handlers. Navigation handlers pass a toolbar value to DoSelectMenuCommand and then call
' UpdateToolsMenu, which refills the Tools menu for the screen just chosen. Controller actions
' read the node selected in ltvLeftTree, wrap the request in an IMMSCommand and pass it, with
' _Priam, to CommandHandlers.ExecuteCommand or HandleCommunicationCommand. _commandType,
' SelectedProgram and _accAlarmManager carry state between handlers. ShowNormalMode and
' ShowRetrieveMode swap the two main panels and enable or disable the top menus.
Imports System.Text
Imports System.Windows.Forms

Imports Infragistics.Win.UltraWinToolbars
Imports DraraRen.DraraRenFunctions

Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures

Imports L337Toolkit

Imports RenvaVio
Imports RenvaVio.ovwOverview

Imports IMSCore.IMMSEnums
Imports IMSCore.CoreFramework
Imports IMSCore.CoreFramework.ControllerBase

Imports DataTypes = IMSCore.CoreFramework
Imports IMMSGUIEnumerations

Imports ValviRex
Imports IMSCore

Imports ITranslation
Imports BellaNia

Imports App.Irrigation

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form

#Region " GENERAL MODULE LEVEL VARIABLE DECLARATIONS "

    '===============================================================
    '               Module Level Variables
    '===============================================================
    'remove after menus are calibrated (this is for comms)

#End Region

    '===============================================================
    '               Class Definitions
    '===============================================================


#Region "ToolStack Menu system"

    ''' <summary>
    ''' Opens the overview screen and then refills the Tools menu with the entries for that screen.
    ''' </summary>
    Private Sub OnOverviewClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOverview.Click
        Try

            ' Clearing SummaryReport first means the overview opens in its normal view, even if
            ' Print left it in summary mode.
            Me.ovwOverview.SummaryReport = False
            DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.overviewbutton)

            UpdateToolsMenu(mnuOverview)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the home screen. Its Tools menu matches the overview's, because UpdateToolsMenu groups
    ''' mnuHome with mnuOverview.
    ''' </summary>
    Private Sub OnHomeClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHome.Click
        Try
            DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton)

            UpdateToolsMenu(mnuHome)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' This handler has no parameters, which VB allows for any event signature. It serves both the
    ''' Back menu and sitSiteInfo.SiteDataChanged, so a site data change returns to the previous
    ''' screen just as Back does.
    ''' </summary>
    Private Sub OnBackClick() Handles mnuBack.Click, sitSiteInfo.SiteDataChanged
        Try

            DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.backbutton)

            ' mnuBack matches none of the branches in UpdateToolsMenu, so the Tools menu keeps its
            ' current entries.
            UpdateToolsMenu(mnuBack)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Serves the Hardware menu and controller-settings changes. It opens the programming screen at
    ''' the tab for the selected tree item: System and Site go to tab index 1, Controller to tab
    ''' index 2.
    ''' </summary>
    Private Sub OnTreeProgrammingClick() Handles mnuHardware.Click, setControllerSettings.ControllerSettingsDataChanged
        Try
            ' With no selected node, reading IMMSItem below throws, and the exception handler
            ' deals with it.
            Dim treeNode As DataTypes.CommanderTreenode = Me.ltvLeftTree.IMMSSelected()

            ' _commandType records the level of the selected item for later programming-screen
            ' actions. Any other item type leaves both _commandType and the screen as they are,
            ' but the Tools menu is still rebuilt.
            Select Case treeNode.IMMSItem.IMMSType
                Case IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_SYSTEM
                    _commandType = IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_SYSTEM
                    Me.DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)
                    tabSystemProgramming.Tabs(1).Selected = True

                Case IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_SITE
                    _commandType = IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_SITE
                    Me.DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)
                    tabSiteProgramming.Tabs(1).Selected = True

                Case IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER
                    _commandType = IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER
                    Me.DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)
                    tabControllerProgramming.Tabs(2).Selected = True
                Case Else
            End Select

            UpdateToolsMenu(mnuHardware)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other navigation handlers, this one calls HandleToolBarClick instead of
    ''' DoSelectMenuCommand. mnuSettings has no branch in UpdateToolsMenu, so the Tools menu is not
    ''' changed.
    ''' </summary>
    Private Sub OnSettingsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSettings.Click
        Try
            Try

            Catch ex As Exception
            End Try

            HandleToolBarClick(IMMSGUIEnumerations.GUIMainToolBar_gui.settingsbutton)

            UpdateToolsMenu(mnuSettings)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as OnTreeProgrammingClick except that it selects no tab, so the programming
    ''' screen shows whichever tab it last had.
    ''' </summary>
    Private Sub OnProgrammingClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProgramming.Click
        Try
            Dim treeNode As DataTypes.CommanderTreenode = Me.ltvLeftTree.IMMSSelected()

            Select Case treeNode.IMMSItem.IMMSType
                Case IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_SYSTEM
                    _commandType = IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_SYSTEM
                    Me.DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)

                Case IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_SITE
                    _commandType = IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_SITE
                    Me.DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)

                Case IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER
                    _commandType = IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER
                    Me.DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)

                Case Else

            End Select


            UpdateToolsMenu(mnuProgramming)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Opens the analysis screen, and the Tools menu then offers Overview in place of Analysis.
    ''' </summary>
    Private Sub OnAnalysisClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAnalysis.Click
        Try
            DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.analysisbutton)


            UpdateToolsMenu(mnuAnalysis)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Print acts on the current screen. Only the overview does anything: it switches to summary
    ''' mode and builds the irrigation summary from the system's database path. Analysis,
    ''' programming and flow-summary screens fall through with no action.
    ''' </summary>
    Private Sub RefreshOverviewReport(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        Try
            'Determine the active screen
            'Then the screen manager will handle the appropriate action
            'for the active screen.
            Me.ovwOverview.SummaryReport = False
            Select Case _screenManager.CurrentScreen()
                Case GUIMainToolBar_gui.overviewbutton
                    Me.ovwOverview.SummaryReport = True
                    Me.ovwOverview.IrrigationSummaryReport(_Priam.DatabasePath)
                Case GUIMainToolBar_gui.analysisbutton

                Case GUIMainToolBar_gui.programbutton


                Case GUIMainToolBar_gui.accflowsummary

            End Select
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the Tools menu as six entries taken from arrays indexed 0 to 5. AddRange adds them
    ''' in index order, not in the order they are assigned below. For Programming or Hardware the
    ''' order is Overview, Analysis, Settings, Hardware, MenuItem20, Synchronize.
    ''' </summary>
    Private Sub UpdateToolsMenu(ByVal ctrl As System.Windows.Forms.MenuItem)
        Try
            Dim MenuItems(5) As MenuItem
            Dim designMenuItems(5) As MenuItem

            ' Any other item passed in, such as Back or Settings, matches no branch and leaves the
            ' menu as it is.
            If ctrl Is Me.mnuProgramming OrElse ctrl Is Me.mnuHardware Then

                ' The menu is cleared before AddRange, so the items from the last rebuild are
                ' never added a second time.
                Me.mnuTools.MenuItems.Clear()
                designMenuItems(0) = Me.mnuOverview
                designMenuItems(3) = Me.mnuHardware
                designMenuItems(1) = Me.mnuAnalysis
                designMenuItems(4) = Me.MenuItem20
                designMenuItems(5) = Me.mnuSynchronize
                designMenuItems(2) = Me.mnuSettings

                Me.mnuTools.MenuItems.AddRange(designMenuItems)
            ElseIf ctrl Is Me.mnuOverview OrElse ctrl Is Me.mnuHome Then
                ' Overview and Home get Programming in slot 0 instead of Overview, giving
                ' Programming, Analysis, Settings, Hardware, MenuItem20, Synchronize.
                Me.mnuTools.MenuItems.Clear()

                MenuItems(0) = Me.mnuProgramming
                MenuItems(3) = Me.mnuHardware
                MenuItems(1) = mnuAnalysis
                MenuItems(4) = Me.MenuItem20
                MenuItems(5) = Me.mnuSynchronize
                MenuItems(2) = Me.mnuSettings

                Me.mnuTools.MenuItems.AddRange(MenuItems)

            ElseIf ctrl Is Me.mnuAnalysis Then

                ' Analysis gets Programming in slot 0 and Overview in slot 1, giving Programming,
                ' Overview, Settings, Hardware, MenuItem20, Synchronize.
                Me.mnuTools.MenuItems.Clear()

                designMenuItems(0) = Me.mnuProgramming
                designMenuItems(3) = Me.mnuHardware
                designMenuItems(1) = Me.mnuOverview
                designMenuItems(4) = Me.MenuItem20
                designMenuItems(5) = Me.mnuSynchronize
                designMenuItems(2) = Me.mnuSettings

                Me.mnuTools.MenuItems.AddRange(designMenuItems)

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


#End Region

    '===============================================================
    '               Application Event Handlers
    '===============================================================
    Private Sub OnLoginClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLogin.Click
        ' The dialog is created outside the Try so that Finally can dispose of it even when an
        ' error occurs.
        Dim loginForm As New frmLoginMonsta

        Try
            loginForm.LoginManager = _loginManager

            ' The two Boolean arguments pick the dialog variant for the user's current type:
            ' access users get (True, False) and commission users (False, True). Any other type
            ' sees no dialog, but privileges are still checked and the application is still
            ' re-initialized.
            Select Case _loginManager.UserType
                Case EnumUserType.AccessUser_e
                    loginForm.ShowDialog(True, False)
                Case EnumUserType.CommissionUser_e
                    loginForm.ShowDialog(False, True)
                Case Else

            End Select

            _loginManager.VerifyUserPriveleges(_loginManager.UserType, True)
            ' Re-initialization follows the privilege check, so the application is set up for the
            ' privileges the user has after logging in.
            Me.InitializeApplication()


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            If Not loginForm Is Nothing Then loginForm.Dispose()
        End Try
    End Sub

#Region " Event Handlers  "

    ''' <summary>
    ''' Runs a custom response at controller level. The custom manual travels in ObjectRef. No tree
    ''' node is passed, unlike the send handlers below.
    ''' </summary>
    Private Sub RunCustomManual(ByVal customManual As CustomManual) Handles CtlcustomManuals1.RunCustomManual
        Try
            Dim cmd As New DataTypes.IMMSCommand
            'Force the command to be validated
            cmd.Command = IMMSEnums.IMMSMenuCommand_e.RESPONSE_RUN_CUSTOM_RESPONSE
            cmd.Level = IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER
            cmd.ObjectRef = customManual
            ' The trailing arguments (no callback, Unknown_e controller type, empty name, address
            ' 0) are also used by the two send handlers below. AddNewController passes real values
            ' in these positions for a new controller.
            CommandHandlers.ExecuteCommand(cmd, Me._Priam, Nothing, Nothing, True, IMMSEnums.ControllerType_e.Unknown_e, "", 0)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'The CustomManual user control will handle the logic of
    'looking at the treenode's controller object.
    Private Sub SendControllerCommand(ByVal sender As Object) Handles CtlcustomManuals1.SendAll
        ' The controller object comes from the custom-manual control, not from the tree. The
        ' selected node is still passed as the context for the command.
        Try
            Dim cmd As New DataTypes.IMMSCommand
            'Force the command to be validated
            cmd.Command = IMMSEnums.IMMSMenuCommand_e.RESPONSE_RUN_CUSTOM_MANUAL
            cmd.Level = IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER
            cmd.ObjectRef = Me.CtlcustomManuals1.Controller
            Dim preselectedNode As DataTypes.CommanderTreenode = Me.ltvLeftTree.IMMSSelected

            CommandHandlers.ExecuteCommand(cmd, Me._Priam, preselectedNode, Nothing, True, IMMSEnums.ControllerType_e.Unknown_e, "", 0)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one custom manual to the controller selected in the tree. It is built like
    ''' SendControllerCommand except that ObjectRef is the manual itself.
    ''' </summary>
    Private Sub SendSettingsCommand(ByVal customManual As CustomManual) Handles CtlcustomManuals1.SendCustomManual
        Try
            Dim cmd As New DataTypes.IMMSCommand
            'Force the command to be validated
            cmd.Command = IMMSEnums.IMMSMenuCommand_e.RESPONSE_SEND_CUSTOM_MANUAL
            cmd.Level = IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER
            cmd.ObjectRef = customManual
            Dim preselectedNode As DataTypes.CommanderTreenode = Me.ltvLeftTree.IMMSSelected

            CommandHandlers.ExecuteCommand(cmd, Me._Priam, preselectedNode, Nothing, True, IMMSEnums.ControllerType_e.Unknown_e, "", 0)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
#End Region

    '===============================================================
    '               IMMS System Event Handlers
    '===============================================================

    Private Sub AddNewController(ByVal controller As ControllerBase, ByVal controllerType As IMMSEnums.ControllerType_e) Handles setControllerSettings.ModifyController
        ' Stays 0 for non-ACC controllers, so only ACC controllers pass a real address to
        ' NEW_CONTROLLER.
        Dim controllerAddress As Integer
        Try
            Dim IsACC As Boolean
            Dim controllerControllerType As Integer
            ' LocalID is saved before the controller is removed from its site, because it becomes
            ' the Tag of the new controller's command.
            If TypeOf (controller) Is ACCController Then
                controllerControllerType = controller.LocalID
                controllerAddress = controller.ControllerAddress
                IsACC = True
            Else
                controllerControllerType = controller.LocalID
            End If
            Dim currentTreeViewNode As DataTypes.CommanderTreenode = Me.ltvLeftTree.IMMSSelected

            ' A STOP is sent to the selected controller first, so it stops before it is replaced.
            Dim cmd As New DataTypes.IMMSCommand(IMSCore.IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER, IMMSEnums.IMMSMenuCommand_e.STOP, "")
            CommandHandlers.ExecuteCommand(cmd, Me._Priam, currentTreeViewNode, AddressOf HandleMenuToolbarCommand_, False, IMMSEnums.ControllerType_e.Unknown_e, "", 0)

            ' The new controller takes this one's LocalID, so this one leaves its site first.
            ' NEW_CONTROLLER is a site-level command: it gets the site's node, the selected node's
            ' parent, and the selected node keeps the controller.
            SiteControllerBuilder.RemoveControllerFromSite(controller, controller.Site, _Priam)

            ' Reads the parent of the selected node to get the site node that NEW_CONTROLLER
            ' needs.
            currentTreeViewNode = CType(Me.ltvLeftTree.IMMSSelected.Parent, DataTypes.CommanderTreenode)
            Dim frmAddController As New frmAdd(IMMSEnums.IMMSAddType.IMMS_ADD_CONTROLLER, currentTreeViewNode)
            cmd = New DataTypes.IMMSCommand(IMMSEnums.IMMSCommandType_e.IMMS_SITE, IMMSEnums.IMMSMenuCommand_e.NEW_CONTROLLER, "")
            cmd.Tag = controllerControllerType
            ' Passes the controller type, name and address, so the new controller keeps the old
            ' one's name and, for ACC controllers, its address.
            CommandHandlers.ExecuteCommand(cmd, Me._Priam, currentTreeViewNode, AddressOf HandleMenuToolbarCommand_, False, controllerType, controller.ControllerName, controllerAddress)


            ' This must follow ExecuteCommand, since that call is what produces the item to
            ' select. The tree is refilled first, so it shows the new controller in the old one's place.
            Me.ltvLeftTree.System_IMMS = _Priam
            Me.ltvLeftTree.SelectNewAddedItem(SiteControllerBuilder.NewItem)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True at the first ACC controller in _accAlarmManager whose ModeAlarms reports
    ''' alarms. Empty entries, entries that are not ACC controllers and controllers with no
    ''' ModeAlarms are skipped. Otherwise the result stays False, and it is also False when an
    ''' exception is handled partway through the scan.
    ''' </summary>
    Private Function HasActiveAlarms() As Boolean
        HasActiveAlarms = False
        Try
            For Each entry As DictionaryEntry In _accAlarmManager
                If entry.Value IsNot Nothing Then
                    If TypeOf (entry.Value) Is ACCController Then
                        Dim accController As ACCController = DirectCast(entry.Value, ACCController)
                        If accController.ModeAlarms IsNot Nothing Then
                            If accController.ModeAlarms.HasAlarms Then Return True
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables only the first status panel tagged GuiPanel.Alarms, then stops. If no
    ''' panel carries that tag, nothing changes.
    ''' </summary>
    Private Sub SetAlarmPanelEnabled(ByVal bEnable As Boolean) Handles ovwOverview.PrintRaised
        Try
            For Each statusPanel As Object In Me.UltraStatusBar1.Panels
                If CType(statusPanel, Infragistics.Win.UltraWinStatusBar.UltraStatusPanel).Tag = GuiPanel.Alarms Then
                    CType(statusPanel, Infragistics.Win.UltraWinStatusBar.UltraStatusPanel).Enabled = bEnable
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Changes the icon on the alarms panel: True shows image 4, False shows image 3. The count
    ''' checks keep the index in range, so with too few images the icon is left as it is, and the
    ''' method still stops at the first alarms panel.
    ''' </summary>
    Private Sub SetAlarmPanelImage(ByVal val As Boolean) Handles ctlProgramHeader1.SmartStackValueChanged
        Try
            For Each statusPanel As Object In Me.UltraStatusBar1.Panels
                If CType(statusPanel, Infragistics.Win.UltraWinStatusBar.UltraStatusPanel).Tag = GuiPanel.Alarms Then
                    If val Then
                        If imgListMisc.Images.Count >= 5 Then CType(statusPanel, Infragistics.Win.UltraWinStatusBar.UltraStatusPanel).Appearance.Image = imgListMisc.Images(4)
                    Else
                        If imgListMisc.Images.Count >= 4 Then CType(statusPanel, Infragistics.Win.UltraWinStatusBar.UltraStatusPanel).Appearance.Image = imgListMisc.Images(3)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds each ACC controller whose mode alarms have arrived to _accAlarmManager, the collection
    ''' that HasActiveAlarms scans. Nothing and objects of other types are ignored.
    ''' </summary>
    Private Sub AddACCControllerModAlarms(ByVal sender As Object, ByVal accController As Object) Handles _accComServ.ControllerModeAlarmsRetrieved
        Try
            If accController Is Nothing Then Return
            If TypeOf (accController) Is ACCController Then
                _accAlarmManager.Add(DirectCast(accController, ACCController))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends all settings, labelled as a contact-info update, to the controller selected in the
    ''' tree. Without a selection, nothing is sent.
    ''' </summary>
    Private Sub SetContactInfo(ByVal sender As Object, ByVal controller As DataTypes.ControllerBase) Handles setControllerSettings.SetContactInfo
        Try
            Dim currentTreeViewNode As DataTypes.CommanderTreenode = Me.ltvLeftTree.IMMSSelected()
            If currentTreeViewNode Is Nothing Then Exit Sub

            Dim cmd As New DataTypes.IMMSCommand(IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER, IMMSEnums.IMMSMenuCommand_e.SEND_ALL_SETTINGS, "Set Contact Info")
            HandleCommunicationCommand(cmd, currentTreeViewNode, Me._Priam, Nothing, 0, False)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the flow sensor and sensor configuration to the selected controller. Without a
    ''' selection, nothing is sent.
    ''' </summary>
    Private Sub ConfigureFlowSensors(ByVal sender As Object, ByVal accController As ACCController) Handles CtlACCSensor1.SendFlowSensorAndSensorConfiguration
        Try
            Dim currentTreeViewNode As DataTypes.CommanderTreenode = Me.ltvLeftTree.IMMSSelected()
            If currentTreeViewNode Is Nothing Then Exit Sub
            'Send flow sensor config sensor and sensor configuration

            Dim cmd As New DataTypes.IMMSCommand(IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER, IMMSEnums.IMMSMenuCommand_e.ACC_FLOW_SENSOR_CONFIG, "Configure Flow Sensor and Sensors (1-4)")
            HandleCommunicationCommand(cmd, currentTreeViewNode, Me._Priam, Nothing, 0, False)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Expects a zero-based program index. OnProgramContextMenuClick subtracts 1 from ProgramIndex,
    ''' so program 1 is sent as 0. The final True argument is the only difference from the other
    ''' communication calls here.
    ''' </summary>
    Private Sub RunProgram(ByVal controller As DataTypes.ControllerBase, ByVal programIndex As Integer)
        Try
            Dim currentTreeViewNode As DataTypes.CommanderTreenode = Me.ltvLeftTree.IMMSSelected()
            If currentTreeViewNode Is Nothing Then Exit Sub

            Dim cmd As New DataTypes.IMMSCommand(IMMSEnums.IMMSCommandType_e.IMMS_CONTROLLER, IMMSEnums.IMMSMenuCommand_e.RESPONSE_RUN_PROGRAM, "")
            HandleCommunicationCommand(cmd, currentTreeViewNode, Me._Priam, controller, programIndex, True)


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ShowRunProgramMenu(ByVal program As ProgramBase, ByVal pnt As Point) Handles CtlProgramming1.RunProgram
        Try
            If program Is Nothing Then Return

            ' A new context menu with a single run item is built on each call. It opens over the
            ' slot control that matches the program's ProgramIndex.
            Dim cmenu As New ContextMenu
            Dim runMnuItem As New MenuItem(I18n.GetString("MDLD_RUNPROG_398"))

            cmenu.MenuItems.Add(runMnuItem)
            ' The click handler reads SelectedProgram only when the item is clicked, so it
            ' runs the program whose menu was opened last. Both are set before the menu is shown,
            ' since Show can return only after the click is handled. SelectedProgram is set even
            ' when ProgramIndex falls outside 1 to 6 and no menu is shown.
            SelectedProgram = program
            AddHandler runMnuItem.Click, AddressOf OnProgramContextMenuClick

            ' For example, ProgramIndex 3 opens the menu at pnt on ctlSlot3, and clicking Run then
            ' sends index 2. Values outside 1 to 6 show no menu.
            Select Case program.ProgramIndex
                Case 1
                    cmenu.Show(Me.CtlProgramming1.ctlSlot1, pnt)
                Case 2
                    cmenu.Show(Me.CtlProgramming1.ctlSlot2, pnt)
                Case 3
                    cmenu.Show(Me.CtlProgramming1.ctlSlot3, pnt)
                Case 4
                    cmenu.Show(Me.CtlProgramming1.ctlSlot4, pnt)
                Case 5
                    cmenu.Show(Me.CtlProgramming1.ctlSlot5, pnt)
                Case 6
                    cmenu.Show(Me.CtlProgramming1.ctlSlot6, pnt)

            End Select

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs SelectedProgram, the program whose context menu was opened last. It does nothing if
    ''' none has been set.
    ''' </summary>
    Private Sub OnProgramContextMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If Not SelectedProgram Is Nothing Then
                RunProgram(SelectedProgram.Controller, SelectedProgram.ProgramIndex - 1)
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "GRD Start Queue Click Event Handler"
    ''' <summary>
    ''' On each startup-timer tick, selects the system node in the tree and sends START_SYSTEM for
    ''' it. If the tree returns no system node, nothing is sent.
    ''' </summary>
    Private Sub SelectSystemNode() Handles _StartUpTmr.Tick
        Try
            Dim preselectedNode As DataTypes.CommanderTreenode = Me.ltvLeftTree.GetAndSelectSystemNode
            If preselectedNode Is Nothing Then
                Exit Sub
            End If
            Dim cmd As DataTypes.IMMSCommand = New DataTypes.IMMSCommand(IMMSEnums.IMMSCommandType_e.IMMS_SYSTEM, IMMSEnums.IMMSMenuCommand_e.START_SYSTEM, "")
            HandleCommunicationCommand(cmd, preselectedNode, Me._Priam, Nothing, 0, False)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    Private Sub ShowWelcomeScreen(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Try

            ' The Using block disposes of the about box once its modal ShowDialog returns.
            Using frmAbout As New frmWelcomeScreen
                frmAbout.btnExit.Visible = True
                frmAbout.btnCopyright.Visible = True
                frmAbout.lnkFenlazo.Visible = True

                Dim sAppVersion As String = GetApplicationVersion()

                frmAbout.lblCopyright.Text = String.Format(I18n.GetString("FRMG_HUNTERI_970"), Chr(169))
                frmAbout.txtBoxVersion.Text = sAppVersion
                frmAbout.lblVersion.Text = I18n.GetString("FRMG_VERSION_971")
                frmAbout.ShowDialog()
            End Using

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The top menus are enabled by position 0 to 4. Reordering the main menu would change which
    ''' menus these lines affect.
    ''' </summary>
    Private Sub ShowNormalMode()
        Try
            Me.UltraToolbarsManager1.Visible = True

            Me.Menu.MenuItems.Item(0).Enabled = True 'file
            Me.Menu.MenuItems.Item(1).Enabled = True 'hardware
            Me.Menu.MenuItems.Item(2).Enabled = True 'communication
            Me.Menu.MenuItems.Item(3).Enabled = True 'custom commands
            Me.Menu.MenuItems.Item(4).Enabled = True 'view

            Me.pnlRetrieveMode.Hide()
            Me.pnlNormalMode.Show()


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ShowRetrieveMode()
        Try
            'From normal mode to retrieve, so disable the toolbar.
            Me.UltraToolbarsManager1.Visible = False

            Me.Menu.MenuItems.Item(0).Enabled = False 'file
            Me.Menu.MenuItems.Item(1).Enabled = False 'hardware
            Me.Menu.MenuItems.Item(2).Enabled = False 'communication
            Me.Menu.MenuItems.Item(3).Enabled = False 'custom commands
            Me.Menu.MenuItems.Item(4).Enabled = False 'view

            ' The layout is updated while the normal panel is still showing, before the two panels
            ' swap places.
            Me.UpdatePanelLayout()

            CtlRetrievedControllerInfo1.ViewMode = RetrieveViewMode_e.NotSet_e

            ' The border colour follows the view mode: NotSet_e gives blue and Observe_e gives
            ' light green. Any other mode leaves the borders as they were.
            Select Case CtlRetrievedControllerInfo1.ViewMode
                Case IMSCore.IMMSEnums.RetrieveViewMode_e.NotSet_e
                    Me.pnlBorderBottom.BackColor = Color.Blue
                    Me.pnlBorderLeft.BackColor = Color.Blue
                    Me.pnlBorderTop.BackColor = Color.Blue
                    Me.pnlBorderRight.BackColor = Color.Blue
                Case IMSCore.IMMSEnums.RetrieveViewMode_e.Observe_e
                    Me.pnlBorderBottom.BackColor = Color.LightGreen
                    Me.pnlBorderLeft.BackColor = Color.LightGreen
                    Me.pnlBorderTop.BackColor = Color.LightGreen
                    Me.pnlBorderRight.BackColor = Color.LightGreen
            End Select

            'Initialize the retrieval user control
            CtlRetrievedControllerInfo1.Init(Me._Priam)

            ' The retrieval control is initialized with the system before its panel is shown.
            Me.pnlNormalMode.Hide()
            Me.pnlRetrieveMode.Show()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the current screen to the home / welcome screen
    ''' </summary>
    Private Sub RefreshHomeScreen()
        Try
            ' When called from a worker thread, the call is passed to the UI thread through
            ' EnableMenuCallback, a delegate with no parameters that fits this method. The early
            ' exit stops the rest of the method from also running on the calling thread.
            If Me.InvokeRequired Then
                Me.Invoke(New EnableMenuCallback(AddressOf RefreshHomeScreen))
                Exit Sub
            End If
            ' Moves focus to txtBoxForFocus before the screen switches.
            Me.txtBoxForFocus.Focus()
            Dim mainToolBarCommand As IMMSGUIEnumerations.GUIMainToolBar_gui = IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton
            ' In retrieve mode the retrieve panel is hidden. Otherwise the normal panel is shown
            ' if it was hidden.
            If ApplicationFeaturesManager.RetrieveMode Then
                Me.pnlRetrieveMode.Visible = False

            ElseIf Not Me.pnlNormalMode.Visible Then
                Me.pnlNormalMode.Visible = True

            End If
            ' Opens the home screen, selects the system node, then activates tab 1 of the home
            ' screen, in that order.
            Me.DoSelectMenuCommand(mainToolBarCommand)
            Me.SelectSystemNode2()
            Me.scrHome.SetActiveTab(1)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
