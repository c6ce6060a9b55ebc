Partial Class ctlGraphicProperties
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlLine As System.Windows.Forms.Panel
    Friend WithEvents pnlFill As System.Windows.Forms.Panel
    Friend WithEvents pnlProps As System.Windows.Forms.Panel
    Friend WithEvents lblGraphicObject As System.Windows.Forms.Label
    Friend WithEvents btnEditMapObject As System.Windows.Forms.Button
    Friend WithEvents pnlText As System.Windows.Forms.Panel
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents btnPoint As SurveyorGraphics.Controls.ctlCommandButton
    Friend WithEvents btnAddPoint As SurveyorGraphics.Controls.ctlCommandButton
    Friend WithEvents btnSegment As SurveyorGraphics.Controls.ctlCommandButton
    Friend WithEvents btnConverToPath As System.Windows.Forms.Button
    Friend WithEvents lblMapObject2 As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pnlMode As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim SMSliderBar1 As SurveyorGraphics.Controls.SMSliderBar = New SurveyorGraphics.Controls.SMSliderBar
        Dim SMSliderBarMarker1 As SurveyorGraphics.Controls.SMSliderBarMarker = New SurveyorGraphics.Controls.SMSliderBarMarker
        Dim SMSliderBar2 As SurveyorGraphics.Controls.SMSliderBar = New SurveyorGraphics.Controls.SMSliderBar
        Dim SMSliderBarMarker2 As SurveyorGraphics.Controls.SMSliderBarMarker = New SurveyorGraphics.Controls.SMSliderBarMarker
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlGraphicProperties))
        Me.lblLine = New System.Windows.Forms.Label
        Me.btnLineColor = New System.Windows.Forms.Button
        Me.btnFillColor = New System.Windows.Forms.Button
        Me.CtlTransparencyFillColor = New SurveyorGraphics.Controls.ctlTransparencySlider
        Me.btnTextProperties = New System.Windows.Forms.Button
        Me.btnTextColor = New System.Windows.Forms.Button
        Me.btnNamedStyles = New System.Windows.Forms.Button
        Me.btnPropertyPainter = New System.Windows.Forms.Button
        Me.colDialog = New System.Windows.Forms.ColorDialog
        Me.cboDashStyle = New System.Windows.Forms.ComboBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkBoxFill = New System.Windows.Forms.CheckBox
        Me.btnMakeStyleUnique = New System.Windows.Forms.Button
        Me.CtlTransparencyLineColor = New SurveyorGraphics.Controls.ctlTransparencySlider
        Me.lblText = New System.Windows.Forms.Label
        Me.numUDLineWidth = New SurveyorGraphics.Controls.ctlFenlazoUpDown
        Me.numUDTextHeight = New SurveyorGraphics.Controls.ctlFenlazoUpDown
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.pnlText = New System.Windows.Forms.Panel
        Me.pnlFill = New System.Windows.Forms.Panel
        Me.pnlLine = New System.Windows.Forms.Panel
        Me.lblGraphicObject = New System.Windows.Forms.Label
        Me.lblMapObject2 = New System.Windows.Forms.Label
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.btnEditMapObject = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlProps = New System.Windows.Forms.Panel
        Me.pnlMode = New System.Windows.Forms.Panel
        Me.btnAddPoint = New SurveyorGraphics.Controls.ctlCommandButton
        Me.btnSegment = New SurveyorGraphics.Controls.ctlCommandButton
        Me.btnPoint = New SurveyorGraphics.Controls.ctlCommandButton
        Me.btnConverToPath = New System.Windows.Forms.Button
        CType(Me.numUDLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numUDTextHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlText.SuspendLayout()
        Me.pnlFill.SuspendLayout()
        Me.pnlLine.SuspendLayout()
        Me.pnlEdit.SuspendLayout()
        Me.pnlProps.SuspendLayout()
        Me.pnlMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLine
        '
        Me.lblLine.AutoEllipsis = True
        Me.lblLine.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblLine, 2)
        Me.lblLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLine.Location = New System.Drawing.Point(3, 172)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(56, 18)
        Me.lblLine.TabIndex = 46
        Me.lblLine.Text = "Line"
        Me.lblLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnLineColor
        '
        Me.btnLineColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnLineColor.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnLineColor.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnLineColor.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnLineColor.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnLineColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLineColor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnLineColor.Location = New System.Drawing.Point(0, 0)
        Me.btnLineColor.Name = "btnLineColor"
        Me.btnLineColor.Size = New System.Drawing.Size(56, 16)
        Me.btnLineColor.TabIndex = 35
        Me.btnLineColor.UseVisualStyleBackColor = False
        '
        'btnFillColor
        '
        Me.btnFillColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnFillColor.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnFillColor.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnFillColor.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnFillColor.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnFillColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFillColor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFillColor.Location = New System.Drawing.Point(0, 0)
        Me.btnFillColor.Name = "btnFillColor"
        Me.btnFillColor.Size = New System.Drawing.Size(56, 20)
        Me.btnFillColor.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.btnFillColor, "Fill Color")
        Me.btnFillColor.UseVisualStyleBackColor = False
        '
        'CtlTransparencyFillColor
        '
        Me.CtlTransparencyFillColor.BarFillColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CtlTransparencyFillColor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlTransparencyFillColor.InputBoxName = "Transparency Value"
        Me.CtlTransparencyFillColor.Location = New System.Drawing.Point(0, 19)
        Me.CtlTransparencyFillColor.Maximum = 1
        Me.CtlTransparencyFillColor.Minimum = 0
        Me.CtlTransparencyFillColor.Name = "CtlTransparencyFillColor"
        Me.CtlTransparencyFillColor.Precision = CType(0, Byte)
        Me.CtlTransparencyFillColor.ShowTicks = False
        Me.CtlTransparencyFillColor.Size = New System.Drawing.Size(56, 16)
        SMSliderBar1.BarHeight = 6
        SMSliderBar1.FillColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        SMSliderBar1.Maximum = 255
        SMSliderBar1.Minimum = 0
        SMSliderBar1.TickFrequency = 0
        Me.CtlTransparencyFillColor.SliderBar = SMSliderBar1
        SMSliderBarMarker1.FillColor = System.Drawing.Color.Gray
        SMSliderBarMarker1.Position = 0
        Me.CtlTransparencyFillColor.SliderBarMarker = SMSliderBarMarker1
        Me.CtlTransparencyFillColor.SliderBarMarkerFillCol = System.Drawing.Color.Gray
        Me.CtlTransparencyFillColor.SliderPosition = 0
        Me.CtlTransparencyFillColor.TabIndex = 44
        Me.CtlTransparencyFillColor.TickFrequency = 0
        Me.CtlTransparencyFillColor.Value = 0
        '
        'btnTextProperties
        '
        Me.btnTextProperties.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnTextProperties.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnTextProperties.Location = New System.Drawing.Point(12, 0)
        Me.btnTextProperties.Name = "btnTextProperties"
        Me.btnTextProperties.Size = New System.Drawing.Size(22, 20)
        Me.btnTextProperties.TabIndex = 38
        Me.ToolTip1.SetToolTip(Me.btnTextProperties, "Text Value")
        '
        'btnTextColor
        '
        Me.btnTextColor.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnTextColor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnTextColor.Location = New System.Drawing.Point(34, 0)
        Me.btnTextColor.Name = "btnTextColor"
        Me.btnTextColor.Size = New System.Drawing.Size(22, 20)
        Me.btnTextColor.TabIndex = 36
        Me.ToolTip1.SetToolTip(Me.btnTextColor, "Text Color")
        '
        'btnNamedStyles
        '
        Me.btnNamedStyles.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnNamedStyles.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnNamedStyles.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnNamedStyles.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnNamedStyles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNamedStyles.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNamedStyles.Location = New System.Drawing.Point(18, 0)
        Me.btnNamedStyles.Name = "btnNamedStyles"
        Me.btnNamedStyles.Size = New System.Drawing.Size(18, 24)
        Me.btnNamedStyles.TabIndex = 42
        Me.ToolTip1.SetToolTip(Me.btnNamedStyles, "Named Styles")
        '
        'btnPropertyPainter
        '
        Me.btnPropertyPainter.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPropertyPainter.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnPropertyPainter.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnPropertyPainter.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnPropertyPainter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPropertyPainter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPropertyPainter.Location = New System.Drawing.Point(0, 0)
        Me.btnPropertyPainter.Name = "btnPropertyPainter"
        Me.btnPropertyPainter.Size = New System.Drawing.Size(18, 24)
        Me.btnPropertyPainter.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.btnPropertyPainter, "Property Painter")
        '
        'cboDashStyle
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.cboDashStyle, 2)
        Me.cboDashStyle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboDashStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDashStyle.ItemHeight = 13
        Me.cboDashStyle.Items.AddRange(New Object() {"Solid", "Dash", "DashDot", "DashDotDot", "Dot"})
        Me.cboDashStyle.Location = New System.Drawing.Point(3, 233)
        Me.cboDashStyle.Name = "cboDashStyle"
        Me.cboDashStyle.Size = New System.Drawing.Size(56, 21)
        Me.cboDashStyle.TabIndex = 39
        Me.ToolTip1.SetToolTip(Me.cboDashStyle, "Dash Style")
        '
        'chkBoxFill
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.chkBoxFill, 2)
        Me.chkBoxFill.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkBoxFill.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkBoxFill.Location = New System.Drawing.Point(3, 33)
        Me.chkBoxFill.Name = "chkBoxFill"
        Me.chkBoxFill.Size = New System.Drawing.Size(56, 17)
        Me.chkBoxFill.TabIndex = 37
        Me.chkBoxFill.Text = "Fill"
        Me.ToolTip1.SetToolTip(Me.chkBoxFill, "Fill")
        '
        'btnMakeStyleUnique
        '
        Me.btnMakeStyleUnique.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnMakeStyleUnique.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnMakeStyleUnique.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnMakeStyleUnique.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnMakeStyleUnique.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMakeStyleUnique.Image = CType(resources.GetObject("btnMakeStyleUnique.Image"), System.Drawing.Image)
        Me.btnMakeStyleUnique.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnMakeStyleUnique.Location = New System.Drawing.Point(36, 0)
        Me.btnMakeStyleUnique.Name = "btnMakeStyleUnique"
        Me.btnMakeStyleUnique.Size = New System.Drawing.Size(18, 24)
        Me.btnMakeStyleUnique.TabIndex = 41
        Me.ToolTip1.SetToolTip(Me.btnMakeStyleUnique, "Make Style Unique for Selected Objects")
        '
        'CtlTransparencyLineColor
        '
        Me.CtlTransparencyLineColor.BarFillColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.CtlTransparencyLineColor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlTransparencyLineColor.InputBoxName = "Transparency Value"
        Me.CtlTransparencyLineColor.Location = New System.Drawing.Point(0, 16)
        Me.CtlTransparencyLineColor.Maximum = 1
        Me.CtlTransparencyLineColor.Minimum = 0
        Me.CtlTransparencyLineColor.Name = "CtlTransparencyLineColor"
        Me.CtlTransparencyLineColor.Precision = CType(0, Byte)
        Me.CtlTransparencyLineColor.ShowTicks = False
        Me.CtlTransparencyLineColor.Size = New System.Drawing.Size(56, 16)
        SMSliderBar2.BarHeight = 6
        SMSliderBar2.FillColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        SMSliderBar2.Maximum = 255
        SMSliderBar2.Minimum = 0
        SMSliderBar2.TickFrequency = 0
        Me.CtlTransparencyLineColor.SliderBar = SMSliderBar2
        SMSliderBarMarker2.FillColor = System.Drawing.Color.Gray
        SMSliderBarMarker2.Position = 0
        Me.CtlTransparencyLineColor.SliderBarMarker = SMSliderBarMarker2
        Me.CtlTransparencyLineColor.SliderBarMarkerFillCol = System.Drawing.Color.Gray
        Me.CtlTransparencyLineColor.SliderPosition = 0
        Me.CtlTransparencyLineColor.TabIndex = 43
        Me.CtlTransparencyLineColor.TickFrequency = 0
        Me.CtlTransparencyLineColor.Value = 0
        '
        'lblText
        '
        Me.lblText.AutoEllipsis = True
        Me.lblText.BackColor = System.Drawing.Color.Gainsboro
        Me.lblText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblText, 2)
        Me.lblText.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblText.Location = New System.Drawing.Point(3, 97)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(56, 18)
        Me.lblText.TabIndex = 45
        Me.lblText.Text = "Text"
        Me.lblText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numUDLineWidth
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.numUDLineWidth, 2)
        Me.numUDLineWidth.Dock = System.Windows.Forms.DockStyle.Fill
        Me.numUDLineWidth.Location = New System.Drawing.Point(3, 258)
        Me.numUDLineWidth.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.numUDLineWidth.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.numUDLineWidth.Name = "numUDLineWidth"
        Me.numUDLineWidth.Size = New System.Drawing.Size(56, 20)
        Me.numUDLineWidth.TabIndex = 47
        Me.numUDLineWidth.Value = New Decimal(New Integer() {5, 0, 0, 131072})
        '
        'numUDTextHeight
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.numUDTextHeight, 2)
        Me.numUDTextHeight.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.numUDTextHeight.Location = New System.Drawing.Point(3, 147)
        Me.numUDTextHeight.Name = "numUDTextHeight"
        Me.numUDTextHeight.Size = New System.Drawing.Size(56, 20)
        Me.numUDTextHeight.TabIndex = 48
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 48.71795!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 51.28205!))
        Me.TableLayoutPanel1.Controls.Add(Me.pnlText, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.chkBoxFill, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlFill, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.numUDTextHeight, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.cboDashStyle, 0, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlLine, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.lblLine, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblText, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.numUDLineWidth, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.lblGraphicObject, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMapObject2, 0, 14)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlEdit, 0, 15)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlProps, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlMode, 0, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.btnConverToPath, 1, 13)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 16
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 44.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 17.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 17.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(62, 398)
        Me.TableLayoutPanel1.TabIndex = 49
        '
        'pnlText
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlText, 2)
        Me.pnlText.Controls.Add(Me.btnTextProperties)
        Me.pnlText.Controls.Add(Me.btnTextColor)
        Me.pnlText.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlText.Location = New System.Drawing.Point(3, 121)
        Me.pnlText.Name = "pnlText"
        Me.pnlText.Size = New System.Drawing.Size(56, 20)
        Me.pnlText.TabIndex = 50
        '
        'pnlFill
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlFill, 2)
        Me.pnlFill.Controls.Add(Me.btnFillColor)
        Me.pnlFill.Controls.Add(Me.CtlTransparencyFillColor)
        Me.pnlFill.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFill.Location = New System.Drawing.Point(3, 56)
        Me.pnlFill.Name = "pnlFill"
        Me.pnlFill.Size = New System.Drawing.Size(56, 35)
        Me.pnlFill.TabIndex = 50
        '
        'pnlLine
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlLine, 2)
        Me.pnlLine.Controls.Add(Me.btnLineColor)
        Me.pnlLine.Controls.Add(Me.CtlTransparencyLineColor)
        Me.pnlLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLine.Location = New System.Drawing.Point(3, 195)
        Me.pnlLine.Name = "pnlLine"
        Me.pnlLine.Size = New System.Drawing.Size(56, 32)
        Me.pnlLine.TabIndex = 50
        '
        'lblGraphicObject
        '
        Me.lblGraphicObject.AutoEllipsis = True
        Me.lblGraphicObject.BackColor = System.Drawing.Color.Gainsboro
        Me.lblGraphicObject.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblGraphicObject, 2)
        Me.lblGraphicObject.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblGraphicObject.Location = New System.Drawing.Point(3, 280)
        Me.lblGraphicObject.Name = "lblGraphicObject"
        Me.lblGraphicObject.Size = New System.Drawing.Size(56, 17)
        Me.lblGraphicObject.TabIndex = 52
        Me.lblGraphicObject.Text = "Entity"
        Me.lblGraphicObject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMapObject2
        '
        Me.lblMapObject2.AutoEllipsis = True
        Me.lblMapObject2.BackColor = System.Drawing.Color.Gainsboro
        Me.lblMapObject2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblMapObject2, 2)
        Me.lblMapObject2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMapObject2.Location = New System.Drawing.Point(3, 351)
        Me.lblMapObject2.Name = "lblMapObject2"
        Me.lblMapObject2.Size = New System.Drawing.Size(56, 17)
        Me.lblMapObject2.TabIndex = 60
        Me.lblMapObject2.Text = "Library"
        '
        'pnlEdit
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlEdit, 2)
        Me.pnlEdit.Controls.Add(Me.btnEditMapObject)
        Me.pnlEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlEdit.Location = New System.Drawing.Point(3, 371)
        Me.pnlEdit.Name = "pnlEdit"
        Me.pnlEdit.Size = New System.Drawing.Size(56, 23)
        Me.pnlEdit.TabIndex = 54
        '
        'btnEditMapObject
        '
        Me.btnEditMapObject.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnEditMapObject.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnEditMapObject.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnEditMapObject.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnEditMapObject.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEditMapObject.ImageIndex = 4
        Me.btnEditMapObject.ImageList = Me.ImageList1
        Me.btnEditMapObject.Location = New System.Drawing.Point(31, 0)
        Me.btnEditMapObject.Name = "btnEditMapObject"
        Me.btnEditMapObject.Size = New System.Drawing.Size(25, 23)
        Me.btnEditMapObject.TabIndex = 53
        Me.btnEditMapObject.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "SegmentMode.png")
        Me.ImageList1.Images.SetKeyName(1, "AddPoint.png")
        Me.ImageList1.Images.SetKeyName(2, "PointMode.png")
        Me.ImageList1.Images.SetKeyName(3, "ConvertToPath.png")
        Me.ImageList1.Images.SetKeyName(4, "EditMapObject.png")
        '
        'pnlProps
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlProps, 2)
        Me.pnlProps.Controls.Add(Me.btnMakeStyleUnique)
        Me.pnlProps.Controls.Add(Me.btnNamedStyles)
        Me.pnlProps.Controls.Add(Me.btnPropertyPainter)
        Me.pnlProps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProps.Location = New System.Drawing.Point(3, 3)
        Me.pnlProps.Name = "pnlProps"
        Me.pnlProps.Size = New System.Drawing.Size(56, 24)
        Me.pnlProps.TabIndex = 50
        '
        'pnlMode
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlMode, 2)
        Me.pnlMode.Controls.Add(Me.btnAddPoint)
        Me.pnlMode.Controls.Add(Me.btnSegment)
        Me.pnlMode.Controls.Add(Me.btnPoint)
        Me.pnlMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMode.Location = New System.Drawing.Point(3, 300)
        Me.pnlMode.Name = "pnlMode"
        Me.pnlMode.Size = New System.Drawing.Size(56, 24)
        Me.pnlMode.TabIndex = 61
        '
        'btnAddPoint
        '
        Me.btnAddPoint.Command = Nothing
        Me.btnAddPoint.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnAddPoint.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnAddPoint.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnAddPoint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnAddPoint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddPoint.ImageIndex = 1
        Me.btnAddPoint.ImageList = Me.ImageList1
        Me.btnAddPoint.IsPressed = False
        Me.btnAddPoint.Location = New System.Drawing.Point(36, 0)
        Me.btnAddPoint.Name = "btnAddPoint"
        Me.btnAddPoint.Size = New System.Drawing.Size(18, 24)
        Me.btnAddPoint.TabIndex = 60
        Me.btnAddPoint.UseVisualStyleBackColor = True
        '
        'btnSegment
        '
        Me.btnSegment.Command = Nothing
        Me.btnSegment.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSegment.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnSegment.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnSegment.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnSegment.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSegment.ImageIndex = 0
        Me.btnSegment.ImageList = Me.ImageList1
        Me.btnSegment.IsPressed = False
        Me.btnSegment.Location = New System.Drawing.Point(18, 0)
        Me.btnSegment.Name = "btnSegment"
        Me.btnSegment.Size = New System.Drawing.Size(18, 24)
        Me.btnSegment.TabIndex = 59
        Me.btnSegment.UseVisualStyleBackColor = True
        '
        'btnPoint
        '
        Me.btnPoint.Command = Nothing
        Me.btnPoint.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPoint.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnPoint.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSkyBlue
        Me.btnPoint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnPoint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPoint.ImageIndex = 2
        Me.btnPoint.ImageList = Me.ImageList1
        Me.btnPoint.IsPressed = False
        Me.btnPoint.Location = New System.Drawing.Point(0, 0)
        Me.btnPoint.Name = "btnPoint"
        Me.btnPoint.Size = New System.Drawing.Size(18, 24)
        Me.btnPoint.TabIndex = 55
        Me.btnPoint.UseVisualStyleBackColor = True
        '
        'btnConverToPath
        '
        Me.btnConverToPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnConverToPath.FlatAppearance.BorderColor = System.Drawing.Color.MidnightBlue
        Me.btnConverToPath.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnConverToPath.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnConverToPath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnConverToPath.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnConverToPath.ImageIndex = 3
        Me.btnConverToPath.ImageList = Me.ImageList1
        Me.btnConverToPath.Location = New System.Drawing.Point(33, 330)
        Me.btnConverToPath.Name = "btnConverToPath"
        Me.btnConverToPath.Size = New System.Drawing.Size(26, 18)
        Me.btnConverToPath.TabIndex = 59
        Me.btnConverToPath.UseVisualStyleBackColor = True
        '
        'ctlGraphicProperties
        '
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "ctlGraphicProperties"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(64, 400)
        CType(Me.numUDLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUDTextHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pnlText.ResumeLayout(False)
        Me.pnlFill.ResumeLayout(False)
        Me.pnlLine.ResumeLayout(False)
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlProps.ResumeLayout(False)
        Me.pnlMode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents btnLineColor As System.Windows.Forms.Button
    Friend WithEvents btnFillColor As System.Windows.Forms.Button
    Friend WithEvents CtlTransparencyFillColor As SurveyorGraphics.Controls.ctlTransparencySlider
    Friend WithEvents btnTextProperties As System.Windows.Forms.Button
    Friend WithEvents btnTextColor As System.Windows.Forms.Button
    Friend WithEvents btnNamedStyles As System.Windows.Forms.Button
    Friend WithEvents btnPropertyPainter As System.Windows.Forms.Button
    Friend WithEvents colDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents cboDashStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkBoxFill As System.Windows.Forms.CheckBox
    Friend WithEvents btnMakeStyleUnique As System.Windows.Forms.Button
    Friend WithEvents CtlTransparencyLineColor As SurveyorGraphics.Controls.ctlTransparencySlider
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents numUDLineWidth As SurveyorGraphics.Controls.ctlFenlazoUpDown
    Friend WithEvents numUDTextHeight As SurveyorGraphics.Controls.ctlFenlazoUpDown
End Class
