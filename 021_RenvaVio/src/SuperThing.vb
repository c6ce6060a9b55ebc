''' <summary>
''' Raises the shared ChangeIndex event, reaching handlers on every instance alike.
''' </summary>
Public Class SuperThing

    Public Shared Event ChangeIndex(ByVal newIndex As Integer)
    Public Event ADummyEvent()

    Public Sub DoIndexChange(ByVal newIndex As Integer)
        RaiseEvent ChangeIndex(newIndex)
    End Sub
End Class
