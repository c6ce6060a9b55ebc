' Abstract base for rectangle-bounded shapes. Subclasses supply Area, and ScaleShape resizes the
' stored Rectangle through a GDI+ path and matrix, then records the result as the last rectangle
' and position. The remaining overrides have empty bodies for subclasses to replace.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public MustInherit Class BrivanixShapeGraphicObject
    Inherits BrivanixGraphicObject

    Public MustOverride Property Area() As Double
    Public Overridable Sub ScaleShape(ByVal xScale As Single, ByVal yScale As Single, _
        ByVal refPt As PointF)
        Dim dx As Single
        Dim dy As Single
        Dim transformMatrix As New Matrix()
        Dim gp As New GraphicsPath()

        gp.AddRectangle(Me.Rectangle)

        ' Each factor is clamped to the range 0.2 to 10, so 0.05 becomes 0.2 and 15 becomes 10.
        If xScale < 0.2 Then xScale = 0.2
        If yScale < 0.2 Then yScale = 0.2
        If xScale > 10 Then xScale = 10
        If yScale > 10 Then yScale = 10

        dx = refPt.X - gp.GetBounds.X
        dy = refPt.Y - gp.GetBounds.Y

        ' Points move by (p + d) * scale - d, where d is refPt minus the rectangle's top-left.
        ' Example: rectangle (10,20,30,40) with refPt (0,0) and scale 2 gives d = (-10,-20) and
        ' the result (10,20,60,80).
        transformMatrix.Translate(dx, dy)
        transformMatrix.Scale(xScale, yScale, MatrixOrder.Append)
        transformMatrix.Translate(-dx, -dy, MatrixOrder.Append)
        gp.Transform(transformMatrix)

        Me.Rectangle = gp.GetBounds
        Me.LastRectangle = Me.Rectangle
        Me.LastPosition = Me.Rectangle.Location
        gp.Dispose()
        transformMatrix.Dispose()
    End Sub
    Public Overridable Sub SetGraphicProperties(ByVal grprops As EmuGraphicStyle)
        GraphicProperties = grprops
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function HitTest(ByVal pt As System.Drawing.PointF) As Boolean

    End Function

    Public Overrides Function Clone() As Object

    End Function

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, _
            ByVal xScale As Single, ByVal yScale As Single)

    End Sub

    Public Overrides Sub DrawSelected(ByVal g As System.Drawing.Graphics)

    End Sub

    Public Overrides Sub RotateObject(ByVal rotVal As Single, _
                ByVal rotPt As System.Drawing.PointF)

    End Sub
    Public Overrides Function ToString() As String

    End Function

End Class
