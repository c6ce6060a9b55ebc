' Holds a set of independent Boolean flags for one controller status report, covering alarms,
' configuration-change notices and mode states such as pause, suspend, mute and irrigating. It is
' a value type with no methods, so copying it copies every flag, and a new instance starts with
' all flags False.
Namespace AccCoreFramework
	Public Structure phxStructModeAlarms
		Public RTCFault As Boolean
		Public ETSensorCommFault As Boolean
		Public NotUsed As Boolean
		Public SensorDecoderAlarmPollingStatusChanged As Boolean
		Public HistoricalDataReset As Boolean
		Public NamesChanged As Boolean
		Public FlowPropertiesChanged As Boolean
		Public CycleSoakChanged As Boolean
		Public PumpSettingsChanged As Boolean
		Public CustomManualProgramsChanged As Boolean
		Public DateTimePropertiesChanged As Boolean
		Public StationSizeChanged As Boolean
		Public ControllerProgramOverlapOptionChanged As Boolean
		Public DialInOffPosition As Boolean
		Public PinsReset As Boolean
		Public StagingWaterQueueISFull As Boolean
		Public SystemModeActive As Boolean
		Public ProgramPaused As Boolean
		Public ProgramSuspended As Boolean
		Public ControllerPauseModeActive As Boolean
		Public ControllerSuspendModeActive As Boolean
		Public MuteActive As Boolean
		Public PumpStationOverload As Boolean
		Public ControllerIsIrrigating As Boolean
		Public BlockProgrammingChanged As Boolean
		Public FCPChanged As Boolean
		Public DecoderFailed As Boolean
		Public ADMOverload As Boolean
		Public SensorAlarm As Boolean
		Public FlowAlarm As Boolean
		Public PowerOutage As Boolean
		Public AllDataReset As Boolean
		Public ProgrammableOffActive As Boolean
		''' <summary>
		''' Separate from StationSizeChanged: one is a change notice, the other a state, and both
		''' can be True at once.
		''' </summary>
		Public StationSizeIsZero As Boolean
	End Structure
End Namespace
