Partial Class frmBlockDefEditor
    Inherits System.Windows.Forms.Form

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBlockDefEditor))
        Dim objInputManag As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMInputManager = New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMInputManager
        Dim objMapEdMode As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR = New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR
        Me.imgListBlocks = New System.Windows.Forms.ImageList(Me.components)
        Me.GetImageDialog = New System.Windows.Forms.OpenFileDialog
        Me.toolTipBlocks = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnBlockImage = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnRenameBlock = New System.Windows.Forms.Button
        Me.cboMapObjectType = New System.Windows.Forms.ComboBox
        Me.numUDWidth = New System.Windows.Forms.NumericUpDown
        Me.numUDHeight = New System.Windows.Forms.NumericUpDown
        Me.colDialogTransparencyKey = New System.Windows.Forms.ColorDialog
        Me.grBox = New System.Windows.Forms.GroupBox
        Me.btnExit = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblWidth = New System.Windows.Forms.Label
        Me.lblHeight = New System.Windows.Forms.Label
        Me.lblObjectType = New System.Windows.Forms.Label
        Me.cboCategories = New System.Windows.Forms.ComboBox
        Me.lblCategories = New System.Windows.Forms.Label
        Me.pnlBlockProps1 = New System.Windows.Forms.Panel
        Me.txtBlockName = New System.Windows.Forms.TextBox
        Me.lblBlockNameHeader = New System.Windows.Forms.Label
        Me.btnTransparencyKey = New System.Windows.Forms.Button
        Me.chkTransparent = New System.Windows.Forms.CheckBox
        Me.Smgopcontrol1 = New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.smgopcontrol
        Me.CtlDrawingToolbar1 = New Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlDrawingToolbar
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.MapSurface1 = New Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface
        Me.CtlGraphicProperties1 = New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlGraphicProperties
        CType(Me.numUDWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numUDHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlBlockProps1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgListBlocks
        '
        Me.imgListBlocks.ImageStream = CType(resources.GetObject("imgListBlocks.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListBlocks.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListBlocks.Images.SetKeyName(0, "")
        Me.imgListBlocks.Images.SetKeyName(1, "")
        Me.imgListBlocks.Images.SetKeyName(2, "")
        '
        'btnBlockImage
        '
        Me.btnBlockImage.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnBlockImage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnBlockImage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBlockImage.Location = New System.Drawing.Point(0, 104)
        Me.btnBlockImage.Name = "btnBlockImage"
        Me.btnBlockImage.Size = New System.Drawing.Size(169, 23)
        Me.btnBlockImage.TabIndex = 2
        Me.btnBlockImage.Text = "Change Image"
        Me.toolTipBlocks.SetToolTip(Me.btnBlockImage, "Change Image")
        Me.btnBlockImage.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Location = New System.Drawing.Point(0, 81)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(169, 23)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "Delete"
        Me.toolTipBlocks.SetToolTip(Me.btnDelete, "Delete Map Object")
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnRenameBlock
        '
        Me.btnRenameBlock.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnRenameBlock.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnRenameBlock.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRenameBlock.Location = New System.Drawing.Point(0, 58)
        Me.btnRenameBlock.Name = "btnRenameBlock"
        Me.btnRenameBlock.Size = New System.Drawing.Size(169, 23)
        Me.btnRenameBlock.TabIndex = 6
        Me.btnRenameBlock.Text = "Rename"
        Me.toolTipBlocks.SetToolTip(Me.btnRenameBlock, "Rename")
        Me.btnRenameBlock.UseVisualStyleBackColor = False
        Me.btnRenameBlock.Visible = False
        '
        'cboMapObjectType
        '
        Me.cboMapObjectType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboMapObjectType.Items.AddRange(New Object() {"Simple", "Extended"})
        Me.cboMapObjectType.Location = New System.Drawing.Point(3, 25)
        Me.cboMapObjectType.Name = "cboMapObjectType"
        Me.cboMapObjectType.Size = New System.Drawing.Size(163, 21)
        Me.cboMapObjectType.TabIndex = 12
        Me.toolTipBlocks.SetToolTip(Me.cboMapObjectType, "Choose Map Object Type")
        '
        'numUDWidth
        '
        Me.numUDWidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numUDWidth.Location = New System.Drawing.Point(6, 32)
        Me.numUDWidth.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.numUDWidth.Name = "numUDWidth"
        Me.numUDWidth.Size = New System.Drawing.Size(154, 20)
        Me.numUDWidth.TabIndex = 9
        Me.toolTipBlocks.SetToolTip(Me.numUDWidth, "Image Width")
        Me.numUDWidth.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'numUDHeight
        '
        Me.numUDHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numUDHeight.Location = New System.Drawing.Point(6, 71)
        Me.numUDHeight.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.numUDHeight.Name = "numUDHeight"
        Me.numUDHeight.Size = New System.Drawing.Size(154, 20)
        Me.numUDHeight.TabIndex = 8
        Me.toolTipBlocks.SetToolTip(Me.numUDHeight, "Image Height")
        Me.numUDHeight.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'grBox
        '
        Me.grBox.Controls.Add(Me.btnExit)
        Me.grBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grBox.Location = New System.Drawing.Point(0, 512)
        Me.grBox.Name = "grBox"
        Me.grBox.Padding = New System.Windows.Forms.Padding(5)
        Me.grBox.Size = New System.Drawing.Size(726, 48)
        Me.grBox.TabIndex = 9
        Me.grBox.TabStop = False
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExit.Location = New System.Drawing.Point(625, 18)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(96, 25)
        Me.btnExit.TabIndex = 13
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Controls.Add(Me.pnlBlockProps1)
        Me.GroupBox1.Controls.Add(Me.btnTransparencyKey)
        Me.GroupBox1.Controls.Add(Me.chkTransparent)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(1)
        Me.GroupBox1.Size = New System.Drawing.Size(171, 476)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblObjectType, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cboMapObjectType, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cboCategories, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblCategories, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 141)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(169, 205)
        Me.TableLayoutPanel1.TabIndex = 21
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblWidth)
        Me.Panel1.Controls.Add(Me.lblHeight)
        Me.Panel1.Controls.Add(Me.numUDWidth)
        Me.Panel1.Controls.Add(Me.numUDHeight)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 95)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(163, 107)
        Me.Panel1.TabIndex = 22
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(3, 10)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(35, 13)
        Me.lblWidth.TabIndex = 10
        Me.lblWidth.Text = "Width"
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(7, 55)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(38, 13)
        Me.lblHeight.TabIndex = 11
        Me.lblHeight.Text = "Height"
        '
        'lblObjectType
        '
        Me.lblObjectType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblObjectType.Location = New System.Drawing.Point(3, 0)
        Me.lblObjectType.Name = "lblObjectType"
        Me.lblObjectType.Size = New System.Drawing.Size(163, 22)
        Me.lblObjectType.TabIndex = 15
        Me.lblObjectType.Text = "Display Type"
        Me.lblObjectType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboCategories
        '
        Me.cboCategories.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboCategories.Items.AddRange(New Object() {"Simple", "Extended"})
        Me.cboCategories.Location = New System.Drawing.Point(3, 71)
        Me.cboCategories.Name = "cboCategories"
        Me.cboCategories.Size = New System.Drawing.Size(163, 21)
        Me.cboCategories.TabIndex = 16
        '
        'lblCategories
        '
        Me.lblCategories.AutoSize = True
        Me.lblCategories.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCategories.Location = New System.Drawing.Point(3, 46)
        Me.lblCategories.Name = "lblCategories"
        Me.lblCategories.Size = New System.Drawing.Size(163, 22)
        Me.lblCategories.TabIndex = 15
        Me.lblCategories.Text = "Category"
        Me.lblCategories.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBlockProps1
        '
        Me.pnlBlockProps1.Controls.Add(Me.txtBlockName)
        Me.pnlBlockProps1.Controls.Add(Me.lblBlockNameHeader)
        Me.pnlBlockProps1.Controls.Add(Me.btnRenameBlock)
        Me.pnlBlockProps1.Controls.Add(Me.btnDelete)
        Me.pnlBlockProps1.Controls.Add(Me.btnBlockImage)
        Me.pnlBlockProps1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBlockProps1.Location = New System.Drawing.Point(1, 14)
        Me.pnlBlockProps1.Name = "pnlBlockProps1"
        Me.pnlBlockProps1.Size = New System.Drawing.Size(169, 127)
        Me.pnlBlockProps1.TabIndex = 20
        '
        'txtBlockName
        '
        Me.txtBlockName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtBlockName.Location = New System.Drawing.Point(0, 17)
        Me.txtBlockName.Name = "txtBlockName"
        Me.txtBlockName.Size = New System.Drawing.Size(169, 20)
        Me.txtBlockName.TabIndex = 9
        '
        'lblBlockNameHeader
        '
        Me.lblBlockNameHeader.BackColor = System.Drawing.Color.Silver
        Me.lblBlockNameHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBlockNameHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblBlockNameHeader.Name = "lblBlockNameHeader"
        Me.lblBlockNameHeader.Size = New System.Drawing.Size(169, 17)
        Me.lblBlockNameHeader.TabIndex = 8
        Me.lblBlockNameHeader.Text = "Block Name:"
        '
        'btnTransparencyKey
        '
        Me.btnTransparencyKey.BackColor = System.Drawing.Color.Magenta
        Me.btnTransparencyKey.Location = New System.Drawing.Point(148, 352)
        Me.btnTransparencyKey.Name = "btnTransparencyKey"
        Me.btnTransparencyKey.Size = New System.Drawing.Size(18, 18)
        Me.btnTransparencyKey.TabIndex = 18
        Me.btnTransparencyKey.UseVisualStyleBackColor = False
        '
        'chkTransparent
        '
        Me.chkTransparent.Location = New System.Drawing.Point(3, 352)
        Me.chkTransparent.Name = "chkTransparent"
        Me.chkTransparent.Size = New System.Drawing.Size(120, 16)
        Me.chkTransparent.TabIndex = 17
        Me.chkTransparent.Text = "Transparency Key"
        '
        'Smgopcontrol1
        '
        Me.Smgopcontrol1.ClientDB = Nothing
        Me.Smgopcontrol1.CurrentSMapSurface = Nothing
        Me.Smgopcontrol1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Smgopcontrol1.Location = New System.Drawing.Point(0, 0)
        Me.Smgopcontrol1.MapStatusPanelType = Fenlazo.Surveyor.SurveyorGraphics.Tools.MapStatusPanelType_e.GraphicObjectPropertiesPanel
        Me.Smgopcontrol1.Name = "Smgopcontrol1"
        Me.Smgopcontrol1.Size = New System.Drawing.Size(726, 22)
        Me.Smgopcontrol1.TabIndex = 11
        '
        'CtlDrawingToolbar1
        '
        Me.CtlDrawingToolbar1.ButtonSize = New System.Drawing.Size(529, 38)
        Me.CtlDrawingToolbar1.ClientDB = Nothing
        Me.CtlDrawingToolbar1.DropDownArrows = True
        Me.CtlDrawingToolbar1.Location = New System.Drawing.Point(0, 0)
        Me.CtlDrawingToolbar1.MapObjectButtonTagsDict = CType(resources.GetObject("CtlDrawingToolbar1.MapObjectButtonTagsDict"), System.Collections.ArrayList)
        Me.CtlDrawingToolbar1.Name = "CtlDrawingToolbar1"
        Me.CtlDrawingToolbar1.ShowToolTips = True
        Me.CtlDrawingToolbar1.Size = New System.Drawing.Size(535, 44)
        Me.CtlDrawingToolbar1.TabIndex = 13
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Location = New System.Drawing.Point(4, 28)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.MapSurface1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.CtlGraphicProperties1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.CtlDrawingToolbar1)
        Me.SplitContainer1.Size = New System.Drawing.Size(714, 478)
        Me.SplitContainer1.SplitterDistance = 173
        Me.SplitContainer1.TabIndex = 15
        '
        'MapSurface1
        '
        Me.MapSurface1.AllowDrop = True
        Me.MapSurface1.BackColor = System.Drawing.SystemColors.Window
        Me.MapSurface1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MapSurface1.CachedSites = CType(resources.GetObject("MapSurface1.CachedSites"), System.Collections.Hashtable)
        Me.MapSurface1.ClientDB = Nothing
        Me.MapSurface1.ControllerBoundariesVisible = False
        Me.MapSurface1.CurrentGraphicPrimitiveType = Fenlazo.Surveyor.SurveyorGraphics.Tools.eGraphicPrimitiveType.eNoPrimitive
        Me.MapSurface1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.MapSurface1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MapSurface1.EffectiveHeight = 0
        Me.MapSurface1.EffectiveWidth = 96
        Me.MapSurface1.GridColor = System.Drawing.Color.LightBlue
        Me.MapSurface1.GridLineWidth = 1
        Me.MapSurface1.GridSpacing = 75
        Me.MapSurface1.InProgressGraphicObject = Nothing
        objInputManag.GraphicObject = Nothing
        objInputManag.PrimitiveType = Fenlazo.Surveyor.SurveyorGraphics.Tools.eGraphicPrimitiveType.eNoPrimitive
        objInputManag.Selection = CType(resources.GetObject("SmInputManager3.Selection"), Fenlazo.Surveyor.SurveyorGraphics.Tools.SMSelection)
        Me.MapSurface1.InputManager = objInputManag
        Me.MapSurface1.InsertedMapObject = Nothing
        Me.MapSurface1.Location = New System.Drawing.Point(0, 44)
        Me.MapSurface1.LocationBoundariesVisible = False
        Me.MapSurface1.MapMode = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapMode.eModeUndefined
        Me.MapSurface1.MapPath = "C:\Program Files\Microsoft Visual Studio .NET 2003\Common7\IDE\Map.smp"
        Me.MapSurface1.MapProductType = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapProductType.eTxMap
        Me.MapSurface1.MapScale = 1
        Me.MapSurface1.MapSelectionMode = Fenlazo.Surveyor.SurveyorGraphics.Tools.eSelectionMode.eIntersects
        Me.MapSurface1.MapStatus = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapStatus.eNavigating
        Me.MapSurface1.MapUnits = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapDrawingUnits.eInched
        Me.MapSurface1.MapXMLData = resources.GetObject("MapSurface1.MapXMLData")
        Me.MapSurface1.MarginColor = System.Drawing.Color.Green
        Me.MapSurface1.MarginLineWidth = 1
        Me.MapSurface1.Name = "MapSurface1"
        Me.MapSurface1.NonPrintingAreaColor = System.Drawing.Color.Gray
        Me.MapSurface1.PlotScaleDrawingUnits = 0
        Me.MapSurface1.PlotScaleInches = 0
        Me.MapSurface1.PlotWindowHeight = 0
        Me.MapSurface1.PlotWindowLocation = CType(resources.GetObject("MapSurface1.PlotWindowLocation"), System.Drawing.PointF)
        Me.MapSurface1.PlotWindowWidth = 0
        Me.MapSurface1.PolarAbsolute = False
        Me.MapSurface1.PolarIncrement = 0
        Me.MapSurface1.PrintAreaBounds = CType(resources.GetObject("MapSurface1.PrintAreaBounds"), System.Drawing.RectangleF)
        Me.MapSurface1.RenderingQuality = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapRenderingQuality.eHighRendering
        Me.MapSurface1.RulerBackColor = System.Drawing.Color.Empty
        Me.MapSurface1.RulerFrontColor = System.Drawing.Color.Empty
        Me.MapSurface1.ScalePointType = Fenlazo.Surveyor.SurveyorGraphics.Tools.eScalePointType.eRulerOrigin
        Me.MapSurface1.SecondarySelectionSet = CType(resources.GetObject("MapSurface1.SecondarySelectionSet"), Fenlazo.Surveyor.SurveyorGraphics.Tools.SMSelection)
        Me.MapSurface1.SelectedObject = Nothing
        Me.MapSurface1.SelectOnMouseUp = False
        Me.MapSurface1.ShowGrid = True
        Me.MapSurface1.ShowRuler = False
        Me.MapSurface1.Size = New System.Drawing.Size(470, 432)
        Me.MapSurface1.SubGroupBoundariesVisible = False
        Me.MapSurface1.SurfaceMargins = CType(resources.GetObject("MapSurface1.SurfaceMargins"), System.Drawing.RectangleF)
        Me.MapSurface1.TabIndex = 16
        Me.MapSurface1.Transform = CType(resources.GetObject("MapSurface1.Transform"), System.Drawing.PointF)
        '
        'CtlGraphicProperties1
        '
        Me.CtlGraphicProperties1.BackColor = System.Drawing.Color.Transparent
        Me.CtlGraphicProperties1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CtlGraphicProperties1.cboLayers = Nothing
        Me.CtlGraphicProperties1.ClientDB = Nothing
        Me.CtlGraphicProperties1.CurrentSMapSurface = Nothing
        Me.CtlGraphicProperties1.Dock = System.Windows.Forms.DockStyle.Right
        Me.CtlGraphicProperties1.Location = New System.Drawing.Point(470, 44)
        Me.CtlGraphicProperties1.m_MapEditModeMGR = objMapEdMode
        Me.CtlGraphicProperties1.Name = "CtlGraphicProperties1"
        Me.CtlGraphicProperties1.Padding = New System.Windows.Forms.Padding(1)
        Me.CtlGraphicProperties1.Size = New System.Drawing.Size(65, 432)
        Me.CtlGraphicProperties1.TabIndex = 15
        '
        'frmBlockDefEditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(726, 560)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Smgopcontrol1)
        Me.Controls.Add(Me.grBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(740, 535)
        Me.Name = "frmBlockDefEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Block Editor"
        CType(Me.numUDWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUDHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grBox.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlBlockProps1.ResumeLayout(False)
        Me.pnlBlockProps1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CtlDrawingToolbar1 As Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlDrawingToolbar
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlBlockProps1 As System.Windows.Forms.Panel
    Friend WithEvents lblBlockNameHeader As System.Windows.Forms.Label
    Friend WithEvents txtBlockName As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CtlGraphicProperties1 As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlGraphicProperties
    Friend WithEvents MapSurface1 As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface
    Friend WithEvents imgListBlocks As System.Windows.Forms.ImageList
    Friend WithEvents GetImageDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents toolTipBlocks As System.Windows.Forms.ToolTip
    Friend WithEvents colDialogTransparencyKey As System.Windows.Forms.ColorDialog
    Friend WithEvents grBox As System.Windows.Forms.GroupBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnBlockImage As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnRenameBlock As System.Windows.Forms.Button
    Friend WithEvents cboMapObjectType As System.Windows.Forms.ComboBox
    Friend WithEvents cboCategories As System.Windows.Forms.ComboBox
    Friend WithEvents lblCategories As System.Windows.Forms.Label
    Friend WithEvents numUDWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents numUDHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnTransparencyKey As System.Windows.Forms.Button
    Friend WithEvents lblObjectType As System.Windows.Forms.Label
    Friend WithEvents chkTransparent As System.Windows.Forms.CheckBox
    Friend WithEvents Smgopcontrol1 As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.smgopcontrol
End Class
