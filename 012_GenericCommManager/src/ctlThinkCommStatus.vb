''' <summary>
''' An empty class declaration that adds no fields, methods or behaviour.
''' </summary>
Public Class ctlThinkCommStatus

End Class
