''' <summary>
''' Exception whose overridden Message always returns the same fixed text about a TCP connection
''' that is not open.
''' </summary>
Public Class TCPNotConnectedException
    Inherits Exception

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Return "TCP Connection is not open."
        End Get
    End Property

End Class
