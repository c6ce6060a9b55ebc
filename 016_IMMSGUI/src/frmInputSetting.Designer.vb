Partial Class frmInputSetting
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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblInputMsg As System.Windows.Forms.Label
    Friend WithEvents udRuntime As System.Windows.Forms.NumericUpDown
    Friend WithEvents CtlBasicHMS1 As RenvaVio.ctlBasicHMS

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblInputMsg = New System.Windows.Forms.Label
        Me.udRuntime = New System.Windows.Forms.NumericUpDown
        Me.CtlBasicHMS1 = New RenvaVio.ctlBasicHMS
        CType(Me.udRuntime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(128, 56)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(215, 55)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'lblInputMsg
        '
        Me.lblInputMsg.Location = New System.Drawing.Point(45, 12)
        Me.lblInputMsg.Name = "lblInputMsg"
        Me.lblInputMsg.Size = New System.Drawing.Size(168, 24)
        Me.lblInputMsg.TabIndex = 3
        Me.lblInputMsg.Text = GenericCommManager.I18n.GetString("FRMI_SETTHER_979")
        Me.lblInputMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udRuntime
        '
        Me.udRuntime.Location = New System.Drawing.Point(237, 16)
        Me.udRuntime.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.udRuntime.Name = "udRuntime"
        Me.udRuntime.Size = New System.Drawing.Size(104, 20)
        Me.udRuntime.TabIndex = 4
        Me.udRuntime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CtlBasicHMS1
        '
        Me.CtlBasicHMS1.AlarmDelay = False
        Me.CtlBasicHMS1.BackColor = System.Drawing.SystemColors.Control
        Me.CtlBasicHMS1.Controller = Nothing
        Me.CtlBasicHMS1.ControllerType = Nothing
        Me.CtlBasicHMS1.Location = New System.Drawing.Point(237, 18)
        Me.CtlBasicHMS1.Name = "CtlBasicHMS1"
        Me.CtlBasicHMS1.Size = New System.Drawing.Size(104, 19)
        Me.CtlBasicHMS1.TabIndex = 5
        Me.CtlBasicHMS1.Time = System.TimeSpan.Parse("00:00:00")
        '
        'frmInputSetting
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(410, 96)
        Me.ControlBox = False
        Me.Controls.Add(Me.CtlBasicHMS1)
        Me.Controls.Add(Me.udRuntime)
        Me.Controls.Add(Me.lblInputMsg)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInputSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = GenericCommManager.I18n.GetString("FRMI_RUNTIME_980")
        CType(Me.udRuntime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
