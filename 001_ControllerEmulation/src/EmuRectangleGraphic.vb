' Draws and hit-tests a rectangle graphic whose position and size live in Rectangle. Draw opens a
' graphics container and rotates about the top-left corner when Rotation is set. It then fills
' according to the style's type, outlines the rectangle, adds an image with two hatched side bars
' for certain ObjectRef types and writes Text. Closing the container brings back the caller's
' transform. Selection and in-progress drawing are simpler fills with outlines, and Clone copies
' the geometry with a separate style.
Imports System.Drawing.Drawing2D
Imports L337Toolkit

Public Class EmuRectangleGraphic
    Inherits BrivanixShapeGraphicObject

    ''' <summary>
    ''' Written by the Area setter, but the getter computes from Width and Height and does not read
    ''' it.
    ''' </summary>
    Private _area As Double
    Public Sub New(ByVal position As PointF, ByVal grProps As EmuGraphicStyle, ByVal size As SizeF)
        ' SetPosition builds Rectangle from the current GetSize before the size is set. The final
        ' assignment below then sets Rectangle from both arguments.
        Me.SetPosition(position)
        Me.Rotation = 0.0
        Me.SetSize(size)
        Me.Area = size.Width * size.Height
        SetGraphicProperties(grProps)
        Me.Rectangle = New RectangleF(position.X, position.Y, size.Width, size.Height)
    End Sub

    ''' <summary>
    ''' Unlike the other constructor, no style is applied here, and AutoSize is turned off.
    ''' </summary>
    Public Sub New(ByVal graphicPosition As PointF, ByVal graphicSize As SizeF, ByVal Rotation As Single)
        Me.SetPosition(graphicPosition)
        Me.Rotation = Rotation
        Me.SetSize(graphicSize)
        Me.Area = graphicSize.Width * graphicSize.Height
        Me.Rectangle = New RectangleF(graphicPosition, graphicSize)
        Me.AutoSize = False
    End Sub
    Public Overrides Property Area() As Double
        Get
            ' Computed from the current size, so a 4 by 2.5 rectangle reports 10 whatever was last
            ' assigned.
            Return Me.Width * Height
        End Get
        Set(ByVal Value As Double)
            _area = Value
        End Set
    End Property
    Public Overrides Function ToString() As String

    End Function
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal xScale As Single, ByVal yScale As Single)
        Try
            Dim contA As GraphicsContainer = g.BeginContainer()
            ' Graphics.Transform hands back a copy, so rotating it changes nothing until it is
            ' assigned back, and disposing it leaves the graphics untouched.
            Dim Matrix As Drawing2D.Matrix = g.Transform
            ' Rotation is in degrees about the top-left (X, Y), applied in world coordinates
            ' before the caller's world transform. The container restores that transform at EndContainer.
            If Me.Rotation <> 0 Then
                Matrix.RotateAt(Me.Rotation, New PointF(X, Y), MatrixOrder.Prepend)
                g.Transform = Matrix
            End If
            Matrix.Dispose()
            Dim pathRect As RectangleF = New RectangleF(X, Y, Width, Height)
            ' The hatch brush fills IACCProgram rectangles and the image side bars, and is
            ' disposed in the outer Finally.
            Dim fillBrush As New HatchBrush(HatchStyle.LightUpwardDiagonal, _
            Color.LightCoral, Color.IndianRed)
            Try
                If Me.GraphicProperties.Fill Then
                    ' Style type decides the fill in this order: ETProgramBandStyle gets a fixed
                    ' aqua-to-steel-blue gradient, EmuGraphicStyle2 follows its FillType, and any
                    ' other style fills only when ObjectRef is set.
                    If TypeOf GraphicProperties Is ETProgramBandStyle Then
                        Dim lgb As New Drawing.Drawing2D.LinearGradientBrush(pathRect, Color.Aqua, _
                        Color.SteelBlue, Drawing.Drawing2D.LinearGradientMode.Horizontal)
                        Try
                            g.FillRectangle(lgb, pathRect)
                        Finally
                            If lgb IsNot Nothing Then lgb.Dispose()
                        End Try
                    ElseIf TypeOf GraphicProperties Is EmuGraphicStyle2 Then
                        Dim egs2 As EmuGraphicStyle2 = CType(GraphicProperties, EmuGraphicStyle2)
                        Select Case egs2.FillType
                            Case eGraphicStyleFillType.eFillTypeLinearGradient
                                ' The first two ColorBlendColors are the gradient's end colours
                                ' and Blend sets how they mix across the width, so the style needs
                                ' at least two colours here.
                                Dim lgb As New Drawing.Drawing2D.LinearGradientBrush(pathRect, _
                                egs2.ColorBlendColors(0), egs2.ColorBlendColors(1), _
                                Drawing.Drawing2D.LinearGradientMode.Horizontal)
                                Try
                                    lgb.Blend = egs2.Blend

                                    g.FillRectangle(lgb, pathRect)
                                Finally
                                    If lgb IsNot Nothing Then lgb.Dispose()
                                End Try

                            Case eGraphicStyleFillType.eFillTypePathGradient
                                Dim pth As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Alternate)
                                Try
                                    pth.AddRectangle(pathRect)
                                    Dim pgb As New Drawing2D.PathGradientBrush(pth)
                                    Try
                                        ' The style is handed the brush before the fill, and the
                                        ' fill uses whatever settings that leaves on it.
                                        egs2.LinkPathGradientBrush(pgb)
                                        g.FillRectangle(pgb, pathRect)
                                    Finally
                                        If pgb IsNot Nothing Then pgb.Dispose()
                                    End Try
                                Finally
                                    If pth IsNot Nothing Then pth.Dispose()
                                End Try
                            Case eGraphicStyleFillType.eFillTypeSolid
                                Using solidBrush As New SolidBrush(Me.GraphicProperties.FillColor)
                                    g.FillRectangle(solidBrush, pathRect)
                                End Using
                            ' Texture and unknown fill types draw no fill; the outline below is
                            ' still drawn.
                            Case eGraphicStyleFillType.eFillTypeTexture
                            Case Else
                        End Select
                    Else
                        ' With no ObjectRef the shape stays unfilled even though Fill is set.
                        If Me.ObjectRef IsNot Nothing Then
                            If TypeOf Me.ObjectRef Is IACCProgram Then
                                g.FillRectangle(fillBrush, pathRect)
                            Else
                                Using solidBrush As New SolidBrush(Me.GraphicProperties.FillColor)
                                    g.FillRectangle(solidBrush, pathRect)
                                End Using
                            End If
                        End If
                    End If
                End If
                Dim pen As New Pen(Me.GraphicProperties.LineColor, Me.GraphicProperties.LineWidth)
                Try
                    pen.DashStyle = Me.GraphicProperties.DashStyle
                    pen.DashOffset = Me.GraphicProperties.DashOffset
                    g.DrawRectangle(pen, Me.Rectangle.X, Me.Rectangle.Y, Me.Rectangle.Width, Me.Rectangle.Height)
                    If Me.ObjectRef IsNot Nothing Then
                        If TypeOf Me.ObjectRef Is IACCProgram OrElse TypeOf Me.ObjectRef Is INonWaterWindow Then
                            Dim cont As GraphicsContainer = g.BeginContainer()
                            If Me.Image IsNot Nothing Then
                                ' The image is centred horizontally and raised by a third of its
                                ' height above the top edge. Example: a Rectangle at (100,50) with
                                ' width 80 and an image 20 by 30 draws the image at (130,40), with
                                ' 2-wide bars at x 100 and x 178, starting at y 41 and 29 tall.
                                Dim halfWidth As Single = Me.Image.Width / 2
                                g.DrawImage(Me.Image, Me.Rectangle.Location.X + Me.Rectangle.Width / 2 - halfWidth, _
                                CSng(Me.Rectangle.Location.Y - Me.Image.Height / 3))
                                Dim leftBar As New RectangleF(Me.Rectangle.Left, _
                                CSng(Me.Rectangle.Location.Y - Me.Image.Height / 3) + 1, 2, Me.Image.Height - 1)
                                Dim rightBar As New RectangleF(Me.Rectangle.Right - 2, _
                                CSng(Me.Rectangle.Location.Y - Me.Image.Height / 3) + 1, 2, Me.Image.Height - 1)
                                g.FillRectangle(fillBrush, leftBar)
                                g.FillRectangle(fillBrush, rightBar)
                                Dim bars As RectangleF() = New RectangleF() {leftBar, rightBar}
                                g.DrawRectangles(pen, bars)
                            End If
                            g.EndContainer(cont)
                        End If
                    End If
                    If Me.Text.Length > 0 Then
                        Dim textFamily As New FontFamily("Courier New")
                        Dim textFont As Font = New Font(textFamily, 8, FontStyle.Bold)
                        Dim textBrush As New SolidBrush(Color.Black)
                        Try
                            Dim textFormat As StringFormat = Me.GraphicProperties.StringFormat
                            Dim textPoint As PointF
                            ' Centre alignment anchors the text at the middle of the top edge so
                            ' it spreads evenly to either side; any other alignment anchors it at
                            ' the top-left. Example: for a rectangle at (10,20) with width 60,
                            ' centred text anchors at (40,20).
                            If textFormat.Alignment = StringAlignment.Center Then
                                textPoint = New PointF(pathRect.Location.X + pathRect.Width / 2, pathRect.Location.Y)
                            Else
                                textPoint = New PointF(pathRect.Location.X, pathRect.Location.Y)
                            End If
                            g.DrawString(Me.Text, textFont, textBrush, textPoint, textFormat)
                        Finally
                            If textBrush IsNot Nothing Then textBrush.Dispose()
                            textFont.Dispose()
                            textFamily.Dispose()
                        End Try
                    End If
                Finally
                    If pen IsNot Nothing Then pen.Dispose()
                End Try
            Finally
                If fillBrush IsNot Nothing Then fillBrush.Dispose()
                ' Ending the outer container restores the transform in force before the rotation,
                ' after every brush and pen has been released.
                g.EndContainer(contA)
            End Try
        Catch ex As Exception
            ' Any drawing failure is handed to the shared handler under the EmuGraphics tag rather
            ' than reaching the caller.
            Dim exprocessor As New UnexpectedExceptionHandler("EmuGraphics")
            exprocessor.HandleException(ex, True)
        End Try
    End Sub
    Public Overrides Sub DrawSelected(ByVal g As Drawing.Graphics)
        Try
            ' The selection look ignores Rotation. The fill and the dotted light-yellow outline
            ' follow the unrotated rectangle, and the outline is 2.5 times the line width, so a
            ' width of 2 gives 5.
            Using selBrush As New SolidBrush(COL_SELECTED)
                g.FillRectangle(selBrush, Me.Rectangle)
            End Using
            Using pen As New Pen(Color.LightYellow, Me.GraphicProperties.LineWidth * 2.5)
                pen.DashStyle = DashStyle.Dot
                g.DrawRectangle(pen, Me.X, Me.Y, Me.Width, Me.Height)
            End Using
        Catch ex As Exception
            Dim exprocessor As New UnexpectedExceptionHandler("EmuGraphics")
            exprocessor.HandleException(ex, True)
        End Try
    End Sub
    Public Overrides Sub RotateObject(ByVal rotVal As Single, ByVal rotPt As System.Drawing.PointF)
        ' Only the angle is stored and rotPt is ignored; Draw and the rectangle HitTest turn about
        ' the top-left corner.
        Me.Rotation = rotVal
    End Sub
    Public Overrides Sub SetPosition(ByVal Value As System.Drawing.PointF)
        Rectangle = New RectangleF(Value, GetSize)
    End Sub
    Public Overrides Function HitTest(ByVal pt As System.Drawing.PointF) As Boolean
        ' Tests the unrotated rectangle, so on a rotated shape a point can hit outside the drawn
        ' outline.
        Return Me.Rectangle.Contains(pt)
    End Function
    Public Overrides Function HitTest(ByVal rect As System.Drawing.RectangleF) As Boolean
        ' Builds the outline and turns it about the top-left as Draw does. It reports a hit when
        ' any part of rect lies inside the resulting region, not only when rect is fully enclosed.
        Using pth As New Drawing2D.GraphicsPath
            pth.AddRectangle(New RectangleF(New PointF(X, Y), GetSize))
            If Me.Rotation <> 0 Then
                Using matrix As New Drawing2D.Matrix
                    matrix.RotateAt(Me.Rotation, New PointF(X, Y))
                    pth.Transform(matrix)
                End Using
            End If
            Using region As New Drawing.Region(pth)
                Return region.IsVisible(rect)
            End Using
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' The style copy is made first. The new object is built with the original style, which is
        ' then replaced by that copy, so the clone does not share a style with the original;
        ' Parent is shared. An exception after construction is swallowed and the function returns
        ' Nothing.
        Dim lclone As EmuGraphicStyle = CType(Me.GraphicProperties.Clone, EmuGraphicStyle)
        Dim rect As EmuRectangleGraphic = New EmuRectangleGraphic(New PointF(X, Y), Me.GraphicProperties, GetSize)
        Try
            If Me.Parent IsNot Nothing Then rect.Parent = Me.Parent
            rect.GraphicProperties = lclone
            rect.Rotation = Me.Rotation
            rect.Rectangle = Me.Rectangle
            rect.LastPosition = Me.LastPosition
            rect.LastRectangle = Me.LastRectangle
            rect.LastRotation = Me.LastRotation
            rect.Area = Me.Area
            rect.Key = Me.Key
            Return rect
        Catch ex As Exception

        End Try


    End Function

    Public Overrides Sub DrawHightlighted(ByVal g As System.Drawing.Graphics)
        Try
            DrawSelected(g)
        Catch ex As Exception

        End Try

    End Sub

    Public Overrides Sub DrawInProgress(ByVal g As Drawing.Graphics, ByVal scaleVal As Single, ByVal grProps As EmuGraphicStyle)
        Try
            ' Draws with the style passed in, not the shape's own style.
            Using progressBrush As New SolidBrush(grProps.FillColor)
                g.FillRectangle(progressBrush, Me.Rectangle)
            End Using
            ' The pen width shrinks as the scale grows: at scale 4 it is a quarter of
            ' PATH_SELECTED_WIDTH.
            Using pen As New Pen(grProps.LineColor, PATH_SELECTED_WIDTH / scaleVal)
                pen.DashStyle = grProps.DashStyle
                g.DrawRectangle(pen, Me.X, Me.Y, Me.Width, Me.Height)
            End Using
        Catch ex As Exception

        End Try

    End Sub
End Class
