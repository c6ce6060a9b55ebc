Partial Public Class frmOnOff
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents optOff As System.Windows.Forms.RadioButton
    Friend WithEvents optOn As System.Windows.Forms.RadioButton
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlACC As System.Windows.Forms.Panel
    Friend WithEvents lblACCProgOffDays As System.Windows.Forms.Label
    Friend WithEvents udACCOffDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSelectAction As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblSelectAction = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlACC = New System.Windows.Forms.Panel
        Me.lblACCProgOffDays = New System.Windows.Forms.Label
        Me.udACCOffDays = New System.Windows.Forms.NumericUpDown
        Me.optOff = New System.Windows.Forms.RadioButton
        Me.optOn = New System.Windows.Forms.RadioButton
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlACC.SuspendLayout()
        CType(Me.udACCOffDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(72, 16)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(160, 16)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Splitter5)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 134)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(258, 48)
        Me.Panel1.TabIndex = 3
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 0)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(258, 5)
        Me.Splitter5.TabIndex = 23
        Me.Splitter5.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblSelectAction)
        Me.Panel3.Controls.Add(Me.Splitter1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(258, 40)
        Me.Panel3.TabIndex = 5
        '
        'lblSelectAction
        '
        Me.lblSelectAction.BackColor = System.Drawing.Color.LightGray
        Me.lblSelectAction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSelectAction.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectAction.Location = New System.Drawing.Point(0, 11)
        Me.lblSelectAction.Name = "lblSelectAction"
        Me.lblSelectAction.Size = New System.Drawing.Size(258, 24)
        Me.lblSelectAction.TabIndex = 25
        Me.lblSelectAction.Text = GenericCommManager.I18n.GetString("FRMO_SELECTA_1011")
        Me.lblSelectAction.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 35)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(258, 5)
        Me.Splitter1.TabIndex = 24
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pnlACC)
        Me.Panel2.Controls.Add(Me.optOff)
        Me.Panel2.Controls.Add(Me.optOn)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 40)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(258, 94)
        Me.Panel2.TabIndex = 6
        '
        'pnlACC
        '
        Me.pnlACC.Controls.Add(Me.lblACCProgOffDays)
        Me.pnlACC.Controls.Add(Me.udACCOffDays)
        Me.pnlACC.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlACC.Location = New System.Drawing.Point(0, 55)
        Me.pnlACC.Name = "pnlACC"
        Me.pnlACC.Size = New System.Drawing.Size(258, 39)
        Me.pnlACC.TabIndex = 4
        '
        'lblACCProgOffDays
        '
        Me.lblACCProgOffDays.AutoSize = True
        Me.lblACCProgOffDays.Location = New System.Drawing.Point(20, 15)
        Me.lblACCProgOffDays.Name = "lblACCProgOffDays"
        Me.lblACCProgOffDays.Size = New System.Drawing.Size(142, 13)
        Me.lblACCProgOffDays.TabIndex = 3
        Me.lblACCProgOffDays.Text = GenericCommManager.I18n.GetString("FRMO_ACCPROG_1012")
        '
        'udACCOffDays
        '
        Me.udACCOffDays.Location = New System.Drawing.Point(174, 13)
        Me.udACCOffDays.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.udACCOffDays.Name = "udACCOffDays"
        Me.udACCOffDays.Size = New System.Drawing.Size(74, 20)
        Me.udACCOffDays.TabIndex = 2
        Me.udACCOffDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'optOff
        '
        Me.optOff.Location = New System.Drawing.Point(24, 33)
        Me.optOff.Name = "optOff"
        Me.optOff.Size = New System.Drawing.Size(100, 16)
        Me.optOff.TabIndex = 1
        Me.optOff.Text = GenericCommManager.I18n.GetString("FRMO_TURNOFF_1013")
        '
        'optOn
        '
        Me.optOn.Location = New System.Drawing.Point(24, 11)
        Me.optOn.Name = "optOn"
        Me.optOn.Size = New System.Drawing.Size(87, 16)
        Me.optOn.TabIndex = 1
        Me.optOn.Text = GenericCommManager.I18n.GetString("FRMO_TURNON_1014")
        '
        'frmOnOff
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(258, 182)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOnOff"
        Me.Text = GenericCommManager.I18n.GetString("FRMO_ONOFFSE_1015")
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlACC.ResumeLayout(False)
        Me.pnlACC.PerformLayout()
        CType(Me.udACCOffDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
