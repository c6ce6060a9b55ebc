Imports Xunit

' Under Mono a form's close validates every child control, hidden ones too.
Public Class ClosingTests

    <Fact>
    Public Sub AHiddenStartTimeListDoesNotKeepItsFormOpen()
        Using frm As New Form
            Dim list As New RenvaVio.ctlStartTimesList With {.Visible = False}
            frm.Controls.Add(list)
            frm.Show()
            ' The hidden entry still has the designer's Increment 0 (no program set).
            frm.Close()
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

End Class
