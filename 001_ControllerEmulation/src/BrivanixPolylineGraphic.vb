' A polyline shape built on the path graphic base. Its in-progress and highlighted drawing add
' nothing, and Clone produces an independent copy whose style, path geometry, point arrays and
' point list are separate from the original's.
Option Strict On

Public Class BrivanixPolylineGraphic
    Inherits BrivanixPathGraphic

    Public Sub New()
        MyBase.New()
    End Sub


    Public Overrides Sub DrawInProgress(ByVal g As Drawing.Graphics, ByVal scaleVal As Single, ByVal grProps As EmuGraphicStyle)

    End Sub

    Public Overrides Sub DrawHightlighted(ByVal g As Drawing.Graphics)

    End Sub

    Public Overrides Function Clone() As Object
        ' The fresh instance receives a copied style, Key and its own copy of this line's path
        ' geometry; GPathTransformed stays the same object as GPath where it is so here.
        Dim line As New BrivanixPolylineGraphic
        Dim lclone As EmuGraphicStyle = CType(Me.GraphicProperties.Clone, EmuGraphicStyle)
        line.GraphicProperties = lclone
        line.Key = Me.Key
        line.Rectangle = Me.Rectangle
        If Me.GPath IsNot Nothing Then line.GPath = CType(Me.GPath.Clone, Drawing2D.GraphicsPath)
        If Me.GPathTransformed IsNot Nothing Then line.GPathTransformed = If(Me.GPathTransformed Is Me.GPath, line.GPath, CType(Me.GPathTransformed.Clone, Drawing2D.GraphicsPath))
        If Me.PathPoints IsNot Nothing Then line.PathPoints = CType(Me.PathPoints.Clone, PointF())
        If Me.PointTypes IsNot Nothing Then line.PointTypes = CType(Me.PointTypes.Clone, Byte())
        ' PointF is a structure, so adding each element puts copies into the new instance's own
        ' Points list; moving a point on either shape later leaves the other unchanged.
        For Each pt As PointF In Me.Points
            line.Points.Add(pt)
        Next
        line.Origin = Me.Origin
        line.IsClosed = Me.IsClosed
        line.IsSpline = Me.IsSpline
        ' Length and Area are copied as stored, not recomputed from the copied points.
        line.Length = Me.Length
        line.Area = Me.Area
        Return line
    End Function

End Class
