''' <summary>
''' A DataGrid that shows no scroll bars: the forms size their columns to fit its width.
''' </summary>
Public Class ctlScrollLessDataGrid
    Inherits System.Windows.Forms.DataGrid

    Public Sub New()
        MyBase.New()
        Me.HorizScrollBar.Visible = False
        Me.VertScrollBar.Visible = False
        AddHandler Me.HorizScrollBar.VisibleChanged, AddressOf HideScrollBar
        AddHandler Me.VertScrollBar.VisibleChanged, AddressOf HideScrollBar
    End Sub

    Private Sub HideScrollBar(ByVal sender As Object, ByVal e As EventArgs)
        Dim bar As Control = CType(sender, Control)
        If bar.Visible Then bar.Visible = False
    End Sub

End Class
