<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWaterdaySchedule
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnSun As System.Windows.Forms.Button
    Friend WithEvents btnMon As System.Windows.Forms.Button
    Friend WithEvents btnTue As System.Windows.Forms.Button
    Friend WithEvents btnWed As System.Windows.Forms.Button
    Friend WithEvents btnThu As System.Windows.Forms.Button
    Friend WithEvents btnFri As System.Windows.Forms.Button
    Friend WithEvents btnSat As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents radWeek As System.Windows.Forms.RadioButton
    Friend WithEvents lblIntervalDays As System.Windows.Forms.Label
    Friend WithEvents lblRemainingDays As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents nudRemainingDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudIntervalDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlDays As System.Windows.Forms.Panel
    Friend WithEvents pnlInterval As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlRadioButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlDayOptions As System.Windows.Forms.Panel
    Friend WithEvents lblNextdate As System.Windows.Forms.Label
    Friend WithEvents splLeft As System.Windows.Forms.Splitter
    Friend WithEvents pnlRightBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlNonWaterDays As System.Windows.Forms.Panel
    Friend WithEvents Ctl7DayOnOff1 As RenvaVio.ctl7DayOnOff
    Friend WithEvents lblIntervalWatering As System.Windows.Forms.Label
    Friend WithEvents lblDaysWatering As System.Windows.Forms.Label
    Friend WithEvents lblScheduleMode As System.Windows.Forms.Label
    Friend WithEvents lblNonWaterDaysByDayOfWeek As System.Windows.Forms.Label
    Friend WithEvents pnlOddEvenExclusion As System.Windows.Forms.Panel
    Friend WithEvents optNoWaterOnOddDAys As System.Windows.Forms.RadioButton
    Friend WithEvents optNoWaterOnEvenDays As System.Windows.Forms.RadioButton
    Friend WithEvents lblNonWaterDaysByOddEven As System.Windows.Forms.Label
    Friend WithEvents pnlType As System.Windows.Forms.Panel
    Friend WithEvents radInterval As System.Windows.Forms.RadioButton
    Friend WithEvents radOdd As System.Windows.Forms.RadioButton
    Friend WithEvents radEven As System.Windows.Forms.RadioButton
    Friend WithEvents pnlPadType As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents optNotSet As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWaterdaySchedule))
        Me.pnlDayOptions = New System.Windows.Forms.Panel
        Me.pnlRightBottom = New System.Windows.Forms.Panel
        Me.pnlOddEvenExclusion = New System.Windows.Forms.Panel
        Me.lblNonWaterDaysByOddEven = New System.Windows.Forms.Label
        Me.optNoWaterOnOddDAys = New System.Windows.Forms.RadioButton
        Me.optNoWaterOnEvenDays = New System.Windows.Forms.RadioButton
        Me.optNotSet = New System.Windows.Forms.RadioButton
        Me.pnlNonWaterDays = New System.Windows.Forms.Panel
        Me.lblNonWaterDaysByDayOfWeek = New System.Windows.Forms.Label
        Me.Ctl7DayOnOff1 = New RenvaVio.ctl7DayOnOff
        Me.pnlDays = New System.Windows.Forms.Panel
        Me.lblDaysWatering = New System.Windows.Forms.Label
        Me.btnMon = New System.Windows.Forms.Button
        Me.btnSun = New System.Windows.Forms.Button
        Me.btnThu = New System.Windows.Forms.Button
        Me.btnSat = New System.Windows.Forms.Button
        Me.btnWed = New System.Windows.Forms.Button
        Me.btnTue = New System.Windows.Forms.Button
        Me.btnFri = New System.Windows.Forms.Button
        Me.pnlInterval = New System.Windows.Forms.Panel
        Me.lblIntervalWatering = New System.Windows.Forms.Label
        Me.lblRemainingDays = New System.Windows.Forms.Label
        Me.nudRemainingDays = New System.Windows.Forms.NumericUpDown
        Me.lblIntervalDays = New System.Windows.Forms.Label
        Me.lblDays = New System.Windows.Forms.Label
        Me.nudIntervalDays = New System.Windows.Forms.NumericUpDown
        Me.splLeft = New System.Windows.Forms.Splitter
        Me.pnlRadioButtons = New System.Windows.Forms.Panel
        Me.pnlType = New System.Windows.Forms.Panel
        Me.radInterval = New System.Windows.Forms.RadioButton
        Me.radOdd = New System.Windows.Forms.RadioButton
        Me.radEven = New System.Windows.Forms.RadioButton
        Me.radWeek = New System.Windows.Forms.RadioButton
        Me.pnlPadType = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.lblScheduleMode = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.lblNextdate = New System.Windows.Forms.Label
        Me.pnlDayOptions.SuspendLayout()
        Me.pnlRightBottom.SuspendLayout()
        Me.pnlOddEvenExclusion.SuspendLayout()
        Me.pnlNonWaterDays.SuspendLayout()
        Me.pnlDays.SuspendLayout()
        Me.pnlInterval.SuspendLayout()
        CType(Me.nudRemainingDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudIntervalDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRadioButtons.SuspendLayout()
        Me.pnlType.SuspendLayout()
        Me.pnlPadType.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDayOptions
        '
        Me.pnlDayOptions.Controls.Add(Me.pnlRightBottom)
        Me.pnlDayOptions.Controls.Add(Me.pnlDays)
        Me.pnlDayOptions.Controls.Add(Me.pnlInterval)
        Me.pnlDayOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDayOptions.Location = New System.Drawing.Point(125, 0)
        Me.pnlDayOptions.Name = "pnlDayOptions"
        Me.pnlDayOptions.Size = New System.Drawing.Size(426, 403)
        Me.pnlDayOptions.TabIndex = 23
        '
        'pnlRightBottom
        '
        Me.pnlRightBottom.Controls.Add(Me.pnlOddEvenExclusion)
        Me.pnlRightBottom.Controls.Add(Me.pnlNonWaterDays)
        Me.pnlRightBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRightBottom.Location = New System.Drawing.Point(0, 154)
        Me.pnlRightBottom.Name = "pnlRightBottom"
        Me.pnlRightBottom.Size = New System.Drawing.Size(426, 249)
        Me.pnlRightBottom.TabIndex = 22
        Me.pnlRightBottom.Visible = False
        '
        'pnlOddEvenExclusion
        '
        Me.pnlOddEvenExclusion.Controls.Add(Me.lblNonWaterDaysByOddEven)
        Me.pnlOddEvenExclusion.Controls.Add(Me.optNoWaterOnOddDAys)
        Me.pnlOddEvenExclusion.Controls.Add(Me.optNoWaterOnEvenDays)
        Me.pnlOddEvenExclusion.Controls.Add(Me.optNotSet)
        Me.pnlOddEvenExclusion.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOddEvenExclusion.Location = New System.Drawing.Point(0, 176)
        Me.pnlOddEvenExclusion.Name = "pnlOddEvenExclusion"
        Me.pnlOddEvenExclusion.Size = New System.Drawing.Size(426, 55)
        Me.pnlOddEvenExclusion.TabIndex = 2
        '
        'lblNonWaterDaysByOddEven
        '
        Me.lblNonWaterDaysByOddEven.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblNonWaterDaysByOddEven.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNonWaterDaysByOddEven.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNonWaterDaysByOddEven.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNonWaterDaysByOddEven.Location = New System.Drawing.Point(0, 0)
        Me.lblNonWaterDaysByOddEven.Name = "lblNonWaterDaysByOddEven"
        Me.lblNonWaterDaysByOddEven.Size = New System.Drawing.Size(426, 19)
        Me.lblNonWaterDaysByOddEven.TabIndex = 6
        Me.lblNonWaterDaysByOddEven.Text = GenericCommManager.I18n.GetString("FRMW_NONWATE_1885")
        Me.lblNonWaterDaysByOddEven.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optNoWaterOnOddDAys
        '
        Me.optNoWaterOnOddDAys.Location = New System.Drawing.Point(152, 24)
        Me.optNoWaterOnOddDAys.Name = "optNoWaterOnOddDAys"
        Me.optNoWaterOnOddDAys.Size = New System.Drawing.Size(104, 24)
        Me.optNoWaterOnOddDAys.TabIndex = 5
        Me.optNoWaterOnOddDAys.Text = GenericCommManager.I18n.GetString("CTLR_ODDDAYS_1640")
        '
        'optNoWaterOnEvenDays
        '
        Me.optNoWaterOnEvenDays.Location = New System.Drawing.Point(280, 26)
        Me.optNoWaterOnEvenDays.Name = "optNoWaterOnEvenDays"
        Me.optNoWaterOnEvenDays.Size = New System.Drawing.Size(88, 24)
        Me.optNoWaterOnEvenDays.TabIndex = 4
        Me.optNoWaterOnEvenDays.Text = GenericCommManager.I18n.GetString("CTLR_EVENDAY_1641")
        '
        'optNotSet
        '
        Me.optNotSet.Location = New System.Drawing.Point(24, 24)
        Me.optNotSet.Name = "optNotSet"
        Me.optNotSet.Size = New System.Drawing.Size(104, 24)
        Me.optNotSet.TabIndex = 5
        Me.optNotSet.Text = GenericCommManager.I18n.GetString("MDLD_NOTSET_380")
        '
        'pnlNonWaterDays
        '
        Me.pnlNonWaterDays.Controls.Add(Me.lblNonWaterDaysByDayOfWeek)
        Me.pnlNonWaterDays.Controls.Add(Me.Ctl7DayOnOff1)
        Me.pnlNonWaterDays.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNonWaterDays.Location = New System.Drawing.Point(0, 0)
        Me.pnlNonWaterDays.Name = "pnlNonWaterDays"
        Me.pnlNonWaterDays.Size = New System.Drawing.Size(426, 176)
        Me.pnlNonWaterDays.TabIndex = 1
        '
        'lblNonWaterDaysByDayOfWeek
        '
        Me.lblNonWaterDaysByDayOfWeek.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblNonWaterDaysByDayOfWeek.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNonWaterDaysByDayOfWeek.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNonWaterDaysByDayOfWeek.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNonWaterDaysByDayOfWeek.Location = New System.Drawing.Point(0, 0)
        Me.lblNonWaterDaysByDayOfWeek.Name = "lblNonWaterDaysByDayOfWeek"
        Me.lblNonWaterDaysByDayOfWeek.Size = New System.Drawing.Size(426, 19)
        Me.lblNonWaterDaysByDayOfWeek.TabIndex = 2
        Me.lblNonWaterDaysByDayOfWeek.Text = GenericCommManager.I18n.GetString("FRMW_NONWATE_1886")
        Me.lblNonWaterDaysByDayOfWeek.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ctl7DayOnOff1
        '
        Me.Ctl7DayOnOff1.Location = New System.Drawing.Point(118, 20)
        Me.Ctl7DayOnOff1.Name = "Ctl7DayOnOff1"
        Me.Ctl7DayOnOff1.Program = Nothing
        Me.Ctl7DayOnOff1.Size = New System.Drawing.Size(176, 153)
        Me.Ctl7DayOnOff1.TabIndex = 1
        '
        'pnlDays
        '
        Me.pnlDays.Controls.Add(Me.lblDaysWatering)
        Me.pnlDays.Controls.Add(Me.btnMon)
        Me.pnlDays.Controls.Add(Me.btnSun)
        Me.pnlDays.Controls.Add(Me.btnThu)
        Me.pnlDays.Controls.Add(Me.btnSat)
        Me.pnlDays.Controls.Add(Me.btnWed)
        Me.pnlDays.Controls.Add(Me.btnTue)
        Me.pnlDays.Controls.Add(Me.btnFri)
        Me.pnlDays.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDays.Location = New System.Drawing.Point(0, 86)
        Me.pnlDays.Name = "pnlDays"
        Me.pnlDays.Size = New System.Drawing.Size(426, 68)
        Me.pnlDays.TabIndex = 19
        '
        'lblDaysWatering
        '
        Me.lblDaysWatering.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblDaysWatering.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDaysWatering.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDaysWatering.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDaysWatering.Location = New System.Drawing.Point(0, 0)
        Me.lblDaysWatering.Name = "lblDaysWatering"
        Me.lblDaysWatering.Size = New System.Drawing.Size(426, 19)
        Me.lblDaysWatering.TabIndex = 20
        Me.lblDaysWatering.Text = GenericCommManager.I18n.GetString("FRMW_DAYOFWE_1887")
        Me.lblDaysWatering.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnMon
        '
        Me.btnMon.Location = New System.Drawing.Point(77, 32)
        Me.btnMon.Name = "btnMon"
        Me.btnMon.Size = New System.Drawing.Size(48, 23)
        Me.btnMon.TabIndex = 6
        Me.btnMon.Text = GenericCommManager.I18n.GetString("CTLR_MON_1643")
        '
        'btnSun
        '
        Me.btnSun.Location = New System.Drawing.Point(29, 32)
        Me.btnSun.Name = "btnSun"
        Me.btnSun.Size = New System.Drawing.Size(48, 23)
        Me.btnSun.TabIndex = 5
        Me.btnSun.Text = GenericCommManager.I18n.GetString("CTLR_SUN_1644")
        '
        'btnThu
        '
        Me.btnThu.Location = New System.Drawing.Point(237, 32)
        Me.btnThu.Name = "btnThu"
        Me.btnThu.Size = New System.Drawing.Size(48, 23)
        Me.btnThu.TabIndex = 9
        Me.btnThu.Text = GenericCommManager.I18n.GetString("CTLR_THU_1645")
        '
        'btnSat
        '
        Me.btnSat.Location = New System.Drawing.Point(341, 32)
        Me.btnSat.Name = "btnSat"
        Me.btnSat.Size = New System.Drawing.Size(48, 23)
        Me.btnSat.TabIndex = 11
        Me.btnSat.Text = GenericCommManager.I18n.GetString("CTLR_SAT_1646")
        '
        'btnWed
        '
        Me.btnWed.Location = New System.Drawing.Point(181, 32)
        Me.btnWed.Name = "btnWed"
        Me.btnWed.Size = New System.Drawing.Size(48, 23)
        Me.btnWed.TabIndex = 8
        Me.btnWed.Text = GenericCommManager.I18n.GetString("CTLR_WED_1647")
        '
        'btnTue
        '
        Me.btnTue.Location = New System.Drawing.Point(133, 32)
        Me.btnTue.Name = "btnTue"
        Me.btnTue.Size = New System.Drawing.Size(48, 23)
        Me.btnTue.TabIndex = 7
        Me.btnTue.Text = GenericCommManager.I18n.GetString("CTLR_TUE_1648")
        '
        'btnFri
        '
        Me.btnFri.Location = New System.Drawing.Point(285, 32)
        Me.btnFri.Name = "btnFri"
        Me.btnFri.Size = New System.Drawing.Size(48, 23)
        Me.btnFri.TabIndex = 10
        Me.btnFri.Text = GenericCommManager.I18n.GetString("CTLR_FRI_2088")
        '
        'pnlInterval
        '
        Me.pnlInterval.Controls.Add(Me.lblIntervalWatering)
        Me.pnlInterval.Controls.Add(Me.lblRemainingDays)
        Me.pnlInterval.Controls.Add(Me.nudRemainingDays)
        Me.pnlInterval.Controls.Add(Me.lblIntervalDays)
        Me.pnlInterval.Controls.Add(Me.lblDays)
        Me.pnlInterval.Controls.Add(Me.nudIntervalDays)
        Me.pnlInterval.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInterval.Location = New System.Drawing.Point(0, 0)
        Me.pnlInterval.Name = "pnlInterval"
        Me.pnlInterval.Size = New System.Drawing.Size(426, 86)
        Me.pnlInterval.TabIndex = 20
        '
        'lblIntervalWatering
        '
        Me.lblIntervalWatering.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblIntervalWatering.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblIntervalWatering.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIntervalWatering.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIntervalWatering.Location = New System.Drawing.Point(0, 0)
        Me.lblIntervalWatering.Name = "lblIntervalWatering"
        Me.lblIntervalWatering.Size = New System.Drawing.Size(426, 19)
        Me.lblIntervalWatering.TabIndex = 19
        Me.lblIntervalWatering.Text = GenericCommManager.I18n.GetString("FRMW_INTERVA_1888")
        Me.lblIntervalWatering.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRemainingDays
        '
        Me.lblRemainingDays.Location = New System.Drawing.Point(6, 59)
        Me.lblRemainingDays.Name = "lblRemainingDays"
        Me.lblRemainingDays.Size = New System.Drawing.Size(131, 16)
        Me.lblRemainingDays.TabIndex = 13
        Me.lblRemainingDays.Text = GenericCommManager.I18n.GetString("FRMW_DAYSUNT_1889")
        Me.lblRemainingDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudRemainingDays
        '
        Me.nudRemainingDays.Location = New System.Drawing.Point(182, 59)
        Me.nudRemainingDays.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudRemainingDays.Name = "nudRemainingDays"
        Me.nudRemainingDays.Size = New System.Drawing.Size(72, 20)
        Me.nudRemainingDays.TabIndex = 18
        Me.nudRemainingDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIntervalDays
        '
        Me.lblIntervalDays.Location = New System.Drawing.Point(6, 27)
        Me.lblIntervalDays.Name = "lblIntervalDays"
        Me.lblIntervalDays.Size = New System.Drawing.Size(89, 16)
        Me.lblIntervalDays.TabIndex = 12
        Me.lblIntervalDays.Text = GenericCommManager.I18n.GetString("CTLR_WATEREV_1650")
        Me.lblIntervalDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDays
        '
        Me.lblDays.Location = New System.Drawing.Point(260, 30)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(48, 13)
        Me.lblDays.TabIndex = 16
        Me.lblDays.Text = GenericCommManager.I18n.GetString("CTLR_DAYS_1651")
        '
        'nudIntervalDays
        '
        Me.nudIntervalDays.Location = New System.Drawing.Point(182, 27)
        Me.nudIntervalDays.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudIntervalDays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudIntervalDays.Name = "nudIntervalDays"
        Me.nudIntervalDays.Size = New System.Drawing.Size(72, 20)
        Me.nudIntervalDays.TabIndex = 17
        Me.nudIntervalDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudIntervalDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'splLeft
        '
        Me.splLeft.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splLeft.Location = New System.Drawing.Point(120, 0)
        Me.splLeft.Name = "splLeft"
        Me.splLeft.Size = New System.Drawing.Size(5, 403)
        Me.splLeft.TabIndex = 4
        Me.splLeft.TabStop = False
        '
        'pnlRadioButtons
        '
        Me.pnlRadioButtons.Controls.Add(Me.pnlType)
        Me.pnlRadioButtons.Controls.Add(Me.pnlPadType)
        Me.pnlRadioButtons.Controls.Add(Me.lblScheduleMode)
        Me.pnlRadioButtons.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlRadioButtons.Location = New System.Drawing.Point(0, 0)
        Me.pnlRadioButtons.Name = "pnlRadioButtons"
        Me.pnlRadioButtons.Size = New System.Drawing.Size(120, 403)
        Me.pnlRadioButtons.TabIndex = 22
        '
        'pnlType
        '
        Me.pnlType.Controls.Add(Me.radInterval)
        Me.pnlType.Controls.Add(Me.radOdd)
        Me.pnlType.Controls.Add(Me.radEven)
        Me.pnlType.Controls.Add(Me.radWeek)
        Me.pnlType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlType.Location = New System.Drawing.Point(0, 29)
        Me.pnlType.Name = "pnlType"
        Me.pnlType.Padding = New System.Windows.Forms.Padding(10)
        Me.pnlType.Size = New System.Drawing.Size(120, 374)
        Me.pnlType.TabIndex = 6
        '
        'radInterval
        '
        Me.radInterval.Dock = System.Windows.Forms.DockStyle.Top
        Me.radInterval.Location = New System.Drawing.Point(10, 82)
        Me.radInterval.Name = "radInterval"
        Me.radInterval.Size = New System.Drawing.Size(100, 24)
        Me.radInterval.TabIndex = 6
        Me.radInterval.Text = GenericCommManager.I18n.GetString("FRMW_INTERVA_1890")
        '
        'radOdd
        '
        Me.radOdd.Dock = System.Windows.Forms.DockStyle.Top
        Me.radOdd.Location = New System.Drawing.Point(10, 58)
        Me.radOdd.Name = "radOdd"
        Me.radOdd.Size = New System.Drawing.Size(100, 24)
        Me.radOdd.TabIndex = 5
        Me.radOdd.Text = GenericCommManager.I18n.GetString("FRMW_ODDDAYS_1891")
        '
        'radEven
        '
        Me.radEven.Dock = System.Windows.Forms.DockStyle.Top
        Me.radEven.Location = New System.Drawing.Point(10, 34)
        Me.radEven.Name = "radEven"
        Me.radEven.Size = New System.Drawing.Size(100, 24)
        Me.radEven.TabIndex = 4
        Me.radEven.Text = GenericCommManager.I18n.GetString("FRMW_EVENDAY_1892")
        '
        'radWeek
        '
        Me.radWeek.Dock = System.Windows.Forms.DockStyle.Top
        Me.radWeek.Location = New System.Drawing.Point(10, 10)
        Me.radWeek.Name = "radWeek"
        Me.radWeek.Size = New System.Drawing.Size(100, 24)
        Me.radWeek.TabIndex = 0
        Me.radWeek.Text = GenericCommManager.I18n.GetString("CTLR_DAYOFWE_1652")
        '
        'pnlPadType
        '
        Me.pnlPadType.Controls.Add(Me.Splitter1)
        Me.pnlPadType.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPadType.Location = New System.Drawing.Point(0, 19)
        Me.pnlPadType.Name = "pnlPadType"
        Me.pnlPadType.Size = New System.Drawing.Size(120, 10)
        Me.pnlPadType.TabIndex = 5
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 5)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(120, 5)
        Me.Splitter1.TabIndex = 6
        Me.Splitter1.TabStop = False
        '
        'lblScheduleMode
        '
        Me.lblScheduleMode.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblScheduleMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblScheduleMode.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScheduleMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblScheduleMode.Location = New System.Drawing.Point(0, 0)
        Me.lblScheduleMode.Name = "lblScheduleMode"
        Me.lblScheduleMode.Size = New System.Drawing.Size(120, 19)
        Me.lblScheduleMode.TabIndex = 4
        Me.lblScheduleMode.Text = GenericCommManager.I18n.GetString("FRMW_SCHEDUL_1893")
        Me.lblScheduleMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(450, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 427)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(551, 40)
        Me.pnlBottom.TabIndex = 2
        '
        'lblNextdate
        '
        Me.lblNextdate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNextdate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblNextdate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNextdate.Location = New System.Drawing.Point(0, 403)
        Me.lblNextdate.Name = "lblNextdate"
        Me.lblNextdate.Size = New System.Drawing.Size(551, 24)
        Me.lblNextdate.TabIndex = 5
        Me.lblNextdate.Text = GenericCommManager.I18n.GetString("FRMW_NEXTWAT_1894")
        Me.lblNextdate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmWaterdaySchedule
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(551, 467)
        Me.Controls.Add(Me.pnlDayOptions)
        Me.Controls.Add(Me.splLeft)
        Me.Controls.Add(Me.pnlRadioButtons)
        Me.Controls.Add(Me.lblNextdate)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWaterdaySchedule"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = GenericCommManager.I18n.GetString("FRMW_SETDAYS_1895")
        Me.pnlDayOptions.ResumeLayout(False)
        Me.pnlRightBottom.ResumeLayout(False)
        Me.pnlOddEvenExclusion.ResumeLayout(False)
        Me.pnlNonWaterDays.ResumeLayout(False)
        Me.pnlDays.ResumeLayout(False)
        Me.pnlInterval.ResumeLayout(False)
        CType(Me.nudRemainingDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudIntervalDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRadioButtons.ResumeLayout(False)
        Me.pnlType.ResumeLayout(False)
        Me.pnlPadType.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
