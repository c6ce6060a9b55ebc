' Represents one alarm log entry with its date, description, reason, program, mode, station, SSG
' number and sensor type.
Namespace AccCoreFramework
	Public Structure structAlarmEventLog
		Public EventDate As Date
		Public Description As enumAlarmEventLog
		Public Reason As enumAlarmReason
		Public ProgramNo As Byte
		Public ModeID As enumModeID
		Public StationNo As Integer
		Public SSGNo As Integer
		Public SensorType As enumSensorTypes
	End Structure
End Namespace
