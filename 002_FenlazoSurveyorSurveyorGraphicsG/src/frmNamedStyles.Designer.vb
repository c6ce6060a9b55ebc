Imports Fenlazo.Surveyor.SurveyorGraphics.Controls

Partial Class frmNamedStyles
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components) Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lvNamedStyles As System.Windows.Forms.ListView
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnRename As System.Windows.Forms.Button
    Friend WithEvents grpboxColors As System.Windows.Forms.GroupBox
    Friend WithEvents numUDLineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboDashStyle As System.Windows.Forms.ComboBox
    Friend WithEvents btnLineColor As System.Windows.Forms.Button
    Friend WithEvents btnFillColor As System.Windows.Forms.Button
    Friend WithEvents chkBoxFill As System.Windows.Forms.CheckBox
    Friend WithEvents lblLineColor As System.Windows.Forms.Label
    Friend WithEvents btnTextColor As System.Windows.Forms.Button
    Friend WithEvents numUDTextHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents CtlLayerCombo1 As System.Windows.Forms.ComboBox
    Friend WithEvents colDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents CtlFillTransparency As ctlTransparencySlider
    Friend WithEvents CtlLineTransparency As ctlTransparencySlider

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmNamedStyles))
        Me.btnExit = New System.Windows.Forms.Button
        Me.lvNamedStyles = New System.Windows.Forms.ListView
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnRename = New System.Windows.Forms.Button
        Me.grpboxColors = New System.Windows.Forms.GroupBox
        Me.btnFillColor = New System.Windows.Forms.Button
        Me.CtlFillTransparency = New ctlTransparencySlider
        Me.numUDLineWidth = New System.Windows.Forms.NumericUpDown
        Me.cboDashStyle = New System.Windows.Forms.ComboBox
        Me.btnLineColor = New System.Windows.Forms.Button
        Me.chkBoxFill = New System.Windows.Forms.CheckBox
        Me.lblLineColor = New System.Windows.Forms.Label
        Me.btnTextColor = New System.Windows.Forms.Button
        Me.numUDTextHeight = New System.Windows.Forms.NumericUpDown
        Me.CtlLineTransparency = New ctlTransparencySlider
        Me.CtlLayerCombo1 = New System.Windows.Forms.ComboBox
        Me.colDialog = New System.Windows.Forms.ColorDialog
        Me.grpboxColors.SuspendLayout()
        CType(Me.numUDLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numUDTextHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(536, 328)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(72, 24)
        Me.btnExit.TabIndex = 5
        Me.btnExit.Text = "Exit"
        '
        'lvNamedStyles
        '
        Me.lvNamedStyles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvNamedStyles.GridLines = True
        Me.lvNamedStyles.Location = New System.Drawing.Point(4, 8)
        Me.lvNamedStyles.Name = "lvNamedStyles"
        Me.lvNamedStyles.Size = New System.Drawing.Size(604, 280)
        Me.lvNamedStyles.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvNamedStyles.TabIndex = 2
        Me.lvNamedStyles.View = System.Windows.Forms.View.List
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(463, 328)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(72, 24)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "Delete"
        '
        'btnRename
        '
        Me.btnRename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRename.Location = New System.Drawing.Point(391, 328)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(72, 24)
        Me.btnRename.TabIndex = 3
        Me.btnRename.Text = "Rename"
        '
        'grpboxColors
        '
        Me.grpboxColors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpboxColors.Controls.Add(Me.btnFillColor)
        Me.grpboxColors.Controls.Add(Me.CtlFillTransparency)
        Me.grpboxColors.Controls.Add(Me.numUDLineWidth)
        Me.grpboxColors.Controls.Add(Me.cboDashStyle)
        Me.grpboxColors.Controls.Add(Me.btnLineColor)
        Me.grpboxColors.Controls.Add(Me.chkBoxFill)
        Me.grpboxColors.Controls.Add(Me.lblLineColor)
        Me.grpboxColors.Controls.Add(Me.btnTextColor)
        Me.grpboxColors.Controls.Add(Me.numUDTextHeight)
        Me.grpboxColors.Controls.Add(Me.CtlLineTransparency)
        Me.grpboxColors.Location = New System.Drawing.Point(184, 288)
        Me.grpboxColors.Name = "grpboxColors"
        Me.grpboxColors.Size = New System.Drawing.Size(424, 34)
        Me.grpboxColors.TabIndex = 10
        Me.grpboxColors.TabStop = False
        '
        'btnFillColor
        '
        Me.btnFillColor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnFillColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnFillColor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFillColor.Location = New System.Drawing.Point(48, 8)
        Me.btnFillColor.Name = "btnFillColor"
        Me.btnFillColor.Size = New System.Drawing.Size(44, 20)
        Me.btnFillColor.TabIndex = 7
        '
        'CtlFillTransparency
        '
        Me.CtlFillTransparency.BarFillColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CtlFillTransparency.InputBoxName = "Transparency Value"
        Me.CtlFillTransparency.Location = New System.Drawing.Point(48, 19)
        Me.CtlFillTransparency.Maximum = 255
        Me.CtlFillTransparency.Minimum = 0
        Me.CtlFillTransparency.Name = "CtlFillTransparency"
        Me.CtlFillTransparency.Precision = CType(0, Byte)
        Me.CtlFillTransparency.ShowTicks = False
        Me.CtlFillTransparency.Size = New System.Drawing.Size(46, 16)
        Me.CtlFillTransparency.SliderBarMarkerFillCol = System.Drawing.Color.Gray
        Me.CtlFillTransparency.SliderPosition = 0
        Me.CtlFillTransparency.TabIndex = 31
        Me.CtlFillTransparency.TickFrequency = 0
        Me.CtlFillTransparency.Value = 0
        '
        'numUDLineWidth
        '
        Me.numUDLineWidth.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.numUDLineWidth.DecimalPlaces = 2
        Me.numUDLineWidth.Location = New System.Drawing.Point(368, 7)
        Me.numUDLineWidth.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numUDLineWidth.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.numUDLineWidth.Name = "numUDLineWidth"
        Me.numUDLineWidth.Size = New System.Drawing.Size(54, 20)
        Me.numUDLineWidth.TabIndex = 16
        Me.numUDLineWidth.Value = New Decimal(New Integer() {5, 0, 0, 131072})
        '
        'cboDashStyle
        '
        Me.cboDashStyle.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cboDashStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDashStyle.ItemHeight = 13
        Me.cboDashStyle.Items.AddRange(New Object() {"Solid", "Dash", "DashDot", "DashDotDot", "Dot"})
        Me.cboDashStyle.Location = New System.Drawing.Point(268, 7)
        Me.cboDashStyle.Name = "cboDashStyle"
        Me.cboDashStyle.Size = New System.Drawing.Size(100, 21)
        Me.cboDashStyle.TabIndex = 15
        '
        'btnLineColor
        '
        Me.btnLineColor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnLineColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnLineColor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnLineColor.Location = New System.Drawing.Point(132, 9)
        Me.btnLineColor.Name = "btnLineColor"
        Me.btnLineColor.Size = New System.Drawing.Size(44, 20)
        Me.btnLineColor.TabIndex = 11
        '
        'chkBoxFill
        '
        Me.chkBoxFill.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkBoxFill.Location = New System.Drawing.Point(8, 8)
        Me.chkBoxFill.Name = "chkBoxFill"
        Me.chkBoxFill.Size = New System.Drawing.Size(40, 21)
        Me.chkBoxFill.TabIndex = 13
        Me.chkBoxFill.Text = "Fill"
        '
        'lblLineColor
        '
        Me.lblLineColor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLineColor.AutoSize = True
        Me.lblLineColor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLineColor.Location = New System.Drawing.Point(100, 12)
        Me.lblLineColor.Name = "lblLineColor"
        Me.lblLineColor.Size = New System.Drawing.Size(26, 16)
        Me.lblLineColor.TabIndex = 10
        Me.lblLineColor.Text = "Line"
        '
        'btnTextColor
        '
        Me.btnTextColor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnTextColor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnTextColor.Location = New System.Drawing.Point(178, 9)
        Me.btnTextColor.Name = "btnTextColor"
        Me.btnTextColor.Size = New System.Drawing.Size(20, 20)
        Me.btnTextColor.TabIndex = 11
        '
        'numUDTextHeight
        '
        Me.numUDTextHeight.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.numUDTextHeight.Location = New System.Drawing.Point(200, 9)
        Me.numUDTextHeight.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numUDTextHeight.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numUDTextHeight.Name = "numUDTextHeight"
        Me.numUDTextHeight.Size = New System.Drawing.Size(64, 20)
        Me.numUDTextHeight.TabIndex = 9
        Me.numUDTextHeight.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'CtlLineTransparency
        '
        Me.CtlLineTransparency.BarFillColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CtlLineTransparency.InputBoxName = "Transparency Value"
        Me.CtlLineTransparency.Location = New System.Drawing.Point(132, 20)
        Me.CtlLineTransparency.Maximum = 255
        Me.CtlLineTransparency.Minimum = 0
        Me.CtlLineTransparency.Name = "CtlLineTransparency"
        Me.CtlLineTransparency.Precision = CType(0, Byte)
        Me.CtlLineTransparency.ShowTicks = False
        Me.CtlLineTransparency.Size = New System.Drawing.Size(46, 16)
        Me.CtlLineTransparency.SliderBarMarkerFillCol = System.Drawing.Color.Gray
        Me.CtlLineTransparency.SliderPosition = 0
        Me.CtlLineTransparency.TabIndex = 31
        Me.CtlLineTransparency.TickFrequency = 0
        Me.CtlLineTransparency.Value = 0
        '
        'CtlLayerCombo1
        '
        Me.CtlLayerCombo1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlLayerCombo1.ItemHeight = 13
        Me.CtlLayerCombo1.Location = New System.Drawing.Point(8, 296)
        Me.CtlLayerCombo1.Name = "CtlLayerCombo1"
        Me.CtlLayerCombo1.Size = New System.Drawing.Size(176, 21)
        Me.CtlLayerCombo1.TabIndex = 16
        '
        'frmNamedStyles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 360)
        Me.Controls.Add(Me.CtlLayerCombo1)
        Me.Controls.Add(Me.grpboxColors)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.lvNamedStyles)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnRename)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNamedStyles"
        Me.Text = " Named Styles"
        Me.grpboxColors.ResumeLayout(False)
        CType(Me.numUDLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUDTextHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
