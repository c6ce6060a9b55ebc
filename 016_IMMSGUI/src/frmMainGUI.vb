Imports Infragistics.Win.UltraWinStatusBar
Imports System.Net.Mail
Imports System.Xml.Serialization
Imports L337Toolkit
Imports System.Drawing.Drawing2D
Imports GenericCommManager.mdlDeclarations
Imports SMGraphicObjects
Imports SMapSurface
Imports System.ComponentModel
Imports ValviRex
Imports IMSCore.CoreFramework
Imports IMMSEnum = IMSCore.IMMSEnums.IMMSResource_e
Imports GUIEnum = IMMSGUIEnumerations.GUIMainToolBar_gui
Imports GUIForm_e = IMMSGUIEnumerations.IMMSGUIForms_e
Imports IMMSGUIEnumerations
Imports IMSCore.IMMSEnums
Imports MenuItem = System.Windows.Forms.MenuItem
Imports ITranslation

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form
    Implements ValviRex.mdlDeclarations.ITimerOwner, GenericCommManager.mdlDeclarations.IMainForm


    ''' <summary>
    ''' Boolean fields start False, so this flag, _initialized and _shutdownRequested read as "not
    ''' initialised" and "no shutdown requested" until code sets them.
    ''' </summary>
    Dim _initializedFlag As Boolean

    ''' <summary>
    ''' Declared WithEvents like the controller field below, so handlers bound to the archival
    ''' manager's events only run while an instance is assigned here. The field starts as Nothing,
    ''' and nothing is listened to until code creates or passes in a manager.
    ''' </summary>
    Private WithEvents _DatabaseArchivalMGR As GenericCommManager.DatabaseArchivalMGR
    ''' <summary>
    ''' Being WithEvents, assigning a new controller here moves this form's Handles-bound handlers
    ''' from the old instance to the new one, and assigning Nothing detaches them. Events from the
    ''' previous controller stop arriving as soon as the field changes.
    ''' </summary>
    Private WithEvents _selectedController As IMSCore.CoreFramework.ControllerBase
    ''' <summary>
    ''' The report printer is also WithEvents, so its events reach this form only after an instance
    ''' is stored here. Replacing the instance moves the bound handlers to the new printer.
    ''' </summary>
    Private WithEvents _ctlUltraReportPrinter As GenericCommManager.ctlUltraReportPrinter
    ''' <summary>
    ''' The restore form stays referenced here after it closes, until the field is reassigned. Code
    ''' that reuses it should check IsDisposed before calling Show on it again.
    ''' </summary>
    Private WithEvents _frmRestore As IMSCore.frmRestoreDB
    ''' <summary>
    ''' Neither data-access field is WithEvents, so no handlers follow them. Both stay Nothing until
    ''' code assigns an implementation of the interface, and any member call before that throws
    ''' NullReferenceException.
    ''' </summary>
    Private _dataAccess As IMSCore.IMMSDataAccess.IIMMSDataAccess
    ''' <summary>
    ''' This is a second, independent reference of the same interface type as _dataAccess. Assigning
    ''' one does not fill in the other.
    ''' </summary>
    Private _secondaryDataAccess As IMSCore.IMMSDataAccess.IIMMSDataAccess
    ''' <summary>
    ''' Dim at class level in a class is Private, so this node and the fields below it are reachable
    ''' only from code in frmMainGUI.
    ''' </summary>
    Dim _commanderTreeNode As IMSCore.CoreFramework.CommanderTreenode
    ''' <summary>
    ''' Invoking a delegate field while it is still Nothing throws NullReferenceException. Callers
    ''' should test it or use ?.Invoke until a handler has been stored.
    ''' </summary>
    Dim _controllerEmulatorHandler As IMSCore.IMMSDelegates.ControllerEmulatorDelegate
    ''' <summary>
    ''' Same rule as the emulator delegate: this field holds at most one target list. Assigning a
    ''' new delegate replaces the earlier handlers instead of adding to them.
    ''' </summary>
    Dim _restoreHandler As IMSCore.IMMSTools.RestoreDelegate
    ''' <summary>
    ''' Starts as Nothing like the other references. Screen switching through it is possible only
    ''' after an instance has been assigned.
    ''' </summary>
    Dim _screenManager As ScreenMGR

    ''' <summary>
    ''' Declared Private, so only this class can raise or handle it. The splash and ET-mode events
    ''' below have no modifier and are Public by default.
    ''' </summary>
    Private Event DisplayfrmProgramSel As DisplayfrmProgramSelEventHandler
    ''' <summary>
    ''' Plain public field: assigning it raises no event, so anything showing the selected program
    ''' will not refresh on its own when it changes.
    ''' </summary>
    Public SelectedProgram As IMSCore.CoreFramework.ProgramBase

#Region " Windows Registry Constants "
    ''' <summary>
    ''' First segment of each path below. All of them are relative key paths with no hive in them.
    ''' </summary>
    Const RootSoftwareKey As String = "Software"
    ''' <summary>
    ''' This is a relative path, opened under whichever hive the caller picks, for example
    ''' Registry.CurrentUser.OpenSubKey(AppRegistryPath). It takes no leading backslash.
    ''' </summary>
    Const AppRegistryPath As String = "Software\Contoso Systems\IMMS"
    ''' <summary>
    ''' The development key is a sibling of the application key under the same vendor key, not a
    ''' child of it. Values written here never mix with the IMMS settings.
    ''' </summary>
    Const DevelopmentRegistryPath As String = "Software\Contoso Systems\IMS Development"

    ''' <summary>
    ''' Holds the same key as AppRegistryPath. The settings and security paths below spell the base
    ''' key out in full instead of being built from these constants, so changing the base means
    ''' editing every string in this region.
    ''' </summary>
    Const AppRegistryBasePath As String = "Software\Contoso Systems\IMMS"
    ''' <summary>
    ''' This equals AppRegistryPath &amp; "\Settings" spelled out by hand. Renaming the base key
    ''' without updating this string would leave settings under the old key.
    ''' </summary>
    Const SettingsRegistryPath As String = "Software\Contoso Systems\IMMS\Settings"
    ''' <summary>
    ''' The security subkey follows the same pattern as the settings path. It sits one level below
    ''' the application key and has to be edited together with it.
    ''' </summary>
    Const SecurityRegistryPath As String = "Software\Contoso Systems\IMMS\Security"
#End Region

    ''' <summary>
    ''' Friend WithEvents lets designer-bound Handles clauses follow this control. Code elsewhere in
    ''' the assembly can also reach it, because the access level is Friend.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer

    ''' <summary>
    ''' This tab page hosts the flicker-free panel and the ET settings control declared next. Moving
    ''' them to another page means reparenting both.
    ''' </summary>
    Friend WithEvents UltraTabPageControl10 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Panel1 As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents CtlETSettings1 As RenvaVio.ctlETSettings


#Region " Controls "
    ''' <summary>
    ''' The toolbars manager places its toolbars into the four dock areas below, one per form edge.
    ''' Removing a dock area leaves toolbars docked to that edge with no host.
    ''' </summary>
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _frmMainGUI_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMainGUI_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMainGUI_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _frmMainGUI_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents ImgListMain As System.Windows.Forms.ImageList

#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' This is the designer's component container. Disposing it releases every component that was
    ''' registered in it, such as image lists and tooltips added through the designer.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' MainMenu is the classic WinForms menu. The MenuItem alias in the Imports resolves the bare
    ''' name to System.Windows.Forms.MenuItem, so these fields do not clash with another MenuItem
    ''' type.
    ''' </summary>
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' A classic ToolBar raises a single ButtonClick event with the pressed button in e.Button.
    ''' Handlers tell buttons apart by comparing against the btn fields below.
    ''' </summary>
    Friend WithEvents tlbMain As System.Windows.Forms.ToolBar
    Friend WithEvents btnHome As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnBack As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSyncAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbsplit As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbProgram As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnOverview As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnAnalysis As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnsplit2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnLogin As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSettings As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnHelp As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' These generically named menu items carry no meaning in their names. Check their Text and
    ''' Click handlers before reusing or removing them.
    ''' </summary>
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The status bar type is also imported at the top through UltraWinStatusBar, so panel types
    ''' can be used there without qualification.
    ''' </summary>
    Friend WithEvents UltraStatusBar1 As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents pnlClientMain As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogin As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBack As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHome As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReports As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIrrigationSummary As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConfiguration As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProgramming As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOverview As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHardware As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchronize As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIMMSHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFenlazoWebsite As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Toolbar images are looked up by ImageIndex or ImageKey. Reordering or removing images in
    ''' this list changes the icon every button shows.
    ''' </summary>
    Friend WithEvents imlToolbar As System.Windows.Forms.ImageList
    Friend WithEvents imlLarge As System.Windows.Forms.ImageList
    Friend WithEvents mnuOpenFromFile As System.Windows.Forms.MenuItem
    Friend WithEvents scrHome As RenvaVio.ctlHomeScreen
    ''' <summary>
    ''' Each UltraTabControl pairs with a shared-controls page. Controls placed on that page appear
    ''' on every tab of the control, unlike those on the individual UltraTabPageControls.
    ''' </summary>
    Friend WithEvents tabControllerProgramming As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage3 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl7 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents tabSiteProgramming As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage2 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    ''' <summary>
    ''' The same non-water-windows control type is used three times, for system, site and
    ''' controller. Each field is a separate instance with its own state; AccNonWW uses a different
    ''' type.
    ''' </summary>
    Friend WithEvents nwwSiteNWW As RenvaVio.ctlNonWaterWindows
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents tabSystemProgramming As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents nwwSystemNWW As RenvaVio.ctlNonWaterWindows
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pnlSiteSettings As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents sysSystemInfo As RenvaVio.ctlSystemInformation
    Friend WithEvents sitSiteInfo As RenvaVio.ctlSiteInformation
    ''' <summary>
    ''' These are three separate sensor settings instances. Changes made through one do not affect
    ''' the others.
    ''' </summary>
    Friend WithEvents senSiteSensor3 As RenvaVio.ctlSensorSettings
    Friend WithEvents senSiteSensor2 As RenvaVio.ctlSensorSettings
    Friend WithEvents senSiteSensor1 As RenvaVio.ctlSensorSettings
    Friend WithEvents nwwControllerNWW As RenvaVio.ctlNonWaterWindows
    Friend WithEvents ovwOverview As RenvaVio.ctlOverviewCalendar
    Friend WithEvents ctlProgramHeader1 As RenvaVio.ctlProgramHeader
    Friend WithEvents UltraTabPageControl8 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents CtlStationSettings1 As RenvaVio.ctlStationSettings
    Friend WithEvents AccNonWW As RenvaVio.ctlACCNonWaterWindows
    Friend WithEvents pnlController As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlSiteSensors As RenvaVio.UltraGroupBoxCustom
    ''' <summary>
    ''' A classic Splitter resizes the control docked immediately before it in z-order. Changing the
    ''' docking order of nearby panels changes which panel it resizes.
    ''' </summary>
    Friend WithEvents spltHardware As System.Windows.Forms.Splitter
    Friend WithEvents pnlControllerSensors As RenvaVio.UltraGroupBoxCustom
    Friend WithEvents pnlLegacyControllerSensors As RenvaVio.ctlFlickerFreePanel
    ''' <summary>
    ''' The tooltip gives the splitter hover text, set through SetToolTip for that control.
    ''' </summary>
    Friend WithEvents ttipSplitter As System.Windows.Forms.ToolTip
    Friend WithEvents UltraTabPageControl9 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents CtlcustomManuals1 As RenvaVio.ctlcustomManualRules
    Friend WithEvents imgGuiStatus As System.Windows.Forms.ImageList
    Friend WithEvents imgListMisc As System.Windows.Forms.ImageList
    Friend WithEvents mnuFlowHistory As System.Windows.Forms.MenuItem
    Friend WithEvents ctlACCFlowSummaryReport1 As RenvaVio.ctlACCFlowSummaryReport

#End Region

#Region " Constants, Variables, Structures "
    ''' <summary>
    ''' Holds no directory part, so it has to be combined with a folder before the file can be
    ''' opened.
    ''' </summary>
    Const HelpPdfFileName As String = "IMMS ET Help.pdf"

    ''' <summary>
    ''' The tab fields hold references to existing UltraTab objects and start as Nothing. They
    ''' remain valid only while those tabs stay in their tab controls.
    ''' </summary>
    Private _firstTab As Infragistics.Win.UltraWinTabControl.UltraTab

    Private _secondTab As Infragistics.Win.UltraWinTabControl.UltraTab
    Private _thirdTab As Infragistics.Win.UltraWinTabControl.UltraTab

    ''' <summary>
    ''' The Infragistics Documents report object stays Nothing until code builds one.
    ''' </summary>
    Private _report As Infragistics.Documents.Report.Report
    ''' <summary>
    ''' The overrides use a type from the comm manager's declarations module and start with the
    ''' default value of that type.
    ''' </summary>
    Dim _portOverrides As GenericCommManager.mdlDeclarations.PortOverrides
    ''' <summary>
    ''' This is a separate flag from _initializedFlag. Setting one leaves the other unchanged, so
    ''' any check must read the flag that the matching code sets.
    ''' </summary>
    Dim _initialized As Boolean

#End Region

End Class
