''' <summary>The screens' group box: an UltraGroupBox that paints double-buffered.</summary>
Public Class UltraGroupBoxCustom
    Inherits Infragistics.Win.Misc.UltraGroupBox

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
        Me.UpdateStyles()
    End Sub

End Class
