Partial Public Class ctlProgramScheduleAndStarts
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents pnlStartTimesUsed As System.Windows.Forms.Panel
    Friend WithEvents pnlNextWaterDate As System.Windows.Forms.Panel
    Friend WithEvents lblNextWaterDate As System.Windows.Forms.Label
    Friend WithEvents pnlNextWater As System.Windows.Forms.Panel
    Friend WithEvents pnlSlot As System.Windows.Forms.Panel
    Friend WithEvents lblProgramLetter As System.Windows.Forms.Label
    Friend WithEvents pnlProgramName As System.Windows.Forms.Panel
    Friend WithEvents txtBoxProgramName As System.Windows.Forms.TextBox
    Friend WithEvents ctlProgramWaterDays As ctlWaterDays
    Friend WithEvents ctlStartTimes As ctlStartTimesUsed

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlStartTimesUsed = New System.Windows.Forms.Panel
        Me.ctlStartTimes = New ctlStartTimesUsed
        Me.pnlNextWaterDate = New System.Windows.Forms.Panel
        Me.lblNextWaterDate = New System.Windows.Forms.Label
        Me.pnlNextWater = New System.Windows.Forms.Panel
        Me.ctlProgramWaterDays = New ctlWaterDays
        Me.pnlSlot = New System.Windows.Forms.Panel
        Me.lblProgramLetter = New System.Windows.Forms.Label
        Me.pnlProgramName = New System.Windows.Forms.Panel
        Me.txtBoxProgramName = New System.Windows.Forms.TextBox
        Me.pnlStartTimesUsed.SuspendLayout()
        Me.pnlNextWaterDate.SuspendLayout()
        Me.pnlNextWater.SuspendLayout()
        Me.pnlSlot.SuspendLayout()
        Me.pnlProgramName.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStartTimesUsed
        '
        Me.pnlStartTimesUsed.BackColor = System.Drawing.SystemColors.Control
        Me.pnlStartTimesUsed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStartTimesUsed.Controls.Add(Me.ctlStartTimes)
        Me.pnlStartTimesUsed.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStartTimesUsed.Location = New System.Drawing.Point(0, 96)
        Me.pnlStartTimesUsed.Name = "pnlStartTimesUsed"
        Me.pnlStartTimesUsed.Size = New System.Drawing.Size(120, 24)
        Me.pnlStartTimesUsed.TabIndex = 7
        '
        'ctlStartTimes
        '
        Me.ctlStartTimes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlStartTimes.Location = New System.Drawing.Point(0, 0)
        Me.ctlStartTimes.Name = "ctlStartTimes"
        Me.ctlStartTimes.Program = Nothing
        Me.ctlStartTimes.Size = New System.Drawing.Size(118, 22)
        Me.ctlStartTimes.TabIndex = 0
        '
        'pnlNextWaterDate
        '
        Me.pnlNextWaterDate.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNextWaterDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNextWaterDate.Controls.Add(Me.lblNextWaterDate)
        Me.pnlNextWaterDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNextWaterDate.Location = New System.Drawing.Point(0, 72)
        Me.pnlNextWaterDate.Name = "pnlNextWaterDate"
        Me.pnlNextWaterDate.Size = New System.Drawing.Size(120, 24)
        Me.pnlNextWaterDate.TabIndex = 6
        '
        'lblNextWaterDate
        '
        Me.lblNextWaterDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblNextWaterDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNextWaterDate.Location = New System.Drawing.Point(0, 0)
        Me.lblNextWaterDate.Name = "lblNextWaterDate"
        Me.lblNextWaterDate.Size = New System.Drawing.Size(118, 22)
        Me.lblNextWaterDate.TabIndex = 0
        Me.lblNextWaterDate.Text = "1/1/2006"
        Me.lblNextWaterDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlNextWater
        '
        Me.pnlNextWater.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNextWater.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNextWater.Controls.Add(Me.ctlProgramWaterDays)
        Me.pnlNextWater.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNextWater.Location = New System.Drawing.Point(0, 48)
        Me.pnlNextWater.Name = "pnlNextWater"
        Me.pnlNextWater.Size = New System.Drawing.Size(120, 24)
        Me.pnlNextWater.TabIndex = 5
        '
        'ctlProgramWaterDays
        '
        Me.ctlProgramWaterDays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlProgramWaterDays.Location = New System.Drawing.Point(0, 0)
        Me.ctlProgramWaterDays.Name = "ctlProgramWaterDays"
        Me.ctlProgramWaterDays.Program = Nothing
        Me.ctlProgramWaterDays.Size = New System.Drawing.Size(118, 22)
        Me.ctlProgramWaterDays.TabIndex = 0
        '
        'pnlSlot
        '
        Me.pnlSlot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSlot.Controls.Add(Me.lblProgramLetter)
        Me.pnlSlot.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSlot.Location = New System.Drawing.Point(0, 0)
        Me.pnlSlot.Name = "pnlSlot"
        Me.pnlSlot.Size = New System.Drawing.Size(120, 24)
        Me.pnlSlot.TabIndex = 4
        '
        'lblProgramLetter
        '
        Me.lblProgramLetter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProgramLetter.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramLetter.Location = New System.Drawing.Point(0, 0)
        Me.lblProgramLetter.Name = "lblProgramLetter"
        Me.lblProgramLetter.Size = New System.Drawing.Size(118, 22)
        Me.lblProgramLetter.TabIndex = 0
        Me.lblProgramLetter.Text = GenericCommManager.I18n.GetString("FRMG_A_944")
        Me.lblProgramLetter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlProgramName
        '
        Me.pnlProgramName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProgramName.Controls.Add(Me.txtBoxProgramName)
        Me.pnlProgramName.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlProgramName.Location = New System.Drawing.Point(0, 24)
        Me.pnlProgramName.Name = "pnlProgramName"
        Me.pnlProgramName.Size = New System.Drawing.Size(120, 24)
        Me.pnlProgramName.TabIndex = 8
        '
        'txtBoxProgramName
        '
        Me.txtBoxProgramName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBoxProgramName.Location = New System.Drawing.Point(0, 0)
        Me.txtBoxProgramName.Name = "txtBoxProgramName"
        Me.txtBoxProgramName.Size = New System.Drawing.Size(118, 20)
        Me.txtBoxProgramName.TabIndex = 0
        '
        'ctlProgramScheduleAndStarts
        '
        Me.Controls.Add(Me.pnlStartTimesUsed)
        Me.Controls.Add(Me.pnlNextWaterDate)
        Me.Controls.Add(Me.pnlNextWater)
        Me.Controls.Add(Me.pnlProgramName)
        Me.Controls.Add(Me.pnlSlot)
        Me.Name = "ctlProgramScheduleAndStarts"
        Me.Size = New System.Drawing.Size(120, 120)
        Me.pnlStartTimesUsed.ResumeLayout(False)
        Me.pnlNextWaterDate.ResumeLayout(False)
        Me.pnlNextWater.ResumeLayout(False)
        Me.pnlSlot.ResumeLayout(False)
        Me.pnlProgramName.ResumeLayout(False)
        Me.pnlProgramName.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
