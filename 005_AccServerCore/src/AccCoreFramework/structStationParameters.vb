' Pairs a Byte Count with an array of single-station parameter records.
Namespace AccCoreFramework
	Public Structure structStationParameters
        Public Count As Byte
        Public Station() As structSingleStationParameters
    End Structure
End Namespace
