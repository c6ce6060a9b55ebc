Partial Class ctlETandRainValues
    Inherits System.Windows.Forms.UserControl

#Region "Designer code"
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlETandRainValues))
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Plants")
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ETReports")
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("StationActivity")
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ManualIrrigationOptions")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Runtimes")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GetETRain")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ETSources")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HideShowColumns")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Plants")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ETReports")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("StationActivity")
        Dim TextBoxTool1 As Infragistics.Win.UltraWinToolbars.TextBoxTool = New Infragistics.Win.UltraWinToolbars.TextBoxTool("DepletionPercentage")
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ManualIrrigationOptions")
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HideShowColumns")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Runtimes")
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GetETRain")
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool16 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ETSources")
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.splTBar = New System.Windows.Forms.Splitter
        Me.pnlValues = New System.Windows.Forms.Panel
        Me.spltContData = New System.Windows.Forms.SplitContainer
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.lblRainWeek = New System.Windows.Forms.Label
        Me.lblRainYesterday = New System.Windows.Forms.Label
        Me.lblRainToday = New System.Windows.Forms.Label
        Me.lblLastETAccumulation = New System.Windows.Forms.Label
        Me.lblLastRetrieval = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.lblET_Week = New System.Windows.Forms.Label
        Me.lblET_2days = New System.Windows.Forms.Label
        Me.lblET_Yesterday = New System.Windows.Forms.Label
        Me.lblET_Today = New System.Windows.Forms.Label
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.lblRain7DayValue = New System.Windows.Forms.Label
        Me.lblRainYesterdayValue = New System.Windows.Forms.Label
        Me.lblRainTodayValue = New System.Windows.Forms.Label
        Me.lblLastETAccumulationValue = New System.Windows.Forms.Label
        Me.lblLastRetrievalValue = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.lblET_7dayValue = New System.Windows.Forms.Label
        Me.lblET_2dayValue = New System.Windows.Forms.Label
        Me.lblET_YesterdayValue = New System.Windows.Forms.Label
        Me.lblET_TodayValue = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblETTotals = New System.Windows.Forms.Label
        Me.chkSepETLog = New System.Windows.Forms.CheckBox
        Me.pnlManualETandRain = New System.Windows.Forms.Panel
        Me.pnlETMode = New System.Windows.Forms.Panel
        Me.pnlManualET = New System.Windows.Forms.Panel
        Me.pnlETMinMax = New System.Windows.Forms.Panel
        Me.pnlETMinMaxCheck = New System.Windows.Forms.Panel
        Me.chkEnforceMinMax = New System.Windows.Forms.CheckBox
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.lblETMinMax = New System.Windows.Forms.Label
        Me.Splitter6 = New System.Windows.Forms.Splitter
        Me.lblMinRate = New System.Windows.Forms.Label
        Me.udMinRate = New System.Windows.Forms.NumericUpDown
        Me.lblMaxRate = New System.Windows.Forms.Label
        Me.udMaxRate = New System.Windows.Forms.NumericUpDown
        Me.splContManualET = New System.Windows.Forms.SplitContainer
        Me.lbl24Hour = New System.Windows.Forms.Label
        Me.lblComputedETRate = New System.Windows.Forms.Label
        Me.lblManualRainAccumulation = New System.Windows.Forms.Label
        Me.lblManualETAccumulation = New System.Windows.Forms.Label
        Me.ud24ManualETRate = New System.Windows.Forms.NumericUpDown
        Me.lblETCoastValue = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.udExtraRainToApplyOnce = New System.Windows.Forms.NumericUpDown
        Me.btnApplyExtraRain = New System.Windows.Forms.Button
        Me.pnlExtraET = New System.Windows.Forms.Panel
        Me.udExtraETToApplyOnce = New System.Windows.Forms.NumericUpDown
        Me.btnApplyExtraET = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Splitter8 = New System.Windows.Forms.Splitter
        Me.pnlAssignmentMode = New System.Windows.Forms.Panel
        Me.lblFiller = New System.Windows.Forms.Label
        Me.pnlETModeOptions = New System.Windows.Forms.Panel
        Me.pnlModeOpts = New System.Windows.Forms.Panel
        Me.lblModeMessage = New System.Windows.Forms.Label
        Me.optManual = New System.Windows.Forms.RadioButton
        Me.optAuto = New System.Windows.Forms.RadioButton
        Me.lblMode = New System.Windows.Forms.Label
        Me.pnlAssignmentMessage = New System.Windows.Forms.Panel
        Me.lblAssignmentMessage = New System.Windows.Forms.Label
        Me.picBox = New System.Windows.Forms.PictureBox
        Me.chkUseParent = New System.Windows.Forms.CheckBox
        Me.pnlLock = New System.Windows.Forms.Panel
        Me.pnlLockOptions = New System.Windows.Forms.Panel
        Me.toolStripAssignment = New System.Windows.Forms.ToolStrip
        Me.tbarBtnLock = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.tbarLblAssignment = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.tbarLblLockStatus = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.pnlDepletion = New System.Windows.Forms.Panel
        Me.lblDepletion = New System.Windows.Forms.Label
        Me.txtBoxDepletion = New System.Windows.Forms.TextBox
        Me.lblAssignment = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me._ctlETandRainValues_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._ctlETandRainValues_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ctlETandRainValues_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.pnlValues.SuspendLayout()
        Me.spltContData.Panel1.SuspendLayout()
        Me.spltContData.Panel2.SuspendLayout()
        Me.spltContData.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlETMode.SuspendLayout()
        Me.pnlManualET.SuspendLayout()
        Me.pnlETMinMax.SuspendLayout()
        Me.pnlETMinMaxCheck.SuspendLayout()
        CType(Me.udMinRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udMaxRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splContManualET.Panel1.SuspendLayout()
        Me.splContManualET.Panel2.SuspendLayout()
        Me.splContManualET.SuspendLayout()
        CType(Me.ud24ManualETRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.udExtraRainToApplyOnce, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExtraET.SuspendLayout()
        CType(Me.udExtraETToApplyOnce, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAssignmentMode.SuspendLayout()
        Me.pnlETModeOptions.SuspendLayout()
        Me.pnlModeOpts.SuspendLayout()
        Me.pnlAssignmentMessage.SuspendLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLock.SuspendLayout()
        Me.pnlLockOptions.SuspendLayout()
        Me.toolStripAssignment.SuspendLayout()
        Me.pnlDepletion.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splTBar
        '
        Me.splTBar.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splTBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splTBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.splTBar.Enabled = False
        Me.splTBar.Location = New System.Drawing.Point(0, 27)
        Me.splTBar.Name = "splTBar"
        Me.splTBar.Size = New System.Drawing.Size(840, 5)
        Me.splTBar.TabIndex = 39
        Me.splTBar.TabStop = False
        '
        'pnlValues
        '
        Me.pnlValues.Controls.Add(Me.spltContData)
        Me.pnlValues.Controls.Add(Me.ProgressBar1)
        Me.pnlValues.Controls.Add(Me.lblETTotals)
        Me.pnlValues.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlValues.Location = New System.Drawing.Point(0, 0)
        Me.pnlValues.Name = "pnlValues"
        Me.pnlValues.Size = New System.Drawing.Size(295, 215)
        Me.pnlValues.TabIndex = 46
        '
        'spltContData
        '
        Me.spltContData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltContData.Location = New System.Drawing.Point(0, 22)
        Me.spltContData.Name = "spltContData"
        '
        'spltContData.Panel1
        '
        Me.spltContData.Panel1.Controls.Add(Me.pnlLeft)
        Me.spltContData.Panel1MinSize = 135
        '
        'spltContData.Panel2
        '
        Me.spltContData.Panel2.Controls.Add(Me.pnlRight)
        Me.spltContData.Size = New System.Drawing.Size(295, 193)
        Me.spltContData.SplitterDistance = 135
        Me.spltContData.TabIndex = 43
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.lblRainWeek)
        Me.pnlLeft.Controls.Add(Me.lblRainYesterday)
        Me.pnlLeft.Controls.Add(Me.lblRainToday)
        Me.pnlLeft.Controls.Add(Me.lblLastETAccumulation)
        Me.pnlLeft.Controls.Add(Me.lblLastRetrieval)
        Me.pnlLeft.Controls.Add(Me.Splitter1)
        Me.pnlLeft.Controls.Add(Me.lblET_Week)
        Me.pnlLeft.Controls.Add(Me.lblET_2days)
        Me.pnlLeft.Controls.Add(Me.lblET_Yesterday)
        Me.pnlLeft.Controls.Add(Me.lblET_Today)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(135, 193)
        Me.pnlLeft.TabIndex = 0
        '
        'lblRainWeek
        '
        Me.lblRainWeek.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblRainWeek.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRainWeek.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRainWeek.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRainWeek.Location = New System.Drawing.Point(0, 172)
        Me.lblRainWeek.Name = "lblRainWeek"
        Me.lblRainWeek.Size = New System.Drawing.Size(135, 21)
        Me.lblRainWeek.TabIndex = 70
        Me.lblRainWeek.Text = GenericCommManager.I18n.GetString("CTLE_RAIN7DA_1374")
        Me.lblRainWeek.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRainYesterday
        '
        Me.lblRainYesterday.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblRainYesterday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRainYesterday.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRainYesterday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRainYesterday.Location = New System.Drawing.Point(0, 151)
        Me.lblRainYesterday.Name = "lblRainYesterday"
        Me.lblRainYesterday.Size = New System.Drawing.Size(135, 21)
        Me.lblRainYesterday.TabIndex = 69
        Me.lblRainYesterday.Text = GenericCommManager.I18n.GetString("CTLE_RAINYES_1375")
        Me.lblRainYesterday.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRainToday
        '
        Me.lblRainToday.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblRainToday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRainToday.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRainToday.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRainToday.Location = New System.Drawing.Point(0, 130)
        Me.lblRainToday.Name = "lblRainToday"
        Me.lblRainToday.Size = New System.Drawing.Size(135, 21)
        Me.lblRainToday.TabIndex = 68
        Me.lblRainToday.Text = GenericCommManager.I18n.GetString("CTLE_RAINTOD_1376")
        Me.lblRainToday.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLastETAccumulation
        '
        Me.lblLastETAccumulation.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLastETAccumulation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastETAccumulation.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastETAccumulation.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastETAccumulation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLastETAccumulation.Location = New System.Drawing.Point(0, 109)
        Me.lblLastETAccumulation.Name = "lblLastETAccumulation"
        Me.lblLastETAccumulation.Size = New System.Drawing.Size(135, 21)
        Me.lblLastETAccumulation.TabIndex = 67
        Me.lblLastETAccumulation.Text = GenericCommManager.I18n.GetString("CTLE_LASTETA_1377")
        Me.lblLastETAccumulation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLastRetrieval
        '
        Me.lblLastRetrieval.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblLastRetrieval.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastRetrieval.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastRetrieval.Location = New System.Drawing.Point(0, 88)
        Me.lblLastRetrieval.Name = "lblLastRetrieval"
        Me.lblLastRetrieval.Size = New System.Drawing.Size(135, 21)
        Me.lblLastRetrieval.TabIndex = 66
        Me.lblLastRetrieval.Text = GenericCommManager.I18n.GetString("CTLE_LASTRET_1378")
        Me.lblLastRetrieval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 84)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(135, 4)
        Me.Splitter1.TabIndex = 65
        Me.Splitter1.TabStop = False
        '
        'lblET_Week
        '
        Me.lblET_Week.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblET_Week.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblET_Week.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblET_Week.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblET_Week.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblET_Week.Location = New System.Drawing.Point(0, 63)
        Me.lblET_Week.Name = "lblET_Week"
        Me.lblET_Week.Size = New System.Drawing.Size(135, 21)
        Me.lblET_Week.TabIndex = 64
        Me.lblET_Week.Text = GenericCommManager.I18n.GetString("CTLE_ET7DAY_1379")
        Me.lblET_Week.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblET_2days
        '
        Me.lblET_2days.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblET_2days.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblET_2days.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblET_2days.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblET_2days.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblET_2days.Location = New System.Drawing.Point(0, 42)
        Me.lblET_2days.Name = "lblET_2days"
        Me.lblET_2days.Size = New System.Drawing.Size(135, 21)
        Me.lblET_2days.TabIndex = 54
        Me.lblET_2days.Text = GenericCommManager.I18n.GetString("CTLE_ET2DAY_1380")
        Me.lblET_2days.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblET_Yesterday
        '
        Me.lblET_Yesterday.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblET_Yesterday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblET_Yesterday.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblET_Yesterday.Location = New System.Drawing.Point(0, 21)
        Me.lblET_Yesterday.Name = "lblET_Yesterday"
        Me.lblET_Yesterday.Size = New System.Drawing.Size(135, 21)
        Me.lblET_Yesterday.TabIndex = 39
        Me.lblET_Yesterday.Text = GenericCommManager.I18n.GetString("CTLE_ETYESTE_1381")
        Me.lblET_Yesterday.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblET_Today
        '
        Me.lblET_Today.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblET_Today.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblET_Today.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblET_Today.Location = New System.Drawing.Point(0, 0)
        Me.lblET_Today.Name = "lblET_Today"
        Me.lblET_Today.Size = New System.Drawing.Size(135, 21)
        Me.lblET_Today.TabIndex = 38
        Me.lblET_Today.Text = GenericCommManager.I18n.GetString("CTLE_ETTODAY_1382")
        Me.lblET_Today.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.lblRain7DayValue)
        Me.pnlRight.Controls.Add(Me.lblRainYesterdayValue)
        Me.pnlRight.Controls.Add(Me.lblRainTodayValue)
        Me.pnlRight.Controls.Add(Me.lblLastETAccumulationValue)
        Me.pnlRight.Controls.Add(Me.lblLastRetrievalValue)
        Me.pnlRight.Controls.Add(Me.Splitter2)
        Me.pnlRight.Controls.Add(Me.lblET_7dayValue)
        Me.pnlRight.Controls.Add(Me.lblET_2dayValue)
        Me.pnlRight.Controls.Add(Me.lblET_YesterdayValue)
        Me.pnlRight.Controls.Add(Me.lblET_TodayValue)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(0, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(156, 193)
        Me.pnlRight.TabIndex = 0
        '
        'lblRain7DayValue
        '
        Me.lblRain7DayValue.BackColor = System.Drawing.Color.White
        Me.lblRain7DayValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRain7DayValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRain7DayValue.Location = New System.Drawing.Point(0, 172)
        Me.lblRain7DayValue.Name = "lblRain7DayValue"
        Me.lblRain7DayValue.Size = New System.Drawing.Size(156, 21)
        Me.lblRain7DayValue.TabIndex = 79
        Me.lblRain7DayValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRainYesterdayValue
        '
        Me.lblRainYesterdayValue.BackColor = System.Drawing.Color.White
        Me.lblRainYesterdayValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRainYesterdayValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRainYesterdayValue.Location = New System.Drawing.Point(0, 151)
        Me.lblRainYesterdayValue.Name = "lblRainYesterdayValue"
        Me.lblRainYesterdayValue.Size = New System.Drawing.Size(156, 21)
        Me.lblRainYesterdayValue.TabIndex = 78
        Me.lblRainYesterdayValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRainTodayValue
        '
        Me.lblRainTodayValue.BackColor = System.Drawing.Color.White
        Me.lblRainTodayValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRainTodayValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRainTodayValue.Location = New System.Drawing.Point(0, 130)
        Me.lblRainTodayValue.Name = "lblRainTodayValue"
        Me.lblRainTodayValue.Size = New System.Drawing.Size(156, 21)
        Me.lblRainTodayValue.TabIndex = 76
        Me.lblRainTodayValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLastETAccumulationValue
        '
        Me.lblLastETAccumulationValue.BackColor = System.Drawing.Color.White
        Me.lblLastETAccumulationValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastETAccumulationValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastETAccumulationValue.Location = New System.Drawing.Point(0, 109)
        Me.lblLastETAccumulationValue.Name = "lblLastETAccumulationValue"
        Me.lblLastETAccumulationValue.Size = New System.Drawing.Size(156, 21)
        Me.lblLastETAccumulationValue.TabIndex = 75
        Me.lblLastETAccumulationValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLastRetrievalValue
        '
        Me.lblLastRetrievalValue.BackColor = System.Drawing.Color.White
        Me.lblLastRetrievalValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastRetrievalValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastRetrievalValue.Location = New System.Drawing.Point(0, 88)
        Me.lblLastRetrievalValue.Name = "lblLastRetrievalValue"
        Me.lblLastRetrievalValue.Size = New System.Drawing.Size(156, 21)
        Me.lblLastRetrievalValue.TabIndex = 74
        Me.lblLastRetrievalValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 84)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(156, 4)
        Me.Splitter2.TabIndex = 73
        Me.Splitter2.TabStop = False
        '
        'lblET_7dayValue
        '
        Me.lblET_7dayValue.BackColor = System.Drawing.Color.White
        Me.lblET_7dayValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblET_7dayValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblET_7dayValue.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblET_7dayValue.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblET_7dayValue.Location = New System.Drawing.Point(0, 63)
        Me.lblET_7dayValue.Name = "lblET_7dayValue"
        Me.lblET_7dayValue.Size = New System.Drawing.Size(156, 21)
        Me.lblET_7dayValue.TabIndex = 72
        Me.lblET_7dayValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblET_2dayValue
        '
        Me.lblET_2dayValue.BackColor = System.Drawing.Color.White
        Me.lblET_2dayValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblET_2dayValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblET_2dayValue.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblET_2dayValue.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblET_2dayValue.Location = New System.Drawing.Point(0, 42)
        Me.lblET_2dayValue.Name = "lblET_2dayValue"
        Me.lblET_2dayValue.Size = New System.Drawing.Size(156, 21)
        Me.lblET_2dayValue.TabIndex = 67
        Me.lblET_2dayValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblET_YesterdayValue
        '
        Me.lblET_YesterdayValue.BackColor = System.Drawing.Color.White
        Me.lblET_YesterdayValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblET_YesterdayValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblET_YesterdayValue.Location = New System.Drawing.Point(0, 21)
        Me.lblET_YesterdayValue.Name = "lblET_YesterdayValue"
        Me.lblET_YesterdayValue.Size = New System.Drawing.Size(156, 21)
        Me.lblET_YesterdayValue.TabIndex = 61
        Me.lblET_YesterdayValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblET_TodayValue
        '
        Me.lblET_TodayValue.BackColor = System.Drawing.Color.White
        Me.lblET_TodayValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblET_TodayValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblET_TodayValue.Location = New System.Drawing.Point(0, 0)
        Me.lblET_TodayValue.Name = "lblET_TodayValue"
        Me.lblET_TodayValue.Size = New System.Drawing.Size(156, 21)
        Me.lblET_TodayValue.TabIndex = 60
        Me.lblET_TodayValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(137, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(152, 15)
        Me.ProgressBar1.TabIndex = 77
        '
        'lblETTotals
        '
        Me.lblETTotals.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblETTotals.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblETTotals.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblETTotals.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblETTotals.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblETTotals.Location = New System.Drawing.Point(0, 0)
        Me.lblETTotals.Name = "lblETTotals"
        Me.lblETTotals.Size = New System.Drawing.Size(295, 22)
        Me.lblETTotals.TabIndex = 40
        Me.lblETTotals.Text = GenericCommManager.I18n.GetString("CTLE_ETDATAT_1383")
        Me.lblETTotals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkSepETLog
        '
        Me.chkSepETLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSepETLog.AutoSize = True
        Me.chkSepETLog.BackColor = System.Drawing.Color.Gainsboro
        Me.chkSepETLog.Location = New System.Drawing.Point(176, 66)
        Me.chkSepETLog.Name = "chkSepETLog"
        Me.chkSepETLog.Size = New System.Drawing.Size(101, 17)
        Me.chkSepETLog.TabIndex = 59
        Me.chkSepETLog.Text = GenericCommManager.I18n.GetString("CTLE_SEPARTE_1384")
        Me.chkSepETLog.UseVisualStyleBackColor = False
        Me.chkSepETLog.Visible = False
        '
        'pnlManualETandRain
        '
        Me.pnlManualETandRain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlManualETandRain.Location = New System.Drawing.Point(0, 32)
        Me.pnlManualETandRain.Name = "pnlManualETandRain"
        Me.pnlManualETandRain.Size = New System.Drawing.Size(840, 215)
        Me.pnlManualETandRain.TabIndex = 48
        '
        'pnlETMode
        '
        Me.pnlETMode.Controls.Add(Me.pnlManualET)
        Me.pnlETMode.Controls.Add(Me.Splitter8)
        Me.pnlETMode.Controls.Add(Me.pnlAssignmentMode)
        Me.pnlETMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlETMode.Location = New System.Drawing.Point(300, 0)
        Me.pnlETMode.Name = "pnlETMode"
        Me.pnlETMode.Size = New System.Drawing.Size(540, 215)
        Me.pnlETMode.TabIndex = 52
        '
        'pnlManualET
        '
        Me.pnlManualET.Controls.Add(Me.pnlETMinMax)
        Me.pnlManualET.Controls.Add(Me.splContManualET)
        Me.pnlManualET.Controls.Add(Me.Label1)
        Me.pnlManualET.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlManualET.Location = New System.Drawing.Point(0, 89)
        Me.pnlManualET.Name = "pnlManualET"
        Me.pnlManualET.Size = New System.Drawing.Size(540, 126)
        Me.pnlManualET.TabIndex = 45
        '
        'pnlETMinMax
        '
        Me.pnlETMinMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlETMinMax.Controls.Add(Me.pnlETMinMaxCheck)
        Me.pnlETMinMax.Controls.Add(Me.Splitter3)
        Me.pnlETMinMax.Controls.Add(Me.lblETMinMax)
        Me.pnlETMinMax.Controls.Add(Me.Splitter6)
        Me.pnlETMinMax.Controls.Add(Me.lblMinRate)
        Me.pnlETMinMax.Controls.Add(Me.udMinRate)
        Me.pnlETMinMax.Controls.Add(Me.lblMaxRate)
        Me.pnlETMinMax.Controls.Add(Me.udMaxRate)
        Me.pnlETMinMax.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlETMinMax.Location = New System.Drawing.Point(0, 104)
        Me.pnlETMinMax.Name = "pnlETMinMax"
        Me.pnlETMinMax.Size = New System.Drawing.Size(540, 22)
        Me.pnlETMinMax.TabIndex = 57
        '
        'pnlETMinMaxCheck
        '
        Me.pnlETMinMaxCheck.Controls.Add(Me.chkEnforceMinMax)
        Me.pnlETMinMaxCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlETMinMaxCheck.Location = New System.Drawing.Point(87, 0)
        Me.pnlETMinMaxCheck.Name = "pnlETMinMaxCheck"
        Me.pnlETMinMaxCheck.Size = New System.Drawing.Size(189, 20)
        Me.pnlETMinMaxCheck.TabIndex = 74
        '
        'chkEnforceMinMax
        '
        Me.chkEnforceMinMax.AutoSize = True
        Me.chkEnforceMinMax.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnforceMinMax.ForeColor = System.Drawing.Color.Navy
        Me.chkEnforceMinMax.Location = New System.Drawing.Point(7, 3)
        Me.chkEnforceMinMax.Name = "chkEnforceMinMax"
        Me.chkEnforceMinMax.Size = New System.Drawing.Size(123, 17)
        Me.chkEnforceMinMax.TabIndex = 58
        Me.chkEnforceMinMax.Text = GenericCommManager.I18n.GetString("CTLE_ENFORCE_1385")
        Me.ToolTip1.SetToolTip(Me.chkEnforceMinMax, GenericCommManager.I18n.GetString("CTLE_CHECKIN_1388"))
        Me.chkEnforceMinMax.UseVisualStyleBackColor = True
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(82, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(5, 20)
        Me.Splitter3.TabIndex = 73
        Me.Splitter3.TabStop = False
        '
        'lblETMinMax
        '
        Me.lblETMinMax.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblETMinMax.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblETMinMax.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblETMinMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblETMinMax.Location = New System.Drawing.Point(0, 0)
        Me.lblETMinMax.Name = "lblETMinMax"
        Me.lblETMinMax.Size = New System.Drawing.Size(82, 20)
        Me.lblETMinMax.TabIndex = 72
        Me.lblETMinMax.Text = GenericCommManager.I18n.GetString("CTLE_ETMINMA_1389")
        Me.lblETMinMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter6
        '
        Me.Splitter6.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter6.Enabled = False
        Me.Splitter6.Location = New System.Drawing.Point(276, 0)
        Me.Splitter6.Name = "Splitter6"
        Me.Splitter6.Size = New System.Drawing.Size(5, 20)
        Me.Splitter6.TabIndex = 68
        Me.Splitter6.TabStop = False
        '
        'lblMinRate
        '
        Me.lblMinRate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMinRate.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblMinRate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinRate.Location = New System.Drawing.Point(281, 0)
        Me.lblMinRate.Name = "lblMinRate"
        Me.lblMinRate.Size = New System.Drawing.Size(68, 20)
        Me.lblMinRate.TabIndex = 67
        Me.lblMinRate.Text = GenericCommManager.I18n.GetString("CTLE_MINRATE_1390")
        Me.lblMinRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udMinRate
        '
        Me.udMinRate.DecimalPlaces = 2
        Me.udMinRate.Dock = System.Windows.Forms.DockStyle.Right
        Me.udMinRate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.udMinRate.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.udMinRate.Location = New System.Drawing.Point(349, 0)
        Me.udMinRate.Maximum = New Decimal(New Integer() {20, 0, 0, 65536})
        Me.udMinRate.Name = "udMinRate"
        Me.udMinRate.Size = New System.Drawing.Size(60, 21)
        Me.udMinRate.TabIndex = 66
        Me.udMinRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblMaxRate
        '
        Me.lblMaxRate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMaxRate.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblMaxRate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxRate.Location = New System.Drawing.Point(409, 0)
        Me.lblMaxRate.Name = "lblMaxRate"
        Me.lblMaxRate.Size = New System.Drawing.Size(67, 20)
        Me.lblMaxRate.TabIndex = 65
        Me.lblMaxRate.Text = GenericCommManager.I18n.GetString("CTLE_MAXRATE_1391")
        Me.lblMaxRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udMaxRate
        '
        Me.udMaxRate.DecimalPlaces = 2
        Me.udMaxRate.Dock = System.Windows.Forms.DockStyle.Right
        Me.udMaxRate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.udMaxRate.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.udMaxRate.Location = New System.Drawing.Point(476, 0)
        Me.udMaxRate.Maximum = New Decimal(New Integer() {20, 0, 0, 65536})
        Me.udMaxRate.Name = "udMaxRate"
        Me.udMaxRate.Size = New System.Drawing.Size(62, 21)
        Me.udMaxRate.TabIndex = 62
        Me.udMaxRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'splContManualET
        '
        Me.splContManualET.Dock = System.Windows.Forms.DockStyle.Top
        Me.splContManualET.Location = New System.Drawing.Point(0, 20)
        Me.splContManualET.Name = "splContManualET"
        '
        'splContManualET.Panel1
        '
        Me.splContManualET.Panel1.Controls.Add(Me.chkSepETLog)
        Me.splContManualET.Panel1.Controls.Add(Me.lbl24Hour)
        Me.splContManualET.Panel1.Controls.Add(Me.lblComputedETRate)
        Me.splContManualET.Panel1.Controls.Add(Me.lblManualRainAccumulation)
        Me.splContManualET.Panel1.Controls.Add(Me.lblManualETAccumulation)
        Me.splContManualET.Panel1MinSize = 200
        '
        'splContManualET.Panel2
        '
        Me.splContManualET.Panel2.Controls.Add(Me.ud24ManualETRate)
        Me.splContManualET.Panel2.Controls.Add(Me.lblETCoastValue)
        Me.splContManualET.Panel2.Controls.Add(Me.Panel1)
        Me.splContManualET.Panel2.Controls.Add(Me.pnlExtraET)
        Me.splContManualET.Size = New System.Drawing.Size(540, 84)
        Me.splContManualET.SplitterDistance = 280
        Me.splContManualET.TabIndex = 56
        '
        'lbl24Hour
        '
        Me.lbl24Hour.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lbl24Hour.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl24Hour.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl24Hour.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl24Hour.Location = New System.Drawing.Point(0, 63)
        Me.lbl24Hour.Name = "lbl24Hour"
        Me.lbl24Hour.Size = New System.Drawing.Size(280, 21)
        Me.lbl24Hour.TabIndex = 53
        Me.lbl24Hour.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblComputedETRate
        '
        Me.lblComputedETRate.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblComputedETRate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblComputedETRate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblComputedETRate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComputedETRate.Location = New System.Drawing.Point(0, 42)
        Me.lblComputedETRate.Name = "lblComputedETRate"
        Me.lblComputedETRate.Size = New System.Drawing.Size(280, 21)
        Me.lblComputedETRate.TabIndex = 52
        Me.lblComputedETRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblManualRainAccumulation
        '
        Me.lblManualRainAccumulation.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblManualRainAccumulation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblManualRainAccumulation.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblManualRainAccumulation.Location = New System.Drawing.Point(0, 21)
        Me.lblManualRainAccumulation.Name = "lblManualRainAccumulation"
        Me.lblManualRainAccumulation.Size = New System.Drawing.Size(280, 21)
        Me.lblManualRainAccumulation.TabIndex = 45
        Me.lblManualRainAccumulation.Text = GenericCommManager.I18n.GetString("CTLE_ADDITIO_1392")
        Me.lblManualRainAccumulation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblManualETAccumulation
        '
        Me.lblManualETAccumulation.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblManualETAccumulation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblManualETAccumulation.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblManualETAccumulation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblManualETAccumulation.Location = New System.Drawing.Point(0, 0)
        Me.lblManualETAccumulation.Name = "lblManualETAccumulation"
        Me.lblManualETAccumulation.Size = New System.Drawing.Size(280, 21)
        Me.lblManualETAccumulation.TabIndex = 44
        Me.lblManualETAccumulation.Text = GenericCommManager.I18n.GetString("CTLE_ADDITIO_1393")
        Me.lblManualETAccumulation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ud24ManualETRate
        '
        Me.ud24ManualETRate.DecimalPlaces = 2
        Me.ud24ManualETRate.Dock = System.Windows.Forms.DockStyle.Top
        Me.ud24ManualETRate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ud24ManualETRate.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.ud24ManualETRate.Location = New System.Drawing.Point(0, 61)
        Me.ud24ManualETRate.Maximum = New Decimal(New Integer() {20, 0, 0, 65536})
        Me.ud24ManualETRate.Name = "ud24ManualETRate"
        Me.ud24ManualETRate.Size = New System.Drawing.Size(256, 21)
        Me.ud24ManualETRate.TabIndex = 74
        Me.ud24ManualETRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblETCoastValue
        '
        Me.lblETCoastValue.BackColor = System.Drawing.Color.White
        Me.lblETCoastValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblETCoastValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblETCoastValue.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblETCoastValue.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblETCoastValue.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblETCoastValue.Location = New System.Drawing.Point(0, 40)
        Me.lblETCoastValue.Name = "lblETCoastValue"
        Me.lblETCoastValue.Size = New System.Drawing.Size(256, 21)
        Me.lblETCoastValue.TabIndex = 73
        Me.lblETCoastValue.Text = "0.15"
        Me.lblETCoastValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.udExtraRainToApplyOnce)
        Me.Panel1.Controls.Add(Me.btnApplyExtraRain)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(256, 20)
        Me.Panel1.TabIndex = 59
        '
        'udExtraRainToApplyOnce
        '
        Me.udExtraRainToApplyOnce.DecimalPlaces = 2
        Me.udExtraRainToApplyOnce.Dock = System.Windows.Forms.DockStyle.Fill
        Me.udExtraRainToApplyOnce.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.udExtraRainToApplyOnce.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.udExtraRainToApplyOnce.Location = New System.Drawing.Point(0, 0)
        Me.udExtraRainToApplyOnce.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.udExtraRainToApplyOnce.Name = "udExtraRainToApplyOnce"
        Me.udExtraRainToApplyOnce.Size = New System.Drawing.Size(193, 21)
        Me.udExtraRainToApplyOnce.TabIndex = 3
        Me.udExtraRainToApplyOnce.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnApplyExtraRain
        '
        Me.btnApplyExtraRain.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnApplyExtraRain.Location = New System.Drawing.Point(193, 0)
        Me.btnApplyExtraRain.Name = "btnApplyExtraRain"
        Me.btnApplyExtraRain.Size = New System.Drawing.Size(63, 20)
        Me.btnApplyExtraRain.TabIndex = 2
        Me.btnApplyExtraRain.Text = GenericCommManager.I18n.GetString("TEST_APPLY_230")
        Me.btnApplyExtraRain.UseVisualStyleBackColor = True
        '
        'pnlExtraET
        '
        Me.pnlExtraET.Controls.Add(Me.udExtraETToApplyOnce)
        Me.pnlExtraET.Controls.Add(Me.btnApplyExtraET)
        Me.pnlExtraET.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExtraET.Location = New System.Drawing.Point(0, 0)
        Me.pnlExtraET.Name = "pnlExtraET"
        Me.pnlExtraET.Size = New System.Drawing.Size(256, 20)
        Me.pnlExtraET.TabIndex = 55
        '
        'udExtraETToApplyOnce
        '
        Me.udExtraETToApplyOnce.DecimalPlaces = 2
        Me.udExtraETToApplyOnce.Dock = System.Windows.Forms.DockStyle.Fill
        Me.udExtraETToApplyOnce.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.udExtraETToApplyOnce.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.udExtraETToApplyOnce.Location = New System.Drawing.Point(0, 0)
        Me.udExtraETToApplyOnce.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.udExtraETToApplyOnce.Name = "udExtraETToApplyOnce"
        Me.udExtraETToApplyOnce.Size = New System.Drawing.Size(193, 21)
        Me.udExtraETToApplyOnce.TabIndex = 3
        Me.udExtraETToApplyOnce.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnApplyExtraET
        '
        Me.btnApplyExtraET.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnApplyExtraET.Location = New System.Drawing.Point(193, 0)
        Me.btnApplyExtraET.Name = "btnApplyExtraET"
        Me.btnApplyExtraET.Size = New System.Drawing.Size(63, 20)
        Me.btnApplyExtraET.TabIndex = 2
        Me.btnApplyExtraET.Text = GenericCommManager.I18n.GetString("TEST_APPLY_230")
        Me.btnApplyExtraET.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(540, 20)
        Me.Label1.TabIndex = 55
        Me.Label1.Text = GenericCommManager.I18n.GetString("CTLE_MANUALE_1394")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter8
        '
        Me.Splitter8.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter8.Enabled = False
        Me.Splitter8.Location = New System.Drawing.Point(0, 84)
        Me.Splitter8.Name = "Splitter8"
        Me.Splitter8.Size = New System.Drawing.Size(540, 5)
        Me.Splitter8.TabIndex = 44
        Me.Splitter8.TabStop = False
        '
        'pnlAssignmentMode
        '
        Me.pnlAssignmentMode.Controls.Add(Me.lblFiller)
        Me.pnlAssignmentMode.Controls.Add(Me.pnlETModeOptions)
        Me.pnlAssignmentMode.Controls.Add(Me.pnlAssignmentMessage)
        Me.pnlAssignmentMode.Controls.Add(Me.pnlLock)
        Me.pnlAssignmentMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAssignmentMode.Location = New System.Drawing.Point(0, 0)
        Me.pnlAssignmentMode.Name = "pnlAssignmentMode"
        Me.pnlAssignmentMode.Size = New System.Drawing.Size(540, 84)
        Me.pnlAssignmentMode.TabIndex = 41
        '
        'lblFiller
        '
        Me.lblFiller.BackColor = System.Drawing.SystemColors.Control
        Me.lblFiller.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFiller.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFiller.Location = New System.Drawing.Point(0, 74)
        Me.lblFiller.Name = "lblFiller"
        Me.lblFiller.Size = New System.Drawing.Size(540, 10)
        Me.lblFiller.TabIndex = 49
        Me.lblFiller.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlETModeOptions
        '
        Me.pnlETModeOptions.Controls.Add(Me.pnlModeOpts)
        Me.pnlETModeOptions.Controls.Add(Me.lblMode)
        Me.pnlETModeOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlETModeOptions.Location = New System.Drawing.Point(0, 51)
        Me.pnlETModeOptions.Name = "pnlETModeOptions"
        Me.pnlETModeOptions.Size = New System.Drawing.Size(540, 23)
        Me.pnlETModeOptions.TabIndex = 48
        '
        'pnlModeOpts
        '
        Me.pnlModeOpts.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlModeOpts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlModeOpts.Controls.Add(Me.lblModeMessage)
        Me.pnlModeOpts.Controls.Add(Me.optManual)
        Me.pnlModeOpts.Controls.Add(Me.optAuto)
        Me.pnlModeOpts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlModeOpts.Location = New System.Drawing.Point(56, 0)
        Me.pnlModeOpts.Name = "pnlModeOpts"
        Me.pnlModeOpts.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlModeOpts.Size = New System.Drawing.Size(484, 23)
        Me.pnlModeOpts.TabIndex = 42
        '
        'lblModeMessage
        '
        Me.lblModeMessage.BackColor = System.Drawing.Color.White
        Me.lblModeMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblModeMessage.Location = New System.Drawing.Point(143, 2)
        Me.lblModeMessage.Name = "lblModeMessage"
        Me.lblModeMessage.Size = New System.Drawing.Size(335, 15)
        Me.lblModeMessage.TabIndex = 42
        Me.lblModeMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optManual
        '
        Me.optManual.AutoSize = True
        Me.optManual.Dock = System.Windows.Forms.DockStyle.Left
        Me.optManual.Location = New System.Drawing.Point(66, 2)
        Me.optManual.Name = "optManual"
        Me.optManual.Size = New System.Drawing.Size(77, 15)
        Me.optManual.TabIndex = 41
        Me.optManual.Text = GenericCommManager.I18n.GetString("CTLE_MANUALE_1395")
        Me.optManual.UseVisualStyleBackColor = True
        '
        'optAuto
        '
        Me.optAuto.AutoSize = True
        Me.optAuto.Checked = True
        Me.optAuto.Dock = System.Windows.Forms.DockStyle.Left
        Me.optAuto.Location = New System.Drawing.Point(2, 2)
        Me.optAuto.Name = "optAuto"
        Me.optAuto.Size = New System.Drawing.Size(64, 15)
        Me.optAuto.TabIndex = 40
        Me.optAuto.TabStop = True
        Me.optAuto.Text = GenericCommManager.I18n.GetString("CTLE_AUTOET_1396")
        Me.optAuto.UseVisualStyleBackColor = True
        '
        'lblMode
        '
        Me.lblMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMode.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.Location = New System.Drawing.Point(0, 0)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(56, 23)
        Me.lblMode.TabIndex = 41
        Me.lblMode.Text = GenericCommManager.I18n.GetString("CTLC_MODE_1282")
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlAssignmentMessage
        '
        Me.pnlAssignmentMessage.Controls.Add(Me.lblAssignmentMessage)
        Me.pnlAssignmentMessage.Controls.Add(Me.picBox)
        Me.pnlAssignmentMessage.Controls.Add(Me.chkUseParent)
        Me.pnlAssignmentMessage.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAssignmentMessage.Location = New System.Drawing.Point(0, 30)
        Me.pnlAssignmentMessage.Name = "pnlAssignmentMessage"
        Me.pnlAssignmentMessage.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlAssignmentMessage.Size = New System.Drawing.Size(540, 21)
        Me.pnlAssignmentMessage.TabIndex = 47
        '
        'lblAssignmentMessage
        '
        Me.lblAssignmentMessage.BackColor = System.Drawing.Color.White
        Me.lblAssignmentMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAssignmentMessage.Location = New System.Drawing.Point(176, 2)
        Me.lblAssignmentMessage.Name = "lblAssignmentMessage"
        Me.lblAssignmentMessage.Size = New System.Drawing.Size(362, 17)
        Me.lblAssignmentMessage.TabIndex = 3
        Me.lblAssignmentMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picBox
        '
        Me.picBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.picBox.Image = CType(resources.GetObject("picBox.Image"), System.Drawing.Image)
        Me.picBox.Location = New System.Drawing.Point(147, 2)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(29, 17)
        Me.picBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picBox.TabIndex = 2
        Me.picBox.TabStop = False
        '
        'chkUseParent
        '
        Me.chkUseParent.AutoSize = True
        Me.chkUseParent.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkUseParent.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseParent.Location = New System.Drawing.Point(2, 2)
        Me.chkUseParent.Name = "chkUseParent"
        Me.chkUseParent.Size = New System.Drawing.Size(145, 17)
        Me.chkUseParent.TabIndex = 1
        Me.chkUseParent.Text = GenericCommManager.I18n.GetString("CTLE_LOCKWIT_1397")
        Me.chkUseParent.UseVisualStyleBackColor = True
        '
        'pnlLock
        '
        Me.pnlLock.Controls.Add(Me.pnlLockOptions)
        Me.pnlLock.Controls.Add(Me.lblAssignment)
        Me.pnlLock.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLock.Location = New System.Drawing.Point(0, 0)
        Me.pnlLock.Name = "pnlLock"
        Me.pnlLock.Size = New System.Drawing.Size(540, 30)
        Me.pnlLock.TabIndex = 44
        '
        'pnlLockOptions
        '
        Me.pnlLockOptions.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlLockOptions.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLockOptions.Controls.Add(Me.toolStripAssignment)
        Me.pnlLockOptions.Controls.Add(Me.pnlDepletion)
        Me.pnlLockOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLockOptions.Location = New System.Drawing.Point(56, 0)
        Me.pnlLockOptions.Name = "pnlLockOptions"
        Me.pnlLockOptions.Size = New System.Drawing.Size(484, 30)
        Me.pnlLockOptions.TabIndex = 43
        '
        'toolStripAssignment
        '
        Me.toolStripAssignment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolStripAssignment.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbarBtnLock, Me.ToolStripSeparator6, Me.ToolStripSeparator7, Me.tbarLblAssignment, Me.ToolStripSeparator8, Me.tbarLblLockStatus, Me.ToolStripSeparator9})
        Me.toolStripAssignment.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.toolStripAssignment.Location = New System.Drawing.Point(0, 0)
        Me.toolStripAssignment.Name = "toolStripAssignment"
        Me.toolStripAssignment.Size = New System.Drawing.Size(368, 26)
        Me.toolStripAssignment.TabIndex = 4
        Me.toolStripAssignment.Text = "ToolStrip2"
        '
        'tbarBtnLock
        '
        Me.tbarBtnLock.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbarBtnLock.Image = CType(resources.GetObject("tbarBtnLock.Image"), System.Drawing.Image)
        Me.tbarBtnLock.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnLock.Name = "tbarBtnLock"
        Me.tbarBtnLock.Size = New System.Drawing.Size(23, 23)
        Me.tbarBtnLock.ToolTipText = GenericCommManager.I18n.GetString("CTLE_CLICKTO_1398")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 26)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 26)
        '
        'tbarLblAssignment
        '
        Me.tbarLblAssignment.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_TAHOMA_5"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbarLblAssignment.Name = "tbarLblAssignment"
        Me.tbarLblAssignment.Size = New System.Drawing.Size(125, 23)
        Me.tbarLblAssignment.Text = GenericCommManager.I18n.GetString("CTLE_ETSOURC_1399")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 26)
        '
        'tbarLblLockStatus
        '
        Me.tbarLblLockStatus.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_TAHOMA_5"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbarLblLockStatus.Name = "tbarLblLockStatus"
        Me.tbarLblLockStatus.Size = New System.Drawing.Size(65, 23)
        Me.tbarLblLockStatus.Text = GenericCommManager.I18n.GetString("CTLE_LOCKED_2193")
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 26)
        '
        'pnlDepletion
        '
        Me.pnlDepletion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDepletion.Controls.Add(Me.lblDepletion)
        Me.pnlDepletion.Controls.Add(Me.txtBoxDepletion)
        Me.pnlDepletion.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlDepletion.Location = New System.Drawing.Point(368, 0)
        Me.pnlDepletion.Name = "pnlDepletion"
        Me.pnlDepletion.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlDepletion.Size = New System.Drawing.Size(112, 26)
        Me.pnlDepletion.TabIndex = 3
        '
        'lblDepletion
        '
        Me.lblDepletion.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblDepletion.Location = New System.Drawing.Point(-1, 2)
        Me.lblDepletion.Name = "lblDepletion"
        Me.lblDepletion.Size = New System.Drawing.Size(67, 20)
        Me.lblDepletion.TabIndex = 4
        Me.lblDepletion.Text = GenericCommManager.I18n.GetString("CTLE_DEPLETI_1400")
        Me.lblDepletion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lblDepletion, GenericCommManager.I18n.GetString("CTLE_ALLOWAB_1401"))
        '
        'txtBoxDepletion
        '
        Me.txtBoxDepletion.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtBoxDepletion.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBoxDepletion.Location = New System.Drawing.Point(66, 2)
        Me.txtBoxDepletion.Name = "txtBoxDepletion"
        Me.txtBoxDepletion.Size = New System.Drawing.Size(42, 20)
        Me.txtBoxDepletion.TabIndex = 1
        Me.txtBoxDepletion.Text = "75"
        Me.txtBoxDepletion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblAssignment
        '
        Me.lblAssignment.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAssignment.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblAssignment.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssignment.Location = New System.Drawing.Point(0, 0)
        Me.lblAssignment.Name = "lblAssignment"
        Me.lblAssignment.Size = New System.Drawing.Size(56, 30)
        Me.lblAssignment.TabIndex = 42
        Me.lblAssignment.Text = GenericCommManager.I18n.GetString("FRMC_TYPE_301")
        Me.lblAssignment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "etsourceparent.ico")
        Me.ImageList1.Images.SetKeyName(3, "etdependent.ico")
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 247)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(840, 5)
        Me.Splitter4.TabIndex = 49
        Me.Splitter4.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pnlETMode)
        Me.Panel2.Controls.Add(Me.Splitter5)
        Me.Panel2.Controls.Add(Me.pnlValues)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 32)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(840, 215)
        Me.Panel2.TabIndex = 50
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(295, 0)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(5, 215)
        Me.Splitter5.TabIndex = 48
        Me.Splitter5.TabStop = False
        '
        '_ctlETandRainValues_Toolbars_Dock_Area_Left
        '
        Me._ctlETandRainValues_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlETandRainValues_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._ctlETandRainValues_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._ctlETandRainValues_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlETandRainValues_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 27)
        Me._ctlETandRainValues_Toolbars_Dock_Area_Left.Name = "_ctlETandRainValues_Toolbars_Dock_Area_Left"
        Me._ctlETandRainValues_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 225)
        Me._ctlETandRainValues_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me
        Me.UltraToolbarsManager1.ShowFullMenusDelay = 500
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        Appearance1.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        ButtonTool1.InstanceProps.AppearancesSmall.Appearance = Appearance1
        ButtonTool1.InstanceProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance2.Image = CType(resources.GetObject("Appearance2.Image"), Object)
        ButtonTool2.InstanceProps.AppearancesSmall.Appearance = Appearance2
        ButtonTool2.InstanceProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance3.Image = CType(resources.GetObject("Appearance3.Image"), Object)
        ButtonTool3.InstanceProps.AppearancesSmall.Appearance = Appearance3
        ButtonTool3.InstanceProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        ButtonTool4.InstanceProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        ButtonTool8.InstanceProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, ButtonTool5, ButtonTool6, ButtonTool7, ButtonTool8})
        UltraToolbar1.Text = GenericCommManager.I18n.GetString("CTLE_ULTRATO_2082")
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        Me.UltraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.AllowFloating = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.[False]
        ButtonTool9.SharedProps.Caption = GenericCommManager.I18n.GetString("CTLE_PLANTS_1370")
        ButtonTool10.SharedProps.Caption = GenericCommManager.I18n.GetString("CTLE_ETREPOR_1402")
        ButtonTool11.SharedProps.Caption = GenericCommManager.I18n.GetString("CTLE_STATION_1403")
        TextBoxTool1.SharedProps.Caption = GenericCommManager.I18n.GetString("CTLE_DEPLETI_1400")
        Appearance4.Image = CType(resources.GetObject("Appearance4.Image"), Object)
        ButtonTool12.SharedProps.AppearancesSmall.Appearance = Appearance4
        ButtonTool12.SharedProps.Caption = GenericCommManager.I18n.GetString("CTLE_MANUALI_1404")
        ButtonTool12.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance5.Image = CType(resources.GetObject("Appearance5.Image"), Object)
        ButtonTool13.SharedProps.AppearancesSmall.Appearance = Appearance5
        ButtonTool13.SharedProps.Caption = GenericCommManager.I18n.GetString("CTLE_HIDESHO_1405")
        ButtonTool13.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance6.Image = CType(resources.GetObject("Appearance6.Image"), Object)
        ButtonTool14.SharedProps.AppearancesSmall.Appearance = Appearance6
        ButtonTool14.SharedProps.Caption = GenericCommManager.I18n.GetString("CTLE_RUNTIME_1372")
        ButtonTool14.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance7.Image = CType(resources.GetObject("Appearance7.Image"), Object)
        ButtonTool15.SharedProps.AppearancesSmall.Appearance = Appearance7
        ButtonTool15.SharedProps.Caption = GenericCommManager.I18n.GetString("CTLE_GETETRA_1406")
        ButtonTool15.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Appearance8.Image = CType(resources.GetObject("Appearance8.Image"), Object)
        ButtonTool16.SharedProps.AppearancesSmall.Appearance = Appearance8
        ButtonTool16.SharedProps.Caption = GenericCommManager.I18n.GetString("CTLE_ETSOURC_1407")
        ButtonTool16.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool9, ButtonTool10, ButtonTool11, TextBoxTool1, ButtonTool12, ButtonTool13, ButtonTool14, ButtonTool15, ButtonTool16})
        '
        '_ctlETandRainValues_Toolbars_Dock_Area_Right
        '
        Me._ctlETandRainValues_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlETandRainValues_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._ctlETandRainValues_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._ctlETandRainValues_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlETandRainValues_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(840, 27)
        Me._ctlETandRainValues_Toolbars_Dock_Area_Right.Name = "_ctlETandRainValues_Toolbars_Dock_Area_Right"
        Me._ctlETandRainValues_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 225)
        Me._ctlETandRainValues_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_ctlETandRainValues_Toolbars_Dock_Area_Top
        '
        Me._ctlETandRainValues_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlETandRainValues_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._ctlETandRainValues_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._ctlETandRainValues_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlETandRainValues_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._ctlETandRainValues_Toolbars_Dock_Area_Top.Name = "_ctlETandRainValues_Toolbars_Dock_Area_Top"
        Me._ctlETandRainValues_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(840, 27)
        Me._ctlETandRainValues_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_ctlETandRainValues_Toolbars_Dock_Area_Bottom
        '
        Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 252)
        Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom.Name = "_ctlETandRainValues_Toolbars_Dock_Area_Bottom"
        Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(840, 0)
        Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'ctlETandRainValues
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnlManualETandRain)
        Me.Controls.Add(Me.Splitter4)
        Me.Controls.Add(Me.splTBar)
        Me.Controls.Add(Me._ctlETandRainValues_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._ctlETandRainValues_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._ctlETandRainValues_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._ctlETandRainValues_Toolbars_Dock_Area_Bottom)
        Me.Name = "ctlETandRainValues"
        Me.Size = New System.Drawing.Size(840, 252)
        Me.pnlValues.ResumeLayout(False)
        Me.spltContData.Panel1.ResumeLayout(False)
        Me.spltContData.Panel2.ResumeLayout(False)
        Me.spltContData.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlETMode.ResumeLayout(False)
        Me.pnlManualET.ResumeLayout(False)
        Me.pnlETMinMax.ResumeLayout(False)
        Me.pnlETMinMaxCheck.ResumeLayout(False)
        Me.pnlETMinMaxCheck.PerformLayout()
        CType(Me.udMinRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udMaxRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splContManualET.Panel1.ResumeLayout(False)
        Me.splContManualET.Panel1.PerformLayout()
        Me.splContManualET.Panel2.ResumeLayout(False)
        Me.splContManualET.ResumeLayout(False)
        CType(Me.ud24ManualETRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.udExtraRainToApplyOnce, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExtraET.ResumeLayout(False)
        CType(Me.udExtraETToApplyOnce, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAssignmentMode.ResumeLayout(False)
        Me.pnlETModeOptions.ResumeLayout(False)
        Me.pnlModeOpts.ResumeLayout(False)
        Me.pnlModeOpts.PerformLayout()
        Me.pnlAssignmentMessage.ResumeLayout(False)
        Me.pnlAssignmentMessage.PerformLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLock.ResumeLayout(False)
        Me.pnlLockOptions.ResumeLayout(False)
        Me.pnlLockOptions.PerformLayout()
        Me.toolStripAssignment.ResumeLayout(False)
        Me.toolStripAssignment.PerformLayout()
        Me.pnlDepletion.ResumeLayout(False)
        Me.pnlDepletion.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
