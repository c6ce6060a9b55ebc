<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPurgeCommReportRange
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPurgeCommReportRange))
    Me.pnlBottom = New System.Windows.Forms.Panel
    Me.Splitter2 = New System.Windows.Forms.Splitter
    Me.btnCancel = New System.Windows.Forms.Button
    Me.btnOK = New System.Windows.Forms.Button
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.Splitter1 = New System.Windows.Forms.Splitter
    Me.CheckBox1 = New System.Windows.Forms.CheckBox
    Me.dtStart = New System.Windows.Forms.DateTimePicker
    Me.dtEnd = New System.Windows.Forms.DateTimePicker
    Me.lblStart = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.btnBrowse = New System.Windows.Forms.Button
    Me.TextBox1 = New System.Windows.Forms.TextBox
    Me.lblPath = New System.Windows.Forms.Label
    Me.grpSave = New System.Windows.Forms.GroupBox
    Me.grpDates = New System.Windows.Forms.GroupBox
    Me.pnlBottom.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.grpSave.SuspendLayout()
    Me.grpDates.SuspendLayout()
    Me.SuspendLayout()
    '
    'pnlBottom
    '
    Me.pnlBottom.Controls.Add(Me.Splitter2)
    Me.pnlBottom.Controls.Add(Me.btnCancel)
    Me.pnlBottom.Controls.Add(Me.btnOK)
    Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlBottom.Location = New System.Drawing.Point(0, 311)
    Me.pnlBottom.Name = "pnlBottom"
    Me.pnlBottom.Size = New System.Drawing.Size(786, 47)
    Me.pnlBottom.TabIndex = 5
    '
    'Splitter2
    '
    Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
    Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
    Me.Splitter2.Location = New System.Drawing.Point(0, 0)
    Me.Splitter2.Name = "Splitter2"
    Me.Splitter2.Size = New System.Drawing.Size(786, 5)
    Me.Splitter2.TabIndex = 6
    Me.Splitter2.TabStop = False
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btnCancel.Location = New System.Drawing.Point(496, 9)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(141, 31)
    Me.btnCancel.TabIndex = 4
    Me.btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
    '
    'btnOK
    '
    Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOK.Enabled = False
    Me.btnOK.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btnOK.Location = New System.Drawing.Point(638, 9)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(143, 31)
    Me.btnOK.TabIndex = 3
    Me.btnOK.Text = I18n.GetString("FRMA_OK_150")
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.Splitter1)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(786, 15)
    Me.Panel1.TabIndex = 6
    '
    'Splitter1
    '
    Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
    Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Splitter1.Location = New System.Drawing.Point(0, 10)
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.Size = New System.Drawing.Size(786, 5)
    Me.Splitter1.TabIndex = 7
    Me.Splitter1.TabStop = False
    '
    'CheckBox1
    '
    Me.CheckBox1.Location = New System.Drawing.Point(34, 151)
    Me.CheckBox1.Name = "CheckBox1"
    Me.CheckBox1.Size = New System.Drawing.Size(219, 23)
    Me.CheckBox1.TabIndex = 7
    Me.CheckBox1.Text = I18n.GetString("FRMP_SAVEPUR_368")
    Me.CheckBox1.UseVisualStyleBackColor = True
    '
    'dtStart
    '
    Me.dtStart.Location = New System.Drawing.Point(123, 34)
    Me.dtStart.Name = "dtStart"
    Me.dtStart.ShowCheckBox = True
    Me.dtStart.Size = New System.Drawing.Size(220, 20)
    Me.dtStart.TabIndex = 8
    '
    'dtEnd
    '
    Me.dtEnd.Location = New System.Drawing.Point(498, 34)
    Me.dtEnd.Name = "dtEnd"
    Me.dtEnd.ShowCheckBox = True
    Me.dtEnd.Size = New System.Drawing.Size(220, 20)
    Me.dtEnd.TabIndex = 8
    '
    'lblStart
    '
    Me.lblStart.AutoSize = True
    Me.lblStart.Location = New System.Drawing.Point(46, 38)
    Me.lblStart.Name = "lblStart"
    Me.lblStart.Size = New System.Drawing.Size(58, 13)
    Me.lblStart.TabIndex = 9
    Me.lblStart.Text = I18n.GetString("FRMP_STARTDA_369")
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(437, 38)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(55, 13)
    Me.Label1.TabIndex = 9
    Me.Label1.Text = I18n.GetString("FRMP_ENDDATE_370")
    '
    'btnBrowse
    '
    Me.btnBrowse.Location = New System.Drawing.Point(600, 33)
    Me.btnBrowse.Name = "btnBrowse"
    Me.btnBrowse.Size = New System.Drawing.Size(118, 24)
    Me.btnBrowse.TabIndex = 10
    Me.btnBrowse.Text = I18n.GetString("FRMP_BROWSE_371")
    Me.btnBrowse.UseVisualStyleBackColor = True
    '
    'TextBox1
    '
    Me.TextBox1.Location = New System.Drawing.Point(114, 35)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(480, 20)
    Me.TextBox1.TabIndex = 11
    '
    'lblPath
    '
    Me.lblPath.AutoSize = True
    Me.lblPath.Location = New System.Drawing.Point(46, 39)
    Me.lblPath.Name = "lblPath"
    Me.lblPath.Size = New System.Drawing.Size(51, 13)
    Me.lblPath.TabIndex = 9
    Me.lblPath.Text = I18n.GetString("FRMP_FILEPAT_372")
    '
    'grpSave
    '
    Me.grpSave.Controls.Add(Me.TextBox1)
    Me.grpSave.Controls.Add(Me.lblPath)
    Me.grpSave.Controls.Add(Me.btnBrowse)
    Me.grpSave.Enabled = False
    Me.grpSave.Location = New System.Drawing.Point(34, 194)
    Me.grpSave.Name = "grpSave"
    Me.grpSave.Size = New System.Drawing.Size(740, 86)
    Me.grpSave.TabIndex = 12
    Me.grpSave.TabStop = False
    Me.grpSave.Text = I18n.GetString("FRMP_SAVEPAT_373")
    '
    'grpDates
    '
    Me.grpDates.Controls.Add(Me.dtStart)
    Me.grpDates.Controls.Add(Me.dtEnd)
    Me.grpDates.Controls.Add(Me.Label1)
    Me.grpDates.Controls.Add(Me.lblStart)
    Me.grpDates.Location = New System.Drawing.Point(34, 33)
    Me.grpDates.Name = "grpDates"
    Me.grpDates.Size = New System.Drawing.Size(740, 97)
    Me.grpDates.TabIndex = 13
    Me.grpDates.TabStop = False
    Me.grpDates.Text = I18n.GetString("FRMP_DATERAN_374")
    '
    'frmPurgeCommReportRange
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(786, 358)
    Me.Controls.Add(Me.grpDates)
    Me.Controls.Add(Me.grpSave)
    Me.Controls.Add(Me.CheckBox1)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.pnlBottom)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmPurgeCommReportRange"
    Me.Text = I18n.GetString("FRMC_PURGECO_308")
    Me.pnlBottom.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.grpSave.ResumeLayout(False)
    Me.grpSave.PerformLayout()
    Me.grpDates.ResumeLayout(False)
    Me.grpDates.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents pnlBottom As System.Windows.Forms.Panel
  Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
  Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
  Friend WithEvents dtStart As System.Windows.Forms.DateTimePicker
  Friend WithEvents dtEnd As System.Windows.Forms.DateTimePicker
  Friend WithEvents lblStart As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents btnBrowse As System.Windows.Forms.Button
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
  Friend WithEvents lblPath As System.Windows.Forms.Label
  Friend WithEvents grpSave As System.Windows.Forms.GroupBox
  Friend WithEvents grpDates As System.Windows.Forms.GroupBox

End Class
