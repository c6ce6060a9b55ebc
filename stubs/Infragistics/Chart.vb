' Stands in for Infragistics.Win.UltraWinChart and Infragistics.UltraChart.* (Infragistics NetAdvantage WinForms, not
' to be had here). The chart engine is a renderer: this is a plain control that keeps its data source, labels and
' settings and draws the numeric columns of its data as simple lines.
Imports System.ComponentModel
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.UltraChart.Resources.Appearance

Namespace Infragistics.UltraChart.Shared.Styles
    Public Enum ChartType
        ColumnChart = 0
        LineChart = 2
        AreaChart = 3
        PointChart = 8
        ColumnChart3D = 11
        Composite = 100
    End Enum
    Public Enum AxisDataType
        [String] = 0
        Numeric = 1
        Time = 2
    End Enum
    Public Enum AxisIntervalType
        Milliseconds = 0
        Seconds = 1
        Minutes = 2
        Hours = 3
        Days = 4
        Weeks = 5
        Months = 6
        Years = 7
    End Enum
    Public Enum AxisLabelLayoutBehaviors
        None = 0
        Auto = 1
        UseCollection = 2
    End Enum
    Public Enum AxisNumber
        X_Axis = 0
        Y_Axis = 1
        Z_Axis = 2
        X2_Axis = 3
        Y2_Axis = 4
    End Enum
    Public Enum AxisRangeType
        Automatic = 0
        Custom = 1
    End Enum
    Public Enum AxisTickStyle
        Percentage = 0
        DataInterval = 1
        Smart = 2
    End Enum
    Public Enum AxisItemLabelFormat
        None = 0
        Custom = 1
        ItemLabel = 2
    End Enum
    Public Enum ColorModels
        LinearRange = 0
        CustomLinear = 1
        CustomRandom = 2
    End Enum
    Public Enum LegendLocation
        Left = 0
        Right = 1
        Top = 2
        Bottom = 3
    End Enum
    Public Enum LineCapStyle
        Flat = 0
        Square = 1
        Round = 2
        Triangle = 3
        NoAnchor = 4
        SquareAnchor = 5
        RoundAnchor = 6
        DiamondAnchor = 7
        ArrowAnchor = 8
    End Enum
    Public Enum LineDrawStyle
        [Default] = 0
        Solid = 1
        Dash = 2
        Dot = 3
        DashDot = 4
    End Enum
    Public Enum LocationType
        Percentage = 0
        Pixels = 1
        Value = 2
    End Enum
    Public Enum PaintElementType
        None = 0
        SolidFill = 1
        Gradient = 2
    End Enum
    Public Enum TextOrientation
        Horizontal = 0
        VerticalLeftFacing = 1
        VerticalRightFacing = 2
        Custom = 3
    End Enum
End Namespace

Namespace Infragistics.UltraChart.Core.Layers
    Public Enum SetLabelAxisType
        Automatic = 0
        ContinuousData = 1
        GroupBySeries = 2
        GroupByRow = 3
    End Enum
End Namespace

Namespace Infragistics.UltraChart.Shared.Events
    Public Class ChartDataInvalidEventArgs
        Inherits EventArgs
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        Public Property Text As String
        Public Property Message As String
        Public ReadOnly Property LabelStyle As New LabelStyle
    End Class
    Public Class LabelStyle
        Public Property Font As Font
        Public Property FontColor As Color = Color.Black
        Public Property HorizontalAlign As StringAlignment = StringAlignment.Center
        Public Property VerticalAlign As StringAlignment = StringAlignment.Center
        Public Property FontSizeBestFit As Boolean
    End Class
End Namespace

Namespace Infragistics.UltraChart.Resources.Appearance

    Public Class PaintElement
        Public Property ElementType As PaintElementType
        Public Property Fill As Color
    End Class
    Public Class GradientEffect
    End Class
    Public Class GridLinesAppearance
        Public Property AlphaLevel As Byte
        Public Property Color As Color = Color.LightGray
        Public Property DrawStyle As LineDrawStyle
        Public Property Thickness As Integer = 1
        Public Property Visible As Boolean
    End Class
    Public Class LabelLayoutAppearance
        Public Property Behavior As AxisLabelLayoutBehaviors
        Public Property Padding As Integer
    End Class
    Public Class AxisSeriesLabelAppearance
        Public Property Font As Font
        Public Property FontColor As Color
        Public Property FormatString As String
        Public Property HorizontalAlign As StringAlignment
        Public Property VerticalAlign As StringAlignment
        Public Property Orientation As TextOrientation
        Public Property Visible As Boolean = True
        Public ReadOnly Property Layout As New LabelLayoutAppearance
    End Class
    Public Class AxisLabelAppearance
        Inherits AxisSeriesLabelAppearance
        Public Property ItemFormat As AxisItemLabelFormat
        Public Property ItemFormatString As String
        Public ReadOnly Property SeriesLabels As New AxisSeriesLabelAppearance
    End Class
    Public Class AxisMargin
        Public Property MarginType As LocationType
        Public Property Value As Double
    End Class
    Public Class AxisMargins
        Public ReadOnly Property Near As New AxisMargin
        Public ReadOnly Property Far As New AxisMargin
    End Class
    ''' <summary>Settings of one axis.</summary>
    Public Class AxisAppearance
        Public Property Extent As Integer
        Public ReadOnly Property Labels As New AxisLabelAppearance
        Public Property LineEndCapStyle As LineCapStyle
        Public Property LineThickness As Integer = 1
        Public ReadOnly Property MajorGridLines As New GridLinesAppearance
        Public ReadOnly Property MinorGridLines As New GridLinesAppearance
        Public ReadOnly Property Margin As New AxisMargins
        Public Property RangeType As AxisRangeType
        Public Property RangeMin As Double
        Public Property RangeMax As Double
        Public Property TickmarkIntervalType As AxisIntervalType
        Public Property TickmarkStyle As AxisTickStyle
        Public Property TickmarkInterval As Double
        Public Property TickmarkPercentage As Double
        Public Property Visible As Boolean = True
    End Class
    ''' <summary>An axis of a composite chart area.</summary>
    Public Class AxisItem
        Inherits AxisAppearance
        Public Property Key As String
        Public Property DataType As AxisDataType
        Public Property OrientationType As AxisNumber
        Public Property SetLabelAxisType As Infragistics.UltraChart.Core.Layers.SetLabelAxisType
    End Class
    Public Class ChartArea
        Public Property Key As String
        Public Property PE As New PaintElement
        Public Property GridPE As New PaintElement
        Public ReadOnly Property Axes As New List(Of AxisItem)
    End Class
    Public Class LineChartAppearance
        Public Property TreatDateTimeAsString As Boolean = True
        Public Property DrawStyle As LineDrawStyle
        Public Property EndStyle As LineCapStyle
        Public Property Thickness As Integer = 2
    End Class
    Public Class AreaChartAppearance
        Public Property TreatDateTimeAsString As Boolean = True
    End Class
    Public Class ColumnChartAppearance
        Public Property ColumnSpacing As Integer
        Public Property SeriesSpacing As Integer
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinChart

    Public Class AxisAppearances
        Public Property BackColor As Color
        Public Property PE As New PaintElement
        Public ReadOnly Property X As New AxisAppearance
        Public ReadOnly Property X2 As New AxisAppearance
        Public ReadOnly Property Y As New AxisAppearance
        Public ReadOnly Property Y2 As New AxisAppearance
        Public ReadOnly Property Z As New AxisAppearance
        Public ReadOnly Property Z2 As New AxisAppearance
    End Class
    Public Class Margins
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
    End Class
    Public Class TitleAppearance
        Public Property Text As String = ""
        Public Property Font As Font
        Public Property FontColor As Color = Color.Black
        Public Property HorizontalAlign As StringAlignment
        Public Property VerticalAlign As StringAlignment
        Public Property Extent As Integer
        Public Property Visible As Boolean = True
        Public ReadOnly Property Margins As New Margins
    End Class
    Public Class LegendAppearance
        Public Property Font As Font
        Public Property Location As LegendLocation
        Public Property SpanPercentage As Integer
        Public Property Visible As Boolean
    End Class
    Public Class TooltipsAppearance
        Public Property Font As Font
        Public Property HighlightFillColor As Color
        Public Property HighlightOutlineColor As Color
        Public Property PE As New PaintElement
    End Class
    Public Class ColorModelAppearance
        Public Property AlphaLevel As Byte
        Public Property ColorBegin As Color
        Public Property ColorEnd As Color
        Public Property ModelStyle As ColorModels
    End Class
    Public Class AnnotationsAppearance
        Public Property Visible As Boolean
    End Class
    Public Class ColumnChart3DAppearance
        Public Property ColumnSpacing As Integer
    End Class
    Public Class Transform3DAppearance
        Public Property XRotation As Single
        Public Property YRotation As Single
    End Class
    Public Class CompositeChartAppearance
        Public ReadOnly Property ChartAreas As New List(Of ChartArea)
    End Class
    Public Class EffectsAppearance
        Public ReadOnly Property Effects As New List(Of Object)
    End Class

    ''' <summary>Which columns and labels of the data source the chart takes.</summary>
    Public Class ChartDataAppearance
        Friend ReadOnly Excluded As New HashSet(Of Integer)
        Friend RowLabels As String()
        Friend ColumnLabels As String()
        ''' <summary>
        ''' SwapRowsAndColumns is only stored and never read in this stub, so series always come
        ''' from columns, unlike the real chart, which turns rows into series when it is set.
        ''' </summary>
        Public Property SwapRowsAndColumns As Boolean
        Public Property RowLabelsColumn As Integer = -1
        Public Property UseRowLabelsColumn As Boolean
        Public Property ZeroAligned As Boolean
        Public Sub IncludeColumn(index As Integer, include As Boolean)
            If include Then Excluded.Remove(index) Else Excluded.Add(index)
        End Sub
        Public Sub SetRowLabels(labels As String())
            RowLabels = labels
        End Sub
        Public Sub SetColumnLabels(labels As String())
            ColumnLabels = labels
        End Sub
    End Class

    ''' <summary>The chart: keeps its data and settings; draws each numeric column of its data as a line.</summary>
    Public Class UltraChart
        Inherits UserControl
        Implements ISupportInitialize
        Private _dataSource As Object
        Public Event InvalidDataReceived As EventHandler(Of Infragistics.UltraChart.Shared.Events.ChartDataInvalidEventArgs)
        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Property ChartType As ChartType
        Public Property EmptyChartText As String = ""
        Public ReadOnly Property Annotations As New AnnotationsAppearance
        Public Property AreaChart As New AreaChartAppearance
        Public Property LineChart As New LineChartAppearance
        Public Property ColumnChart As New ColumnChartAppearance
        Public ReadOnly Property ColumnChart3D As New ColumnChart3DAppearance
        Public ReadOnly Property Axis As New AxisAppearances
        Public ReadOnly Property ColorModel As New ColorModelAppearance
        Public ReadOnly Property CompositeChart As New CompositeChartAppearance
        Public ReadOnly Property Data As New ChartDataAppearance
        Public ReadOnly Property Effects As New EffectsAppearance
        Public ReadOnly Property Legend As New LegendAppearance
        ''' <summary>
        ''' Titles, legend, tooltips, annotations, 3D, composite and colour model settings are kept
        ''' but never drawn in this stub, whereas the real control draws the titles and legend it is
        ''' given.
        ''' </summary>
        Public ReadOnly Property TitleTop As New TitleAppearance
        Public ReadOnly Property TitleLeft As New TitleAppearance
        Public ReadOnly Property TitleBottom As New TitleAppearance
        Public ReadOnly Property Tooltips As New TooltipsAppearance
        Public ReadOnly Property Transform3D As New Transform3DAppearance
        Public ReadOnly Property LabelHash As New Hashtable
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Invalidate()
            End Set
        End Property
        Public Sub DataBind()
            Invalidate()
        End Sub
        Public Sub ResetData()
            Data.Excluded.Clear()
            Data.RowLabels = Nothing
            Data.ColumnLabels = Nothing
            Invalidate()
        End Sub
        Public Sub ResetDataSource()
            _dataSource = Nothing
            Invalidate()
        End Sub

        ''' <summary>The numeric columns (series) of the data, each a list of values.</summary>
        Private Function Series() As List(Of Double())
            Dim result As New List(Of Double())
            Dim dt As DataTable = TryCast(_dataSource, DataTable)
            If dt Is Nothing AndAlso TypeOf _dataSource Is DataView Then dt = DirectCast(_dataSource, DataView).ToTable()
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return result
            For c As Integer = 0 To dt.Columns.Count - 1
                If Data.Excluded.Contains(c) OrElse c = Data.RowLabelsColumn Then Continue For
                Dim vals(dt.Rows.Count - 1) As Double
                Dim numeric As Boolean = True
                For r As Integer = 0 To dt.Rows.Count - 1
                    Dim v As Object = dt.Rows(r)(c)
                    If v Is DBNull.Value Then Continue For
                    If Not Double.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, vals(r)) Then numeric = False : Exit For
                Next
                If numeric Then result.Add(vals)
            Next
            Return result
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Draw(e.Graphics, Width, Height)
        End Sub

        ''' <summary>Draws the chart at the given size onto other graphics (a report's canvas).</summary>
        Public Sub RenderPdfFriendlyGraphics(g As Graphics, width As Integer, height As Integer)
            g.FillRectangle(New SolidBrush(BackColor), 0, 0, width, height)
            Draw(g, width, height)
        End Sub

        Private Sub Draw(g As Graphics, Width As Integer, Height As Integer)
            Dim ClientRectangle As New Rectangle(0, 0, Width, Height)
            Dim e As New PaintEventArgs(g, ClientRectangle)
            Dim s As List(Of Double()) = Series()
            If s.Count = 0 Then
                Dim text As String = EmptyChartText
                Dim f As Font = Font
                Dim c As Color = ForeColor
                If _dataSource IsNot Nothing Then
                    ' Data that holds no numeric series is invalid data: the host may give the text shown.
                    Dim a As New Infragistics.UltraChart.Shared.Events.ChartDataInvalidEventArgs(text)
                    RaiseEvent InvalidDataReceived(Me, a)
                    text = a.Text
                    If a.LabelStyle.Font IsNot Nothing Then f = a.LabelStyle.Font
                    c = a.LabelStyle.FontColor
                End If
                TextRenderer.DrawText(e.Graphics, text, f, ClientRectangle, c, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
                Return
            End If
            ' Only the Y range (custom or automatic) shapes the plot here: the other axis
            ' settings, the row and column labels and the grid lines are ignored, and just the
            ' minimum and maximum are written beside the plot area.
            Dim area As New Rectangle(40, 10, Width - 50, Height - 40)
            If area.Width < 10 OrElse area.Height < 10 Then Return
            Dim min As Double = If(Axis.Y.RangeType = AxisRangeType.Custom, Axis.Y.RangeMin, Math.Min(0, s.Min(Function(a) a.Min())))
            Dim max As Double = If(Axis.Y.RangeType = AxisRangeType.Custom, Axis.Y.RangeMax, s.Max(Function(a) a.Max()))
            If max <= min Then max = min + 1
            e.Graphics.DrawRectangle(Pens.Gray, area)
            TextRenderer.DrawText(e.Graphics, max.ToString("0.##"), Font, New Point(2, area.Top), ForeColor)
            TextRenderer.DrawText(e.Graphics, min.ToString("0.##"), Font, New Point(2, area.Bottom - Font.Height), ForeColor)
            Dim colors As Color() = {Color.RoyalBlue, Color.Firebrick, Color.ForestGreen, Color.DarkOrange, Color.Purple}
            For i As Integer = 0 To s.Count - 1
                Dim vals As Double() = s(i)
                Dim pts As New List(Of PointF)
                For j As Integer = 0 To vals.Length - 1
                    Dim x As Single = area.Left + CSng(If(vals.Length = 1, area.Width / 2, j * area.Width / (vals.Length - 1)))
                    Dim y As Single = area.Bottom - CSng((vals(j) - min) / (max - min) * area.Height)
                    pts.Add(New PointF(x, y))
                Next
                Using p As New Pen(colors(i Mod colors.Length), 2)
                    ' Every chart type other than PointChart is drawn as lines in this stub,
                    ' unlike the real control, which draws columns for ColumnChart and areas for
                    ' AreaChart.
                    If ChartType = ChartType.PointChart OrElse pts.Count = 1 Then
                        For Each pt As PointF In pts
                            e.Graphics.FillEllipse(p.Brush, pt.X - 2, pt.Y - 2, 4, 4)
                        Next
                    Else
                        e.Graphics.DrawLines(p, pts.ToArray())
                    End If
                End Using
            Next
        End Sub
    End Class
End Namespace
