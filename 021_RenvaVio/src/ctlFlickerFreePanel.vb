''' <summary>A panel that paints double-buffered, so that screens built of many panels don't flicker.</summary>
Public Class ctlFlickerFreePanel
    Inherits System.Windows.Forms.Panel

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
        Me.UpdateStyles()
    End Sub

End Class
