Partial Class frmMainGUI
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        _components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainGUI))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim OverviewFilters1 As IMSCore.OverviewFilters = New IMSCore.OverviewFilters
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbarMain")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Home")
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Back")
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Print")
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SyncAll")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Save")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Add")
        Dim ButtonTool25 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete")
        Dim ButtonTool26 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Verify")
        Dim StateButtonTool1 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Report", "")
        Dim StateButtonTool3 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Month", "")
        Dim ButtonTool27 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Export")
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Program")
        Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Overview")
        Dim ButtonTool30 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Water")
        Dim ButtonTool31 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Alarms")
        Dim ButtonTool32 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Notes")
        Dim ButtonTool33 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NonWW")
        Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Analysis")
        Dim ButtonTool16 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Login")
        Dim ButtonTool17 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Settings")
        Dim ButtonTool18 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Help")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Home")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Back")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Print")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SyncAll")
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Save")
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool19 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Program")
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool20 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Overview")
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool21 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Analysis")
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool22 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Login")
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool23 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Settings")
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool24 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Help")
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool34 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Add")
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool35 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Delete")
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool36 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Verify")
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool37 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Export")
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool40 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Water")
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool41 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Alarms")
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool42 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Notes")
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool43 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NonWW")
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim StateButtonTool2 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Report", "")
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim StateButtonTool4 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Month", "")
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.CtlProgramming1 = New RenvaVio.ctlProgramming
        Me.ctlProgramHeader1 = New RenvaVio.ctlProgramHeader
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.AccNonWW = New RenvaVio.ctlACCNonWaterWindows
        Me.nwwControllerNWW = New RenvaVio.ctlNonWaterWindows
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.pnlController = New RenvaVio.ctlFlickerFreePanel
        Me.pnlControllerSettings = New RenvaVio.ctlFlickerFreePanel
        Me.setControllerSettings = New RenvaVio.ctlControllerSettings
        Me.spltHardware = New System.Windows.Forms.Splitter
        Me.pnlControllerSensors = New RenvaVio.UltraGroupBoxCustom
        Me.pnlLegacyControllerSensors = New RenvaVio.ctlFlickerFreePanel
        Me.senControllerSensor3 = New RenvaVio.ctlSensorSettings
        Me.senControllerSensor2 = New RenvaVio.ctlSensorSettings
        Me.senControllerSensor1 = New RenvaVio.ctlSensorSettings
        Me.CtlACCSensor1 = New RenvaVio.ctlACCSensor
        Me.UltraTabPageControl8 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.CtlStationSettings1 = New RenvaVio.ctlStationSettings
        Me.UltraTabPageControl9 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.CtlcustomManuals1 = New RenvaVio.ctlcustomManualRules
        Me.UltraTabPageControl10 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel1 = New RenvaVio.ctlFlickerFreePanel
        Me.CtlETSettings1 = New RenvaVio.ctlETSettings
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.nwwSystemNWW = New RenvaVio.ctlNonWaterWindows
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.sysSystemInfo = New RenvaVio.ctlSystemInformation
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.nwwSiteNWW = New RenvaVio.ctlNonWaterWindows
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.pnlSiteSettings = New RenvaVio.ctlFlickerFreePanel
        Me.sitSiteInfo = New RenvaVio.ctlSiteInformation
        Me.pnlSiteSensors = New RenvaVio.UltraGroupBoxCustom
        Me.senSiteSensor3 = New RenvaVio.ctlSensorSettings
        Me.senSiteSensor2 = New RenvaVio.ctlSensorSettings
        Me.senSiteSensor1 = New RenvaVio.ctlSensorSettings
        Me.mnuMain = New System.Windows.Forms.MainMenu(Me._components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuLogin = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuOpenFromFile = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuPrint = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuBack = New System.Windows.Forms.MenuItem
        Me.mnuHome = New System.Windows.Forms.MenuItem
        Me.mnuReports = New System.Windows.Forms.MenuItem
        Me.mnuIrrigationSummary = New System.Windows.Forms.MenuItem
        Me.mnuConfiguration = New System.Windows.Forms.MenuItem
        Me.mnuFlowHistory = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuProgramming = New System.Windows.Forms.MenuItem
        Me.mnuOverview = New System.Windows.Forms.MenuItem
        Me.mnuSettings = New System.Windows.Forms.MenuItem
        Me.mnuHardware = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.mnuSynchronize = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuIMMSHelp = New System.Windows.Forms.MenuItem
        Me.mnuFenlazoWebsite = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.tlbMain = New System.Windows.Forms.ToolBar
        Me.btnHome = New System.Windows.Forms.ToolBarButton
        Me.btnBack = New System.Windows.Forms.ToolBarButton
        Me.btnPrint = New System.Windows.Forms.ToolBarButton
        Me.btnSyncAll = New System.Windows.Forms.ToolBarButton
        Me.btnSave = New System.Windows.Forms.ToolBarButton
        Me.tlbsplit = New System.Windows.Forms.ToolBarButton
        Me.tlbProgram = New System.Windows.Forms.ToolBarButton
        Me.btnOverview = New System.Windows.Forms.ToolBarButton
        Me.btnAnalysis = New System.Windows.Forms.ToolBarButton
        Me.btnsplit2 = New System.Windows.Forms.ToolBarButton
        Me.btnLogin = New System.Windows.Forms.ToolBarButton
        Me.btnSettings = New System.Windows.Forms.ToolBarButton
        Me.btnHelp = New System.Windows.Forms.ToolBarButton
        Me.imlLarge = New System.Windows.Forms.ImageList(Me._components)
        Me.UltraStatusBar1 = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        Me.pnlClientMain = New RenvaVio.ctlFlickerFreePanel
        Me.tabControllerProgramming = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage3 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.tabSystemProgramming = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.tabSiteProgramming = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage2 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.anaAnalysis = New RenvaVio.ctlAnalysis
        Me.ovwOverview = New RenvaVio.ctlOverviewCalendar
        Me.scrHome = New RenvaVio.ctlHomeScreen
        Me.ctlACCFlowSummaryReport1 = New RenvaVio.ctlACCFlowSummaryReport
        Me.imlToolbar = New System.Windows.Forms.ImageList(Me._components)
        Me.ttipSplitter = New System.Windows.Forms.ToolTip(Me._components)
        Me.txtBoxForFocus = New System.Windows.Forms.TextBox
        Me.pnlNormalMode = New RenvaVio.ctlFlickerFreePanel
        Me.splMain = New System.Windows.Forms.Splitter
        Me.pnlLeftClient = New RenvaVio.ctlFlickerFreePanel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ltvLeftTree = New RenvaVio.ctlLeftTreeview
        Me.ctlSelectedObjectContainer1 = New RenvaVio.ctlExplorerBar
        Me.pnlRetrieveMode = New RenvaVio.ctlFlickerFreePanel
        Me.pnlRetrieveInner = New RenvaVio.ctlFlickerFreePanel
        Me.CtlRetrievedControllerInfo1 = New RenvaVio.ctlRetrievedControllerInfo
        Me.pnlBorderRight = New RenvaVio.ctlFlickerFreePanel
        Me.pnlBorderBottom = New RenvaVio.ctlFlickerFreePanel
        Me.pnlBorderLeft = New RenvaVio.ctlFlickerFreePanel
        Me.pnlBorderTop = New RenvaVio.ctlFlickerFreePanel
        Me.imgGuiStatus = New System.Windows.Forms.ImageList(Me._components)
        Me.imgListMisc = New System.Windows.Forms.ImageList(Me._components)
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me._components)
        Me.ImgListMain = New System.Windows.Forms.ImageList(Me._components)
        Me._frmMainGUI_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._frmMainGUI_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._frmMainGUI_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._frmMainGUI_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraTabPageControl5.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        Me.UltraTabPageControl7.SuspendLayout()
        Me.pnlController.SuspendLayout()
        Me.pnlControllerSettings.SuspendLayout()
        Me.pnlControllerSensors.SuspendLayout()
        Me.pnlLegacyControllerSensors.SuspendLayout()
        Me.UltraTabPageControl8.SuspendLayout()
        Me.UltraTabPageControl9.SuspendLayout()
        Me.UltraTabPageControl10.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.pnlSiteSettings.SuspendLayout()
        Me.pnlSiteSensors.SuspendLayout()
        Me.pnlClientMain.SuspendLayout()
        CType(Me.tabControllerProgramming, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabControllerProgramming.SuspendLayout()
        CType(Me.tabSystemProgramming, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSystemProgramming.SuspendLayout()
        CType(Me.tabSiteProgramming, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSiteProgramming.SuspendLayout()
        Me.pnlNormalMode.SuspendLayout()
        Me.pnlLeftClient.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlRetrieveMode.SuspendLayout()
        Me.pnlRetrieveInner.SuspendLayout()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.CtlProgramming1)
        Me.UltraTabPageControl5.Controls.Add(Me.ctlProgramHeader1)
        resources.ApplyResources(Me.UltraTabPageControl5, "UltraTabPageControl5")
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        '
        'CtlProgramming1
        '
        Me.CtlProgramming1.Controller = Nothing
        resources.ApplyResources(Me.CtlProgramming1, "CtlProgramming1")
        Me.CtlProgramming1.Name = "CtlProgramming1"
        Me.CtlProgramming1.SlotWidth = CType(91, Short)
        '
        'ctlProgramHeader1
        '
        Me.ctlProgramHeader1.Controller = Nothing
        resources.ApplyResources(Me.ctlProgramHeader1, "ctlProgramHeader1")
        Me.ctlProgramHeader1.Loaded = False
        Me.ctlProgramHeader1.Name = "ctlProgramHeader1"
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.AccNonWW)
        Me.UltraTabPageControl6.Controls.Add(Me.nwwControllerNWW)
        resources.ApplyResources(Me.UltraTabPageControl6, "UltraTabPageControl6")
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        '
        'AccNonWW
        '
        Me.AccNonWW.Controller = Nothing
        resources.ApplyResources(Me.AccNonWW, "AccNonWW")
        Me.AccNonWW.Name = "AccNonWW"
        '
        'nwwControllerNWW
        '
        resources.ApplyResources(Me.nwwControllerNWW, "nwwControllerNWW")
        Me.nwwControllerNWW.Name = "nwwControllerNWW"
        Me.nwwControllerNWW.NonWWindows = Nothing
        Me.nwwControllerNWW.SystemDevice = Nothing
        '
        'UltraTabPageControl7
        '
        Me.UltraTabPageControl7.Controls.Add(Me.pnlController)
        resources.ApplyResources(Me.UltraTabPageControl7, "UltraTabPageControl7")
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        '
        'pnlController
        '
        Me.pnlController.BackColor = System.Drawing.SystemColors.Control
        Me.pnlController.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlController.Controls.Add(Me.pnlControllerSettings)
        Me.pnlController.Controls.Add(Me.spltHardware)
        Me.pnlController.Controls.Add(Me.pnlControllerSensors)
        resources.ApplyResources(Me.pnlController, "pnlController")
        Me.pnlController.Name = "pnlController"
        '
        'pnlControllerSettings
        '
        Me.pnlControllerSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlControllerSettings.Controls.Add(Me.setControllerSettings)
        resources.ApplyResources(Me.pnlControllerSettings, "pnlControllerSettings")
        Me.pnlControllerSettings.Name = "pnlControllerSettings"
        '
        'setControllerSettings
        '
        Me.setControllerSettings.BackColor = System.Drawing.SystemColors.Control
        Me.setControllerSettings.CmdTreeNode = Nothing
        Me.setControllerSettings.Controller = Nothing
        resources.ApplyResources(Me.setControllerSettings, "setControllerSettings")
        Me.setControllerSettings.Name = "setControllerSettings"
        '
        'spltHardware
        '
        Me.spltHardware.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.spltHardware, "spltHardware")
        Me.spltHardware.Name = "spltHardware"
        Me.spltHardware.TabStop = False
        '
        'pnlControllerSensors
        '
        Me.pnlControllerSensors.BackColor = System.Drawing.SystemColors.Control
        Me.pnlControllerSensors.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Rectangle
        Me.pnlControllerSensors.Controls.Add(Me.pnlLegacyControllerSensors)
        Me.pnlControllerSensors.Controls.Add(Me.CtlACCSensor1)
        resources.ApplyResources(Me.pnlControllerSensors, "pnlControllerSensors")
        Me.pnlControllerSensors.Name = "pnlControllerSensors"
        '
        'pnlLegacyControllerSensors
        '
        Me.pnlLegacyControllerSensors.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLegacyControllerSensors.Controls.Add(Me.senControllerSensor3)
        Me.pnlLegacyControllerSensors.Controls.Add(Me.senControllerSensor2)
        Me.pnlLegacyControllerSensors.Controls.Add(Me.senControllerSensor1)
        resources.ApplyResources(Me.pnlLegacyControllerSensors, "pnlLegacyControllerSensors")
        Me.pnlLegacyControllerSensors.Name = "pnlLegacyControllerSensors"
        '
        'senControllerSensor3
        '
        Me.senControllerSensor3.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.senControllerSensor3, "senControllerSensor3")
        Me.senControllerSensor3.Name = "senControllerSensor3"
        Me.senControllerSensor3.SensorData = Nothing
        Me.senControllerSensor3.Title = "FRMG_SENSOR3_884"
        '
        'senControllerSensor2
        '
        Me.senControllerSensor2.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.senControllerSensor2, "senControllerSensor2")
        Me.senControllerSensor2.Name = "senControllerSensor2"
        Me.senControllerSensor2.SensorData = Nothing
        Me.senControllerSensor2.Title = "FRMG_SENSOR2_885"
        '
        'senControllerSensor1
        '
        Me.senControllerSensor1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.senControllerSensor1, "senControllerSensor1")
        Me.senControllerSensor1.Name = "senControllerSensor1"
        Me.senControllerSensor1.SensorData = Nothing
        Me.senControllerSensor1.Title = "FRMG_SENSOR1_886"
        '
        'CtlACCSensor1
        '
        Me.CtlACCSensor1.Controller = Nothing
        resources.ApplyResources(Me.CtlACCSensor1, "CtlACCSensor1")
        Me.CtlACCSensor1.Name = "CtlACCSensor1"
        '
        'UltraTabPageControl8
        '
        Me.UltraTabPageControl8.Controls.Add(Me.CtlStationSettings1)
        resources.ApplyResources(Me.UltraTabPageControl8, "UltraTabPageControl8")
        Me.UltraTabPageControl8.Name = "UltraTabPageControl8"
        '
        'CtlStationSettings1
        '
        Me.CtlStationSettings1.Controller = Nothing
        resources.ApplyResources(Me.CtlStationSettings1, "CtlStationSettings1")
        Me.CtlStationSettings1.Name = "CtlStationSettings1"
        Me.CtlStationSettings1.RetrieveDisplayType = IMSCore.IMMSEnums.RetrieveStationSSGDisplayType_e.NoSelection
        Me.CtlStationSettings1.RetrieveMode = False
        '
        'UltraTabPageControl9
        '
        Me.UltraTabPageControl9.Controls.Add(Me.CtlcustomManuals1)
        resources.ApplyResources(Me.UltraTabPageControl9, "UltraTabPageControl9")
        Me.UltraTabPageControl9.Name = "UltraTabPageControl9"
        '
        'CtlcustomManuals1
        '
        Me.CtlcustomManuals1.Controller = Nothing
        resources.ApplyResources(Me.CtlcustomManuals1, "CtlcustomManuals1")
        Me.CtlcustomManuals1.Name = "CtlcustomManuals1"
        '
        'UltraTabPageControl10
        '
        Me.UltraTabPageControl10.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.UltraTabPageControl10, "UltraTabPageControl10")
        Me.UltraTabPageControl10.Name = "UltraTabPageControl10"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CtlETSettings1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'CtlETSettings1
        '
        Me.CtlETSettings1.Controller = Nothing
        resources.ApplyResources(Me.CtlETSettings1, "CtlETSettings1")
        Me.CtlETSettings1.Name = "CtlETSettings1"
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.nwwSystemNWW)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'nwwSystemNWW
        '
        resources.ApplyResources(Me.nwwSystemNWW, "nwwSystemNWW")
        Me.nwwSystemNWW.Name = "nwwSystemNWW"
        Me.nwwSystemNWW.NonWWindows = Nothing
        Me.nwwSystemNWW.SystemDevice = Nothing
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.sysSystemInfo)
        resources.ApplyResources(Me.UltraTabPageControl2, "UltraTabPageControl2")
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        '
        'sysSystemInfo
        '
        Me.sysSystemInfo.BackColor = System.Drawing.SystemColors.Control
        Me.sysSystemInfo.CmdTreeNode = Nothing
        resources.ApplyResources(Me.sysSystemInfo, "sysSystemInfo")
        Me.sysSystemInfo.Name = "sysSystemInfo"
        Me.sysSystemInfo.SystemData = Nothing
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.nwwSiteNWW)
        resources.ApplyResources(Me.UltraTabPageControl3, "UltraTabPageControl3")
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        '
        'nwwSiteNWW
        '
        resources.ApplyResources(Me.nwwSiteNWW, "nwwSiteNWW")
        Me.nwwSiteNWW.Name = "nwwSiteNWW"
        Me.nwwSiteNWW.NonWWindows = Nothing
        Me.nwwSiteNWW.SystemDevice = Nothing
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.pnlSiteSettings)
        Me.UltraTabPageControl4.Controls.Add(Me.pnlSiteSensors)
        resources.ApplyResources(Me.UltraTabPageControl4, "UltraTabPageControl4")
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        '
        'pnlSiteSettings
        '
        resources.ApplyResources(Me.pnlSiteSettings, "pnlSiteSettings")
        Me.pnlSiteSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSiteSettings.Controls.Add(Me.sitSiteInfo)
        Me.pnlSiteSettings.Name = "pnlSiteSettings"
        '
        'sitSiteInfo
        '
        Me.sitSiteInfo.BackColor = System.Drawing.SystemColors.Control
        Me.sitSiteInfo.CmdTreeNode = Nothing
        resources.ApplyResources(Me.sitSiteInfo, "sitSiteInfo")
        Me.sitSiteInfo.Name = "sitSiteInfo"
        Me.sitSiteInfo.SiteData = Nothing
        '
        'pnlSiteSensors
        '
        resources.ApplyResources(Me.pnlSiteSensors, "pnlSiteSensors")
        Me.pnlSiteSensors.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Rectangle
        Me.pnlSiteSensors.Controls.Add(Me.senSiteSensor3)
        Me.pnlSiteSensors.Controls.Add(Me.senSiteSensor2)
        Me.pnlSiteSensors.Controls.Add(Me.senSiteSensor1)
        Me.pnlSiteSensors.Name = "pnlSiteSensors"
        '
        'senSiteSensor3
        '
        Me.senSiteSensor3.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.senSiteSensor3, "senSiteSensor3")
        Me.senSiteSensor3.Name = "senSiteSensor3"
        Me.senSiteSensor3.SensorData = Nothing
        Me.senSiteSensor3.Title = "FRMG_SITESEN_887"
        '
        'senSiteSensor2
        '
        Me.senSiteSensor2.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.senSiteSensor2, "senSiteSensor2")
        Me.senSiteSensor2.Name = "senSiteSensor2"
        Me.senSiteSensor2.SensorData = Nothing
        Me.senSiteSensor2.Title = "FRMG_SITESEN_888"
        '
        'senSiteSensor1
        '
        Me.senSiteSensor1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.senSiteSensor1, "senSiteSensor1")
        Me.senSiteSensor1.Name = "senSiteSensor1"
        Me.senSiteSensor1.SensorData = Nothing
        Me.senSiteSensor1.Title = "FRMG_SITESEN_889"
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuView, Me.mnuReports, Me.mnuTools, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLogin, Me.MenuItem6, Me.mnuOpenFromFile, Me.mnuSave, Me.mnuSaveAs, Me.mnuPrint, Me.MenuItem9, Me.mnuExit})
        resources.ApplyResources(Me.mnuFile, "mnuFile")
        '
        'mnuLogin
        '
        Me.mnuLogin.Index = 0
        resources.ApplyResources(Me.mnuLogin, "mnuLogin")
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        resources.ApplyResources(Me.MenuItem6, "MenuItem6")
        '
        'mnuOpenFromFile
        '
        Me.mnuOpenFromFile.Index = 2
        resources.ApplyResources(Me.mnuOpenFromFile, "mnuOpenFromFile")
        '
        'mnuSave
        '
        Me.mnuSave.Index = 3
        resources.ApplyResources(Me.mnuSave, "mnuSave")
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Index = 4
        resources.ApplyResources(Me.mnuSaveAs, "mnuSaveAs")
        '
        'mnuPrint
        '
        Me.mnuPrint.Index = 5
        resources.ApplyResources(Me.mnuPrint, "mnuPrint")
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 6
        resources.ApplyResources(Me.MenuItem9, "MenuItem9")
        '
        'mnuExit
        '
        Me.mnuExit.Index = 7
        resources.ApplyResources(Me.mnuExit, "mnuExit")
        '
        'mnuView
        '
        Me.mnuView.Index = 1
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBack, Me.mnuHome})
        resources.ApplyResources(Me.mnuView, "mnuView")
        '
        'mnuBack
        '
        Me.mnuBack.Index = 0
        resources.ApplyResources(Me.mnuBack, "mnuBack")
        '
        'mnuHome
        '
        Me.mnuHome.Index = 1
        resources.ApplyResources(Me.mnuHome, "mnuHome")
        '
        'mnuReports
        '
        Me.mnuReports.Index = 2
        Me.mnuReports.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuIrrigationSummary, Me.mnuConfiguration, Me.mnuFlowHistory})
        resources.ApplyResources(Me.mnuReports, "mnuReports")
        '
        'mnuIrrigationSummary
        '
        Me.mnuIrrigationSummary.Index = 0
        resources.ApplyResources(Me.mnuIrrigationSummary, "mnuIrrigationSummary")
        '
        'mnuConfiguration
        '
        Me.mnuConfiguration.Index = 1
        resources.ApplyResources(Me.mnuConfiguration, "mnuConfiguration")
        '
        'mnuFlowHistory
        '
        Me.mnuFlowHistory.Index = 2
        resources.ApplyResources(Me.mnuFlowHistory, "mnuFlowHistory")
        '
        'mnuTools
        '
        Me.mnuTools.Index = 3
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuProgramming, Me.mnuOverview, Me.mnuSettings, Me.mnuHardware, Me.MenuItem20, Me.mnuSynchronize})
        resources.ApplyResources(Me.mnuTools, "mnuTools")
        '
        'mnuProgramming
        '
        Me.mnuProgramming.Index = 0
        resources.ApplyResources(Me.mnuProgramming, "mnuProgramming")
        '
        'mnuOverview
        '
        Me.mnuOverview.Index = 1
        resources.ApplyResources(Me.mnuOverview, "mnuOverview")
        '
        'mnuSettings
        '
        Me.mnuSettings.Index = 2
        resources.ApplyResources(Me.mnuSettings, "mnuSettings")
        '
        'mnuHardware
        '
        Me.mnuHardware.Index = 3
        resources.ApplyResources(Me.mnuHardware, "mnuHardware")
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 4
        resources.ApplyResources(Me.MenuItem20, "MenuItem20")
        '
        'mnuSynchronize
        '
        Me.mnuSynchronize.Index = 5
        resources.ApplyResources(Me.mnuSynchronize, "mnuSynchronize")
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 4
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuIMMSHelp, Me.mnuFenlazoWebsite, Me.mnuAbout})
        resources.ApplyResources(Me.mnuHelp, "mnuHelp")
        '
        'mnuIMMSHelp
        '
        Me.mnuIMMSHelp.Index = 0
        resources.ApplyResources(Me.mnuIMMSHelp, "mnuIMMSHelp")
        '
        'mnuFenlazoWebsite
        '
        Me.mnuFenlazoWebsite.Index = 1
        resources.ApplyResources(Me.mnuFenlazoWebsite, "mnuFenlazoWebsite")
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 2
        resources.ApplyResources(Me.mnuAbout, "mnuAbout")
        '
        'tlbMain
        '
        resources.ApplyResources(Me.tlbMain, "tlbMain")
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnHome, Me.btnBack, Me.btnPrint, Me.btnSyncAll, Me.btnSave, Me.tlbsplit, Me.tlbProgram, Me.btnOverview, Me.btnAnalysis, Me.btnsplit2, Me.btnLogin, Me.btnSettings, Me.btnHelp})
        Me.tlbMain.ImageList = Me.imlLarge
        Me.tlbMain.Name = "tlbMain"
        '
        'btnHome
        '
        resources.ApplyResources(Me.btnHome, "btnHome")
        Me.btnHome.Name = "btnHome"
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.Name = "btnBack"
        '
        'btnPrint
        '
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.Name = "btnPrint"
        '
        'btnSyncAll
        '
        resources.ApplyResources(Me.btnSyncAll, "btnSyncAll")
        Me.btnSyncAll.Name = "btnSyncAll"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        '
        'tlbsplit
        '
        Me.tlbsplit.Name = "tlbsplit"
        Me.tlbsplit.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tlbProgram
        '
        resources.ApplyResources(Me.tlbProgram, "tlbProgram")
        Me.tlbProgram.Name = "tlbProgram"
        '
        'btnOverview
        '
        resources.ApplyResources(Me.btnOverview, "btnOverview")
        Me.btnOverview.Name = "btnOverview"
        '
        'btnAnalysis
        '
        resources.ApplyResources(Me.btnAnalysis, "btnAnalysis")
        Me.btnAnalysis.Name = "btnAnalysis"
        '
        'btnsplit2
        '
        Me.btnsplit2.Name = "btnsplit2"
        Me.btnsplit2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnLogin
        '
        resources.ApplyResources(Me.btnLogin, "btnLogin")
        Me.btnLogin.Name = "btnLogin"
        '
        'btnSettings
        '
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.Name = "btnSettings"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        '
        'imlLarge
        '
        Me.imlLarge.ImageStream = CType(resources.GetObject("imlLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlLarge.TransparentColor = System.Drawing.Color.Transparent
        Me.imlLarge.Images.SetKeyName(0, "")
        Me.imlLarge.Images.SetKeyName(1, "")
        Me.imlLarge.Images.SetKeyName(2, "")
        Me.imlLarge.Images.SetKeyName(3, "")
        Me.imlLarge.Images.SetKeyName(4, "")
        Me.imlLarge.Images.SetKeyName(5, "")
        Me.imlLarge.Images.SetKeyName(6, "")
        Me.imlLarge.Images.SetKeyName(7, "")
        Me.imlLarge.Images.SetKeyName(8, "")
        Me.imlLarge.Images.SetKeyName(9, "")
        Me.imlLarge.Images.SetKeyName(10, "")
        Me.imlLarge.Images.SetKeyName(11, "")
        Me.imlLarge.Images.SetKeyName(12, "")
        Me.imlLarge.Images.SetKeyName(13, "")
        Me.imlLarge.Images.SetKeyName(14, "")
        Me.imlLarge.Images.SetKeyName(15, "")
        Me.imlLarge.Images.SetKeyName(16, "")
        Me.imlLarge.Images.SetKeyName(17, "")
        Me.imlLarge.Images.SetKeyName(18, "")
        Me.imlLarge.Images.SetKeyName(19, "")
        Me.imlLarge.Images.SetKeyName(20, "")
        '
        'UltraStatusBar1
        '
        resources.ApplyResources(Me.UltraStatusBar1, "UltraStatusBar1")
        Me.UltraStatusBar1.Name = "UltraStatusBar1"
        '
        'pnlClientMain
        '
        Me.pnlClientMain.Controls.Add(Me.tabControllerProgramming)
        Me.pnlClientMain.Controls.Add(Me.tabSystemProgramming)
        Me.pnlClientMain.Controls.Add(Me.tabSiteProgramming)
        Me.pnlClientMain.Controls.Add(Me.anaAnalysis)
        Me.pnlClientMain.Controls.Add(Me.ovwOverview)
        Me.pnlClientMain.Controls.Add(Me.scrHome)
        Me.pnlClientMain.Controls.Add(Me.ctlACCFlowSummaryReport1)
        resources.ApplyResources(Me.pnlClientMain, "pnlClientMain")
        Me.pnlClientMain.Name = "pnlClientMain"
        '
        'tabControllerProgramming
        '
        Me.tabControllerProgramming.Controls.Add(Me.UltraTabSharedControlsPage3)
        Me.tabControllerProgramming.Controls.Add(Me.UltraTabPageControl5)
        Me.tabControllerProgramming.Controls.Add(Me.UltraTabPageControl6)
        Me.tabControllerProgramming.Controls.Add(Me.UltraTabPageControl7)
        Me.tabControllerProgramming.Controls.Add(Me.UltraTabPageControl8)
        Me.tabControllerProgramming.Controls.Add(Me.UltraTabPageControl9)
        Me.tabControllerProgramming.Controls.Add(Me.UltraTabPageControl10)
        resources.ApplyResources(Me.tabControllerProgramming, "tabControllerProgramming")
        Me.tabControllerProgramming.Name = "tabControllerProgramming"
        Me.tabControllerProgramming.SharedControlsPage = Me.UltraTabSharedControlsPage3
        UltraTab1.Key = "Controller Scheduling"
        UltraTab1.TabPage = Me.UltraTabPageControl5
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        UltraTab2.Key = "Controller Non-Water Windows"
        UltraTab2.TabPage = Me.UltraTabPageControl6
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        UltraTab3.Key = "Controller Hardware"
        UltraTab3.TabPage = Me.UltraTabPageControl7
        resources.ApplyResources(UltraTab3, "UltraTab3")
        UltraTab3.ForceApplyResources = ""
        UltraTab4.Key = "Station Settings"
        UltraTab4.TabPage = Me.UltraTabPageControl8
        resources.ApplyResources(UltraTab4, "UltraTab4")
        UltraTab4.ForceApplyResources = ""
        UltraTab5.Key = "Custom Manual"
        UltraTab5.TabPage = Me.UltraTabPageControl9
        resources.ApplyResources(UltraTab5, "UltraTab5")
        UltraTab5.ForceApplyResources = ""
        UltraTab6.Key = "ET Settings"
        UltraTab6.TabPage = Me.UltraTabPageControl10
        resources.ApplyResources(UltraTab6, "UltraTab6")
        UltraTab6.ForceApplyResources = ""
        Me.tabControllerProgramming.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6})
        '
        'UltraTabSharedControlsPage3
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage3, "UltraTabSharedControlsPage3")
        Me.UltraTabSharedControlsPage3.Name = "UltraTabSharedControlsPage3"
        '
        'tabSystemProgramming
        '
        Me.tabSystemProgramming.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.tabSystemProgramming.Controls.Add(Me.UltraTabPageControl1)
        Me.tabSystemProgramming.Controls.Add(Me.UltraTabPageControl2)
        resources.ApplyResources(Me.tabSystemProgramming, "tabSystemProgramming")
        Me.tabSystemProgramming.Name = "tabSystemProgramming"
        Me.tabSystemProgramming.SharedControlsPage = Me.UltraTabSharedControlsPage1
        UltraTab7.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab7, "UltraTab7")
        UltraTab7.ForceApplyResources = ""
        UltraTab8.TabPage = Me.UltraTabPageControl2
        resources.ApplyResources(UltraTab8, "UltraTab8")
        UltraTab8.ForceApplyResources = ""
        Me.tabSystemProgramming.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab7, UltraTab8})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'tabSiteProgramming
        '
        Me.tabSiteProgramming.Controls.Add(Me.UltraTabSharedControlsPage2)
        Me.tabSiteProgramming.Controls.Add(Me.UltraTabPageControl3)
        Me.tabSiteProgramming.Controls.Add(Me.UltraTabPageControl4)
        resources.ApplyResources(Me.tabSiteProgramming, "tabSiteProgramming")
        Me.tabSiteProgramming.Name = "tabSiteProgramming"
        Me.tabSiteProgramming.SharedControlsPage = Me.UltraTabSharedControlsPage2
        UltraTab9.TabPage = Me.UltraTabPageControl3
        resources.ApplyResources(UltraTab9, "UltraTab9")
        UltraTab9.ForceApplyResources = ""
        UltraTab10.TabPage = Me.UltraTabPageControl4
        resources.ApplyResources(UltraTab10, "UltraTab10")
        UltraTab10.ForceApplyResources = ""
        Me.tabSiteProgramming.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab9, UltraTab10})
        '
        'UltraTabSharedControlsPage2
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage2, "UltraTabSharedControlsPage2")
        Me.UltraTabSharedControlsPage2.Name = "UltraTabSharedControlsPage2"
        '
        'anaAnalysis
        '
        Me.anaAnalysis.AnalysisMGR = Nothing
        resources.ApplyResources(Me.anaAnalysis, "anaAnalysis")
        Me.anaAnalysis.Name = "anaAnalysis"
        Me.anaAnalysis.SystemObject = Nothing
        '
        'ovwOverview
        '
        Me.ovwOverview.AnalysisRun = False
        Me.ovwOverview.Filters = OverviewFilters1
        Me.ovwOverview.IMMSSelected = Nothing
        Me.ovwOverview.IsReport = False
        resources.ApplyResources(Me.ovwOverview, "ovwOverview")
        Me.ovwOverview.Name = "ovwOverview"
        Me.ovwOverview.SummaryReport = False
        Me.ovwOverview.System_IMMS = Nothing
        '
        'scrHome
        '
        Me.scrHome.CommandSelected = Nothing
        resources.ApplyResources(Me.scrHome, "scrHome")
        Me.scrHome.Name = "scrHome"
        Me.scrHome.SelectedObject = Nothing
        Me.scrHome.SystemObject = Nothing
        Me.scrHome.TypeSel = IMSCore.IMMSEnums.IMMSCommandType_e.Device
        '
        'ctlACCFlowSummaryReport1
        '
        resources.ApplyResources(Me.ctlACCFlowSummaryReport1, "ctlACCFlowSummaryReport1")
        Me.ctlACCFlowSummaryReport1.Name = "ctlACCFlowSummaryReport1"
        Me.ctlACCFlowSummaryReport1.PrintFlowReport = False
        Me.ctlACCFlowSummaryReport1.SystemObject = Nothing
        '
        'imlToolbar
        '
        Me.imlToolbar.ImageStream = CType(resources.GetObject("imlToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.imlToolbar.Images.SetKeyName(0, "")
        Me.imlToolbar.Images.SetKeyName(1, "")
        Me.imlToolbar.Images.SetKeyName(2, "")
        Me.imlToolbar.Images.SetKeyName(3, "")
        Me.imlToolbar.Images.SetKeyName(4, "")
        Me.imlToolbar.Images.SetKeyName(5, "")
        Me.imlToolbar.Images.SetKeyName(6, "")
        Me.imlToolbar.Images.SetKeyName(7, "")
        Me.imlToolbar.Images.SetKeyName(8, "")
        Me.imlToolbar.Images.SetKeyName(9, "")
        Me.imlToolbar.Images.SetKeyName(10, "")
        '
        'txtBoxForFocus
        '
        resources.ApplyResources(Me.txtBoxForFocus, "txtBoxForFocus")
        Me.txtBoxForFocus.Name = "txtBoxForFocus"
        '
        'pnlNormalMode
        '
        Me.pnlNormalMode.Controls.Add(Me.pnlClientMain)
        Me.pnlNormalMode.Controls.Add(Me.splMain)
        Me.pnlNormalMode.Controls.Add(Me.pnlLeftClient)
        resources.ApplyResources(Me.pnlNormalMode, "pnlNormalMode")
        Me.pnlNormalMode.Name = "pnlNormalMode"
        '
        'splMain
        '
        Me.splMain.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.splMain, "splMain")
        Me.splMain.Name = "splMain"
        Me.splMain.TabStop = False
        '
        'pnlLeftClient
        '
        Me.pnlLeftClient.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.pnlLeftClient, "pnlLeftClient")
        Me.pnlLeftClient.Name = "pnlLeftClient"
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ltvLeftTree)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ctlSelectedObjectContainer1)
        '
        'ltvLeftTree
        '
        resources.ApplyResources(Me.ltvLeftTree, "ltvLeftTree")
        Me.ltvLeftTree.HomeMode = True
        Me.ltvLeftTree.IMMSSelected = Nothing
        Me.ltvLeftTree.Name = "ltvLeftTree"
        Me.ltvLeftTree.RetrievedControllers = CType(resources.GetObject("ltvLeftTree.RetrievedControllers"), System.Collections.Generic.List(Of IMSCore.CoreFramework.ACCController))
        Me.ltvLeftTree.RetrievedControllersMode = False
        Me.ltvLeftTree.RetrieveMode = False
        Me.ltvLeftTree.System_IMMS = Nothing
        '
        'ctlSelectedObjectContainer1
        '
        resources.ApplyResources(Me.ctlSelectedObjectContainer1, "ctlSelectedObjectContainer1")
        Me.ctlSelectedObjectContainer1.MapSurface1 = Nothing
        Me.ctlSelectedObjectContainer1.Name = "ctlSelectedObjectContainer1"
        Me.ctlSelectedObjectContainer1.SelectedObject = Nothing
        Me.ctlSelectedObjectContainer1.SystemReference = Nothing
        '
        'pnlRetrieveMode
        '
        Me.pnlRetrieveMode.BackColor = System.Drawing.SystemColors.Control
        Me.pnlRetrieveMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRetrieveMode.Controls.Add(Me.pnlRetrieveInner)
        Me.pnlRetrieveMode.Controls.Add(Me.pnlBorderRight)
        Me.pnlRetrieveMode.Controls.Add(Me.pnlBorderBottom)
        Me.pnlRetrieveMode.Controls.Add(Me.pnlBorderLeft)
        Me.pnlRetrieveMode.Controls.Add(Me.pnlBorderTop)
        resources.ApplyResources(Me.pnlRetrieveMode, "pnlRetrieveMode")
        Me.pnlRetrieveMode.Name = "pnlRetrieveMode"
        '
        'pnlRetrieveInner
        '
        Me.pnlRetrieveInner.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRetrieveInner.Controls.Add(Me.CtlRetrievedControllerInfo1)
        resources.ApplyResources(Me.pnlRetrieveInner, "pnlRetrieveInner")
        Me.pnlRetrieveInner.Name = "pnlRetrieveInner"
        '
        'CtlRetrievedControllerInfo1
        '
        resources.ApplyResources(Me.CtlRetrievedControllerInfo1, "CtlRetrievedControllerInfo1")
        Me.CtlRetrievedControllerInfo1.Name = "CtlRetrievedControllerInfo1"
        Me.CtlRetrievedControllerInfo1.SelectedController = Nothing
        Me.CtlRetrievedControllerInfo1.ViewMode = IMSCore.IMMSEnums.RetrieveViewMode_e.ProjectInformation
        '
        'pnlBorderRight
        '
        Me.pnlBorderRight.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.pnlBorderRight, "pnlBorderRight")
        Me.pnlBorderRight.Name = "pnlBorderRight"
        '
        'pnlBorderBottom
        '
        Me.pnlBorderBottom.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.pnlBorderBottom, "pnlBorderBottom")
        Me.pnlBorderBottom.Name = "pnlBorderBottom"
        '
        'pnlBorderLeft
        '
        Me.pnlBorderLeft.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.pnlBorderLeft, "pnlBorderLeft")
        Me.pnlBorderLeft.Name = "pnlBorderLeft"
        '
        'pnlBorderTop
        '
        Me.pnlBorderTop.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.pnlBorderTop, "pnlBorderTop")
        Me.pnlBorderTop.Name = "pnlBorderTop"
        '
        'imgGuiStatus
        '
        Me.imgGuiStatus.ImageStream = CType(resources.GetObject("imgGuiStatus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgGuiStatus.TransparentColor = System.Drawing.Color.Transparent
        Me.imgGuiStatus.Images.SetKeyName(0, "")
        Me.imgGuiStatus.Images.SetKeyName(1, "")
        Me.imgGuiStatus.Images.SetKeyName(2, "")
        Me.imgGuiStatus.Images.SetKeyName(3, "")
        Me.imgGuiStatus.Images.SetKeyName(4, "")
        Me.imgGuiStatus.Images.SetKeyName(5, "")
        Me.imgGuiStatus.Images.SetKeyName(6, "")
        Me.imgGuiStatus.Images.SetKeyName(7, "")
        Me.imgGuiStatus.Images.SetKeyName(8, "")
        Me.imgGuiStatus.Images.SetKeyName(9, "")
        Me.imgGuiStatus.Images.SetKeyName(10, "")
        '
        'imgListMisc
        '
        Me.imgListMisc.ImageStream = CType(resources.GetObject("imgListMisc.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListMisc.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListMisc.Images.SetKeyName(0, "")
        Me.imgListMisc.Images.SetKeyName(1, "")
        Me.imgListMisc.Images.SetKeyName(2, "")
        Me.imgListMisc.Images.SetKeyName(3, "")
        Me.imgListMisc.Images.SetKeyName(4, "")
        Me.imgListMisc.Images.SetKeyName(5, "")
        '
        'UltraToolbarsManager1
        '
        Appearance11.BackColor = System.Drawing.Color.LightSlateGray
        Appearance11.BackColor2 = System.Drawing.Color.Gainsboro
        Appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        resources.ApplyResources(Appearance11.FontData, "Appearance11.FontData")
        resources.ApplyResources(Appearance11, "Appearance11")
        Appearance11.ForceApplyResources = "FontData|"
        Me.UltraToolbarsManager1.Appearance = Appearance11
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me
        Me.UltraToolbarsManager1.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.UltraToolbarsManager1.ImageListLarge = Me.ImgListMain
        Me.UltraToolbarsManager1.ImageListSmall = Me.ImgListMain
        Me.UltraToolbarsManager1.ImageSizeSmall = New System.Drawing.Size(32, 32)
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        Appearance13.Image = "tbarMain_Home.png"
        resources.ApplyResources(Appearance13.FontData, "Appearance13.FontData")
        resources.ApplyResources(Appearance13, "Appearance13")
        Appearance13.ForceApplyResources = "FontData|"
        ButtonTool3.InstanceProps.AppearancesSmall.Appearance = Appearance13
        resources.ApplyResources(ButtonTool3.InstanceProps, "ButtonTool3.InstanceProps")
        ButtonTool3.InstanceProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        resources.ApplyResources(ButtonTool3.SharedProps, "ButtonTool3.SharedProps")
        ButtonTool3.ForceApplyResources = "InstanceProps|SharedProps"
        Appearance15.Image = "tbarMain_Back.png"
        resources.ApplyResources(Appearance15.FontData, "Appearance15.FontData")
        resources.ApplyResources(Appearance15, "Appearance15")
        Appearance15.ForceApplyResources = "FontData|"
        ButtonTool5.InstanceProps.AppearancesSmall.Appearance = Appearance15
        resources.ApplyResources(ButtonTool5.InstanceProps, "ButtonTool5.InstanceProps")
        ButtonTool5.InstanceProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        resources.ApplyResources(ButtonTool5.SharedProps, "ButtonTool5.SharedProps")
        ButtonTool5.ForceApplyResources = "SharedProps|InstanceProps"
        Appearance16.Image = "tbarMain_Print.png"
        resources.ApplyResources(Appearance16.FontData, "Appearance16.FontData")
        resources.ApplyResources(Appearance16, "Appearance16")
        Appearance16.ForceApplyResources = "FontData|"
        ButtonTool7.InstanceProps.AppearancesSmall.Appearance = Appearance16
        resources.ApplyResources(ButtonTool7.InstanceProps, "ButtonTool7.InstanceProps")
        ButtonTool7.InstanceProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool7.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(ButtonTool7.SharedProps, "ButtonTool7.SharedProps")
        ButtonTool7.ForceApplyResources = "SharedProps|InstanceProps"
        resources.ApplyResources(ButtonTool9.SharedProps, "ButtonTool9.SharedProps")
        ButtonTool9.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool11.SharedProps, "ButtonTool11.SharedProps")
        ButtonTool11.ForceApplyResources = "SharedProps"
        ButtonTool4.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(ButtonTool4.SharedProps, "ButtonTool4.SharedProps")
        ButtonTool4.ForceApplyResources = "SharedProps"
        ButtonTool25.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(ButtonTool25.SharedProps, "ButtonTool25.SharedProps")
        ButtonTool25.ForceApplyResources = "SharedProps"
        ButtonTool26.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(ButtonTool26.SharedProps, "ButtonTool26.SharedProps")
        ButtonTool26.ForceApplyResources = "SharedProps"
        StateButtonTool1.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(StateButtonTool1.SharedProps, "StateButtonTool1.SharedProps")
        StateButtonTool1.ForceApplyResources = "SharedProps"
        StateButtonTool3.Checked = True
        StateButtonTool3.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(StateButtonTool3.SharedProps, "StateButtonTool3.SharedProps")
        StateButtonTool3.ForceApplyResources = "SharedProps"
        ButtonTool27.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(ButtonTool27.SharedProps, "ButtonTool27.SharedProps")
        ButtonTool27.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool13.SharedProps, "ButtonTool13.SharedProps")
        ButtonTool13.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool14.SharedProps, "ButtonTool14.SharedProps")
        ButtonTool14.ForceApplyResources = "SharedProps"
        ButtonTool30.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(ButtonTool30.SharedProps, "ButtonTool30.SharedProps")
        ButtonTool30.ForceApplyResources = "SharedProps"
        ButtonTool31.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(ButtonTool31.SharedProps, "ButtonTool31.SharedProps")
        ButtonTool31.ForceApplyResources = "SharedProps"
        ButtonTool32.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(ButtonTool32.SharedProps, "ButtonTool32.SharedProps")
        ButtonTool32.ForceApplyResources = "SharedProps"
        ButtonTool33.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        resources.ApplyResources(ButtonTool33.SharedProps, "ButtonTool33.SharedProps")
        ButtonTool33.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool15.SharedProps, "ButtonTool15.SharedProps")
        ButtonTool15.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool16.SharedProps, "ButtonTool16.SharedProps")
        ButtonTool16.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool17.SharedProps, "ButtonTool17.SharedProps")
        ButtonTool17.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool18.SharedProps, "ButtonTool18.SharedProps")
        ButtonTool18.ForceApplyResources = "SharedProps"
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool3, ButtonTool5, ButtonTool7, ButtonTool9, ButtonTool11, ButtonTool4, ButtonTool25, ButtonTool26, StateButtonTool1, StateButtonTool3, ButtonTool27, ButtonTool13, ButtonTool14, ButtonTool30, ButtonTool31, ButtonTool32, ButtonTool33, ButtonTool15, ButtonTool16, ButtonTool17, ButtonTool18})
        UltraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.CaptionPlacement = Infragistics.Win.TextPlacement.RightOfImage
        resources.ApplyResources(UltraToolbar1, "UltraToolbar1")
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        resources.ApplyResources(ButtonTool2.SharedProps, "ButtonTool2.SharedProps")
        ButtonTool2.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool6.SharedProps, "ButtonTool6.SharedProps")
        ButtonTool6.ForceApplyResources = "SharedProps"
        resources.ApplyResources(ButtonTool8.SharedProps, "ButtonTool8.SharedProps")
        ButtonTool8.ForceApplyResources = "SharedProps"
        Appearance17.Image = "tbarMain_SyncAll.png"
        resources.ApplyResources(Appearance17.FontData, "Appearance17.FontData")
        resources.ApplyResources(Appearance17, "Appearance17")
        Appearance17.ForceApplyResources = "FontData|"
        ButtonTool10.SharedProps.AppearancesSmall.Appearance = Appearance17
        resources.ApplyResources(ButtonTool10.SharedProps, "ButtonTool10.SharedProps")
        ButtonTool10.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool10.ForceApplyResources = "SharedProps"
        Appearance18.Image = "tbarMain_Save.png"
        resources.ApplyResources(Appearance18.FontData, "Appearance18.FontData")
        resources.ApplyResources(Appearance18, "Appearance18")
        Appearance18.ForceApplyResources = "FontData|"
        ButtonTool12.SharedProps.AppearancesSmall.Appearance = Appearance18
        resources.ApplyResources(ButtonTool12.SharedProps, "ButtonTool12.SharedProps")
        ButtonTool12.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool12.ForceApplyResources = "SharedProps"
        Appearance19.Image = "tbarMain_Program.png"
        resources.ApplyResources(Appearance19.FontData, "Appearance19.FontData")
        resources.ApplyResources(Appearance19, "Appearance19")
        Appearance19.ForceApplyResources = "FontData|"
        ButtonTool19.SharedProps.AppearancesSmall.Appearance = Appearance19
        resources.ApplyResources(ButtonTool19.SharedProps, "ButtonTool19.SharedProps")
        ButtonTool19.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool19.ForceApplyResources = "SharedProps"
        Appearance20.Image = "tbarMain_Overview.png"
        resources.ApplyResources(Appearance20.FontData, "Appearance20.FontData")
        resources.ApplyResources(Appearance20, "Appearance20")
        Appearance20.ForceApplyResources = "FontData|"
        ButtonTool20.SharedProps.AppearancesSmall.Appearance = Appearance20
        resources.ApplyResources(ButtonTool20.SharedProps, "ButtonTool20.SharedProps")
        ButtonTool20.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool20.ForceApplyResources = "SharedProps"
        Appearance21.Image = "tbarMain_Analysis.png"
        resources.ApplyResources(Appearance21.FontData, "Appearance21.FontData")
        resources.ApplyResources(Appearance21, "Appearance21")
        Appearance21.ForceApplyResources = "FontData|"
        ButtonTool21.SharedProps.AppearancesSmall.Appearance = Appearance21
        resources.ApplyResources(ButtonTool21.SharedProps, "ButtonTool21.SharedProps")
        ButtonTool21.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool21.ForceApplyResources = "SharedProps"
        Appearance22.Image = "tbarMain_Login.png"
        resources.ApplyResources(Appearance22.FontData, "Appearance22.FontData")
        resources.ApplyResources(Appearance22, "Appearance22")
        Appearance22.ForceApplyResources = "FontData|"
        ButtonTool22.SharedProps.AppearancesSmall.Appearance = Appearance22
        resources.ApplyResources(ButtonTool22.SharedProps, "ButtonTool22.SharedProps")
        ButtonTool22.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool22.ForceApplyResources = "SharedProps"
        Appearance23.Image = "tbarMain_Settings.png"
        resources.ApplyResources(Appearance23.FontData, "Appearance23.FontData")
        resources.ApplyResources(Appearance23, "Appearance23")
        Appearance23.ForceApplyResources = "FontData|"
        ButtonTool23.SharedProps.AppearancesSmall.Appearance = Appearance23
        resources.ApplyResources(ButtonTool23.SharedProps, "ButtonTool23.SharedProps")
        ButtonTool23.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool23.ForceApplyResources = "SharedProps"
        Appearance24.Image = "tbarMain_Help.png"
        resources.ApplyResources(Appearance24.FontData, "Appearance24.FontData")
        resources.ApplyResources(Appearance24, "Appearance24")
        Appearance24.ForceApplyResources = "FontData|"
        ButtonTool24.SharedProps.AppearancesSmall.Appearance = Appearance24
        resources.ApplyResources(ButtonTool24.SharedProps, "ButtonTool24.SharedProps")
        ButtonTool24.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool24.ForceApplyResources = "SharedProps"
        Appearance14.Image = "tbarMain_Add.png"
        resources.ApplyResources(Appearance14.FontData, "Appearance14.FontData")
        resources.ApplyResources(Appearance14, "Appearance14")
        Appearance14.ForceApplyResources = "FontData|"
        ButtonTool34.SharedProps.AppearancesSmall.Appearance = Appearance14
        resources.ApplyResources(ButtonTool34.SharedProps, "ButtonTool34.SharedProps")
        ButtonTool34.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool34.ForceApplyResources = "SharedProps"
        Appearance25.Image = "tbarMain_Delete.png"
        resources.ApplyResources(Appearance25.FontData, "Appearance25.FontData")
        resources.ApplyResources(Appearance25, "Appearance25")
        Appearance25.ForceApplyResources = "FontData|"
        ButtonTool35.SharedProps.AppearancesSmall.Appearance = Appearance25
        resources.ApplyResources(ButtonTool35.SharedProps, "ButtonTool35.SharedProps")
        ButtonTool35.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool35.ForceApplyResources = "SharedProps"
        Appearance26.Image = "tbarMain_Verify.png"
        resources.ApplyResources(Appearance26.FontData, "Appearance26.FontData")
        resources.ApplyResources(Appearance26, "Appearance26")
        Appearance26.ForceApplyResources = "FontData|"
        ButtonTool36.SharedProps.AppearancesSmall.Appearance = Appearance26
        resources.ApplyResources(ButtonTool36.SharedProps, "ButtonTool36.SharedProps")
        ButtonTool36.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool36.ForceApplyResources = "SharedProps"
        Appearance27.Image = "tbarMain_Export.png"
        resources.ApplyResources(Appearance27.FontData, "Appearance27.FontData")
        resources.ApplyResources(Appearance27, "Appearance27")
        Appearance27.ForceApplyResources = "FontData|"
        ButtonTool37.SharedProps.AppearancesSmall.Appearance = Appearance27
        resources.ApplyResources(ButtonTool37.SharedProps, "ButtonTool37.SharedProps")
        ButtonTool37.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool37.ForceApplyResources = "SharedProps"
        Appearance30.Image = "tbarMain_Water.png"
        resources.ApplyResources(Appearance30.FontData, "Appearance30.FontData")
        resources.ApplyResources(Appearance30, "Appearance30")
        Appearance30.ForceApplyResources = "FontData|"
        ButtonTool40.SharedProps.AppearancesSmall.Appearance = Appearance30
        resources.ApplyResources(ButtonTool40.SharedProps, "ButtonTool40.SharedProps")
        ButtonTool40.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool40.ForceApplyResources = "SharedProps"
        Appearance31.Image = "tbarMain_Alarms.png"
        resources.ApplyResources(Appearance31.FontData, "Appearance31.FontData")
        resources.ApplyResources(Appearance31, "Appearance31")
        Appearance31.ForceApplyResources = "FontData|"
        ButtonTool41.SharedProps.AppearancesSmall.Appearance = Appearance31
        resources.ApplyResources(ButtonTool41.SharedProps, "ButtonTool41.SharedProps")
        ButtonTool41.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool41.ForceApplyResources = "SharedProps"
        Appearance32.Image = "notep_32.ico"
        resources.ApplyResources(Appearance32.FontData, "Appearance32.FontData")
        resources.ApplyResources(Appearance32, "Appearance32")
        Appearance32.ForceApplyResources = "FontData|"
        ButtonTool42.SharedProps.AppearancesSmall.Appearance = Appearance32
        resources.ApplyResources(ButtonTool42.SharedProps, "ButtonTool42.SharedProps")
        ButtonTool42.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool42.ForceApplyResources = "SharedProps"
        Appearance33.Image = "tbarMain_NonWW.png"
        resources.ApplyResources(Appearance33.FontData, "Appearance33.FontData")
        resources.ApplyResources(Appearance33, "Appearance33")
        Appearance33.ForceApplyResources = "FontData|"
        ButtonTool43.SharedProps.AppearancesSmall.Appearance = Appearance33
        resources.ApplyResources(ButtonTool43.SharedProps, "ButtonTool43.SharedProps")
        ButtonTool43.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool43.ForceApplyResources = "SharedProps"
        Appearance34.Image = "tbarMain_Report.png"
        resources.ApplyResources(Appearance34.FontData, "Appearance34.FontData")
        resources.ApplyResources(Appearance34, "Appearance34")
        Appearance34.ForceApplyResources = "FontData|"
        StateButtonTool2.SharedProps.AppearancesSmall.Appearance = Appearance34
        resources.ApplyResources(StateButtonTool2.SharedProps, "StateButtonTool2.SharedProps")
        StateButtonTool2.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        StateButtonTool2.ForceApplyResources = "SharedProps"
        StateButtonTool4.Checked = True
        Appearance35.Image = "tbarMain_Month.png"
        resources.ApplyResources(Appearance35.FontData, "Appearance35.FontData")
        resources.ApplyResources(Appearance35, "Appearance35")
        Appearance35.ForceApplyResources = "FontData|"
        StateButtonTool4.SharedProps.AppearancesSmall.Appearance = Appearance35
        resources.ApplyResources(StateButtonTool4.SharedProps, "StateButtonTool4.SharedProps")
        StateButtonTool4.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        StateButtonTool4.ForceApplyResources = "SharedProps"
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool2, ButtonTool6, ButtonTool8, ButtonTool10, ButtonTool12, ButtonTool19, ButtonTool20, ButtonTool21, ButtonTool22, ButtonTool23, ButtonTool24, ButtonTool34, ButtonTool35, ButtonTool36, ButtonTool37, ButtonTool40, ButtonTool41, ButtonTool42, ButtonTool43, StateButtonTool2, StateButtonTool4})
        '
        'ImgListMain
        '
        Me.ImgListMain.ImageStream = CType(resources.GetObject("ImgListMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgListMain.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgListMain.Images.SetKeyName(0, "tbarMain_Home.png")
        Me.ImgListMain.Images.SetKeyName(1, "tbarMain_Back.png")
        Me.ImgListMain.Images.SetKeyName(2, "tbarMain_Print.png")
        Me.ImgListMain.Images.SetKeyName(3, "tbarMain_SyncAll.png")
        Me.ImgListMain.Images.SetKeyName(4, "tbarMain_Save.png")
        Me.ImgListMain.Images.SetKeyName(5, "tbarMain_Program.png")
        Me.ImgListMain.Images.SetKeyName(6, "tbarMain_Overview.png")
        Me.ImgListMain.Images.SetKeyName(7, "tbarMain_Analysis.png")
        Me.ImgListMain.Images.SetKeyName(8, "tbarMain_Login.png")
        Me.ImgListMain.Images.SetKeyName(9, "tbarMain_Settings.png")
        Me.ImgListMain.Images.SetKeyName(10, "tbarMain_Help.png")
        Me.ImgListMain.Images.SetKeyName(11, "tbarMain_Add.png")
        Me.ImgListMain.Images.SetKeyName(12, "tbarMain_Delete.png")
        Me.ImgListMain.Images.SetKeyName(13, "tbarMain_Verify.png")
        Me.ImgListMain.Images.SetKeyName(14, "tbarMain_Export.png")
        Me.ImgListMain.Images.SetKeyName(15, "tbarMain_Report.png")
        Me.ImgListMain.Images.SetKeyName(16, "tbarMain_Month.png")
        Me.ImgListMain.Images.SetKeyName(17, "tbarMain_Water.png")
        Me.ImgListMain.Images.SetKeyName(18, "tbarMain_Alarms.png")
        Me.ImgListMain.Images.SetKeyName(19, "notep_32.ico")
        Me.ImgListMain.Images.SetKeyName(20, "tbarMain_NonWW.png")
        '
        '_frmMainGUI_Toolbars_Dock_Area_Left
        '
        Me._frmMainGUI_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMainGUI_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.LightSlateGray
        Me._frmMainGUI_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._frmMainGUI_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMainGUI_Toolbars_Dock_Area_Left, "_frmMainGUI_Toolbars_Dock_Area_Left")
        Me._frmMainGUI_Toolbars_Dock_Area_Left.Name = "_frmMainGUI_Toolbars_Dock_Area_Left"
        Me._frmMainGUI_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_frmMainGUI_Toolbars_Dock_Area_Right
        '
        Me._frmMainGUI_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMainGUI_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.LightSlateGray
        Me._frmMainGUI_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._frmMainGUI_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMainGUI_Toolbars_Dock_Area_Right, "_frmMainGUI_Toolbars_Dock_Area_Right")
        Me._frmMainGUI_Toolbars_Dock_Area_Right.Name = "_frmMainGUI_Toolbars_Dock_Area_Right"
        Me._frmMainGUI_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_frmMainGUI_Toolbars_Dock_Area_Top
        '
        Me._frmMainGUI_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMainGUI_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.LightSlateGray
        Me._frmMainGUI_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._frmMainGUI_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMainGUI_Toolbars_Dock_Area_Top, "_frmMainGUI_Toolbars_Dock_Area_Top")
        Me._frmMainGUI_Toolbars_Dock_Area_Top.Name = "_frmMainGUI_Toolbars_Dock_Area_Top"
        Me._frmMainGUI_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_frmMainGUI_Toolbars_Dock_Area_Bottom
        '
        Me._frmMainGUI_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frmMainGUI_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.LightSlateGray
        Me._frmMainGUI_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._frmMainGUI_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me._frmMainGUI_Toolbars_Dock_Area_Bottom, "_frmMainGUI_Toolbars_Dock_Area_Bottom")
        Me._frmMainGUI_Toolbars_Dock_Area_Bottom.Name = "_frmMainGUI_Toolbars_Dock_Area_Bottom"
        Me._frmMainGUI_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'frmMainGUI
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlNormalMode)
        Me.Controls.Add(Me.pnlRetrieveMode)
        Me.Controls.Add(Me.txtBoxForFocus)
        Me.Controls.Add(Me._frmMainGUI_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._frmMainGUI_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me.tlbMain)
        Me.Controls.Add(Me._frmMainGUI_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._frmMainGUI_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me.UltraStatusBar1)
        Me.Menu = Me.mnuMain
        Me.Name = "frmMainGUI"
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.UltraTabPageControl7.ResumeLayout(False)
        Me.pnlController.ResumeLayout(False)
        Me.pnlControllerSettings.ResumeLayout(False)
        Me.pnlControllerSensors.ResumeLayout(False)
        Me.pnlLegacyControllerSensors.ResumeLayout(False)
        Me.UltraTabPageControl8.ResumeLayout(False)
        Me.UltraTabPageControl9.ResumeLayout(False)
        Me.UltraTabPageControl10.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.pnlSiteSettings.ResumeLayout(False)
        Me.pnlSiteSensors.ResumeLayout(False)
        Me.pnlClientMain.ResumeLayout(False)
        CType(Me.tabControllerProgramming, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabControllerProgramming.ResumeLayout(False)
        CType(Me.tabSystemProgramming, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSystemProgramming.ResumeLayout(False)
        CType(Me.tabSiteProgramming, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSiteProgramming.ResumeLayout(False)
        Me.pnlNormalMode.ResumeLayout(False)
        Me.pnlLeftClient.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlRetrieveMode.ResumeLayout(False)
        Me.pnlRetrieveInner.ResumeLayout(False)
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
