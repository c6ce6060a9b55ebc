' Describes one SSG by its number, name, SafeName, eight station fields, and cycle and soak times.
' The eight stations are fixed fields, unlike the ten in phxStructSingleBlock.
Namespace AccCoreFramework
    Public Structure structSingleSSG
        Public Number As Byte
        Public Name As String
        Public Station1 As Int32
        Public Station2 As Int32
        Public Station3 As Int32
        Public Station4 As Int32
        Public Station5 As Int32
        Public Station6 As Int32
        Public Station7 As Int32
        Public Station8 As Int32
        Public CycleTime As Int32
        Public SoakTime As Int32
        Public SafeName As String
    End Structure
End Namespace
