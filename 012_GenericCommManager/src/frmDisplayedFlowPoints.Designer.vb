<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDisplayedFlowPoints
    Inherits System.Windows.Forms.Form

    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Private WithEvents UltraChart1 As Infragistics.Win.UltraWinChart.UltraChart
    Friend WithEvents Splitter6 As System.Windows.Forms.Splitter
    Friend WithEvents CtlSystemTreeView1 As ControllerEmulation.ctlSystemTreeView
    Friend WithEvents CtlCommReportMonthView1 As GenericCommManager.ctlCommReportMonthView
    Friend WithEvents btnToday As System.Windows.Forms.Button
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlGraph As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlGetFlowDetail As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents udDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents optDay As System.Windows.Forms.RadioButton
    Friend WithEvents opt31Days As System.Windows.Forms.RadioButton
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents pnlResolution As System.Windows.Forms.Panel
    Friend WithEvents lblDetail As System.Windows.Forms.Label
    Friend WithEvents udPointInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents pnlStats As System.Windows.Forms.Panel
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnPickFlowColor As System.Windows.Forms.Button
    Friend WithEvents btnRetrieve As System.Windows.Forms.Button
    Friend WithEvents chkOverwrite As System.Windows.Forms.CheckBox
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents pnlUnits As System.Windows.Forms.Panel
    Friend WithEvents lblUnitsVal As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim PaintElement1 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim ChartArea1 As Infragistics.UltraChart.Resources.Appearance.ChartArea = New Infragistics.UltraChart.Resources.Appearance.ChartArea
        Dim AxisItem1 As Infragistics.UltraChart.Resources.Appearance.AxisItem = New Infragistics.UltraChart.Resources.Appearance.AxisItem
        Dim AxisItem2 As Infragistics.UltraChart.Resources.Appearance.AxisItem = New Infragistics.UltraChart.Resources.Appearance.AxisItem
        Dim PaintElement2 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim PaintElement3 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisplayedFlowPoints))
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlMiddle = New System.Windows.Forms.Panel
        Me.pnlGraph = New System.Windows.Forms.Panel
        Me.UltraChart1 = New Infragistics.Win.UltraWinChart.UltraChart
        Me.pnlStats = New System.Windows.Forms.Panel
        Me.pnlUnits = New System.Windows.Forms.Panel
        Me.lblUnitsVal = New System.Windows.Forms.Label
        Me.lblUnits = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnPickFlowColor = New System.Windows.Forms.Button
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlGetFlowDetail = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.chkOverwrite = New System.Windows.Forms.CheckBox
        Me.optDay = New System.Windows.Forms.RadioButton
        Me.btnRetrieve = New System.Windows.Forms.Button
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.udDays = New System.Windows.Forms.NumericUpDown
        Me.opt31Days = New System.Windows.Forms.RadioButton
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnlResolution = New System.Windows.Forms.Panel
        Me.lblDetail = New System.Windows.Forms.Label
        Me.udPointInterval = New System.Windows.Forms.NumericUpDown
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.btnExit = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.CtlSystemTreeView1 = New ControllerEmulation.ctlSystemTreeView
        Me.CtlCommReportMonthView1 = New GenericCommManager.ctlCommReportMonthView
        Me.btnToday = New System.Windows.Forms.Button
        Me.Splitter6 = New System.Windows.Forms.Splitter
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.pnlMiddle.SuspendLayout()
        Me.pnlGraph.SuspendLayout()
        CType(Me.UltraChart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStats.SuspendLayout()
        Me.pnlUnits.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlGetFlowDetail.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.udDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlResolution.SuspendLayout()
        CType(Me.udPointInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(1000, 16)
        Me.pnlTop.TabIndex = 0
        '
        'pnlMiddle
        '
        Me.pnlMiddle.Controls.Add(Me.pnlGraph)
        Me.pnlMiddle.Controls.Add(Me.Splitter1)
        Me.pnlMiddle.Controls.Add(Me.pnlLeft)
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMiddle.Location = New System.Drawing.Point(0, 16)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlMiddle.Size = New System.Drawing.Size(1000, 565)
        Me.pnlMiddle.TabIndex = 3
        '
        'pnlGraph
        '
        Me.pnlGraph.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlGraph.Controls.Add(Me.UltraChart1)
        Me.pnlGraph.Controls.Add(Me.pnlStats)
        Me.pnlGraph.Controls.Add(Me.pnlBottom)
        Me.pnlGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGraph.Location = New System.Drawing.Point(195, 5)
        Me.pnlGraph.Name = "pnlGraph"
        Me.pnlGraph.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlGraph.Size = New System.Drawing.Size(800, 555)
        Me.pnlGraph.TabIndex = 3
        '
        'UltraChart1
        '
        Me.UltraChart1.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart
        Me.UltraChart1.Annotations.Visible = False
        Me.UltraChart1.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.UltraChart1.Axis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        PaintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        PaintElement1.Fill = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.UltraChart1.Axis.PE = PaintElement1
        Me.UltraChart1.Axis.X.Extent = 25
        Me.UltraChart1.Axis.X.Labels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraChart1.Axis.X.Labels.FontColor = System.Drawing.Color.Blue
        Me.UltraChart1.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.UltraChart1.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.X.Labels.Layout.Padding = 8
        Me.UltraChart1.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.FormatString = ""
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.X.LineEndCapStyle = Infragistics.UltraChart.Shared.Styles.LineCapStyle.Square
        Me.UltraChart1.Axis.X.LineThickness = 1
        Me.UltraChart1.Axis.X.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.X.MajorGridLines.Color = System.Drawing.Color.Black
        Me.UltraChart1.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.X.MajorGridLines.Thickness = 2
        Me.UltraChart1.Axis.X.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.X.Margin.Far.MarginType = Infragistics.UltraChart.Shared.Styles.LocationType.Percentage
        Me.UltraChart1.Axis.X.Margin.Far.Value = 15
        Me.UltraChart1.Axis.X.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid
        Me.UltraChart1.Axis.X.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.X.TickmarkIntervalType = Infragistics.UltraChart.Shared.Styles.AxisIntervalType.Hours
        Me.UltraChart1.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.UltraChart1.Axis.X.Visible = True
        Me.UltraChart1.Axis.X2.Extent = 0
        Me.UltraChart1.Axis.X2.Labels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray
        Me.UltraChart1.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.UltraChart1.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.UltraChart1.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.FormatString = ""
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.X2.Labels.Visible = False
        Me.UltraChart1.Axis.X2.LineThickness = 1
        Me.UltraChart1.Axis.X2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.X2.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.X2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.X2.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.UltraChart1.Axis.X2.Visible = False
        Me.UltraChart1.Axis.Y.Extent = 16
        Me.UltraChart1.Axis.Y.Labels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 9.0!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point)
        Me.UltraChart1.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.UltraChart1.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.UltraChart1.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.Y.Labels.Layout.Padding = 0
        Me.UltraChart1.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.FormatString = ""
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Y.LineEndCapStyle = Infragistics.UltraChart.Shared.Styles.LineCapStyle.Flat
        Me.UltraChart1.Axis.Y.LineThickness = 1
        Me.UltraChart1.Axis.Y.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Y.MajorGridLines.Color = System.Drawing.Color.DimGray
        Me.UltraChart1.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid
        Me.UltraChart1.Axis.Y.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.Y.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Y.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.Y.TickmarkInterval = 50
        Me.UltraChart1.Axis.Y.TickmarkPercentage = 50
        Me.UltraChart1.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.UltraChart1.Axis.Y.Visible = True
        Me.UltraChart1.Axis.Y2.Labels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray
        Me.UltraChart1.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.UltraChart1.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.FormatString = ""
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Y2.Labels.Visible = False
        Me.UltraChart1.Axis.Y2.LineThickness = 1
        Me.UltraChart1.Axis.Y2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Y2.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.Y2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Y2.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.Y2.TickmarkInterval = 50
        Me.UltraChart1.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.UltraChart1.Axis.Y2.Visible = False
        Me.UltraChart1.Axis.Z.Labels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray
        Me.UltraChart1.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Z.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.UltraChart1.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Z.Labels.SeriesLabels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.UltraChart1.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Z.Labels.Visible = False
        Me.UltraChart1.Axis.Z.LineThickness = 1
        Me.UltraChart1.Axis.Z.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Z.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.Z.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Z.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.UltraChart1.Axis.Z.Visible = False
        Me.UltraChart1.Axis.Z2.Labels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray
        Me.UltraChart1.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Z2.Labels.ItemFormatString = ""
        Me.UltraChart1.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Z2.Labels.SeriesLabels.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 7.0!)
        Me.UltraChart1.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.UltraChart1.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.UltraChart1.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Z2.Labels.Visible = False
        Me.UltraChart1.Axis.Z2.LineThickness = 1
        Me.UltraChart1.Axis.Z2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Z2.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.Z2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Z2.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.UltraChart1.Axis.Z2.Visible = False
        Me.UltraChart1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.UltraChart1.ColorModel.AlphaLevel = CType(150, Byte)
        Me.UltraChart1.ColorModel.ColorBegin = System.Drawing.Color.Blue
        Me.UltraChart1.ColorModel.ColorEnd = System.Drawing.Color.Red
        Me.UltraChart1.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear
        AxisItem1.DataType = Infragistics.UltraChart.Shared.Styles.AxisDataType.Numeric
        AxisItem1.Key = "axis1"
        AxisItem1.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        AxisItem1.Labels.ItemFormatString = ""
        AxisItem1.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        AxisItem1.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        AxisItem1.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        AxisItem1.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem1.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem1.MajorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem1.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        AxisItem1.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem1.MajorGridLines.Visible = True
        AxisItem1.MinorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem1.MinorGridLines.Color = System.Drawing.Color.LightGray
        AxisItem1.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem1.MinorGridLines.Visible = False
        AxisItem1.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.X_Axis
        AxisItem1.SetLabelAxisType = Infragistics.UltraChart.Core.Layers.SetLabelAxisType.ContinuousData
        AxisItem2.DataType = Infragistics.UltraChart.Shared.Styles.AxisDataType.Numeric
        AxisItem2.Key = "axis2"
        AxisItem2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        AxisItem2.Labels.ItemFormatString = ""
        AxisItem2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        AxisItem2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        AxisItem2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        AxisItem2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        AxisItem2.MajorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        AxisItem2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem2.MajorGridLines.Visible = True
        AxisItem2.MinorGridLines.AlphaLevel = CType(255, Byte)
        AxisItem2.MinorGridLines.Color = System.Drawing.Color.LightGray
        AxisItem2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        AxisItem2.MinorGridLines.Visible = False
        AxisItem2.OrientationType = Infragistics.UltraChart.Shared.Styles.AxisNumber.Y_Axis
        AxisItem2.SetLabelAxisType = Infragistics.UltraChart.Core.Layers.SetLabelAxisType.ContinuousData
        ChartArea1.Axes.Add(AxisItem1)
        ChartArea1.Axes.Add(AxisItem2)
        PaintElement2.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        ChartArea1.GridPE = PaintElement2
        ChartArea1.Key = "area1"
        ChartArea1.PE = PaintElement3
        Me.UltraChart1.CompositeChart.ChartAreas.Add(ChartArea1)
        Me.UltraChart1.Data.SwapRowsAndColumns = True
        Me.UltraChart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraChart1.EmptyChartText = I18n.GetString("FRMD_NODATAF_331")
        Me.UltraChart1.Legend.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraChart1.Legend.Location = Infragistics.UltraChart.Shared.Styles.LegendLocation.Bottom
        Me.UltraChart1.Legend.SpanPercentage = 10
        Me.UltraChart1.Legend.Visible = True
        Me.UltraChart1.Location = New System.Drawing.Point(5, 5)
        Me.UltraChart1.Name = "UltraChart1"
        Me.UltraChart1.Size = New System.Drawing.Size(786, 473)
        Me.UltraChart1.TabIndex = 13
        Me.UltraChart1.TitleLeft.Extent = 18
        Me.UltraChart1.TitleLeft.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_VERDANA_4"), 9.0!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraChart1.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.TitleLeft.Margins.Bottom = 3
        Me.UltraChart1.TitleLeft.Margins.Left = 3
        Me.UltraChart1.TitleLeft.Margins.Right = 3
        Me.UltraChart1.TitleLeft.Margins.Top = 3
        Me.UltraChart1.TitleLeft.Text = I18n.GetString("FRMD_FLOW_332")
        Me.UltraChart1.TitleLeft.Visible = True
        Me.UltraChart1.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray
        Me.UltraChart1.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray
        '
        'pnlStats
        '
        Me.pnlStats.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStats.Controls.Add(Me.pnlUnits)
        Me.pnlStats.Controls.Add(Me.Splitter5)
        Me.pnlStats.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlStats.Location = New System.Drawing.Point(5, 478)
        Me.pnlStats.Name = "pnlStats"
        Me.pnlStats.Size = New System.Drawing.Size(786, 32)
        Me.pnlStats.TabIndex = 11
        '
        'pnlUnits
        '
        Me.pnlUnits.Controls.Add(Me.lblUnitsVal)
        Me.pnlUnits.Controls.Add(Me.lblUnits)
        Me.pnlUnits.Controls.Add(Me.Label1)
        Me.pnlUnits.Controls.Add(Me.btnPickFlowColor)
        Me.pnlUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUnits.Location = New System.Drawing.Point(5, 0)
        Me.pnlUnits.Name = "pnlUnits"
        Me.pnlUnits.Size = New System.Drawing.Size(779, 30)
        Me.pnlUnits.TabIndex = 15
        '
        'lblUnitsVal
        '
        Me.lblUnitsVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnitsVal.Location = New System.Drawing.Point(64, 9)
        Me.lblUnitsVal.Name = "lblUnitsVal"
        Me.lblUnitsVal.Size = New System.Drawing.Size(384, 14)
        Me.lblUnitsVal.TabIndex = 3
        Me.lblUnitsVal.Text = I18n.GetString("FRMD_GPM_333")
        Me.lblUnitsVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnits
        '
        Me.lblUnits.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnits.Location = New System.Drawing.Point(11, 8)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(53, 16)
        Me.lblUnits.TabIndex = 0
        Me.lblUnits.Text = I18n.GetString("FRMD_UNITS_334")
        Me.lblUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(696, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = I18n.GetString("FRMD_COLOR_156")
        Me.Label1.Visible = False
        '
        'btnPickFlowColor
        '
        Me.btnPickFlowColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPickFlowColor.BackColor = System.Drawing.Color.Cyan
        Me.btnPickFlowColor.Location = New System.Drawing.Point(748, 4)
        Me.btnPickFlowColor.Name = "btnPickFlowColor"
        Me.btnPickFlowColor.Size = New System.Drawing.Size(24, 24)
        Me.btnPickFlowColor.TabIndex = 2
        Me.btnPickFlowColor.UseVisualStyleBackColor = False
        Me.btnPickFlowColor.Visible = False
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 0)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(5, 30)
        Me.Splitter5.TabIndex = 14
        Me.Splitter5.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.pnlGetFlowDetail)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(5, 510)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlBottom.Size = New System.Drawing.Size(786, 36)
        Me.pnlBottom.TabIndex = 10
        '
        'pnlGetFlowDetail
        '
        Me.pnlGetFlowDetail.Controls.Add(Me.Panel2)
        Me.pnlGetFlowDetail.Controls.Add(Me.Splitter4)
        Me.pnlGetFlowDetail.Controls.Add(Me.pnlResolution)
        Me.pnlGetFlowDetail.Controls.Add(Me.Splitter2)
        Me.pnlGetFlowDetail.Controls.Add(Me.btnExit)
        Me.pnlGetFlowDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGetFlowDetail.Location = New System.Drawing.Point(1, 1)
        Me.pnlGetFlowDetail.Name = "pnlGetFlowDetail"
        Me.pnlGetFlowDetail.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlGetFlowDetail.Size = New System.Drawing.Size(782, 32)
        Me.pnlGetFlowDetail.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkOverwrite)
        Me.Panel2.Controls.Add(Me.optDay)
        Me.Panel2.Controls.Add(Me.btnRetrieve)
        Me.Panel2.Controls.Add(Me.DateTimePicker1)
        Me.Panel2.Controls.Add(Me.udDays)
        Me.Panel2.Controls.Add(Me.opt31Days)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(136, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(576, 30)
        Me.Panel2.TabIndex = 14
        '
        'chkOverwrite
        '
        Me.chkOverwrite.Checked = True
        Me.chkOverwrite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOverwrite.Dock = System.Windows.Forms.DockStyle.Right
        Me.chkOverwrite.Location = New System.Drawing.Point(360, 0)
        Me.chkOverwrite.Name = "chkOverwrite"
        Me.chkOverwrite.Size = New System.Drawing.Size(144, 30)
        Me.chkOverwrite.TabIndex = 17
        Me.chkOverwrite.Text = I18n.GetString("FRMD_OVERWRI_335")
        Me.chkOverwrite.Visible = False
        '
        'optDay
        '
        Me.optDay.Checked = True
        Me.optDay.Location = New System.Drawing.Point(153, 8)
        Me.optDay.Name = "optDay"
        Me.optDay.Size = New System.Drawing.Size(78, 16)
        Me.optDay.TabIndex = 12
        Me.optDay.TabStop = True
        Me.optDay.Text = I18n.GetString("FRMD_SINGLED_336")
        '
        'btnRetrieve
        '
        Me.btnRetrieve.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRetrieve.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRetrieve.Location = New System.Drawing.Point(504, 0)
        Me.btnRetrieve.Name = "btnRetrieve"
        Me.btnRetrieve.Size = New System.Drawing.Size(72, 30)
        Me.btnRetrieve.TabIndex = 15
        Me.btnRetrieve.Text = I18n.GetString("FRMD_RETRIEV_159")
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker1.Location = New System.Drawing.Point(232, 5)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(85, 20)
        Me.DateTimePicker1.TabIndex = 14
        '
        'udDays
        '
        Me.udDays.Location = New System.Drawing.Point(84, 5)
        Me.udDays.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.udDays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udDays.Name = "udDays"
        Me.udDays.Size = New System.Drawing.Size(55, 20)
        Me.udDays.TabIndex = 13
        Me.udDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'opt31Days
        '
        Me.opt31Days.Location = New System.Drawing.Point(4, 7)
        Me.opt31Days.Name = "opt31Days"
        Me.opt31Days.Size = New System.Drawing.Size(104, 16)
        Me.opt31Days.TabIndex = 11
        Me.opt31Days.Text = I18n.GetString("FRMD_NUMDAYS_337")
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(131, 1)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(5, 30)
        Me.Splitter4.TabIndex = 13
        Me.Splitter4.TabStop = False
        '
        'pnlResolution
        '
        Me.pnlResolution.Controls.Add(Me.lblDetail)
        Me.pnlResolution.Controls.Add(Me.udPointInterval)
        Me.pnlResolution.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlResolution.Location = New System.Drawing.Point(1, 1)
        Me.pnlResolution.Name = "pnlResolution"
        Me.pnlResolution.Size = New System.Drawing.Size(130, 30)
        Me.pnlResolution.TabIndex = 12
        Me.pnlResolution.Visible = False
        '
        'lblDetail
        '
        Me.lblDetail.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDetail.Location = New System.Drawing.Point(8, 8)
        Me.lblDetail.Name = "lblDetail"
        Me.lblDetail.Size = New System.Drawing.Size(68, 16)
        Me.lblDetail.TabIndex = 15
        Me.lblDetail.Text = I18n.GetString("FRMD_MINUTEI_338")
        '
        'udPointInterval
        '
        Me.udPointInterval.Location = New System.Drawing.Point(82, 4)
        Me.udPointInterval.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.udPointInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udPointInterval.Name = "udPointInterval"
        Me.udPointInterval.Size = New System.Drawing.Size(48, 20)
        Me.udPointInterval.TabIndex = 14
        Me.udPointInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udPointInterval.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(712, 1)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 30)
        Me.Splitter2.TabIndex = 11
        Me.Splitter2.TabStop = False
        '
        'btnExit
        '
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExit.Location = New System.Drawing.Point(717, 1)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(64, 30)
        Me.btnExit.TabIndex = 7
        Me.btnExit.Text = I18n.GetString("FRMD_EXIT_160")
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(190, 5)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 555)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.CtlSystemTreeView1)
        Me.pnlLeft.Controls.Add(Me.CtlCommReportMonthView1)
        Me.pnlLeft.Controls.Add(Me.btnToday)
        Me.pnlLeft.Controls.Add(Me.Splitter6)
        Me.pnlLeft.Controls.Add(Me.Splitter3)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(5, 5)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlLeft.Size = New System.Drawing.Size(185, 555)
        Me.pnlLeft.TabIndex = 1
        '
        'CtlSystemTreeView1
        '
        Me.CtlSystemTreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlSystemTreeView1.HomeMode = True
        Me.CtlSystemTreeView1.IMMSSelected = Nothing
        Me.CtlSystemTreeView1.Location = New System.Drawing.Point(1, 6)
        Me.CtlSystemTreeView1.Name = "CtlSystemTreeView1"
        Me.CtlSystemTreeView1.RetrieveMode = False
        Me.CtlSystemTreeView1.SelectedController = Nothing
        Me.CtlSystemTreeView1.Size = New System.Drawing.Size(183, 339)
        Me.CtlSystemTreeView1.System_IMMS = Nothing
        Me.CtlSystemTreeView1.TabIndex = 22
        '
        'CtlCommReportMonthView1
        '
        Me.CtlCommReportMonthView1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlCommReportMonthView1.Location = New System.Drawing.Point(1, 345)
        Me.CtlCommReportMonthView1.Name = "CtlCommReportMonthView1"
        Me.CtlCommReportMonthView1.Size = New System.Drawing.Size(183, 181)
        Me.CtlCommReportMonthView1.TabIndex = 21
        '
        'btnToday
        '
        Me.btnToday.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnToday.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToday.Image = CType(resources.GetObject("btnToday.Image"), System.Drawing.Image)
        Me.btnToday.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnToday.Location = New System.Drawing.Point(1, 526)
        Me.btnToday.Name = "btnToday"
        Me.btnToday.Size = New System.Drawing.Size(183, 23)
        Me.btnToday.TabIndex = 20
        Me.btnToday.Text = I18n.GetString("CTLM_GOTOTOD_136")
        Me.btnToday.UseVisualStyleBackColor = True
        '
        'Splitter6
        '
        Me.Splitter6.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter6.Enabled = False
        Me.Splitter6.Location = New System.Drawing.Point(1, 549)
        Me.Splitter6.Name = "Splitter6"
        Me.Splitter6.Size = New System.Drawing.Size(183, 5)
        Me.Splitter6.TabIndex = 18
        Me.Splitter6.TabStop = False
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(1, 1)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(183, 5)
        Me.Splitter3.TabIndex = 15
        Me.Splitter3.TabStop = False
        '
        'frmDisplayedFlowPoints
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1000, 581)
        Me.Controls.Add(Me.pnlMiddle)
        Me.Controls.Add(Me.pnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(936, 608)
        Me.Name = "frmDisplayedFlowPoints"
        Me.Text = I18n.GetString("FRMD_ACCFLOW_161")
        Me.pnlMiddle.ResumeLayout(False)
        Me.pnlGraph.ResumeLayout(False)
        CType(Me.UltraChart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStats.ResumeLayout(False)
        Me.pnlUnits.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlGetFlowDetail.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.udDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlResolution.ResumeLayout(False)
        CType(Me.udPointInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLeft.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
