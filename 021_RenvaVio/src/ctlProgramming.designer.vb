<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlProgramming
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ctlGroupBox As RenvaVio.UltraGroupBoxCustom
    Friend WithEvents panTop As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents panLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents lblNextWaterDate As System.Windows.Forms.Label
    Friend WithEvents lblSchedule As System.Windows.Forms.Label
    Friend WithEvents CtlProgramSummary1 As RenvaVio.ctlProgramSummary
    Friend WithEvents lblStartTimes As System.Windows.Forms.Label
    Friend WithEvents lblSpace1 As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents lblActualStart As System.Windows.Forms.Label
    Friend WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents scrStartTimeScroll As RenvaVio.ctlCustomScroller
    Friend WithEvents lblProgramName As System.Windows.Forms.Label
    Friend WithEvents lblProgramLetter As System.Windows.Forms.Label
    Public WithEvents ctlSlot1 As RenvaVio.ctlProgramSlot
    Public WithEvents ctlSlot2 As RenvaVio.ctlProgramSlot
    Public WithEvents ctlSlot3 As RenvaVio.ctlProgramSlot
    Public WithEvents ctlSlot4 As RenvaVio.ctlProgramSlot
    Public WithEvents ctlSlot5 As RenvaVio.ctlProgramSlot
    Public WithEvents ctlSlot6 As RenvaVio.ctlProgramSlot

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlProgramming))
        Me.ctlGroupBox = New RenvaVio.UltraGroupBoxCustom()
        Me.panTop = New RenvaVio.ctlFlickerFreePanel()
        Me.ctlSlot6 = New RenvaVio.ctlProgramSlot()
        Me.ctlSlot5 = New RenvaVio.ctlProgramSlot()
        Me.ctlSlot4 = New RenvaVio.ctlProgramSlot()
        Me.ctlSlot3 = New RenvaVio.ctlProgramSlot()
        Me.ctlSlot2 = New RenvaVio.ctlProgramSlot()
        Me.ctlSlot1 = New RenvaVio.ctlProgramSlot()
        Me.scrStartTimeScroll = New RenvaVio.ctlCustomScroller()
        Me.panLeft = New RenvaVio.ctlFlickerFreePanel()
        Me.lblStationDelay = New System.Windows.Forms.Label()
        Me.lblBlank = New System.Windows.Forms.Label()
        Me.lblStackOverlapMode = New System.Windows.Forms.Label()
        Me.lblPgmSeasonAdjust = New System.Windows.Forms.Label()
        Me.lblET = New System.Windows.Forms.Label()
        Me.lblEndTime = New System.Windows.Forms.Label()
        Me.lblActualStart = New System.Windows.Forms.Label()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.lblSpace1 = New System.Windows.Forms.Label()
        Me.lblStartTimes = New System.Windows.Forms.Label()
        Me.lblNextWaterDate = New System.Windows.Forms.Label()
        Me.lblSchedule = New System.Windows.Forms.Label()
        Me.lblProgramName = New System.Windows.Forms.Label()
        Me.lblProgramLetter = New System.Windows.Forms.Label()
        Me.CtlRuntimes1 = New RenvaVio.ctlRuntimes()
        Me.CtlProgramSummary1 = New RenvaVio.ctlProgramSummary()
        Me.panTop.SuspendLayout()
        Me.panLeft.SuspendLayout()
        Me.ctlGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.ctlSlot6)
        Me.panTop.Controls.Add(Me.ctlSlot5)
        Me.panTop.Controls.Add(Me.ctlSlot4)
        Me.panTop.Controls.Add(Me.ctlSlot3)
        Me.panTop.Controls.Add(Me.ctlSlot2)
        Me.panTop.Controls.Add(Me.ctlSlot1)
        Me.panTop.Controls.Add(Me.scrStartTimeScroll)
        Me.panTop.Controls.Add(Me.panLeft)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(808, 298)
        Me.panTop.TabIndex = 21
        '
        'ctlSlot6
        '
        Me.ctlSlot6.Location = New System.Drawing.Point(562, 0)
        Me.ctlSlot6.Name = "ctlSlot6"
        Me.ctlSlot6.Program = Nothing
        Me.ctlSlot6.Size = New System.Drawing.Size(91, 298)
        Me.ctlSlot6.TabIndex = 52
        '
        'ctlSlot5
        '
        Me.ctlSlot5.Location = New System.Drawing.Point(471, 0)
        Me.ctlSlot5.Name = "ctlSlot5"
        Me.ctlSlot5.Program = Nothing
        Me.ctlSlot5.Size = New System.Drawing.Size(91, 298)
        Me.ctlSlot5.TabIndex = 51
        '
        'ctlSlot4
        '
        Me.ctlSlot4.Location = New System.Drawing.Point(380, 0)
        Me.ctlSlot4.Name = "ctlSlot4"
        Me.ctlSlot4.Program = Nothing
        Me.ctlSlot4.Size = New System.Drawing.Size(91, 298)
        Me.ctlSlot4.TabIndex = 50
        '
        'ctlSlot3
        '
        Me.ctlSlot3.Location = New System.Drawing.Point(289, 0)
        Me.ctlSlot3.Name = "ctlSlot3"
        Me.ctlSlot3.Program = Nothing
        Me.ctlSlot3.Size = New System.Drawing.Size(91, 298)
        Me.ctlSlot3.TabIndex = 49
        '
        'ctlSlot2
        '
        Me.ctlSlot2.Location = New System.Drawing.Point(198, 0)
        Me.ctlSlot2.Name = "ctlSlot2"
        Me.ctlSlot2.Program = Nothing
        Me.ctlSlot2.Size = New System.Drawing.Size(91, 298)
        Me.ctlSlot2.TabIndex = 48
        '
        'ctlSlot1
        '
        Me.ctlSlot1.Location = New System.Drawing.Point(107, 0)
        Me.ctlSlot1.Name = "ctlSlot1"
        Me.ctlSlot1.Program = Nothing
        Me.ctlSlot1.Size = New System.Drawing.Size(91, 298)
        Me.ctlSlot1.TabIndex = 47
        '
        'scrStartTimeScroll
        '
        Me.scrStartTimeScroll.Location = New System.Drawing.Point(656, 129)
        Me.scrStartTimeScroll.Maximum = 8
        Me.scrStartTimeScroll.Minimum = 0
        Me.scrStartTimeScroll.Name = "scrStartTimeScroll"
        Me.scrStartTimeScroll.Size = New System.Drawing.Size(15, 68)
        Me.scrStartTimeScroll.TabIndex = 46
        Me.scrStartTimeScroll.Value = 0
        '
        'panLeft
        '
        Me.panLeft.Controls.Add(Me.lblStationDelay)
        Me.panLeft.Controls.Add(Me.lblBlank)
        Me.panLeft.Controls.Add(Me.lblStackOverlapMode)
        Me.panLeft.Controls.Add(Me.lblPgmSeasonAdjust)
        Me.panLeft.Controls.Add(Me.lblET)
        Me.panLeft.Controls.Add(Me.lblEndTime)
        Me.panLeft.Controls.Add(Me.lblActualStart)
        Me.panLeft.Controls.Add(Me.lblStartTime)
        Me.panLeft.Controls.Add(Me.lblSpace1)
        Me.panLeft.Controls.Add(Me.lblStartTimes)
        Me.panLeft.Controls.Add(Me.lblNextWaterDate)
        Me.panLeft.Controls.Add(Me.lblSchedule)
        Me.panLeft.Controls.Add(Me.lblProgramName)
        Me.panLeft.Controls.Add(Me.lblProgramLetter)
        Me.panLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.panLeft.Location = New System.Drawing.Point(0, 0)
        Me.panLeft.Name = "panLeft"
        Me.panLeft.Size = New System.Drawing.Size(107, 298)
        Me.panLeft.TabIndex = 31
        '
        'lblStationDelay
        '
        Me.lblStationDelay.BackColor = System.Drawing.SystemColors.Control
        Me.lblStationDelay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStationDelay.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStationDelay.Location = New System.Drawing.Point(0, 272)
        Me.lblStationDelay.Name = "lblStationDelay"
        Me.lblStationDelay.Size = New System.Drawing.Size(107, 19)
        Me.lblStationDelay.TabIndex = 60
        Me.lblStationDelay.Text = GenericCommManager.I18n.GetString("FRMG_STATION_955")
        Me.lblStationDelay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBlank
        '
        Me.lblBlank.BackColor = System.Drawing.SystemColors.Control
        Me.lblBlank.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBlank.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBlank.Location = New System.Drawing.Point(0, 253)
        Me.lblBlank.Name = "lblBlank"
        Me.lblBlank.Size = New System.Drawing.Size(107, 19)
        Me.lblBlank.TabIndex = 59
        Me.lblBlank.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStackOverlapMode
        '
        Me.lblStackOverlapMode.BackColor = System.Drawing.SystemColors.Control
        Me.lblStackOverlapMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStackOverlapMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStackOverlapMode.Location = New System.Drawing.Point(0, 234)
        Me.lblStackOverlapMode.Name = "lblStackOverlapMode"
        Me.lblStackOverlapMode.Size = New System.Drawing.Size(107, 19)
        Me.lblStackOverlapMode.TabIndex = 58
        Me.lblStackOverlapMode.Text = GenericCommManager.I18n.GetString("FRMG_STARTMO_954")
        Me.lblStackOverlapMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPgmSeasonAdjust
        '
        Me.lblPgmSeasonAdjust.BackColor = System.Drawing.SystemColors.Control
        Me.lblPgmSeasonAdjust.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPgmSeasonAdjust.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPgmSeasonAdjust.Location = New System.Drawing.Point(0, 212)
        Me.lblPgmSeasonAdjust.Name = "lblPgmSeasonAdjust"
        Me.lblPgmSeasonAdjust.Size = New System.Drawing.Size(107, 22)
        Me.lblPgmSeasonAdjust.TabIndex = 57
        Me.lblPgmSeasonAdjust.Text = GenericCommManager.I18n.GetString("FORM_SEASONA_86")
        Me.lblPgmSeasonAdjust.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblET
        '
        Me.lblET.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblET.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblET.Location = New System.Drawing.Point(0, 192)
        Me.lblET.Name = "lblET"
        Me.lblET.Size = New System.Drawing.Size(107, 20)
        Me.lblET.TabIndex = 56
        Me.lblET.Text = GenericCommManager.I18n.GetString("FRMG_ETMODE_953")
        Me.lblET.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEndTime
        '
        Me.lblEndTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblEndTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEndTime.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblEndTime.Location = New System.Drawing.Point(0, 169)
        Me.lblEndTime.Name = "lblEndTime"
        Me.lblEndTime.Size = New System.Drawing.Size(107, 23)
        Me.lblEndTime.TabIndex = 49
        Me.lblEndTime.Text = GenericCommManager.I18n.GetString("CTLO_ENDTIME_1559")
        Me.lblEndTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblActualStart
        '
        Me.lblActualStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblActualStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblActualStart.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblActualStart.Location = New System.Drawing.Point(0, 146)
        Me.lblActualStart.Name = "lblActualStart"
        Me.lblActualStart.Size = New System.Drawing.Size(107, 23)
        Me.lblActualStart.TabIndex = 48
        Me.lblActualStart.Text = GenericCommManager.I18n.GetString("CTLP_ACTUALS_1590")
        Me.lblActualStart.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStartTime
        '
        Me.lblStartTime.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblStartTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStartTime.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStartTime.Location = New System.Drawing.Point(0, 123)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(107, 23)
        Me.lblStartTime.TabIndex = 47
        Me.lblStartTime.Text = GenericCommManager.I18n.GetString("CTLP_STARTTI_1591")
        Me.lblStartTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSpace1
        '
        Me.lblSpace1.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblSpace1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSpace1.Location = New System.Drawing.Point(0, 120)
        Me.lblSpace1.Name = "lblSpace1"
        Me.lblSpace1.Size = New System.Drawing.Size(107, 3)
        Me.lblSpace1.TabIndex = 46
        Me.lblSpace1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStartTimes
        '
        Me.lblStartTimes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStartTimes.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStartTimes.Location = New System.Drawing.Point(0, 96)
        Me.lblStartTimes.Name = "lblStartTimes"
        Me.lblStartTimes.Size = New System.Drawing.Size(107, 24)
        Me.lblStartTimes.TabIndex = 40
        Me.lblStartTimes.Text = GenericCommManager.I18n.GetString("CTLP_STARTTI_1592")
        Me.lblStartTimes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNextWaterDate
        '
        Me.lblNextWaterDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNextWaterDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNextWaterDate.Location = New System.Drawing.Point(0, 72)
        Me.lblNextWaterDate.Name = "lblNextWaterDate"
        Me.lblNextWaterDate.Size = New System.Drawing.Size(107, 24)
        Me.lblNextWaterDate.TabIndex = 32
        Me.lblNextWaterDate.Text = GenericCommManager.I18n.GetString("CTLP_NEXTWAT_1593")
        Me.lblNextWaterDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSchedule
        '
        Me.lblSchedule.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchedule.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSchedule.Location = New System.Drawing.Point(0, 48)
        Me.lblSchedule.Name = "lblSchedule"
        Me.lblSchedule.Size = New System.Drawing.Size(107, 24)
        Me.lblSchedule.TabIndex = 31
        Me.lblSchedule.Text = GenericCommManager.I18n.GetString("CTLP_DAYSTOW_1594")
        Me.lblSchedule.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProgramName
        '
        Me.lblProgramName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgramName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramName.Location = New System.Drawing.Point(0, 24)
        Me.lblProgramName.Name = "lblProgramName"
        Me.lblProgramName.Size = New System.Drawing.Size(107, 24)
        Me.lblProgramName.TabIndex = 55
        Me.lblProgramName.Text = GenericCommManager.I18n.GetString("CTLP_PROGRAM_1595")
        Me.lblProgramName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProgramLetter
        '
        Me.lblProgramLetter.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblProgramLetter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgramLetter.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramLetter.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramLetter.Location = New System.Drawing.Point(0, 0)
        Me.lblProgramLetter.Name = "lblProgramLetter"
        Me.lblProgramLetter.Size = New System.Drawing.Size(107, 24)
        Me.lblProgramLetter.TabIndex = 30
        Me.lblProgramLetter.Text = GenericCommManager.I18n.GetString("CTLA_PROGRAM_1213")
        Me.lblProgramLetter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CtlRuntimes1
        '
        Me.CtlRuntimes1.Controller = Nothing
        Me.CtlRuntimes1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlRuntimes1.Location = New System.Drawing.Point(0, 298)
        Me.CtlRuntimes1.Name = "CtlRuntimes1"
        Me.CtlRuntimes1.ShowCycleAndSoak = False
        Me.CtlRuntimes1.Size = New System.Drawing.Size(808, 170)
        Me.CtlRuntimes1.TabIndex = 25
        '
        'CtlProgramSummary1
        '
        Me.CtlProgramSummary1.ColumnOneWidth = 107
        Me.CtlProgramSummary1.Controller = Nothing
        Me.CtlProgramSummary1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlProgramSummary1.GeneralColumnWidth = 91
        Me.CtlProgramSummary1.Location = New System.Drawing.Point(0, 468)
        Me.CtlProgramSummary1.Name = "CtlProgramSummary1"
        Me.CtlProgramSummary1.Size = New System.Drawing.Size(808, 52)
        Me.CtlProgramSummary1.TabIndex = 23
        '
        'ctlGroupBox
        '
        Me.ctlGroupBox.Controls.Add(Me.CtlRuntimes1)
        Me.ctlGroupBox.Controls.Add(Me.CtlProgramSummary1)
        Me.ctlGroupBox.Controls.Add(Me.panTop)
        Me.ctlGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'ctlProgramming
        '
        Me.Controls.Add(Me.ctlGroupBox)
        Me.Name = "ctlProgramming"
        Me.Size = New System.Drawing.Size(808, 520)
        Me.panTop.ResumeLayout(False)
        Me.panLeft.ResumeLayout(False)
        Me.CtlRuntimes1.ResumeLayout(False)
        Me.ctlGroupBox.ResumeLayout(False)
        Me.ctlGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents CtlRuntimes1 As RenvaVio.ctlRuntimes
    Friend WithEvents lblET As System.Windows.Forms.Label
    Friend WithEvents lblPgmSeasonAdjust As System.Windows.Forms.Label
    Friend WithEvents lblStackOverlapMode As System.Windows.Forms.Label
    Friend WithEvents lblStationDelay As System.Windows.Forms.Label
    Friend WithEvents lblBlank As System.Windows.Forms.Label
End Class
