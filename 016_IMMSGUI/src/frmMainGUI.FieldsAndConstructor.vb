#Region " Imports "
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Security.Permissions


Imports System.Threading

'Crystal reports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

'theming
Imports ImmsTheme

Imports GenericCommManager
Imports GenericCommManager.CommManagers
Imports IMMSAccCommInterface
Imports IMSCore.CoreFramework
Imports ValviRex
Imports IMSCore
Imports GenericCommManager.mdlDeclarations
Imports DraraRen.GlobalUtility
Imports DraraRen
Imports RenvaVio
Imports L337Toolkit.FileExplorer
Imports L337Toolkit.ActionLogging
Imports IMMSGUIEnumerations
Imports IMMSGui.ReportEngine
Imports IMMSGui.ReportEngine.ReportEngineClass
Imports SQLMOTools
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinGrid
Imports IMMSGUI.GUISupport


Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinToolbars
Imports L337Toolkit.MapShared
Imports ControllerEmulation
Imports Infragistics.Documents.Report
Imports Infragistics.Documents.Report.Document
Imports Infragistics.Win.UltraWinGrid.DocumentExport
Imports GenericCommManager.mdlApplicationFeatures
Imports Infragistics

#End Region

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form
    Implements GenericCommManager.mdlDeclarations.IMainForm
    Implements ValviRex.mdlDeclarations.ITimerOwner
#Region " Member Variable Declarations "
#Region " UnexpectedExceptionHandling "
    'Change this constructor to include the name of the current Form or Class.
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("frmMainGUI")
#End Region
    ''' <summary>
    ''' Central system object for the whole form: closing reads its DataStatus, the Alerts panel
    ''' checks its Alerts, the comm history dialog receives its ComMGR, and SaveSQLDB and the
    ''' BackupManager are both given it.
    ''' </summary>
    Friend WithEvents _Priam As New IMSCore.CoreFramework.IMMSSystem

    Friend WithEvents CustomSyncManager As New GenericCommManager.mdlDeclarations.CustomSynchMGR()        'Centralized communication thead holder
    Private WithEvents _frmBackup As frmBackupDB
    Private WithEvents _frmNewDB As frmNewDatabase
    Private WithEvents _frmDBOptions As frmDBMoreOptions
    Private WithEvents SmoFramework As SQLMOTools.SQLSMOFramework
    ''' <summary>
    ''' Written in SQL Server instance syntax: the named instance IMMS on the local machine.
    ''' </summary>
    Private SqlServerName As String = "(local)\IMMS"
    Private WithEvents _smartMenu As IMMSSmartMenu
    Private _navMaster As IMMSTabNavmaster = New IMMSTabNavmaster
    Private WithEvents StatusTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Replaced on every Alarms panel click, and the previous form is disposed first, so at most
    ''' one mode alarms form is held here.
    ''' </summary>
    Private WithEvents _frmModeAlarms As frmModeAlarms
    Private WithEvents _StartUpTmr As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Both the overview's FiltersChanged and the toolbar's FilterChanged overwrite this, so it
    ''' holds whichever filter change came last.
    ''' </summary>
    Private _overviewFilters As New IMSCore.OverviewFilters

#Region "--- Communications Interfaces ---"
    Private WithEvents _convComServ As ValviRex.LegacyCommManager = New ValviRex.LegacyCommManager
    Private WithEvents _accComServ As New IMMSACCComm.ACCComManager

#End Region

#Region "--- XP Status bar ---"
    Private WithEvents _PanelStatus As UltraStatusPanel    'Status bar ( and progress bar)
    Private WithEvents _statusProgress As New ctlStatusAndProgress

#End Region
    Private _guiStatus As GenericCommManager.mdlDeclarations.GuiStatus = GenericCommManager.mdlDeclarations.GuiStatus.None
    Private _commandType As IMSCore.IMMSEnums.IMMSCommandType_e = IMSCore.IMMSEnums.IMMSCommandType_e.Manual
    Private _controllerType As IMSCore.IMMSEnums.ControllerType_e = IMSCore.IMMSEnums.ControllerType_e.Unknown
    ''' <summary>
    ''' The main form's own settings copy: HandleBackupMGR sets EnableScheduledBackups on it, and on
    ''' close its ActiveDatabasePath extension decides whether SaveSQLDB runs before
    ''' SaveSettingsXML.
    ''' </summary>
    Private _settings As New DraraRen.GlobalUtility.ImmsSettings
    Private _sessionTable As New System.Collections.Hashtable
    Private _accAlarmManager As New IMSCore.CoreFramework.ACCAlarmManager

    ''' <summary>
    ''' This has no initializer, so it stays Nothing until assigned, and SetAccessRights
    ''' dereferences it.
    ''' </summary>
    Private WithEvents _toolbarmgr As ToolbarMGR
    Private WithEvents mnuAnalysis As New System.Windows.Forms.MenuItem(I18n.GetString("FRMG_ANALYSI_883"))

#Region "Backup"
    ''' <summary>
    ''' Nothing means scheduled backups are off. HandleBackupMGR creates it on enable and releases
    ''' it on disable, which also detaches its WithEvents handlers.
    ''' </summary>
    Private WithEvents BackupManager As IMSCore.BackupManager
#End Region

#Region "LoginMGR"
    ''' <summary>
    ''' SetAccessRights hands this same instance to the toolbar manager and the smart menu, so both
    ''' read one login state.
    ''' </summary>
    Private _loginManager As New LoginMGR

#End Region

#End Region

#Region "  Tooltip Custom events  "
    Public Event HideSplash As HideSplashEventHandler
    Public Event KillSplash As KillSplashEventHandler

#End Region
    Public Event ETModeChanged As ETModeChangedEventHandler

#Region " UI controls "
    Friend WithEvents ctlMapContainer1 As New RenvaVio.ctlMapContainer
    Friend WithEvents UltraTabSiteMap As New Infragistics.Win.UltraWinTabControl.UltraTab
    Friend WithEvents UltraTabsystemMap As New Infragistics.Win.UltraWinTabControl.UltraTab
#End Region
    Private WithEvents _frmVerfification As frmVerResults

    Private _shutdownRequested As Boolean = True
    Private _primaryToolBarState As IMMSGUIEnumerations.GUIMainToolBar_gui = IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton
    Private _secondaryToolBarState As IMMSGUIEnumerations.GUIMainToolBar_gui = IMMSGUIEnumerations.GUIMainToolBar_gui.notSet
    Friend WithEvents _docExp As New Infragistics.Win.UltraWinGrid.DocumentExport.UltraGridDocumentExporter
    Private _moveDataForm As New frmMoveData
    Friend WithEvents _tmrMover As New System.Windows.Forms.Timer
    Friend WithEvents _frmThin As New GenericCommManager.frmThinCommWindow

    ''' <summary>
    ''' Culture is chosen and applied to the thread before InitializeComponent, so designer-loaded
    ''' resources and texts use that culture.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' The title is "IMMS " followed by major.minor.build.revision. If reading the version
        ' fails, it is just "IMMS ".
        Me.Text = "IMMS " + GetApplicationVersion()

        Dim xs As XmlSerializer
        Dim ms As ImmsSettings

        ' This is the same path SaveSettings writes, so the settings saved at the last run are
        ' read back here.
        Dim immsSettingsFilePath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Settings.xml"
        Dim culture As String

        'move all config path settings from the config file to the Settings.xml file
        xs = New XmlSerializer(GetType(ImmsSettings))
        ' Only Culture and GraphicsEnabled are taken from the file at this point. The deserialized
        ' object is not kept.
        If File.Exists(immsSettingsFilePath) Then
            Try
                Using fs As New FileStream(immsSettingsFilePath, FileMode.Open, FileAccess.Read)
                    ms = CType(xs.Deserialize(fs), ImmsSettings)
                    culture = ms.Culture
                    ApplicationFeaturesManager.GraphicsEnabled = ms.GraphicsEnabled
                End Using
            Catch ex As Exception
                ' A file that cannot be opened or deserialized is deleted, so later starts do not
                ' fail on it again, and ms being Nothing sends the culture lookup to
                ' initialCulture.config.
                File.Delete(immsSettingsFilePath)
                ms = Nothing
            End Try
        End If

        If ms Is Nothing Then
            'Try to read culture from the config file because we could not read it from the settings file.
            Try
                ' A missing or unreadable initialCulture.config falls back to "en-US" in the Catch
                ' below.
                Using sr As New StreamReader(ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\initialCulture.config")
                Do While Not sr.EndOfStream
                    Dim configline As String = sr.ReadLine
                    configline = configline.Trim
                    ' Any line containing "Culture" in any case is taken, with every "culture="
                    ' removed case-insensitively, so "Culture=fr-FR" gives "fr-FR". A later
                    ' matching line overwrites an earlier one.
                    If InStr(configline, "Culture", CompareMethod.Text) > 0 Then
                        culture = Replace(configline, "culture=", "", 1, -1, CompareMethod.Text)
                    End If
                Loop
                End Using
            Catch ex As Exception
                'no "culture config" file .. read from windows 
                culture = "en-US"
            End Try
        End If

        'Read culture if we have it saved in Settings.xml
        If Len(culture) > 0 AndAlso String.Compare(culture, "usewindows", True) <> 0 Then
            ' An empty culture or "usewindows" leaves the thread cultures unchanged. An invalid
            ' name throws from CultureInfo and is reported. If only the UI culture fails,
            ' CurrentCulture has already been changed.
            Try
                System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(culture, False)
                System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(culture, False)
                ' This is stored only after both thread cultures were accepted. PerformEmulation
                ' reads it to reapply the culture before each emulation run.
                ApplicationFeaturesManager.Culture = culture
            Catch ex As Exception
                'no "Culture" found in Settings.xml file or we could not set it at runtime .. read from windows 
                'the code below will take the regional and language specified in the application properties --> Culture:neutral
                _exceptionHandler.HandleException(ex, True)
            End Try
        End If


        InitializeComponent()


        ' A failure in any step below is reported, and the remaining setup steps are skipped, but
        ' construction still completes.
        Try
            'hide the Configuration MDI menu because that is now under settings.
            Me.mnuConfiguration.Visible = False

            _ctlUltraReportPrinter = New ctlUltraReportPrinter
            ' RunControllerEmulation starts a new EmulationWorker for the given controller. Each
            ' call replaces the previous worker, so only the latest run's completion reaches the
            ' form.
            _controllerEmulatorHandler = New IMSCore.IMMSDelegates.ControllerEmulatorDelegate(AddressOf RunControllerEmulation)


            tlbMain.Visible = False
            LoadMainScreen()
            InitializeStatusTexts()
            CreateStatusPanels()

            ' The report stays hidden until DisplayFlowSummaryReport assigns it the system object
            ' and brings it to the front.
            ctlACCFlowSummaryReport1.Visible = False

            ''Set default treeview setting
            Me.spltHardware.Width = 4

            'Set Initial Splitter point info
            Me.splMain.MinSize = 180
            ' The left panel opens 220 pixels wide and cannot shrink below 180. MinExtra keeps at
            ' least 512 pixels for the area beside it.
            Me.splMain.SplitPosition = 220
            Me.splMain.MinExtra = 512
            ' The result is truncated to a whole pixel height, e.g. a 500-pixel normal mode panel
            ' gives 200.
            Me.ctlSelectedObjectContainer1.Height = (Me.pnlNormalMode.Height * 0.4)


            ' The second panel starts hidden, so the first panel fills the container.
            Me.SplitContainer1.Panel2Collapsed = True

            Me.UpdateStatusBar(GenericCommManager.mdlDeclarations.GuiStatus.Minimum) 'start with minimum privileges
            ' This is created here, before any alert handling, so the archival flow can use it
            ' once a database loads.
            _DatabaseArchivalMGR = New DatabaseArchivalMGR()
            Me.Icon = My.Resources.IMMS31

            ' Only direct children are made transparent, so the panel background shows behind each
            ' sensor label. The same is done for the two panels below.
            For Each lbl As Control In Me.pnlControllerSensors.Controls
                lbl.BackColor = Color.Transparent
            Next

            For Each lbl As Control In Me.pnlLegacyControllerSensors.Controls
                lbl.BackColor = Color.Transparent
            Next

            For Each lbl As Control In Me.pnlSiteSensors.Controls
                lbl.BackColor = Color.Transparent
            Next

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Shared, so the version can be read without a form instance. Each part is read from the
    ''' executing assembly's version, and any failure returns an empty string instead of throwing.
    ''' </summary>
    Public Shared Function GetApplicationVersion() As String
        Dim major As Integer
        Dim minor As Integer
        Dim build As Integer
        Dim rev As Integer
        Dim version As String

        Try
            major = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major
            minor = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor
            build = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
            rev = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Revision

            ' The parts are joined with dots in the order major, minor, build, then revision.
            version = major & "." & minor & "." & build
            version += "." & rev

            Return version
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Implements IDisposabale.dispose from MyBase 'Control' class.
    ''' Cleans up any resources being used by any _client created components.
    ''' </summary>
    ''' <param name="disposing"> A boolean value indicating if the method was called by the Dispose method (True) 
    ''' or the Finalize method (False).</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When called from a finalizer (disposing False), the owned components are not touched.
        ' MyBase.Dispose runs in both cases.
        If disposing Then
            If Not (_components Is Nothing) Then
                Try
                    _components.Dispose()
                Catch ex As Exception

                    ' An exception whose message starts with "Cannot access a disposed object" is
                    ' ignored, so components that were already disposed do not raise a report
                    ' during teardown. Other errors go to a separate handler, which does not rely
                    ' on the form's own handler.
                    If Not ex.Message Like "Cannot access a disposed object*" Then
                        Dim excpHandle As New L337Toolkit.UnexpectedExceptionHandler("GuiSupport")
                        excpHandle.HandleException(ex, True)
                    End If

                End Try
            End If

        End If
        ' The base class disposes the form's child controls and releases its window handle.
        MyBase.Dispose(disposing)
    End Sub

#Region " Toolbar controls "
#End Region

#Region " Menu controls "
#End Region

End Class
