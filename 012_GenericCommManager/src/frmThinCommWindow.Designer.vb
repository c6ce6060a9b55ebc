<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmThinCommWindow
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            Try
                If Me.CtlListener1 IsNot Nothing Then Me.CtlListener1.Dispose()
            Catch ex As Exception
            End Try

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmThinCommWindow))
        Me.CtlListener1 = New GenericCommManager.ctlListener()
        Me.pnlAutoClose = New System.Windows.Forms.Panel()
        Me.lblCountdown = New System.Windows.Forms.Label()
        Me.lblMSG = New System.Windows.Forms.Label()
        Me.btnCancelAutoClose = New System.Windows.Forms.Button()
        Me.pnlAutoClose.SuspendLayout()
        Me.SuspendLayout()
        '
        'CtlListener1
        '
        Me.CtlListener1.ComMGR = Nothing
        Me.CtlListener1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlListener1.EnabledForEvents = True
        Me.CtlListener1.Items = Nothing
        Me.CtlListener1.Location = New System.Drawing.Point(0, 0)
        Me.CtlListener1.Name = "CtlListener1"
        Me.CtlListener1.Size = New System.Drawing.Size(833, 462)
        Me.CtlListener1.TabIndex = 1
        '
        'pnlAutoClose
        '
        Me.pnlAutoClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlAutoClose.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlAutoClose.Controls.Add(Me.lblCountdown)
        Me.pnlAutoClose.Controls.Add(Me.lblMSG)
        Me.pnlAutoClose.Controls.Add(Me.btnCancelAutoClose)
        Me.pnlAutoClose.Location = New System.Drawing.Point(189, 222)
        Me.pnlAutoClose.Name = "pnlAutoClose"
        Me.pnlAutoClose.Size = New System.Drawing.Size(406, 53)
        Me.pnlAutoClose.TabIndex = 2
        '
        'lblCountdown
        '
        Me.lblCountdown.BackColor = System.Drawing.Color.CornflowerBlue
        Me.lblCountdown.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCountdown.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountdown.Location = New System.Drawing.Point(183, 13)
        Me.lblCountdown.Name = "lblCountdown"
        Me.lblCountdown.Size = New System.Drawing.Size(97, 26)
        Me.lblCountdown.TabIndex = 2
        Me.lblCountdown.Text = I18n.GetString("FRMT_10SEC_2075")
        Me.lblCountdown.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMSG
        '
        Me.lblMSG.AutoSize = True
        Me.lblMSG.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, I18n.GetFontStyle("FNT_STYLE_BOLD") Or I18n.GetFontStyle("FNT_STYLE_ITALIC"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMSG.Location = New System.Drawing.Point(14, 19)
        Me.lblMSG.Name = "lblMSG"
        Me.lblMSG.Size = New System.Drawing.Size(165, 15)
        Me.lblMSG.TabIndex = 1
        Me.lblMSG.Text = I18n.GetString("FRMT_FORMWIL_377")
        '
        'btnCancelAutoClose
        '
        Me.btnCancelAutoClose.BackColor = System.Drawing.Color.LightSlateGray
        Me.btnCancelAutoClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelAutoClose.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelAutoClose.Location = New System.Drawing.Point(299, 13)
        Me.btnCancelAutoClose.Name = "btnCancelAutoClose"
        Me.btnCancelAutoClose.Size = New System.Drawing.Size(85, 27)
        Me.btnCancelAutoClose.TabIndex = 0
        Me.btnCancelAutoClose.Text = I18n.GetString("FRMA_CANCEL_149")
        Me.btnCancelAutoClose.UseVisualStyleBackColor = False
        '
        'frmThinCommWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(833, 462)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlAutoClose)
        Me.Controls.Add(Me.CtlListener1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(690, 470)
        Me.Name = "frmThinCommWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = I18n.GetString("FRMC_COMMUNI_322")
        Me.pnlAutoClose.ResumeLayout(False)
        Me.pnlAutoClose.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents CtlListener1 As GenericCommManager.ctlListener
    Friend WithEvents pnlAutoClose As System.Windows.Forms.Panel
    Friend WithEvents lblMSG As System.Windows.Forms.Label
    Friend WithEvents btnCancelAutoClose As System.Windows.Forms.Button
    Friend WithEvents lblCountdown As System.Windows.Forms.Label
End Class
