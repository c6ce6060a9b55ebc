' Gathers controller-wide settings and state, such as the current date, day change hours, display
' and unit options, ET day counters, firmware revision, station count, pause and suspend states,
' and stack thresholds. It is marked Serializable, and as a value type every field is copied when
' the structure is assigned.
Namespace AccCoreFramework
	<Serializable()> _
	Public Structure structEventModeGlobals
		Public CurrentDate As Date
		Public DayChangeHour As Byte
		Public FCPDayChangeHour As Byte
		Public TwentyFourHourMode As Boolean
		Public UseDaylightSaving As Boolean
		Public UseMetric As Boolean
		Public UseEventMode As Boolean
		Public CurrentETAPDay As Byte
		Public MaxETAPDay As Byte
		Public ResponseMode As enumResponseMode
		Public ReportInterval As Byte
		Public FirmwareVersion As Integer
		Public EngineeringRevision As Byte
		Public NumberOfStations As Int16
		Public SuspendMode As Boolean
		Public PauseMode As Boolean
		Public SensorDecAlarmsOn As Byte
		Public ProgrammedShutdownDays As Byte
		Public ProgrammedShutdownActive As Boolean
		Public ControllerDialOff As Boolean
		Public GlobalSeasonalAdjust As Integer
		Public DialPosition As enumDialPosition
		Public StackMode As enumControllerMode
		Public StackThreshold As Byte
		Public SSGThreshold As Byte
	End Structure
End Namespace
