' Has the same fields as phxStructModuleInfo: module type, slot, version and engineering revision.
Namespace AccCoreFramework
	Public Structure structModuleInfo
        Public ModType As enumModuleTypes
        Public SlotNumber As Byte
        Public ModVersion As Integer
        Public ModEngRev As Integer
    End Structure
End Namespace
