' Draws a rotatable rectangle shape with a solid, linear-gradient or path-gradient fill and a
' styled outline, and tests points and rectangles against its rotated outline. Position and size
' live in the base class's Rectangle, which SetPosition rebuilds from the current size. Draw and
' HitTest both rotate about the top-left corner (X, Y), so what is drawn matches what is hit. The
' selected and in-progress looks use fixed or passed-in styles instead of the object's own, and
' Clone copies position, rotation, history fields and key into a new EmuRectangleGraphic.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class VerRectangleGraphic
    Inherits BrivanixShapeGraphicObject
    Private m_areaVal As Double
    ''' <summary>
    ''' Holds whatever device object a caller attaches; this class only stores it and returns it.
    ''' </summary>
    Private m_systemDeviceInstance As Object

    Public Property SystemDevice() As Object
        Get
            Return m_systemDeviceInstance
        End Get
        Set(ByVal value As Object)
            m_systemDeviceInstance = value
        End Set
    End Property

    ''' <summary>
    ''' SetPosition runs before SetSize, so the Rectangle it builds uses the size held at that
    ''' moment; the last line assigns Rectangle again from the arguments so that position and size
    ''' both match the inputs.
    ''' </summary>
    Public Sub New(ByVal position As PointF, _
                   ByVal grProps As EmuGraphicStyle, _
                   ByVal size As SizeF)

        SetPosition(position)
        Rotation = 0
        SetSize(size)
        Area = size.Width * size.Height
        SetGraphicProperties(grProps)
        Rectangle = New RectangleF(position.X, position.Y, size.Width, size.Height)

    End Sub

    ''' <summary>
    ''' Unlike the other constructor this one applies no style and turns AutoSize off; the Rotation
    ''' parameter hides the property, so Me.Rotation is needed to reach the property.
    ''' </summary>
    Public Sub New(ByVal graphicPosition As PointF, _
                    ByVal graphicSize As SizeF, _
                    ByVal Rotation As Single)

        SetPosition(graphicPosition)
        Me.Rotation = Rotation

        SetSize(graphicSize)
        Area = graphicSize.Width * graphicSize.Height
        Rectangle = New RectangleF(graphicPosition, graphicSize)
        AutoSize = False

    End Sub

    ''' <summary>
    ''' The getter computes Width times Height from the current size, so a 4 by 3 rectangle reports
    ''' 12 whatever value was last assigned.
    ''' </summary>
    Public Overrides Property Area() As Double
        Get
            Return Width * Height
        End Get
        Set(ByVal Value As Double)
            m_areaVal = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Nothing
    End Function

    Public Overrides Sub Draw(ByVal g As Graphics, _
                              ByVal xscale As Single, _
                              ByVal yscale As Single)

        ' The rotation is applied inside a container, so ending the container restores the
        ' caller's transform without further work.
        Dim gcInside As GraphicsContainer

        '   Set region for rotation
        '   -----------------------
        gcInside = g.BeginContainer()
        Dim mtrxSave As Matrix = g.Transform

        If Rotation <> 0 Then
            ' Prepend rotates the object's coordinates before the existing transform, so the turn
            ' happens about (X, Y) in object units at whatever zoom is current.
            mtrxSave.RotateAt(Rotation, New PointF(X, Y), MatrixOrder.Prepend)
            g.Transform = mtrxSave
        End If


        '   Draw Value
        '   ----------
        Dim rect As New RectangleF(X, Y, Width, Height)

        If GraphicProperties.Fill Then
            ' Gradient fills need the extended style; a plain style always gets a solid fill.
            If TypeOf GraphicProperties Is EmuGraphicStyle2 Then
                Dim clrProps As EmuGraphicStyle2 = CType(GraphicProperties, EmuGraphicStyle2)
                Select Case clrProps.FillType
                    Case EmuDeclarations.eGraphicStyleFillType.eFillTypeLinearGradient
                        ' Paints a horizontal gradient across the box between the first two blend
                        ' colours and applies the style's blend positions; the colour array must
                        ' hold at least two entries.
                        Dim br As New LinearGradientBrush(rect, clrProps.ColorBlendColors()(0), _
                                              clrProps.ColorBlendColors()(1), _
                                              Drawing2D.LinearGradientMode.Horizontal)
                        br.Blend = clrProps.Blend()
                        g.FillRectangle(br, rect)
                        br.Dispose()

                    Case EmuDeclarations.eGraphicStyleFillType.eFillTypePathGradient
                        ' The gradient path is the rectangle itself, and the style then sets its
                        ' colours on the brush.
                        Dim path As New GraphicsPath(FillMode.Alternate)
                        path.AddRectangle(rect)
                        Dim br As New PathGradientBrush(path)
                        clrProps.LinkPathGradientBrush(br)

                        g.FillRectangle(br, rect)
                        br.Dispose()
                        path.Dispose()


                    Case EmuDeclarations.eGraphicStyleFillType.eFillTypeSolid
                        Using br As New SolidBrush(GraphicProperties.FillColor)
                            g.FillRectangle(br, rect)
                        End Using

                    Case EmuDeclarations.eGraphicStyleFillType.eFillTypeTexture

                End Select
            Else
                Using br As New SolidBrush(GraphicProperties.FillColor)
                    g.FillRectangle(br, rect)
                End Using
            End If
        End If

        '   Draw Line
        '   ---------
        Dim p As New Pen(GraphicProperties.LineColor, GraphicProperties.LineWidth)

        'gDash Stye
        p.DashStyle = GraphicProperties.DashStyle
        ' The outline pen takes its width, dash style and offset from the object's style, so the
        ' width is in object units and grows with zoom.
        p.DashOffset = GraphicProperties.DashOffset

        '   Draw path
        '   ----------
        g.DrawRectangle(p, Rectangle.X, Rectangle.Y, Rectangle.Width, Rectangle.Height)
        p.Dispose()

        '   Set regions for rotation
        '   ------------------------
        g.EndContainer(gcInside)
        mtrxSave.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the shape with the selection colour and outlines it in light yellow, using the
    ''' object's line width and dash style; no rotation is applied here.
    ''' </summary>
    Public Overrides Sub DrawSelected(ByVal g As Graphics)

        '   Draw Solid
        '   ----------
        Using br As New SolidBrush(EmuDeclarations.COL_SELECTED)
            g.FillRectangle(br, Rectangle)
        End Using

        '   Draw Line
        '   ---------
        Dim p As New Pen(System.Drawing.Color.LightYellow, GraphicProperties.LineWidth)

        'gDash Stye
        p.DashStyle = GraphicProperties.DashStyle

        '   Draw path
        '   ----------
        g.DrawRectangle(p, X, Y, Width, Height)
        p.Dispose()

    End Sub

    ''' <summary>
    ''' Only the angle is stored, and rotPt is ignored, because Draw and HitTest always rotate about
    ''' the top-left corner.
    ''' </summary>
    Public Overrides Sub RotateObject(ByVal rotVal As Single, ByVal rotPt As PointF)
        Rotation = rotVal
    End Sub

    Public Overrides Sub SetPosition(ByVal Value As PointF)
        Rectangle = New RectangleF(Value, GetSize)
    End Sub

    ''' <summary>
    ''' Builds the rectangle as a path, rotates it about (X, Y) the same way Draw does, and asks a
    ''' region built from it whether the point lies inside; an unrotated 10 by 10 box at the origin
    ''' contains (5, 5) but not (15, 5).
    ''' </summary>
    Public Overrides Function HitTest(ByVal pt As PointF) As Boolean

        Dim m_Path As New GraphicsPath
        Dim m_Rgn As Region
        Dim matrix As Drawing2D.Matrix

        m_Path.AddRectangle(New RectangleF(New PointF(X, Y), GetSize))

        If Rotation <> 0 Then
            matrix = New Drawing2D.Matrix
            matrix.RotateAt(Rotation, New PointF(X, Y))
            m_Path.Transform(matrix)
        End If

        m_Rgn = New Region(m_Path)

        HitTest = m_Rgn.IsVisible(pt)
        m_Rgn.Dispose()
        m_Path.Dispose()
        If matrix IsNot Nothing Then matrix.Dispose()

    End Function

    ''' <summary>
    ''' Uses the same rotated region as the point test; the result is true when any part of rect
    ''' overlaps the region, not only when rect lies fully inside.
    ''' </summary>
    Public Overrides Function HitTest(ByVal rect As RectangleF) As Boolean

        Dim m_Path As New GraphicsPath
        Dim m_Rgn As Region
        Dim matrix As Drawing2D.Matrix

        m_Path.AddRectangle(New RectangleF(New PointF(X, Y), GetSize))

        If Rotation <> 0 Then
            matrix = New Drawing2D.Matrix
            matrix.RotateAt(Rotation, New PointF(X, Y))
            m_Path.Transform(matrix)
        End If

        m_Rgn = New Region(m_Path)

        HitTest = m_Rgn.IsVisible(rect)
        m_Rgn.Dispose()
        m_Path.Dispose()
        If matrix IsNot Nothing Then matrix.Dispose()

    End Function


    ''' <summary>
    ''' The style is cloned first and assigned after construction, so the copy ends up with the
    ''' result of GraphicProperties.Clone rather than the original style reference passed to the
    ''' constructor.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim y As EmuGraphicStyle
        y = CType(GraphicProperties.Clone, EmuGraphicStyle)

        Dim obj As New EmuRectangleGraphic(New PointF(X, Me.Y), GraphicProperties, GetSize)

        ' Parent is copied only when it is set; Key is copied too, so adding the copy to the same
        ' collection keeps the original, because Add skips a key that is already stored.
        If Not Parent Is Nothing Then obj.Parent = Parent

        obj.GraphicProperties = y
        obj.Rotation = Rotation
        obj.Rectangle = Rectangle
        obj.LastPosition = LastPosition
        obj.LastRectangle = LastRectangle
        obj.LastRotation = LastRotation
        obj.Area = Area
        obj.Key = Key

        Return obj
    End Function
    ''' <summary>
    ''' Highlighting reuses the selected look, and any drawing error is swallowed.
    ''' </summary>
    Public Overrides Sub DrawHightlighted(ByVal g As Graphics)
        Try
            DrawSelected(g)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the passed style instead of the object's own; the outline width is divided by scaleVal
    ''' so it keeps the same on-screen width, and at scale 2 it is halved in object units.
    ''' </summary>
    Public Overrides Sub DrawInProgress(ByVal g As Graphics, _
                                   ByVal scaleVal As Single, _
                                   ByVal grProps As EmuGraphicStyle)

        Try
            '   Draw Value
            '   ----------
            Using br As New SolidBrush(grProps.FillColor)
                g.FillRectangle(br, Rectangle)
            End Using

            '   Draw Line
            '   ---------
            Dim p As New Pen(grProps.LineColor, EmuDeclarations.PATH_SELECTED_WIDTH / scaleVal)

            'gDash Stye
            p.DashStyle = grProps.DashStyle

            '   Draw path
            '   ----------
            g.DrawRectangle(p, X, Y, Width, Height)
            p.Dispose()
        Catch ex As Exception

        End Try
    End Sub
End Class
