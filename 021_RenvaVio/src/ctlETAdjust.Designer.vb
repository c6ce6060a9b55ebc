<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlETAdjust
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblYes = New System.Windows.Forms.Label
        Me.lblNo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblYes
        '
        Me.lblYes.BackColor = System.Drawing.Color.White
        Me.lblYes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblYes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblYes.Location = New System.Drawing.Point(0, 0)
        Me.lblYes.Name = "lblYes"
        Me.lblYes.Size = New System.Drawing.Size(60, 21)
        Me.lblYes.TabIndex = 1
        Me.lblYes.Text = GenericCommManager.I18n.GetString("CTLE_YES_1362")
        Me.lblYes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNo
        '
        Me.lblNo.BackColor = System.Drawing.Color.White
        Me.lblNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNo.Location = New System.Drawing.Point(0, 0)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(60, 21)
        Me.lblNo.TabIndex = 2
        Me.lblNo.Text = GenericCommManager.I18n.GetString("CTLE_NO_1363")
        Me.lblNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctlETAdjust
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblNo)
        Me.Controls.Add(Me.lblYes)
        Me.Name = "ctlETAdjust"
        Me.Size = New System.Drawing.Size(60, 21)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblYes As System.Windows.Forms.Label
    Friend WithEvents lblNo As System.Windows.Forms.Label

End Class
