''' <summary>A split container that paints double-buffered.</summary>
Public Class ctlFlickerFreeSplitContainer
    Inherits System.Windows.Forms.SplitContainer

    Public Sub New()
        MyBase.New()
        ' Background and content both paint in WM_PAINT through an off-screen buffer; unlike the
        ' panel, ResizeRedraw stays unset.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        ' Applies the changed styles to the control's window.
        Me.UpdateStyles()
    End Sub

End Class
