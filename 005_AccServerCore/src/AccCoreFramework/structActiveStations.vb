' Carries one snapshot of controller activity: a time stamp, mode alarms, total flow, pump use and
' the active stations.
Namespace AccCoreFramework
    Public Structure structActiveStations
		Public TimeStamp As Int32
		Public ModeAlarm As structModeAlarms
		Public CurrentTotalFlow As Int32
		Public Pump1InUse As Boolean
		Public Pump2InUse As Boolean
		Public Pump3InUse As Boolean
		Public Pump4InUse As Boolean
		Public StationCount As Byte
        Public ActiveStations() As Int32
    End Structure

End Namespace
