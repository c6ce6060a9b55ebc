<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlMapContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlMapContainer))
        Dim MapEditModeMGR1 As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR = New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR
        Dim Appearance74 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance75 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance73 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim SmInputManager1 As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMInputManager = New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMInputManager
        Me.CtlMapDynamicTbar1 = New Fenlazo.Surveyor.SurveyorGraphics.ctlMapDynamicTbar
        Me.CtlMapZoom2 = New Fenlazo.Surveyor.SurveyorGraphics.ctlMapZoom
        Me.CtlDrawingToolbar1 = New Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlDrawingToolbar
        Me.CtlGraphicProperties1 = New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlGraphicProperties
        Me.ultraEGB_Properties = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.ultraEGB_PropsPanel = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.UltraGroupBox1 = New RenvaVio.UltraGroupBoxCustom
        Me.CtlMapStatusPanel1 = New Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlMapStatusPanel
        Me.MapSurface1 = New Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface
        Me.CtlMapLayersTbar1 = New RenvaVio.ctlMapLayersTbar
        CType(Me.ultraEGB_Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ultraEGB_Properties.SuspendLayout()
        Me.ultraEGB_PropsPanel.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CtlMapDynamicTbar1
        '
        Me.CtlMapDynamicTbar1.BackColor = System.Drawing.SystemColors.Control
        Me.CtlMapDynamicTbar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CtlMapDynamicTbar1.Location = New System.Drawing.Point(160, 0)
        Me.CtlMapDynamicTbar1.Name = "CtlMapDynamicTbar1"
        Me.CtlMapDynamicTbar1.Size = New System.Drawing.Size(292, 32)
        Me.CtlMapDynamicTbar1.TabIndex = 11
        '
        'CtlMapZoom2
        '
        Me.CtlMapZoom2.BackColor = System.Drawing.SystemColors.Control
        Me.CtlMapZoom2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CtlMapZoom2.Location = New System.Drawing.Point(46, 0)
        Me.CtlMapZoom2.Name = "CtlMapZoom2"
        Me.CtlMapZoom2.Size = New System.Drawing.Size(112, 32)
        Me.CtlMapZoom2.TabIndex = 12
        '
        'CtlDrawingToolbar1
        '
        Me.CtlDrawingToolbar1.ButtonSize = New System.Drawing.Size(32, 32)
        Me.CtlDrawingToolbar1.ClientDB = Nothing
        Me.CtlDrawingToolbar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlDrawingToolbar1.DropDownArrows = True
        Me.CtlDrawingToolbar1.Location = New System.Drawing.Point(1, 490)
        Me.CtlDrawingToolbar1.MapObjectButtonTagsDict = CType(resources.GetObject("CtlDrawingToolbar1.MapObjectButtonTagsDict"), System.Collections.ArrayList)
        Me.CtlDrawingToolbar1.Name = "CtlDrawingToolbar1"
        Me.CtlDrawingToolbar1.ShowToolTips = True
        Me.CtlDrawingToolbar1.Size = New System.Drawing.Size(858, 38)
        Me.CtlDrawingToolbar1.TabIndex = 14
        '
        'CtlGraphicProperties1
        '
        Me.CtlGraphicProperties1.BackColor = System.Drawing.Color.Transparent
        Me.CtlGraphicProperties1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CtlGraphicProperties1.cboLayers = Nothing
        Me.CtlGraphicProperties1.ClientDB = Nothing
        Me.CtlGraphicProperties1.CurrentSMapSurface = Nothing
        Me.CtlGraphicProperties1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlGraphicProperties1.Location = New System.Drawing.Point(0, 0)
        Me.CtlGraphicProperties1.m_MapEditModeMGR = MapEditModeMGR1
        Me.CtlGraphicProperties1.Name = "CtlGraphicProperties1"
        Me.CtlGraphicProperties1.Padding = New System.Windows.Forms.Padding(1)
        Me.CtlGraphicProperties1.Size = New System.Drawing.Size(64, 399)
        Me.CtlGraphicProperties1.TabIndex = 17
        '
        'ultraEGB_Properties
        '
        Me.ultraEGB_Properties.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance74.BackColor = System.Drawing.Color.LightSlateGray
        Appearance74.BackColor2 = System.Drawing.Color.Gainsboro
        Appearance74.BackGradientAlignment = CType(4, Infragistics.Win.GradientAlignment)
        Appearance74.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Appearance74.BackHatchStyle = CType(1, Infragistics.Win.BackHatchStyle)
        Me.ultraEGB_Properties.ContentAreaAppearance = Appearance74
        Me.ultraEGB_Properties.Controls.Add(Me.ultraEGB_PropsPanel)
        Me.ultraEGB_Properties.ExpandedSize = New System.Drawing.Size(70, 420)
        Me.ultraEGB_Properties.ExpansionIndicator = CType(1, Infragistics.Win.Misc.GroupBoxExpansionIndicator)
        Appearance75.BackColor = System.Drawing.Color.LightSlateGray
        Appearance75.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance75.BackGradientStyle = CType(35, Infragistics.Win.GradientStyle)
        Me.ultraEGB_Properties.HeaderAppearance = Appearance75
        Me.ultraEGB_Properties.Location = New System.Drawing.Point(789, 1)
        Me.ultraEGB_Properties.Name = "ultraEGB_Properties"
        Me.ultraEGB_Properties.Size = New System.Drawing.Size(70, 420)
        Me.ultraEGB_Properties.TabIndex = 20
        Me.ultraEGB_Properties.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.ultraEGB_Properties.ViewStyle = CType(3, Infragistics.Win.Misc.GroupBoxViewStyle)
        '
        'ultraEGB_PropsPanel
        '
        Me.ultraEGB_PropsPanel.Controls.Add(Me.CtlGraphicProperties1)
        Me.ultraEGB_PropsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ultraEGB_PropsPanel.Location = New System.Drawing.Point(3, 18)
        Me.ultraEGB_PropsPanel.Name = "ultraEGB_PropsPanel"
        Me.ultraEGB_PropsPanel.Size = New System.Drawing.Size(64, 399)
        Me.ultraEGB_PropsPanel.TabIndex = 0
        '
        'UltraGroupBox1
        '
        Appearance73.BackColor = System.Drawing.Color.FromArgb(CType(CType(134, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(170, Byte), Integer))
        Appearance73.BackColor2 = System.Drawing.Color.Gainsboro
        Appearance73.BackGradientAlignment = CType(1, Infragistics.Win.GradientAlignment)
        Appearance73.BackGradientStyle = CType(2, Infragistics.Win.GradientStyle)
        Me.UltraGroupBox1.ContentAreaAppearance = Appearance73
        Me.UltraGroupBox1.Controls.Add(Me.CtlMapStatusPanel1)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UltraGroupBox1.Location = New System.Drawing.Point(1, 460)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(858, 30)
        Me.UltraGroupBox1.TabIndex = 23
        '
        'CtlMapStatusPanel1
        '
        Me.CtlMapStatusPanel1.BackColor = System.Drawing.Color.Transparent
        Me.CtlMapStatusPanel1.ClientDB = Nothing
        Me.CtlMapStatusPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlMapStatusPanel1.EditMode = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode.SiteSecondary
        Me.CtlMapStatusPanel1.GraphicsDB = Nothing
        Me.CtlMapStatusPanel1.Location = New System.Drawing.Point(3, 0)
        Me.CtlMapStatusPanel1.MapStatusPanelType = Fenlazo.Surveyor.SurveyorGraphics.Tools.MapStatusPanelType_e.SelectMode
        Me.CtlMapStatusPanel1.Name = "CtlMapStatusPanel1"
        Me.CtlMapStatusPanel1.Size = New System.Drawing.Size(852, 34)
        Me.CtlMapStatusPanel1.TabIndex = 1
        '
        'MapSurface1
        '
        Me.MapSurface1.AllowDrop = True
        Me.MapSurface1.BackColor = System.Drawing.SystemColors.Window
        Me.MapSurface1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MapSurface1.CachedSites = CType(resources.GetObject("MapSurface1.CachedSites"), System.Collections.Hashtable)
        Me.MapSurface1.ClientDB = Nothing
        Me.MapSurface1.ControllerBoundariesVisible = True
        Me.MapSurface1.CurrentGraphicPrimitiveType = Fenlazo.Surveyor.SurveyorGraphics.Tools.eGraphicPrimitiveType.Selection
        Me.MapSurface1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.MapSurface1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MapSurface1.EffectiveHeight = 179
        Me.MapSurface1.EffectiveWidth = 153
        Me.MapSurface1.GridColor = System.Drawing.Color.LightBlue
        Me.MapSurface1.GridLineWidth = 1
        Me.MapSurface1.GridSpacing = 75.0!
        Me.MapSurface1.InProgressGraphicObject = Nothing
        SmInputManager1.GraphicObject = Nothing
        SmInputManager1.PrimitiveType = Fenlazo.Surveyor.SurveyorGraphics.Tools.eGraphicPrimitiveType.Selection
        SmInputManager1.Selection = CType(resources.GetObject("SmInputManager1.Selection"), Fenlazo.Surveyor.SurveyorGraphics.Tools.SMSelection)
        Me.MapSurface1.InputManager = SmInputManager1
        Me.MapSurface1.InsertedMapObject = Nothing
        Me.MapSurface1.Location = New System.Drawing.Point(1, 1)
        Me.MapSurface1.LocationBoundariesVisible = True
        Me.MapSurface1.MapMode = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapMode.None
        Me.MapSurface1.MapProductType = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapProductType.fmsSitePlanner
        Me.MapSurface1.MapScale = 1.0!
        Me.MapSurface1.MapSelectionMode = Fenlazo.Surveyor.SurveyorGraphics.Tools.eSelectionMode.Powerful
        Me.MapSurface1.MapStatus = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapStatus.None
        Me.MapSurface1.MapUnits = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapDrawingUnits.Inches
        Me.MapSurface1.MapXMLData = resources.GetObject("MapSurface1.MapXMLData")
        Me.MapSurface1.MarginColor = System.Drawing.Color.Green
        Me.MapSurface1.MarginLineWidth = 1
        Me.MapSurface1.Name = "MapSurface1"
        Me.MapSurface1.NonPrintingAreaColor = System.Drawing.Color.Gray
        Me.MapSurface1.PlotScaleDrawingUnits = 0.0!
        Me.MapSurface1.PlotScaleInches = 0.0!
        Me.MapSurface1.PlotWindowHeight = 0.0!
        Me.MapSurface1.PlotWindowLocation = CType(resources.GetObject("MapSurface1.PlotWindowLocation"), System.Drawing.PointF)
        Me.MapSurface1.PlotWindowWidth = 0.0!
        Me.MapSurface1.PolarAbsolute = False
        Me.MapSurface1.PolarIncrement = 0
        Me.MapSurface1.PrintAreaBounds = CType(resources.GetObject("MapSurface1.PrintAreaBounds"), System.Drawing.RectangleF)
        Me.MapSurface1.RenderingQuality = Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapRenderingQuality.SuperHigh
        Me.MapSurface1.RulerBackColor = System.Drawing.Color.Empty
        Me.MapSurface1.RulerFrontColor = System.Drawing.Color.Empty
        Me.MapSurface1.ScalePointType = Fenlazo.Surveyor.SurveyorGraphics.Tools.eScalePointType.CenterScreen
        Me.MapSurface1.SecondarySelectionSet = CType(resources.GetObject("MapSurface1.SecondarySelectionSet"), Fenlazo.Surveyor.SurveyorGraphics.Tools.SMSelection)
        Me.MapSurface1.SelectedObject = Nothing
        Me.MapSurface1.SelectOnMouseUp = False
        Me.MapSurface1.ShowGrid = True
        Me.MapSurface1.ShowRuler = False
        Me.MapSurface1.Size = New System.Drawing.Size(858, 527)
        Me.MapSurface1.SubGroupBoundariesVisible = True
        Me.MapSurface1.SurfaceMargins = CType(resources.GetObject("MapSurface1.SurfaceMargins"), System.Drawing.RectangleF)
        Me.MapSurface1.TabIndex = 24
        Me.MapSurface1.Transform = CType(resources.GetObject("MapSurface1.Transform"), System.Drawing.PointF)
        '
        'CtlMapLayersTbar1
        '
        Me.CtlMapLayersTbar1.ClientDB = Nothing
        Me.CtlMapLayersTbar1.CurrentSMapSurface = Nothing
        Me.CtlMapLayersTbar1.Location = New System.Drawing.Point(0, 0)
        Me.CtlMapLayersTbar1.Name = "CtlMapLayersTbar1"
        Me.CtlMapLayersTbar1.Size = New System.Drawing.Size(385, 33)
        Me.CtlMapLayersTbar1.TabIndex = 25
        '
        'ctlMapContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CtlMapLayersTbar1)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Controls.Add(Me.ultraEGB_Properties)
        Me.Controls.Add(Me.CtlMapZoom2)
        Me.Controls.Add(Me.CtlMapDynamicTbar1)
        Me.Controls.Add(Me.CtlDrawingToolbar1)
        Me.Controls.Add(Me.MapSurface1)
        Me.Name = "ctlMapContainer"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(860, 529)
        CType(Me.ultraEGB_Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ultraEGB_Properties.ResumeLayout(False)
        Me.ultraEGB_PropsPanel.ResumeLayout(False)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CtlMapZoom2 As Fenlazo.Surveyor.SurveyorGraphics.ctlMapZoom
    Friend WithEvents CtlMapDynamicTbar1 As Fenlazo.Surveyor.SurveyorGraphics.ctlMapDynamicTbar
    Friend WithEvents CtlDrawingToolbar1 As Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlDrawingToolbar
    Friend WithEvents CtlGraphicProperties1 As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.ctlGraphicProperties
    Friend WithEvents ultraEGB_Properties As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents ultraEGB_PropsPanel As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents UltraGroupBox1 As UltraGroupBoxCustom
    Friend WithEvents CtlMapStatusPanel1 As Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlMapStatusPanel
    Public WithEvents MapSurface1 As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface
    Friend WithEvents CtlMapLayersTbar1 As ctlMapLayersTbar

End Class
