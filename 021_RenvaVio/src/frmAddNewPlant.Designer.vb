Imports GenericCommManager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddNewPlant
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddNewPlant))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlData = New System.Windows.Forms.Panel
        Me.pnlWucolsLink = New System.Windows.Forms.Panel
        Me.lblOverriden = New System.Windows.Forms.Label
        Me.btnResetKc = New System.Windows.Forms.Button
        Me.btnResetRD = New System.Windows.Forms.Button
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.lblRootDepth = New System.Windows.Forms.Label
        Me.lblKc = New System.Windows.Forms.Label
        Me.lblVariety = New System.Windows.Forms.Label
        Me.lblPlantType = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.udRootDepth = New System.Windows.Forms.NumericUpDown
        Me.udKc = New System.Windows.Forms.NumericUpDown
        Me.cboVariety = New System.Windows.Forms.ComboBox
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.txtPlantName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlBottom.SuspendLayout()
        Me.pnlData.SuspendLayout()
        Me.pnlWucolsLink.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.udRootDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udKc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPlantName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(337, 10)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 29
        Me.btnOK.Text = I18n.GetString("FRMA_OK_150")
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(412, 10)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 30
        Me.btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 276)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(491, 44)
        Me.pnlBottom.TabIndex = 31
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 271)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(491, 5)
        Me.Splitter1.TabIndex = 33
        Me.Splitter1.TabStop = False
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(491, 27)
        Me.pnlTop.TabIndex = 34
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 27)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(491, 5)
        Me.Splitter2.TabIndex = 35
        Me.Splitter2.TabStop = False
        '
        'pnlData
        '
        Me.pnlData.Controls.Add(Me.pnlWucolsLink)
        Me.pnlData.Controls.Add(Me.SplitContainer1)
        Me.pnlData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlData.Location = New System.Drawing.Point(0, 32)
        Me.pnlData.Name = "pnlData"
        Me.pnlData.Size = New System.Drawing.Size(491, 239)
        Me.pnlData.TabIndex = 36
        '
        'pnlWucolsLink
        '
        Me.pnlWucolsLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWucolsLink.Controls.Add(Me.lblOverriden)
        Me.pnlWucolsLink.Controls.Add(Me.btnResetKc)
        Me.pnlWucolsLink.Controls.Add(Me.btnResetRD)
        Me.pnlWucolsLink.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlWucolsLink.Location = New System.Drawing.Point(0, 214)
        Me.pnlWucolsLink.Name = "pnlWucolsLink"
        Me.pnlWucolsLink.Size = New System.Drawing.Size(491, 25)
        Me.pnlWucolsLink.TabIndex = 33
        '
        'lblOverriden
        '
        Me.lblOverriden.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblOverriden.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblOverriden.Location = New System.Drawing.Point(0, 0)
        Me.lblOverriden.Name = "lblOverriden"
        Me.lblOverriden.Size = New System.Drawing.Size(232, 23)
        Me.lblOverriden.TabIndex = 3
        Me.lblOverriden.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnResetKc
        '
        Me.btnResetKc.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnResetKc.Enabled = False
        Me.btnResetKc.Location = New System.Drawing.Point(232, 0)
        Me.btnResetKc.Name = "btnResetKc"
        Me.btnResetKc.Size = New System.Drawing.Size(130, 23)
        Me.btnResetKc.TabIndex = 2
        Me.btnResetKc.Text = I18n.GetString("FRMA_RESETKC_1745")
        Me.btnResetKc.UseVisualStyleBackColor = True
        '
        'btnResetRD
        '
        Me.btnResetRD.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnResetRD.Enabled = False
        Me.btnResetRD.Location = New System.Drawing.Point(362, 0)
        Me.btnResetRD.Name = "btnResetRD"
        Me.btnResetRD.Size = New System.Drawing.Size(127, 23)
        Me.btnResetRD.TabIndex = 0
        Me.btnResetRD.Text = I18n.GetString("FRMA_RESETRO_1746")
        Me.btnResetRD.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRootDepth)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblKc)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblVariety)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPlantType)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblName)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.udRootDepth)
        Me.SplitContainer1.Panel2.Controls.Add(Me.udKc)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cboVariety)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cboType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtPlantName)
        Me.SplitContainer1.Size = New System.Drawing.Size(487, 192)
        Me.SplitContainer1.SplitterDistance = 187
        Me.SplitContainer1.TabIndex = 0
        '
        'lblRootDepth
        '
        Me.lblRootDepth.BackColor = System.Drawing.Color.LightGray
        Me.lblRootDepth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRootDepth.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRootDepth.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRootDepth.Location = New System.Drawing.Point(0, 82)
        Me.lblRootDepth.Name = "lblRootDepth"
        Me.lblRootDepth.Size = New System.Drawing.Size(187, 21)
        Me.lblRootDepth.TabIndex = 36
        Me.lblRootDepth.Text = I18n.GetString("TEST_ROOTDEP_234")
        Me.lblRootDepth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblKc
        '
        Me.lblKc.BackColor = System.Drawing.Color.LightGray
        Me.lblKc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblKc.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblKc.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblKc.Location = New System.Drawing.Point(0, 62)
        Me.lblKc.Name = "lblKc"
        Me.lblKc.Size = New System.Drawing.Size(187, 20)
        Me.lblKc.TabIndex = 35
        Me.lblKc.Text = I18n.GetString("TEST_KC_233")
        Me.lblKc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVariety
        '
        Me.lblVariety.BackColor = System.Drawing.Color.LightGray
        Me.lblVariety.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVariety.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblVariety.Location = New System.Drawing.Point(0, 42)
        Me.lblVariety.Name = "lblVariety"
        Me.lblVariety.Size = New System.Drawing.Size(187, 20)
        Me.lblVariety.TabIndex = 34
        Me.lblVariety.Text = I18n.GetString("FRMA_WATERUS_1747")
        Me.lblVariety.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPlantType
        '
        Me.lblPlantType.BackColor = System.Drawing.Color.LightGray
        Me.lblPlantType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPlantType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPlantType.Location = New System.Drawing.Point(0, 21)
        Me.lblPlantType.Name = "lblPlantType"
        Me.lblPlantType.Size = New System.Drawing.Size(187, 21)
        Me.lblPlantType.TabIndex = 26
        Me.lblPlantType.Text = I18n.GetString("TEST_PLANTTY_188")
        Me.lblPlantType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.LightGray
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(187, 21)
        Me.lblName.TabIndex = 33
        Me.lblName.Text = I18n.GetString("CTLA_NAME_1226")
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udRootDepth
        '
        Me.udRootDepth.DecimalPlaces = 2
        Me.udRootDepth.Dock = System.Windows.Forms.DockStyle.Top
        Me.udRootDepth.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.udRootDepth.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.udRootDepth.Location = New System.Drawing.Point(0, 84)
        Me.udRootDepth.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.udRootDepth.Name = "udRootDepth"
        Me.udRootDepth.Size = New System.Drawing.Size(296, 21)
        Me.udRootDepth.TabIndex = 43
        Me.udRootDepth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'udKc
        '
        Me.udKc.DecimalPlaces = 2
        Me.udKc.Dock = System.Windows.Forms.DockStyle.Top
        Me.udKc.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.udKc.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.udKc.Location = New System.Drawing.Point(0, 63)
        Me.udKc.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.udKc.Name = "udKc"
        Me.udKc.Size = New System.Drawing.Size(296, 21)
        Me.udKc.TabIndex = 42
        Me.udKc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cboVariety
        '
        Me.cboVariety.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboVariety.FormattingEnabled = True
        Me.cboVariety.Location = New System.Drawing.Point(0, 42)
        Me.cboVariety.Name = "cboVariety"
        Me.cboVariety.Size = New System.Drawing.Size(296, 21)
        Me.cboVariety.TabIndex = 39
        '
        'cboType
        '
        Me.cboType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboType.FormattingEnabled = True
        Me.cboType.Location = New System.Drawing.Point(0, 21)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(296, 21)
        Me.cboType.TabIndex = 32
        '
        'txtPlantName
        '
        Me.txtPlantName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtPlantName.Location = New System.Drawing.Point(0, 0)
        Me.txtPlantName.Name = "txtPlantName"
        Me.txtPlantName.Size = New System.Drawing.Size(296, 21)
        Me.txtPlantName.TabIndex = 38
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "infonew.ico")
        '
        'frmAddNewPlant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(491, 320)
        Me.Controls.Add(Me.pnlData)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAddNewPlant"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = I18n.GetString("FRMA_ADDNEWP_1748")
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlData.ResumeLayout(False)
        Me.pnlWucolsLink.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.udRootDepth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udKc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPlantName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlData As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlWucolsLink As System.Windows.Forms.Panel
    Friend WithEvents lblOverriden As System.Windows.Forms.Label
    Friend WithEvents btnResetKc As System.Windows.Forms.Button
    Friend WithEvents btnResetRD As System.Windows.Forms.Button
    Friend WithEvents lblRootDepth As System.Windows.Forms.Label
    Friend WithEvents lblKc As System.Windows.Forms.Label
    Friend WithEvents lblVariety As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblPlantType As System.Windows.Forms.Label
    Friend WithEvents cboVariety As System.Windows.Forms.ComboBox
    Friend WithEvents txtPlantName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents udRootDepth As System.Windows.Forms.NumericUpDown
    Friend WithEvents udKc As System.Windows.Forms.NumericUpDown
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
