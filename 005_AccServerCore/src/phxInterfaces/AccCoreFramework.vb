'AccCoreFramework - data types and the interface used to call the ACC core.
Option Explicit On
Imports AccServerCore
Imports AccServerCore.AccCoreFramework

#Region " phxInterfaces"
Namespace Global.phxInterfaces
	Friend Module AccCoreInterfaces
		''' <summary>
		''' Declared Friend inside a Friend module, so it is usable only within this assembly. Every
		''' call takes the controller address first and returns a Boolean. phxStatus is Optional
		''' ByRef and defaults to NoError, so a caller that omits it sees only the Boolean and never
		''' the status the implementation sets.
		''' </summary>
		Friend Interface phxIAccCore
			Function phxSetSystemGlobals(ByVal CAddress As Int16, ByVal SG As phxStructEventModeGlobals, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			''' <summary>
			''' SG is ByRef here, unlike the ByVal SG of phxSetSystemGlobals, so the call can hand
			''' the controller's globals back through it.
			''' </summary>
			Function phxGetSystemGlobals(ByVal CAddress As Int16, ByRef SG As phxStructEventModeGlobals, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxForceHeartbeat(ByVal CAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetContactInfo(ByVal CAddress As Int16, ByVal pInfo As phxStructContactInfo, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetProgramNames(ByVal CAddress As Int16, ByVal PNames As phxStructProgramNames, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetBlockParameters(ByVal CAddress As Int16, ByVal BlkParms As phxStructBlockParameters, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetFlowSensor(ByVal CAddress As Int16, ByVal sFS As phxStructFlowSensor, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetFCPSchedule(ByVal CAddress As Int16, ByVal FCP As phxStructFCPSchedule, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			''' <summary>
			''' The RT elements carry no program number, so ProgramNo says which program the whole
			''' array belongs to.
			''' </summary>
			Function phxSetFCPRuntimes(ByVal CAddress As Int16, ByVal ProgramNo As Byte, ByVal RT() As phxStructFCPRuntime, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetSensorOperation(ByVal CAddress As Int16, ByVal SO As phxStructSensorOperation, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			''' <summary>
			''' SO is ByRef, unlike in phxSetSensorOperation, so the result comes back through it.
			''' </summary>
			Function phxGetSensorOperation(ByVal CAddress As Int16, ByRef SO As phxStructSensorOperation, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			''' <summary>
			''' SA is Int16 while phxStructEventModeGlobals.GlobalSeasonalAdjust is Int32.
			''' Converting a value from that field above 32767 to Int16 throws OverflowException
			''' under the default integer checks.
			''' </summary>
			Function phxSetGlobalSeasonAdjust(ByVal CAddress As Int16, ByVal SA As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxStopandDeleteStations(ByVal CAddress As Int16, ByVal SDS As phxStructStopStations, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxDeleteOneDayEvents(ByVal CAddress As Int16, ByVal ETDay As Byte, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxPurgeLog(ByVal CAddress As Int16, ByVal LogType As enumLogType, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxResetControllerData(ByVal CAddress As Int16, ByVal ResetCode As Byte, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxStopProgram(ByVal CAddress As Int16, ByVal ProgNum As Byte, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetSystemEvents(ByVal CAddress As Int16, ByVal SE As phxStructSystemEvents, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			'For all of the following "Report" calls, the software should pass in a valid reference, a
			'reference to a Structure or Structure Array with the data that the call should return. All
			'reference values set by the accessing software application and sent to the report call are
			'ignored by the CommServer part of the software. The Report values are filled in by the
			'CommServer before it returns the reference to the data back to the software application.

			'Sends command to controller to send the program name.
			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportProgramName(ByVal CAddress As Int16, ByVal ProgNo As Int32, ByRef PN As phxStructProgName, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			'Sends commands to Controller to report its block configuration.
			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportStationBlocks(ByVal CAddress As Int16, ByRef BP As phxStructBlockParameters, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			'Sends command to the Controller to ask for the FCP's configuration.
			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportFCPSchedule(ByVal CAddress As Int16, ByRef FCP As phxStructFCPSchedule, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			'Ask the controller for the Runtimes for a given program.
			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportFCPRuntimes(ByVal CAddress As Int16, ByVal ProgramNo As Byte, ByVal startStationNo As Int32, ByRef PRT() As phxStructFCPRuntime, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			'Sends command to the Controller asking for the contents of its schedule.
			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportSystemEvents(ByVal CAddress As Int16, ByVal Day As Byte, ByVal StartEv As Byte, ByRef SE As phxStructSystemEvents, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			Function phxStopIrrigation(ByVal CAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			''' <summary>
			''' Days is a Byte, so 255 is the most days one call can request.
			''' </summary>
			Function phxProgrammableOff(ByVal CAddress As Int16, ByVal Days As Byte, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSuspendIrrigation(ByVal CAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxCancelProgrammableOff(ByVal CAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxCancelSuspend(ByVal CAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			''' <summary>
			''' Station is Int16 here, while phxStructFCPRuntime.EventNumber and
			''' phxStructAlarmEventLog.StationNo are Int32. Station numbers above 32767 cannot be
			''' passed to this call.
			''' </summary>
			Function phxStartFCPFromStation(ByVal CAddress As Int16, ByVal Program As Byte, ByVal Station As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetSystemEventMode(ByVal CAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetFCPMode(ByVal CAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxClearDisplay(ByVal CAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxSetPauseMode(ByVal cAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxCancelPauseMode(ByVal CAddress As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			''' <summary>
			''' RunTime is Int16, so 32767 is the largest runtime that can be sent in one call.
			''' </summary>
			Function phxStartStation(ByVal CAddress As Int16, ByVal Device As Int16, ByVal RunTime As Int16, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
			Function phxStartFCPFromStep(ByVal CAddress As Int16, ByVal ProgNum As Byte, ByVal EventNo As Byte, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			'Sends command to the Controller to report back all of the active events running on all of the stations.
			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportActiveStations(ByVal CAddress As Int16, ByRef aSta As phxStructActiveStations, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			' "Report Mode Alarms" allows the software to get information on error conditions that are
			' currently acting on the controller's operations.
			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportModeAlarms(ByVal CAddress As Int16, ByRef MA As phxStructModeAlarms, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportLogs(ByVal CAddress As Int16, ByVal LogType As Byte, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			' Sends command to the controller for reading the flow rate.
			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportFlow(ByVal CAddress As Int16, ByRef CurrentFlow As Int32, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean

			''' <param name="phxStatus">An error reference that can be set if something fails in the communication between ACC and the controller</param>
			Function phxReportVersion(ByVal CAddress As Int16, ByRef veR As phxStructVersion, Optional ByRef phxStatus As AccCore.phxCommErrors = AccCore.phxCommErrors.NoError) As Boolean
		End Interface
	End Module
End Namespace
#End Region

Namespace AccCoreFramework

	Public Module AccCoreShared
		''' <summary>
		''' Returns milliseconds since Windows started, read from winmm. The underlying counter is
		''' 32 bits wide and wraps to zero about every 49.7 days (2^32 ms), so a later reading can
		''' be smaller than an earlier one.
		''' </summary>
		Public Function timeGetTime() As Long
			Return CLng(timeGetTimeNative()) And &HFFFFFFFFL
		End Function

		Private Declare Function timeGetTimeNative Lib "WINMM.DLL" Alias "timeGetTime" () As Integer
	End Module

#Region " phoenixEnums"
	''' <summary>
	''' Members start at 1, so a zero value of this type has no name.
	''' </summary>
	Friend Enum ComPortResponse
		LoopTestPassed = 1
		LoopTestTimeOut = 2
		CommPassed = 3
		CommInUse = 4
		CommPortInvalid = 5
		CommTestError = 6
	End Enum

	Public Enum CommMode
		AsynchronousMode = 0
		SynchronousMode = 1
	End Enum
#End Region

	Public Structure ETCapabilityCheck
		Dim MasterModOK As Boolean
		Dim FPOK As Boolean
		Dim ETSensorOK As Boolean
		Dim Versions As structVersion
	End Structure

	Public Enum ETReportType
		HourlyDetailData = 0
		DailySummaryData = 1
		RetrievalTimes = 2
	End Enum

	Public Structure EventData
		Dim StationNo As Int32
		Dim IsDelay As Boolean
		Dim IsSSG As Boolean
		Dim RunTime As Int32
		Dim LocalID As Int32
	End Structure

	Public Structure FCPStartTime
		Dim StartTime As Int32
		Dim StartIsOff As Boolean
	End Structure

	''' <summary>
	''' Every member except InvalidEventDate is its own bit, so they combine, for example
	''' InvalidStation Or InvalidRuntime is 6. InvalidEventDate is 0 and adds no bit, so a test with
	''' And cannot find it in a combined value.
	''' </summary>
	<Flags()> _
	Public Enum InvalidStationLogFields
		InvalidEventDate = 0
		InvalidDescription = 1
		InvalidStation = 2
		InvalidRuntime = 4
		InvalidProgram = 8
		InvalidEventID = 16
		InvalidModeID = 32
		InvalidSSG = 64
	End Enum

	''' <summary>
	''' NotApplicable is 0, so an unset field reads as NotApplicable rather than Yes or No.
	''' </summary>
	Public Enum StationWaterDeficitReconciled
		NotApplicable = 0
		Yes = 1
		No = 2
	End Enum

	Public Enum enumAlarmEventLog
		SensorStateChanged = 0
		MissedIrrigation = 1
		PowerOutage = 2
		PowerRestore = 3
		DecoderModuleFault = 4
		PumpFault = 5
		StationFault = 6
		PumpDecoderFailure = 7
		StationDecoderFailure = 8
		SensorDecoderFault = 9
		ETSensor = 10
		RTCFault = 11
		NonWaterWindowViolation = 12
		CANInitFailure = 13
		SolarSyncSensor = 14
		' Alarm codes 022 reads that follow on after the codes above.
		CustomerModifierActivated = 15
		CustomerModifierAdded = 16
		CustomerModifierDeactivated = 17
		CustomerModifierDeleted = 18
		LocalBypassActivated = 19
		LocalBypassAutoTerminated = 20
		LocalBypassDeactivated = 21
		LocalBypassExpired = 22
		LocalPmxBypassActivated = 23
		PmxBypassExpired = 24
		RemoteBypassActivated = 25
		RemoteBypassDeactivated = 26
		RemoteBypassExpired = 27
		SystemFault = 28
		SystemFaultCleared = 29
	End Enum

	Public Enum enumAlarmFailurePoint
		NotApplicable = 0
		FirstControlByte = 1
		AddressLoad = 2
		SencondControlByte = 3
		Seconds = 4
		Minutes = 5
		Hours = 6
		DayOfWeek = 7
		[Date] = 8
		Month = 9
		Year = 10
		Control = 11
		Charger = 12
		Flag = 13
	End Enum

	''' <summary>
	''' Members start at 1, so a zero value of this type has no name.
	''' </summary>
	Public Enum enumAlarmFailutreType
		Crystal = 1
		Access = 2
		ValueOutOfRange = 3
		OutOfSync = 4
	End Enum

	Public Enum enumAlarmReason
		Unknown = 0
		Overflow = 1
		Underflow = 2
		Overcurrent = 3
		Alarmed = 4
		AlarmCleared = 5
		Damaged = 6
		CommunicationFailed = 7
		ADM = 8
		Decoder = 9
		ResourceUnavailable = 10
		CommunicationRestored = 11
		ConfigurationFailed = 12
		SensorDecoderFlowTotalsFailed = 13
		SensorDecoderFlowDetailDataFailed = 14
		SensorDecoderAlarmPolling = 15
		LithiumFailure = 16
		ClockFailure = 17
		Delay = 18
		''' <summary>
		''' Unknown, not NotApplicable, is the 0 value. A freshly created phxStructAlarmEventLog
		''' reads Reason = Unknown until it is set, so NotApplicable has to be assigned explicitly.
		''' </summary>
		NotApplicable = -1
	End Enum

	Public Enum enumControllerMode
		StackOverlap = 0
		SmartStack = 1
		SSG_Smartstack = 2
	End Enum

	Public Enum enumDialPosition
		DIAL_UNKNOWN = 0
		DIAL_RUN = 1
		DIAL_SET_CURRENT_DATE_TIME = 2
		DIAL_SET_WATERING_START_TIME = 3
		DIAL_SET_STATION_RUN_TIMES = 4
		DIAL_SET_DAYS_TO_WATER = 5
		DIAL_SET_PUMP_OPERATION = 6
		DIAL_SET_CYCLE_AND_SOAK = 7
		DIAL_SET_FLOW_MONITORING = 8
		DIAL_SET_SENSOR_OPERATION = 9
		DIAL_SET_PROGRAM_OVERLAP_OPTIONS = 10
		DIAL_SET_STATION_AND_PROGRAM_NAMES = 11
		DIAL_HISTORICAL_DATA = 12
		DIAL_ADVANCED_FEATURES = 13
		DIAL_MANUAL_OPERATION = 14
		DIAL_SYSTEM_OFF = 15
	End Enum

	Public Enum enumETMode
		IMMS_ET = 0
		SolarSync = 1
	End Enum

	Public Enum enumETSensorType
		ETRain = 0
		ETTemp = 1
		ETWind = 2
	End Enum

	Public Enum enumETSensorValues
		ETAccumulation = 0
		Solar = 1
		AirTemp = 2
		Humidity = 3
		Wind = 4
		Rain = 5
	End Enum

	Public Enum enumFlowCategory
		FieldController = 0
		Program = 1
		SSG = 2
		Station = 3
	End Enum

	''' <summary>
	''' These values sit at the top of the unsigned 16-bit range, where 65535 is the largest UInt16.
	''' UseLearnedFlow is 0, which is the value of an unset field.
	''' </summary>
	Public Enum enumLearnedFlow
		UseLearnedFlow = 0
		IgnoreFlowData = 65519
		FlowNotMonitored = 65520
		FlowNotLearned = 65535
		' The designations 013 ACCComManager reads and writes under their other names
		NewFlow = FlowNotLearned
		Delete = IgnoreFlowData
		OnMaintenance = FlowNotMonitored
		LearnNormal = UseLearnedFlow
		LearnUnDef = FlowNotLearned
	End Enum

	''' <summary>
	''' No member is 0, so a zero-initialised field of this type matches none of them.
	''' </summary>
	Public Enum enumLogType
		SystemEventLog = 1
		StationEventLog = 2
		AlarmEventLog = 3
		' 022's alarms name the logs by their contents; Basic is any other log type, above the three.
		System = SystemEventLog
		Communication = StationEventLog
		Alarm = AlarmEventLog
		Basic = 4
	End Enum

	Public Enum enumModeID
		NotApplicable = 0
		AutoProgramMode = 1
		SystemAutoEventMode = 2
		ManualProgramMode = 3
		CustomManualProgramMode = 4
		ManualOneStationMode = 5
		SystemManualEventMode = 6
		MaintenanceRadioManualProgramMode = 7
		MaintenanceRadioManualSSGMode = 8
		MaintenanceRadioManualSingleStationMode = 9
		ICRManualProgramMode = 10
		ICRManualSingleStationMode = 11
		ManualETSystemProgramMode = 12
		ManualETSystemSingleStationMode = 13
		LearnStationFlowMode = 14
		TestMode = 15
		' Modes that have no program (RenvaVio ctlStationActivity)
		BlockedMode = 16
		ExitMode = 17
		ManualMode = 18
		MeterOnMode = 19
		UTCMode = 20
		' The manual-run names 013 ACCComManager reads station logs under
		manualrun_ssg = MaintenanceRadioManualSSGMode
		manualrun_timed = MaintenanceRadioManualSingleStationMode
	End Enum

	Public Enum enumModuleTypes
		MasterModule = 0
		CommModule = 1
		HardwireInterfaceModule = 2
		ETModule = 3
		Station = 4
		ADM = 5
		ADMAuxilliary = 6
		' The names 013 ACCComManager reports module versions under
		AdMirrSlave = ADM
		AdMirrAux = ADMAuxilliary
		Slave = Station
		ATDMSBus = 7
		ATDMSMirror = 8
	End Enum

#Region " phxStructSchedule & Supporting Enums"
	'phxHelperEnums - Supporting enumeration types for the schedules
	Public Enum enumOddEvenType
		''' <summary>
		''' A zero-initialised value is EvenDays, not None, so None has to be set explicitly.
		''' </summary>
		EvenDays = 0
		OddDays = 1
		None = 2
	End Enum

	Public Enum enumPHXDaySchedule
		DayOfWeek = 0
		Unused = 1
		Interval = 2
		AlwaysIrrigate = 3
		ManualOnly = 4
	End Enum

	''' <summary>
	''' Values 1 and 2 line up with enumSensorOperation, but 0 is Ignore here and TurnProgramOff
	''' there. A cast between the two enums therefore changes what 0 means.
	''' </summary>
	Public Enum enumPHXSensorOperation
		Ignore = 0
		Suspend = 1
		Pause = 2
	End Enum

	Public Enum enumPHXTimeSchedule
		' 0 = Auto
		Auto = 0
		' 1 = Repeat Start and End Times
		RepeatStartEndTimes = 1
		' 2 = Repeat Start and Number of Cycles
		RepeatStartimeNumberCycles = 2
		' 3 = Sensor Initiated Multi Cycle
		SensorInitiatedActive = 3
		' 4 = Sensor Initiated, run once
		SensorInitiatedRunOnce = 4
	End Enum
#End Region

	Public Enum enumPMVLocation
		OnMasterModule = 0
		OnSensorDecoder = 1
	End Enum

	Public Enum enumPMVState
		NormallyClosed = 0
		NormallyOpen = 1
	End Enum

	''' <summary>
	''' The value 2 is skipped and NotSet is 3. A zero-initialised value therefore reads as PortA
	''' rather than NotSet.
	''' </summary>
	Public Enum enumPortDesignation
		PortA = 0
		PortB = 1
		NotSet = 3
	End Enum

	Public Enum enumProgramMode
		Stack = 0
		Overlap = 1
		Disabled = Stack
	End Enum

	Public Enum enumResponseMode
		FullResponse = 0
		PartialReponse = 1
		NoResponse = 2
		ModeFixThenFix = 3
	End Enum

	Public Enum enumScheduleType
		DayOfWeek = 0
		OddEven = 1
		Interval = 2
	End Enum

	Public Enum enumSeasonAdjustType
		Normal = 0
		GlobalSeasonAdjust = 1
		SolarSyncSeasonAdjust = 2
	End Enum

	''' <summary>
	''' ETRain, ETTemp and ETWind are 3 to 5 here but 0 to 2 in enumETSensorType, and SolarSyncRain
	''' and SolarSyncTemp are 6 and 7 here but 0 and 1 in enumSolarSyncType. Convert between these
	''' enums by member, because a plain cast keeps the number and lands on a different name.
	''' </summary>
	Public Enum enumSensorLocationType
		Controller = 0
		ADM1 = 1
		ADM2 = 2
		ETRain = 3
		ETTemp = 4
		ETWind = 5
		SolarSyncRain = 6
		SolarSyncTemp = 7
		' Decoder sensor roles (013 ACCComManager)
		enumSensorLocationType_Off = 8
		enumSensorLocationType_Generic = 9
		enumSensorLocationType_HighFlow = 10
		enumSensorLocationType_FlowSensor = 11
		enumSensorLocationType_LowFlow = 12
		enumSensorLocationType_Moisture = 13
	End Enum

	Public Enum enumSensorOperation
		TurnProgramOff = 0
		SuspendProgram = 1
		PauseProgram = 2
		' The names 013 ACCComManager gives the same actions (Leave = the ignore value 0)
		Leave = TurnProgramOff
		Skip = SuspendProgram
	End Enum

	Public Enum enumSensorType
		NoSensor = 0
		HFSFCT100 = 1
		HFSFCT150 = 2
		HFSFCT158 = 3
		HFSFCT200 = 4
		HFSFCT208 = 5
		HFSFCT250 = 6
		HFSFCT258 = 7
		HFSFCT300 = 8
		HFSFCT308 = 9
		HFSFCT400 = 10
		OTHER = 11
		K_Factor = OTHER
	End Enum

	''' <summary>
	''' This is a separate enum from enumSensorType above, and values 0 to 5 exist in both under
	''' different names. phxStructAlarmEventLog.SensorType uses this one, so an unset field there
	''' reads as Click.
	''' </summary>
	Public Enum enumSensorTypes
		Click = 0
		Pulse = 1
		Analog = 2
		ETSensorRain = 3
		ETTemperature = 4
		ETSensorWind = 5
	End Enum

	''' <summary>
	''' Each step is 10 percent, so percent = 50 + 10 × value: 5 is 100 percent and 10 is 150
	''' percent. No member is 0.
	''' </summary>
	Public Enum enumSolarSyncAdjustSettings
		Adjust60percent = 1
		Adjust70percent = 2
		Adjust80percent = 3
		Adjust90percent = 4
		Adjust100percent = 5
		Adjust110percent = 6
		Adjust120percent = 7
		Adjust130percent = 8
		Adjust140percent = 9
		Adjust150percent = 10
	End Enum

	''' <summary>
	''' Regions are numbered from 1, so a zero value names no region.
	''' </summary>
	Public Enum enumSolarSyncRegions
		Region1 = 1
		Region2 = 2
		Region3 = 3
		Region4 = 4
	End Enum

	Public Enum enumSolarSyncType
		SolarSyncRain = 0
		SolarSyncTemp = 1
	End Enum

	Public Enum enumStationEventLog
		IrrigationDelayedSystemPause = 0
		MissedIrrigationSystemSuspend = 1
		IrrigationDelayedSensorPause = 2
		MissedIrrigationSensorSuspend = 3
		MissedIrrigationNoWaterWindowViolation = 4
		IrrigationCompleted = 5
		IrrigationDelayedSoaking = 6
		IrrigationInterrupted = 7
		CannotStartInsufficientResources = 8
		IrrigationStoppedOverload = 9
		IrrigationStopped = 10
		IrrigationStoppedManualStationChange = 11
		IrrigationDelayedFlowPause = 12
		MissedIrrigationADMFaultSuspend = 13
		IrrigationStoppedDecoderCommunicationFailure = 14
		' Events that the event log readers (IMSCore, IMMSACCComm) name, after the ACC codes above
		ControllerLockout = 15
		UnLockDown = 16
		Lockdown = 17
		Drop_Default = 18
		Drop_Local = 19
		Drop_Custom = 20
		Drop_Timeout = 21
		Drop_MMS = 22
		DefaultPlanChange = 23
		NoLocalData = 24
		AlternatePlan = 25
		LostOscillatorLock = 26
		OscillatorLockAcquired = 27
		TypeChange = 28
		StartOfTheFlasherPlan = 29
		programruntimecomplete = 30
		manualruncomplete = 31
		customrevstart = 32
		customrevstartcomplete = 33
		customrev_custommanualprogstart = 34
		customrev_custommanualprogcomplete = 35
	End Enum

	Public Enum enumStationMode
		AllModes = 0
		FCPAutomatic = 1
		FCPSemiAutomatic = 2
		Preset = 3
		SystemEvent = 4
		SystemManualEvent = 5
		ManualSequentialEvent = 6
		ManulSimulEvent = 7
		MaintRadioBlock = 8
		MaintRadioStation = 9
		Test = 10
		ManualSequentialManualSimulEvents = 11
	End Enum

	'Events that show up on a controller's system event log
	Public Enum enumSystemEventLog
		EasyRetrieveProgramsRestored = 0
		FCPResetByCentral = 1
		OffModeSetAtController = 2
		RunModeSetAtController = 3
		ProgrammableOffSetAtController = 4
		PauseModeSetAtController = 5
		PauseModeCancelledAtController = 6

		OffModeSetByCentral = 7
		RunModeSetByCentral = 8
		ProgrammableOffSetByCentral = 9
		PauseModeSetByCentral = 10
		PauseModeCancelledByCentral = 11
		SuspendModeSetByCentral = 12
		SuspendModeCancelledByCentral = 13
		ProgrammableShutdownTimedOut = 14
		PauseTimedOut = 15
		NoWaterWindowViolation = 16

		MemoryCorruptedResetToDefaults = 17
		AllDataResetAtController = 18
		LogsResetAtController = 19
		FlowTotalsResetAtController = 20
		AllProgramDataResetAtController = 21
		NamesResetAtController = 22

		IrrigationStoppedByCentral = 23
		IrrigationStoppedByMaintRadio = 24
		PauseModeSetByMaintRadio = 25
		PauseModeCancelledByMaintRadio = 26

		FCPModeSetAtController = 27
		SystemEventModeSetByUser = 28
		FCPModeSetByCentral = 29
		SystemEventModeSetByCentral = 30
		ProgrammableOffCancelledAtController = 31

		CustomManualProgramResetByCentral = 32
		AllFCPsResetByCentral = 33
		AllCustomManualsResetByCentral = 34

		AllStationDataResetByCentral = 35
		AllSSGDataResetByCentral = 36
		AllPMVDataResetByCentral = 37
		AllSensorDataResetByCentral = 38
		AllFlowSensorDataResetByCentral = 39
		FlowAccumulatorsResetByCentral = 40
		FlowTotalsResetByCentral = 41
		TimeDateChangedByUser = 42
		TimeDateChangedByCentral = 43
		SolarSyncChangedSeasonalAdjustValue = 44
		IrrigationStoppedByICR = 45
		UserChangedSolarSyncSetup = 46
		' Events that the event log readers (IMSCore, IMMSACCComm) name, after the ACC codes above
		Err_01_FlashDownloadCorruptfile_Comp = 47
		Err_02_FlashDownloadNoCorruptFile_Incomp = 48
		Err_03_PowerFailure_StartProgram = 49
		Err_04_PowerFailure_Shutdown = 50
		Err_05_ControllerResetWatchdogtimeout = 51
		Err_06_TimeCorrectionLostVerification = 52
		Err_07_InternalHighTemp = 53
		Err_08_UnauthAccessDetected = 54
		Err_09_RAMChecksumFailure_Dynamic = 55
		Err_10_RAMChecksumFailure_Static = 56
		Err_11_BatteryFailure = 57
		Err_12_BatteryWarningLevel = 58
		Err_13_BatteryOK = 59
		Err_14_FCMInternalError = 60
		Err_15_FCMGeneratedError = 61
		Err_16_FCMNoCurrentTime = 62
		Err_17_FCMNoConfigurationData = 63
		Err_18_OSMNoDiskSpace = 64
		Err_19_OSMCanNotWriteArchiveFile = 65
		Err_20_OSMArchiveFileCorrupt = 66
		Err_21_FCMCheckTableRequestCommand = 67
		Err_22_OSMInvalidSystemMemoryRequest = 68
		Err_23_OSMUnexpectedScreenSelect = 69
		Err_24_OSMINVALIDMSGSVGSensor = 70
		Err_25_OSMSensorSelectedforCurrentScreen = 71
		Err_26_OSMInvalidSensorPickedfromMap = 72
		Err_27_OSMNotEnoughDisplayMemory = 73
		Err_28_OSMInvalidStationMsgtoFND = 74
		Err_29_OSMInvalidStationMsgSequence = 75
		Err_30_FCMCheckTableNunber = 76
		Achv_01_FlashDownload_Comp = 77
		Err_31_FlashDownloadIncomplete = 78
		Err_32_SMNoTCPConnection = 79
		Err_33_SMInvalidMessageToIPC = 80
		Err_34_ECMINVALIDMSGETHLINK = 81
		Achv_02_SMMsgETHLinkFromNODER = 82
		Err_36_SMInvalidMsgETHLinktoNODER = 83
		Err_37_LCMInvalidMsgLCMtoFCM = 84
		Err_38_LCMInvalidMsgLCMtoSM = 85
		Err_39_LCMInvalidMsgLCMFromSM = 86
		Err_40_LCMInvalidMsgLCMToLoop = 87
		Err_41_LCMInvalidMsgLCMFromLoop = 88
		Err_42_DrivewayControlCanNotActivateOutput = 89
		Err_43_DrivewayControlKeypadCanNotTalk = 90
		Err_44_DrivewayControlInputArrayFailure = 91
		Err_45_DrivewayControlDatabaseNotDownloaded = 92
		Err_46_DrivewayControlConfigurationFileCorrupt = 93
		mammodeexit = 94
		mammodetimeout = 95
		manualrun_start = 96
		manualstp_start = 97
		syncfinished = 98
	End Enum

#Region " phxStructures"
	'A lighter-weight structure that returns just the list of active stations and mode alarms
	Public Structure phxStructActiveStations
		'When these data are valid
		Dim TimeStamp As Int32

		'Mode and system alarms
		Dim ModeAlarm As phxStructModeAlarms

		'Count of active station numbers
		Dim StationCount As Byte

		'A list of Active Station numbers.
		'If a station has not been set, it is marked as a 0.
		Dim ActiveStations() As Int32
	End Structure

	Public Structure phxStructAlarmEventLog
		Dim EventDate As Date
		Dim Description As enumAlarmEventLog
		Dim Reason As enumAlarmReason
		''' <summary>
		''' ProgramNo is a Byte here but an Int32 in phxStructControllerEventLog, so program numbers
		''' above 255 only fit the latter.
		''' </summary>
		Dim ProgramNo As Byte
		Dim ModeID As enumModeID
		Dim StationNo As Int32
		Dim BlockNo As Int32
		Dim SensorType As enumSensorTypes
	End Structure

	'phxStructBlockParameters - entire block programming for a station
	Public Structure phxStructBlockParameters
		''' <summary>
		''' Count is a Byte, so at most 255 blocks can be stated. It is stored apart from Blk, and
		''' nothing here ties it to Blk's length.
		''' </summary>
		Dim Count As Byte
		Dim Blk() As phxStructSingleBlock
	End Structure

	Public Structure phxStructContactInfo
		Dim Line1 As String
		Dim Line2 As String
		Dim Line3 As String
		Dim Line4 As String
	End Structure

	Public Structure phxStructControllerEventLog
		Dim EventDate As Date
		Dim Description As enumSystemEventLog
		Dim ProgramNo As Int32
		Dim ChangedTime As Date
		Dim MAMTime As Int32
	End Structure

	''' <summary>
	''' Under binary serialization the field names are part of the stored form. Renaming or removing
	''' a field here breaks reading data that was written before the change.
	''' </summary>
	<Serializable()> _
	Public Structure phxStructEventModeGlobals
		Dim CurrentDate As Date  'The controller's current Date and time.
		Dim SysDayChangeHour As Byte ' The hour that the controller change to next day.
		Dim FCPDayChangeHour As Byte ' The hour that the controller's FCP program will change to next day.
		Dim TwentyFourHourMode As Boolean 'When set, the controller will be displaying its date time fields in 24 hour time.
		Dim UseDaylightSaving As Boolean
		Dim UseMetric As Boolean 'Tell the controller to use metric units instead of english.
		Dim UseEventMode As Boolean 'True if the controller is being managed in event mode, false if it is being managed in Fixed cycle mode
		Dim CurrentETAPDay As Byte ' Current Day of the ET Accumulation day reference
		Dim MaxETAPDay As Byte
		Dim ResponseMode As enumResponseMode
		Dim ReportInterval As Byte
		Dim FirmwareVersion As Int32
		Dim EngineeringRevision As Byte
		Dim NumberOfStations As Int32
		Dim SuspendMode As Boolean 'True if controller is in suspend mode
		Dim PauseMode As Boolean 'True if controller is in pause mode.
		''' <summary>
		''' This is a Byte, not a Boolean like SuspendMode and PauseMode, so it can hold values
		''' other than 0 and 1.
		''' </summary>
		Dim SensorDecAlarmsOn As Byte ' Is the sensor decoder alarm on.
		Dim ProgrammedShutdownDays As Byte
		Dim ProgrammedShutdownActive As Boolean
		Dim ControllerDialOff As Boolean
		''' <summary>
		''' For example, 85 means 85 percent, not 0.85.
		''' </summary>
		Dim GlobalSeasonalAdjust As Int32  'Percent as whole number.
		Dim DialPosition As enumDialPosition
		Dim StackMode As enumControllerMode

		Dim StackThreshold As Byte
		Dim SSGThreshold As Byte

		Dim WateringEndTime As Integer
		Dim Language As Byte
	End Structure

	'phxStructFCPRuntime
	Public Structure phxStructFCPRuntime
		Dim EventNumber As Int32		'Number of the station/event in the schedule
		''' <summary>
		''' For example, 90 is a minute and a half.
		''' </summary>
		Dim Runtime As Int32			'Runtime in seconds for the station/event
		''' <summary>
		''' When True, EventNumber is the first event of the block rather than a single station.
		''' </summary>
		Dim IsBlock As Boolean			'True if the event is a block that starts with the event number, else false
		Dim IsDelay As Boolean			'True if the event is a delay station
	End Structure

	'phxStructFCPSchedule - programming for a Fixed Cycle Program or a Semi-Automatic Program.
	Public Structure phxStructFCPSchedule
		''' <summary>
		''' ProgramNo is Int16 here, but the interface passes program numbers as Byte
		''' (phxSetFCPRuntimes, phxStopProgram). A value above 255 cannot be carried into those
		''' calls.
		''' </summary>
		Dim ProgramNo As Int16

		Dim TimeScheduleType As enumPHXTimeSchedule

		Dim RepeatingStartTime As Int32
		Dim RepeatingEndTime As Int32
		Dim RepeatingCycles As Byte
		Dim SensorNumber As Byte

		''' <summary>
		''' The ten start times are fixed fields rather than an array, so code that walks them must
		''' name each one, and adding an eleventh means adding a field.
		''' </summary>
		Dim StartTime1 As Int32
		Dim StartTime2 As Int32
		Dim StartTime3 As Int32
		Dim StartTime4 As Int32
		Dim StartTime5 As Int32
		Dim StartTime6 As Int32
		Dim StartTime7 As Int32
		Dim StartTime8 As Int32
		Dim StartTime9 As Int32
		Dim StartTime10 As Int32


		''' <summary>
		''' The seven day flags and DOWwaterDays are separate fields, and nothing here keeps them in
		''' step.
		''' </summary>
		Dim Sunday As Boolean
		Dim Monday As Boolean
		Dim Tuesday As Boolean
		Dim Wednesday As Boolean
		Dim Thursday As Boolean
		Dim Friday As Boolean
		Dim Saturday As Boolean
		Dim DaySchedType As enumPHXDaySchedule
		Dim DOWwaterDays As Int32
		''' <summary>
		''' IntervalLength and IntervalNextWater are Bytes, so neither can exceed 255.
		''' </summary>
		Dim IntervalLength As Byte
		Dim IntervalNextWater As Byte

		Dim GlobalAdjustActive As Boolean
		Dim StationDelay As Byte

	End Structure

	Public Structure phxStructFlowSensor
		Dim SensorPort As Byte
		Dim KFactor As Single
		Dim Offset As Single
	End Structure
#End Region

End Namespace
