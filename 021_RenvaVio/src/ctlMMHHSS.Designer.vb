Partial Class ctlMMHHSS
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtTime As System.Windows.Forms.TextBox
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.txtTime = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VScrollBar1.Location = New System.Drawing.Point(95, 0)
        Me.VScrollBar1.MaximumSize = New System.Drawing.Size(14, 20)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(14, 20)
        Me.VScrollBar1.TabIndex = 9
        '
        'txtTime
        '
        Me.txtTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTime.Location = New System.Drawing.Point(0, 0)
        Me.txtTime.Name = "txtTime"
        Me.txtTime.Size = New System.Drawing.Size(95, 20)
        Me.txtTime.TabIndex = 10
        Me.txtTime.Text = "<hh:mm:ss>"
        Me.txtTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ctlMMHHSS
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.txtTime)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Name = "ctlMMHHSS"
        Me.Size = New System.Drawing.Size(109, 21)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
