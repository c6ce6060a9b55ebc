<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControllerReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmControllerReport))
        Me.chkScheduling = New System.Windows.Forms.CheckBox
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.chkStationsSSGs = New System.Windows.Forms.CheckBox
        Me.chkETSettings = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnGenerateReport = New System.Windows.Forms.Button
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.optText = New System.Windows.Forms.RadioButton
        Me.optXPS = New System.Windows.Forms.RadioButton
        Me.optPDF = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlOptions = New System.Windows.Forms.Panel
        Me.lblSections = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkScheduling
        '
        Me.chkScheduling.AutoSize = True
        Me.chkScheduling.Location = New System.Drawing.Point(55, 48)
        Me.chkScheduling.Name = "chkScheduling"
        Me.chkScheduling.Size = New System.Drawing.Size(143, 17)
        Me.chkScheduling.TabIndex = 0
        Me.chkScheduling.Text = "FRMC_SCHEDUL_1770"
        Me.chkScheduling.UseVisualStyleBackColor = True
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(639, 19)
        Me.pnlTop.TabIndex = 1
        '
        'chkStationsSSGs
        '
        Me.chkStationsSSGs.AutoSize = True
        Me.chkStationsSSGs.Location = New System.Drawing.Point(55, 82)
        Me.chkStationsSSGs.Name = "chkStationsSSGs"
        Me.chkStationsSSGs.Size = New System.Drawing.Size(139, 17)
        Me.chkStationsSSGs.TabIndex = 0
        Me.chkStationsSSGs.Text = "FRMC_STATION_1771"
        Me.chkStationsSSGs.UseVisualStyleBackColor = True
        '
        'chkETSettings
        '
        Me.chkETSettings.AutoSize = True
        Me.chkETSettings.Location = New System.Drawing.Point(55, 114)
        Me.chkETSettings.Name = "chkETSettings"
        Me.chkETSettings.Size = New System.Drawing.Size(132, 17)
        Me.chkETSettings.TabIndex = 0
        Me.chkETSettings.Text = "FRMG_ETSETTI_942"
        Me.chkETSettings.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnGenerateReport)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 166)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(639, 41)
        Me.Panel1.TabIndex = 4
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(407, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(109, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "FRMA_CANCEL_149"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnGenerateReport
        '
        Me.btnGenerateReport.Location = New System.Drawing.Point(522, 9)
        Me.btnGenerateReport.Name = "btnGenerateReport"
        Me.btnGenerateReport.Size = New System.Drawing.Size(109, 23)
        Me.btnGenerateReport.TabIndex = 0
        Me.btnGenerateReport.Text = "FRMC_GENERAT_1772"
        Me.btnGenerateReport.UseVisualStyleBackColor = True
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(0, 161)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(639, 5)
        Me.Splitter3.TabIndex = 7
        Me.Splitter3.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.optText)
        Me.Panel2.Controls.Add(Me.optXPS)
        Me.Panel2.Controls.Add(Me.optPDF)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 23)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(639, 138)
        Me.Panel2.TabIndex = 10
        '
        'optText
        '
        Me.optText.AutoSize = True
        Me.optText.Location = New System.Drawing.Point(53, 68)
        Me.optText.Name = "optText"
        Me.optText.Size = New System.Drawing.Size(134, 17)
        Me.optText.TabIndex = 6
        Me.optText.Text = "FRMC_TEXTFIL_1773"
        Me.optText.UseVisualStyleBackColor = True
        '
        'optXPS
        '
        Me.optXPS.AutoSize = True
        Me.optXPS.Location = New System.Drawing.Point(53, 98)
        Me.optXPS.Name = "optXPS"
        Me.optXPS.Size = New System.Drawing.Size(139, 17)
        Me.optXPS.TabIndex = 5
        Me.optXPS.Text = "FRMC_XPSMICR_1774"
        Me.optXPS.UseVisualStyleBackColor = True
        '
        'optPDF
        '
        Me.optPDF.AutoSize = True
        Me.optPDF.Checked = True
        Me.optPDF.Location = New System.Drawing.Point(53, 38)
        Me.optPDF.Name = "optPDF"
        Me.optPDF.Size = New System.Drawing.Size(143, 17)
        Me.optPDF.TabIndex = 5
        Me.optPDF.TabStop = True
        Me.optPDF.Text = "FRMC_PDFDOCU_1775"
        Me.optPDF.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gainsboro
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(639, 22)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "FRMV_REPORTT_1067"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.lblSections)
        Me.pnlOptions.Controls.Add(Me.Splitter1)
        Me.pnlOptions.Controls.Add(Me.chkScheduling)
        Me.pnlOptions.Controls.Add(Me.chkStationsSSGs)
        Me.pnlOptions.Controls.Add(Me.chkETSettings)
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOptions.Location = New System.Drawing.Point(0, 19)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(639, 4)
        Me.pnlOptions.TabIndex = 11
        '
        'lblSections
        '
        Me.lblSections.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSections.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSections.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSections.Location = New System.Drawing.Point(0, 5)
        Me.lblSections.Name = "lblSections"
        Me.lblSections.Size = New System.Drawing.Size(639, 22)
        Me.lblSections.TabIndex = 5
        Me.lblSections.Text = "FRMC_REPORTS_1776"
        Me.lblSections.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(639, 5)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'frmControllerReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(639, 207)
        Me.Controls.Add(Me.pnlOptions)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmControllerReport"
        Me.Text = "FRMC_CONTROL_1777"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkScheduling As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents chkStationsSSGs As System.Windows.Forms.CheckBox
    Friend WithEvents chkETSettings As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnGenerateReport As System.Windows.Forms.Button
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents optXPS As System.Windows.Forms.RadioButton
    Friend WithEvents optPDF As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents optText As System.Windows.Forms.RadioButton
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents lblSections As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
End Class
