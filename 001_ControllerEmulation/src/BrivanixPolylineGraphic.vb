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
        ' The fresh instance receives only a copied style and Key. Nothing else from this line
        ' is assigned to it.
        Dim line As New BrivanixPolylineGraphic
        Dim lclone As EmuGraphicStyle = CType(Me.GraphicProperties.Clone, EmuGraphicStyle)
        line.GraphicProperties = lclone
        line.Key = Me.Key
        Return line
    End Function

End Class
