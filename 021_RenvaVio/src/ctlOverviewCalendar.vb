' Hosts a month overview made of 42 day-view cells in six weekly rows, plus a report panel that
' the IsReport property can show in the calendar's place. The constructor calls
' InitializeComponent and then OrderCalendar. OrderCalendar puts day1 to day42 into m_DayViews,
' turns on all four overview filters, and hands every cell one filter object and one
' AnalysisManager through shared properties on ctlSingleDayView. ctlMonthControl_IWasClicked turns
' a chosen month into the range of the start and end date pickers. RunEmulator moves emulator runs
' onto the UI thread and raises StatusChanged before and after each run. Exceptions caught in
' calendar setup, month selection, the emulator and the view switch go to ue.HandleException
' instead of propagating.
Option Compare Text
Option Strict On
Option Explicit On 

Imports IMSCore.CoreFramework
Imports IMSCore '-- For the Analysis Manager
Imports IMSCore.IMMSDelegates
Imports System.Threading
Imports L337Toolkit
Imports System.Xml
Imports Infragistics.Win


Partial Public Class ctlOverviewCalendar
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Tagged with this control's name, it receives the exceptions caught in most Try blocks below.
    ''' </summary>
    Private ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlOverviewCalendar")
    '-- Programmatic initialization flag
    Private m_bProgrammaticInit As Boolean = True
    '-- Overview Filters class
    Private m_OverviewFilters As OverviewFilters = New OverviewFilters

    '-- Sorting Internals
    Private m_ColumnSorter As ListViewItemComparer = New ListViewItemComparer
    ''' <summary>
    ''' Starting sort state: column index 3, ascending.
    ''' </summary>
    Private iSortCol As Short = 3
    Private eSortOrder As SortOrder = SortOrder.Ascending
    Private bAdded As Boolean = True    '-- Switch to False for the Operation Mode column

    Private m_dtSelectedDate As Date
    Private m_AnalysisMgr As AnalysisManager
    ''' <summary>
    ''' Declared with upper bound 41, so it holds 42 cells (indices 0 to 41), one per day control in
    ''' the six seven-day week panels. The array is empty until OrderCalendar fills it.
    ''' </summary>
    Private m_DayViews(41) As ctlSingleDayView
    Private m_htData As Hashtable = New Hashtable
    Private m_IMMSSystem As CoreFramework.IMMSSystem
    Private m_bFirstRun As Boolean = True
    ''' <summary>
    ''' Set in OrderCalendar to point at RunEmulator, so the emulator entry point can be handed on
    ''' as an AnalysisOverviewEmulatorDelegate.
    ''' </summary>
    Private m_EmulatorDelegate As AnalysisOverviewEmulatorDelegate

    Private m_IMMSSelected As CoreFramework.CommanderTreenode
    Private m_bIsReport As Boolean = False
    Private m_bSummaryReport As Boolean = False
    Private m_bBusy As Boolean
    Private m_dsSummary As DataSet = New DataSet
    Private m_HiddenHeader As ColumnHeader
    ''' <summary>
    ''' Records the picker range set during construction by ctlMonthControl_IWasClicked with
    ''' bInitializing True.
    ''' </summary>
    Private m_dtInitialStart As Date
    Private m_dtInitialEnd As Date
    Friend WithEvents btnPrint As Button
    Private m_frmReport As frmOverviewReport = New frmOverviewReport
    Friend WithEvents pnlNav As System.Windows.Forms.Panel
    Friend WithEvents lblItsTheMonth As System.Windows.Forms.Label
    Friend WithEvents pnlDates As System.Windows.Forms.Panel
    Friend WithEvents dtpEnddate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents _ctlOverviewCalendar_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents ctlOverviewCalendar_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _ctlOverviewCalendar_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ctlOverviewCalendar_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ctlOverviewCalendar_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea

    Public Event StatusChanged As StatusChangedEventHandler
    Public Event PrintRaised As PrintRaisedEventHandler
    Public Event FiltersChanged As FiltersChangedEventHandler

    Private ValueChangedBreakOut As Boolean
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnForward As System.Windows.Forms.Button
    Friend WithEvents pnlweek6 As System.Windows.Forms.Panel
    Friend WithEvents day42 As ctlSingleDayView
    Friend WithEvents day41 As ctlSingleDayView
    Friend WithEvents day40 As ctlSingleDayView
    Friend WithEvents day39 As ctlSingleDayView
    Friend WithEvents day38 As ctlSingleDayView
    Friend WithEvents day37 As ctlSingleDayView
    Friend WithEvents day36 As ctlSingleDayView
    Friend WithEvents pnlWeek5 As System.Windows.Forms.Panel
    Friend WithEvents day35 As ctlSingleDayView
    Friend WithEvents day34 As ctlSingleDayView
    Friend WithEvents day33 As ctlSingleDayView
    Friend WithEvents day32 As ctlSingleDayView
    Friend WithEvents day31 As ctlSingleDayView
    Friend WithEvents day30 As ctlSingleDayView
    Friend WithEvents day29 As ctlSingleDayView
    Friend WithEvents pnlWeek4 As System.Windows.Forms.Panel
    Friend WithEvents day28 As ctlSingleDayView
    Friend WithEvents day27 As ctlSingleDayView
    Friend WithEvents day26 As ctlSingleDayView
    Friend WithEvents day25 As ctlSingleDayView
    Friend WithEvents day24 As ctlSingleDayView
    Friend WithEvents day23 As ctlSingleDayView
    Friend WithEvents day22 As ctlSingleDayView
    Friend WithEvents pnlWeek3 As System.Windows.Forms.Panel
    Friend WithEvents day21 As ctlSingleDayView
    Friend WithEvents day20 As ctlSingleDayView
    Friend WithEvents day19 As ctlSingleDayView
    Friend WithEvents day18 As ctlSingleDayView
    Friend WithEvents day17 As ctlSingleDayView
    Friend WithEvents day16 As ctlSingleDayView
    Friend WithEvents day15 As ctlSingleDayView
    Friend WithEvents pnlWeek2 As System.Windows.Forms.Panel
    Friend WithEvents day14 As ctlSingleDayView
    Friend WithEvents day13 As ctlSingleDayView
    Friend WithEvents day12 As ctlSingleDayView
    Friend WithEvents day11 As ctlSingleDayView
    Friend WithEvents day10 As ctlSingleDayView
    Friend WithEvents day9 As ctlSingleDayView
    Friend WithEvents day8 As ctlSingleDayView
    Friend WithEvents pnlWeek1 As System.Windows.Forms.Panel
    Friend WithEvents day7 As ctlSingleDayView
    Friend WithEvents day6 As ctlSingleDayView
    Friend WithEvents day5 As ctlSingleDayView
    Friend WithEvents day4 As ctlSingleDayView
    Friend WithEvents day3 As ctlSingleDayView
    Friend WithEvents day2 As ctlSingleDayView
    Friend WithEvents day1 As ctlSingleDayView
    Friend WithEvents pnlWeCanAlwaysUseAMainPanel As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlCalendar As System.Windows.Forms.Panel
    Friend WithEvents btnUpdateOverview As System.Windows.Forms.Button
    Friend WithEvents tvwOverview As System.Windows.Forms.TreeView
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents lvwReport As System.Windows.Forms.ListView
    Friend WithEvents chSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents chController As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStation As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStartdate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStarttime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chEndtime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chRuntime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents chTotalflow As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnViewAll As System.Windows.Forms.Button
    Friend WithEvents btnHideAll As System.Windows.Forms.Button
    Friend WithEvents chModeID As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    Public Property SummaryDataset() As DataSet
        Get
            Return m_dsSummary
        End Get
        Set(ByVal value As DataSet)
            m_dsSummary = value
        End Set
    End Property


    ''' <summary>
    ''' The getter returns the live object, so changing its flags changes what every day cell sees,
    ''' because OrderCalendar and this setter give that same object to ctlSingleDayView.Filters.
    ''' </summary>
    Public Property Filters() As OverviewFilters
        Get

            Return m_OverviewFilters
        End Get
        Set(ByVal value As OverviewFilters)
            m_OverviewFilters = value
            ' Filters is a shared property on the ctlSingleDayView type, not on one cell, so a
            ' single assignment applies to all 42 cells.
            ctlSingleDayView.Filters = value
        End Set
    End Property


    Public Property IMMSSelected() As CoreFramework.CommanderTreenode
        Get
            Return m_IMMSSelected
        End Get
        Set(ByVal Value As CoreFramework.CommanderTreenode)
            m_IMMSSelected = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting a system replaces m_AnalysisMgr with a new manager for that system, then rebuilds
    ''' the tree and the overview. The shared ctlSingleDayView.AnalysisMGR is not reassigned here.
    ''' </summary>
    Public Property System_IMMS() As CoreFramework.IMMSSystem
        Get
            Return m_IMMSSystem
        End Get
        Set(ByVal Value As CoreFramework.IMMSSystem)
            m_IMMSSystem = Value
            ' Created before BuildTree and UpdateOverview run, so any use they make of
            ' m_AnalysisMgr sees the manager for the new system.
            m_AnalysisMgr = New AnalysisManager(m_IMMSSystem, Nothing)
            BuildTree()
            UpdateOverview()
        End Set
    End Property

    Public Property IsReport() As Boolean
        Get
            Return m_bIsReport
        End Get
        Set(ByVal Value As Boolean)
            m_bIsReport = Value
            Try
                ' Whichever panel is shown is docked Fill and brought to the front. This overrides
                ' the manual size and position OrderCalendar gave pnlReport.
                If Value Then
                    pnlCalendar.Visible = False
                    pnlReport.Visible = True
                    pnlReport.Dock = DockStyle.Fill
                    pnlReport.BringToFront()

                Else
                    pnlCalendar.Visible = True
                    pnlCalendar.Dock = DockStyle.Fill
                    pnlCalendar.BringToFront()
                    pnlReport.Visible = False
                End If


            Catch ex As Exception
                ue.HandleException(ex, True)

            End Try

        End Set

    End Property

    Public Property SummaryReport() As Boolean
        Get
            Return m_bSummaryReport
        End Get
        Set(ByVal Value As Boolean)
            m_bSummaryReport = Value
        End Set
    End Property
    ''' <summary>
    ''' Runs once, from the constructor, after InitializeComponent has created day1 to day42.
    ''' Calling it again would attach a second set of note handlers to each cell, so every note
    ''' event would be handled twice.
    ''' </summary>
    Private Sub OrderCalendar()
        Try
            ' All four categories start enabled. This matches the four toolbar state buttons the
            ' constructor checks afterwards.
            m_OverviewFilters.WaterFilter = True
            m_OverviewFilters.AlarmFilter = True
            m_OverviewFilters.NotesFilter = True
            m_OverviewFilters.NonWaterWindowFilter = True


            ' Index i holds day(i+1), so m_DayViews is in calendar order: indices 0 to 6 are the
            ' first week row, 35 to 41 the sixth.
            m_DayViews(0) = day1
            m_DayViews(1) = day2
            m_DayViews(2) = day3
            m_DayViews(3) = day4
            m_DayViews(4) = day5
            m_DayViews(5) = day6
            m_DayViews(6) = day7
            m_DayViews(7) = day8
            m_DayViews(8) = day9
            m_DayViews(9) = day10
            m_DayViews(10) = day11
            m_DayViews(11) = day12
            m_DayViews(12) = day13
            m_DayViews(13) = day14
            m_DayViews(14) = day15
            m_DayViews(15) = day16
            m_DayViews(16) = day17
            m_DayViews(17) = day18
            m_DayViews(18) = day19
            m_DayViews(19) = day20
            m_DayViews(20) = day21
            m_DayViews(21) = day22
            m_DayViews(22) = day23
            m_DayViews(23) = day24
            m_DayViews(24) = day25
            m_DayViews(25) = day26
            m_DayViews(26) = day27
            m_DayViews(27) = day28
            m_DayViews(28) = day29
            m_DayViews(29) = day30
            m_DayViews(30) = day31
            m_DayViews(31) = day32
            m_DayViews(32) = day33
            m_DayViews(33) = day34
            m_DayViews(34) = day35
            m_DayViews(35) = day36
            m_DayViews(36) = day37
            m_DayViews(37) = day38
            m_DayViews(38) = day39
            m_DayViews(39) = day40
            m_DayViews(40) = day41
            m_DayViews(41) = day42

            '-- Pass in the new data
            m_AnalysisMgr = New AnalysisManager(m_IMMSSystem, Nothing)

            ' Each pass clears the cell's old data and routes its NoteDeleted, NoteAdded and
            ' NoteEdited events to this control's handlers. The two shared assignments inside the
            ' loop set the same value on every pass.
            For Each ctrl As ctlSingleDayView In m_DayViews

                ' Filters reads m_OverviewFilters, so the cells share the object whose flags were
                ' just set to True.
                ctlSingleDayView.Filters = Filters

                ctrl.ClearDataSources()
                AddHandler ctrl.NoteDeleted, AddressOf CalendarItemAddEdit_NoteDeleted
                AddHandler ctrl.NoteAdded, AddressOf CalendarItemAddEdit_NoteAdded
                AddHandler ctrl.NoteEdited, AddressOf CalendarItemAddEdit_NoteEdited
                '-- Okay, no one else seems ot want to set these, and we need
                '-- an AnalysisMgr, so...
                ctlSingleDayView.AnalysisMGR = m_AnalysisMgr

            Next

            '-- This runs our emulator.
            m_EmulatorDelegate = AddressOf RunEmulator

            ' Sets the starting month to the one containing the current moment.
            m_dtSelectedDate = Now

            '-- This does not seem to actually change anything.
            DateChange(0)

            ' Passing True for bInitializing stores the resulting picker range in m_dtInitialStart
            ' and m_dtInitialEnd. Passing True for bStartGreaterThanEnd sets the end picker before
            ' the start picker.
            ctlMonthControl_IWasClicked(m_dtSelectedDate, True, True)
            pnlReport.Visible = False
            ' The report panel is placed directly under pnlTop, sized like the calendar panel, and
            ' hidden until IsReport shows it.
            pnlReport.Left = pnlTop.Left
            pnlReport.Top = pnlTop.Top + pnlTop.Height
            pnlReport.Width = pnlCalendar.Width
            pnlReport.Height = pnlCalendar.Height

            ' This has its own Try, so a failure while disabling the print button is dropped here
            ' and never reaches ue.
            Try
                btnPrint.Enabled = False
            Catch ex As Exception
            End Try


        Catch ex As Exception
            ue.HandleException(ex, True)
        End Try

    End Sub

    Public Property AnalysisMGR() As AnalysisManager
        Get
            Return m_AnalysisMgr
        End Get
        Set(ByVal Value As AnalysisManager)
            m_AnalysisMgr = Value
        End Set
    End Property

    ''' <summary>
    ''' Converts any date into the whole month that contains it. For a 30-day month, iDays is 30,
    ''' dtStart is the 1st, and dtEnd = dtStart.AddDays(29) is the 30th. Both pickers are set to the
    ''' short date pattern of the current UI culture.
    ''' </summary>
    Private Sub ctlMonthControl_IWasClicked(ByVal dtMonth As Date, Optional ByVal bInitializing As Boolean = False, Optional ByVal bStartGreaterThanEnd As Boolean = True)
        Try
            dtpStartDate.Format = DateTimePickerFormat.Custom
            dtpStartDate.CustomFormat = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern
            dtpEnddate.Format = DateTimePickerFormat.Custom
            dtpEnddate.CustomFormat = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern

            Dim iDays As Integer = Date.DaysInMonth(dtMonth.Year, dtMonth.Month)

            Dim dtStart As New Date(dtMonth.Year, dtMonth.Month, 1)
            Dim dtEnd As Date = dtStart.AddDays(iDays - 1)

            ' The two pickers are assigned one at a time, so the order decides which pair of
            ' values they hold in between. With True, the new end sits beside the old start for
            ' that moment. With False, the new start sits beside the old end.
            If bStartGreaterThanEnd Then
                dtpEnddate.Value = dtEnd
                dtpStartDate.Value = dtStart
            Else
                dtpStartDate.Value = dtStart
                dtpEnddate.Value = dtEnd
            End If

            ' The stored values are read back from the pickers, not from dtStart and dtEnd, so
            ' they reflect whatever the pickers accepted.
            If bInitializing Then
                m_dtInitialStart = dtpStartDate.Value
                m_dtInitialEnd = dtpEnddate.Value
            End If

        Catch ex As Exception
            ue.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Empties every cell in m_DayViews, then repaints the control. Any exception is swallowed here
    ''' without going to ue.
    ''' </summary>
    Public Sub ClearAll()
        Try
            For Each ctlr As ctlSingleDayView In m_DayViews
                ctlr.ClearDataSources()
            Next

            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When called from a worker thread, the method re-invokes itself on the UI thread through
    ''' Invoke with the same two arguments and returns. The body therefore runs once, on the UI
    ''' thread, and the caller blocks until it finishes.
    ''' </summary>
    Public Sub RunEmulator(ByVal ctlr As ControllerBase, ByVal emuOpt As ControllerEmulation.EmulationOptions_e)
        Try
            If Me.InvokeRequired Then
                Invoke(New AnalysisOverviewEmulatorDelegate(AddressOf RunEmulator), New Object() {ctlr, emuOpt})
                Return
            End If

            ' Skipped when the controller has no emulator or its status is already Initialized.
            ' Done is raised after RunEmulator returns or throws, so listeners always get
            ' a Done to match Initialized.
            If Not ctlr.Emulator Is Nothing AndAlso ctlr.Emulator.Status <> ControllerEmulation.EmulatorStatus_e.Initialized Then
                ' The run window is the analysis manager's current start and end dates, which CStr
                ' turns into strings before they are passed to the emulator.
                Dim iniTime As Date = m_AnalysisMgr.StartDate
                Dim endTime As Date = m_AnalysisMgr.EndDate
                RaiseEvent StatusChanged(Me, ControllerEmulation.EmulatorStatus_e.Initialized)
                Try
                    ' An exception thrown here still raises Done through the Finally. It then
                    ' reaches the outer Catch and goes to ue.
                    ctlr.Emulator.RunEmulator(Nothing, emuOpt, CStr(iniTime), CStr(endTime))
                Finally
                    RaiseEvent StatusChanged(Me, ControllerEmulation.EmulatorStatus_e.Done)
                End Try
            End If

        Catch ex As Exception
            ue.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' InitializeComponent must come first, because OrderCalendar reads the day controls and panels
    ''' that it creates. Toolbar settings are applied only after the calendar setup.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' OrderCalendar fills m_DayViews and the shared cell settings before
            ' InitializeCalendar runs.
            OrderCalendar()
            InitializeCalendar()

            '-- SET ALL TOOLBAR SETTINGS TO NOT ALLOW CUSTOMIZATION, HIDING, AND FLOATING,
            UltraToolbarsManager1.ToolbarSettings.AllowCustomize = DefaultableBoolean.[False]
            UltraToolbarsManager1.ToolbarSettings.AllowHiding = DefaultableBoolean.[False]
            UltraToolbarsManager1.ToolbarSettings.AllowFloating = DefaultableBoolean.[False]
            '-- THERE MAY ALREADY BE A SETTING SAVED FOR THIS (IE. USER LOADED THE APP AND DOWN IN THEIR FOLDER THERE IS A SAVED XML FILE)
            CType(UltraToolbarsManager1.Tools("Alarms"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = True
            CType(UltraToolbarsManager1.Tools("Irrigation"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = True
            CType(UltraToolbarsManager1.Tools("NonWaterWindows"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = True
            CType(UltraToolbarsManager1.Tools("Notes"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = True

        Catch ex As Exception
            ue.HandleException(ex, True)
        Finally
            ' This sits in Finally, so the flag is cleared even when setup throws and the error
            ' has been passed to ue.
            m_bProgrammaticInit = False
        End Try
    End Sub

End Class
