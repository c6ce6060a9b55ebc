<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditCustomSyncEntry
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditCustomSyncEntry))
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Splitter8 = New System.Windows.Forms.Splitter()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtStartDate = New System.Windows.Forms.DateTimePicker()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dtStartTime = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkEnabled = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dtControllerTime = New System.Windows.Forms.DateTimePicker()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dtControllerDate = New System.Windows.Forms.DateTimePicker()
        Me.chkSendPCTime = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnlControllerTime = New System.Windows.Forms.Panel()
        Me.pnlBottom.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlControllerTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOk)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 337)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(503, 44)
        Me.pnlBottom.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(331, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 27)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(412, 6)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 27)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = I18n.GetString("FRMA_OK_150")
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'Splitter8
        '
        Me.Splitter8.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter8.Enabled = False
        Me.Splitter8.Location = New System.Drawing.Point(0, 332)
        Me.Splitter8.Name = "Splitter8"
        Me.Splitter8.Size = New System.Drawing.Size(503, 5)
        Me.Splitter8.TabIndex = 8
        Me.Splitter8.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(24, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = I18n.GetString("FRME_SYNCDAT_341")
        '
        'dtStartDate
        '
        Me.dtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtStartDate.Location = New System.Drawing.Point(261, 66)
        Me.dtStartDate.Name = "dtStartDate"
        Me.dtStartDate.Size = New System.Drawing.Size(226, 20)
        Me.dtStartDate.TabIndex = 10
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(357, 106)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(130, 25)
        Me.btnReset.TabIndex = 12
        Me.btnReset.Text = I18n.GetString("FRME_RESETST_342")
        Me.ToolTip1.SetToolTip(Me.btnReset, I18n.GetString("FRME_CLICKTO_343"))
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(24, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = I18n.GetString("FRME_COMPLET_344")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(24, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = I18n.GetString("FRME_SYNCTIM_345")
        '
        'dtStartTime
        '
        Me.dtStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtStartTime.Location = New System.Drawing.Point(261, 26)
        Me.dtStartTime.Name = "dtStartTime"
        Me.dtStartTime.Size = New System.Drawing.Size(226, 20)
        Me.dtStartTime.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(24, 155)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = I18n.GetString("FRME_ENABLED_346")
        '
        'chkEnabled
        '
        Me.chkEnabled.AutoSize = True
        Me.chkEnabled.Location = New System.Drawing.Point(87, 155)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(15, 14)
        Me.chkEnabled.TabIndex = 13
        Me.chkEnabled.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(24, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(260, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = I18n.GetString("FRME_CONTROL_347")
        '
        'dtControllerTime
        '
        Me.dtControllerTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtControllerTime.Location = New System.Drawing.Point(257, 13)
        Me.dtControllerTime.Name = "dtControllerTime"
        Me.dtControllerTime.Size = New System.Drawing.Size(226, 20)
        Me.dtControllerTime.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.dtControllerTime, I18n.GetString("FRME_UNCHECK_348"))
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlControllerTime)
        Me.Panel1.Controls.Add(Me.chkSendPCTime)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 199)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(503, 133)
        Me.Panel1.TabIndex = 14
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 194)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(503, 5)
        Me.Splitter1.TabIndex = 15
        Me.Splitter1.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(24, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = I18n.GetString("FRME_CONTROL_349")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(24, 54)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = I18n.GetString("FRME_CONTROL_350")
        '
        'dtControllerDate
        '
        Me.dtControllerDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtControllerDate.Location = New System.Drawing.Point(257, 50)
        Me.dtControllerDate.Name = "dtControllerDate"
        Me.dtControllerDate.Size = New System.Drawing.Size(226, 20)
        Me.dtControllerDate.TabIndex = 12
        '
        'chkSendPCTime
        '
        Me.chkSendPCTime.AutoSize = True
        Me.chkSendPCTime.Checked = True
        Me.chkSendPCTime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSendPCTime.Location = New System.Drawing.Point(472, 19)
        Me.chkSendPCTime.Name = "chkSendPCTime"
        Me.chkSendPCTime.Size = New System.Drawing.Size(15, 14)
        Me.chkSendPCTime.TabIndex = 14
        Me.chkSendPCTime.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(375, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(91, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = I18n.GetString("FRME_SENDPCT_351")
        '
        'pnlControllerTime
        '
        Me.pnlControllerTime.Controls.Add(Me.Label6)
        Me.pnlControllerTime.Controls.Add(Me.dtControllerTime)
        Me.pnlControllerTime.Controls.Add(Me.dtControllerDate)
        Me.pnlControllerTime.Controls.Add(Me.Label7)
        Me.pnlControllerTime.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlControllerTime.Location = New System.Drawing.Point(0, 48)
        Me.pnlControllerTime.Name = "pnlControllerTime"
        Me.pnlControllerTime.Size = New System.Drawing.Size(503, 85)
        Me.pnlControllerTime.TabIndex = 15
        '
        'frmEditCustomSyncEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(503, 381)
        Me.ControlBox = False
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkEnabled)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.dtStartTime)
        Me.Controls.Add(Me.dtStartDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Splitter8)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEditCustomSyncEntry"
        Me.Text = I18n.GetString("FRME_CUSTOMS_352")
        Me.pnlBottom.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlControllerTime.ResumeLayout(False)
        Me.pnlControllerTime.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents Splitter8 As System.Windows.Forms.Splitter
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dtControllerTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents dtControllerDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pnlControllerTime As System.Windows.Forms.Panel
    Friend WithEvents chkSendPCTime As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
