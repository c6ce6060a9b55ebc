' Drives the main window's navigation: toolbar and status-bar clicks, left-tree selection, context
' menus from the tree and the home screen, and menu commands all end in switching the screen
' through _navMaster and binding the selected system, site or controller to the programming
' panels. A tree selection runs HandleTreeViewSelect, which stores the command type and selected
' node, then calls HandleToolBarClick with the program or home button; that navigates and ends in
' RefreshMainView, which reads those two fields to decide which controls to fill. The shared
' fields _commandType and _commanderTreeNode must be set before RefreshMainView runs, because it
' reads nothing else to choose its case. Each UI-facing method first re-enters itself on the
' form's thread through Invoke when called from another thread, and reports its own exceptions to
' _exceptionHandler instead of passing them on.
Option Explicit On

Imports SMGraphicObjects
Imports RenvaVio
Imports GenericCommManager.I18n
Imports System.Collections.Generic
Imports Infragistics.Win.UltraWinGrid
Imports ValviRex
Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports IMMSGUI.My.Resources
Imports Infragistics.Win.UltraWinStatusBar
Imports IMSCore
Imports IMSCore.CoreFramework
Imports System.IO.Path
Imports Infragistics.Win.UltraWinGrid.DocumentExport
Imports Infragistics.Documents.Excel
Imports Infragistics.Win
Imports System.Runtime.InteropServices
Imports IMMSGUI.LeftTree
Imports L337Toolkit
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports IMMSGUI.CTLControllerProgramming
Imports GenericCommManager.mdlIds
Imports IMMSGUI.ctlShareReport

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form

#Region "Global Declarations"

    Private WithEvents _almForm As frmAlarmInfo

#End Region

    '******************************************************************************
    ' Toolbar Management
    '******************************************************************************

#Region "Toolbar Management"
    ''' <summary>
    ''' Handles all common clicks of the Main and Map toolbars and the status bar
    ''' </summary>
    ''' <param name="contr"></param>
    ''' <remarks></remarks>
    Private Sub HandleToolBarClick _
        (ByVal contr As IMMSGUIEnumerations.GUIMainToolBar_gui)

        ' Exceptions from any branch, including from navigation or saving, go to
        ' _exceptionHandler, so a failed click leaves the form open in whatever partial state it
        ' reached.
        Try
            ' When called from a worker thread, the same method is queued on the UI thread through
            ' Invoke, which waits for it to finish; the Return keeps the body from also running on
            ' the calling thread.
            If Me.InvokeRequired Then
                Dim d As New ToolBarButtonCallback(AddressOf HandleToolBarClick)
                Invoke(d, New Object() {contr})
                Return
            End If

            ' The flow summary report's visibility is captured before it is hidden, so that the
            ' save and settings branches can put it back afterwards.
            Dim blnGVComWasVisible As Boolean = ctlACCFlowSummaryReport1.Visible

            ' Every click starts from the split view with the report hidden; only the save and
            ' settings branches can show the report again.
            ctlACCFlowSummaryReport1.Visible = False
            splMain.Visible = True

            Select Case contr

                Case IMMSGUIEnumerations.GUIMainToolBar_gui.syncallbutton
                    ' The sync is confirmed first; answering No does nothing, and RefreshMainView
                    ' still runs at the end of the method.
                    Select Case MessageBox.Show(GetString("FRMG_AREYOUS_939"),
                                                GetString("FRMA_SYSTEMS_281"),
                                                MessageBoxButtons.YesNo,
                                                MessageBoxIcon.Question)

                        Case Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK
                            SelectSystemNode()

                    End Select


                Case IMMSGUIEnumerations.GUIMainToolBar_gui.savebutton
                    ' The extension is compared ignoring case, so a database named Plant.MDF gives
                    ' ".MDF", which compares equal to ".mdf" and saves as SQL; any other
                    ' extension, or none, goes to the Access save.
                    If String.Compare(GetExtension(_settings.ActiveDatabasePath), ".mdf", True) = 0 Then
                        DatabaseFunctions.SaveSQLDB(_settings, _Priam)
                    Else
                        SaveAsAccessDatabase(False)
                    End If

                    ' Saving does not change the view, so the report is restored if it was
                    ' showing.
                    If blnGVComWasVisible Then
                        ctlACCFlowSummaryReport1.Visible = True
                    End If
                    ' Leaving here skips RefreshMainView, so saving never rebinds the panels.
                    Exit Sub

                Case IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton

                    ' Program mode is set on the tree before navigating, so the tree is out of
                    ' home mode when the program screen and RefreshMainView read it.
                    ltvLeftTree.HomeMode = False

                    _navMaster.NavTo(IMMSGUIEnumerations.NavMode_gui.Program, _commandType, _Priam, Nothing)
                    pnlLeftClient.Visible = True

                    UpdatePanelLayout()

                Case IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton
                    ' Home keeps the tree's current HomeMode as it is; here only the screen
                    ' changes and the left panel is shown.
                    _navMaster.NavTo(IMMSGUIEnumerations.NavMode_gui.Home, _commandType, _Priam, Nothing)
                    pnlLeftClient.Visible = True
                    UpdatePanelLayout()

                Case IMMSGUIEnumerations.GUIMainToolBar_gui.overviewbutton
                    ' Overview hides both the left panel and the splitter and navigates with
                    ' mUnknown, so the stored _commandType is not passed on for this screen.
                    pnlLeftClient.Visible = False
                    splMain.Visible = False
                    _navMaster.NavTo(IMMSGUIEnumerations.NavMode_gui.Overview, IMMSEnums.IMMSCommandType_e.mUnknown, _Priam, Nothing)
                    ' The overview's top node is selected after navigation, once the overview
                    ' screen is in place.
                    ovwOverview.SelectTopNode()

                Case IMMSGUIEnumerations.GUIMainToolBar_gui.analysisbutton
                    ' Analysis hides the left panel before navigating and the splitter after it;
                    ' the stored command type is passed through.
                    pnlLeftClient.Visible = False
                    _navMaster.NavTo(IMMSGUIEnumerations.NavMode_gui.Analysis, _commandType, _Priam, Nothing)
                    splMain.Visible = False

                Case IMMSGUIEnumerations.GUIMainToolBar_gui.settingsbutton
                    ' The left panel's visibility is saved so the settings screen opens with both
                    ' panels hidden and the layout returns to its previous state afterwards.
                    Dim blnLeftVisible As Boolean = pnlLeftClient.Visible
                    pnlLeftClient.Visible = False
                    splMain.Visible = False
                    _navMaster.NavTo(IMMSGUIEnumerations.NavMode_gui.Settings, _commandType, _Priam, Nothing)

                    ' The splitter takes the same saved value as the left panel, so a left panel
                    ' that was hidden before also keeps the splitter hidden.
                    pnlLeftClient.Visible = blnLeftVisible
                    splMain.Visible = blnLeftVisible

                    ' If the overview screen is still visible after the settings screen closes, it
                    ' is regenerated to show any changed settings.
                    If _navMaster.overviewScreen.Visible Then
                        ovwOverview.GenerateAndDisplay()
                    End If

                    ' With the report restored the method returns here, skipping RefreshMainView;
                    ' otherwise settings falls through to the refresh like the other branches.
                    If blnGVComWasVisible Then
                        ctlACCFlowSummaryReport1.Visible = True
                        Exit Sub
                    End If


                Case IMMSGUIEnumerations.GUIMainToolBar_gui.reportbutton
                    ' Reports and the month forecast navigate with mUnknown and pass no extra
                    ' object.
                    _navMaster.NavTo(IMMSGUIEnumerations.NavMode_gui.Reports, IMMSEnums.IMMSCommandType_e.mUnknown, _Priam, Nothing)

                Case IMMSGUIEnumerations.GUIMainToolBar_gui.monthbutton
                    _navMaster.NavTo(IMMSGUIEnumerations.NavMode_gui.MonthForcast, IMMSEnums.IMMSCommandType_e.mUnknown, _Priam, Nothing)

                Case IMMSGUIEnumerations.GUIMainToolBar_gui.loginbutton

                    ' Login is the only navigation that receives _loginManager; access rights are
                    ' reapplied afterwards so controls follow the user who logged in.
                    _navMaster.NavTo(IMMSGUIEnumerations.NavMode_gui.Login, IMMSEnums.IMMSCommandType_e.mUnknown, _Priam, _loginManager)
                    SetAccessRights()

            End Select

            ' Every branch that does not exit early rebinds the visible panels for the current
            ' _commandType.
            RefreshMainView()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
        End Try
    End Sub

#End Region

#Region "Smart Menu Management"

    ''' <summary>
    ''' Call a generic function to display the Context Specific Menu
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HandlePublishTreeMenu_(ByVal evmt As IMMSEnums.IMMSCommandType_e, ByVal mnu As CoreFramework.CommanderTreenode, ByVal actionPt As Point, ByVal mnuType As IMMSEnums.MenuType_e) Handles scrHome.GeneratePopMenu
        Try

            ' Without a smart menu the event is ignored, and a null node returns before any field
            ' is touched.
            If _smartMenu IsNot Nothing Then
                'Just avoid crting the exception below
                If mnu Is Nothing Then Return

                ' For folder and home menus the clicked node becomes the tree's selection and the
                ' command type is stored; an item menu leaves the tree selection and _commandType
                ' unchanged.
                If mnuType <> IMMSEnums.MenuType_e.ItemMenu Then
                    'populate the menu with context sensitave items
                    Me._commandType = evmt
                    ltvLeftTree.IMMSSelected = mnu
                    ltvLeftTree.IMMSSelected.IMMSItem = mnu.IMMSItem
                End If

                'provide any control that the Smart Menu cares about
                'with an object that notifies it of program level changes.
                _smartMenu.HomeMode = ltvLeftTree.HomeMode

                ' The menu gets the clicked node whatever the menu type, so it acts on that node
                ' even when the tree selection was left alone.
                _smartMenu.CommanderNode = mnu

                ' Folder menus are built without an item, while both item menu types pass the
                ' node's item; any other menu type adds no items here, yet the menu is still
                ' displayed.
                Select Case mnuType
                    Case IMMSEnums.MenuType_e.FolderMenu
                        'Select the appropriate menu items to add based on what was clicked
                        _smartMenu.GenerateMenuItems(mnuType, Nothing)

                    Case IMMSEnums.MenuType_e.ItemMenu
                        _smartMenu.GenerateMenuItems(mnuType, mnu.IMMSItem)

                    Case IMMSEnums.MenuType_e.ItemMenuHome
                        _smartMenu.GenerateMenuItems(mnuType, mnu.IMMSItem)

                End Select

                ' The menu is shown relative to scrHome at the point the event supplied.
                _smartMenu.DisplayMenu(scrHome, actionPt)

            Else
                Exit Sub
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Switches to program mode and selects the given item on the tree
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HandleDoubleClickDisplay_(ByVal evmt As IMMSEnums.IMMSCommandType_e, ByVal mnu As CoreFramework.CommanderTreenode) Handles scrHome.DoubleclickDisplay
        Try
            'selects the corresponding item on the tree.
            ltvLeftTree.HomeMode = False

            ' Program mode is set on the tree and in ApplicationFeaturesManager before the program
            ' button is passed to _screenManager, so the node selection below happens in program
            ' mode.
            ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.ProgramPC

            _screenManager.Add(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)

            ' The tree is handed _Priam again before selecting, and the command type is stored
            ' before the selection, so work that follows the selection sees the new command type.
            ltvLeftTree.System_IMMS = _Priam
            _commandType = evmt   'Store the last command

            ' The node is found by its item rather than by the node object, so mnu must carry a
            ' non-null IMMSItem.
            ltvLeftTree.SelectNode(mnu.IMMSItem)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Handles a change of the selected item type on the tree
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HandleSelectedTypeChanged_(ByVal sender As Object, ByVal evmt As IMMSEnums.IMMSCommandType_e) Handles ltvLeftTree.SelectedTypeChanged
        Try
            ' Tree events reach the same path as direct calls, so the tree and outside callers
            ' share one selection routine.
            HandleTreeViewSelect(evmt)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Gets executed when an item is selected from the tv.
    ''' </summary>
    ''' <param name="sel"></param>
    ''' <remarks></remarks>
    Public Sub HandleTreeViewSelect(ByVal sel As IMMSEnums.IMMSCommandType_e)
        Try

            ' Marshals to the UI thread with the same pattern as HandleToolBarClick before any
            ' control is touched.
            If Me.InvokeRequired Then
                Dim d As New CommandTypeCallback(AddressOf HandleTreeViewSelect)
                Invoke(d, New Object() {sel})
                Return
            End If

            Dim blnSystemObjectSelected As Boolean
            Dim mmntType As IMMSEnums.IMMSCommandType_e = sel

            Try
                ' The status bar shows Waiting for the length of the rebind and goes back to Ready
                ' at the end.
                UpdateStatusBar(GuiStatus.Waiting)

                _commandType = mmntType


                ' With no selected node, _commanderTreeNode keeps its previous value and is still
                ' used below and by RefreshMainView.
                If ltvLeftTree.tvwMain.SelectedNode IsNot Nothing Then
                    _Priam.TreeviewSelection = ltvLeftTree.IMMSSelected

                    _commanderTreeNode = ltvLeftTree.tvwMain.SelectedNode

                    If _commanderTreeNode.IMMSItem IsNot Nothing Then

                        ' The node is handed to the info panel that matches its item type, so that
                        ' panel holds the node before the program screen is refreshed.
                        Select Case _commanderTreeNode.IMMSItem.IMMSType

                            Case IMMSEnums.IMMSCommandType_e.msys
                                sysSystemInfo.CmdTreeNode = _commanderTreeNode
                            Case IMMSEnums.IMMSCommandType_e.mSite
                                sitSiteInfo.CmdTreeNode = _commanderTreeNode
                            Case IMMSEnums.IMMSCommandType_e.mController
                                setControllerSettings.CmdTreeNode = _commanderTreeNode
                                blnSystemObjectSelected = True

                        End Select

                    End If


                End If

                '
                '  Change the tabs on the settings screens to saved position
                '
                Dim idx As Integer
                ' Each tab control has Selected set on its own active tab, so the same tab stays
                ' shown across a change of selection; a control with no active tab is left alone.
                If tabSystemProgramming.ActiveTab IsNot Nothing Then
                    idx = tabSystemProgramming.ActiveTab.Index
                    tabSystemProgramming.Tabs(idx).Selected = True
                End If

                If tabSiteProgramming.ActiveTab IsNot Nothing Then
                    idx = tabSiteProgramming.ActiveTab.Index
                    tabSiteProgramming.Tabs(idx).Selected = True
                End If

                If tabControllerProgramming.ActiveTab IsNot Nothing Then
                    idx = tabControllerProgramming.ActiveTab.Index
                    tabControllerProgramming.Tabs(idx).Selected = True
                End If

                ' Home Refreshing
                If ltvLeftTree.HomeMode = False Then

                    ' In program mode a system, site or controller all go through the program
                    ' button, which ends in RefreshMainView; mSubRoutine and any other type leave
                    ' the screen as it is.
                    Select Case mmntType

                        Case IMMSEnums.IMMSCommandType_e.msys
                            HandleToolBarClick(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)

                        Case IMMSEnums.IMMSCommandType_e.mSite
                            HandleToolBarClick(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)

                        Case IMMSEnums.IMMSCommandType_e.mController

                            HandleToolBarClick(IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)


                        Case IMMSEnums.IMMSCommandType_e.mSubRoutine

                    End Select

                Else
                    ' In home mode the home screen is shown and then pointed at the selected item.
                    HandleToolBarClick(IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton)

                    ' The inner Try keeps a failure on the home screen from skipping the
                    ' controller and status updates that follow.
                    Try
                        scrHome.SelectedObject = ltvLeftTree.IMMSSelected.IMMSItem
                    Catch ex As Exception
                        _exceptionHandler.HandleException(ex, True)
                    End Try
                End If


                ' Runs after the screen switch in both modes, so the alarm indicators follow
                ' whichever node was last stored.
                UpdateSelectedController(_commanderTreeNode)


                UpdateStatusBar(GuiStatus.Ready)
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Tracks the selected controller and updates the alarm indicators
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateSelectedController(ByVal cmdNode As CoreFramework.CommanderTreenode)
        ' Alarm state follows the selected node: the panel is enabled only for an ACCController
        ' that has ModeAlarms, and its image shows alarms only when HasAlarms returns True.
        Dim acc As CoreFramework.ACCController
        Dim ww As CoreFramework.BController
        Try
            ' Marshals to the UI thread with the same pattern as the other handlers.
            If Me.InvokeRequired Then
                Dim d As New ControllerSelectHandler(AddressOf UpdateSelectedController)
                Invoke(d, New Object() {cmdNode})
                Return
            End If

            If Not cmdNode Is Nothing Then

                If Not cmdNode.IMMSItem Is Nothing Then

                    If TypeOf cmdNode.IMMSItem Is ACCController Then
                        SetAlarmPanelEnabled(True)
                        acc = DirectCast(cmdNode.IMMSItem, ACCController)
                        ' An ACCController with no ModeAlarms still becomes the selected
                        ' controller, but its alarm panel is disabled and cleared.
                        If Not acc.ModeAlarms Is Nothing Then
                            If acc.ModeAlarms.HasAlarms() Then
                                SetAlarmPanelImage(True)
                            Else
                                SetAlarmPanelImage(False)
                            End If
                        Else
                            SetAlarmPanelEnabled(False)
                            SetAlarmPanelImage(False)
                        End If
                        _selectedController = acc

                    ElseIf TypeOf cmdNode.IMMSItem Is BController Then
                        ' A BController is remembered as the selected controller but never enables
                        ' the alarm panel.
                        ww = DirectCast(cmdNode.IMMSItem, BController)
                        _selectedController = ww
                        SetAlarmPanelEnabled(False)
                        SetAlarmPanelImage(False)
                    Else
                        ' A node whose item is neither controller type, a node with no item, and a
                        ' missing node all clear the selected controller and the alarm panel.
                        _selectedController = Nothing
                        SetAlarmPanelEnabled(False)
                        SetAlarmPanelImage(False)
                    End If
                Else
                    _selectedController = Nothing
                    SetAlarmPanelEnabled(False)
                    SetAlarmPanelImage(False)
                End If
            Else
                _selectedController = Nothing
                SetAlarmPanelImage(False)
                SetAlarmPanelEnabled(False)
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Changes Sensors Contols based on ACC vs BController
    ''' </summary>
    ''' <param name="_coring"></param>
    ''' <remarks></remarks>
    Private Sub UpdateControllerPanels(ByVal _coring As CoreFramework.ControllerBase)
        Try
            ' Marshals to the UI thread with the same pattern as the other handlers.
            If Me.InvokeRequired Then
                Dim d As New ControllerCallback(AddressOf UpdateControllerPanels)
                Invoke(d, New Object() {_coring})
                Return
            End If

            ' The two controller kinds get opposite layouts: a BController shows nwwControllerNWW
            ' and the legacy sensor panel and hides the Custom Manual tab; any other controller
            ' shows AccNonWW, the ACC sensor control and that tab.
            If TypeOf _coring Is BController Then

                ' Tabs are found by their key text, so renaming a tab key in the designer has to
                ' be matched here.
                tabControllerProgramming.Tabs("Custom Manual").Visible = False

                nwwControllerNWW.Visible = True
                nwwControllerNWW.Dock = DockStyle.Fill

                AccNonWW.Visible = False

                ' Sensors
                pnlControllerSensors.Visible = True
                pnlLegacyControllerSensors.BorderStyle = BorderStyle.None
                pnlLegacyControllerSensors.Visible = True
                CtlACCSensor1.Visible = False

            Else

                tabControllerProgramming.Tabs("Custom Manual").Visible = True

                ' AccNonWW is brought to the front before it fills the panel, so it is drawn above
                ' controls docked in the same place.
                AccNonWW.BringToFront()
                AccNonWW.Dock = DockStyle.Fill
                AccNonWW.Visible = True
                nwwControllerNWW.Visible = False

                ' Sensors
                pnlControllerSensors.Visible = True
                pnlLegacyControllerSensors.Visible = False

                CtlACCSensor1.Visible = True

            End If

            ' RefreshMainView hides these two panels before rebinding a controller, and they are
            ' shown again only here, after the layout for the controller kind is set.
            pnlController.Visible = True
            pnlControllerSettings.Visible = True

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Left Panel Management"

    ''' <summary>
    ''' Manages the properites of the left date tree to show only what is needed
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshMainView() Handles mnuFlowHistory.Click
        Dim _Comp As CoreFramework.SiteBase
        Dim _coring As CoreFramework.ControllerBase
        Dim _coring2 As CoreFramework.ControllerBase
        Try
            ' Invoked with no arguments because the method takes none; the same pattern then
            ' returns so the body runs only on the UI thread.
            If Me.InvokeRequired Then
                Dim d As New RefreshViewHandler(AddressOf RefreshMainView)
                Invoke(d)
                Return
            End If

            ' The case is picked only from _commandType; mUnknown just disables the comm panels
            ' and leaves the bound data in place.
            Select Case _commandType
                Case IMMSEnums.IMMSCommandType_e.mUnknown
                    SetCommPanelsEnabled(False)
                Case IMMSEnums.IMMSCommandType_e.msys
                    ' For the system case all system controls are bound to _Priam before
                    ' RefreshSystem runs.
                    SetEmulationPanelEnabled(False)
                    SetCommPanelsEnabled(False)
                    SplitContainer1.Panel2Collapsed = False
                    ' Make sure the data is attached to the screen for that object
                    sysSystemInfo.SystemData = _Priam
                    nwwSystemNWW.NonWWindows = _Priam.NonWaterWindows
                    nwwSystemNWW.SystemDevice = _Priam

                    ctlSelectedObjectContainer1.SelectedObject = _Priam

                    RefreshSystem()
                Case IMMSEnums.IMMSCommandType_e.mSite
                    ' A missing node, a missing item, or an item that is not a SiteBase ends the
                    ' refresh here, leaving the panels as the previous selection left them.
                    If _commanderTreeNode Is Nothing Then Exit Sub
                    If _commanderTreeNode.IMMSItem Is Nothing Then Exit Sub
                    If Not TypeOf _commanderTreeNode.IMMSItem Is CoreFramework.SiteBase Then Exit Sub

                    SetEmulationPanelEnabled(False)
                    SplitContainer1.Panel2Collapsed = False

                    ' The home screen lists the site before the site panels are bound.
                    scrHome.List(_commanderTreeNode, DirectCast(_commanderTreeNode.IMMSItem, CoreFramework.SiteBase))

                    nwwSiteNWW.NonWWindows = DirectCast(_commanderTreeNode.IMMSItem, CoreFramework.SiteBase).SiteNonWaterWindows
                    nwwSiteNWW.SystemDevice = _commanderTreeNode.IMMSItem

                    sitSiteInfo.SiteData = _commanderTreeNode.IMMSItem
                    'Here we have a high level site, let's hook up the sensors
                    If TypeOf _commanderTreeNode.IMMSItem Is CoreFramework.SiteACC Then

                        ' An ACC site shows no sensor panel and enables the comm panels; every
                        ' other site shows a 275-pixel sensor panel docked right and disables
                        ' them.
                        Me.pnlSiteSensors.Visible = False
                        pnlSiteSettings.Dock = DockStyle.Fill
                        SetCommPanelsEnabled(True)

                    Else
                        pnlSiteSensors.Visible = True
                        pnlSiteSensors.Width = 275
                        pnlSiteSensors.Dock = DockStyle.Right

                        pnlSiteSettings.Dock = DockStyle.Fill


                        If DirectCast(_commanderTreeNode.IMMSItem, CoreFramework.SiteBase).SiteControllers.Count > 0 Then
                            ' For example, a site with two controllers takes its sensors from the
                            ' controller at index 0 only.
                            _coring = DirectCast(_commanderTreeNode.IMMSItem, CoreFramework.SiteBase).SiteControllers(0)

                            ' Indexes 0 to 2, so the first controller of a non-ACC site must hold
                            ' at least three sensors. A site with no controllers skips this block,
                            ' and the sensor panel is hidden instead.
                            senSiteSensor1.SensorData = _coring.Sensors.Item(0)
                            senSiteSensor2.SensorData = _coring.Sensors.Item(1)
                            senSiteSensor3.SensorData = _coring.Sensors.Item(2)
                        Else
                            pnlSiteSensors.Visible = False
                        End If

                        SetCommPanelsEnabled(False)

                    End If


                    ' The site item becomes the selected object once its panels are bound.
                    _Comp = _commanderTreeNode.IMMSItem

                    ctlSelectedObjectContainer1.SelectedObject = _Comp

                Case IMMSEnums.IMMSCommandType_e.mController

                    ' The ET Settings tab follows ApplicationFeaturesManager.ETEnabled before the
                    ' guards below, so the tab is updated even when the refresh then exits.
                    If ApplicationFeaturesManager.ETEnabled Then
                        If Not tabControllerProgramming.Tabs("ET Settings").Visible Then
                            tabControllerProgramming.Tabs("ET Settings").Visible = True
                        End If
                    Else
                        If tabControllerProgramming.Tabs("ET Settings").Visible Then
                            tabControllerProgramming.Tabs("ET Settings").Visible = False
                        End If
                    End If

                    ' The same guards as the site case apply, here requiring a ControllerBase
                    ' item.
                    If _commanderTreeNode Is Nothing Then Exit Sub
                    If _commanderTreeNode.IMMSItem Is Nothing Then Exit Sub
                    If Not TypeOf _commanderTreeNode.IMMSItem Is CoreFramework.ControllerBase Then Exit Sub

                    SplitContainer1.Panel2Collapsed = False
                    SetEmulationPanelEnabled(True)

                    ' Both controller panels are hidden while controls are rebound;
                    ' UpdateControllerPanels shows them again at the end.
                    pnlController.Visible = False
                    pnlControllerSettings.Visible = False

                    _coring2 = _commanderTreeNode.IMMSItem
                    ' The settings control is given the controller only when it has none or holds
                    ' a different object, compared by reference, so reselecting the same
                    ' controller does not assign it again.
                    If Not setControllerSettings.Controller Is Nothing Then
                        If Not setControllerSettings.Controller Is _commanderTreeNode.IMMSItem Then
                            setControllerSettings.Controller = _commanderTreeNode.IMMSItem
                        End If
                    Else
                        setControllerSettings.Controller = _commanderTreeNode.IMMSItem
                    End If


                    ' Both kinds store their ControllerType in _controllerType, but bind different
                    ' controls: a BController fills the non-water-window and legacy sensor
                    ' controls, while other controllers fill AccNonWW, the ACC sensor and custom
                    ' manual controls.
                    If TypeOf _coring2 Is BController Then

                        nwwControllerNWW.NonWWindows = _coring2.ControllerNonWaterWindows
                        nwwControllerNWW.SystemDevice = _coring2

                        _controllerType = _coring2.ControllerType

                        CtlStationSettings1.Controller = DirectCast(_coring2, BController)
                        ' Indexes 0 to 2 are read without a count check, so a BController must
                        ' hold at least three sensors.
                        senControllerSensor1.SensorData = _coring2.Sensors.Item(0)
                        senControllerSensor2.SensorData = _coring2.Sensors.Item(1)
                        senControllerSensor3.SensorData = _coring2.Sensors.Item(2)

                    Else
                        AccNonWW.Controller = _coring2

                        _controllerType = _coring2.ControllerType
                        CtlStationSettings1.Controller = _coring2
                        CtlACCSensor1.Controller = _coring2
                        CtlcustomManuals1.Controller = _coring2

                    End If

                    ' The ET, programming and header controls are bound for both controller kinds.
                    CtlETSettings1.Controller = _coring2
                    CtlProgramming1.Controller = _coring2
                    ctlProgramHeader1.Controller = _coring2
                    SetProgrammingVisible(True)

                    ctlSelectedObjectContainer1.SelectedObject = _coring2

                    ' The panel layout is switched only after the controls hold the new
                    ' controller.
                    UpdateControllerPanels(_coring2)
                    ' The Hardware tab's settings fill on its activation; with that tab already shown
                    ' they are filled here for the controller just bound.
                    If tabControllerProgramming.Tabs("Controller Hardware").Selected Then
                        setControllerSettings.Populate()
                        CtlACCSensor1.Populate()
                    End If


                    ' Comm panels are enabled only after the controller has been bound.
                    SetCommPanelsEnabled(True)

            End Select


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
        End Try

    End Sub


    ''' <summary>
    ''' Gets called when NODE is clicked to display the menu
    ''' </summary>
    ''' <param name="actionPt">The point where the menu is displayed.</param>
    ''' <remarks></remarks>
    Private Sub HandlePublishTreeMenu_(ByVal evmt As IMMSEnums.IMMSCommandType_e, ByVal actionPt As Point) Handles ltvLeftTree.GenerateMenu
        ' Tree menus are always folder menus built without an item, for the tree's current
        ' selection; unlike the home-screen overload, this one does not change _commandType.
        If _smartMenu IsNot Nothing Then
            If ltvLeftTree.IMMSSelected Is Nothing Then Exit Sub

            'provide any control that the Smart Menu cares about
            'with an object that notifies it of program level changes.
            _smartMenu.HomeMode = ltvLeftTree.HomeMode


            _smartMenu.CommanderNode = ltvLeftTree.IMMSSelected
            _smartMenu.GenerateMenuItems(IMMSEnums.MenuType_e.FolderMenu, Nothing)

            'pops up above the  mouse click point which has been passed into here...
            _smartMenu.DisplayMenu(ltvLeftTree, actionPt)


        End If

    End Sub

#End Region

#Region "Menu and Toolbar Management"

    ''' <summary>
    ''' Actually executes commands from the Add,Delete, Command menus
    ''' </summary>
    ''' <param name="cmnd">The identifier of the command to execute.</param>
    ''' <remarks></remarks>
    Private Sub HandleMenuToolbarCommand_(ByVal cmnd As CoreFramework.IMMSCommand)

        Try
            ' After these commands the tree is handed _Priam again; some also move _commandType so
            ' the next RefreshMainView shows the system or the new site.
            Select Case cmnd.Command
                Case IMMSEnums.IMMSMenuCommand_e.Add_, IMMSEnums.IMMSMenuCommand_e.Delete, IMMSEnums.IMMSMenuCommand_e.Add_Controller
                    ltvLeftTree.System_IMMS = _Priam

                ' After a controller is deleted the view falls back to the system case, since the
                ' deleted controller can no longer be shown.
                Case IMMSEnums.IMMSMenuCommand_e.Delete_Controller
                    ltvLeftTree.System_IMMS = _Priam
                    _commandType = IMMSEnums.IMMSCommandType_e.msys

                Case IMMSEnums.IMMSMenuCommand_e.Add_Site
                    ltvLeftTree.System_IMMS = _Priam
                    _commandType = IMMSEnums.IMMSCommandType_e.mSite

                ' Delete_Site and Calculate_All both repopulate the programming totals and the
                ' selected object, but only Delete_Site hands the tree _Priam again.
                Case IMMSEnums.IMMSMenuCommand_e.Delete_Site, IMMSEnums.IMMSMenuCommand_e.Calculate_All
                    'need to recalc the total
                    CtlProgramming1.Populate(ctlProgramming.PopulateOptions_e.All)
                    ctlSelectedObjectContainer1.Populate()
                    If cmnd.Command = IMMSEnums.IMMSMenuCommand_e.Delete_Site Then ltvLeftTree.System_IMMS = _Priam

            End Select
        Catch ex As Exception
            ' Any other command is ignored here; failures are reported to _exceptionHandler.
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

End Class
