<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditPlantTypes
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
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditPlantTypes))
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlMiddleFill = New System.Windows.Forms.Panel
        Me.pnlData = New System.Windows.Forms.Panel
        Me.grdPlants = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.pnlWucolsLink = New System.Windows.Forms.Panel
        Me.lblOverriden = New System.Windows.Forms.Label
        Me.lblCustom = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblSystem = New System.Windows.Forms.Label
        Me.btnResetKc = New System.Windows.Forms.Button
        Me.btnResetRD = New System.Windows.Forms.Button
        Me.lblSelected = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlBottom.SuspendLayout()
        Me.pnlMiddleFill.SuspendLayout()
        Me.pnlData.SuspendLayout()
        CType(Me.grdPlants, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlWucolsLink.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnAdd.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.Location = New System.Drawing.Point(2, 2)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(124, 35)
        Me.btnAdd.TabIndex = 10
        Me.btnAdd.Text = GenericCommManager.I18n.GetString("FRMA_ADDNEWP_1748")
        Me.ToolTip1.SetToolTip(Me.btnAdd, GenericCommManager.I18n.GetString("FRME_ADDNEWP_1826"))
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExit.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(727, 2)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(114, 35)
        Me.btnExit.TabIndex = 23
        Me.btnExit.Text = GenericCommManager.I18n.GetString("TEST_EXIT_182")
        Me.ToolTip1.SetToolTip(Me.btnExit, GenericCommManager.I18n.GetString("FRMD_EXIT_160"))
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnDelete)
        Me.pnlBottom.Controls.Add(Me.btnExit)
        Me.pnlBottom.Controls.Add(Me.btnAdd)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 394)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlBottom.Size = New System.Drawing.Size(843, 39)
        Me.pnlBottom.TabIndex = 27
        '
        'btnDelete
        '
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDelete.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDelete.Location = New System.Drawing.Point(550, 2)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(177, 35)
        Me.btnDelete.TabIndex = 24
        Me.btnDelete.Text = GenericCommManager.I18n.GetString("FRME_DELETES_1827")
        Me.ToolTip1.SetToolTip(Me.btnDelete, GenericCommManager.I18n.GetString("FRME_DELETES_1828"))
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(843, 26)
        Me.pnlTop.TabIndex = 28
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 26)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(843, 5)
        Me.Splitter1.TabIndex = 29
        Me.Splitter1.TabStop = False
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 389)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(843, 5)
        Me.Splitter2.TabIndex = 30
        Me.Splitter2.TabStop = False
        '
        'pnlMiddleFill
        '
        Me.pnlMiddleFill.Controls.Add(Me.pnlData)
        Me.pnlMiddleFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMiddleFill.Location = New System.Drawing.Point(0, 31)
        Me.pnlMiddleFill.Name = "pnlMiddleFill"
        Me.pnlMiddleFill.Size = New System.Drawing.Size(843, 358)
        Me.pnlMiddleFill.TabIndex = 35
        '
        'pnlData
        '
        Me.pnlData.Controls.Add(Me.grdPlants)
        Me.pnlData.Controls.Add(Me.NumericUpDown1)
        Me.pnlData.Controls.Add(Me.pnlWucolsLink)
        Me.pnlData.Controls.Add(Me.lblSelected)
        Me.pnlData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlData.Location = New System.Drawing.Point(0, 0)
        Me.pnlData.Name = "pnlData"
        Me.pnlData.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlData.Size = New System.Drawing.Size(843, 358)
        Me.pnlData.TabIndex = 16
        '
        'grdPlants
        '
        Me.grdPlants.Cursor = System.Windows.Forms.Cursors.Hand
        Me.grdPlants.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        UltraGridBand1.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        UltraGridBand1.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.grdPlants.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Appearance26.BackColor = System.Drawing.Color.Gainsboro
        Me.grdPlants.DisplayLayout.EmptyRowSettings.RowAppearance = Appearance26
        Me.grdPlants.DisplayLayout.EmptyRowSettings.ShowEmptyRows = True
        Me.grdPlants.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.grdPlants.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.grdPlants.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.grdPlants.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.grdPlants.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True
        Me.grdPlants.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True
        Me.grdPlants.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.grdPlants.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.grdPlants.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grdPlants.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.grdPlants.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.grdPlants.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.grdPlants.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdPlants.Location = New System.Drawing.Point(2, 24)
        Me.grdPlants.Name = "grdPlants"
        Me.grdPlants.Size = New System.Drawing.Size(839, 307)
        Me.grdPlants.TabIndex = 36
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.DecimalPlaces = 2
        Me.NumericUpDown1.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NumericUpDown1.Location = New System.Drawing.Point(10, 32)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(120, 20)
        Me.NumericUpDown1.TabIndex = 35
        Me.NumericUpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnlWucolsLink
        '
        Me.pnlWucolsLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWucolsLink.Controls.Add(Me.lblOverriden)
        Me.pnlWucolsLink.Controls.Add(Me.lblCustom)
        Me.pnlWucolsLink.Controls.Add(Me.lblSystem)
        Me.pnlWucolsLink.Controls.Add(Me.btnResetKc)
        Me.pnlWucolsLink.Controls.Add(Me.btnResetRD)
        Me.pnlWucolsLink.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlWucolsLink.Location = New System.Drawing.Point(2, 331)
        Me.pnlWucolsLink.Name = "pnlWucolsLink"
        Me.pnlWucolsLink.Size = New System.Drawing.Size(839, 25)
        Me.pnlWucolsLink.TabIndex = 32
        '
        'lblOverriden
        '
        Me.lblOverriden.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOverriden.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblOverriden.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblOverriden.Location = New System.Drawing.Point(276, 0)
        Me.lblOverriden.Name = "lblOverriden"
        Me.lblOverriden.Size = New System.Drawing.Size(271, 23)
        Me.lblOverriden.TabIndex = 6
        Me.lblOverriden.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCustom
        '
        Me.lblCustom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCustom.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCustom.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCustom.ImageIndex = 0
        Me.lblCustom.ImageList = Me.ImageList1
        Me.lblCustom.Location = New System.Drawing.Point(123, 0)
        Me.lblCustom.Name = "lblCustom"
        Me.lblCustom.Size = New System.Drawing.Size(153, 23)
        Me.lblCustom.TabIndex = 5
        Me.lblCustom.Text = GenericCommManager.I18n.GetString("FRME_CUSTOMP_1829")
        Me.lblCustom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "customplanttype.ico")
        Me.ImageList1.Images.SetKeyName(1, "systemplanttype.ico")
        '
        'lblSystem
        '
        Me.lblSystem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSystem.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSystem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSystem.ImageIndex = 1
        Me.lblSystem.ImageList = Me.ImageList1
        Me.lblSystem.Location = New System.Drawing.Point(0, 0)
        Me.lblSystem.Name = "lblSystem"
        Me.lblSystem.Size = New System.Drawing.Size(123, 23)
        Me.lblSystem.TabIndex = 4
        Me.lblSystem.Text = GenericCommManager.I18n.GetString("FRME_SYSTEMP_1830")
        Me.lblSystem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnResetKc
        '
        Me.btnResetKc.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnResetKc.Enabled = False
        Me.btnResetKc.Location = New System.Drawing.Point(547, 0)
        Me.btnResetKc.Name = "btnResetKc"
        Me.btnResetKc.Size = New System.Drawing.Size(130, 23)
        Me.btnResetKc.TabIndex = 2
        Me.btnResetKc.Text = GenericCommManager.I18n.GetString("FRME_RESETKC_1831")
        Me.ToolTip1.SetToolTip(Me.btnResetKc, GenericCommManager.I18n.GetString("FRME_RESETSK_1832"))
        Me.btnResetKc.UseVisualStyleBackColor = True
        '
        'btnResetRD
        '
        Me.btnResetRD.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnResetRD.Enabled = False
        Me.btnResetRD.Location = New System.Drawing.Point(677, 0)
        Me.btnResetRD.Name = "btnResetRD"
        Me.btnResetRD.Size = New System.Drawing.Size(160, 23)
        Me.btnResetRD.TabIndex = 0
        Me.btnResetRD.Text = GenericCommManager.I18n.GetString("FRME_RESETRO_1833")
        Me.ToolTip1.SetToolTip(Me.btnResetRD, GenericCommManager.I18n.GetString("FRME_RESETSR_1834"))
        Me.btnResetRD.UseVisualStyleBackColor = True
        '
        'lblSelected
        '
        Me.lblSelected.BackColor = System.Drawing.Color.LightGray
        Me.lblSelected.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelected.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSelected.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelected.Location = New System.Drawing.Point(2, 2)
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.Size = New System.Drawing.Size(839, 22)
        Me.lblSelected.TabIndex = 33
        Me.lblSelected.Text = GenericCommManager.I18n.GetString("FRME_TYPES_1835")
        Me.lblSelected.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmEditPlantTypes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(843, 433)
        Me.Controls.Add(Me.pnlMiddleFill)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEditPlantTypes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = GenericCommManager.I18n.GetString("FRME_EDITPLA_1836")
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlMiddleFill.ResumeLayout(False)
        Me.pnlData.ResumeLayout(False)
        CType(Me.grdPlants, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlWucolsLink.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlData As System.Windows.Forms.Panel
    Friend WithEvents pnlMiddleFill As System.Windows.Forms.Panel
    Friend WithEvents lblSelected As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pnlWucolsLink As System.Windows.Forms.Panel
    Friend WithEvents btnResetKc As System.Windows.Forms.Button
    Friend WithEvents btnResetRD As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents grdPlants As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents lblCustom As System.Windows.Forms.Label
    Friend WithEvents lblSystem As System.Windows.Forms.Label
    Friend WithEvents lblOverriden As System.Windows.Forms.Label
End Class
