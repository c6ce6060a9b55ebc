Partial Class ctlOverviewCalendar
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlOverviewCalendar))
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1")
        Dim StateButtonTool12 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Alarms", "")
        Dim StateButtonTool13 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Irrigation", "")
        Dim StateButtonTool2 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("NonWaterWindows", "")
        Dim StateButtonTool1 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Notes", "")
        Dim StateButtonTool10 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Alarms", "")
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim StateButtonTool11 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Irrigation", "")
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim StateButtonTool3 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("NonWaterWindows", "")
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim StateButtonTool4 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("Notes", "")
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlDates = New System.Windows.Forms.Panel
        Me.dtpEnddate = New System.Windows.Forms.DateTimePicker
        Me.Label2 = New System.Windows.Forms.Label
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlNav = New System.Windows.Forms.Panel
        Me.lblItsTheMonth = New System.Windows.Forms.Label
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnForward = New System.Windows.Forms.Button
        Me.pnlweek6 = New System.Windows.Forms.Panel
        Me.day42 = New ctlSingleDayView
        Me.day41 = New ctlSingleDayView
        Me.day40 = New ctlSingleDayView
        Me.day39 = New ctlSingleDayView
        Me.day38 = New ctlSingleDayView
        Me.day37 = New ctlSingleDayView
        Me.day36 = New ctlSingleDayView
        Me.pnlWeek5 = New System.Windows.Forms.Panel
        Me.day35 = New ctlSingleDayView
        Me.day34 = New ctlSingleDayView
        Me.day33 = New ctlSingleDayView
        Me.day32 = New ctlSingleDayView
        Me.day31 = New ctlSingleDayView
        Me.day30 = New ctlSingleDayView
        Me.day29 = New ctlSingleDayView
        Me.pnlWeek4 = New System.Windows.Forms.Panel
        Me.day28 = New ctlSingleDayView
        Me.day27 = New ctlSingleDayView
        Me.day26 = New ctlSingleDayView
        Me.day25 = New ctlSingleDayView
        Me.day24 = New ctlSingleDayView
        Me.day23 = New ctlSingleDayView
        Me.day22 = New ctlSingleDayView
        Me.pnlWeek3 = New System.Windows.Forms.Panel
        Me.day21 = New ctlSingleDayView
        Me.day20 = New ctlSingleDayView
        Me.day19 = New ctlSingleDayView
        Me.day18 = New ctlSingleDayView
        Me.day17 = New ctlSingleDayView
        Me.day16 = New ctlSingleDayView
        Me.day15 = New ctlSingleDayView
        Me.pnlWeek2 = New System.Windows.Forms.Panel
        Me.day14 = New ctlSingleDayView
        Me.day13 = New ctlSingleDayView
        Me.day12 = New ctlSingleDayView
        Me.day11 = New ctlSingleDayView
        Me.day10 = New ctlSingleDayView
        Me.day9 = New ctlSingleDayView
        Me.day8 = New ctlSingleDayView
        Me.pnlWeek1 = New System.Windows.Forms.Panel
        Me.day7 = New ctlSingleDayView
        Me.day6 = New ctlSingleDayView
        Me.day5 = New ctlSingleDayView
        Me.day4 = New ctlSingleDayView
        Me.day3 = New ctlSingleDayView
        Me.day2 = New ctlSingleDayView
        Me.day1 = New ctlSingleDayView
        Me.pnlWeCanAlwaysUseAMainPanel = New System.Windows.Forms.Panel
        Me.pnlReport = New System.Windows.Forms.Panel
        Me.lvwReport = New System.Windows.Forms.ListView
        Me.chSite = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chController = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chStation = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chStartdate = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chStarttime = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chEndtime = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chRuntime = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chDescription = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chModeID = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chTotalflow = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlCalendar = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.btnPrint = New System.Windows.Forms.Button
        Me.tvwOverview = New System.Windows.Forms.TreeView
        Me.btnHideAll = New System.Windows.Forms.Button
        Me.btnViewAll = New System.Windows.Forms.Button
        Me.btnUpdateOverview = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.ctlOverviewCalendar_Fill_Panel = New System.Windows.Forms.Panel
        Me.pnlTop.SuspendLayout()
        Me.pnlDates.SuspendLayout()
        Me.pnlNav.SuspendLayout()
        Me.pnlweek6.SuspendLayout()
        Me.pnlWeek5.SuspendLayout()
        Me.pnlWeek4.SuspendLayout()
        Me.pnlWeek3.SuspendLayout()
        Me.pnlWeek2.SuspendLayout()
        Me.pnlWeek1.SuspendLayout()
        Me.pnlWeCanAlwaysUseAMainPanel.SuspendLayout()
        Me.pnlReport.SuspendLayout()
        Me.pnlCalendar.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctlOverviewCalendar_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTop.Controls.Add(Me.pnlDates)
        Me.pnlTop.Controls.Add(Me.pnlNav)
        Me.pnlTop.Location = New System.Drawing.Point(203, 5)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(738, 32)
        Me.pnlTop.TabIndex = 1
        '
        'pnlDates
        '
        Me.pnlDates.Controls.Add(Me.dtpEnddate)
        Me.pnlDates.Controls.Add(Me.Label2)
        Me.pnlDates.Controls.Add(Me.dtpStartDate)
        Me.pnlDates.Controls.Add(Me.Label1)
        Me.pnlDates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDates.Location = New System.Drawing.Point(236, 0)
        Me.pnlDates.Name = "pnlDates"
        Me.pnlDates.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlDates.Size = New System.Drawing.Size(500, 30)
        Me.pnlDates.TabIndex = 9
        '
        'dtpEnddate
        '
        Me.dtpEnddate.Dock = System.Windows.Forms.DockStyle.Left
        Me.dtpEnddate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEnddate.Location = New System.Drawing.Point(348, 5)
        Me.dtpEnddate.Name = "dtpEnddate"
        Me.dtpEnddate.Size = New System.Drawing.Size(102, 20)
        Me.dtpEnddate.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(229, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 20)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "FRMP_ENDDATE_370"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Dock = System.Windows.Forms.DockStyle.Left
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartDate.Location = New System.Drawing.Point(123, 5)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(106, 20)
        Me.dtpStartDate.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(5, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "FRMP_STARTDA_369"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlNav
        '
        Me.pnlNav.Controls.Add(Me.lblItsTheMonth)
        Me.pnlNav.Controls.Add(Me.btnBack)
        Me.pnlNav.Controls.Add(Me.btnForward)
        Me.pnlNav.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlNav.Location = New System.Drawing.Point(0, 0)
        Me.pnlNav.Name = "pnlNav"
        Me.pnlNav.Size = New System.Drawing.Size(236, 30)
        Me.pnlNav.TabIndex = 8
        '
        'lblItsTheMonth
        '
        Me.lblItsTheMonth.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblItsTheMonth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblItsTheMonth.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblItsTheMonth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItsTheMonth.Location = New System.Drawing.Point(28, 0)
        Me.lblItsTheMonth.Name = "lblItsTheMonth"
        Me.lblItsTheMonth.Size = New System.Drawing.Size(181, 30)
        Me.lblItsTheMonth.TabIndex = 3
        Me.lblItsTheMonth.Text = "CTLO_OCTOBER_1558"
        Me.lblItsTheMonth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnBack
        '
        Me.btnBack.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnBack.Location = New System.Drawing.Point(0, 0)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(28, 30)
        Me.btnBack.TabIndex = 1
        Me.btnBack.Text = "<"
        '
        'btnForward
        '
        Me.btnForward.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnForward.Location = New System.Drawing.Point(209, 0)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.Size = New System.Drawing.Size(27, 30)
        Me.btnForward.TabIndex = 2
        Me.btnForward.Text = ">"
        '
        'pnlweek6
        '
        Me.pnlweek6.Controls.Add(Me.day42)
        Me.pnlweek6.Controls.Add(Me.day41)
        Me.pnlweek6.Controls.Add(Me.day40)
        Me.pnlweek6.Controls.Add(Me.day39)
        Me.pnlweek6.Controls.Add(Me.day38)
        Me.pnlweek6.Controls.Add(Me.day37)
        Me.pnlweek6.Controls.Add(Me.day36)
        Me.pnlweek6.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlweek6.Location = New System.Drawing.Point(0, 465)
        Me.pnlweek6.Name = "pnlweek6"
        Me.pnlweek6.Size = New System.Drawing.Size(736, 93)
        Me.pnlweek6.TabIndex = 5
        '
        'day42
        '
        Me.day42.Dock = System.Windows.Forms.DockStyle.Left
        Me.day42.HasAlarms = True
        Me.day42.HasHistoricalEvents = False
        Me.day42.HasIrrigationEvents = True
        Me.day42.HasNonWaterWindows = True
        Me.day42.HasNotes = True
        Me.day42.IndexNumber = 41
        Me.day42.IrrigationForDay = CType(resources.GetObject("day42.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day42.Location = New System.Drawing.Point(630, 0)
        Me.day42.Name = "day42"
        Me.day42.Size = New System.Drawing.Size(105, 93)
        Me.day42.TabIndex = 6
        '
        'day41
        '
        Me.day41.Dock = System.Windows.Forms.DockStyle.Left
        Me.day41.HasAlarms = False
        Me.day41.HasHistoricalEvents = False
        Me.day41.HasIrrigationEvents = False
        Me.day41.HasNonWaterWindows = False
        Me.day41.HasNotes = False
        Me.day41.IndexNumber = 40
        Me.day41.IrrigationForDay = CType(resources.GetObject("day41.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day41.Location = New System.Drawing.Point(525, 0)
        Me.day41.Name = "day41"
        Me.day41.Size = New System.Drawing.Size(105, 93)
        Me.day41.TabIndex = 5
        '
        'day40
        '
        Me.day40.Dock = System.Windows.Forms.DockStyle.Left
        Me.day40.HasAlarms = False
        Me.day40.HasHistoricalEvents = False
        Me.day40.HasIrrigationEvents = False
        Me.day40.HasNonWaterWindows = False
        Me.day40.HasNotes = False
        Me.day40.IndexNumber = 39
        Me.day40.IrrigationForDay = CType(resources.GetObject("day40.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day40.Location = New System.Drawing.Point(420, 0)
        Me.day40.Name = "day40"
        Me.day40.Size = New System.Drawing.Size(105, 93)
        Me.day40.TabIndex = 4
        '
        'day39
        '
        Me.day39.Dock = System.Windows.Forms.DockStyle.Left
        Me.day39.HasAlarms = False
        Me.day39.HasHistoricalEvents = False
        Me.day39.HasIrrigationEvents = False
        Me.day39.HasNonWaterWindows = False
        Me.day39.HasNotes = False
        Me.day39.IndexNumber = 38
        Me.day39.IrrigationForDay = CType(resources.GetObject("day39.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day39.Location = New System.Drawing.Point(315, 0)
        Me.day39.Name = "day39"
        Me.day39.Size = New System.Drawing.Size(105, 93)
        Me.day39.TabIndex = 3
        '
        'day38
        '
        Me.day38.Dock = System.Windows.Forms.DockStyle.Left
        Me.day38.HasAlarms = False
        Me.day38.HasHistoricalEvents = False
        Me.day38.HasIrrigationEvents = False
        Me.day38.HasNonWaterWindows = False
        Me.day38.HasNotes = False
        Me.day38.IndexNumber = 37
        Me.day38.IrrigationForDay = CType(resources.GetObject("day38.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day38.Location = New System.Drawing.Point(210, 0)
        Me.day38.Name = "day38"
        Me.day38.Size = New System.Drawing.Size(105, 93)
        Me.day38.TabIndex = 2
        '
        'day37
        '
        Me.day37.Dock = System.Windows.Forms.DockStyle.Left
        Me.day37.HasAlarms = True
        Me.day37.HasHistoricalEvents = False
        Me.day37.HasIrrigationEvents = True
        Me.day37.HasNonWaterWindows = True
        Me.day37.HasNotes = True
        Me.day37.IndexNumber = 36
        Me.day37.IrrigationForDay = CType(resources.GetObject("day37.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day37.Location = New System.Drawing.Point(105, 0)
        Me.day37.Name = "day37"
        Me.day37.Size = New System.Drawing.Size(105, 93)
        Me.day37.TabIndex = 1
        '
        'day36
        '
        Me.day36.Dock = System.Windows.Forms.DockStyle.Left
        Me.day36.HasAlarms = False
        Me.day36.HasHistoricalEvents = False
        Me.day36.HasIrrigationEvents = False
        Me.day36.HasNonWaterWindows = False
        Me.day36.HasNotes = False
        Me.day36.IndexNumber = 35
        Me.day36.IrrigationForDay = CType(resources.GetObject("day36.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day36.Location = New System.Drawing.Point(0, 0)
        Me.day36.Name = "day36"
        Me.day36.Size = New System.Drawing.Size(105, 93)
        Me.day36.TabIndex = 0
        '
        'pnlWeek5
        '
        Me.pnlWeek5.Controls.Add(Me.day35)
        Me.pnlWeek5.Controls.Add(Me.day34)
        Me.pnlWeek5.Controls.Add(Me.day33)
        Me.pnlWeek5.Controls.Add(Me.day32)
        Me.pnlWeek5.Controls.Add(Me.day31)
        Me.pnlWeek5.Controls.Add(Me.day30)
        Me.pnlWeek5.Controls.Add(Me.day29)
        Me.pnlWeek5.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWeek5.Location = New System.Drawing.Point(0, 372)
        Me.pnlWeek5.Name = "pnlWeek5"
        Me.pnlWeek5.Size = New System.Drawing.Size(736, 93)
        Me.pnlWeek5.TabIndex = 4
        '
        'day35
        '
        Me.day35.Dock = System.Windows.Forms.DockStyle.Left
        Me.day35.HasAlarms = True
        Me.day35.HasHistoricalEvents = False
        Me.day35.HasIrrigationEvents = True
        Me.day35.HasNonWaterWindows = True
        Me.day35.HasNotes = True
        Me.day35.IndexNumber = 34
        Me.day35.IrrigationForDay = CType(resources.GetObject("day35.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day35.Location = New System.Drawing.Point(630, 0)
        Me.day35.Name = "day35"
        Me.day35.Size = New System.Drawing.Size(105, 93)
        Me.day35.TabIndex = 6
        '
        'day34
        '
        Me.day34.Dock = System.Windows.Forms.DockStyle.Left
        Me.day34.HasAlarms = False
        Me.day34.HasHistoricalEvents = False
        Me.day34.HasIrrigationEvents = False
        Me.day34.HasNonWaterWindows = False
        Me.day34.HasNotes = False
        Me.day34.IndexNumber = 33
        Me.day34.IrrigationForDay = CType(resources.GetObject("day34.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day34.Location = New System.Drawing.Point(525, 0)
        Me.day34.Name = "day34"
        Me.day34.Size = New System.Drawing.Size(105, 93)
        Me.day34.TabIndex = 5
        '
        'day33
        '
        Me.day33.Dock = System.Windows.Forms.DockStyle.Left
        Me.day33.HasAlarms = False
        Me.day33.HasHistoricalEvents = False
        Me.day33.HasIrrigationEvents = False
        Me.day33.HasNonWaterWindows = False
        Me.day33.HasNotes = False
        Me.day33.IndexNumber = 32
        Me.day33.IrrigationForDay = CType(resources.GetObject("day33.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day33.Location = New System.Drawing.Point(420, 0)
        Me.day33.Name = "day33"
        Me.day33.Size = New System.Drawing.Size(105, 93)
        Me.day33.TabIndex = 4
        '
        'day32
        '
        Me.day32.Dock = System.Windows.Forms.DockStyle.Left
        Me.day32.HasAlarms = False
        Me.day32.HasHistoricalEvents = False
        Me.day32.HasIrrigationEvents = False
        Me.day32.HasNonWaterWindows = False
        Me.day32.HasNotes = False
        Me.day32.IndexNumber = 31
        Me.day32.IrrigationForDay = CType(resources.GetObject("day32.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day32.Location = New System.Drawing.Point(315, 0)
        Me.day32.Name = "day32"
        Me.day32.Size = New System.Drawing.Size(105, 93)
        Me.day32.TabIndex = 3
        '
        'day31
        '
        Me.day31.Dock = System.Windows.Forms.DockStyle.Left
        Me.day31.HasAlarms = False
        Me.day31.HasHistoricalEvents = False
        Me.day31.HasIrrigationEvents = False
        Me.day31.HasNonWaterWindows = False
        Me.day31.HasNotes = False
        Me.day31.IndexNumber = 30
        Me.day31.IrrigationForDay = CType(resources.GetObject("day31.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day31.Location = New System.Drawing.Point(210, 0)
        Me.day31.Name = "day31"
        Me.day31.Size = New System.Drawing.Size(105, 93)
        Me.day31.TabIndex = 2
        '
        'day30
        '
        Me.day30.Dock = System.Windows.Forms.DockStyle.Left
        Me.day30.HasAlarms = False
        Me.day30.HasHistoricalEvents = False
        Me.day30.HasIrrigationEvents = False
        Me.day30.HasNonWaterWindows = False
        Me.day30.HasNotes = False
        Me.day30.IndexNumber = 29
        Me.day30.IrrigationForDay = CType(resources.GetObject("day30.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day30.Location = New System.Drawing.Point(105, 0)
        Me.day30.Name = "day30"
        Me.day30.Size = New System.Drawing.Size(105, 93)
        Me.day30.TabIndex = 1
        '
        'day29
        '
        Me.day29.Dock = System.Windows.Forms.DockStyle.Left
        Me.day29.HasAlarms = False
        Me.day29.HasHistoricalEvents = False
        Me.day29.HasIrrigationEvents = False
        Me.day29.HasNonWaterWindows = False
        Me.day29.HasNotes = False
        Me.day29.IndexNumber = 28
        Me.day29.IrrigationForDay = CType(resources.GetObject("day29.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day29.Location = New System.Drawing.Point(0, 0)
        Me.day29.Name = "day29"
        Me.day29.Size = New System.Drawing.Size(105, 93)
        Me.day29.TabIndex = 0
        '
        'pnlWeek4
        '
        Me.pnlWeek4.Controls.Add(Me.day28)
        Me.pnlWeek4.Controls.Add(Me.day27)
        Me.pnlWeek4.Controls.Add(Me.day26)
        Me.pnlWeek4.Controls.Add(Me.day25)
        Me.pnlWeek4.Controls.Add(Me.day24)
        Me.pnlWeek4.Controls.Add(Me.day23)
        Me.pnlWeek4.Controls.Add(Me.day22)
        Me.pnlWeek4.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWeek4.Location = New System.Drawing.Point(0, 279)
        Me.pnlWeek4.Name = "pnlWeek4"
        Me.pnlWeek4.Size = New System.Drawing.Size(736, 93)
        Me.pnlWeek4.TabIndex = 3
        '
        'day28
        '
        Me.day28.Dock = System.Windows.Forms.DockStyle.Left
        Me.day28.HasAlarms = True
        Me.day28.HasHistoricalEvents = False
        Me.day28.HasIrrigationEvents = True
        Me.day28.HasNonWaterWindows = True
        Me.day28.HasNotes = True
        Me.day28.IndexNumber = 27
        Me.day28.IrrigationForDay = CType(resources.GetObject("day28.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day28.Location = New System.Drawing.Point(630, 0)
        Me.day28.Name = "day28"
        Me.day28.Size = New System.Drawing.Size(105, 93)
        Me.day28.TabIndex = 6
        '
        'day27
        '
        Me.day27.Dock = System.Windows.Forms.DockStyle.Left
        Me.day27.HasAlarms = False
        Me.day27.HasHistoricalEvents = False
        Me.day27.HasIrrigationEvents = False
        Me.day27.HasNonWaterWindows = False
        Me.day27.HasNotes = False
        Me.day27.IndexNumber = 26
        Me.day27.IrrigationForDay = CType(resources.GetObject("day27.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day27.Location = New System.Drawing.Point(525, 0)
        Me.day27.Name = "day27"
        Me.day27.Size = New System.Drawing.Size(105, 93)
        Me.day27.TabIndex = 5
        '
        'day26
        '
        Me.day26.Dock = System.Windows.Forms.DockStyle.Left
        Me.day26.HasAlarms = False
        Me.day26.HasHistoricalEvents = False
        Me.day26.HasIrrigationEvents = False
        Me.day26.HasNonWaterWindows = False
        Me.day26.HasNotes = False
        Me.day26.IndexNumber = 25
        Me.day26.IrrigationForDay = CType(resources.GetObject("day26.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day26.Location = New System.Drawing.Point(420, 0)
        Me.day26.Name = "day26"
        Me.day26.Size = New System.Drawing.Size(105, 93)
        Me.day26.TabIndex = 4
        '
        'day25
        '
        Me.day25.Dock = System.Windows.Forms.DockStyle.Left
        Me.day25.HasAlarms = False
        Me.day25.HasHistoricalEvents = False
        Me.day25.HasIrrigationEvents = False
        Me.day25.HasNonWaterWindows = False
        Me.day25.HasNotes = False
        Me.day25.IndexNumber = 24
        Me.day25.IrrigationForDay = CType(resources.GetObject("day25.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day25.Location = New System.Drawing.Point(315, 0)
        Me.day25.Name = "day25"
        Me.day25.Size = New System.Drawing.Size(105, 93)
        Me.day25.TabIndex = 3
        '
        'day24
        '
        Me.day24.Dock = System.Windows.Forms.DockStyle.Left
        Me.day24.HasAlarms = False
        Me.day24.HasHistoricalEvents = False
        Me.day24.HasIrrigationEvents = False
        Me.day24.HasNonWaterWindows = False
        Me.day24.HasNotes = False
        Me.day24.IndexNumber = 23
        Me.day24.IrrigationForDay = CType(resources.GetObject("day24.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day24.Location = New System.Drawing.Point(210, 0)
        Me.day24.Name = "day24"
        Me.day24.Size = New System.Drawing.Size(105, 93)
        Me.day24.TabIndex = 2
        '
        'day23
        '
        Me.day23.Dock = System.Windows.Forms.DockStyle.Left
        Me.day23.HasAlarms = False
        Me.day23.HasHistoricalEvents = False
        Me.day23.HasIrrigationEvents = False
        Me.day23.HasNonWaterWindows = False
        Me.day23.HasNotes = False
        Me.day23.IndexNumber = 22
        Me.day23.IrrigationForDay = CType(resources.GetObject("day23.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day23.Location = New System.Drawing.Point(105, 0)
        Me.day23.Name = "day23"
        Me.day23.Size = New System.Drawing.Size(105, 93)
        Me.day23.TabIndex = 1
        '
        'day22
        '
        Me.day22.Dock = System.Windows.Forms.DockStyle.Left
        Me.day22.HasAlarms = False
        Me.day22.HasHistoricalEvents = False
        Me.day22.HasIrrigationEvents = False
        Me.day22.HasNonWaterWindows = False
        Me.day22.HasNotes = False
        Me.day22.IndexNumber = 21
        Me.day22.IrrigationForDay = CType(resources.GetObject("day22.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day22.Location = New System.Drawing.Point(0, 0)
        Me.day22.Name = "day22"
        Me.day22.Size = New System.Drawing.Size(105, 93)
        Me.day22.TabIndex = 0
        '
        'pnlWeek3
        '
        Me.pnlWeek3.Controls.Add(Me.day21)
        Me.pnlWeek3.Controls.Add(Me.day20)
        Me.pnlWeek3.Controls.Add(Me.day19)
        Me.pnlWeek3.Controls.Add(Me.day18)
        Me.pnlWeek3.Controls.Add(Me.day17)
        Me.pnlWeek3.Controls.Add(Me.day16)
        Me.pnlWeek3.Controls.Add(Me.day15)
        Me.pnlWeek3.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWeek3.Location = New System.Drawing.Point(0, 186)
        Me.pnlWeek3.Name = "pnlWeek3"
        Me.pnlWeek3.Size = New System.Drawing.Size(736, 93)
        Me.pnlWeek3.TabIndex = 2
        '
        'day21
        '
        Me.day21.Dock = System.Windows.Forms.DockStyle.Left
        Me.day21.HasAlarms = True
        Me.day21.HasHistoricalEvents = False
        Me.day21.HasIrrigationEvents = True
        Me.day21.HasNonWaterWindows = True
        Me.day21.HasNotes = True
        Me.day21.IndexNumber = 20
        Me.day21.IrrigationForDay = CType(resources.GetObject("day21.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day21.Location = New System.Drawing.Point(630, 0)
        Me.day21.Name = "day21"
        Me.day21.Size = New System.Drawing.Size(105, 93)
        Me.day21.TabIndex = 6
        '
        'day20
        '
        Me.day20.Dock = System.Windows.Forms.DockStyle.Left
        Me.day20.HasAlarms = False
        Me.day20.HasHistoricalEvents = False
        Me.day20.HasIrrigationEvents = False
        Me.day20.HasNonWaterWindows = False
        Me.day20.HasNotes = False
        Me.day20.IndexNumber = 19
        Me.day20.IrrigationForDay = CType(resources.GetObject("day20.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day20.Location = New System.Drawing.Point(525, 0)
        Me.day20.Name = "day20"
        Me.day20.Size = New System.Drawing.Size(105, 93)
        Me.day20.TabIndex = 5
        '
        'day19
        '
        Me.day19.Dock = System.Windows.Forms.DockStyle.Left
        Me.day19.HasAlarms = False
        Me.day19.HasHistoricalEvents = False
        Me.day19.HasIrrigationEvents = False
        Me.day19.HasNonWaterWindows = False
        Me.day19.HasNotes = False
        Me.day19.IndexNumber = 18
        Me.day19.IrrigationForDay = CType(resources.GetObject("day19.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day19.Location = New System.Drawing.Point(420, 0)
        Me.day19.Name = "day19"
        Me.day19.Size = New System.Drawing.Size(105, 93)
        Me.day19.TabIndex = 4
        '
        'day18
        '
        Me.day18.Dock = System.Windows.Forms.DockStyle.Left
        Me.day18.HasAlarms = False
        Me.day18.HasHistoricalEvents = False
        Me.day18.HasIrrigationEvents = False
        Me.day18.HasNonWaterWindows = False
        Me.day18.HasNotes = False
        Me.day18.IndexNumber = 17
        Me.day18.IrrigationForDay = CType(resources.GetObject("day18.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day18.Location = New System.Drawing.Point(315, 0)
        Me.day18.Name = "day18"
        Me.day18.Size = New System.Drawing.Size(105, 93)
        Me.day18.TabIndex = 3
        '
        'day17
        '
        Me.day17.Dock = System.Windows.Forms.DockStyle.Left
        Me.day17.HasAlarms = False
        Me.day17.HasHistoricalEvents = False
        Me.day17.HasIrrigationEvents = False
        Me.day17.HasNonWaterWindows = False
        Me.day17.HasNotes = False
        Me.day17.IndexNumber = 16
        Me.day17.IrrigationForDay = CType(resources.GetObject("day17.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day17.Location = New System.Drawing.Point(210, 0)
        Me.day17.Name = "day17"
        Me.day17.Size = New System.Drawing.Size(105, 93)
        Me.day17.TabIndex = 2
        '
        'day16
        '
        Me.day16.Dock = System.Windows.Forms.DockStyle.Left
        Me.day16.HasAlarms = False
        Me.day16.HasHistoricalEvents = False
        Me.day16.HasIrrigationEvents = False
        Me.day16.HasNonWaterWindows = False
        Me.day16.HasNotes = False
        Me.day16.IndexNumber = 15
        Me.day16.IrrigationForDay = CType(resources.GetObject("day16.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day16.Location = New System.Drawing.Point(105, 0)
        Me.day16.Name = "day16"
        Me.day16.Size = New System.Drawing.Size(105, 93)
        Me.day16.TabIndex = 1
        '
        'day15
        '
        Me.day15.Dock = System.Windows.Forms.DockStyle.Left
        Me.day15.HasAlarms = False
        Me.day15.HasHistoricalEvents = False
        Me.day15.HasIrrigationEvents = False
        Me.day15.HasNonWaterWindows = False
        Me.day15.HasNotes = False
        Me.day15.IndexNumber = 14
        Me.day15.IrrigationForDay = CType(resources.GetObject("day15.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day15.Location = New System.Drawing.Point(0, 0)
        Me.day15.Name = "day15"
        Me.day15.Size = New System.Drawing.Size(105, 93)
        Me.day15.TabIndex = 0
        '
        'pnlWeek2
        '
        Me.pnlWeek2.Controls.Add(Me.day14)
        Me.pnlWeek2.Controls.Add(Me.day13)
        Me.pnlWeek2.Controls.Add(Me.day12)
        Me.pnlWeek2.Controls.Add(Me.day11)
        Me.pnlWeek2.Controls.Add(Me.day10)
        Me.pnlWeek2.Controls.Add(Me.day9)
        Me.pnlWeek2.Controls.Add(Me.day8)
        Me.pnlWeek2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWeek2.Location = New System.Drawing.Point(0, 93)
        Me.pnlWeek2.Name = "pnlWeek2"
        Me.pnlWeek2.Size = New System.Drawing.Size(736, 93)
        Me.pnlWeek2.TabIndex = 1
        '
        'day14
        '
        Me.day14.Dock = System.Windows.Forms.DockStyle.Left
        Me.day14.HasAlarms = True
        Me.day14.HasHistoricalEvents = False
        Me.day14.HasIrrigationEvents = True
        Me.day14.HasNonWaterWindows = True
        Me.day14.HasNotes = True
        Me.day14.IndexNumber = 13
        Me.day14.IrrigationForDay = CType(resources.GetObject("day14.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day14.Location = New System.Drawing.Point(630, 0)
        Me.day14.Name = "day14"
        Me.day14.Size = New System.Drawing.Size(105, 93)
        Me.day14.TabIndex = 6
        '
        'day13
        '
        Me.day13.Dock = System.Windows.Forms.DockStyle.Left
        Me.day13.HasAlarms = False
        Me.day13.HasHistoricalEvents = False
        Me.day13.HasIrrigationEvents = False
        Me.day13.HasNonWaterWindows = False
        Me.day13.HasNotes = False
        Me.day13.IndexNumber = 12
        Me.day13.IrrigationForDay = CType(resources.GetObject("day13.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day13.Location = New System.Drawing.Point(525, 0)
        Me.day13.Name = "day13"
        Me.day13.Size = New System.Drawing.Size(105, 93)
        Me.day13.TabIndex = 5
        '
        'day12
        '
        Me.day12.Dock = System.Windows.Forms.DockStyle.Left
        Me.day12.HasAlarms = False
        Me.day12.HasHistoricalEvents = False
        Me.day12.HasIrrigationEvents = False
        Me.day12.HasNonWaterWindows = False
        Me.day12.HasNotes = False
        Me.day12.IndexNumber = 11
        Me.day12.IrrigationForDay = CType(resources.GetObject("day12.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day12.Location = New System.Drawing.Point(420, 0)
        Me.day12.Name = "day12"
        Me.day12.Size = New System.Drawing.Size(105, 93)
        Me.day12.TabIndex = 4
        '
        'day11
        '
        Me.day11.Dock = System.Windows.Forms.DockStyle.Left
        Me.day11.HasAlarms = False
        Me.day11.HasHistoricalEvents = False
        Me.day11.HasIrrigationEvents = False
        Me.day11.HasNonWaterWindows = False
        Me.day11.HasNotes = False
        Me.day11.IndexNumber = 10
        Me.day11.IrrigationForDay = CType(resources.GetObject("day11.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day11.Location = New System.Drawing.Point(315, 0)
        Me.day11.Name = "day11"
        Me.day11.Size = New System.Drawing.Size(105, 93)
        Me.day11.TabIndex = 3
        '
        'day10
        '
        Me.day10.Dock = System.Windows.Forms.DockStyle.Left
        Me.day10.HasAlarms = False
        Me.day10.HasHistoricalEvents = False
        Me.day10.HasIrrigationEvents = False
        Me.day10.HasNonWaterWindows = False
        Me.day10.HasNotes = False
        Me.day10.IndexNumber = 9
        Me.day10.IrrigationForDay = CType(resources.GetObject("day10.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day10.Location = New System.Drawing.Point(210, 0)
        Me.day10.Name = "day10"
        Me.day10.Size = New System.Drawing.Size(105, 93)
        Me.day10.TabIndex = 2
        '
        'day9
        '
        Me.day9.Dock = System.Windows.Forms.DockStyle.Left
        Me.day9.HasAlarms = False
        Me.day9.HasHistoricalEvents = False
        Me.day9.HasIrrigationEvents = False
        Me.day9.HasNonWaterWindows = False
        Me.day9.HasNotes = False
        Me.day9.IndexNumber = 8
        Me.day9.IrrigationForDay = CType(resources.GetObject("day9.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day9.Location = New System.Drawing.Point(105, 0)
        Me.day9.Name = "day9"
        Me.day9.Size = New System.Drawing.Size(105, 93)
        Me.day9.TabIndex = 1
        '
        'day8
        '
        Me.day8.Dock = System.Windows.Forms.DockStyle.Left
        Me.day8.HasAlarms = False
        Me.day8.HasHistoricalEvents = False
        Me.day8.HasIrrigationEvents = False
        Me.day8.HasNonWaterWindows = False
        Me.day8.HasNotes = False
        Me.day8.IndexNumber = 7
        Me.day8.IrrigationForDay = CType(resources.GetObject("day8.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day8.Location = New System.Drawing.Point(0, 0)
        Me.day8.Name = "day8"
        Me.day8.Size = New System.Drawing.Size(105, 93)
        Me.day8.TabIndex = 0
        '
        'pnlWeek1
        '
        Me.pnlWeek1.Controls.Add(Me.day7)
        Me.pnlWeek1.Controls.Add(Me.day6)
        Me.pnlWeek1.Controls.Add(Me.day5)
        Me.pnlWeek1.Controls.Add(Me.day4)
        Me.pnlWeek1.Controls.Add(Me.day3)
        Me.pnlWeek1.Controls.Add(Me.day2)
        Me.pnlWeek1.Controls.Add(Me.day1)
        Me.pnlWeek1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWeek1.Location = New System.Drawing.Point(0, 0)
        Me.pnlWeek1.Name = "pnlWeek1"
        Me.pnlWeek1.Size = New System.Drawing.Size(736, 93)
        Me.pnlWeek1.TabIndex = 0
        '
        'day7
        '
        Me.day7.Dock = System.Windows.Forms.DockStyle.Left
        Me.day7.HasAlarms = True
        Me.day7.HasHistoricalEvents = False
        Me.day7.HasIrrigationEvents = True
        Me.day7.HasNonWaterWindows = True
        Me.day7.HasNotes = True
        Me.day7.IndexNumber = 6
        Me.day7.IrrigationForDay = CType(resources.GetObject("day7.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day7.Location = New System.Drawing.Point(630, 0)
        Me.day7.Name = "day7"
        Me.day7.Size = New System.Drawing.Size(105, 93)
        Me.day7.TabIndex = 6
        '
        'day6
        '
        Me.day6.Dock = System.Windows.Forms.DockStyle.Left
        Me.day6.HasAlarms = False
        Me.day6.HasHistoricalEvents = False
        Me.day6.HasIrrigationEvents = False
        Me.day6.HasNonWaterWindows = False
        Me.day6.HasNotes = False
        Me.day6.IndexNumber = 5
        Me.day6.IrrigationForDay = CType(resources.GetObject("day6.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day6.Location = New System.Drawing.Point(525, 0)
        Me.day6.Name = "day6"
        Me.day6.Size = New System.Drawing.Size(105, 93)
        Me.day6.TabIndex = 5
        '
        'day5
        '
        Me.day5.Dock = System.Windows.Forms.DockStyle.Left
        Me.day5.HasAlarms = False
        Me.day5.HasHistoricalEvents = False
        Me.day5.HasIrrigationEvents = False
        Me.day5.HasNonWaterWindows = False
        Me.day5.HasNotes = False
        Me.day5.IndexNumber = 4
        Me.day5.IrrigationForDay = CType(resources.GetObject("day5.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day5.Location = New System.Drawing.Point(420, 0)
        Me.day5.Name = "day5"
        Me.day5.Size = New System.Drawing.Size(105, 93)
        Me.day5.TabIndex = 4
        '
        'day4
        '
        Me.day4.Dock = System.Windows.Forms.DockStyle.Left
        Me.day4.HasAlarms = False
        Me.day4.HasHistoricalEvents = False
        Me.day4.HasIrrigationEvents = False
        Me.day4.HasNonWaterWindows = False
        Me.day4.HasNotes = False
        Me.day4.IndexNumber = 3
        Me.day4.IrrigationForDay = CType(resources.GetObject("day4.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day4.Location = New System.Drawing.Point(315, 0)
        Me.day4.Name = "day4"
        Me.day4.Size = New System.Drawing.Size(105, 93)
        Me.day4.TabIndex = 3
        '
        'day3
        '
        Me.day3.Dock = System.Windows.Forms.DockStyle.Left
        Me.day3.HasAlarms = False
        Me.day3.HasHistoricalEvents = False
        Me.day3.HasIrrigationEvents = False
        Me.day3.HasNonWaterWindows = False
        Me.day3.HasNotes = False
        Me.day3.IndexNumber = 2
        Me.day3.IrrigationForDay = CType(resources.GetObject("day3.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day3.Location = New System.Drawing.Point(210, 0)
        Me.day3.Name = "day3"
        Me.day3.Size = New System.Drawing.Size(105, 93)
        Me.day3.TabIndex = 2
        '
        'day2
        '
        Me.day2.Dock = System.Windows.Forms.DockStyle.Left
        Me.day2.HasAlarms = False
        Me.day2.HasHistoricalEvents = False
        Me.day2.HasIrrigationEvents = False
        Me.day2.HasNonWaterWindows = False
        Me.day2.HasNotes = False
        Me.day2.IndexNumber = 1
        Me.day2.IrrigationForDay = CType(resources.GetObject("day2.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day2.Location = New System.Drawing.Point(105, 0)
        Me.day2.Name = "day2"
        Me.day2.Size = New System.Drawing.Size(105, 93)
        Me.day2.TabIndex = 1
        '
        'day1
        '
        Me.day1.Dock = System.Windows.Forms.DockStyle.Left
        Me.day1.HasAlarms = False
        Me.day1.HasHistoricalEvents = False
        Me.day1.HasIrrigationEvents = False
        Me.day1.HasNonWaterWindows = False
        Me.day1.HasNotes = False
        Me.day1.IndexNumber = 0
        Me.day1.IrrigationForDay = CType(resources.GetObject("day1.IrrigationForDay"), ControllerEmulation.StartTimeProgramBands)
        Me.day1.Location = New System.Drawing.Point(0, 0)
        Me.day1.Name = "day1"
        Me.day1.Size = New System.Drawing.Size(105, 93)
        Me.day1.TabIndex = 0
        '
        'pnlWeCanAlwaysUseAMainPanel
        '
        Me.pnlWeCanAlwaysUseAMainPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWeCanAlwaysUseAMainPanel.Controls.Add(Me.pnlReport)
        Me.pnlWeCanAlwaysUseAMainPanel.Controls.Add(Me.pnlCalendar)
        Me.pnlWeCanAlwaysUseAMainPanel.Controls.Add(Me.pnlLeft)
        Me.pnlWeCanAlwaysUseAMainPanel.Location = New System.Drawing.Point(0, 36)
        Me.pnlWeCanAlwaysUseAMainPanel.Name = "pnlWeCanAlwaysUseAMainPanel"
        Me.pnlWeCanAlwaysUseAMainPanel.Size = New System.Drawing.Size(941, 596)
        Me.pnlWeCanAlwaysUseAMainPanel.TabIndex = 0
        '
        'pnlReport
        '
        Me.pnlReport.Controls.Add(Me.lvwReport)
        Me.pnlReport.Location = New System.Drawing.Point(208, 424)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(728, 88)
        Me.pnlReport.TabIndex = 10
        '
        'lvwReport
        '
        Me.lvwReport.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chSite, Me.chController, Me.chStation, Me.chStartdate, Me.chStarttime, Me.chEndtime, Me.chRuntime, Me.chDescription, Me.chModeID, Me.chTotalflow})
        Me.lvwReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwReport.FullRowSelect = True
        Me.lvwReport.GridLines = True
        Me.lvwReport.Location = New System.Drawing.Point(0, 0)
        Me.lvwReport.Name = "lvwReport"
        Me.lvwReport.Size = New System.Drawing.Size(728, 88)
        Me.lvwReport.SmallImageList = Me.ImageList1
        Me.lvwReport.TabIndex = 0
        Me.lvwReport.UseCompatibleStateImageBehavior = False
        Me.lvwReport.View = System.Windows.Forms.View.Details
        '
        'chSite
        '
        Me.chSite.Text = "CTLL_SITE_271"
        Me.chSite.Width = 120
        '
        'chController
        '
        Me.chController.Text = "CTLL_CONTROL_272"
        Me.chController.Width = 110
        '
        'chStation
        '
        Me.chStation.Text = "FRMA_STATION_871"
        Me.chStation.Width = 110
        '
        'chStartdate
        '
        Me.chStartdate.Text = "CTLA_STARTDA_1246"
        Me.chStartdate.Width = 90
        '
        'chStarttime
        '
        Me.chStarttime.Text = "FORM_STARTTI_62"
        Me.chStarttime.Width = 90
        '
        'chEndtime
        '
        Me.chEndtime.Text = "CTLO_ENDTIME_1559"
        Me.chEndtime.Width = 90
        '
        'chRuntime
        '
        Me.chRuntime.Text = "CTLO_RUNTIME_1560"
        Me.chRuntime.Width = 110
        '
        'chDescription
        '
        Me.chDescription.Text = "CTCO_DESCRIP_241"
        Me.chDescription.Width = 140
        '
        'chModeID
        '
        Me.chModeID.Text = "FORM_MODE_94"
        Me.chModeID.Width = 70
        '
        'chTotalflow
        '
        Me.chTotalflow.Text = "CTLO_ESTFLOW_1561"
        Me.chTotalflow.Width = 70
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        '
        'pnlCalendar
        '
        Me.pnlCalendar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCalendar.Controls.Add(Me.Panel1)
        Me.pnlCalendar.Controls.Add(Me.pnlweek6)
        Me.pnlCalendar.Controls.Add(Me.pnlWeek5)
        Me.pnlCalendar.Controls.Add(Me.pnlWeek4)
        Me.pnlCalendar.Controls.Add(Me.pnlWeek3)
        Me.pnlCalendar.Controls.Add(Me.pnlWeek2)
        Me.pnlCalendar.Controls.Add(Me.pnlWeek1)
        Me.pnlCalendar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCalendar.Location = New System.Drawing.Point(203, 0)
        Me.pnlCalendar.Name = "pnlCalendar"
        Me.pnlCalendar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.pnlCalendar.Size = New System.Drawing.Size(738, 596)
        Me.pnlCalendar.TabIndex = 9
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 557)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(736, 34)
        Me.Panel1.TabIndex = 6
        Me.Panel1.Visible = False
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLeft.Controls.Add(Me.btnPrint)
        Me.pnlLeft.Controls.Add(Me.tvwOverview)
        Me.pnlLeft.Controls.Add(Me.btnHideAll)
        Me.pnlLeft.Controls.Add(Me.btnViewAll)
        Me.pnlLeft.Controls.Add(Me.btnUpdateOverview)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(203, 596)
        Me.pnlLeft.TabIndex = 7
        '
        'btnPrint
        '
        Me.btnPrint.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnPrint.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnPrint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrint.Location = New System.Drawing.Point(1, 68)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(196, 32)
        Me.btnPrint.TabIndex = 4
        Me.btnPrint.Text = "CTLL_PRINT_264"
        '
        'tvwOverview
        '
        Me.tvwOverview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvwOverview.CheckBoxes = True
        Me.tvwOverview.HideSelection = False
        Me.tvwOverview.Location = New System.Drawing.Point(1, 106)
        Me.tvwOverview.Name = "tvwOverview"
        Me.tvwOverview.Size = New System.Drawing.Size(196, 486)
        Me.tvwOverview.TabIndex = 3
        '
        'btnHideAll
        '
        Me.btnHideAll.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnHideAll.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnHideAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnHideAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideAll.Location = New System.Drawing.Point(3, 3)
        Me.btnHideAll.Name = "btnHideAll"
        Me.btnHideAll.Size = New System.Drawing.Size(98, 32)
        Me.btnHideAll.TabIndex = 0
        Me.btnHideAll.Text = "CTLA_HIDEALL_1207"
        '
        'btnViewAll
        '
        Me.btnViewAll.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnViewAll.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnViewAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnViewAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnViewAll.Location = New System.Drawing.Point(101, 3)
        Me.btnViewAll.Name = "btnViewAll"
        Me.btnViewAll.Size = New System.Drawing.Size(98, 32)
        Me.btnViewAll.TabIndex = 1
        Me.btnViewAll.Text = "CTLA_VIEWALL_1208"
        '
        'btnUpdateOverview
        '
        Me.btnUpdateOverview.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnUpdateOverview.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnUpdateOverview.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnUpdateOverview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdateOverview.Location = New System.Drawing.Point(1, 36)
        Me.btnUpdateOverview.Name = "btnUpdateOverview"
        Me.btnUpdateOverview.Size = New System.Drawing.Size(196, 32)
        Me.btnUpdateOverview.TabIndex = 2
        Me.btnUpdateOverview.Text = "CTLO_UPDATEO_1562"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top)
        Me.Panel2.Controls.Add(Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom)
        Me.Panel2.Controls.Add(Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left)
        Me.Panel2.Controls.Add(Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right)
        Me.Panel2.Location = New System.Drawing.Point(3, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(196, 30)
        Me.Panel2.TabIndex = 2
        '
        '_ctlOverviewCalendar_Toolbars_Dock_Area_Top
        '
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top.Name = "_ctlOverviewCalendar_Toolbars_Dock_Area_Top"
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(196, 74)
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me
        Me.UltraToolbarsManager1.ImageListSmall = Me.ImageList1
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {StateButtonTool12, StateButtonTool13, StateButtonTool2, StateButtonTool1})
        UltraToolbar1.Text = "UltraToolbar1"
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        Appearance1.Image = 1
        StateButtonTool10.SharedProps.AppearancesSmall.Appearance = Appearance1
        StateButtonTool10.SharedProps.Caption = "Alarms"
        Appearance2.Image = 0
        StateButtonTool11.SharedProps.AppearancesSmall.Appearance = Appearance2
        StateButtonTool11.SharedProps.Caption = "Irrigation"
        Appearance3.Image = 2
        StateButtonTool3.SharedProps.AppearancesSmall.Appearance = Appearance3
        StateButtonTool3.SharedProps.Caption = "Non Water Windows"
        Appearance4.Image = 3
        StateButtonTool4.SharedProps.AppearancesSmall.Appearance = Appearance4
        StateButtonTool4.SharedProps.Caption = "Notes"
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {StateButtonTool10, StateButtonTool11, StateButtonTool3, StateButtonTool4})
        '
        '_ctlOverviewCalendar_Toolbars_Dock_Area_Bottom
        '
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 30)
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom.Name = "_ctlOverviewCalendar_Toolbars_Dock_Area_Bottom"
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(196, 0)
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_ctlOverviewCalendar_Toolbars_Dock_Area_Left
        '
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left.Name = "_ctlOverviewCalendar_Toolbars_Dock_Area_Left"
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 30)
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_ctlOverviewCalendar_Toolbars_Dock_Area_Right
        '
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(196, 0)
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right.Name = "_ctlOverviewCalendar_Toolbars_Dock_Area_Right"
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 30)
        Me._ctlOverviewCalendar_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'ctlOverviewCalendar_Fill_Panel
        '
        Me.ctlOverviewCalendar_Fill_Panel.Controls.Add(Me.Panel2)
        Me.ctlOverviewCalendar_Fill_Panel.Controls.Add(Me.pnlTop)
        Me.ctlOverviewCalendar_Fill_Panel.Controls.Add(Me.pnlWeCanAlwaysUseAMainPanel)
        Me.ctlOverviewCalendar_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlOverviewCalendar_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlOverviewCalendar_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.ctlOverviewCalendar_Fill_Panel.Name = "ctlOverviewCalendar_Fill_Panel"
        Me.ctlOverviewCalendar_Fill_Panel.Size = New System.Drawing.Size(943, 632)
        Me.ctlOverviewCalendar_Fill_Panel.TabIndex = 0
        '
        'ctlOverviewCalendar
        '
        Me.Controls.Add(Me.ctlOverviewCalendar_Fill_Panel)
        Me.Name = "ctlOverviewCalendar"
        Me.Size = New System.Drawing.Size(943, 632)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlDates.ResumeLayout(False)
        Me.pnlNav.ResumeLayout(False)
        Me.pnlweek6.ResumeLayout(False)
        Me.pnlWeek5.ResumeLayout(False)
        Me.pnlWeek4.ResumeLayout(False)
        Me.pnlWeek3.ResumeLayout(False)
        Me.pnlWeek2.ResumeLayout(False)
        Me.pnlWeek1.ResumeLayout(False)
        Me.pnlWeCanAlwaysUseAMainPanel.ResumeLayout(False)
        Me.pnlReport.ResumeLayout(False)
        Me.pnlCalendar.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctlOverviewCalendar_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
