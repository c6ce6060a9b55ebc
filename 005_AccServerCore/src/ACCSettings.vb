''' <summary>
''' Serializable holder of one string setting; its private field, not the property, is what gets
''' serialized.
''' </summary>
<Serializable()> Public Class ACCSettings

    Private ez As String
    Public Property [ModemInitialization]() As String
        Get
            Return ez
        End Get
        Set(ByVal value As String)
            Me.ez = value
        End Set
    End Property

End Class
