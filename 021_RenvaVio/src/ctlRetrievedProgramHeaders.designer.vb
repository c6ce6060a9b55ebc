Partial Class ctlRetrievedProgramHeaders
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlMode As System.Windows.Forms.Panel
    Friend WithEvents pnlNonWaterWindow As System.Windows.Forms.Panel
    Friend WithEvents timeStartTime As RenvaVio.ctlTimeControl
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents timeEndTime As RenvaVio.ctlTimeControl
    Friend WithEvents CtlNoWaterWindowIndicator1 As RenvaVio.ctlNoWaterWindowIndicator
    Friend WithEvents lblNonWaterWindow As System.Windows.Forms.Label
    Friend WithEvents pnlScheduleInfo As System.Windows.Forms.Panel
    Friend WithEvents pnlScheduleMode As System.Windows.Forms.Panel
    Friend WithEvents radioDayOfWeek As System.Windows.Forms.RadioButton
    Friend WithEvents radioInterval As System.Windows.Forms.RadioButton
    Friend WithEvents radioOdd As System.Windows.Forms.RadioButton
    Friend WithEvents radioEven As System.Windows.Forms.RadioButton
    Friend WithEvents lblScheduleInfo As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CtlStationDelayInput1 As RenvaVio.ctlStationDelayInput
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CtlProgramSeasonAdjust1 As RenvaVio.ctlProgramSeasonAdjust
    Friend WithEvents pnlMainProgramInfo As System.Windows.Forms.Panel
    Friend WithEvents pnlProgramNumberName As System.Windows.Forms.Panel
    Friend WithEvents pnlProgName As System.Windows.Forms.Panel
    Friend WithEvents txtBoxProgramName As System.Windows.Forms.TextBox
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlProgNumber As System.Windows.Forms.Panel
    Friend WithEvents lblProgNumber As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents radioStack As System.Windows.Forms.RadioButton
    Friend WithEvents radioOverlap As System.Windows.Forms.RadioButton
    Friend WithEvents lblProgramMode As System.Windows.Forms.Label
    Friend WithEvents pnlStartTimes As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry10 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST10 As System.Windows.Forms.Label
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry9 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST9 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry8 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST8 As System.Windows.Forms.Label
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry7 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST7 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry6 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST6 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry5 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST5 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry4 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST4 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry3 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST3 As System.Windows.Forms.Label
    Friend WithEvents pnlST_1_2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry2 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST2 As System.Windows.Forms.Label
    Friend WithEvents pnlST1 As System.Windows.Forms.Panel
    Friend WithEvents CtlStartTimeEntry1 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblST1 As System.Windows.Forms.Label
    Friend WithEvents lblStartTimes As System.Windows.Forms.Label
    Friend WithEvents pnlStaDelaySeasonAdj As System.Windows.Forms.Panel
    Friend WithEvents pnlStaDelay As System.Windows.Forms.Panel
    Friend WithEvents pnlScheduleDays As System.Windows.Forms.Panel
    Friend WithEvents pnlScheduleOptions As System.Windows.Forms.Panel
    Friend WithEvents pnlNonWaterDaysByDayOfWeek As System.Windows.Forms.Panel
    Friend WithEvents Ctl7DayOnOffSingleRow1 As RenvaVio.ctl7DayOnOffSingleRow
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents pnlNonWaterDaysByOddEven As System.Windows.Forms.Panel
    Friend WithEvents lblNonWaterDaysByOddEven As System.Windows.Forms.Label
    Friend WithEvents optNoWaterOnOddDAys As System.Windows.Forms.RadioButton
    Friend WithEvents optNoWaterOnEvenDays As System.Windows.Forms.RadioButton
    Friend WithEvents optNotSet As System.Windows.Forms.RadioButton
    Friend WithEvents pnlDayOfWeek As System.Windows.Forms.Panel
    Friend WithEvents btnMon As System.Windows.Forms.Button
    Friend WithEvents btnSun As System.Windows.Forms.Button
    Friend WithEvents btnThu As System.Windows.Forms.Button
    Friend WithEvents btnSat As System.Windows.Forms.Button
    Friend WithEvents btnWed As System.Windows.Forms.Button
    Friend WithEvents btnTue As System.Windows.Forms.Button
    Friend WithEvents btnFri As System.Windows.Forms.Button
    Friend WithEvents pnlInterval As System.Windows.Forms.Panel
    Friend WithEvents lblRemainingDays As System.Windows.Forms.Label
    Friend WithEvents nudRemainingDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblIntervalDays As System.Windows.Forms.Label
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents nudIntervalDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents pnlNonWaterWindowBar As System.Windows.Forms.Panel
    Friend WithEvents Splitter6 As System.Windows.Forms.Splitter
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents chkInUse As System.Windows.Forms.CheckBox
    Friend WithEvents pnlNWWStartEnd As System.Windows.Forms.Panel
    Friend WithEvents CtlACCStackOverlapMode1 As RenvaVio.ctlACCStackOverlapMode
    Friend WithEvents pnlStackOverlapControl As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlProgNav As System.Windows.Forms.Panel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrior As System.Windows.Forms.Button
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnLast As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ctlRetrievedProgramHeaders))
        Me.pnlMode = New System.Windows.Forms.Panel
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlNonWaterWindow = New System.Windows.Forms.Panel
        Me.pnlNWWStartEnd = New System.Windows.Forms.Panel
        Me.timeStartTime = New RenvaVio.ctlTimeControl
        Me.lblTo = New System.Windows.Forms.Label
        Me.timeEndTime = New RenvaVio.ctlTimeControl
        Me.lblFrom = New System.Windows.Forms.Label
        Me.Splitter6 = New System.Windows.Forms.Splitter
        Me.pnlNonWaterWindowBar = New System.Windows.Forms.Panel
        Me.chkInUse = New System.Windows.Forms.CheckBox
        Me.CtlNoWaterWindowIndicator1 = New RenvaVio.ctlNoWaterWindowIndicator
        Me.lblNonWaterWindow = New System.Windows.Forms.Label
        Me.pnlStaDelaySeasonAdj = New System.Windows.Forms.Panel
        Me.pnlStaDelay = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.CtlStationDelayInput1 = New RenvaVio.ctlStationDelayInput
        Me.Panel13 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.CtlProgramSeasonAdjust1 = New RenvaVio.ctlProgramSeasonAdjust
        Me.pnlScheduleInfo = New System.Windows.Forms.Panel
        Me.pnlScheduleDays = New System.Windows.Forms.Panel
        Me.pnlScheduleOptions = New System.Windows.Forms.Panel
        Me.pnlNonWaterDaysByDayOfWeek = New System.Windows.Forms.Panel
        Me.Ctl7DayOnOffSingleRow1 = New RenvaVio.ctl7DayOnOffSingleRow
        Me.Label5 = New System.Windows.Forms.Label
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlNonWaterDaysByOddEven = New System.Windows.Forms.Panel
        Me.lblNonWaterDaysByOddEven = New System.Windows.Forms.Label
        Me.optNoWaterOnOddDAys = New System.Windows.Forms.RadioButton
        Me.optNoWaterOnEvenDays = New System.Windows.Forms.RadioButton
        Me.optNotSet = New System.Windows.Forms.RadioButton
        Me.pnlDayOfWeek = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnMon = New System.Windows.Forms.Button
        Me.btnSun = New System.Windows.Forms.Button
        Me.btnThu = New System.Windows.Forms.Button
        Me.btnSat = New System.Windows.Forms.Button
        Me.btnWed = New System.Windows.Forms.Button
        Me.btnTue = New System.Windows.Forms.Button
        Me.btnFri = New System.Windows.Forms.Button
        Me.pnlInterval = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblRemainingDays = New System.Windows.Forms.Label
        Me.nudRemainingDays = New System.Windows.Forms.NumericUpDown
        Me.lblIntervalDays = New System.Windows.Forms.Label
        Me.lblDays = New System.Windows.Forms.Label
        Me.nudIntervalDays = New System.Windows.Forms.NumericUpDown
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnlScheduleMode = New System.Windows.Forms.Panel
        Me.radioDayOfWeek = New System.Windows.Forms.RadioButton
        Me.radioInterval = New System.Windows.Forms.RadioButton
        Me.radioOdd = New System.Windows.Forms.RadioButton
        Me.radioEven = New System.Windows.Forms.RadioButton
        Me.lblScheduleInfo = New System.Windows.Forms.Label
        Me.pnlStartTimes = New System.Windows.Forms.Panel
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry10 = New RenvaVio.ctlStartTimeEntry
        Me.lblST10 = New System.Windows.Forms.Label
        Me.Panel16 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry9 = New RenvaVio.ctlStartTimeEntry
        Me.lblST9 = New System.Windows.Forms.Label
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry8 = New RenvaVio.ctlStartTimeEntry
        Me.lblST8 = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry7 = New RenvaVio.ctlStartTimeEntry
        Me.lblST7 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry6 = New RenvaVio.ctlStartTimeEntry
        Me.lblST6 = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry5 = New RenvaVio.ctlStartTimeEntry
        Me.lblST5 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry4 = New RenvaVio.ctlStartTimeEntry
        Me.lblST4 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry3 = New RenvaVio.ctlStartTimeEntry
        Me.lblST3 = New System.Windows.Forms.Label
        Me.pnlST_1_2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry2 = New RenvaVio.ctlStartTimeEntry
        Me.lblST2 = New System.Windows.Forms.Label
        Me.pnlST1 = New System.Windows.Forms.Panel
        Me.CtlStartTimeEntry1 = New RenvaVio.ctlStartTimeEntry
        Me.lblST1 = New System.Windows.Forms.Label
        Me.lblStartTimes = New System.Windows.Forms.Label
        Me.pnlMainProgramInfo = New System.Windows.Forms.Panel
        Me.pnlStackOverlapControl = New System.Windows.Forms.Panel
        Me.CtlACCStackOverlapMode1 = New RenvaVio.ctlACCStackOverlapMode
        Me.radioStack = New System.Windows.Forms.RadioButton
        Me.radioOverlap = New System.Windows.Forms.RadioButton
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlProgramNumberName = New System.Windows.Forms.Panel
        Me.pnlProgName = New System.Windows.Forms.Panel
        Me.txtBoxProgramName = New System.Windows.Forms.TextBox
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlProgNumber = New System.Windows.Forms.Panel
        Me.pnlProgNav = New System.Windows.Forms.Panel
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnPrior = New System.Windows.Forms.Button
        Me.btnFirst = New System.Windows.Forms.Button
        Me.btnLast = New System.Windows.Forms.Button
        Me.lblProgNumber = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblProgramMode = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMode.SuspendLayout()
        Me.pnlNonWaterWindow.SuspendLayout()
        Me.pnlNWWStartEnd.SuspendLayout()
        Me.pnlNonWaterWindowBar.SuspendLayout()
        Me.pnlStaDelaySeasonAdj.SuspendLayout()
        Me.pnlStaDelay.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.pnlScheduleInfo.SuspendLayout()
        Me.pnlScheduleDays.SuspendLayout()
        Me.pnlScheduleOptions.SuspendLayout()
        Me.pnlNonWaterDaysByDayOfWeek.SuspendLayout()
        Me.pnlNonWaterDaysByOddEven.SuspendLayout()
        Me.pnlDayOfWeek.SuspendLayout()
        Me.pnlInterval.SuspendLayout()
        CType(Me.nudRemainingDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudIntervalDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlScheduleMode.SuspendLayout()
        Me.pnlStartTimes.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlST_1_2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlST1.SuspendLayout()
        Me.pnlMainProgramInfo.SuspendLayout()
        Me.pnlStackOverlapControl.SuspendLayout()
        Me.pnlProgramNumberName.SuspendLayout()
        Me.pnlProgName.SuspendLayout()
        Me.pnlProgNumber.SuspendLayout()
        Me.pnlProgNav.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMode
        '
        Me.pnlMode.Controls.Add(Me.pnlBottom)
        Me.pnlMode.Controls.Add(Me.pnlNonWaterWindow)
        Me.pnlMode.Controls.Add(Me.pnlStaDelaySeasonAdj)
        Me.pnlMode.Controls.Add(Me.pnlScheduleInfo)
        Me.pnlMode.Controls.Add(Me.pnlStartTimes)
        Me.pnlMode.Controls.Add(Me.pnlMainProgramInfo)
        Me.pnlMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMode.Location = New System.Drawing.Point(0, 0)
        Me.pnlMode.Name = "pnlMode"
        Me.pnlMode.Size = New System.Drawing.Size(1088, 504)
        Me.pnlMode.TabIndex = 7
        '
        'pnlBottom
        '
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 392)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(1088, 112)
        Me.pnlBottom.TabIndex = 13
        '
        'pnlNonWaterWindow
        '
        Me.pnlNonWaterWindow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNonWaterWindow.Controls.Add(Me.pnlNWWStartEnd)
        Me.pnlNonWaterWindow.Controls.Add(Me.Splitter6)
        Me.pnlNonWaterWindow.Controls.Add(Me.pnlNonWaterWindowBar)
        Me.pnlNonWaterWindow.Controls.Add(Me.lblNonWaterWindow)
        Me.pnlNonWaterWindow.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNonWaterWindow.Location = New System.Drawing.Point(0, 330)
        Me.pnlNonWaterWindow.Name = "pnlNonWaterWindow"
        Me.pnlNonWaterWindow.Size = New System.Drawing.Size(1088, 62)
        Me.pnlNonWaterWindow.TabIndex = 10
        '
        'pnlNWWStartEnd
        '
        Me.pnlNWWStartEnd.Controls.Add(Me.timeStartTime)
        Me.pnlNWWStartEnd.Controls.Add(Me.lblTo)
        Me.pnlNWWStartEnd.Controls.Add(Me.timeEndTime)
        Me.pnlNWWStartEnd.Controls.Add(Me.lblFrom)
        Me.pnlNWWStartEnd.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlNWWStartEnd.Location = New System.Drawing.Point(477, 18)
        Me.pnlNWWStartEnd.Name = "pnlNWWStartEnd"
        Me.pnlNWWStartEnd.Size = New System.Drawing.Size(336, 42)
        Me.pnlNWWStartEnd.TabIndex = 29
        '
        'timeStartTime
        '
        Me.timeStartTime.Location = New System.Drawing.Point(88, 12)
        Me.timeStartTime.Name = "timeStartTime"
        Me.timeStartTime.Size = New System.Drawing.Size(72, 20)
        Me.timeStartTime.TabIndex = 26
        Me.timeStartTime.Time = "12:00 AM"
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTo.Location = New System.Drawing.Point(188, 15)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(28, 16)
        Me.lblTo.TabIndex = 23
        Me.lblTo.Text = GenericCommManager.I18n.GetString("CTLR_END_1635")
        '
        'timeEndTime
        '
        Me.timeEndTime.Location = New System.Drawing.Point(221, 12)
        Me.timeEndTime.Name = "timeEndTime"
        Me.timeEndTime.Size = New System.Drawing.Size(72, 20)
        Me.timeEndTime.TabIndex = 25
        Me.timeEndTime.Time = "12:00 AM"
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFrom.Location = New System.Drawing.Point(40, 15)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(33, 16)
        Me.lblFrom.TabIndex = 24
        Me.lblFrom.Text = GenericCommManager.I18n.GetString("CTLR_START_1636")
        '
        'Splitter6
        '
        Me.Splitter6.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter6.Location = New System.Drawing.Point(472, 18)
        Me.Splitter6.Name = "Splitter6"
        Me.Splitter6.Size = New System.Drawing.Size(5, 42)
        Me.Splitter6.TabIndex = 28
        Me.Splitter6.TabStop = False
        '
        'pnlNonWaterWindowBar
        '
        Me.pnlNonWaterWindowBar.Controls.Add(Me.chkInUse)
        Me.pnlNonWaterWindowBar.Controls.Add(Me.CtlNoWaterWindowIndicator1)
        Me.pnlNonWaterWindowBar.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlNonWaterWindowBar.Location = New System.Drawing.Point(0, 18)
        Me.pnlNonWaterWindowBar.Name = "pnlNonWaterWindowBar"
        Me.pnlNonWaterWindowBar.Size = New System.Drawing.Size(472, 42)
        Me.pnlNonWaterWindowBar.TabIndex = 27
        '
        'chkInUse
        '
        Me.chkInUse.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInUse.Location = New System.Drawing.Point(40, 12)
        Me.chkInUse.Name = "chkInUse"
        Me.chkInUse.Size = New System.Drawing.Size(72, 24)
        Me.chkInUse.TabIndex = 23
        Me.chkInUse.Text = GenericCommManager.I18n.GetString("CTLR_INUSE_1637")
        '
        'CtlNoWaterWindowIndicator1
        '
        Me.CtlNoWaterWindowIndicator1.Location = New System.Drawing.Point(120, 9)
        Me.CtlNoWaterWindowIndicator1.Name = "CtlNoWaterWindowIndicator1"
        Me.CtlNoWaterWindowIndicator1.NonWaterWindow = Nothing
        Me.CtlNoWaterWindowIndicator1.Size = New System.Drawing.Size(336, 24)
        Me.CtlNoWaterWindowIndicator1.TabIndex = 22
        Me.CtlNoWaterWindowIndicator1.Tag = "1"
        '
        'lblNonWaterWindow
        '
        Me.lblNonWaterWindow.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblNonWaterWindow.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNonWaterWindow.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNonWaterWindow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNonWaterWindow.Location = New System.Drawing.Point(0, 0)
        Me.lblNonWaterWindow.Name = "lblNonWaterWindow"
        Me.lblNonWaterWindow.Size = New System.Drawing.Size(1086, 18)
        Me.lblNonWaterWindow.TabIndex = 21
        Me.lblNonWaterWindow.Text = GenericCommManager.I18n.GetString("FRMV_NONWATE_1065")
        Me.lblNonWaterWindow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlStaDelaySeasonAdj
        '
        Me.pnlStaDelaySeasonAdj.Controls.Add(Me.pnlStaDelay)
        Me.pnlStaDelaySeasonAdj.Controls.Add(Me.Panel13)
        Me.pnlStaDelaySeasonAdj.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStaDelaySeasonAdj.Location = New System.Drawing.Point(0, 272)
        Me.pnlStaDelaySeasonAdj.Name = "pnlStaDelaySeasonAdj"
        Me.pnlStaDelaySeasonAdj.Size = New System.Drawing.Size(1088, 58)
        Me.pnlStaDelaySeasonAdj.TabIndex = 11
        '
        'pnlStaDelay
        '
        Me.pnlStaDelay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStaDelay.Controls.Add(Me.Label2)
        Me.pnlStaDelay.Controls.Add(Me.CtlStationDelayInput1)
        Me.pnlStaDelay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStaDelay.Location = New System.Drawing.Point(240, 0)
        Me.pnlStaDelay.Name = "pnlStaDelay"
        Me.pnlStaDelay.Size = New System.Drawing.Size(848, 58)
        Me.pnlStaDelay.TabIndex = 27
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(846, 18)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = GenericCommManager.I18n.GetString("FRMG_STATION_955")
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CtlStationDelayInput1
        '
        Me.CtlStationDelayInput1.Controller = Nothing
        Me.CtlStationDelayInput1.Location = New System.Drawing.Point(40, 28)
        Me.CtlStationDelayInput1.Name = "CtlStationDelayInput1"
        Me.CtlStationDelayInput1.Program = Nothing
        Me.CtlStationDelayInput1.RoundToIncrement = True
        Me.CtlStationDelayInput1.Size = New System.Drawing.Size(112, 22)
        Me.CtlStationDelayInput1.StationDelayType = RenvaVio.ctlStationDelayInput.StationDelayType_e.ControllerLevel
        Me.CtlStationDelayInput1.TabIndex = 23
        Me.CtlStationDelayInput1.Value = System.TimeSpan.Parse("00:00:00")
        '
        'Panel13
        '
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel13.Controls.Add(Me.Label1)
        Me.Panel13.Controls.Add(Me.CtlProgramSeasonAdjust1)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel13.Location = New System.Drawing.Point(0, 0)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(240, 58)
        Me.Panel13.TabIndex = 26
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(238, 18)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = GenericCommManager.I18n.GetString("FORM_SEASONA_86")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CtlProgramSeasonAdjust1
        '
        Me.CtlProgramSeasonAdjust1.Location = New System.Drawing.Point(64, 28)
        Me.CtlProgramSeasonAdjust1.Name = "CtlProgramSeasonAdjust1"
        Me.CtlProgramSeasonAdjust1.Program = Nothing
        Me.CtlProgramSeasonAdjust1.Size = New System.Drawing.Size(120, 20)
        Me.CtlProgramSeasonAdjust1.TabIndex = 24
        '
        'pnlScheduleInfo
        '
        Me.pnlScheduleInfo.Controls.Add(Me.pnlScheduleDays)
        Me.pnlScheduleInfo.Controls.Add(Me.pnlScheduleMode)
        Me.pnlScheduleInfo.Controls.Add(Me.lblScheduleInfo)
        Me.pnlScheduleInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlScheduleInfo.Location = New System.Drawing.Point(0, 134)
        Me.pnlScheduleInfo.Name = "pnlScheduleInfo"
        Me.pnlScheduleInfo.Size = New System.Drawing.Size(1088, 138)
        Me.pnlScheduleInfo.TabIndex = 9
        '
        'pnlScheduleDays
        '
        Me.pnlScheduleDays.Controls.Add(Me.pnlScheduleOptions)
        Me.pnlScheduleDays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlScheduleDays.Location = New System.Drawing.Point(0, 48)
        Me.pnlScheduleDays.Name = "pnlScheduleDays"
        Me.pnlScheduleDays.Size = New System.Drawing.Size(1088, 90)
        Me.pnlScheduleDays.TabIndex = 23
        '
        'pnlScheduleOptions
        '
        Me.pnlScheduleOptions.Controls.Add(Me.pnlNonWaterDaysByDayOfWeek)
        Me.pnlScheduleOptions.Controls.Add(Me.Splitter5)
        Me.pnlScheduleOptions.Controls.Add(Me.pnlNonWaterDaysByOddEven)
        Me.pnlScheduleOptions.Controls.Add(Me.pnlDayOfWeek)
        Me.pnlScheduleOptions.Controls.Add(Me.pnlInterval)
        Me.pnlScheduleOptions.Controls.Add(Me.Splitter4)
        Me.pnlScheduleOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlScheduleOptions.Location = New System.Drawing.Point(0, 0)
        Me.pnlScheduleOptions.Name = "pnlScheduleOptions"
        Me.pnlScheduleOptions.Size = New System.Drawing.Size(1088, 90)
        Me.pnlScheduleOptions.TabIndex = 5
        '
        'pnlNonWaterDaysByDayOfWeek
        '
        Me.pnlNonWaterDaysByDayOfWeek.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNonWaterDaysByDayOfWeek.Controls.Add(Me.Ctl7DayOnOffSingleRow1)
        Me.pnlNonWaterDaysByDayOfWeek.Controls.Add(Me.Label5)
        Me.pnlNonWaterDaysByDayOfWeek.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNonWaterDaysByDayOfWeek.Location = New System.Drawing.Point(813, 5)
        Me.pnlNonWaterDaysByDayOfWeek.Name = "pnlNonWaterDaysByDayOfWeek"
        Me.pnlNonWaterDaysByDayOfWeek.Size = New System.Drawing.Size(275, 85)
        Me.pnlNonWaterDaysByDayOfWeek.TabIndex = 16
        '
        'Ctl7DayOnOffSingleRow1
        '
        Me.Ctl7DayOnOffSingleRow1.Location = New System.Drawing.Point(8, 25)
        Me.Ctl7DayOnOffSingleRow1.Name = "Ctl7DayOnOffSingleRow1"
        Me.Ctl7DayOnOffSingleRow1.Program = Nothing
        Me.Ctl7DayOnOffSingleRow1.Size = New System.Drawing.Size(232, 55)
        Me.Ctl7DayOnOffSingleRow1.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(273, 18)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = GenericCommManager.I18n.GetString("CTLR_NONWATE_1638")
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Location = New System.Drawing.Point(808, 5)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(5, 85)
        Me.Splitter5.TabIndex = 14
        Me.Splitter5.TabStop = False
        '
        'pnlNonWaterDaysByOddEven
        '
        Me.pnlNonWaterDaysByOddEven.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNonWaterDaysByOddEven.Controls.Add(Me.lblNonWaterDaysByOddEven)
        Me.pnlNonWaterDaysByOddEven.Controls.Add(Me.optNoWaterOnOddDAys)
        Me.pnlNonWaterDaysByOddEven.Controls.Add(Me.optNoWaterOnEvenDays)
        Me.pnlNonWaterDaysByOddEven.Controls.Add(Me.optNotSet)
        Me.pnlNonWaterDaysByOddEven.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlNonWaterDaysByOddEven.Location = New System.Drawing.Point(504, 5)
        Me.pnlNonWaterDaysByOddEven.Name = "pnlNonWaterDaysByOddEven"
        Me.pnlNonWaterDaysByOddEven.Size = New System.Drawing.Size(304, 85)
        Me.pnlNonWaterDaysByOddEven.TabIndex = 13
        '
        'lblNonWaterDaysByOddEven
        '
        Me.lblNonWaterDaysByOddEven.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblNonWaterDaysByOddEven.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNonWaterDaysByOddEven.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNonWaterDaysByOddEven.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNonWaterDaysByOddEven.Image = CType(resources.GetObject("lblNonWaterDaysByOddEven.Image"), System.Drawing.Image)
        Me.lblNonWaterDaysByOddEven.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNonWaterDaysByOddEven.Location = New System.Drawing.Point(0, 0)
        Me.lblNonWaterDaysByOddEven.Name = "lblNonWaterDaysByOddEven"
        Me.lblNonWaterDaysByOddEven.Size = New System.Drawing.Size(302, 18)
        Me.lblNonWaterDaysByOddEven.TabIndex = 7
        Me.lblNonWaterDaysByOddEven.Text = GenericCommManager.I18n.GetString("CTLR_NONWATE_1639")
        Me.lblNonWaterDaysByOddEven.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optNoWaterOnOddDAys
        '
        Me.optNoWaterOnOddDAys.Location = New System.Drawing.Point(112, 47)
        Me.optNoWaterOnOddDAys.Name = "optNoWaterOnOddDAys"
        Me.optNoWaterOnOddDAys.Size = New System.Drawing.Size(80, 24)
        Me.optNoWaterOnOddDAys.TabIndex = 5
        Me.optNoWaterOnOddDAys.Text = GenericCommManager.I18n.GetString("CTLR_ODDDAYS_1640")
        '
        'optNoWaterOnEvenDays
        '
        Me.optNoWaterOnEvenDays.Location = New System.Drawing.Point(192, 47)
        Me.optNoWaterOnEvenDays.Name = "optNoWaterOnEvenDays"
        Me.optNoWaterOnEvenDays.Size = New System.Drawing.Size(88, 24)
        Me.optNoWaterOnEvenDays.TabIndex = 4
        Me.optNoWaterOnEvenDays.Text = GenericCommManager.I18n.GetString("CTLR_EVENDAY_1641")
        '
        'optNotSet
        '
        Me.optNotSet.Location = New System.Drawing.Point(24, 47)
        Me.optNotSet.Name = "optNotSet"
        Me.optNotSet.Size = New System.Drawing.Size(80, 24)
        Me.optNotSet.TabIndex = 5
        Me.optNotSet.Text = GenericCommManager.I18n.GetString("MDLD_NOTSET_380")
        '
        'pnlDayOfWeek
        '
        Me.pnlDayOfWeek.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDayOfWeek.Controls.Add(Me.Label7)
        Me.pnlDayOfWeek.Controls.Add(Me.btnMon)
        Me.pnlDayOfWeek.Controls.Add(Me.btnSun)
        Me.pnlDayOfWeek.Controls.Add(Me.btnThu)
        Me.pnlDayOfWeek.Controls.Add(Me.btnSat)
        Me.pnlDayOfWeek.Controls.Add(Me.btnWed)
        Me.pnlDayOfWeek.Controls.Add(Me.btnTue)
        Me.pnlDayOfWeek.Controls.Add(Me.btnFri)
        Me.pnlDayOfWeek.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlDayOfWeek.Location = New System.Drawing.Point(240, 5)
        Me.pnlDayOfWeek.Name = "pnlDayOfWeek"
        Me.pnlDayOfWeek.Size = New System.Drawing.Size(264, 85)
        Me.pnlDayOfWeek.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label7.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(262, 18)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = GenericCommManager.I18n.GetString("CTLR_DAYSOFW_1642")
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnMon
        '
        Me.btnMon.Location = New System.Drawing.Point(12, 29)
        Me.btnMon.Name = "btnMon"
        Me.btnMon.Size = New System.Drawing.Size(48, 23)
        Me.btnMon.TabIndex = 13
        Me.btnMon.Text = GenericCommManager.I18n.GetString("CTLR_MON_1643")
        '
        'btnSun
        '
        Me.btnSun.Location = New System.Drawing.Point(84, 53)
        Me.btnSun.Name = "btnSun"
        Me.btnSun.Size = New System.Drawing.Size(48, 23)
        Me.btnSun.TabIndex = 12
        Me.btnSun.Text = GenericCommManager.I18n.GetString("CTLR_SUN_1644")
        '
        'btnThu
        '
        Me.btnThu.Location = New System.Drawing.Point(156, 29)
        Me.btnThu.Name = "btnThu"
        Me.btnThu.Size = New System.Drawing.Size(48, 23)
        Me.btnThu.TabIndex = 16
        Me.btnThu.Text = GenericCommManager.I18n.GetString("CTLR_THU_1645")
        '
        'btnSat
        '
        Me.btnSat.Location = New System.Drawing.Point(132, 53)
        Me.btnSat.Name = "btnSat"
        Me.btnSat.Size = New System.Drawing.Size(48, 23)
        Me.btnSat.TabIndex = 18
        Me.btnSat.Text = GenericCommManager.I18n.GetString("CTLR_SAT_1646")
        '
        'btnWed
        '
        Me.btnWed.Location = New System.Drawing.Point(108, 29)
        Me.btnWed.Name = "btnWed"
        Me.btnWed.Size = New System.Drawing.Size(48, 23)
        Me.btnWed.TabIndex = 15
        Me.btnWed.Text = GenericCommManager.I18n.GetString("CTLR_WED_1647")
        '
        'btnTue
        '
        Me.btnTue.Location = New System.Drawing.Point(60, 29)
        Me.btnTue.Name = "btnTue"
        Me.btnTue.Size = New System.Drawing.Size(48, 23)
        Me.btnTue.TabIndex = 14
        Me.btnTue.Text = GenericCommManager.I18n.GetString("CTLR_TUE_1648")
        '
        'btnFri
        '
        Me.btnFri.Location = New System.Drawing.Point(204, 29)
        Me.btnFri.Name = "btnFri"
        Me.btnFri.Size = New System.Drawing.Size(48, 23)
        Me.btnFri.TabIndex = 17
        Me.btnFri.Text = GenericCommManager.I18n.GetString("CTLR_FRI_2088")
        '
        'pnlInterval
        '
        Me.pnlInterval.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlInterval.Controls.Add(Me.Label6)
        Me.pnlInterval.Controls.Add(Me.lblRemainingDays)
        Me.pnlInterval.Controls.Add(Me.nudRemainingDays)
        Me.pnlInterval.Controls.Add(Me.lblIntervalDays)
        Me.pnlInterval.Controls.Add(Me.lblDays)
        Me.pnlInterval.Controls.Add(Me.nudIntervalDays)
        Me.pnlInterval.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlInterval.Location = New System.Drawing.Point(0, 5)
        Me.pnlInterval.Name = "pnlInterval"
        Me.pnlInterval.Size = New System.Drawing.Size(240, 85)
        Me.pnlInterval.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(238, 18)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = GenericCommManager.I18n.GetString("FORM_INTERVA_92")
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRemainingDays
        '
        Me.lblRemainingDays.AutoSize = True
        Me.lblRemainingDays.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemainingDays.Location = New System.Drawing.Point(8, 58)
        Me.lblRemainingDays.Name = "lblRemainingDays"
        Me.lblRemainingDays.Size = New System.Drawing.Size(90, 16)
        Me.lblRemainingDays.TabIndex = 20
        Me.lblRemainingDays.Text = GenericCommManager.I18n.GetString("CTLR_REMAINI_1649")
        Me.lblRemainingDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudRemainingDays
        '
        Me.nudRemainingDays.Location = New System.Drawing.Point(109, 54)
        Me.nudRemainingDays.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudRemainingDays.Name = "nudRemainingDays"
        Me.nudRemainingDays.Size = New System.Drawing.Size(72, 20)
        Me.nudRemainingDays.TabIndex = 23
        Me.nudRemainingDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIntervalDays
        '
        Me.lblIntervalDays.AutoSize = True
        Me.lblIntervalDays.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIntervalDays.Location = New System.Drawing.Point(8, 35)
        Me.lblIntervalDays.Name = "lblIntervalDays"
        Me.lblIntervalDays.Size = New System.Drawing.Size(69, 16)
        Me.lblIntervalDays.TabIndex = 19
        Me.lblIntervalDays.Text = GenericCommManager.I18n.GetString("CTLR_WATEREV_1650")
        Me.lblIntervalDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.Location = New System.Drawing.Point(189, 36)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(38, 16)
        Me.lblDays.TabIndex = 21
        Me.lblDays.Text = GenericCommManager.I18n.GetString("CTLR_DAYS_1651")
        '
        'nudIntervalDays
        '
        Me.nudIntervalDays.Location = New System.Drawing.Point(109, 31)
        Me.nudIntervalDays.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudIntervalDays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudIntervalDays.Name = "nudIntervalDays"
        Me.nudIntervalDays.Size = New System.Drawing.Size(72, 20)
        Me.nudIntervalDays.TabIndex = 22
        Me.nudIntervalDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudIntervalDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 0)
        Me.Splitter4.MinExtra = 300
        Me.Splitter4.MinSize = 100
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(1088, 5)
        Me.Splitter4.TabIndex = 5
        Me.Splitter4.TabStop = False
        '
        'pnlScheduleMode
        '
        Me.pnlScheduleMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlScheduleMode.Controls.Add(Me.radioDayOfWeek)
        Me.pnlScheduleMode.Controls.Add(Me.radioInterval)
        Me.pnlScheduleMode.Controls.Add(Me.radioOdd)
        Me.pnlScheduleMode.Controls.Add(Me.radioEven)
        Me.pnlScheduleMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlScheduleMode.Location = New System.Drawing.Point(0, 18)
        Me.pnlScheduleMode.Name = "pnlScheduleMode"
        Me.pnlScheduleMode.Size = New System.Drawing.Size(1088, 30)
        Me.pnlScheduleMode.TabIndex = 21
        '
        'radioDayOfWeek
        '
        Me.radioDayOfWeek.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.radioDayOfWeek.Location = New System.Drawing.Point(32, 8)
        Me.radioDayOfWeek.Name = "radioDayOfWeek"
        Me.radioDayOfWeek.Size = New System.Drawing.Size(88, 16)
        Me.radioDayOfWeek.TabIndex = 0
        Me.radioDayOfWeek.Text = GenericCommManager.I18n.GetString("CTLR_DAYOFWE_1652")
        '
        'radioInterval
        '
        Me.radioInterval.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.radioInterval.Location = New System.Drawing.Point(144, 8)
        Me.radioInterval.Name = "radioInterval"
        Me.radioInterval.Size = New System.Drawing.Size(80, 16)
        Me.radioInterval.TabIndex = 0
        Me.radioInterval.Text = GenericCommManager.I18n.GetString("FORM_INTERVA_92")
        '
        'radioOdd
        '
        Me.radioOdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.radioOdd.Location = New System.Drawing.Point(256, 8)
        Me.radioOdd.Name = "radioOdd"
        Me.radioOdd.Size = New System.Drawing.Size(72, 16)
        Me.radioOdd.TabIndex = 0
        Me.radioOdd.Text = GenericCommManager.I18n.GetString("FORM_ODD_75")
        '
        'radioEven
        '
        Me.radioEven.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.radioEven.Location = New System.Drawing.Point(352, 8)
        Me.radioEven.Name = "radioEven"
        Me.radioEven.Size = New System.Drawing.Size(104, 16)
        Me.radioEven.TabIndex = 0
        Me.radioEven.Text = GenericCommManager.I18n.GetString("FORM_EVEN_74")
        '
        'lblScheduleInfo
        '
        Me.lblScheduleInfo.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblScheduleInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblScheduleInfo.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScheduleInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblScheduleInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblScheduleInfo.Name = "lblScheduleInfo"
        Me.lblScheduleInfo.Size = New System.Drawing.Size(1088, 18)
        Me.lblScheduleInfo.TabIndex = 20
        Me.lblScheduleInfo.Text = GenericCommManager.I18n.GetString("CTLR_SCHEDUL_1653")
        Me.lblScheduleInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlStartTimes
        '
        Me.pnlStartTimes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStartTimes.Controls.Add(Me.Panel11)
        Me.pnlStartTimes.Controls.Add(Me.Panel8)
        Me.pnlStartTimes.Controls.Add(Me.Panel5)
        Me.pnlStartTimes.Controls.Add(Me.Panel2)
        Me.pnlStartTimes.Controls.Add(Me.pnlST_1_2)
        Me.pnlStartTimes.Controls.Add(Me.lblStartTimes)
        Me.pnlStartTimes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStartTimes.Location = New System.Drawing.Point(0, 65)
        Me.pnlStartTimes.Name = "pnlStartTimes"
        Me.pnlStartTimes.Size = New System.Drawing.Size(1088, 69)
        Me.pnlStartTimes.TabIndex = 8
        '
        'Panel11
        '
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.Panel12)
        Me.Panel11.Controls.Add(Me.Panel16)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11.Location = New System.Drawing.Point(544, 18)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(136, 49)
        Me.Panel11.TabIndex = 25
        '
        'Panel12
        '
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Controls.Add(Me.CtlStartTimeEntry10)
        Me.Panel12.Controls.Add(Me.lblST10)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 24)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(134, 24)
        Me.Panel12.TabIndex = 1
        '
        'CtlStartTimeEntry10
        '
        Me.CtlStartTimeEntry10.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry10.Increment = 1
        Me.CtlStartTimeEntry10.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry10.Name = "CtlStartTimeEntry10"
        Me.CtlStartTimeEntry10.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry10.StartTime = Nothing
        Me.CtlStartTimeEntry10.TabIndex = 2
        '
        'lblST10
        '
        Me.lblST10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST10.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST10.Location = New System.Drawing.Point(0, 0)
        Me.lblST10.Name = "lblST10"
        Me.lblST10.Size = New System.Drawing.Size(24, 22)
        Me.lblST10.TabIndex = 0
        Me.lblST10.Text = "10"
        Me.lblST10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel16
        '
        Me.Panel16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel16.Controls.Add(Me.CtlStartTimeEntry9)
        Me.Panel16.Controls.Add(Me.lblST9)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Location = New System.Drawing.Point(0, 0)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(134, 24)
        Me.Panel16.TabIndex = 0
        '
        'CtlStartTimeEntry9
        '
        Me.CtlStartTimeEntry9.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry9.Increment = 1
        Me.CtlStartTimeEntry9.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry9.Name = "CtlStartTimeEntry9"
        Me.CtlStartTimeEntry9.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry9.StartTime = Nothing
        Me.CtlStartTimeEntry9.TabIndex = 2
        '
        'lblST9
        '
        Me.lblST9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST9.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST9.Location = New System.Drawing.Point(0, 0)
        Me.lblST9.Name = "lblST9"
        Me.lblST9.Size = New System.Drawing.Size(24, 22)
        Me.lblST9.TabIndex = 0
        Me.lblST9.Text = "9"
        Me.lblST9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel8
        '
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.Panel9)
        Me.Panel8.Controls.Add(Me.Panel10)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel8.Location = New System.Drawing.Point(408, 18)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(136, 49)
        Me.Panel8.TabIndex = 24
        '
        'Panel9
        '
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.CtlStartTimeEntry8)
        Me.Panel9.Controls.Add(Me.lblST8)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 24)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(134, 24)
        Me.Panel9.TabIndex = 1
        '
        'CtlStartTimeEntry8
        '
        Me.CtlStartTimeEntry8.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry8.Increment = 1
        Me.CtlStartTimeEntry8.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry8.Name = "CtlStartTimeEntry8"
        Me.CtlStartTimeEntry8.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry8.StartTime = Nothing
        Me.CtlStartTimeEntry8.TabIndex = 2
        '
        'lblST8
        '
        Me.lblST8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST8.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST8.Location = New System.Drawing.Point(0, 0)
        Me.lblST8.Name = "lblST8"
        Me.lblST8.Size = New System.Drawing.Size(24, 22)
        Me.lblST8.TabIndex = 0
        Me.lblST8.Text = "8"
        Me.lblST8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel10
        '
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.CtlStartTimeEntry7)
        Me.Panel10.Controls.Add(Me.lblST7)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 0)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(134, 24)
        Me.Panel10.TabIndex = 0
        '
        'CtlStartTimeEntry7
        '
        Me.CtlStartTimeEntry7.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry7.Increment = 1
        Me.CtlStartTimeEntry7.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry7.Name = "CtlStartTimeEntry7"
        Me.CtlStartTimeEntry7.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry7.StartTime = Nothing
        Me.CtlStartTimeEntry7.TabIndex = 2
        '
        'lblST7
        '
        Me.lblST7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST7.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST7.Location = New System.Drawing.Point(0, 0)
        Me.lblST7.Name = "lblST7"
        Me.lblST7.Size = New System.Drawing.Size(24, 22)
        Me.lblST7.TabIndex = 0
        Me.lblST7.Text = "7"
        Me.lblST7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.Panel6)
        Me.Panel5.Controls.Add(Me.Panel7)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(272, 18)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(136, 49)
        Me.Panel5.TabIndex = 23
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.CtlStartTimeEntry6)
        Me.Panel6.Controls.Add(Me.lblST6)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 24)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(134, 24)
        Me.Panel6.TabIndex = 1
        '
        'CtlStartTimeEntry6
        '
        Me.CtlStartTimeEntry6.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry6.Increment = 1
        Me.CtlStartTimeEntry6.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry6.Name = "CtlStartTimeEntry6"
        Me.CtlStartTimeEntry6.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry6.StartTime = Nothing
        Me.CtlStartTimeEntry6.TabIndex = 2
        '
        'lblST6
        '
        Me.lblST6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST6.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST6.Location = New System.Drawing.Point(0, 0)
        Me.lblST6.Name = "lblST6"
        Me.lblST6.Size = New System.Drawing.Size(24, 22)
        Me.lblST6.TabIndex = 0
        Me.lblST6.Text = "6"
        Me.lblST6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.CtlStartTimeEntry5)
        Me.Panel7.Controls.Add(Me.lblST5)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(134, 24)
        Me.Panel7.TabIndex = 0
        '
        'CtlStartTimeEntry5
        '
        Me.CtlStartTimeEntry5.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry5.Increment = 1
        Me.CtlStartTimeEntry5.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry5.Name = "CtlStartTimeEntry5"
        Me.CtlStartTimeEntry5.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry5.StartTime = Nothing
        Me.CtlStartTimeEntry5.TabIndex = 2
        '
        'lblST5
        '
        Me.lblST5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST5.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST5.Location = New System.Drawing.Point(0, 0)
        Me.lblST5.Name = "lblST5"
        Me.lblST5.Size = New System.Drawing.Size(24, 22)
        Me.lblST5.TabIndex = 0
        Me.lblST5.Text = "5"
        Me.lblST5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(136, 18)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(136, 49)
        Me.Panel2.TabIndex = 22
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.CtlStartTimeEntry4)
        Me.Panel3.Controls.Add(Me.lblST4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 24)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(134, 24)
        Me.Panel3.TabIndex = 1
        '
        'CtlStartTimeEntry4
        '
        Me.CtlStartTimeEntry4.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry4.Increment = 1
        Me.CtlStartTimeEntry4.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry4.Name = "CtlStartTimeEntry4"
        Me.CtlStartTimeEntry4.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry4.StartTime = Nothing
        Me.CtlStartTimeEntry4.TabIndex = 2
        '
        'lblST4
        '
        Me.lblST4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST4.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST4.Location = New System.Drawing.Point(0, 0)
        Me.lblST4.Name = "lblST4"
        Me.lblST4.Size = New System.Drawing.Size(24, 22)
        Me.lblST4.TabIndex = 0
        Me.lblST4.Text = "4"
        Me.lblST4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.CtlStartTimeEntry3)
        Me.Panel4.Controls.Add(Me.lblST3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(134, 24)
        Me.Panel4.TabIndex = 0
        '
        'CtlStartTimeEntry3
        '
        Me.CtlStartTimeEntry3.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry3.Increment = 1
        Me.CtlStartTimeEntry3.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry3.Name = "CtlStartTimeEntry3"
        Me.CtlStartTimeEntry3.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry3.StartTime = Nothing
        Me.CtlStartTimeEntry3.TabIndex = 2
        '
        'lblST3
        '
        Me.lblST3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST3.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST3.Location = New System.Drawing.Point(0, 0)
        Me.lblST3.Name = "lblST3"
        Me.lblST3.Size = New System.Drawing.Size(24, 22)
        Me.lblST3.TabIndex = 0
        Me.lblST3.Text = "3"
        Me.lblST3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlST_1_2
        '
        Me.pnlST_1_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlST_1_2.Controls.Add(Me.Panel1)
        Me.pnlST_1_2.Controls.Add(Me.pnlST1)
        Me.pnlST_1_2.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlST_1_2.Location = New System.Drawing.Point(0, 18)
        Me.pnlST_1_2.Name = "pnlST_1_2"
        Me.pnlST_1_2.Size = New System.Drawing.Size(136, 49)
        Me.pnlST_1_2.TabIndex = 21
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.CtlStartTimeEntry2)
        Me.Panel1.Controls.Add(Me.lblST2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(134, 24)
        Me.Panel1.TabIndex = 1
        '
        'CtlStartTimeEntry2
        '
        Me.CtlStartTimeEntry2.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry2.Increment = 1
        Me.CtlStartTimeEntry2.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry2.Name = "CtlStartTimeEntry2"
        Me.CtlStartTimeEntry2.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry2.StartTime = Nothing
        Me.CtlStartTimeEntry2.TabIndex = 2
        '
        'lblST2
        '
        Me.lblST2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST2.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST2.Location = New System.Drawing.Point(0, 0)
        Me.lblST2.Name = "lblST2"
        Me.lblST2.Size = New System.Drawing.Size(24, 22)
        Me.lblST2.TabIndex = 0
        Me.lblST2.Text = "2"
        Me.lblST2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlST1
        '
        Me.pnlST1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlST1.Controls.Add(Me.CtlStartTimeEntry1)
        Me.pnlST1.Controls.Add(Me.lblST1)
        Me.pnlST1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlST1.Location = New System.Drawing.Point(0, 0)
        Me.pnlST1.Name = "pnlST1"
        Me.pnlST1.Size = New System.Drawing.Size(134, 24)
        Me.pnlST1.TabIndex = 0
        '
        'CtlStartTimeEntry1
        '
        Me.CtlStartTimeEntry1.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStartTimeEntry1.Increment = 1
        Me.CtlStartTimeEntry1.Location = New System.Drawing.Point(24, 0)
        Me.CtlStartTimeEntry1.Name = "CtlStartTimeEntry1"
        Me.CtlStartTimeEntry1.Size = New System.Drawing.Size(108, 22)
        Me.CtlStartTimeEntry1.StartTime = Nothing
        Me.CtlStartTimeEntry1.TabIndex = 2
        '
        'lblST1
        '
        Me.lblST1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblST1.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblST1.Location = New System.Drawing.Point(0, 0)
        Me.lblST1.Name = "lblST1"
        Me.lblST1.Size = New System.Drawing.Size(24, 22)
        Me.lblST1.TabIndex = 0
        Me.lblST1.Text = "1"
        Me.lblST1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStartTimes
        '
        Me.lblStartTimes.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblStartTimes.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStartTimes.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartTimes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStartTimes.Location = New System.Drawing.Point(0, 0)
        Me.lblStartTimes.Name = "lblStartTimes"
        Me.lblStartTimes.Size = New System.Drawing.Size(1086, 18)
        Me.lblStartTimes.TabIndex = 20
        Me.lblStartTimes.Text = GenericCommManager.I18n.GetString("CTLP_STARTTI_1592")
        Me.lblStartTimes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlMainProgramInfo
        '
        Me.pnlMainProgramInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMainProgramInfo.Controls.Add(Me.pnlStackOverlapControl)
        Me.pnlMainProgramInfo.Controls.Add(Me.Splitter1)
        Me.pnlMainProgramInfo.Controls.Add(Me.pnlProgramNumberName)
        Me.pnlMainProgramInfo.Controls.Add(Me.lblProgramMode)
        Me.pnlMainProgramInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMainProgramInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainProgramInfo.Name = "pnlMainProgramInfo"
        Me.pnlMainProgramInfo.Size = New System.Drawing.Size(1088, 65)
        Me.pnlMainProgramInfo.TabIndex = 7
        '
        'pnlStackOverlapControl
        '
        Me.pnlStackOverlapControl.Controls.Add(Me.CtlACCStackOverlapMode1)
        Me.pnlStackOverlapControl.Controls.Add(Me.radioStack)
        Me.pnlStackOverlapControl.Controls.Add(Me.radioOverlap)
        Me.pnlStackOverlapControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStackOverlapControl.Location = New System.Drawing.Point(300, 18)
        Me.pnlStackOverlapControl.Name = "pnlStackOverlapControl"
        Me.pnlStackOverlapControl.Size = New System.Drawing.Size(786, 45)
        Me.pnlStackOverlapControl.TabIndex = 28
        '
        'CtlACCStackOverlapMode1
        '
        Me.CtlACCStackOverlapMode1.Location = New System.Drawing.Point(248, 6)
        Me.CtlACCStackOverlapMode1.MaximumHeight = 40
        Me.CtlACCStackOverlapMode1.Name = "CtlACCStackOverlapMode1"
        Me.CtlACCStackOverlapMode1.Program = Nothing
        Me.CtlACCStackOverlapMode1.Size = New System.Drawing.Size(128, 32)
        Me.CtlACCStackOverlapMode1.TabIndex = 27
        '
        'radioStack
        '
        Me.radioStack.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.radioStack.Location = New System.Drawing.Point(40, 16)
        Me.radioStack.Name = "radioStack"
        Me.radioStack.Size = New System.Drawing.Size(80, 16)
        Me.radioStack.TabIndex = 24
        Me.radioStack.Text = GenericCommManager.I18n.GetString("CTLA_STACK_1240")
        '
        'radioOverlap
        '
        Me.radioOverlap.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.radioOverlap.Location = New System.Drawing.Point(128, 16)
        Me.radioOverlap.Name = "radioOverlap"
        Me.radioOverlap.Size = New System.Drawing.Size(88, 16)
        Me.radioOverlap.TabIndex = 23
        Me.radioOverlap.Text = GenericCommManager.I18n.GetString("FORM_OVERLAP_73")
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Location = New System.Drawing.Point(296, 18)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 45)
        Me.Splitter1.TabIndex = 29
        Me.Splitter1.TabStop = False
        '
        'pnlProgramNumberName
        '
        Me.pnlProgramNumberName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProgramNumberName.Controls.Add(Me.pnlProgName)
        Me.pnlProgramNumberName.Controls.Add(Me.pnlProgNumber)
        Me.pnlProgramNumberName.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlProgramNumberName.Location = New System.Drawing.Point(0, 18)
        Me.pnlProgramNumberName.Name = "pnlProgramNumberName"
        Me.pnlProgramNumberName.Size = New System.Drawing.Size(296, 45)
        Me.pnlProgramNumberName.TabIndex = 26
        '
        'pnlProgName
        '
        Me.pnlProgName.Controls.Add(Me.txtBoxProgramName)
        Me.pnlProgName.Controls.Add(Me.Splitter3)
        Me.pnlProgName.Controls.Add(Me.Label3)
        Me.pnlProgName.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlProgName.Location = New System.Drawing.Point(0, 21)
        Me.pnlProgName.Name = "pnlProgName"
        Me.pnlProgName.Size = New System.Drawing.Size(294, 22)
        Me.pnlProgName.TabIndex = 25
        '
        'txtBoxProgramName
        '
        Me.txtBoxProgramName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBoxProgramName.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBoxProgramName.Location = New System.Drawing.Point(113, 0)
        Me.txtBoxProgramName.MaxLength = 12
        Me.txtBoxProgramName.Name = "txtBoxProgramName"
        Me.txtBoxProgramName.Size = New System.Drawing.Size(181, 20)
        Me.txtBoxProgramName.TabIndex = 30
        Me.txtBoxProgramName.Text = "777777777777"
        Me.txtBoxProgramName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtBoxProgramName, GenericCommManager.I18n.GetString("CTLP_PROGRAM_1595"))
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(109, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(4, 22)
        Me.Splitter3.TabIndex = 29
        Me.Splitter3.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 22)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = GenericCommManager.I18n.GetString("CTLP_PROGRAM_1595")
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlProgNumber
        '
        Me.pnlProgNumber.Controls.Add(Me.pnlProgNav)
        Me.pnlProgNumber.Controls.Add(Me.lblProgNumber)
        Me.pnlProgNumber.Controls.Add(Me.Label4)
        Me.pnlProgNumber.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlProgNumber.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgNumber.Name = "pnlProgNumber"
        Me.pnlProgNumber.Size = New System.Drawing.Size(294, 21)
        Me.pnlProgNumber.TabIndex = 24
        '
        'pnlProgNav
        '
        Me.pnlProgNav.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlProgNav.Controls.Add(Me.btnNext)
        Me.pnlProgNav.Controls.Add(Me.btnPrior)
        Me.pnlProgNav.Controls.Add(Me.btnFirst)
        Me.pnlProgNav.Controls.Add(Me.btnLast)
        Me.pnlProgNav.Location = New System.Drawing.Point(112, 0)
        Me.pnlProgNav.Name = "pnlProgNav"
        Me.pnlProgNav.Size = New System.Drawing.Size(112, 20)
        Me.pnlProgNav.TabIndex = 26
        '
        'btnNext
        '
        Me.btnNext.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(56, 0)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(40, 20)
        Me.btnNext.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.btnNext, GenericCommManager.I18n.GetString("CTLR_NEXTPRO_1654"))
        '
        'btnPrior
        '
        Me.btnPrior.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPrior.Image = CType(resources.GetObject("btnPrior.Image"), System.Drawing.Image)
        Me.btnPrior.Location = New System.Drawing.Point(16, 0)
        Me.btnPrior.Name = "btnPrior"
        Me.btnPrior.Size = New System.Drawing.Size(40, 20)
        Me.btnPrior.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.btnPrior, GenericCommManager.I18n.GetString("CTLR_PRIORPR_1655"))
        '
        'btnFirst
        '
        Me.btnFirst.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnFirst.Image = CType(resources.GetObject("btnFirst.Image"), System.Drawing.Image)
        Me.btnFirst.Location = New System.Drawing.Point(0, 0)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(16, 20)
        Me.btnFirst.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.btnFirst, GenericCommManager.I18n.GetString("CTLR_GOTOPRO_1656"))
        '
        'btnLast
        '
        Me.btnLast.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnLast.Image = CType(resources.GetObject("btnLast.Image"), System.Drawing.Image)
        Me.btnLast.Location = New System.Drawing.Point(96, 0)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(16, 20)
        Me.btnLast.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.btnLast, GenericCommManager.I18n.GetString("CTLR_GOTOPRO_1657"))
        '
        'lblProgNumber
        '
        Me.lblProgNumber.BackColor = System.Drawing.Color.White
        Me.lblProgNumber.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProgNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProgNumber.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgNumber.Location = New System.Drawing.Point(224, 0)
        Me.lblProgNumber.Name = "lblProgNumber"
        Me.lblProgNumber.Size = New System.Drawing.Size(70, 21)
        Me.lblProgNumber.TabIndex = 3
        Me.lblProgNumber.Text = "1"
        Me.lblProgNumber.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblProgNumber, GenericCommManager.I18n.GetString("CTLR_PROGRAM_1658"))
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(224, 21)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = GenericCommManager.I18n.GetString("CTLR_PROGRAM_1659")
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProgramMode
        '
        Me.lblProgramMode.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblProgramMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramMode.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgramMode.Location = New System.Drawing.Point(0, 0)
        Me.lblProgramMode.Name = "lblProgramMode"
        Me.lblProgramMode.Size = New System.Drawing.Size(1086, 18)
        Me.lblProgramMode.TabIndex = 21
        Me.lblProgramMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ctlRetrievedProgramHeaders
        '
        Me.Controls.Add(Me.pnlMode)
        Me.Name = "ctlRetrievedProgramHeaders"
        Me.Size = New System.Drawing.Size(1088, 504)
        Me.pnlMode.ResumeLayout(False)
        Me.pnlNonWaterWindow.ResumeLayout(False)
        Me.pnlNWWStartEnd.ResumeLayout(False)
        Me.pnlNonWaterWindowBar.ResumeLayout(False)
        Me.pnlStaDelaySeasonAdj.ResumeLayout(False)
        Me.pnlStaDelay.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.pnlScheduleInfo.ResumeLayout(False)
        Me.pnlScheduleDays.ResumeLayout(False)
        Me.pnlScheduleOptions.ResumeLayout(False)
        Me.pnlNonWaterDaysByDayOfWeek.ResumeLayout(False)
        Me.pnlNonWaterDaysByOddEven.ResumeLayout(False)
        Me.pnlDayOfWeek.ResumeLayout(False)
        Me.pnlInterval.ResumeLayout(False)
        CType(Me.nudRemainingDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudIntervalDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlScheduleMode.ResumeLayout(False)
        Me.pnlStartTimes.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.pnlST_1_2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlST1.ResumeLayout(False)
        Me.pnlMainProgramInfo.ResumeLayout(False)
        Me.pnlStackOverlapControl.ResumeLayout(False)
        Me.pnlProgramNumberName.ResumeLayout(False)
        Me.pnlProgName.ResumeLayout(False)
        Me.pnlProgNumber.ResumeLayout(False)
        Me.pnlProgNav.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
