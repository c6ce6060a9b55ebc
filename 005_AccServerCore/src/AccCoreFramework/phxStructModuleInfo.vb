' Describes one installed module by its type, slot number, version and engineering revision.
Namespace AccCoreFramework
	Public Structure phxStructModuleInfo
        Public ModType As enumModuleTypes
		Public SlotNumber As Byte
		Public ModVersion As Integer
		Public ModEngRev As Integer
	End Structure

End Namespace
