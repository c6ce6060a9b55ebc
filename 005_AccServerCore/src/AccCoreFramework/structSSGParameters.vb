' Pairs a Byte Count with an array of structSingleSSG records.
Namespace AccCoreFramework
    Public Structure structSSGParameters
        Public Count As Byte
        Public SSG() As structSingleSSG
    End Structure
End Namespace
