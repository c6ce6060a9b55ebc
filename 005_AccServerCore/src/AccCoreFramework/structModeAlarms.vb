Namespace AccCoreFramework
    ''' <summary>
    ''' Holds the same number of Booleans (34) as phxStructModeAlarms, but several names differ, so
    ''' values must be copied field by field rather than by name.
    ''' </summary>
    Public Structure structModeAlarms
        ''' <summary>
        ''' Every flag starts as False when a variable of this structure is declared. Assigning one
        ''' variable to another copies all 34 flags, so changing the copy leaves the source
        ''' unchanged.
        ''' </summary>
        Public RTCFault As Boolean
        Public ETSensorCommFault As Boolean
        Public NotUsed As Boolean
        Public SensorDecoderAlarmPollingStatusChanged As Boolean
        Public HistoricalDataReset As Boolean
        Public NamesChanged As Boolean
        Public FlowPropertyChanged As Boolean
        Public CycleSoakChanged As Boolean
        Public PumpSettingsChanged As Boolean
        Public CustomManualChanged As Boolean
        Public DateTimeUnitsChanged As Boolean
        Public StationSizeChanged As Boolean
        Public StartTimeOptionChanged As Boolean
        Public DialInOffPosition As Boolean
        Public PinsReset As Boolean
        Public StagingWaterQueueISFull As Boolean
        Public SystemMode As Boolean
        Public ProgramPauseMode As Boolean
        ''' <summary>
        ''' The program-level and controller-level pause and suspend flags here are independent
        ''' fields, and nothing in the structure stops several of them from being True at once.
        ''' </summary>
        Public ProgramSuspendMode As Boolean
        Public ControllerPauseMode As Boolean
        Public ControllerSuspendMode As Boolean
        Public MuteActive As Boolean
        Public PumpStationOverload As Boolean
        Public ControllerIsIrrigating As Boolean
        Public SSGProgrammingChanged As Boolean
        Public FCPChanged As Boolean
        Public DecoderFailed As Boolean
        Public DecoderOutputModuleOverload As Boolean
        Public SensorAlarm As Boolean
        Public FlowAlarm As Boolean
        Public PowerOutage As Boolean
        Public ColdMemoryReset As Boolean
        Public RainShutdown As Boolean
        ''' <summary>
        ''' This flag is separate from StationSizeChanged, so each one has to be copied and checked
        ''' on its own.
        ''' </summary>
        Public StationSizeZero As Boolean
    End Structure
End Namespace
