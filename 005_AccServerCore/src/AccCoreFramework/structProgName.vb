' Mirrors phxStructProgName, storing a program number with its name and SafeName.
Namespace AccCoreFramework
    Public Structure structProgName
        Public ProgNo As Int32
        Public ProgName As String
        Public SafeName As String
    End Structure
End Namespace
