''' <summary>
''' Exception for an item missing from a collection that always reports fixed text: Message and
''' ToString return constants, so ToString omits the stack trace and any inner exception.
''' </summary>
Public Class ItemNotFoundException
    Inherits System.Exception

    Public Overrides Function ToString() As String

        Return "Item Not Found"

    End Function

    Public Overrides ReadOnly Property Message() As String
        Get
            Return "The Item requested was not found in the collection."
        End Get
    End Property
End Class
