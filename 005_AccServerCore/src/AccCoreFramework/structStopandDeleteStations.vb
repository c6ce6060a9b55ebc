' Pairs an ET day with an array of station numbers and their modes.
Namespace AccCoreFramework
	Public Structure structStopandDeleteStations
		Public ET_Day As Byte
        Public StationInfo() As structStationInfo
    End Structure
End Namespace
