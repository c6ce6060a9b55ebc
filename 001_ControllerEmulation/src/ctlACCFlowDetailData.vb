' Draws a flow-versus-time chart for one set of controller flow samples: a filled area under a
' dark blue line, black axes, flow labels on the left and time-of-day labels along the bottom.
' InitWithDetailData does all the data work. It converts each sample to the chosen unit, finds the
' average and extremes, and scales samples to the control's size. It then stores the graphics and
' axes in shared fields and raises PublishResults. OnPaint only replays those stored objects, and
' until data is loaded it just clears the background; a resize reloads the same data so the
' scaling follows the new size.
Option Explicit On 
Imports System.Drawing.Drawing2D
Imports SharedLib
Public Class ctlACCFlowDetailData

    'Coord system 
    '0,0
    'ht,wdth

    'Data Params
    Private m_DB As EmuGraphicObjectsDB = New EmuGraphicObjectsDB
    ''' <summary>
    ''' Counter behind GetNextGraphObectKey; it is never reset, so keys stay unique across reloads.
    ''' </summary>
    Private m_GraphIterator As Long
    ''' <summary>
    ''' Objects painted in order by OnPaint: index 0 is the filled area and index 1 the line drawn
    ''' over it, an order GraphFillColor relies on.
    ''' </summary>
    Private m_ListOfGraphObjects As ArrayList = New ArrayList
    ''' <summary>
    ''' Cyan with alpha 185 of 255, so the fill is partly see-through over the white background.
    ''' </summary>
    Private m_FillColor As Color = Color.FromArgb(185, Color.Cyan)
    Private m_DataPoly, m_StdevPoly, m_Outline As BrivanixPolylineGraphic
    ''' <summary>
    ''' Kept so a resize can reload with the same sampling step; it is stored before
    ''' InitWithDetailData clamps it.
    ''' </summary>
    Private m_RES As Integer = 5 'Minutes Between datapoints
    Private m_XAxis, m_YAxis As BrivanixPolylineGraphic
    Private m_Initialized As Boolean
    ''' <summary>
    ''' Last loaded sample set; Nothing means there is no data and turns off the reload on resize.
    ''' </summary>
    Private m_DetailData As ACCFlowDataPoints
    ''' <summary>
    ''' Pixels per sample index along x, set to the control width divided by the sample count minus
    ''' one.
    ''' </summary>
    Private m_ScalingFactorX As Single = 1
    ''' <summary>
    ''' Pixels per flow unit along y, set to the control height divided by the largest converted
    ''' flow so the peak reaches the top edge.
    ''' </summary>
    Private m_ScalingFactorY As Single = 1
    ''' <summary>
    ''' m_Range is the x span in sample indexes; m_Max and m_Min hold the converted flow extremes,
    ''' and m_Max also sets the y-axis label steps.
    ''' </summary>
    Private m_Range, m_Max, m_Min As Single

    Private Const GRAPH_STEPS As Single = 2.0 '2%

    ''' <summary>
    ''' Raised at the end of each load that has data, with the average, maximum and minimum already
    ''' in the selected unit.
    ''' </summary>
    Public Event PublishResults(ByVal sender As Object, ByVal avg As Single, ByVal max As Single, ByVal min As Single)

    'Defaults
    Private g_Err As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlACCFlowDetailData")
    ''' <summary>
    ''' Unit the raw flows are converted to; it is only read during a load, so a change shows after
    ''' the next load or resize.
    ''' </summary>
    Private m_FlowUnit As FlowUnit_e = FlowUnit_e.Gallons

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        EnableDoubleBuffering()


    End Sub

    Public Property FlowUnits() As FlowUnit_e
        Get
            Return m_FlowUnit
        End Get
        Set(ByVal Value As FlowUnit_e)
            m_FlowUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Called from the constructor; OnPaint clears and redraws the whole chart on every Refresh,
    ''' and painting to a back buffer keeps that from flickering.
    ''' </summary>
    Public Sub EnableDoubleBuffering()
        ' Activates double buffering. Assigning True to the AllPaintingInWmPaint, UserPaint 
        ' and DoubleBuffer styles is equivalent to calling the DoubleBuffered property with a 
        ' value of True.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
        Me.UpdateStyles()
    End Sub

    ''' <summary>
    ''' Pre-increments, so the first key handed out is 1.
    ''' </summary>
    Private Function GetNextGraphObectKey() As Long
        m_GraphIterator = m_GraphIterator + 1
        Return m_GraphIterator
    End Function

    Public Property GraphFillColor() As Color
        Get
            Return m_FillColor
        End Get
        Set(ByVal Value As Color)
            m_FillColor = Value
            ' Recolors the live fill only once both graphics exist; item 0 is the filled area, so
            ' the line keeps its color. Before a load only the field changes, and the next load
            ' picks it up.
            Try
                If Not m_ListOfGraphObjects Is Nothing AndAlso _
                   m_ListOfGraphObjects.Count >= 2 Then
                    Dim obj As BrivanixGraphicObject
                    obj = CType(m_ListOfGraphObjects.Item(0), BrivanixGraphicObject)
                    obj.GraphicProperties.FillColor = Value
                    Me.Refresh()
                End If
            Catch ex As Exception
                g_Err.HandleException(ex, False)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Loads a sample set and rebuilds every graphic from it. RES is the sampling step for the
    ''' drawn line: only every RES-th sample becomes a vertex, while the average and extremes use
    ''' all samples. Passing Nothing shows the no-data overlay and clears the graphics. Exceptions
    ''' are caught and passed to g_Err rather than thrown to the caller.
    ''' </summary>
    Public Sub InitWithDetailData(ByVal dfd As ACCFlowDataPoints, Optional ByVal RES As Integer = 5)
        Try


            'Gather controller detail data, and turn it into a list of points we can use to draw graphic objects with. 
            '----------------------------------------------------------------------------------------------------------

            'Find max min, sum etc
            Dim avg As Single
            Dim bounds As RectangleF


            Dim n, oleft As Single


            m_ListOfGraphObjects.Clear()
            m_RES = RES

            m_YAxis = Nothing
            m_Range = 0
            m_Max = 0
            Me.BackColor = Color.White

            'Refit to window  ----------------------------------------------------------------------
            bounds = New RectangleF(0, 0, CType(Me.Width, Single), CType(Me.Height, Single))

            If dfd Is Nothing Then
                Me.CtlNoData1.Visible = True
                m_StdevPoly = Nothing
                m_DataPoly = Nothing
                m_DetailData = Nothing
                m_ListOfGraphObjects.Clear()
                Me.Refresh()
                Return
            Else
                Me.CtlNoData1.Visible = False
                m_Initialized = True
                m_DetailData = dfd

            End If

            ' Keeps the step between 1 and 60, so 90 becomes 60; a step of 0 would make the Mod
            ' test below divide by zero.
            If RES = 0 Then RES = 1
            If RES > 60 Then RES = 60

            'Assign Data Polyline
            '----------------------------------
            Dim dp As New BrivanixPolylineGraphic
            dp.GraphicProperties = New EmuGraphicStyle
            dp.GraphicProperties.Fill = False
            dp.GraphicProperties.FillColor = Me.m_FillColor
            dp.GraphicProperties.LineColor = Color.DarkBlue
            dp.GraphicProperties.LineWidth = 1.5F

            'Calculate Max
            '-------------------------------------------------------------------------------------
            Dim datapointList As ArrayList = New ArrayList
            ' Example: 289 samples give a range of 288, so on a 576-pixel-wide control each sample
            ' index is 2 pixels apart.
            m_Range = dfd.Count - 1
            ' High starting value so the first converted flow below it becomes the minimum.
            m_Min = 10000

            Dim p_flow As Single
            Dim ScaleFactor As Single
            ScaleFactor = 1
            Dim graphpoint As PointF
            For I As Integer = 0 To dfd.Count - 1
                Dim p As SharedLib.FlowPoint
                p = CType(dfd.Item(I), SharedLib.FlowPoint)
                p_flow = p.Flow 'Always unitless
                ' Gallons leaves ScaleFactor at 1; Liters multiplies by 3.785, so a raw 10 becomes
                ' 37.85.
                Select Case FlowUnits
                    Case ControllerEmulation.FlowUnit_e.Gallons
                    Case ControllerEmulation.FlowUnit_e.Liters
                        ScaleFactor = 3.785
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        ScaleFactor = 0.2271247
                End Select
                p_flow = p_flow * ScaleFactor

                graphpoint = New PointF(CType(I, Single), p_flow)
                ' n sums the converted flows for the average taken after the loop.
                n += graphpoint.Y
                datapointList.Add(p_flow)
                If p_flow > m_Max Then m_Max = p_flow
                If p_flow < m_Min Then m_Min = p_flow
            Next

            ' An all-zero series would leave m_Max at 0 and make the y scale a division by zero; 1
            ' keeps the height finite.
            If m_Max = 0 Then m_Max = 1
            If m_Max = 0 Then m_Max = 1
            'The x axis spans the range of the data points
            If m_Range = 0 Then m_Range = 1
            m_ScalingFactorX = bounds.Width / m_Range
            m_ScalingFactorY = bounds.Height / m_Max

            'Average
            avg = n / dfd.Count


            'Create the Polyline and draw that 
            '-----------------------------------------------------
            Dim testpoint As PointF
            ' One-element array because Matrix.TransformPoints works on arrays; each point is
            ' passed through it on its own.
            Dim thisPF(0) As PointF
            Dim gp As PointList
            Dim x As Integer
            Dim tcollection As Drawing2D.Matrix
            gp = New PointList
            testpoint = New PointF(0.0, 0.0)
            thisPF(0) = testpoint
            ' Flips y so flow grows upward: a point (x, y) maps to (x, Height - y). With Height
            ' 200, a scaled flow of 50 lands at screen y 150, and y 0 lands on the bottom edge.
            tcollection = New System.Drawing.Drawing2D.Matrix(1, 0, 0, -1, 0, CType(Me.Height, Single))
            tcollection.TransformPoints(thisPF)
            testpoint = thisPF(0)
            ' The fill outline starts at the bottom-left corner before the first data vertex.
            gp.Add(testpoint)
            Dim scaleY As Single
            scaleY = m_ScalingFactorY
            For x = 0 To dfd.Count - 1
                Select Case FlowUnits
                    Case ControllerEmulation.FlowUnit_e.Gallons
                    Case ControllerEmulation.FlowUnit_e.Liters
                        ScaleFactor = 3.785
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        ScaleFactor = 0.2271247
                End Select
                ' Example: with RES 5 and 12 samples, x = 0, 5 and 10 become vertices at 0, 5 and
                ' 10 times the x scale.
                If (x Mod RES) = 0 Then 'Take every RES-th point
                    Dim p As SharedLib.FlowPoint

                    p = CType(dfd.Item(x), SharedLib.FlowPoint)
                    p_flow = p.Flow * ScaleFactor
                    testpoint = New PointF(x * m_ScalingFactorX, p_flow * scaleY)
                    thisPF(0) = testpoint
                    tcollection.TransformPoints(thisPF)
                    testpoint = thisPF(0)


                    ' The same screen point goes to both the line and the fill outline, so the top
                    ' edge of the fill follows the line.
                    dp.AddPt(testpoint)
                    gp.Add(testpoint)
                    ' Remembers the last vertex x, truncated to a whole pixel, for dropping the
                    ' fill back down to the axis.
                    oleft = CType(testpoint.X, Integer)
                End If
            Next
            'Add new closepoints to get back to the axis 

            'Close point 1
            testpoint = New PointF(oleft, 0.0)
            thisPF(0) = testpoint
            tcollection.TransformPoints(thisPF)
            testpoint = thisPF(0)
            gp.Add(testpoint)

            'Close point 2
            testpoint = New PointF(0.0, 0.0)
            thisPF(0) = testpoint
            tcollection.TransformPoints(thisPF)
            testpoint = thisPF(0)
            gp.Add(testpoint)
            tcollection.Dispose()

            'Shading
            m_DataPoly = New BrivanixPolylineGraphic
            m_DataPoly.GraphicProperties = New EmuGraphicStyle
            m_DataPoly.GraphicProperties.Fill = True
            m_DataPoly.GraphicProperties.FillColor = Me.m_FillColor
            m_DataPoly.GraphicProperties.LineWidth = 0.0 'Hide the line around the edge
            m_DataPoly.DrawDataPoints = True

            m_DataPoly.Points = gp

            m_DataPoly.UpdateGPath()

            ' Keys are the counter in hexadecimal, for example 1A for the 26th object.
            m_DataPoly.Key = Hex(GetNextGraphObectKey)

            dp.UpdateGPath()
            dp.Key = Hex(GetNextGraphObectKey)
            ' The line goes into m_StdevPoly; it is drawn without fill.
            m_StdevPoly = dp

            ' The fill goes in first so the line is painted on top of it.
            m_ListOfGraphObjects.Add(m_DataPoly)
            m_ListOfGraphObjects.Add(m_StdevPoly)
            ' The axes are placed around the drawn extent of the fill, not the control rectangle,
            ' so they hug the data.
            bounds = m_DataPoly.GPath.GetBounds

            'Axes (m_XAxis is the bottom of the chart)
            '-----------------------------------------------------
            AddYAxis(bounds)
            AddXAxis(bounds)


            Me.CtlNoData1.Visible = False

            RaiseEvent PublishResults(Me, avg, m_Max, m_Min)

            Me.Refresh()
        Catch ex As Exception
            g_Err.HandleException(ex, False)
        End Try
    End Sub

    Private Sub AddXAxis(ByVal BBox As RectangleF)
        Try

            m_XAxis = New BrivanixPolylineGraphic
            m_XAxis.GraphicProperties = New EmuGraphicStyle
            m_XAxis.GraphicProperties.Fill = False
            m_XAxis.GraphicProperties.FillColor = Me.m_FillColor
            m_XAxis.GraphicProperties.LineColor = Color.Black
            m_XAxis.GraphicProperties.LineWidth = 2.0


            Dim p1, p2 As PointF
            p1 = New PointF(BBox.Left, BBox.Bottom + 2)
            p2 = New PointF(BBox.Right, BBox.Bottom + 2)

            m_XAxis.Points.Add(p1)
            m_XAxis.Points.Add(p2)
            m_XAxis.UpdateGPath()
        Catch ex As Exception
            g_Err.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a vertical line on the box's left edge, inset 2 pixels at the top and bottom; like
    ''' the x axis it lives only in a field and feeds the y labels in OnPaint.
    ''' </summary>
    Private Sub AddYAxis(ByVal BBox As RectangleF)
        Try

            m_YAxis = New BrivanixPolylineGraphic
            m_YAxis.GraphicProperties = New EmuGraphicStyle
            m_YAxis.GraphicProperties.Fill = False
            m_YAxis.GraphicProperties.FillColor = Me.m_FillColor
            m_YAxis.GraphicProperties.LineColor = Color.Black
            m_YAxis.GraphicProperties.LineWidth = 2.0


            Dim p1, p2 As PointF
            p1 = New PointF(BBox.Left, BBox.Top + 2)
            p2 = New PointF(BBox.Left, BBox.Bottom - 2)

            m_YAxis.Points.Add(p1)
            m_YAxis.Points.Add(p2)
            m_YAxis.UpdateGPath()
        Catch ex As Exception
            g_Err.HandleException(ex, False)
        End Try
    End Sub

    Public Property DB() As EmuGraphicObjectsDB
        Get
            Return m_DB
        End Get
        Set(ByVal Value As EmuGraphicObjectsDB)
            m_DB = Value
        End Set
    End Property

    ''' <summary>
    ''' Replays the graphics built by the last load. The saved state is restored at the end so the
    ''' scale and offset set here do not carry into later drawing on the same Graphics.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim curState As System.Drawing.Drawing2D.GraphicsState

            curState = e.Graphics.Save

            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

            If Not m_ListOfGraphObjects Is Nothing Then
                If m_ListOfGraphObjects.Count <> 0 Then
                    e.Graphics.Clear(Me.BackColor)
                    Dim bounds As RectangleF
                    ' Reads m_DataPoly directly, so it depends on a load having built it whenever
                    ' the list is non-empty.
                    bounds = m_DataPoly.GPath.GetBounds
                    ' Shrinks the chart to 80%. Because the translate is prepended, the chart is
                    ' also shifted by 12% of the data width and 5% of its height before scaling,
                    ' which leaves room for labels on the left and below.
                    e.Graphics.ScaleTransform(0.8, 0.8)
                    e.Graphics.TranslateTransform(bounds.Width * 0.12, bounds.Height * 0.05)
                    Dim ys As BrivanixPolylineGraphic = m_YAxis
                    Dim xs As BrivanixPolylineGraphic = m_XAxis

                    For Each obj As BrivanixGraphicObject In m_ListOfGraphObjects
                        obj.Draw(e.Graphics, 1, 1)
                    Next
                    ' The label passes receive the data width and height as grid line lengths, so
                    ' y grid lines span the chart and x ticks rise its full height.
                    AddYAxisGraphics(e.Graphics, ys, 1, bounds.Width)
                    AddXAxisGraphics(e.Graphics, xs, 1, bounds.Height)
                    If Not Me.m_Outline Is Nothing Then
                        Me.m_Outline.Draw(e.Graphics, 1, 1)
                    End If
                Else
                    e.Graphics.Clear(Me.BackColor)
                End If
            Else
                e.Graphics.Clear(Me.BackColor)
            End If

            e.Graphics.Restore(curState)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws nine time labels evenly along the x axis, each boxed in white with a black border and
    ''' with a faint vertical grid line rising from its box.
    ''' </summary>
    Private Sub AddXAxisGraphics(ByVal g As Graphics, ByVal pl As BrivanixPolylineGraphic, ByVal ss As Single, ByVal cellsize As Single)
        Try

            If Not pl Is Nothing Then

                Dim bounds As RectangleF
                bounds = pl.GPath.GetBounds
                Dim xfnt2 As SolidBrush
                xfnt2 = New SolidBrush(Color.Black)
                Dim tsize As SizeF
                Dim txtRect As RectangleF
                Dim index As Integer
                Dim WBrush As SolidBrush = New SolidBrush(Color.White)
                Dim fnt As Font
                Dim segs As Single
                Dim pn As Pen = New Pen(Color.FromArgb(150, Color.Gray), 0.15)
                Dim pn2 As Pen = New Pen(Color.Black, 0.5)

                Dim m As Single
                segs = 3

                fnt = New Font(Me.Font.FontFamily, 12, FontStyle.Regular, GraphicsUnit.Pixel)
                ' Eight gaps for nine labels, so a 400-wide axis puts a label every 50 units.
                m = bounds.Width / 8 'To get 8 segments

                For index = 0 To 8 'Go from 0 (left to right) to 8

                    Dim nv As Integer
                    ' Each step is 3 hours, so the labels read hours 0, 3, 6 up to 21.
                    nv = CType(index * segs, Integer)
                    Dim msg As String = CType(nv, String)

                    'Put last digit as 00
                    '--------------------------
                    Dim dtf As DateTime
                    ' Hour 24 is out of range for DateTime, so the last label uses midnight
                    ' instead; only the hour is shown, and today's date only fills the required
                    ' fields.
                    If index < 8 Then
                        dtf = New DateTime(Now.Year, Now.Month, Now.Day, nv, 0, 0)
                    Else
                        dtf = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)
                    End If
                    msg = dtf.ToShortTimeString

                    tsize = g.MeasureString(msg, fnt)
                    txtRect = New RectangleF(index * m, bounds.Bottom + 1, tsize.Width + 0.5, tsize.Height)
                    g.FillRectangle(WBrush, txtRect)
                    g.DrawRectangle(pn2, txtRect.X, txtRect.Y, txtRect.Width, txtRect.Height)
                    Dim p1, p2 As PointF
                    p1 = New PointF(txtRect.X, txtRect.Y) 'DP Bottom
                    ' cellsize is the data height, so the line reaches the top of the chart.
                    p2 = New PointF(txtRect.X, txtRect.Y - cellsize) 'above xaxis
                    g.DrawLine(pn, p1, p2)
                    Dim strft As StringFormat = New StringFormat
                    strft.Alignment = StringAlignment.Center
                    g.DrawString(msg, fnt, xfnt2, txtRect)
                    strft.Dispose()
                Next
                fnt.Dispose()
                WBrush.Dispose()
                pn2.Dispose()
                pn.Dispose()
                xfnt2.Dispose()

            End If
        Catch ex As Exception
            g_Err.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Draws six flow labels up the left side of the y axis, from 0 to m_Max in fifths, each with a
    ''' faint horizontal grid line running across the chart from its bottom-right corner.
    ''' </summary>
    Private Sub AddYAxisGraphics(ByVal g As Graphics, ByVal pl As BrivanixPolylineGraphic, ByVal ss As Single, ByVal cellsize As Single)
        Try

            Dim pnss As Pen
            pnss = New Pen(Color.Black, 0.5)

            Dim xfnt2 As SolidBrush
            xfnt2 = New SolidBrush(Color.Black)
            Dim pn As Pen
            pn = New Pen(Color.FromArgb(150, Color.Gray), 0.15)

            If Not pl Is Nothing Then

                Dim bounds As RectangleF
                bounds = pl.GPath.GetBounds
                Dim yRec As SizeF
                Dim segs As Single

                Dim m As Single
                ' Example: m_Max 50 gives labels 0, 10, 20, 30, 40 and 50; m_Max 12 gives steps of
                ' 2.4, shown with decimals because the value is converted straight to text.
                segs = m_Max / 5


                Dim m_x As Single
                m_x = cellsize
                Dim WBrush As SolidBrush = New SolidBrush(Color.White)
                Dim fnt As Font
                Dim txtR As RectangleF
                fnt = New Font(Me.Font.FontFamily, 12, FontStyle.Regular, GraphicsUnit.Pixel)
                m = bounds.Height / 5
                Dim msg As String
                Dim index As Integer
                For index = 0 To 5
                    msg = CType(index * segs, String)
                    yRec = g.MeasureString(msg, fnt)
                    ' Each label box sits just left of the axis and m units above the one before
                    ' it; m is the axis height divided by five.
                    txtR = New RectangleF(bounds.X - yRec.Width - 1, bounds.Bottom - (yRec.Height) - m * (index), yRec.Width, yRec.Height)
                    g.FillRectangle(WBrush, txtR)
                    g.DrawRectangle(pnss, txtR.X, txtR.Y, txtR.Width, txtR.Height)
                    Dim p1, p2 As PointF
                    p1 = New PointF(txtR.X + txtR.Width, txtR.Y + txtR.Height) 'DP Bottom
                    p2 = New PointF(txtR.X + txtR.Width + m_x, txtR.Y + txtR.Height) 'across the chart
                    g.DrawLine(pn, p1, p2)
                    g.DrawString(msg, fnt, xfnt2, txtR)
                Next
                WBrush.Dispose()
                fnt.Dispose()

            End If
            pnss.Dispose()
            xfnt2.Dispose()
            pn.Dispose()
        Catch ex As Exception
            g_Err.HandleException(ex, False)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The scales were fixed to the old size at load time, so a resize rebuilds them from the
    ''' stored data and step.
    ''' </summary>
    Private Sub ctlDayGraphicalResults_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not m_DetailData Is Nothing Then
            Me.InitWithDetailData(m_DetailData, m_RES)
        End If
        Me.Refresh()

    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try

        Catch ex As Exception
            g_Err.HandleException(ex, False)
        End Try

    End Sub
End Class
