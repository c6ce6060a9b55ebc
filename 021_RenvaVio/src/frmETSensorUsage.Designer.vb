Option Compare Text
Option Explicit On
Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETSensorUsage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Splitter9 As System.Windows.Forms.Splitter
    Friend WithEvents optNo As System.Windows.Forms.RadioButton
    Friend WithEvents optYes As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.optNo = New System.Windows.Forms.RadioButton
        Me.optYes = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Splitter9 = New System.Windows.Forms.Splitter
        Me.pnlTop.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.optNo)
        Me.pnlTop.Controls.Add(Me.optYes)
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(450, 123)
        Me.pnlTop.TabIndex = 2
        '
        'optNo
        '
        Me.optNo.AutoSize = True
        Me.optNo.Checked = True
        Me.optNo.Location = New System.Drawing.Point(334, 19)
        Me.optNo.Name = "optNo"
        Me.optNo.Size = New System.Drawing.Size(39, 17)
        Me.optNo.TabIndex = 1
        Me.optNo.TabStop = True
        Me.optNo.Text = GenericCommManager.I18n.GetString("CTLE_NO_1363")
        Me.optNo.UseVisualStyleBackColor = True
        '
        'optYes
        '
        Me.optYes.AutoSize = True
        Me.optYes.Location = New System.Drawing.Point(224, 19)
        Me.optYes.Name = "optYes"
        Me.optYes.Size = New System.Drawing.Size(43, 17)
        Me.optYes.TabIndex = 1
        Me.optYes.Text = GenericCommManager.I18n.GetString("CTLE_YES_1362")
        Me.optYes.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(45, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = GenericCommManager.I18n.GetString("FRME_USEETSE_1853")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 65)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(450, 58)
        Me.Panel1.TabIndex = 35
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(224, 16)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 30)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(334, 16)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 30)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'Splitter9
        '
        Me.Splitter9.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter9.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter9.Enabled = False
        Me.Splitter9.Location = New System.Drawing.Point(0, 60)
        Me.Splitter9.Name = "Splitter9"
        Me.Splitter9.Size = New System.Drawing.Size(450, 5)
        Me.Splitter9.TabIndex = 36
        Me.Splitter9.TabStop = False
        '
        'frmETSensorUsage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 123)
        Me.ControlBox = False
        Me.Controls.Add(Me.Splitter9)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmETSensorUsage"
        Me.Text = GenericCommManager.I18n.GetString("FRME_ETOPERA_1854")
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
