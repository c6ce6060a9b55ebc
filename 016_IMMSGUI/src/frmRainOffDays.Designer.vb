Imports GenericCommManager

Partial Class frmRainOffDays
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSelectAction As System.Windows.Forms.Label
    Friend WithEvents udRainOffDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents udACCDaysOff As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlACC As System.Windows.Forms.Panel
    Friend WithEvents pnlSICI As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblSelectAction = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlSICI = New System.Windows.Forms.Panel
        Me.udRainOffDays = New System.Windows.Forms.NumericUpDown
        Me.lblDays = New System.Windows.Forms.Label
        Me.pnlACC = New System.Windows.Forms.Panel
        Me.udACCDaysOff = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlBottom.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlSICI.SuspendLayout()
        CType(Me.udRainOffDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlACC.SuspendLayout()
        CType(Me.udACCDaysOff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(104, 16)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = I18n.GetString("FRMA_OK_150")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(192, 16)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.Control
        Me.pnlBottom.Controls.Add(Me.Splitter5)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 135)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(290, 48)
        Me.pnlBottom.TabIndex = 3
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 0)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(290, 5)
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
        Me.Panel3.Size = New System.Drawing.Size(290, 40)
        Me.Panel3.TabIndex = 5
        '
        'lblSelectAction
        '
        Me.lblSelectAction.BackColor = System.Drawing.Color.LightGray
        Me.lblSelectAction.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSelectAction.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectAction.Location = New System.Drawing.Point(0, 11)
        Me.lblSelectAction.Name = "lblSelectAction"
        Me.lblSelectAction.Size = New System.Drawing.Size(290, 24)
        Me.lblSelectAction.TabIndex = 25
        Me.lblSelectAction.Text = I18n.GetString("FRMR_PROGRAM_1020")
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
        Me.Splitter1.Size = New System.Drawing.Size(290, 5)
        Me.Splitter1.TabIndex = 24
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pnlSICI)
        Me.Panel2.Controls.Add(Me.pnlACC)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 40)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(290, 95)
        Me.Panel2.TabIndex = 6
        '
        'pnlSICI
        '
        Me.pnlSICI.Controls.Add(Me.udRainOffDays)
        Me.pnlSICI.Controls.Add(Me.lblDays)
        Me.pnlSICI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSICI.Location = New System.Drawing.Point(0, 48)
        Me.pnlSICI.Name = "pnlSICI"
        Me.pnlSICI.Size = New System.Drawing.Size(290, 47)
        Me.pnlSICI.TabIndex = 3
        '
        'udRainOffDays
        '
        Me.udRainOffDays.Location = New System.Drawing.Point(200, 18)
        Me.udRainOffDays.Name = "udRainOffDays"
        Me.udRainOffDays.Size = New System.Drawing.Size(80, 20)
        Me.udRainOffDays.TabIndex = 0
        Me.udRainOffDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udRainOffDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.Location = New System.Drawing.Point(16, 20)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(76, 13)
        Me.lblDays.TabIndex = 1
        Me.lblDays.Text = I18n.GetString("FRMR_SICIOFF_1021")
        '
        'pnlACC
        '
        Me.pnlACC.Controls.Add(Me.udACCDaysOff)
        Me.pnlACC.Controls.Add(Me.Label1)
        Me.pnlACC.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlACC.Location = New System.Drawing.Point(0, 0)
        Me.pnlACC.Name = "pnlACC"
        Me.pnlACC.Size = New System.Drawing.Size(290, 48)
        Me.pnlACC.TabIndex = 2
        '
        'udACCDaysOff
        '
        Me.udACCDaysOff.Location = New System.Drawing.Point(200, 16)
        Me.udACCDaysOff.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.udACCDaysOff.Name = "udACCDaysOff"
        Me.udACCDaysOff.Size = New System.Drawing.Size(80, 20)
        Me.udACCDaysOff.TabIndex = 0
        Me.udACCDaysOff.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = I18n.GetString("FRMO_ACCPROG_1012")
        '
        'frmRainOffDays
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(290, 183)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRainOffDays"
        Me.Text = I18n.GetString("FRMO_ONOFFSE_1015")
        Me.pnlBottom.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlSICI.ResumeLayout(False)
        Me.pnlSICI.PerformLayout()
        CType(Me.udRainOffDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlACC.ResumeLayout(False)
        Me.pnlACC.PerformLayout()
        CType(Me.udACCDaysOff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
