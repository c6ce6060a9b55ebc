' Declares getters for a map's URI text and its SMMapReference.
Namespace CoreFramework
    Public Interface IMapReference

        Function GetMapURI() As String

        Function GetMapRef() As SMMapReference
    End Interface
End Namespace
