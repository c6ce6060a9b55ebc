' Pairs a station number with its enumStationMode value.
Namespace AccCoreFramework
	Public Structure structStationInfo
		Public StationNo As Int32
        Public Mode As enumStationMode
    End Structure

End Namespace
