' Pairs a Byte Count, at most 255, with an array of structProgName entries.
Namespace AccCoreFramework
	Public Structure structProgramNames
		Public Count As Byte
		Public ProgNames() As structProgName
    End Structure
End Namespace
