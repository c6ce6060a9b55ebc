Partial Class frmAutoSyncCountdown
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tmrCountDown As System.Timers.Timer
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblAutosynchWarning As System.Windows.Forms.Label
    Friend WithEvents splTopBottom As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblRemainingSeconds As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lblSyncType As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.tmrCountDown = New System.Timers.Timer(1000)
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblSyncType = New System.Windows.Forms.Label
        Me.lblAutosynchWarning = New System.Windows.Forms.Label
        Me.splTopBottom = New System.Windows.Forms.Splitter
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblRemainingSeconds = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlTop.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(3, 46)
        Me.ProgressBar1.Maximum = 10
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(274, 16)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(147, 147)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(73, 147)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = I18n.GetString("FRMA_OK_150")
        '
        'tmrCountDown
        '
        Me.tmrCountDown.Interval = 1000
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblSyncType)
        Me.pnlTop.Controls.Add(Me.lblAutosynchWarning)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(284, 64)
        Me.pnlTop.TabIndex = 5
        '
        'lblSyncType
        '
        Me.lblSyncType.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblSyncType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSyncType.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSyncType.Location = New System.Drawing.Point(0, 0)
        Me.lblSyncType.Name = "lblSyncType"
        Me.lblSyncType.Size = New System.Drawing.Size(284, 24)
        Me.lblSyncType.TabIndex = 2
        Me.lblSyncType.Text = I18n.GetString("FRMA_SYNCTYP_279")
        Me.lblSyncType.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAutosynchWarning
        '
        Me.lblAutosynchWarning.AutoSize = True
        Me.lblAutosynchWarning.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_ITALIC"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAutosynchWarning.Location = New System.Drawing.Point(40, 36)
        Me.lblAutosynchWarning.Name = "lblAutosynchWarning"
        Me.lblAutosynchWarning.Size = New System.Drawing.Size(189, 13)
        Me.lblAutosynchWarning.TabIndex = 1
        Me.lblAutosynchWarning.Text = I18n.GetString("FRMA_THEAUTO_280")
        '
        'splTopBottom
        '
        Me.splTopBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splTopBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splTopBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.splTopBottom.Location = New System.Drawing.Point(0, 64)
        Me.splTopBottom.Name = "splTopBottom"
        Me.splTopBottom.Size = New System.Drawing.Size(284, 5)
        Me.splTopBottom.TabIndex = 7
        Me.splTopBottom.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gray
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.lblRemainingSeconds)
        Me.Panel1.Controls.Add(Me.ProgressBar1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 69)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(284, 67)
        Me.Panel1.TabIndex = 8
        '
        'lblRemainingSeconds
        '
        Me.lblRemainingSeconds.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 14.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemainingSeconds.Location = New System.Drawing.Point(6, 12)
        Me.lblRemainingSeconds.Name = "lblRemainingSeconds"
        Me.lblRemainingSeconds.Size = New System.Drawing.Size(268, 24)
        Me.lblRemainingSeconds.TabIndex = 1
        Me.lblRemainingSeconds.Text = I18n.GetString("FRMA_10SECON_2074")
        Me.lblRemainingSeconds.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 136)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(284, 5)
        Me.Splitter1.TabIndex = 9
        Me.Splitter1.TabStop = False
        '
        'frmAutoSyncCountdown
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(282, 176)
        Me.ControlBox = False
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.splTopBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(290, 184)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(290, 184)
        Me.Name = "frmAutoSyncCountdown"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
