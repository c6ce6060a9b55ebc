Partial Class ctlACCFlowSummaryReport
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlACCFlowSummaryReport))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim PaintElement1 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim ChartArea1 As Infragistics.UltraChart.Resources.Appearance.ChartArea = New Infragistics.UltraChart.Resources.Appearance.ChartArea
        Dim AxisItem1 As Infragistics.UltraChart.Resources.Appearance.AxisItem = New Infragistics.UltraChart.Resources.Appearance.AxisItem
        Dim AxisItem2 As Infragistics.UltraChart.Resources.Appearance.AxisItem = New Infragistics.UltraChart.Resources.Appearance.AxisItem
        Dim PaintElement2 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim PaintElement3 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim PaintElement4 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim ChartArea2 As Infragistics.UltraChart.Resources.Appearance.ChartArea = New Infragistics.UltraChart.Resources.Appearance.ChartArea
        Dim AxisItem3 As Infragistics.UltraChart.Resources.Appearance.AxisItem = New Infragistics.UltraChart.Resources.Appearance.AxisItem
        Dim AxisItem4 As Infragistics.UltraChart.Resources.Appearance.AxisItem = New Infragistics.UltraChart.Resources.Appearance.AxisItem
        Dim PaintElement5 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim PaintElement6 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Me.pnlLeft = New RenvaVio.UltraGroupBoxCustom
        Me.tvwSystem = New System.Windows.Forms.TreeView
        Me.CtlCommReportMonthView1 = New GenericCommManager.ctlCommReportMonthView
        Me.btnToday = New System.Windows.Forms.Button
        Me.pnlOptions = New RenvaVio.UltraGroupBoxCustom
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.grpBoxReport = New RenvaVio.UltraGroupBoxCustom
        Me.cboViewType = New System.Windows.Forms.ComboBox
        Me.lblViewType = New System.Windows.Forms.Label
        Me.cboReportType = New System.Windows.Forms.ComboBox
        Me.lblReportType = New System.Windows.Forms.Label
        Me.dtpSingleDay = New System.Windows.Forms.DateTimePicker
        Me.lblEnd = New System.Windows.Forms.Label
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker
        Me.lblStart = New System.Windows.Forms.Label
        Me.dtpStart = New System.Windows.Forms.DateTimePicker
        Me.optReportRange = New System.Windows.Forms.RadioButton
        Me.optReportSingleDay = New System.Windows.Forms.RadioButton
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnHideAll = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnViewAll = New System.Windows.Forms.Button
        Me.chkCardView = New System.Windows.Forms.CheckBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlRetrieveFlow = New RenvaVio.UltraGroupBoxCustom
        Me.grpBoxGetCurrent = New RenvaVio.ctlFlickerFreePanel
        Me.GroupBox1 = New RenvaVio.ctlFlickerFreePanel
        Me.udNumberOfDays = New System.Windows.Forms.NumericUpDown
        Me.btnRetrieveFlowDetailData = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnDetailFlowPoints = New System.Windows.Forms.Button
        Me.optDetailFlowNumDays = New System.Windows.Forms.RadioButton
        Me.optDetailFlowRetrieveSingleDay = New System.Windows.Forms.RadioButton
        Me.btnRetrieveFlow = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblFlowUnitsValue = New System.Windows.Forms.Label
        Me.lblFlowUnits = New System.Windows.Forms.Label
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.chkSSG = New System.Windows.Forms.CheckBox
        Me.chkStation = New System.Windows.Forms.CheckBox
        Me.chkProgram = New System.Windows.Forms.CheckBox
        Me.chkController = New System.Windows.Forms.CheckBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.gridACCFlowTotals = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.ultraChartFlowTotals = New Infragistics.Win.UltraWinChart.UltraChart
        Me.CtlUltraReportPrinter1 = New GenericCommManager.ctlUltraReportPrinter
        Me.ultraChartDetailFlow = New Infragistics.Win.UltraWinChart.UltraChart
        Me.CtlNoDataToDisplay1 = New RenvaVio.ctlNoDataToDisplay
        Me.pnlLeft.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.grpBoxReport.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlRetrieveFlow.SuspendLayout()
        Me.grpBoxGetCurrent.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.udNumberOfDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.gridACCFlowTotals, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ultraChartFlowTotals, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ultraChartDetailFlow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLeft.Controls.Add(Me.tvwSystem)
        Me.pnlLeft.Controls.Add(Me.CtlCommReportMonthView1)
        Me.pnlLeft.Controls.Add(Me.btnToday)
        Me.pnlLeft.Controls.Add(Me.pnlOptions)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(1, 1)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlLeft.Size = New System.Drawing.Size(221, 581)
        Me.pnlLeft.TabIndex = 8
        '
        'tvwSystem
        '
        Me.tvwSystem.CheckBoxes = True
        Me.tvwSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwSystem.HideSelection = False
        Me.tvwSystem.Location = New System.Drawing.Point(1, 219)
        Me.tvwSystem.Name = "tvwSystem"
        Me.tvwSystem.Size = New System.Drawing.Size(219, 167)
        Me.tvwSystem.TabIndex = 23
        '
        'CtlCommReportMonthView1
        '
        Me.CtlCommReportMonthView1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlCommReportMonthView1.Location = New System.Drawing.Point(1, 386)
        Me.CtlCommReportMonthView1.Name = "CtlCommReportMonthView1"
        Me.CtlCommReportMonthView1.Size = New System.Drawing.Size(219, 171)
        Me.CtlCommReportMonthView1.TabIndex = 22
        '
        'btnToday
        '
        Me.btnToday.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnToday.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnToday.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSlateGray
        Me.btnToday.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightBlue
        Me.btnToday.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToday.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnToday.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnToday.Location = New System.Drawing.Point(1, 557)
        Me.btnToday.Name = "btnToday"
        Me.btnToday.Size = New System.Drawing.Size(219, 23)
        Me.btnToday.TabIndex = 21
        Me.btnToday.Text = "Goto Today"
        Me.btnToday.UseVisualStyleBackColor = True
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.btnUpdate)
        Me.pnlOptions.Controls.Add(Me.grpBoxReport)
        Me.pnlOptions.Controls.Add(Me.SplitContainer1)
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOptions.Location = New System.Drawing.Point(1, 1)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(219, 218)
        Me.pnlOptions.TabIndex = 5
        '
        'btnUpdate
        '
        Me.btnUpdate.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnUpdate.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnUpdate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSlateGray
        Me.btnUpdate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Gainsboro
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdate.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnUpdate.Location = New System.Drawing.Point(0, 54)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(219, 24)
        Me.btnUpdate.TabIndex = 25
        Me.btnUpdate.Text = "Update Report"
        '
        'grpBoxReport
        '
        Me.grpBoxReport.Controls.Add(Me.cboViewType)
        Me.grpBoxReport.Controls.Add(Me.lblViewType)
        Me.grpBoxReport.Controls.Add(Me.cboReportType)
        Me.grpBoxReport.Controls.Add(Me.lblReportType)
        Me.grpBoxReport.Controls.Add(Me.dtpSingleDay)
        Me.grpBoxReport.Controls.Add(Me.lblEnd)
        Me.grpBoxReport.Controls.Add(Me.dtpEnd)
        Me.grpBoxReport.Controls.Add(Me.lblStart)
        Me.grpBoxReport.Controls.Add(Me.dtpStart)
        Me.grpBoxReport.Controls.Add(Me.optReportRange)
        Me.grpBoxReport.Controls.Add(Me.optReportSingleDay)
        Me.grpBoxReport.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpBoxReport.Location = New System.Drawing.Point(0, 48)
        Me.grpBoxReport.Name = "grpBoxReport"
        Me.grpBoxReport.Size = New System.Drawing.Size(219, 170)
        Me.grpBoxReport.TabIndex = 24
        Me.grpBoxReport.TabStop = False
        '
        'cboViewType
        '
        Me.cboViewType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboViewType.FormattingEnabled = True
        Me.cboViewType.Location = New System.Drawing.Point(93, 146)
        Me.cboViewType.Name = "cboViewType"
        Me.cboViewType.Size = New System.Drawing.Size(121, 21)
        Me.cboViewType.TabIndex = 23
        '
        'lblViewType
        '
        Me.lblViewType.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblViewType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblViewType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViewType.Location = New System.Drawing.Point(3, 146)
        Me.lblViewType.Name = "lblViewType"
        Me.lblViewType.Size = New System.Drawing.Size(90, 22)
        Me.lblViewType.TabIndex = 22
        Me.lblViewType.Text = "View Type:"
        Me.lblViewType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboReportType
        '
        Me.cboReportType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboReportType.FormattingEnabled = True
        Me.cboReportType.Location = New System.Drawing.Point(118, 33)
        Me.cboReportType.Name = "cboReportType"
        Me.cboReportType.Size = New System.Drawing.Size(96, 21)
        Me.cboReportType.TabIndex = 21
        '
        'lblReportType
        '
        Me.lblReportType.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblReportType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblReportType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportType.Location = New System.Drawing.Point(3, 33)
        Me.lblReportType.Name = "lblReportType"
        Me.lblReportType.Size = New System.Drawing.Size(115, 22)
        Me.lblReportType.TabIndex = 20
        Me.lblReportType.Text = "Report Type:"
        Me.lblReportType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpSingleDay
        '
        Me.dtpSingleDay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpSingleDay.CustomFormat = "M/dd/yy"
        Me.dtpSingleDay.Enabled = False
        Me.dtpSingleDay.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSingleDay.Location = New System.Drawing.Point(118, 60)
        Me.dtpSingleDay.Name = "dtpSingleDay"
        Me.dtpSingleDay.Size = New System.Drawing.Size(96, 20)
        Me.dtpSingleDay.TabIndex = 19
        '
        'lblEnd
        '
        Me.lblEnd.Enabled = False
        Me.lblEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnd.Location = New System.Drawing.Point(11, 121)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.Size = New System.Drawing.Size(101, 13)
        Me.lblEnd.TabIndex = 18
        Me.lblEnd.Text = "End:"
        Me.lblEnd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpEnd
        '
        Me.dtpEnd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpEnd.CustomFormat = "M/dd/yy"
        Me.dtpEnd.Enabled = False
        Me.dtpEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEnd.Location = New System.Drawing.Point(118, 121)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(96, 20)
        Me.dtpEnd.TabIndex = 17
        '
        'lblStart
        '
        Me.lblStart.Enabled = False
        Me.lblStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStart.Location = New System.Drawing.Point(8, 102)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(104, 13)
        Me.lblStart.TabIndex = 16
        Me.lblStart.Text = "Start:"
        Me.lblStart.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpStart
        '
        Me.dtpStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpStart.CustomFormat = "M/dd/yy"
        Me.dtpStart.Enabled = False
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStart.Location = New System.Drawing.Point(118, 98)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(96, 20)
        Me.dtpStart.TabIndex = 15
        '
        'optReportRange
        '
        Me.optReportRange.AutoSize = True
        Me.optReportRange.Location = New System.Drawing.Point(8, 80)
        Me.optReportRange.Name = "optReportRange"
        Me.optReportRange.Size = New System.Drawing.Size(83, 17)
        Me.optReportRange.TabIndex = 7
        Me.optReportRange.Text = "Date Range"
        Me.optReportRange.UseVisualStyleBackColor = True
        '
        'optReportSingleDay
        '
        Me.optReportSingleDay.AutoSize = True
        Me.optReportSingleDay.Checked = True
        Me.optReportSingleDay.Location = New System.Drawing.Point(8, 62)
        Me.optReportSingleDay.Name = "optReportSingleDay"
        Me.optReportSingleDay.Size = New System.Drawing.Size(76, 17)
        Me.optReportSingleDay.TabIndex = 6
        Me.optReportSingleDay.TabStop = True
        Me.optReportSingleDay.Text = "Single Day"
        Me.optReportSingleDay.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnPrint)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnHideAll)
        Me.SplitContainer1.Panel1MinSize = 85
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnExport)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnViewAll)
        Me.SplitContainer1.Size = New System.Drawing.Size(219, 54)
        Me.SplitContainer1.SplitterDistance = 100
        Me.SplitContainer1.TabIndex = 23
        '
        'btnPrint
        '
        Me.btnPrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPrint.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnPrint.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSlateGray
        Me.btnPrint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightBlue
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrint.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnPrint.Location = New System.Drawing.Point(0, 24)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(100, 24)
        Me.btnPrint.TabIndex = 9
        Me.btnPrint.Text = "Print"
        '
        'btnHideAll
        '
        Me.btnHideAll.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnHideAll.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnHideAll.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSlateGray
        Me.btnHideAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightBlue
        Me.btnHideAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnHideAll.Location = New System.Drawing.Point(0, 0)
        Me.btnHideAll.Name = "btnHideAll"
        Me.btnHideAll.Size = New System.Drawing.Size(100, 24)
        Me.btnHideAll.TabIndex = 7
        Me.btnHideAll.Text = "Hide All"
        '
        'btnExport
        '
        Me.btnExport.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnExport.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnExport.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSlateGray
        Me.btnExport.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightBlue
        Me.btnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExport.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnExport.Location = New System.Drawing.Point(0, 24)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(115, 24)
        Me.btnExport.TabIndex = 10
        Me.btnExport.Text = "Export"
        '
        'btnViewAll
        '
        Me.btnViewAll.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnViewAll.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnViewAll.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSlateGray
        Me.btnViewAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightBlue
        Me.btnViewAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnViewAll.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnViewAll.Location = New System.Drawing.Point(0, 0)
        Me.btnViewAll.Name = "btnViewAll"
        Me.btnViewAll.Size = New System.Drawing.Size(115, 24)
        Me.btnViewAll.TabIndex = 6
        Me.btnViewAll.Text = "View All"
        '
        'chkCardView
        '
        Me.chkCardView.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCardView.AutoSize = True
        Me.chkCardView.BackColor = System.Drawing.SystemColors.Control
        Me.chkCardView.Enabled = False
        Me.chkCardView.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkCardView.FlatAppearance.CheckedBackColor = System.Drawing.Color.LightSlateGray
        Me.chkCardView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCardView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCardView.ForeColor = System.Drawing.Color.MidnightBlue
        Me.chkCardView.Location = New System.Drawing.Point(492, 10)
        Me.chkCardView.Name = "chkCardView"
        Me.chkCardView.Size = New System.Drawing.Size(80, 17)
        Me.chkCardView.TabIndex = 24
        Me.chkCardView.Text = "Card View"
        Me.chkCardView.UseVisualStyleBackColor = False
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Location = New System.Drawing.Point(222, 1)
        Me.Splitter1.MinSize = 150
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 581)
        Me.Splitter1.TabIndex = 9
        Me.Splitter1.TabStop = False
        '
        'pnlRetrieveFlow
        '
        Me.pnlRetrieveFlow.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.None
        Me.pnlRetrieveFlow.Controls.Add(Me.grpBoxGetCurrent)
        Me.pnlRetrieveFlow.Controls.Add(Me.Panel1)
        Me.pnlRetrieveFlow.Controls.Add(Me.Panel2)
        Me.pnlRetrieveFlow.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlRetrieveFlow.Location = New System.Drawing.Point(227, 476)
        Me.pnlRetrieveFlow.Name = "pnlRetrieveFlow"
        Me.pnlRetrieveFlow.Size = New System.Drawing.Size(747, 106)
        Me.pnlRetrieveFlow.TabIndex = 12
        '
        'grpBoxGetCurrent
        '
        Me.grpBoxGetCurrent.Controls.Add(Me.chkCardView)
        Me.grpBoxGetCurrent.Controls.Add(Me.GroupBox1)
        Me.grpBoxGetCurrent.Controls.Add(Me.btnRetrieveFlow)
        Me.grpBoxGetCurrent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpBoxGetCurrent.Location = New System.Drawing.Point(0, 0)
        Me.grpBoxGetCurrent.Name = "grpBoxGetCurrent"
        Me.grpBoxGetCurrent.Size = New System.Drawing.Size(745, 80)
        Me.grpBoxGetCurrent.TabIndex = 20
        Me.grpBoxGetCurrent.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.udNumberOfDays)
        Me.GroupBox1.Controls.Add(Me.btnRetrieveFlowDetailData)
        Me.GroupBox1.Controls.Add(Me.btnDetailFlowPoints)
        Me.GroupBox1.Controls.Add(Me.optDetailFlowNumDays)
        Me.GroupBox1.Controls.Add(Me.optDetailFlowRetrieveSingleDay)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(422, 66)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'udNumberOfDays
        '
        Me.udNumberOfDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.udNumberOfDays.Location = New System.Drawing.Point(356, 40)
        Me.udNumberOfDays.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.udNumberOfDays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udNumberOfDays.Name = "udNumberOfDays"
        Me.udNumberOfDays.Size = New System.Drawing.Size(48, 20)
        Me.udNumberOfDays.TabIndex = 14
        Me.udNumberOfDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udNumberOfDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnRetrieveFlowDetailData
        '
        Me.btnRetrieveFlowDetailData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRetrieveFlowDetailData.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnRetrieveFlowDetailData.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSlateGray
        Me.btnRetrieveFlowDetailData.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightBlue
        Me.btnRetrieveFlowDetailData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRetrieveFlowDetailData.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnRetrieveFlowDetailData.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRetrieveFlowDetailData.ImageIndex = 1
        Me.btnRetrieveFlowDetailData.ImageList = Me.ImageList1
        Me.btnRetrieveFlowDetailData.Location = New System.Drawing.Point(6, 21)
        Me.btnRetrieveFlowDetailData.Name = "btnRetrieveFlowDetailData"
        Me.btnRetrieveFlowDetailData.Size = New System.Drawing.Size(253, 29)
        Me.btnRetrieveFlowDetailData.TabIndex = 15
        Me.btnRetrieveFlowDetailData.Text = "     Get Detail Flow"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "FlowTotals.png")
        Me.ImageList1.Images.SetKeyName(1, "FlowDetailData.png")
        '
        'btnDetailFlowPoints
        '
        Me.btnDetailFlowPoints.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDetailFlowPoints.Location = New System.Drawing.Point(396, 34)
        Me.btnDetailFlowPoints.Name = "btnDetailFlowPoints"
        Me.btnDetailFlowPoints.Size = New System.Drawing.Size(25, 29)
        Me.btnDetailFlowPoints.TabIndex = 10
        Me.btnDetailFlowPoints.Text = "View Detail Flow Data"
        Me.btnDetailFlowPoints.Visible = False
        '
        'optDetailFlowNumDays
        '
        Me.optDetailFlowNumDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optDetailFlowNumDays.AutoSize = True
        Me.optDetailFlowNumDays.Location = New System.Drawing.Point(280, 43)
        Me.optDetailFlowNumDays.Name = "optDetailFlowNumDays"
        Me.optDetailFlowNumDays.Size = New System.Drawing.Size(49, 17)
        Me.optDetailFlowNumDays.TabIndex = 13
        Me.optDetailFlowNumDays.Text = "Days"
        Me.optDetailFlowNumDays.UseVisualStyleBackColor = True
        '
        'optDetailFlowRetrieveSingleDay
        '
        Me.optDetailFlowRetrieveSingleDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optDetailFlowRetrieveSingleDay.AutoSize = True
        Me.optDetailFlowRetrieveSingleDay.Checked = True
        Me.optDetailFlowRetrieveSingleDay.Location = New System.Drawing.Point(280, 14)
        Me.optDetailFlowRetrieveSingleDay.Name = "optDetailFlowRetrieveSingleDay"
        Me.optDetailFlowRetrieveSingleDay.Size = New System.Drawing.Size(76, 17)
        Me.optDetailFlowRetrieveSingleDay.TabIndex = 12
        Me.optDetailFlowRetrieveSingleDay.TabStop = True
        Me.optDetailFlowRetrieveSingleDay.Text = "Single Day"
        Me.optDetailFlowRetrieveSingleDay.UseVisualStyleBackColor = True
        '
        'btnRetrieveFlow
        '
        Me.btnRetrieveFlow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRetrieveFlow.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnRetrieveFlow.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSlateGray
        Me.btnRetrieveFlow.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightBlue
        Me.btnRetrieveFlow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRetrieveFlow.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnRetrieveFlow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRetrieveFlow.ImageIndex = 0
        Me.btnRetrieveFlow.ImageList = Me.ImageList1
        Me.btnRetrieveFlow.Location = New System.Drawing.Point(492, 31)
        Me.btnRetrieveFlow.Name = "btnRetrieveFlow"
        Me.btnRetrieveFlow.Size = New System.Drawing.Size(246, 29)
        Me.btnRetrieveFlow.TabIndex = 9
        Me.btnRetrieveFlow.Text = "     Get Flow Totals"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblFlowUnitsValue)
        Me.Panel1.Controls.Add(Me.lblFlowUnits)
        Me.Panel1.Controls.Add(Me.Splitter3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 80)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(745, 24)
        Me.Panel1.TabIndex = 12
        '
        'lblFlowUnitsValue
        '
        Me.lblFlowUnitsValue.BackColor = System.Drawing.Color.Honeydew
        Me.lblFlowUnitsValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFlowUnitsValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFlowUnitsValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFlowUnitsValue.Location = New System.Drawing.Point(136, 5)
        Me.lblFlowUnitsValue.Name = "lblFlowUnitsValue"
        Me.lblFlowUnitsValue.Size = New System.Drawing.Size(609, 19)
        Me.lblFlowUnitsValue.TabIndex = 17
        Me.lblFlowUnitsValue.Text = "gpm"
        Me.lblFlowUnitsValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFlowUnits
        '
        Me.lblFlowUnits.BackColor = System.Drawing.Color.Honeydew
        Me.lblFlowUnits.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFlowUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFlowUnits.Location = New System.Drawing.Point(0, 5)
        Me.lblFlowUnits.Name = "lblFlowUnits"
        Me.lblFlowUnits.Size = New System.Drawing.Size(136, 19)
        Me.lblFlowUnits.TabIndex = 16
        Me.lblFlowUnits.Text = "Current Flow Units:"
        Me.lblFlowUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(0, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(745, 5)
        Me.Splitter3.TabIndex = 15
        Me.Splitter3.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkSSG)
        Me.Panel2.Controls.Add(Me.chkStation)
        Me.Panel2.Controls.Add(Me.chkProgram)
        Me.Panel2.Controls.Add(Me.chkController)
        Me.Panel2.Location = New System.Drawing.Point(29, 20)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(318, 40)
        Me.Panel2.TabIndex = 14
        Me.Panel2.Visible = False
        '
        'chkSSG
        '
        Me.chkSSG.Checked = True
        Me.chkSSG.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSSG.Location = New System.Drawing.Point(252, 11)
        Me.chkSSG.Name = "chkSSG"
        Me.chkSSG.Size = New System.Drawing.Size(72, 16)
        Me.chkSSG.TabIndex = 10
        Me.chkSSG.Text = "SSG"
        '
        'chkStation
        '
        Me.chkStation.Checked = True
        Me.chkStation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStation.Location = New System.Drawing.Point(176, 11)
        Me.chkStation.Name = "chkStation"
        Me.chkStation.Size = New System.Drawing.Size(70, 16)
        Me.chkStation.TabIndex = 10
        Me.chkStation.Text = "Station"
        '
        'chkProgram
        '
        Me.chkProgram.Checked = True
        Me.chkProgram.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkProgram.Location = New System.Drawing.Point(86, 11)
        Me.chkProgram.Name = "chkProgram"
        Me.chkProgram.Size = New System.Drawing.Size(72, 16)
        Me.chkProgram.TabIndex = 10
        Me.chkProgram.Text = "Program"
        '
        'chkController
        '
        Me.chkController.Checked = True
        Me.chkController.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkController.Location = New System.Drawing.Point(8, 14)
        Me.chkController.Name = "chkController"
        Me.chkController.Size = New System.Drawing.Size(80, 16)
        Me.chkController.TabIndex = 10
        Me.chkController.Text = "Controller"
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(227, 471)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(747, 5)
        Me.Splitter2.TabIndex = 14
        Me.Splitter2.TabStop = False
        '
        'gridACCFlowTotals
        '
        Me.gridACCFlowTotals.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        Me.gridACCFlowTotals.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridACCFlowTotals.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridACCFlowTotals.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridACCFlowTotals.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridACCFlowTotals.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Appearance1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.gridACCFlowTotals.DisplayLayout.Override.RowAlternateAppearance = Appearance1
        Me.gridACCFlowTotals.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.gridACCFlowTotals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridACCFlowTotals.Location = New System.Drawing.Point(227, 1)
        Me.gridACCFlowTotals.Name = "gridACCFlowTotals"
        Me.gridACCFlowTotals.Size = New System.Drawing.Size(747, 470)
        Me.gridACCFlowTotals.TabIndex = 16
        '
        'ultraChartFlowTotals
        '
        Me.ultraChartFlowTotals.Annotations.Visible = False
        Me.ultraChartFlowTotals.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.ultraChartFlowTotals.Axis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        PaintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        PaintElement1.Fill = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.ultraChartFlowTotals.Axis.PE = PaintElement1
        Me.ultraChartFlowTotals.Axis.X.Extent = 25
        Me.ultraChartFlowTotals.Axis.X.Labels.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ultraChartFlowTotals.Axis.X.Labels.FontColor = System.Drawing.Color.Blue
        Me.ultraChartFlowTotals.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartFlowTotals.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.ultraChartFlowTotals.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.X.Labels.Layout.Padding = 8
        Me.ultraChartFlowTotals.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.ultraChartFlowTotals.Axis.X.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.ultraChartFlowTotals.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartFlowTotals.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.X.LineEndCapStyle = Infragistics.UltraChart.Shared.Styles.LineCapStyle.Round
        Me.ultraChartFlowTotals.Axis.X.LineThickness = 1
        Me.ultraChartFlowTotals.Axis.X.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.X.MajorGridLines.Color = System.Drawing.Color.Black
        Me.ultraChartFlowTotals.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.X.MajorGridLines.Thickness = 2
        Me.ultraChartFlowTotals.Axis.X.MajorGridLines.Visible = True
        Me.ultraChartFlowTotals.Axis.X.Margin.Far.MarginType = Infragistics.UltraChart.Shared.Styles.LocationType.Pixels
        Me.ultraChartFlowTotals.Axis.X.Margin.Far.Value = 15
        Me.ultraChartFlowTotals.Axis.X.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartFlowTotals.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid
        Me.ultraChartFlowTotals.Axis.X.MinorGridLines.Visible = False
        Me.ultraChartFlowTotals.Axis.X.TickmarkIntervalType = Infragistics.UltraChart.Shared.Styles.AxisIntervalType.Days
        Me.ultraChartFlowTotals.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartFlowTotals.Axis.X.Visible = True
        Me.ultraChartFlowTotals.Axis.X2.Extent = 0
        Me.ultraChartFlowTotals.Axis.X2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartFlowTotals.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.ultraChartFlowTotals.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.ultraChartFlowTotals.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.ultraChartFlowTotals.Axis.X2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartFlowTotals.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartFlowTotals.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.X2.Labels.Visible = False
        Me.ultraChartFlowTotals.Axis.X2.LineThickness = 1
        Me.ultraChartFlowTotals.Axis.X2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.ultraChartFlowTotals.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.X2.MajorGridLines.Visible = True
        Me.ultraChartFlowTotals.Axis.X2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartFlowTotals.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.X2.MinorGridLines.Visible = False
        Me.ultraChartFlowTotals.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartFlowTotals.Axis.X2.Visible = False
        Me.ultraChartFlowTotals.Axis.Y.Extent = 16
        Me.ultraChartFlowTotals.Axis.Y.Labels.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ultraChartFlowTotals.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.ultraChartFlowTotals.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.ultraChartFlowTotals.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.Y.Labels.Layout.Padding = 0
        Me.ultraChartFlowTotals.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartFlowTotals.Axis.Y.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.ultraChartFlowTotals.Axis.Y.Labels.SeriesLabels.FormatString = ""
        Me.ultraChartFlowTotals.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.ultraChartFlowTotals.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.ultraChartFlowTotals.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.Y.LineEndCapStyle = Infragistics.UltraChart.Shared.Styles.LineCapStyle.ArrowAnchor
        Me.ultraChartFlowTotals.Axis.Y.LineThickness = 1
        Me.ultraChartFlowTotals.Axis.Y.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.Y.MajorGridLines.Color = System.Drawing.Color.DimGray
        Me.ultraChartFlowTotals.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid
        Me.ultraChartFlowTotals.Axis.Y.MajorGridLines.Visible = True
        Me.ultraChartFlowTotals.Axis.Y.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartFlowTotals.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.Y.MinorGridLines.Visible = False
        Me.ultraChartFlowTotals.Axis.Y.TickmarkInterval = 20
        Me.ultraChartFlowTotals.Axis.Y.TickmarkPercentage = 50
        Me.ultraChartFlowTotals.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartFlowTotals.Axis.Y.Visible = True
        Me.ultraChartFlowTotals.Axis.Y2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartFlowTotals.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartFlowTotals.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.ultraChartFlowTotals.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartFlowTotals.Axis.Y2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartFlowTotals.Axis.Y2.Labels.SeriesLabels.FormatString = ""
        Me.ultraChartFlowTotals.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartFlowTotals.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.ultraChartFlowTotals.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.Y2.Labels.Visible = False
        Me.ultraChartFlowTotals.Axis.Y2.LineThickness = 1
        Me.ultraChartFlowTotals.Axis.Y2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.ultraChartFlowTotals.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.Y2.MajorGridLines.Visible = True
        Me.ultraChartFlowTotals.Axis.Y2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartFlowTotals.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.Y2.MinorGridLines.Visible = False
        Me.ultraChartFlowTotals.Axis.Y2.TickmarkInterval = 20
        Me.ultraChartFlowTotals.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartFlowTotals.Axis.Y2.Visible = False
        Me.ultraChartFlowTotals.Axis.Z.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray
        Me.ultraChartFlowTotals.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartFlowTotals.Axis.Z.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.ultraChartFlowTotals.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartFlowTotals.Axis.Z.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.ultraChartFlowTotals.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartFlowTotals.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartFlowTotals.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.Z.Labels.Visible = False
        Me.ultraChartFlowTotals.Axis.Z.LineThickness = 1
        Me.ultraChartFlowTotals.Axis.Z.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.ultraChartFlowTotals.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.Z.MajorGridLines.Visible = True
        Me.ultraChartFlowTotals.Axis.Z.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartFlowTotals.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.Z.MinorGridLines.Visible = False
        Me.ultraChartFlowTotals.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartFlowTotals.Axis.Z.Visible = False
        Me.ultraChartFlowTotals.Axis.Z2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartFlowTotals.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartFlowTotals.Axis.Z2.Labels.ItemFormatString = ""
        Me.ultraChartFlowTotals.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartFlowTotals.Axis.Z2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartFlowTotals.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartFlowTotals.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartFlowTotals.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartFlowTotals.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartFlowTotals.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.Axis.Z2.Labels.Visible = False
        Me.ultraChartFlowTotals.Axis.Z2.LineThickness = 1
        Me.ultraChartFlowTotals.Axis.Z2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.ultraChartFlowTotals.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.Z2.MajorGridLines.Visible = True
        Me.ultraChartFlowTotals.Axis.Z2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartFlowTotals.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartFlowTotals.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartFlowTotals.Axis.Z2.MinorGridLines.Visible = False
        Me.ultraChartFlowTotals.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartFlowTotals.Axis.Z2.Visible = False
        Me.ultraChartFlowTotals.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ultraChartFlowTotals.ColorModel.AlphaLevel = CType(150, Byte)
        Me.ultraChartFlowTotals.ColorModel.ColorBegin = System.Drawing.Color.Blue
        Me.ultraChartFlowTotals.ColorModel.ColorEnd = System.Drawing.Color.Red
        Me.ultraChartFlowTotals.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear
        AxisItem1.DataType = Infragistics.UltraChart.Shared.Styles.AxisDataType.[String]
        AxisItem1.Key = "axis1"
        AxisItem1.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        AxisItem1.Labels.ItemFormatString = ""
        AxisItem1.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        AxisItem1.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        AxisItem1.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        AxisItem1.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem1.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem1.MajorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem1.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        AxisItem1.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem1.MajorGridLines.Visible = True
        AxisItem1.MinorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem1.MinorGridLines.Color = System.Drawing.Color.LightGray
        AxisItem1.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem1.MinorGridLines.Visible = False
        AxisItem1.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.X_Axis
        AxisItem1.SetLabelAxisType = Infragistics.UltraChart.Core.Layers.SetLabelAxisType.Automatic
        AxisItem2.DataType = Infragistics.UltraChart.Shared.Styles.AxisDataType.[String]
        AxisItem2.Key = "axis2"
        AxisItem2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        AxisItem2.Labels.ItemFormatString = ""
        AxisItem2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        AxisItem2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        AxisItem2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        AxisItem2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem2.MajorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        AxisItem2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem2.MajorGridLines.Visible = True
        AxisItem2.MinorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem2.MinorGridLines.Color = System.Drawing.Color.LightGray
        AxisItem2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem2.MinorGridLines.Visible = False
        AxisItem2.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.Y_Axis
        AxisItem2.SetLabelAxisType = Infragistics.UltraChart.Core.Layers.SetLabelAxisType.Automatic
        ChartArea1.Axes.Add(AxisItem1)
        ChartArea1.Axes.Add(AxisItem2)
        PaintElement2.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        ChartArea1.GridPE = PaintElement2
        ChartArea1.Key = "area1"
        ChartArea1.PE = PaintElement3
        Me.ultraChartFlowTotals.CompositeChart.ChartAreas.Add(ChartArea1)
        Me.ultraChartFlowTotals.Data.SwapRowsAndColumns = True
        Me.ultraChartFlowTotals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ultraChartFlowTotals.EmptyChartText = "No Data for selected Report Dates"
        Me.ultraChartFlowTotals.Legend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ultraChartFlowTotals.Legend.Location = Infragistics.UltraChart.Shared.Styles.LegendLocation.Right
        Me.ultraChartFlowTotals.Legend.SpanPercentage = 10
        Me.ultraChartFlowTotals.Legend.Visible = True
        Me.ultraChartFlowTotals.Location = New System.Drawing.Point(227, 1)
        Me.ultraChartFlowTotals.Name = "ultraChartFlowTotals"
        Me.ultraChartFlowTotals.Size = New System.Drawing.Size(747, 470)
        Me.ultraChartFlowTotals.TabIndex = 17
        Me.ultraChartFlowTotals.TitleLeft.Extent = 18
        Me.ultraChartFlowTotals.TitleLeft.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ultraChartFlowTotals.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartFlowTotals.TitleLeft.Margins.Bottom = 3
        Me.ultraChartFlowTotals.TitleLeft.Margins.Left = 3
        Me.ultraChartFlowTotals.TitleLeft.Margins.Right = 3
        Me.ultraChartFlowTotals.TitleLeft.Margins.Top = 3
        Me.ultraChartFlowTotals.TitleLeft.Text = "Flow"
        Me.ultraChartFlowTotals.TitleLeft.Visible = True
        Me.ultraChartFlowTotals.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray
        Me.ultraChartFlowTotals.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray
        '
        'CtlUltraReportPrinter1
        '
        Me.CtlUltraReportPrinter1.Location = New System.Drawing.Point(683, 5)
        Me.CtlUltraReportPrinter1.Margins = New Integer() {20, 20, 20, 20}
        Me.CtlUltraReportPrinter1.Name = "CtlUltraReportPrinter1"
        Me.CtlUltraReportPrinter1.ReportWidth = 0
        Me.CtlUltraReportPrinter1.Size = New System.Drawing.Size(179, 127)
        Me.CtlUltraReportPrinter1.TabIndex = 10
        Me.CtlUltraReportPrinter1.Visible = False
        '
        'ultraChartDetailFlow
        '
        Me.ultraChartDetailFlow.Annotations.Visible = False
        Me.ultraChartDetailFlow.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.ultraChartDetailFlow.Axis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        PaintElement4.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        PaintElement4.Fill = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.ultraChartDetailFlow.Axis.PE = PaintElement4
        Me.ultraChartDetailFlow.Axis.X.Extent = 25
        Me.ultraChartDetailFlow.Axis.X.Labels.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ultraChartDetailFlow.Axis.X.Labels.FontColor = System.Drawing.Color.Blue
        Me.ultraChartDetailFlow.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartDetailFlow.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.ultraChartDetailFlow.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.X.Labels.Layout.Padding = 8
        Me.ultraChartDetailFlow.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.ultraChartDetailFlow.Axis.X.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.ultraChartDetailFlow.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartDetailFlow.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.X.LineEndCapStyle = Infragistics.UltraChart.Shared.Styles.LineCapStyle.Round
        Me.ultraChartDetailFlow.Axis.X.LineThickness = 1
        Me.ultraChartDetailFlow.Axis.X.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.X.MajorGridLines.Color = System.Drawing.Color.Black
        Me.ultraChartDetailFlow.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.X.MajorGridLines.Thickness = 2
        Me.ultraChartDetailFlow.Axis.X.MajorGridLines.Visible = True
        Me.ultraChartDetailFlow.Axis.X.Margin.Far.MarginType = Infragistics.UltraChart.Shared.Styles.LocationType.Pixels
        Me.ultraChartDetailFlow.Axis.X.Margin.Far.Value = 15
        Me.ultraChartDetailFlow.Axis.X.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartDetailFlow.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid
        Me.ultraChartDetailFlow.Axis.X.MinorGridLines.Visible = False
        Me.ultraChartDetailFlow.Axis.X.TickmarkIntervalType = Infragistics.UltraChart.Shared.Styles.AxisIntervalType.Days
        Me.ultraChartDetailFlow.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartDetailFlow.Axis.X.Visible = True
        Me.ultraChartDetailFlow.Axis.X2.Extent = 0
        Me.ultraChartDetailFlow.Axis.X2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartDetailFlow.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.ultraChartDetailFlow.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.ultraChartDetailFlow.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.ultraChartDetailFlow.Axis.X2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartDetailFlow.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartDetailFlow.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.X2.Labels.Visible = False
        Me.ultraChartDetailFlow.Axis.X2.LineThickness = 1
        Me.ultraChartDetailFlow.Axis.X2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.ultraChartDetailFlow.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.X2.MajorGridLines.Visible = True
        Me.ultraChartDetailFlow.Axis.X2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartDetailFlow.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.X2.MinorGridLines.Visible = False
        Me.ultraChartDetailFlow.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartDetailFlow.Axis.X2.Visible = False
        Me.ultraChartDetailFlow.Axis.Y.Extent = 16
        Me.ultraChartDetailFlow.Axis.Y.Labels.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ultraChartDetailFlow.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.ultraChartDetailFlow.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.ultraChartDetailFlow.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.Y.Labels.Layout.Padding = 0
        Me.ultraChartDetailFlow.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartDetailFlow.Axis.Y.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.ultraChartDetailFlow.Axis.Y.Labels.SeriesLabels.FormatString = ""
        Me.ultraChartDetailFlow.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.ultraChartDetailFlow.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.ultraChartDetailFlow.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.Y.LineEndCapStyle = Infragistics.UltraChart.Shared.Styles.LineCapStyle.ArrowAnchor
        Me.ultraChartDetailFlow.Axis.Y.LineThickness = 1
        Me.ultraChartDetailFlow.Axis.Y.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.Y.MajorGridLines.Color = System.Drawing.Color.DimGray
        Me.ultraChartDetailFlow.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid
        Me.ultraChartDetailFlow.Axis.Y.MajorGridLines.Visible = True
        Me.ultraChartDetailFlow.Axis.Y.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartDetailFlow.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.Y.MinorGridLines.Visible = False
        Me.ultraChartDetailFlow.Axis.Y.TickmarkInterval = 40
        Me.ultraChartDetailFlow.Axis.Y.TickmarkPercentage = 50
        Me.ultraChartDetailFlow.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartDetailFlow.Axis.Y.Visible = True
        Me.ultraChartDetailFlow.Axis.Y2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartDetailFlow.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartDetailFlow.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.ultraChartDetailFlow.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartDetailFlow.Axis.Y2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartDetailFlow.Axis.Y2.Labels.SeriesLabels.FormatString = ""
        Me.ultraChartDetailFlow.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartDetailFlow.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.ultraChartDetailFlow.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.Y2.Labels.Visible = False
        Me.ultraChartDetailFlow.Axis.Y2.LineThickness = 1
        Me.ultraChartDetailFlow.Axis.Y2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.ultraChartDetailFlow.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.Y2.MajorGridLines.Visible = True
        Me.ultraChartDetailFlow.Axis.Y2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartDetailFlow.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.Y2.MinorGridLines.Visible = False
        Me.ultraChartDetailFlow.Axis.Y2.TickmarkInterval = 40
        Me.ultraChartDetailFlow.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartDetailFlow.Axis.Y2.Visible = False
        Me.ultraChartDetailFlow.Axis.Z.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray
        Me.ultraChartDetailFlow.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartDetailFlow.Axis.Z.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.ultraChartDetailFlow.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartDetailFlow.Axis.Z.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.ultraChartDetailFlow.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartDetailFlow.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartDetailFlow.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.Z.Labels.Visible = False
        Me.ultraChartDetailFlow.Axis.Z.LineThickness = 1
        Me.ultraChartDetailFlow.Axis.Z.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.ultraChartDetailFlow.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.Z.MajorGridLines.Visible = True
        Me.ultraChartDetailFlow.Axis.Z.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartDetailFlow.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.Z.MinorGridLines.Visible = False
        Me.ultraChartDetailFlow.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartDetailFlow.Axis.Z.Visible = False
        Me.ultraChartDetailFlow.Axis.Z2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartDetailFlow.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartDetailFlow.Axis.Z2.Labels.ItemFormatString = ""
        Me.ultraChartDetailFlow.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartDetailFlow.Axis.Z2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.ultraChartDetailFlow.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.ultraChartDetailFlow.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.ultraChartDetailFlow.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.ultraChartDetailFlow.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.ultraChartDetailFlow.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.Axis.Z2.Labels.Visible = False
        Me.ultraChartDetailFlow.Axis.Z2.LineThickness = 1
        Me.ultraChartDetailFlow.Axis.Z2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.ultraChartDetailFlow.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.Z2.MajorGridLines.Visible = True
        Me.ultraChartDetailFlow.Axis.Z2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.ultraChartDetailFlow.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.ultraChartDetailFlow.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.ultraChartDetailFlow.Axis.Z2.MinorGridLines.Visible = False
        Me.ultraChartDetailFlow.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.ultraChartDetailFlow.Axis.Z2.Visible = False
        Me.ultraChartDetailFlow.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ultraChartDetailFlow.ColorModel.AlphaLevel = CType(150, Byte)
        Me.ultraChartDetailFlow.ColorModel.ColorBegin = System.Drawing.Color.Blue
        Me.ultraChartDetailFlow.ColorModel.ColorEnd = System.Drawing.Color.Red
        Me.ultraChartDetailFlow.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear
        AxisItem3.DataType = Infragistics.UltraChart.Shared.Styles.AxisDataType.[String]
        AxisItem3.Key = "axis1"
        AxisItem3.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        AxisItem3.Labels.ItemFormatString = ""
        AxisItem3.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        AxisItem3.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        AxisItem3.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        AxisItem3.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem3.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem3.MajorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem3.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        AxisItem3.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem3.MajorGridLines.Visible = True
        AxisItem3.MinorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem3.MinorGridLines.Color = System.Drawing.Color.LightGray
        AxisItem3.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem3.MinorGridLines.Visible = False
        AxisItem3.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.X_Axis
        AxisItem3.SetLabelAxisType = Infragistics.UltraChart.Core.Layers.SetLabelAxisType.Automatic
        AxisItem4.DataType = Infragistics.UltraChart.Shared.Styles.AxisDataType.[String]
        AxisItem4.Key = "axis2"
        AxisItem4.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        AxisItem4.Labels.ItemFormatString = ""
        AxisItem4.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        AxisItem4.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        AxisItem4.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        AxisItem4.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem4.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem4.MajorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem4.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        AxisItem4.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem4.MajorGridLines.Visible = True
        AxisItem4.MinorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem4.MinorGridLines.Color = System.Drawing.Color.LightGray
        AxisItem4.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem4.MinorGridLines.Visible = False
        AxisItem4.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.Y_Axis
        AxisItem4.SetLabelAxisType = Infragistics.UltraChart.Core.Layers.SetLabelAxisType.Automatic
        ChartArea2.Axes.Add(AxisItem3)
        ChartArea2.Axes.Add(AxisItem4)
        PaintElement5.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        ChartArea2.GridPE = PaintElement5
        ChartArea2.Key = "area1"
        ChartArea2.PE = PaintElement6
        Me.ultraChartDetailFlow.CompositeChart.ChartAreas.Add(ChartArea2)
        Me.ultraChartDetailFlow.Data.SwapRowsAndColumns = True
        Me.ultraChartDetailFlow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ultraChartDetailFlow.EmptyChartText = "No Data for selected Report Dates"
        Me.ultraChartDetailFlow.Legend.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ultraChartDetailFlow.Legend.Location = Infragistics.UltraChart.Shared.Styles.LegendLocation.Right
        Me.ultraChartDetailFlow.Legend.SpanPercentage = 10
        Me.ultraChartDetailFlow.Legend.Visible = True
        Me.ultraChartDetailFlow.Location = New System.Drawing.Point(227, 1)
        Me.ultraChartDetailFlow.Name = "ultraChartDetailFlow"
        Me.ultraChartDetailFlow.Size = New System.Drawing.Size(747, 470)
        Me.ultraChartDetailFlow.TabIndex = 18
        Me.ultraChartDetailFlow.TitleLeft.Extent = 18
        Me.ultraChartDetailFlow.TitleLeft.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ultraChartDetailFlow.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.ultraChartDetailFlow.TitleLeft.Margins.Bottom = 3
        Me.ultraChartDetailFlow.TitleLeft.Margins.Left = 3
        Me.ultraChartDetailFlow.TitleLeft.Margins.Right = 3
        Me.ultraChartDetailFlow.TitleLeft.Margins.Top = 3
        Me.ultraChartDetailFlow.TitleLeft.Text = "Flow"
        Me.ultraChartDetailFlow.TitleLeft.Visible = True
        Me.ultraChartDetailFlow.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray
        Me.ultraChartDetailFlow.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray
        '
        'CtlNoDataToDisplay1
        '
        Me.CtlNoDataToDisplay1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CtlNoDataToDisplay1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.CtlNoDataToDisplay1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CtlNoDataToDisplay1.Location = New System.Drawing.Point(478, 204)
        Me.CtlNoDataToDisplay1.Message = "No Data to Display"
        Me.CtlNoDataToDisplay1.MessageBackColor = System.Drawing.Color.LightBlue
        Me.CtlNoDataToDisplay1.Name = "CtlNoDataToDisplay1"
        Me.CtlNoDataToDisplay1.Padding = New System.Windows.Forms.Padding(1)
        Me.CtlNoDataToDisplay1.Size = New System.Drawing.Size(200, 38)
        Me.CtlNoDataToDisplay1.TabIndex = 15
        Me.CtlNoDataToDisplay1.Visible = False
        '
        'ctlACCFlowSummaryReport
        '
        Me.Controls.Add(Me.CtlNoDataToDisplay1)
        Me.Controls.Add(Me.ultraChartDetailFlow)
        Me.Controls.Add(Me.ultraChartFlowTotals)
        Me.Controls.Add(Me.gridACCFlowTotals)
        Me.Controls.Add(Me.CtlUltraReportPrinter1)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.pnlRetrieveFlow)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlLeft)
        Me.Name = "ctlACCFlowSummaryReport"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(975, 583)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlOptions.ResumeLayout(False)
        Me.grpBoxReport.ResumeLayout(False)
        Me.grpBoxReport.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlRetrieveFlow.ResumeLayout(False)
        Me.grpBoxGetCurrent.ResumeLayout(False)
        Me.grpBoxGetCurrent.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.udNumberOfDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.gridACCFlowTotals, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ultraChartFlowTotals, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ultraChartDetailFlow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
