' Pairs an ET day, held as a Byte, with an Integer station number.
Namespace AccCoreFramework
	Public Structure structDeleteStationEventFromAutoProg
		Public ETDay As Byte
		Public StationNo As Integer
	End Structure
End Namespace
