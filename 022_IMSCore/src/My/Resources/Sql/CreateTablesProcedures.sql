-- IMMS database: every table, view and stored procedure the program uses.
-- DBCreation and SQLVersionUpdate cut this script into batches at each separator line and run it on every
-- version check, so each batch leaves an existing object (and its rows) as it is, or drops
-- and recreates a view or procedure.
IF OBJECT_ID(N'dbo.Systems', N'U') IS NULL
CREATE TABLE [dbo].[Systems] (
    [SystemID] int IDENTITY(1,1) NOT NULL,
    [SystemName] nvarchar(50) NULL,
    [BaseUnitPort] int NULL,
    [ModemPort] int NULL,
    [SyncPeriod] int NULL,
    [SyncStartTime] datetime NULL,
    [LastSyncDate] datetime NULL,
    [LastSyncTime] datetime NULL,
    [SpecialistName] nvarchar(100) NULL,
    [SpecialistAccount] nvarchar(100) NULL,
    [SpecialistAddress] nvarchar(100) NULL,
    [SpecialistPhone] nvarchar(30) NULL,
    [SpecialistFax] nvarchar(30) NULL,
    [SpecialistEmail] nvarchar(100) NULL,
    [AccHardwirePort] int NULL,
    [AlarmSyncPeriod] int NULL,
    [AlarmSyncStartTime] datetime NULL,
    [LastAlarmSyncDate] datetime NULL,
    [LastAlarmSyncTime] datetime NULL,
    [WaterFlowUnit] int NULL,
    [BackupTime] datetime NULL,
    [GetFlowTotalsAtAlarmSync] bit NULL,
    [RootMapURI] nvarchar(500) NULL,
    CONSTRAINT [PK_Systems] PRIMARY KEY ([SystemID])
)
GO
IF OBJECT_ID(N'dbo.SystemValues', N'U') IS NULL
CREATE TABLE [dbo].[SystemValues] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ItemKey] nvarchar(50) NOT NULL,
    [ItemValue] nvarchar(255) NULL,
    CONSTRAINT [PK_SystemValues] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.Locations', N'U') IS NULL
CREATE TABLE [dbo].[Locations] (
    [LocationID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [SystemID] int NULL,
    [LocationName] nvarchar(50) NULL,
    [RFID] int NULL,
    [Description] nvarchar(255) NULL,
    [WaterFlow] float NULL,
    [WaterFlowUnits] int NULL,
    [CommType] int NULL,
    [PhoneNumber] nvarchar(50) NULL,
    [RepairFlag] bit NULL,
    [DamagedDate] datetime NULL,
    [DamagedTime] datetime NULL,
    [StartFlag] bit NULL,
    [SiteType] int NULL,
    [UseWriteDelay] bit NULL,
    [CommEnabled] bit NULL,
    [MapID] int NULL,
    [IPAddress] nvarchar(45) NULL,
    [IPPort] int NULL,
    [ComPort] int NULL,
    CONSTRAINT [PK_Locations] PRIMARY KEY ([LocationID])
)
GO
IF OBJECT_ID(N'dbo.Controllers', N'U') IS NULL
CREATE TABLE [dbo].[Controllers] (
    [ControllerID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [LocationID] int NULL,
    [ControllerName] nvarchar(50) NULL,
    [Description] nvarchar(255) NULL,
    [Type] int NULL,
    [NumberOfStations] int NULL,
    [WaterFlow] float NULL,
    [WaterFlowUnits] int NULL,
    [Sensor1Response] int NULL,
    [Sensor1Type] int NULL,
    [Sensor1TriggerDelay] int NULL,
    [Sensor1ShutdownTime] int NULL,
    [Sensor2Response] int NULL,
    [Sensor2Type] int NULL,
    [Sensor2TriggerDelay] int NULL,
    [Sensor2ShutdownTime] int NULL,
    [Sensor3Response] int NULL,
    [Sensor3Type] int NULL,
    [Sensor3TriggerDelay] int NULL,
    [Sensor3ShutdownTime] int NULL,
    [Sensor4Response] int NULL,
    [Sensor4Type] int NULL,
    [Sensor4TriggerDelay] int NULL,
    [Sensor4ShutdownTime] int NULL,
    [SeasonAdjust] int NULL,
    [ValveDelay] int NULL,
    [RepairFlag] bit NULL,
    [DamagedDate] datetime NULL,
    [DamagedTime] datetime NULL,
    [NewICCFlag] bit NULL,
    [PMV1SettingType] int NULL,
    [PMV2SettingType] int NULL,
    [ControllerAddress] int NULL,
    [IsMasterACC] int NULL,
    [PMV1LocationType] int NULL,
    [PMV2LocationType] int NULL,
    [ContactInfo1] nvarchar(100) NULL,
    [ContactInfo2] nvarchar(100) NULL,
    [ContactInfo3] nvarchar(100) NULL,
    [ContactInfo4] nvarchar(100) NULL,
    [RetrievedTime] datetime NULL,
    [UseDaylightSavingsTime] bit NULL,
    [PowerState] bit NULL,
    [RainOffDays] int NULL,
    [OffDate] datetime NULL,
    [UpdateDate] datetime NULL,
    [UpdateTime] datetime NULL,
    [KillFlag] bit NULL,
    [ModifiedFlag] bit NULL,
    [ACCMode] int NULL,
    [MaxRunningPrograms] int NULL,
    [SmartStackSSGMode] int NULL,
    [CommEnabled] bit NULL,
    [ETSourceID] int NULL,
    [IsETConnected] bit NULL,
    [RainShreshold] decimal(8, 2) NULL,
    [WindShreshold] decimal(8, 2) NULL,
    [TempShreshold] decimal(8, 2) NULL,
    [LastETRetrieveTime] datetime NULL,
    [ETMode] int NULL,
    [ETCoast] decimal(10, 4) NULL,
    [ETManual] decimal(10, 4) NULL,
    [LastETAccumulation] decimal(10, 4) NULL,
    [LastRainAccumulation] decimal(10, 4) NULL,
    [ETAccumulationSinceLastETSync] decimal(10, 4) NULL,
    [RainAccumulationSinceLastETSync] decimal(10, 4) NULL,
    [LockWithETSource] bit NULL,
    [FirmwareVersion] int NULL,
    [EngineeringVersion] int NULL,
    [DepletionPercentage] int NULL,
    [ETRateMinMaxEnforced] bit NULL,
    [ETRateMin] decimal(8, 2) NULL,
    [ETRateMax] decimal(8, 2) NULL,
    [SendContactInfo] bit NULL,
    [SendPMVSettings] bit NULL,
    [MapID] int NULL,
    CONSTRAINT [PK_Controllers] PRIMARY KEY ([ControllerID])
)
GO
IF OBJECT_ID(N'dbo.Stations', N'U') IS NULL
CREATE TABLE [dbo].[Stations] (
    [StationID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [ControllerID] int NULL,
    [StationName] nvarchar(50) NULL,
    [SafeName] nvarchar(50) NULL,
    [WaterFlow] real NULL,
    [WaterFlowUnits] int NULL,
    [MasterValve] bit NULL,
    [CycleTime] int NULL,
    [SoakTime] int NULL,
    [ActiveFlag] bit NULL,
    [ModifiedFlag] bit NULL,
    [Delay] int NULL,
    [Limit] int NULL,
    [MV2] bit NULL,
    [DecPF] int NULL,
    [FlowDesignation] int NULL,
    [PlantID] int NULL,
    [Maturity] int NULL,
    [Slope] int NULL,
    [SunExposure] int NULL,
    [SoilType] int NULL,
    [SprinklerType] int NULL,
    [PrecipRate] decimal(18, 2) NULL,
    [Deficit] decimal(18, 2) NULL,
    [Program] int NULL,
    [ETAdjustPct] int NULL,
    [ETAmount] decimal(18, 2) NULL,
    [Efficiency] decimal(18, 2) NULL,
    [SlopePct] int NULL,
    [CycleSoadMode] int NULL,
    [SendStationParameters] bit NULL,
    CONSTRAINT [PK_Stations] PRIMARY KEY ([StationID])
)
GO
IF OBJECT_ID(N'dbo.SSGs', N'U') IS NULL
CREATE TABLE [dbo].[SSGs] (
    [SSGID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [ControllerID] int NULL,
    [Flow] real NULL,
    [SSGName] nvarchar(50) NULL,
    [SafeName] nvarchar(50) NULL,
    [WaterFlowUnits] int NULL,
    [CycleTime] int NULL,
    [SoakTime] int NULL,
    [DecPF] int NULL,
    [Delay] int NULL,
    [Limit] int NULL,
    [MV2] bit NULL,
    [MasterValve] bit NULL,
    [PlantID] int NULL,
    [Maturity] int NULL,
    [Slope] int NULL,
    [SunExposure] int NULL,
    [SoilType] int NULL,
    [SprinklerType] int NULL,
    [PrecipRate] decimal(8, 2) NULL,
    [Deficit] decimal(8, 2) NULL,
    [ProgramIndex] int NULL,
    [ETAdjustPct] int NULL,
    [Efficiency] decimal(8, 2) NULL,
    [CycleSoakMode] int NULL,
    [SendSSGParameters] bit NULL,
    CONSTRAINT [PK_SSGs] PRIMARY KEY ([SSGID])
)
GO
IF OBJECT_ID(N'dbo.SSGMembers', N'U') IS NULL
CREATE TABLE [dbo].[SSGMembers] (
    [SSGMemberID] int IDENTITY(1,1) NOT NULL,
    [SSGID] int NULL,
    [StationID] int NULL,
    [ControllerID] int NULL,
    CONSTRAINT [PK_SSGMembers] PRIMARY KEY ([SSGMemberID])
)
GO
IF OBJECT_ID(N'dbo.Programs', N'U') IS NULL
CREATE TABLE [dbo].[Programs] (
    [ProgramID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [ControllerID] int NULL,
    [EveryOtherDay] bit NULL,
    [WeekDay] bit NULL,
    [Interval] bit NULL,
    [Odd] bit NULL,
    [Even] bit NULL,
    [Sunday] bit NULL,
    [Monday] bit NULL,
    [Tuesday] bit NULL,
    [Wednesday] bit NULL,
    [Thursday] bit NULL,
    [Friday] bit NULL,
    [Saturday] bit NULL,
    [IntervalDays] int NULL,
    [FirstDate] datetime NULL,
    [ModifiedFlag] bit NULL,
    [SeasonAdjust] int NULL,
    [StartMode] int NULL,
    [SeasonAdjustMode] int NULL,
    [Name] nvarchar(50) NULL,
    [SafeName] nvarchar(50) NULL,
    [StationDelay] int NULL,
    [IntervalOnOffPattern] nvarchar(50) NULL,
    [OddEvenOnOffPattern] nvarchar(50) NULL,
    [IntervalOddEvenExclusion] int NULL,
    [IsETProgram] bit NULL,
    [SendHeader] bit NULL,
    [SendRuntimes] bit NULL,
    [SendProgramName] bit NULL,
    CONSTRAINT [PK_Programs] PRIMARY KEY ([ProgramID])
)
GO
IF OBJECT_ID(N'dbo.RunTimes', N'U') IS NULL
CREATE TABLE [dbo].[RunTimes] (
    [RunTimeID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [ProgramID] int NULL,
    [RunTime] int NULL,
    [X10] bit NULL,
    [ModifiedFlag] bit NULL,
    [SSGID] int NULL,
    CONSTRAINT [PK_RunTimes] PRIMARY KEY ([RunTimeID])
)
GO
IF OBJECT_ID(N'dbo.RunTimesSSGs', N'U') IS NULL
CREATE TABLE [dbo].[RunTimesSSGs] (
    [RunTimeID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [ProgramID] int NULL,
    [RunTime] int NULL,
    [ModifiedFlag] bit NULL,
    [SSGID] int NULL,
    CONSTRAINT [PK_RunTimesSSGs] PRIMARY KEY ([RunTimeID])
)
GO
IF OBJECT_ID(N'dbo.StartTimes', N'U') IS NULL
CREATE TABLE [dbo].[StartTimes] (
    [StartTimeID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [ProgramID] int NULL,
    [StartTime] nvarchar(10) NULL,
    [ModifiedFlag] bit NULL,
    CONSTRAINT [PK_StartTimes] PRIMARY KEY ([StartTimeID])
)
GO
IF OBJECT_ID(N'dbo.CustomManuals', N'U') IS NULL
CREATE TABLE [dbo].[CustomManuals] (
    [CustomManualID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [Name] nvarchar(50) NULL,
    [SafeName] nvarchar(50) NULL,
    [ControllerID] int NULL,
    [UseStationCycleAndSoak] bit NULL,
    CONSTRAINT [PK_CustomManuals] PRIMARY KEY ([CustomManualID])
)
GO
IF OBJECT_ID(N'dbo.CustomManualEvents', N'U') IS NULL
CREATE TABLE [dbo].[CustomManualEvents] (
    [EventID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [CustomManualID] int NULL,
    [StationID] int NULL,
    [SSGID] int NULL,
    [Runtime] int NULL,
    CONSTRAINT [PK_CustomManualEvents] PRIMARY KEY ([EventID])
)
GO
IF OBJECT_ID(N'dbo.NonWaterWindows', N'U') IS NULL
CREATE TABLE [dbo].[NonWaterWindows] (
    [NonWWID] int IDENTITY(1,1) NOT NULL,
    [DeviceID] int NULL,
    [DeviceType] int NULL,
    [StartTime] datetime NULL,
    [EndTime] datetime NULL,
    [Repeat] int NULL,
    [Note] nvarchar(255) NULL,
    CONSTRAINT [PK_NonWaterWindows] PRIMARY KEY ([NonWWID])
)
GO
IF OBJECT_ID(N'dbo.ACCNonWaterWindows', N'U') IS NULL
CREATE TABLE [dbo].[ACCNonWaterWindows] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ProgramID] int NULL,
    [ControllerID] int NULL,
    [Notes] nvarchar(255) NULL,
    [StartTime] datetime NULL,
    [EndTime] datetime NULL,
    [DailySchedule] nvarchar(50) NULL,
    [ReferenceDate] datetime NULL,
    [InUse] bit NULL,
    CONSTRAINT [PK_ACCNonWaterWindows] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.OffDates', N'U') IS NULL
CREATE TABLE [dbo].[OffDates] (
    [OffDateID] int IDENTITY(1,1) NOT NULL,
    [DeviceID] int NULL,
    [DeviceType] int NULL,
    [Date] datetime NULL,
    [Note] nvarchar(255) NULL,
    [Recurrence] int NULL,
    CONSTRAINT [PK_OffDates] PRIMARY KEY ([OffDateID])
)
GO
IF OBJECT_ID(N'dbo.Notes', N'U') IS NULL
CREATE TABLE [dbo].[Notes] (
    [NoteID] int IDENTITY(1,1) NOT NULL,
    [Date] datetime NULL,
    [Message] nvarchar(1000) NULL,
    [Recurrence] int NULL,
    CONSTRAINT [PK_Notes] PRIMARY KEY ([NoteID])
)
GO
IF OBJECT_ID(N'dbo.Events', N'U') IS NULL
CREATE TABLE [dbo].[Events] (
    [EventID] int IDENTITY(1,1) NOT NULL,
    [Description] nvarchar(255) NULL,
    CONSTRAINT [PK_Events] PRIMARY KEY ([EventID])
)
GO
IF OBJECT_ID(N'dbo.Alarms', N'U') IS NULL
CREATE TABLE [dbo].[Alarms] (
    [AlarmID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [ControllerID] int NULL,
    [LocationID] int NULL,
    [Type] int NULL,
    [Date] datetime NULL,
    [StartTime] datetime NULL,
    [Duration] int NULL,
    [CompleteFlag] bit NULL,
    [NotReadFlag] bit NULL,
    [ACCProgramID] int NULL,
    [ACCDescriptionCode] int NULL,
    [ACCReasonCode] int NULL,
    [ACCModeCode] int NULL,
    [LogType] int NULL,
    [Address] int NULL,
    [AddressType] int NULL,
    [ProgramIndex] int NULL,
    [FacepackFirmwareVersion] int NULL,
    [FacepackEngineeringVersion] int NULL,
    [SSGNumber] int NULL,
    CONSTRAINT [PK_Alarms] PRIMARY KEY ([AlarmID])
)
GO
IF OBJECT_ID(N'dbo.HistoricalEvents', N'U') IS NULL
CREATE TABLE [dbo].[HistoricalEvents] (
    [HistID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [StationID] int NULL,
    [ProgramLocalID] int NULL,
    [StartTime] datetime NULL,
    [Duration] int NULL,
    [WaterFlow] float NULL,
    [EventDate] datetime NULL,
    [WaterFlowSetting] int NULL,
    [SSGID] int NULL,
    [SiteName] varchar(150) NULL,
    [ControllerName] varchar(150) NULL,
    [StationName] varchar(150) NULL,
    [ProgramName] varchar(150) NULL,
    [WaterDeficitReconciled] int NULL,
    CONSTRAINT [PK_HistoricalEvents] PRIMARY KEY ([HistID])
)
GO
IF OBJECT_ID(N'dbo.StationLogItems', N'U') IS NULL
CREATE TABLE [dbo].[StationLogItems] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ControllerID] int NULL,
    [StationIndex] int NULL,
    [StartTime] datetime NULL,
    [Duration] int NULL,
    [Description] int NULL,
    [Mode] int NULL,
    [ProgramIndex] int NULL,
    [DeviceType] int NULL,
    [FacepackFirmwareVersion] int NULL,
    [FacepackEngineeringVersion] int NULL,
    [SSGIndex] int NULL,
    CONSTRAINT [PK_StationLogItems] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.Plants', N'U') IS NULL
CREATE TABLE [dbo].[Plants] (
    [PlantID] int IDENTITY(1,1) NOT NULL,
    [Name] nvarchar(50) NOT NULL,
    [Type] int NULL,
    [Variety] int NULL,
    [CropCoefficient] decimal(18, 2) NULL,
    [RootDepth] decimal(18, 2) NULL,
    [IsInUse] bit NULL,
    [IsFullET] bit NULL,
    CONSTRAINT [PK_Plants] PRIMARY KEY ([PlantID])
)
GO
IF OBJECT_ID(N'dbo.Maps', N'U') IS NULL
CREATE TABLE [dbo].[Maps] (
    [MapID] int IDENTITY(1,1) NOT NULL,
    [MapURI] nvarchar(500) NULL,
    [MapType] int NULL,
    [ServerSource] int NULL,
    [MapDesignation] int NULL,
    [NavigationParameters] nvarchar(4000) NULL,
    [IsRootMap] bit NULL,
    CONSTRAINT [PK_Maps] PRIMARY KEY ([MapID])
)
GO
IF OBJECT_ID(N'dbo.FlowMeters', N'U') IS NULL
CREATE TABLE [dbo].[FlowMeters] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [FlowMeterName] nvarchar(50) NULL,
    [ControllerID] int NULL,
    [FlowMeterType] int NULL,
    [PipeSize] float NULL,
    [Delay] int NULL,
    [Address] int NULL,
    [DomId] int NULL,
    [SensorLocation] int NULL,
    [Offset] decimal(8, 2) NULL,
    [KFactor] decimal(8, 2) NULL,
    [Port] int NULL,
    [SendFlowSensor] bit NULL,
    CONSTRAINT [PK_FlowMeters] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.ACCSensors', N'U') IS NULL
CREATE TABLE [dbo].[ACCSensors] (
    [SensorID] int IDENTITY(1,1) NOT NULL,
    [ControllerID] int NULL,
    [LocalID] int NULL,
    [SensorType] int NULL,
    [SensorResponse] int NULL,
    [SensorTriggerDelay] int NULL,
    [SensorShutdownTime] int NULL,
    [SensorName] nvarchar(50) NULL,
    [SensorLocation] int NULL,
    [Address] int NULL,
    [DomId] int NULL,
    [Port] int NULL,
    [SendSensor] bit NULL,
    CONSTRAINT [PK_ACCSensors] PRIMARY KEY ([SensorID])
)
GO
IF OBJECT_ID(N'dbo.ACCSensorResponses', N'U') IS NULL
CREATE TABLE [dbo].[ACCSensorResponses] (
    [ACCSensorResponseID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [ControllerID] int NULL,
    [SensorInput] int NULL,
    [ProgramNumber] int NULL,
    [SiteResponse] int NULL,
    [ControllerResponseMode] int NULL,
    [ProgramResponse] int NULL,
    [SendSensorOperation] bit NULL,
    CONSTRAINT [PK_ACCSensorResponses] PRIMARY KEY ([ACCSensorResponseID])
)
GO
IF OBJECT_ID(N'dbo.ETRetrievalEvent', N'U') IS NULL
CREATE TABLE [dbo].[ETRetrievalEvent] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ControllerID] int NULL,
    [ETMode] int NULL,
    [RetrievalTime] datetime NULL,
    [ETAccumulation] decimal(10, 4) NULL,
    [RainAccumulation] decimal(10, 4) NULL,
    [RollingETRate] decimal(10, 4) NULL,
    [CommActionType] int NULL,
    [Temp] decimal(8, 2) NULL,
    [Humidity] decimal(8, 2) NULL,
    [Solar] decimal(8, 2) NULL,
    [WindHour] int NULL,
    [WindMinute] int NULL,
    [Revision] varchar(20) NULL,
    [IsValid] bit NULL,
    CONSTRAINT [PK_ETRetrievalEvent] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.ETDetailDataPoints', N'U') IS NULL
CREATE TABLE [dbo].[ETDetailDataPoints] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ControllerID] int NULL,
    [ControllerName] nvarchar(60) NULL,
    [DateMarker] datetime NULL,
    [HourMarker] int NULL,
    [ET] float NULL,
    [Solar] float NULL,
    [Temp] float NULL,
    [Humidity] float NULL,
    [Rain] float NULL,
    [Wind] float NULL,
    CONSTRAINT [PK_ETDetailDataPoints] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.ETManualIrrigationDeficitRules', N'U') IS NULL
CREATE TABLE [dbo].[ETManualIrrigationDeficitRules] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ControllerID] int NULL,
    [MaintenanceRadioManualSingleStationMode] bit NULL,
    [MaintenanceRadioManualSSGMode] bit NULL,
    [ICRManualSingleStationMode] bit NULL,
    [ManualOneStationMode] bit NULL,
    [ManualProgramMode] bit NULL,
    [ICRManualProgramMode] bit NULL,
    [CustomManualProgramMode] bit NULL,
    CONSTRAINT [PK_ETManualIrrigationDeficitRules] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.ACCFlowDetailPoints', N'U') IS NULL
CREATE TABLE [dbo].[ACCFlowDetailPoints] (
    [PointID] int IDENTITY(1,1) NOT NULL,
    [SiteID] int NULL,
    [ControllerID] int NULL,
    [Flow] float NULL,
    [MinuteVal] int NULL,
    [ReportDate] datetime NULL,
    CONSTRAINT [PK_ACCFlowDetailPoints] PRIMARY KEY ([PointID])
)
GO
IF OBJECT_ID(N'dbo.ACCFlowTotals', N'U') IS NULL
CREATE TABLE [dbo].[ACCFlowTotals] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ControllerID] int NULL,
    [TotalFlow] float NULL,
    [CommDate] datetime NULL,
    [ReportType] int NULL,
    [IsComplete] bit NULL,
    CONSTRAINT [PK_ACCFlowTotals] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.ACCControllerLevelFlowHistories', N'U') IS NULL
CREATE TABLE [dbo].[ACCControllerLevelFlowHistories] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [CommDate] datetime NULL,
    [CommTime] datetime NULL,
    [ControllerID] int NULL,
    [TodayFlow] float NULL,
    [YesterdayFlow] float NULL,
    [ThisWeekFlow] float NULL,
    [LastWeekFlow] float NULL,
    [ThisMonthFlow] float NULL,
    [LastMonthFlow] float NULL,
    [ThisYearFlow] float NULL,
    [LastYearFlow] float NULL,
    CONSTRAINT [PK_ACCControllerLevelFlowHistories] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.ACCProgramLevelFlowHistories', N'U') IS NULL
CREATE TABLE [dbo].[ACCProgramLevelFlowHistories] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [CommDate] datetime NULL,
    [CommTime] datetime NULL,
    [ProgramID] int NULL,
    [TodayFlow] float NULL,
    [YesterdayFlow] float NULL,
    [ThisWeekFlow] float NULL,
    [LastWeekFlow] float NULL,
    [ThisMonthFlow] float NULL,
    [LastMonthFlow] float NULL,
    [ThisYearFlow] float NULL,
    [LastYearFlow] float NULL,
    CONSTRAINT [PK_ACCProgramLevelFlowHistories] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.ACCSSGLevelFlowHistories', N'U') IS NULL
CREATE TABLE [dbo].[ACCSSGLevelFlowHistories] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [CommDate] datetime NULL,
    [CommTime] datetime NULL,
    [SSGID] int NULL,
    [SSGNumber] int NULL,
    [TodayFlow] float NULL,
    [YesterdayFlow] float NULL,
    [ThisWeekFlow] float NULL,
    [LastWeekFlow] float NULL,
    [ThisMonthFlow] float NULL,
    [LastMonthFlow] float NULL,
    [ThisYearFlow] float NULL,
    [LastYearFlow] float NULL,
    [ControllerID] int NULL,
    CONSTRAINT [PK_ACCSSGLevelFlowHistories] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.ACCStationLevelFlowHistories', N'U') IS NULL
CREATE TABLE [dbo].[ACCStationLevelFlowHistories] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [CommDate] datetime NULL,
    [CommTime] datetime NULL,
    [StationID] int NULL,
    [StationNumber] int NULL,
    [TodayFlow] float NULL,
    [YesterdayFlow] float NULL,
    [ThisWeekFlow] float NULL,
    [LastWeekFlow] float NULL,
    [ThisMonthFlow] float NULL,
    [LastMonthFlow] float NULL,
    [ThisYearFlow] float NULL,
    [LastYearFlow] float NULL,
    [ControllerID] int NULL,
    CONSTRAINT [PK_ACCStationLevelFlowHistories] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.CommReports', N'U') IS NULL
CREATE TABLE [dbo].[CommReports] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ReportDate] datetime NULL,
    [ReportTime] datetime NULL,
    [Description] nvarchar(255) NULL,
    [TransmissionType] int NULL,
    CONSTRAINT [PK_CommReports] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.CommListenerItems', N'U') IS NULL
CREATE TABLE [dbo].[CommListenerItems] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [CommReportID] int NULL,
    [CommMSGType] int NULL,
    [ItemTime] datetime NULL,
    [SiteID] int NULL,
    [ControllerID] int NULL,
    [SiteName] nvarchar(150) NULL,
    [ControllerName] nvarchar(150) NULL,
    [ItemText] nvarchar(1000) NULL,
    [Indentation] int NULL,
    CONSTRAINT [PK_CommListenerItems] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.CommFailureItems', N'U') IS NULL
CREATE TABLE [dbo].[CommFailureItems] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [LocalID] int NULL,
    [CommReportID] int NULL,
    [ItemTime] datetime NULL,
    [Command] nvarchar(255) NULL,
    [RootCommand] nvarchar(255) NULL,
    [SiteID] int NULL,
    [ControllerID] int NULL,
    [SiteName] nvarchar(150) NULL,
    [ControllerName] nvarchar(150) NULL,
    CONSTRAINT [PK_CommFailureItems] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.CommSimpleSummaries', N'U') IS NULL
CREATE TABLE [dbo].[CommSimpleSummaries] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [CommReportID] int NULL,
    [IsAutoSync] bit NULL,
    [MainCommand] nvarchar(255) NULL,
    [TotalFailures] int NULL,
    CONSTRAINT [PK_CommSimpleSummaries] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.OverviewReport', N'U') IS NULL
CREATE TABLE [dbo].[OverviewReport] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [EventType] nvarchar(255) NULL,
    [SiteName] nvarchar(255) NULL,
    [ControllerName] nvarchar(255) NULL,
    [StationName] nvarchar(255) NULL,
    [StartDate] nvarchar(255) NULL,
    [StartTime] nvarchar(255) NULL,
    [EndTime] nvarchar(255) NULL,
    [RunTime] nvarchar(255) NULL,
    [Description] nvarchar(255) NULL,
    [Mode] nvarchar(255) NULL,
    [EstimatedFlow] nvarchar(255) NULL,
    CONSTRAINT [PK_OverviewReport] PRIMARY KEY ([ID])
)
GO
IF OBJECT_ID(N'dbo.Resources', N'U') IS NULL
CREATE TABLE [dbo].[Resources] (
    [ResourceID] int IDENTITY(1,1) NOT NULL,
    [ResourceName] nvarchar(100) NULL,
    [OriginalString] nvarchar(1000) NULL,
    [StringValue] nvarchar(1000) NULL,
    CONSTRAINT [PK_Resources] PRIMARY KEY ([ResourceID])
)
GO
IF OBJECT_ID(N'dbo.StationEvents', N'V') IS NOT NULL
    DROP VIEW [dbo].[StationEvents]
GO
CREATE VIEW [dbo].[StationEvents] AS
SELECT StationName, MasterValve AS MV1, MV2, CycleTime AS Cycle, SoakTime AS Soak, WaterFlow AS Flow,
    FlowDesignation AS [ Flow Designation], WaterFlowUnits AS [Flow Units], Limit AS [Flow Limit %],
    Delay AS [Alarm Delay], LocalID, ControllerID
FROM dbo.Stations
GO
IF OBJECT_ID(N'dbo.vw_ICCStations', N'V') IS NOT NULL
    DROP VIEW [dbo].[vw_ICCStations]
GO
CREATE VIEW [dbo].[vw_ICCStations] AS
SELECT StationName, MasterValve, CycleTime AS Cycle, SoakTime AS Soak, WaterFlow AS Flow,
    WaterFlowUnits AS [Flow Units], ControllerID
FROM dbo.Stations
GO
IF OBJECT_ID(N'dbo.vw_ProCStations', N'V') IS NOT NULL
    DROP VIEW [dbo].[vw_ProCStations]
GO
CREATE VIEW [dbo].[vw_ProCStations] AS
SELECT StationName, MasterValve AS MV1, WaterFlow AS Flow, WaterFlowUnits AS [Flow Units], ControllerID
FROM dbo.Stations
GO
IF OBJECT_ID(N'dbo.vw_SRCStations', N'V') IS NOT NULL
    DROP VIEW [dbo].[vw_SRCStations]
GO
CREATE VIEW [dbo].[vw_SRCStations] AS
SELECT StationName, WaterFlow AS Flow, WaterFlowUnits AS [Flow Units], ControllerID
FROM dbo.Stations
GO
IF OBJECT_ID(N'dbo.vw_Overview', N'V') IS NOT NULL
    DROP VIEW [dbo].[vw_Overview]
GO
CREATE VIEW [dbo].[vw_Overview] AS
SELECT EventType, SiteName, ControllerName, StationName, StartDate, StartTime, EndTime, RunTime, Description,
    Mode, EstimatedFlow
FROM dbo.OverviewReport
GO
IF OBJECT_ID(N'dbo.spInsert_System', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_System]
GO
CREATE PROCEDURE [dbo].[spInsert_System]
    @SystemID int = NULL, @SystemName nvarchar(50) = NULL, @BaseUnitPort int = NULL, @ModemPort int = NULL,
    @SyncPeriod int = NULL, @SyncStartTime datetime = NULL, @LastSyncDate datetime = NULL,
    @LastSyncTime datetime = NULL, @SpecialistName nvarchar(100) = NULL,
    @SpecialistAccount nvarchar(100) = NULL, @SpecialistAddress nvarchar(100) = NULL,
    @SpecialistPhone nvarchar(30) = NULL, @SpecialistFax nvarchar(30) = NULL,
    @SpecialistEmail nvarchar(100) = NULL, @AccHardwirePort int = NULL, @AlarmSyncPeriod int = NULL,
    @AlarmSyncStartTime datetime = NULL, @LastAlarmSyncDate datetime = NULL,
    @LastAlarmSyncTime datetime = NULL, @WaterFlowUnit int = NULL, @BackupTime datetime = NULL,
    @GetFlowTotalsAtAlarmSync bit = NULL, @RootMapURI nvarchar(500) = NULL
AS
SET NOCOUNT ON
SET IDENTITY_INSERT [dbo].[Systems] ON
INSERT INTO [dbo].[Systems] ([SystemID], [SystemName], [BaseUnitPort], [ModemPort], [SyncPeriod], [SyncStartTime], [LastSyncDate], [LastSyncTime], [SpecialistName], [SpecialistAccount], [SpecialistAddress], [SpecialistPhone], [SpecialistFax], [SpecialistEmail], [AccHardwirePort], [AlarmSyncPeriod], [AlarmSyncStartTime], [LastAlarmSyncDate], [LastAlarmSyncTime], [WaterFlowUnit], [BackupTime], [GetFlowTotalsAtAlarmSync], [RootMapURI])
VALUES (@SystemID, @SystemName, @BaseUnitPort, @ModemPort, @SyncPeriod, @SyncStartTime, @LastSyncDate, @LastSyncTime, @SpecialistName, @SpecialistAccount, @SpecialistAddress, @SpecialistPhone, @SpecialistFax, @SpecialistEmail, @AccHardwirePort, @AlarmSyncPeriod, @AlarmSyncStartTime, @LastAlarmSyncDate, @LastAlarmSyncTime, @WaterFlowUnit, @BackupTime, @GetFlowTotalsAtAlarmSync, @RootMapURI)
SET IDENTITY_INSERT [dbo].[Systems] OFF
GO
IF OBJECT_ID(N'dbo.spUpdate_System', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_System]
GO
CREATE PROCEDURE [dbo].[spUpdate_System]
    @SystemID int = NULL, @SystemName nvarchar(50) = NULL, @BaseUnitPort int = NULL, @ModemPort int = NULL,
    @SyncPeriod int = NULL, @SyncStartTime datetime = NULL, @LastSyncDate datetime = NULL,
    @LastSyncTime datetime = NULL, @SpecialistName nvarchar(100) = NULL,
    @SpecialistAccount nvarchar(100) = NULL, @SpecialistAddress nvarchar(100) = NULL,
    @SpecialistPhone nvarchar(30) = NULL, @SpecialistFax nvarchar(30) = NULL,
    @SpecialistEmail nvarchar(100) = NULL, @AccHardwirePort int = NULL, @AlarmSyncPeriod int = NULL,
    @AlarmSyncStartTime datetime = NULL, @LastAlarmSyncDate datetime = NULL,
    @LastAlarmSyncTime datetime = NULL, @WaterFlowUnit int = NULL, @BackupTime datetime = NULL,
    @GetFlowTotalsAtAlarmSync bit = NULL, @RootMapURI nvarchar(500) = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Systems]
SET [SystemName] = @SystemName, [BaseUnitPort] = @BaseUnitPort, [ModemPort] = @ModemPort,
    [SyncPeriod] = @SyncPeriod, [SyncStartTime] = @SyncStartTime, [LastSyncDate] = @LastSyncDate,
    [LastSyncTime] = @LastSyncTime, [SpecialistName] = @SpecialistName,
    [SpecialistAccount] = @SpecialistAccount, [SpecialistAddress] = @SpecialistAddress,
    [SpecialistPhone] = @SpecialistPhone, [SpecialistFax] = @SpecialistFax,
    [SpecialistEmail] = @SpecialistEmail, [AccHardwirePort] = @AccHardwirePort,
    [AlarmSyncPeriod] = @AlarmSyncPeriod, [AlarmSyncStartTime] = @AlarmSyncStartTime,
    [LastAlarmSyncDate] = @LastAlarmSyncDate, [LastAlarmSyncTime] = @LastAlarmSyncTime,
    [WaterFlowUnit] = @WaterFlowUnit, [BackupTime] = @BackupTime,
    [GetFlowTotalsAtAlarmSync] = @GetFlowTotalsAtAlarmSync, [RootMapURI] = @RootMapURI
WHERE [SystemID] = @SystemID
GO
IF OBJECT_ID(N'dbo.spDelete_System', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_System]
GO
CREATE PROCEDURE [dbo].[spDelete_System]
    @SystemID int = NULL, @SystemName nvarchar(50) = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Systems]
WHERE [SystemID] = @SystemID
GO
IF OBJECT_ID(N'dbo.spInsert_Site', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Site]
GO
CREATE PROCEDURE [dbo].[spInsert_Site]
    @LocationID int = NULL, @LocalID int = NULL, @SystemID int = NULL, @LocationName nvarchar(50) = NULL,
    @RFID int = NULL, @Description nvarchar(255) = NULL, @WaterFlow float = NULL, @WaterFlowUnits int = NULL,
    @CommType int = NULL, @PhoneNumber nvarchar(50) = NULL, @RepairFlag bit = NULL,
    @DamagedDate datetime = NULL, @DamagedTime datetime = NULL, @StartFlag bit = NULL, @SiteType int = NULL,
    @UseWriteDelay bit = NULL, @CommEnabled bit = NULL, @MapID int = NULL, @IPAddress nvarchar(45) = NULL,
    @IPPort int = NULL, @ComPort int = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[Locations] ON
    INSERT INTO [dbo].[Locations] ([LocationID], [LocalID], [SystemID], [LocationName], [RFID], [Description], [WaterFlow], [WaterFlowUnits],
        [CommType], [PhoneNumber], [RepairFlag], [DamagedDate], [DamagedTime], [StartFlag], [SiteType],
        [UseWriteDelay], [CommEnabled], [MapID], [IPAddress], [IPPort], [ComPort])
    VALUES (@LocationID, @LocalID, @SystemID, @LocationName, @RFID, @Description, @WaterFlow, @WaterFlowUnits, @CommType,
        @PhoneNumber, @RepairFlag, @DamagedDate, @DamagedTime, @StartFlag, @SiteType, @UseWriteDelay,
        @CommEnabled, @MapID, @IPAddress, @IPPort, @ComPort)
    SET IDENTITY_INSERT [dbo].[Locations] OFF
    SET @NewID = @LocationID
END
ELSE
BEGIN
    INSERT INTO [dbo].[Locations] ([LocalID], [SystemID], [LocationName], [RFID], [Description], [WaterFlow], [WaterFlowUnits],
        [CommType], [PhoneNumber], [RepairFlag], [DamagedDate], [DamagedTime], [StartFlag], [SiteType],
        [UseWriteDelay], [CommEnabled], [MapID], [IPAddress], [IPPort], [ComPort])
    VALUES (@LocalID, @SystemID, @LocationName, @RFID, @Description, @WaterFlow, @WaterFlowUnits, @CommType,
        @PhoneNumber, @RepairFlag, @DamagedDate, @DamagedTime, @StartFlag, @SiteType, @UseWriteDelay,
        @CommEnabled, @MapID, @IPAddress, @IPPort, @ComPort)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_Site', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Site]
GO
CREATE PROCEDURE [dbo].[spUpdate_Site]
    @LocationID int = NULL, @LocalID int = NULL, @SystemID int = NULL, @LocationName nvarchar(50) = NULL,
    @RFID int = NULL, @Description nvarchar(255) = NULL, @WaterFlow float = NULL, @WaterFlowUnits int = NULL,
    @CommType int = NULL, @PhoneNumber nvarchar(50) = NULL, @RepairFlag bit = NULL,
    @DamagedDate datetime = NULL, @DamagedTime datetime = NULL, @StartFlag bit = NULL, @SiteType int = NULL,
    @UseWriteDelay bit = NULL, @CommEnabled bit = NULL, @MapID int = NULL, @IPAddress nvarchar(45) = NULL,
    @IPPort int = NULL, @ComPort int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Locations]
SET [LocalID] = @LocalID, [SystemID] = @SystemID, [LocationName] = @LocationName, [RFID] = @RFID,
    [Description] = @Description, [WaterFlow] = @WaterFlow, [WaterFlowUnits] = @WaterFlowUnits,
    [CommType] = @CommType, [PhoneNumber] = @PhoneNumber, [RepairFlag] = @RepairFlag,
    [DamagedDate] = @DamagedDate, [DamagedTime] = @DamagedTime, [StartFlag] = @StartFlag,
    [SiteType] = @SiteType, [UseWriteDelay] = @UseWriteDelay, [CommEnabled] = @CommEnabled, [MapID] = @MapID,
    [IPAddress] = @IPAddress, [IPPort] = @IPPort, [ComPort] = @ComPort
WHERE [LocationID] = @LocationID
GO
IF OBJECT_ID(N'dbo.spDelete_Site', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Site]
GO
CREATE PROCEDURE [dbo].[spDelete_Site]
    @SiteID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Locations]
WHERE [LocationID] = @SiteID
GO
IF OBJECT_ID(N'dbo.spInsert_Controller', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Controller]
GO
CREATE PROCEDURE [dbo].[spInsert_Controller]
    @ControllerID int = NULL, @LocalID int = NULL, @LocationID int = NULL, @ControllerName nvarchar(50) = NULL,
    @Description nvarchar(255) = NULL, @Type int = NULL, @NumberOfStations int = NULL, @WaterFlow float = NULL,
    @WaterFlowUnits int = NULL, @Sensor1Response int = NULL, @Sensor1Type int = NULL,
    @Sensor1TriggerDelay int = NULL, @Sensor1ShutdownTime int = NULL, @Sensor2Response int = NULL,
    @Sensor2Type int = NULL, @Sensor2TriggerDelay int = NULL, @Sensor2ShutdownTime int = NULL,
    @Sensor3Response int = NULL, @Sensor3Type int = NULL, @Sensor3TriggerDelay int = NULL,
    @Sensor3ShutdownTime int = NULL, @Sensor4Response int = NULL, @Sensor4Type int = NULL,
    @Sensor4TriggerDelay int = NULL, @Sensor4ShutdownTime int = NULL, @SeasonAdjust int = NULL,
    @ValveDelay int = NULL, @RepairFlag bit = NULL, @DamagedDate datetime = NULL, @DamagedTime datetime = NULL,
    @NewICCFlag bit = NULL, @PMV1SettingType int = NULL, @PMV2SettingType int = NULL,
    @ControllerAddress int = NULL, @IsMasterACC int = NULL, @PMV1LocationType int = NULL,
    @PMV2LocationType int = NULL, @ContactInfo1 nvarchar(100) = NULL, @ContactInfo2 nvarchar(100) = NULL,
    @ContactInfo3 nvarchar(100) = NULL, @ContactInfo4 nvarchar(100) = NULL, @RetrievedTime datetime = NULL,
    @UseDaylightSavingsTime bit = NULL, @PowerState bit = NULL, @RainOffDays int = NULL,
    @OffDate datetime = NULL, @UpdateDate datetime = NULL, @UpdateTime datetime = NULL, @KillFlag bit = NULL,
    @ModifiedFlag bit = NULL, @ACCMode int = NULL, @MaxRunningPrograms int = NULL,
    @SmartStackSSGMode int = NULL, @CommEnabled bit = NULL, @ETSourceID int = NULL, @IsETConnected bit = NULL,
    @Rain decimal(8, 2) = NULL, @Wind decimal(8, 2) = NULL, @Temp decimal(8, 2) = NULL,
    @LastETRetrieveTime datetime = NULL, @ETMode int = NULL, @ETCoast decimal(10, 4) = NULL,
    @ETManual decimal(10, 4) = NULL, @LastETAccumulation decimal(10, 4) = NULL,
    @LastRainAccumulation decimal(10, 4) = NULL, @ETAccumulationSinceLastETSync decimal(10, 4) = NULL,
    @RainAccumulationSinceLastETSync decimal(10, 4) = NULL, @LockWithETSource bit = NULL,
    @FirmwareVersion int = NULL, @EngineeringVersion int = NULL, @DepletionPercentage int = NULL,
    @ETRateMinMaxEnforced bit = NULL, @ETRateMin decimal(8, 2) = NULL, @ETRateMax decimal(8, 2) = NULL,
    @SendContactInfo bit = NULL, @SendPMVSettings bit = NULL, @MapID int = NULL, @Transferring bit = 0,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[Controllers] ON
    INSERT INTO [dbo].[Controllers] ([ControllerID], [LocalID], [LocationID], [ControllerName], [Description], [Type], [NumberOfStations], [WaterFlow],
        [WaterFlowUnits], [Sensor1Response], [Sensor1Type], [Sensor1TriggerDelay], [Sensor1ShutdownTime],
        [Sensor2Response], [Sensor2Type], [Sensor2TriggerDelay], [Sensor2ShutdownTime], [Sensor3Response],
        [Sensor3Type], [Sensor3TriggerDelay], [Sensor3ShutdownTime], [Sensor4Response], [Sensor4Type],
        [Sensor4TriggerDelay], [Sensor4ShutdownTime], [SeasonAdjust], [ValveDelay], [RepairFlag],
        [DamagedDate], [DamagedTime], [NewICCFlag], [PMV1SettingType], [PMV2SettingType], [ControllerAddress],
        [IsMasterACC], [PMV1LocationType], [PMV2LocationType], [ContactInfo1], [ContactInfo2], [ContactInfo3],
        [ContactInfo4], [RetrievedTime], [UseDaylightSavingsTime], [PowerState], [RainOffDays], [OffDate],
        [UpdateDate], [UpdateTime], [KillFlag], [ModifiedFlag], [ACCMode], [MaxRunningPrograms],
        [SmartStackSSGMode], [CommEnabled], [ETSourceID], [IsETConnected], [RainShreshold], [WindShreshold],
        [TempShreshold], [LastETRetrieveTime], [ETMode], [ETCoast], [ETManual], [LastETAccumulation],
        [LastRainAccumulation], [ETAccumulationSinceLastETSync], [RainAccumulationSinceLastETSync],
        [LockWithETSource], [FirmwareVersion], [EngineeringVersion], [DepletionPercentage],
        [ETRateMinMaxEnforced], [ETRateMin], [ETRateMax], [SendContactInfo], [SendPMVSettings], [MapID])
    VALUES (@ControllerID, @LocalID, @LocationID, @ControllerName, @Description, @Type, @NumberOfStations, @WaterFlow,
        @WaterFlowUnits, @Sensor1Response, @Sensor1Type, @Sensor1TriggerDelay, @Sensor1ShutdownTime,
        @Sensor2Response, @Sensor2Type, @Sensor2TriggerDelay, @Sensor2ShutdownTime, @Sensor3Response,
        @Sensor3Type, @Sensor3TriggerDelay, @Sensor3ShutdownTime, @Sensor4Response, @Sensor4Type,
        @Sensor4TriggerDelay, @Sensor4ShutdownTime, @SeasonAdjust, @ValveDelay, @RepairFlag, @DamagedDate,
        @DamagedTime, @NewICCFlag, @PMV1SettingType, @PMV2SettingType, @ControllerAddress, @IsMasterACC,
        @PMV1LocationType, @PMV2LocationType, @ContactInfo1, @ContactInfo2, @ContactInfo3, @ContactInfo4,
        @RetrievedTime, @UseDaylightSavingsTime, @PowerState, @RainOffDays, @OffDate, @UpdateDate, @UpdateTime,
        @KillFlag, @ModifiedFlag, @ACCMode, @MaxRunningPrograms, @SmartStackSSGMode, @CommEnabled, @ETSourceID,
        @IsETConnected, @Rain, @Wind, @Temp, @LastETRetrieveTime, @ETMode, @ETCoast, @ETManual,
        @LastETAccumulation, @LastRainAccumulation, @ETAccumulationSinceLastETSync,
        @RainAccumulationSinceLastETSync, @LockWithETSource, @FirmwareVersion, @EngineeringVersion,
        @DepletionPercentage, @ETRateMinMaxEnforced, @ETRateMin, @ETRateMax, @SendContactInfo,
        @SendPMVSettings, @MapID)
    SET IDENTITY_INSERT [dbo].[Controllers] OFF
    SET @NewID = @ControllerID
END
ELSE
BEGIN
    INSERT INTO [dbo].[Controllers] ([LocalID], [LocationID], [ControllerName], [Description], [Type], [NumberOfStations], [WaterFlow],
        [WaterFlowUnits], [Sensor1Response], [Sensor1Type], [Sensor1TriggerDelay], [Sensor1ShutdownTime],
        [Sensor2Response], [Sensor2Type], [Sensor2TriggerDelay], [Sensor2ShutdownTime], [Sensor3Response],
        [Sensor3Type], [Sensor3TriggerDelay], [Sensor3ShutdownTime], [Sensor4Response], [Sensor4Type],
        [Sensor4TriggerDelay], [Sensor4ShutdownTime], [SeasonAdjust], [ValveDelay], [RepairFlag],
        [DamagedDate], [DamagedTime], [NewICCFlag], [PMV1SettingType], [PMV2SettingType], [ControllerAddress],
        [IsMasterACC], [PMV1LocationType], [PMV2LocationType], [ContactInfo1], [ContactInfo2], [ContactInfo3],
        [ContactInfo4], [RetrievedTime], [UseDaylightSavingsTime], [PowerState], [RainOffDays], [OffDate],
        [UpdateDate], [UpdateTime], [KillFlag], [ModifiedFlag], [ACCMode], [MaxRunningPrograms],
        [SmartStackSSGMode], [CommEnabled], [ETSourceID], [IsETConnected], [RainShreshold], [WindShreshold],
        [TempShreshold], [LastETRetrieveTime], [ETMode], [ETCoast], [ETManual], [LastETAccumulation],
        [LastRainAccumulation], [ETAccumulationSinceLastETSync], [RainAccumulationSinceLastETSync],
        [LockWithETSource], [FirmwareVersion], [EngineeringVersion], [DepletionPercentage],
        [ETRateMinMaxEnforced], [ETRateMin], [ETRateMax], [SendContactInfo], [SendPMVSettings], [MapID])
    VALUES (@LocalID, @LocationID, @ControllerName, @Description, @Type, @NumberOfStations, @WaterFlow,
        @WaterFlowUnits, @Sensor1Response, @Sensor1Type, @Sensor1TriggerDelay, @Sensor1ShutdownTime,
        @Sensor2Response, @Sensor2Type, @Sensor2TriggerDelay, @Sensor2ShutdownTime, @Sensor3Response,
        @Sensor3Type, @Sensor3TriggerDelay, @Sensor3ShutdownTime, @Sensor4Response, @Sensor4Type,
        @Sensor4TriggerDelay, @Sensor4ShutdownTime, @SeasonAdjust, @ValveDelay, @RepairFlag, @DamagedDate,
        @DamagedTime, @NewICCFlag, @PMV1SettingType, @PMV2SettingType, @ControllerAddress, @IsMasterACC,
        @PMV1LocationType, @PMV2LocationType, @ContactInfo1, @ContactInfo2, @ContactInfo3, @ContactInfo4,
        @RetrievedTime, @UseDaylightSavingsTime, @PowerState, @RainOffDays, @OffDate, @UpdateDate, @UpdateTime,
        @KillFlag, @ModifiedFlag, @ACCMode, @MaxRunningPrograms, @SmartStackSSGMode, @CommEnabled, @ETSourceID,
        @IsETConnected, @Rain, @Wind, @Temp, @LastETRetrieveTime, @ETMode, @ETCoast, @ETManual,
        @LastETAccumulation, @LastRainAccumulation, @ETAccumulationSinceLastETSync,
        @RainAccumulationSinceLastETSync, @LockWithETSource, @FirmwareVersion, @EngineeringVersion,
        @DepletionPercentage, @ETRateMinMaxEnforced, @ETRateMin, @ETRateMax, @SendContactInfo,
        @SendPMVSettings, @MapID)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_Controller', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Controller]
GO
CREATE PROCEDURE [dbo].[spUpdate_Controller]
    @ControllerID int = NULL, @LocalID int = NULL, @LocationID int = NULL, @ControllerName nvarchar(50) = NULL,
    @Description nvarchar(255) = NULL, @Type int = NULL, @NumberOfStations int = NULL, @WaterFlow float = NULL,
    @WaterFlowUnits int = NULL, @Sensor1Response int = NULL, @Sensor1Type int = NULL,
    @Sensor1TriggerDelay int = NULL, @Sensor1ShutdownTime int = NULL, @Sensor2Response int = NULL,
    @Sensor2Type int = NULL, @Sensor2TriggerDelay int = NULL, @Sensor2ShutdownTime int = NULL,
    @Sensor3Response int = NULL, @Sensor3Type int = NULL, @Sensor3TriggerDelay int = NULL,
    @Sensor3ShutdownTime int = NULL, @Sensor4Response int = NULL, @Sensor4Type int = NULL,
    @Sensor4TriggerDelay int = NULL, @Sensor4ShutdownTime int = NULL, @SeasonAdjust int = NULL,
    @ValveDelay int = NULL, @RepairFlag bit = NULL, @DamagedDate datetime = NULL, @DamagedTime datetime = NULL,
    @NewICCFlag bit = NULL, @PMV1SettingType int = NULL, @PMV2SettingType int = NULL,
    @ControllerAddress int = NULL, @IsMasterACC int = NULL, @PMV1LocationType int = NULL,
    @PMV2LocationType int = NULL, @ContactInfo1 nvarchar(100) = NULL, @ContactInfo2 nvarchar(100) = NULL,
    @ContactInfo3 nvarchar(100) = NULL, @ContactInfo4 nvarchar(100) = NULL, @RetrievedTime datetime = NULL,
    @UseDaylightSavingsTime bit = NULL, @PowerState bit = NULL, @RainOffDays int = NULL,
    @OffDate datetime = NULL, @UpdateDate datetime = NULL, @UpdateTime datetime = NULL, @KillFlag bit = NULL,
    @ModifiedFlag bit = NULL, @ACCMode int = NULL, @MaxRunningPrograms int = NULL,
    @SmartStackSSGMode int = NULL, @CommEnabled bit = NULL, @ETSourceID int = NULL, @IsETConnected bit = NULL,
    @Rain decimal(8, 2) = NULL, @Wind decimal(8, 2) = NULL, @Temp decimal(8, 2) = NULL,
    @LastETRetrieveTime datetime = NULL, @ETMode int = NULL, @ETCoast decimal(10, 4) = NULL,
    @ETManual decimal(10, 4) = NULL, @LastETAccumulation decimal(10, 4) = NULL,
    @LastRainAccumulation decimal(10, 4) = NULL, @ETAccumulationSinceLastETSync decimal(10, 4) = NULL,
    @RainAccumulationSinceLastETSync decimal(10, 4) = NULL, @LockWithETSource bit = NULL,
    @FirmwareVersion int = NULL, @EngineeringVersion int = NULL, @DepletionPercentage int = NULL,
    @ETRateMinMaxEnforced bit = NULL, @ETRateMin decimal(8, 2) = NULL, @ETRateMax decimal(8, 2) = NULL,
    @SendContactInfo bit = NULL, @SendPMVSettings bit = NULL, @MapID int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Controllers]
SET [LocalID] = @LocalID, [LocationID] = @LocationID, [ControllerName] = @ControllerName,
    [Description] = @Description, [Type] = @Type, [NumberOfStations] = @NumberOfStations,
    [WaterFlow] = @WaterFlow, [WaterFlowUnits] = @WaterFlowUnits, [Sensor1Response] = @Sensor1Response,
    [Sensor1Type] = @Sensor1Type, [Sensor1TriggerDelay] = @Sensor1TriggerDelay,
    [Sensor1ShutdownTime] = @Sensor1ShutdownTime, [Sensor2Response] = @Sensor2Response,
    [Sensor2Type] = @Sensor2Type, [Sensor2TriggerDelay] = @Sensor2TriggerDelay,
    [Sensor2ShutdownTime] = @Sensor2ShutdownTime, [Sensor3Response] = @Sensor3Response,
    [Sensor3Type] = @Sensor3Type, [Sensor3TriggerDelay] = @Sensor3TriggerDelay,
    [Sensor3ShutdownTime] = @Sensor3ShutdownTime, [Sensor4Response] = @Sensor4Response,
    [Sensor4Type] = @Sensor4Type, [Sensor4TriggerDelay] = @Sensor4TriggerDelay,
    [Sensor4ShutdownTime] = @Sensor4ShutdownTime, [SeasonAdjust] = @SeasonAdjust, [ValveDelay] = @ValveDelay,
    [RepairFlag] = @RepairFlag, [DamagedDate] = @DamagedDate, [DamagedTime] = @DamagedTime,
    [NewICCFlag] = @NewICCFlag, [PMV1SettingType] = @PMV1SettingType, [PMV2SettingType] = @PMV2SettingType,
    [ControllerAddress] = @ControllerAddress, [IsMasterACC] = @IsMasterACC,
    [PMV1LocationType] = @PMV1LocationType, [PMV2LocationType] = @PMV2LocationType,
    [ContactInfo1] = @ContactInfo1, [ContactInfo2] = @ContactInfo2, [ContactInfo3] = @ContactInfo3,
    [ContactInfo4] = @ContactInfo4, [RetrievedTime] = @RetrievedTime,
    [UseDaylightSavingsTime] = @UseDaylightSavingsTime, [PowerState] = @PowerState,
    [RainOffDays] = @RainOffDays, [OffDate] = @OffDate, [UpdateDate] = @UpdateDate, [UpdateTime] = @UpdateTime,
    [KillFlag] = @KillFlag, [ModifiedFlag] = @ModifiedFlag, [ACCMode] = @ACCMode,
    [MaxRunningPrograms] = @MaxRunningPrograms, [SmartStackSSGMode] = @SmartStackSSGMode,
    [CommEnabled] = @CommEnabled, [ETSourceID] = @ETSourceID, [IsETConnected] = @IsETConnected,
    [RainShreshold] = @Rain, [WindShreshold] = @Wind, [TempShreshold] = @Temp,
    [LastETRetrieveTime] = @LastETRetrieveTime, [ETMode] = @ETMode, [ETCoast] = @ETCoast,
    [ETManual] = @ETManual, [LastETAccumulation] = @LastETAccumulation,
    [LastRainAccumulation] = @LastRainAccumulation,
    [ETAccumulationSinceLastETSync] = @ETAccumulationSinceLastETSync,
    [RainAccumulationSinceLastETSync] = @RainAccumulationSinceLastETSync,
    [LockWithETSource] = @LockWithETSource, [FirmwareVersion] = @FirmwareVersion,
    [EngineeringVersion] = @EngineeringVersion, [DepletionPercentage] = @DepletionPercentage,
    [ETRateMinMaxEnforced] = @ETRateMinMaxEnforced, [ETRateMin] = @ETRateMin, [ETRateMax] = @ETRateMax,
    [SendContactInfo] = @SendContactInfo, [SendPMVSettings] = @SendPMVSettings, [MapID] = @MapID
WHERE [ControllerID] = @ControllerID
GO
IF OBJECT_ID(N'dbo.spDelete_Controller', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Controller]
GO
CREATE PROCEDURE [dbo].[spDelete_Controller]
    @ControllerID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Controllers]
WHERE [ControllerID] = @ControllerID
GO
IF OBJECT_ID(N'dbo.spInsert_Station', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Station]
GO
CREATE PROCEDURE [dbo].[spInsert_Station]
    @StationID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @StationName nvarchar(50) = NULL,
    @SafeName nvarchar(50) = NULL, @WaterFlow float = NULL, @WaterFlowUnits int = NULL,
    @MasterValve bit = NULL, @CycleTime int = NULL, @SoakTime int = NULL, @ActiveFlag bit = NULL,
    @ModifiedFlag bit = NULL, @Delay int = NULL, @Limit int = NULL, @MV2 bit = NULL, @DecPF int = NULL,
    @FlowDesignation int = NULL, @PlantID int = NULL, @Maturity int = NULL, @Slope int = NULL,
    @SunExposure int = NULL, @SoilType int = NULL, @SprinklerType int = NULL, @Precip decimal(18, 2) = NULL,
    @Deficit decimal(18, 2) = NULL, @Program int = NULL, @Pct int = NULL, @ETAmount decimal(18, 2) = NULL,
    @Efficiency decimal(18, 2) = NULL, @SlopePct int = NULL, @CycleSoadMode int = NULL,
    @SendStationParameters bit = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[Stations] ON
    INSERT INTO [dbo].[Stations] ([StationID], [LocalID], [ControllerID], [StationName], [SafeName], [WaterFlow], [WaterFlowUnits], [MasterValve],
        [CycleTime], [SoakTime], [ActiveFlag], [ModifiedFlag], [Delay], [Limit], [MV2], [DecPF],
        [FlowDesignation], [PlantID], [Maturity], [Slope], [SunExposure], [SoilType], [SprinklerType],
        [PrecipRate], [Deficit], [Program], [ETAdjustPct], [ETAmount], [Efficiency], [SlopePct],
        [CycleSoadMode], [SendStationParameters])
    VALUES (@StationID, @LocalID, @ControllerID, @StationName, @SafeName, @WaterFlow, @WaterFlowUnits, @MasterValve,
        @CycleTime, @SoakTime, @ActiveFlag, @ModifiedFlag, @Delay, @Limit, @MV2, @DecPF, @FlowDesignation,
        @PlantID, @Maturity, @Slope, @SunExposure, @SoilType, @SprinklerType, @Precip, @Deficit, @Program,
        @Pct, @ETAmount, @Efficiency, @SlopePct, @CycleSoadMode, @SendStationParameters)
    SET IDENTITY_INSERT [dbo].[Stations] OFF
    SET @NewID = @StationID
END
ELSE
BEGIN
    INSERT INTO [dbo].[Stations] ([LocalID], [ControllerID], [StationName], [SafeName], [WaterFlow], [WaterFlowUnits], [MasterValve],
        [CycleTime], [SoakTime], [ActiveFlag], [ModifiedFlag], [Delay], [Limit], [MV2], [DecPF],
        [FlowDesignation], [PlantID], [Maturity], [Slope], [SunExposure], [SoilType], [SprinklerType],
        [PrecipRate], [Deficit], [Program], [ETAdjustPct], [ETAmount], [Efficiency], [SlopePct],
        [CycleSoadMode], [SendStationParameters])
    VALUES (@LocalID, @ControllerID, @StationName, @SafeName, @WaterFlow, @WaterFlowUnits, @MasterValve,
        @CycleTime, @SoakTime, @ActiveFlag, @ModifiedFlag, @Delay, @Limit, @MV2, @DecPF, @FlowDesignation,
        @PlantID, @Maturity, @Slope, @SunExposure, @SoilType, @SprinklerType, @Precip, @Deficit, @Program,
        @Pct, @ETAmount, @Efficiency, @SlopePct, @CycleSoadMode, @SendStationParameters)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_Station', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Station]
GO
CREATE PROCEDURE [dbo].[spUpdate_Station]
    @StationID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @StationName nvarchar(50) = NULL,
    @SafeName nvarchar(50) = NULL, @WaterFlow float = NULL, @WaterFlowUnits int = NULL,
    @MasterValve bit = NULL, @CycleTime int = NULL, @SoakTime int = NULL, @ActiveFlag bit = NULL,
    @ModifiedFlag bit = NULL, @Delay int = NULL, @Limit int = NULL, @MV2 bit = NULL, @DecPF int = NULL,
    @FlowDesignation int = NULL, @PlantID int = NULL, @Maturity int = NULL, @Slope int = NULL,
    @SunExposure int = NULL, @SoilType int = NULL, @SprinklerType int = NULL, @Precip decimal(18, 2) = NULL,
    @Deficit decimal(18, 2) = NULL, @Program int = NULL, @Pct int = NULL, @ETAmount decimal(18, 2) = NULL,
    @Efficiency decimal(18, 2) = NULL, @SlopePct int = NULL, @CycleSoadMode int = NULL,
    @SendStationParameters bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Stations]
SET [LocalID] = @LocalID, [ControllerID] = @ControllerID, [StationName] = @StationName, [SafeName] = @SafeName,
    [WaterFlow] = @WaterFlow, [WaterFlowUnits] = @WaterFlowUnits, [MasterValve] = @MasterValve,
    [CycleTime] = @CycleTime, [SoakTime] = @SoakTime, [ActiveFlag] = @ActiveFlag,
    [ModifiedFlag] = @ModifiedFlag, [Delay] = @Delay, [Limit] = @Limit, [MV2] = @MV2, [DecPF] = @DecPF,
    [FlowDesignation] = @FlowDesignation, [PlantID] = @PlantID, [Maturity] = @Maturity, [Slope] = @Slope,
    [SunExposure] = @SunExposure, [SoilType] = @SoilType, [SprinklerType] = @SprinklerType,
    [PrecipRate] = @Precip, [Deficit] = @Deficit, [Program] = @Program, [ETAdjustPct] = @Pct,
    [ETAmount] = @ETAmount, [Efficiency] = @Efficiency, [SlopePct] = @SlopePct,
    [CycleSoadMode] = @CycleSoadMode, [SendStationParameters] = @SendStationParameters
WHERE [StationID] = @StationID
GO
IF OBJECT_ID(N'dbo.spDelete_Station', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Station]
GO
CREATE PROCEDURE [dbo].[spDelete_Station]
    @StationID int = NULL, @StationName nvarchar(50) = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Stations]
WHERE [StationID] = @StationID
GO
IF OBJECT_ID(N'dbo.spDelete_Stations', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Stations]
GO
CREATE PROCEDURE [dbo].[spDelete_Stations]
    @ControllerID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Stations]
WHERE [ControllerID] = @ControllerID
GO
IF OBJECT_ID(N'dbo.spInsert_SSG', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_SSG]
GO
CREATE PROCEDURE [dbo].[spInsert_SSG]
    @SSGID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @FLOW float = NULL,
    @SSGName nvarchar(50) = NULL, @SafeName nvarchar(50) = NULL, @WaterFlowUnits int = NULL,
    @CycleTime int = NULL, @SoakTime int = NULL, @DecPF int = NULL, @Delay int = NULL, @Limit int = NULL,
    @MV2 bit = NULL, @MasterValve bit = NULL, @PlantID int = NULL, @Maturity int = NULL, @Slope int = NULL,
    @SunExposure int = NULL, @SoilType int = NULL, @SprinklerType int = NULL, @Precip decimal(8, 2) = NULL,
    @Deficit decimal(8, 2) = NULL, @ProgramIndex int = NULL, @Pct int = NULL, @Efficiency decimal(8, 2) = NULL,
    @CycleSoakMode int = NULL, @SendSSGParameters bit = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[SSGs] ON
    INSERT INTO [dbo].[SSGs] ([SSGID], [LocalID], [ControllerID], [Flow], [SSGName], [SafeName], [WaterFlowUnits], [CycleTime], [SoakTime],
        [DecPF], [Delay], [Limit], [MV2], [MasterValve], [PlantID], [Maturity], [Slope], [SunExposure],
        [SoilType], [SprinklerType], [PrecipRate], [Deficit], [ProgramIndex], [ETAdjustPct], [Efficiency],
        [CycleSoakMode], [SendSSGParameters])
    VALUES (@SSGID, @LocalID, @ControllerID, @FLOW, @SSGName, @SafeName, @WaterFlowUnits, @CycleTime, @SoakTime, @DecPF,
        @Delay, @Limit, @MV2, @MasterValve, @PlantID, @Maturity, @Slope, @SunExposure, @SoilType,
        @SprinklerType, @Precip, @Deficit, @ProgramIndex, @Pct, @Efficiency, @CycleSoakMode,
        @SendSSGParameters)
    SET IDENTITY_INSERT [dbo].[SSGs] OFF
    SET @NewID = @SSGID
END
ELSE
BEGIN
    INSERT INTO [dbo].[SSGs] ([LocalID], [ControllerID], [Flow], [SSGName], [SafeName], [WaterFlowUnits], [CycleTime], [SoakTime],
        [DecPF], [Delay], [Limit], [MV2], [MasterValve], [PlantID], [Maturity], [Slope], [SunExposure],
        [SoilType], [SprinklerType], [PrecipRate], [Deficit], [ProgramIndex], [ETAdjustPct], [Efficiency],
        [CycleSoakMode], [SendSSGParameters])
    VALUES (@LocalID, @ControllerID, @FLOW, @SSGName, @SafeName, @WaterFlowUnits, @CycleTime, @SoakTime, @DecPF,
        @Delay, @Limit, @MV2, @MasterValve, @PlantID, @Maturity, @Slope, @SunExposure, @SoilType,
        @SprinklerType, @Precip, @Deficit, @ProgramIndex, @Pct, @Efficiency, @CycleSoakMode,
        @SendSSGParameters)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_SSG', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_SSG]
GO
CREATE PROCEDURE [dbo].[spUpdate_SSG]
    @SSGID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @FLOW float = NULL,
    @SSGName nvarchar(50) = NULL, @SafeName nvarchar(50) = NULL, @WaterFlowUnits int = NULL,
    @CycleTime int = NULL, @SoakTime int = NULL, @DecPF int = NULL, @Delay int = NULL, @Limit int = NULL,
    @MV2 bit = NULL, @MasterValve bit = NULL, @PlantID int = NULL, @Maturity int = NULL, @Slope int = NULL,
    @SunExposure int = NULL, @SoilType int = NULL, @SprinklerType int = NULL, @Precip decimal(8, 2) = NULL,
    @Deficit decimal(8, 2) = NULL, @ProgramIndex int = NULL, @Pct int = NULL, @Efficiency decimal(8, 2) = NULL,
    @CycleSoakMode int = NULL, @SendSSGParameters bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[SSGs]
SET [LocalID] = @LocalID, [ControllerID] = @ControllerID, [Flow] = @FLOW, [SSGName] = @SSGName,
    [SafeName] = @SafeName, [WaterFlowUnits] = @WaterFlowUnits, [CycleTime] = @CycleTime,
    [SoakTime] = @SoakTime, [DecPF] = @DecPF, [Delay] = @Delay, [Limit] = @Limit, [MV2] = @MV2,
    [MasterValve] = @MasterValve, [PlantID] = @PlantID, [Maturity] = @Maturity, [Slope] = @Slope,
    [SunExposure] = @SunExposure, [SoilType] = @SoilType, [SprinklerType] = @SprinklerType,
    [PrecipRate] = @Precip, [Deficit] = @Deficit, [ProgramIndex] = @ProgramIndex, [ETAdjustPct] = @Pct,
    [Efficiency] = @Efficiency, [CycleSoakMode] = @CycleSoakMode, [SendSSGParameters] = @SendSSGParameters
WHERE [SSGID] = @SSGID
GO
IF OBJECT_ID(N'dbo.spDelete_SSG', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_SSG]
GO
CREATE PROCEDURE [dbo].[spDelete_SSG]
    @SSGID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[SSGs]
WHERE [SSGID] = @SSGID
GO
IF OBJECT_ID(N'dbo.spDelete_SSGs', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_SSGs]
GO
CREATE PROCEDURE [dbo].[spDelete_SSGs]
    @ControllerID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[SSGs]
WHERE [ControllerID] = @ControllerID
GO
IF OBJECT_ID(N'dbo.spInsert_SSGMember', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_SSGMember]
GO
CREATE PROCEDURE [dbo].[spInsert_SSGMember]
    @SSGMemberID int = NULL, @SSGID int = NULL, @StationID int = NULL, @ControllerID int = NULL,
    @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[SSGMembers] ON
    INSERT INTO [dbo].[SSGMembers] ([SSGMemberID], [SSGID], [StationID], [ControllerID])
    VALUES (@SSGMemberID, @SSGID, @StationID, @ControllerID)
    SET IDENTITY_INSERT [dbo].[SSGMembers] OFF
    SET @NewID = @SSGMemberID
END
ELSE
BEGIN
    INSERT INTO [dbo].[SSGMembers] ([SSGID], [StationID], [ControllerID])
    VALUES (@SSGID, @StationID, @ControllerID)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_SSGMember', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_SSGMember]
GO
CREATE PROCEDURE [dbo].[spUpdate_SSGMember]
    @SSGMemberID int = NULL, @SSGID int = NULL, @StationID int = NULL, @ControllerID int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[SSGMembers]
SET [SSGID] = @SSGID, [StationID] = @StationID, [ControllerID] = @ControllerID
WHERE [SSGMemberID] = @SSGMemberID
GO
IF OBJECT_ID(N'dbo.spDelete_SSGMember', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_SSGMember]
GO
CREATE PROCEDURE [dbo].[spDelete_SSGMember]
    @SSGMemberID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[SSGMembers]
WHERE [SSGMemberID] = @SSGMemberID
GO
IF OBJECT_ID(N'dbo.spDelete_SSGMembers', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_SSGMembers]
GO
CREATE PROCEDURE [dbo].[spDelete_SSGMembers]
    @SSGID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[SSGMembers]
WHERE [SSGID] = @SSGID
GO
IF OBJECT_ID(N'dbo.spInsert_Program', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Program]
GO
CREATE PROCEDURE [dbo].[spInsert_Program]
    @ProgramID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @EveryOtherDay bit = NULL,
    @WeekDay bit = NULL, @Interval bit = NULL, @Odd bit = NULL, @Even bit = NULL, @Sunday bit = NULL,
    @Monday bit = NULL, @Tuesday bit = NULL, @Wednesday bit = NULL, @Thursday bit = NULL, @Friday bit = NULL,
    @Saturday bit = NULL, @IntervalDays int = NULL, @FirstDate datetime = NULL, @ModifiedFlag bit = NULL,
    @SeasonAdjust int = NULL, @StartMode int = NULL, @SeasonAdjustMode int = NULL, @Name nvarchar(50) = NULL,
    @SafeName nvarchar(50) = NULL, @StationDelay int = NULL, @IntervalOnOffPattern nvarchar(50) = NULL,
    @OddEvenOnOffPattern nvarchar(50) = NULL, @IntervalOddEvenExclusion int = NULL, @IsETProg bit = NULL,
    @SendHeader bit = NULL, @SendRuntimes bit = NULL, @SendProgramName bit = NULL, @Transferring bit = 0,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[Programs] ON
    INSERT INTO [dbo].[Programs] ([ProgramID], [LocalID], [ControllerID], [EveryOtherDay], [WeekDay], [Interval], [Odd], [Even], [Sunday], [Monday],
        [Tuesday], [Wednesday], [Thursday], [Friday], [Saturday], [IntervalDays], [FirstDate], [ModifiedFlag],
        [SeasonAdjust], [StartMode], [SeasonAdjustMode], [Name], [SafeName], [StationDelay],
        [IntervalOnOffPattern], [OddEvenOnOffPattern], [IntervalOddEvenExclusion], [IsETProgram], [SendHeader],
        [SendRuntimes], [SendProgramName])
    VALUES (@ProgramID, @LocalID, @ControllerID, @EveryOtherDay, @WeekDay, @Interval, @Odd, @Even, @Sunday, @Monday, @Tuesday,
        @Wednesday, @Thursday, @Friday, @Saturday, @IntervalDays, @FirstDate, @ModifiedFlag, @SeasonAdjust,
        @StartMode, @SeasonAdjustMode, @Name, @SafeName, @StationDelay, @IntervalOnOffPattern,
        @OddEvenOnOffPattern, @IntervalOddEvenExclusion, @IsETProg, @SendHeader, @SendRuntimes,
        @SendProgramName)
    SET IDENTITY_INSERT [dbo].[Programs] OFF
    SET @NewID = @ProgramID
END
ELSE
BEGIN
    INSERT INTO [dbo].[Programs] ([LocalID], [ControllerID], [EveryOtherDay], [WeekDay], [Interval], [Odd], [Even], [Sunday], [Monday],
        [Tuesday], [Wednesday], [Thursday], [Friday], [Saturday], [IntervalDays], [FirstDate], [ModifiedFlag],
        [SeasonAdjust], [StartMode], [SeasonAdjustMode], [Name], [SafeName], [StationDelay],
        [IntervalOnOffPattern], [OddEvenOnOffPattern], [IntervalOddEvenExclusion], [IsETProgram], [SendHeader],
        [SendRuntimes], [SendProgramName])
    VALUES (@LocalID, @ControllerID, @EveryOtherDay, @WeekDay, @Interval, @Odd, @Even, @Sunday, @Monday, @Tuesday,
        @Wednesday, @Thursday, @Friday, @Saturday, @IntervalDays, @FirstDate, @ModifiedFlag, @SeasonAdjust,
        @StartMode, @SeasonAdjustMode, @Name, @SafeName, @StationDelay, @IntervalOnOffPattern,
        @OddEvenOnOffPattern, @IntervalOddEvenExclusion, @IsETProg, @SendHeader, @SendRuntimes,
        @SendProgramName)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_Program', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Program]
GO
CREATE PROCEDURE [dbo].[spUpdate_Program]
    @ProgramID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @EveryOtherDay bit = NULL,
    @WeekDay bit = NULL, @Interval bit = NULL, @Odd bit = NULL, @Even bit = NULL, @Sunday bit = NULL,
    @Monday bit = NULL, @Tuesday bit = NULL, @Wednesday bit = NULL, @Thursday bit = NULL, @Friday bit = NULL,
    @Saturday bit = NULL, @IntervalDays int = NULL, @FirstDate datetime = NULL, @ModifiedFlag bit = NULL,
    @SeasonAdjust int = NULL, @StartMode int = NULL, @SeasonAdjustMode int = NULL, @Name nvarchar(50) = NULL,
    @SafeName nvarchar(50) = NULL, @StationDelay int = NULL, @IntervalOnOffPattern nvarchar(50) = NULL,
    @OddEvenOnOffPattern nvarchar(50) = NULL, @IntervalOddEvenExclusion int = NULL, @IsETProg bit = NULL,
    @SendHeader bit = NULL, @SendRuntimes bit = NULL, @SendProgramName bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Programs]
SET [LocalID] = @LocalID, [ControllerID] = @ControllerID, [EveryOtherDay] = @EveryOtherDay,
    [WeekDay] = @WeekDay, [Interval] = @Interval, [Odd] = @Odd, [Even] = @Even, [Sunday] = @Sunday,
    [Monday] = @Monday, [Tuesday] = @Tuesday, [Wednesday] = @Wednesday, [Thursday] = @Thursday,
    [Friday] = @Friday, [Saturday] = @Saturday, [IntervalDays] = @IntervalDays, [FirstDate] = @FirstDate,
    [ModifiedFlag] = @ModifiedFlag, [SeasonAdjust] = @SeasonAdjust, [StartMode] = @StartMode,
    [SeasonAdjustMode] = @SeasonAdjustMode, [Name] = @Name, [SafeName] = @SafeName,
    [StationDelay] = @StationDelay, [IntervalOnOffPattern] = @IntervalOnOffPattern,
    [OddEvenOnOffPattern] = @OddEvenOnOffPattern, [IntervalOddEvenExclusion] = @IntervalOddEvenExclusion,
    [IsETProgram] = @IsETProg, [SendHeader] = @SendHeader, [SendRuntimes] = @SendRuntimes,
    [SendProgramName] = @SendProgramName
WHERE [ProgramID] = @ProgramID
GO
IF OBJECT_ID(N'dbo.spDelete_Program', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Program]
GO
CREATE PROCEDURE [dbo].[spDelete_Program]
    @ProgramID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Programs]
WHERE [ProgramID] = @ProgramID
GO
IF OBJECT_ID(N'dbo.spDelete_Programs', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Programs]
GO
CREATE PROCEDURE [dbo].[spDelete_Programs]
    @ControllerID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Programs]
WHERE [ControllerID] = @ControllerID
GO
IF OBJECT_ID(N'dbo.spInsert_Runtime', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Runtime]
GO
CREATE PROCEDURE [dbo].[spInsert_Runtime]
    @RunTimeID int = NULL, @LocalID int = NULL, @ProgramID int = NULL, @Runtime int = NULL, @X10 bit = NULL,
    @ModifiedFlag bit = NULL, @SSGID int = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[RunTimes] ON
    INSERT INTO [dbo].[RunTimes] ([RunTimeID], [LocalID], [ProgramID], [RunTime], [X10], [ModifiedFlag], [SSGID])
    VALUES (@RunTimeID, @LocalID, @ProgramID, @Runtime, @X10, @ModifiedFlag, @SSGID)
    SET IDENTITY_INSERT [dbo].[RunTimes] OFF
    SET @NewID = @RunTimeID
END
ELSE
BEGIN
    INSERT INTO [dbo].[RunTimes] ([LocalID], [ProgramID], [RunTime], [X10], [ModifiedFlag], [SSGID])
    VALUES (@LocalID, @ProgramID, @Runtime, @X10, @ModifiedFlag, @SSGID)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_RunTime', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_RunTime]
GO
CREATE PROCEDURE [dbo].[spUpdate_RunTime]
    @RunTimeID int = NULL, @ProgramID int = NULL, @Runtime int = NULL, @X10 int = NULL,
    @ModifiedFlag bit = NULL, @SSGID int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[RunTimes]
SET [ProgramID] = @ProgramID, [RunTime] = @Runtime, [X10] = @X10, [ModifiedFlag] = @ModifiedFlag,
    [SSGID] = @SSGID
WHERE [RunTimeID] = @RunTimeID
GO
IF OBJECT_ID(N'dbo.spDelete_RunTime', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_RunTime]
GO
CREATE PROCEDURE [dbo].[spDelete_RunTime]
    @RunTimeID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[RunTimes]
WHERE [RunTimeID] = @RunTimeID
GO
IF OBJECT_ID(N'dbo.spDelete_RunTimes', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_RunTimes]
GO
CREATE PROCEDURE [dbo].[spDelete_RunTimes]
    @ProgramID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[RunTimes]
WHERE [ProgramID] = @ProgramID
GO
IF OBJECT_ID(N'dbo.spInsert_RunTimeSSG', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_RunTimeSSG]
GO
CREATE PROCEDURE [dbo].[spInsert_RunTimeSSG]
    @RunTimeID int = NULL, @LocalID int = NULL, @ProgramID int = NULL, @Runtime int = NULL,
    @ModifiedFlag bit = NULL, @SSGID int = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[RunTimesSSGs] ON
    INSERT INTO [dbo].[RunTimesSSGs] ([RunTimeID], [LocalID], [ProgramID], [RunTime], [ModifiedFlag], [SSGID])
    VALUES (@RunTimeID, @LocalID, @ProgramID, @Runtime, @ModifiedFlag, @SSGID)
    SET IDENTITY_INSERT [dbo].[RunTimesSSGs] OFF
    SET @NewID = @RunTimeID
END
ELSE
BEGIN
    INSERT INTO [dbo].[RunTimesSSGs] ([LocalID], [ProgramID], [RunTime], [ModifiedFlag], [SSGID])
    VALUES (@LocalID, @ProgramID, @Runtime, @ModifiedFlag, @SSGID)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_RunTimeSSG', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_RunTimeSSG]
GO
CREATE PROCEDURE [dbo].[spUpdate_RunTimeSSG]
    @RunTimeID int = NULL, @ProgramID int = NULL, @Runtime int = NULL, @ModifiedFlag bit = NULL,
    @SSGID int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[RunTimesSSGs]
SET [ProgramID] = @ProgramID, [RunTime] = @Runtime, [ModifiedFlag] = @ModifiedFlag, [SSGID] = @SSGID
WHERE [RunTimeID] = @RunTimeID
GO
IF OBJECT_ID(N'dbo.spDelete_RunTimeSSG', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_RunTimeSSG]
GO
CREATE PROCEDURE [dbo].[spDelete_RunTimeSSG]
    @RunTimeID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[RunTimesSSGs]
WHERE [RunTimeID] = @RunTimeID
GO
IF OBJECT_ID(N'dbo.spInsert_StartTime', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_StartTime]
GO
CREATE PROCEDURE [dbo].[spInsert_StartTime]
    @StartTimeID int = NULL, @LocalID int = NULL, @ProgramID int = NULL, @StartTime nvarchar(10) = NULL,
    @ModifiedFlag bit = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[StartTimes] ON
    INSERT INTO [dbo].[StartTimes] ([StartTimeID], [LocalID], [ProgramID], [StartTime], [ModifiedFlag])
    VALUES (@StartTimeID, @LocalID, @ProgramID, @StartTime, @ModifiedFlag)
    SET IDENTITY_INSERT [dbo].[StartTimes] OFF
    SET @NewID = @StartTimeID
END
ELSE
BEGIN
    INSERT INTO [dbo].[StartTimes] ([LocalID], [ProgramID], [StartTime], [ModifiedFlag])
    VALUES (@LocalID, @ProgramID, @StartTime, @ModifiedFlag)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_StartTime', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_StartTime]
GO
CREATE PROCEDURE [dbo].[spUpdate_StartTime]
    @StartTimeID int = NULL, @LocalID int = NULL, @ProgramID int = NULL, @StartTime nvarchar(10) = NULL,
    @ModifiedFlag bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[StartTimes]
SET [LocalID] = @LocalID, [ProgramID] = @ProgramID, [StartTime] = @StartTime, [ModifiedFlag] = @ModifiedFlag
WHERE [StartTimeID] = @StartTimeID
GO
IF OBJECT_ID(N'dbo.spDelete_StartTime', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_StartTime]
GO
CREATE PROCEDURE [dbo].[spDelete_StartTime]
    @StartTimeID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[StartTimes]
WHERE [StartTimeID] = @StartTimeID
GO
IF OBJECT_ID(N'dbo.spDelete_StartTimes', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_StartTimes]
GO
CREATE PROCEDURE [dbo].[spDelete_StartTimes]
    @ProgramID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[StartTimes]
WHERE [ProgramID] = @ProgramID
GO
IF OBJECT_ID(N'dbo.spInsert_CustomManual', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_CustomManual]
GO
CREATE PROCEDURE [dbo].[spInsert_CustomManual]
    @CustomManualID int = NULL, @LocalID int = NULL, @Name nvarchar(50) = NULL, @SafeName nvarchar(50) = NULL,
    @ControllerID int = NULL, @UseStationCycleAndSoak bit = NULL, @Transferring bit = 0,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[CustomManuals] ON
    INSERT INTO [dbo].[CustomManuals] ([CustomManualID], [LocalID], [Name], [SafeName], [ControllerID], [UseStationCycleAndSoak])
    VALUES (@CustomManualID, @LocalID, @Name, @SafeName, @ControllerID, @UseStationCycleAndSoak)
    SET IDENTITY_INSERT [dbo].[CustomManuals] OFF
    SET @NewID = @CustomManualID
END
ELSE
BEGIN
    INSERT INTO [dbo].[CustomManuals] ([LocalID], [Name], [SafeName], [ControllerID], [UseStationCycleAndSoak])
    VALUES (@LocalID, @Name, @SafeName, @ControllerID, @UseStationCycleAndSoak)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_CustomManual', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_CustomManual]
GO
CREATE PROCEDURE [dbo].[spUpdate_CustomManual]
    @CustomManualID int = NULL, @LocalID int = NULL, @Name nvarchar(50) = NULL, @SafeName nvarchar(50) = NULL,
    @ControllerID int = NULL, @UseStationCycleAndSoak bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[CustomManuals]
SET [LocalID] = @LocalID, [Name] = @Name, [SafeName] = @SafeName, [ControllerID] = @ControllerID,
    [UseStationCycleAndSoak] = @UseStationCycleAndSoak
WHERE [CustomManualID] = @CustomManualID
GO
IF OBJECT_ID(N'dbo.spDelete_CM', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_CM]
GO
CREATE PROCEDURE [dbo].[spDelete_CM]
    @CMID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[CustomManuals]
WHERE [CustomManualID] = @CMID
GO
IF OBJECT_ID(N'dbo.spDelete_CMs', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_CMs]
GO
CREATE PROCEDURE [dbo].[spDelete_CMs]
    @ControllerID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[CustomManuals]
WHERE [ControllerID] = @ControllerID
GO
IF OBJECT_ID(N'dbo.spInsert_CustomManualEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_CustomManualEvent]
GO
CREATE PROCEDURE [dbo].[spInsert_CustomManualEvent]
    @EventID int = NULL, @LocalID int = NULL, @CustomManualID int = NULL, @StationID int = NULL,
    @SSGID int = NULL, @Runtime int = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[CustomManualEvents] ON
    INSERT INTO [dbo].[CustomManualEvents] ([EventID], [LocalID], [CustomManualID], [StationID], [SSGID], [Runtime])
    VALUES (@EventID, @LocalID, @CustomManualID, @StationID, @SSGID, @Runtime)
    SET IDENTITY_INSERT [dbo].[CustomManualEvents] OFF
    SET @NewID = @EventID
END
ELSE
BEGIN
    INSERT INTO [dbo].[CustomManualEvents] ([LocalID], [CustomManualID], [StationID], [SSGID], [Runtime])
    VALUES (@LocalID, @CustomManualID, @StationID, @SSGID, @Runtime)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_CustomManualEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_CustomManualEvent]
GO
CREATE PROCEDURE [dbo].[spUpdate_CustomManualEvent]
    @EventID int = NULL, @LocalID int = NULL, @CustomManualID int = NULL, @StationID int = NULL,
    @SSGID int = NULL, @Runtime int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[CustomManualEvents]
SET [LocalID] = @LocalID, [CustomManualID] = @CustomManualID, [StationID] = @StationID, [SSGID] = @SSGID,
    [Runtime] = @Runtime
WHERE [EventID] = @EventID
GO
IF OBJECT_ID(N'dbo.spDelete_CME', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_CME]
GO
CREATE PROCEDURE [dbo].[spDelete_CME]
    @CMEID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[CustomManualEvents]
WHERE [EventID] = @CMEID
GO
IF OBJECT_ID(N'dbo.spDelete_CMEs', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_CMEs]
GO
CREATE PROCEDURE [dbo].[spDelete_CMEs]
    @CMID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[CustomManualEvents]
WHERE [CustomManualID] = @CMID
GO
IF OBJECT_ID(N'dbo.spInsert_Note', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Note]
GO
CREATE PROCEDURE [dbo].[spInsert_Note]
    @NoteID int = NULL, @Date datetime = NULL, @Message nvarchar(1000) = NULL, @Recurrence int = NULL,
    @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[Notes] ON
    INSERT INTO [dbo].[Notes] ([NoteID], [Date], [Message], [Recurrence])
    VALUES (@NoteID, @Date, @Message, @Recurrence)
    SET IDENTITY_INSERT [dbo].[Notes] OFF
    SET @NewID = @NoteID
END
ELSE
BEGIN
    INSERT INTO [dbo].[Notes] ([Date], [Message], [Recurrence])
    VALUES (@Date, @Message, @Recurrence)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_Note', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Note]
GO
CREATE PROCEDURE [dbo].[spUpdate_Note]
    @NoteID int = NULL, @Date datetime = NULL, @Message nvarchar(1000) = NULL, @Recurrence int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Notes]
SET [Date] = @Date, [Message] = @Message, [Recurrence] = @Recurrence
WHERE [NoteID] = @NoteID
GO
IF OBJECT_ID(N'dbo.spDelete_Note', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Note]
GO
CREATE PROCEDURE [dbo].[spDelete_Note]
    @NoteID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Notes]
WHERE [NoteID] = @NoteID
GO
IF OBJECT_ID(N'dbo.spUpdate_OffDate', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_OffDate]
GO
CREATE PROCEDURE [dbo].[spUpdate_OffDate]
    @OffDateID int = NULL, @DeviceID int = NULL, @DeviceType int = NULL, @Date datetime = NULL,
    @Note nvarchar(255) = NULL, @Recurrrence int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[OffDates]
SET [DeviceID] = @DeviceID, [DeviceType] = @DeviceType, [Date] = @Date, [Note] = @Note,
    [Recurrence] = @Recurrrence
WHERE [OffDateID] = @OffDateID
GO
IF OBJECT_ID(N'dbo.spDelete_OffDate', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_OffDate]
GO
CREATE PROCEDURE [dbo].[spDelete_OffDate]
    @OffDateID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[OffDates]
WHERE [OffDateID] = @OffDateID
GO
IF OBJECT_ID(N'dbo.spInsert_NWW', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_NWW]
GO
CREATE PROCEDURE [dbo].[spInsert_NWW]
    @NonWWID int = NULL, @DeviceID int = NULL, @DeviceType int = NULL, @StartTime datetime = NULL,
    @EndTime datetime = NULL, @Repeat int = NULL, @Note nvarchar(255) = NULL, @Transferring bit = 0,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[NonWaterWindows] ON
    INSERT INTO [dbo].[NonWaterWindows] ([NonWWID], [DeviceID], [DeviceType], [StartTime], [EndTime], [Repeat], [Note])
    VALUES (@NonWWID, @DeviceID, @DeviceType, @StartTime, @EndTime, @Repeat, @Note)
    SET IDENTITY_INSERT [dbo].[NonWaterWindows] OFF
    SET @NewID = @NonWWID
END
ELSE
BEGIN
    INSERT INTO [dbo].[NonWaterWindows] ([DeviceID], [DeviceType], [StartTime], [EndTime], [Repeat], [Note])
    VALUES (@DeviceID, @DeviceType, @StartTime, @EndTime, @Repeat, @Note)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_NWW', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_NWW]
GO
CREATE PROCEDURE [dbo].[spUpdate_NWW]
    @NonWWID int = NULL, @DeviceID int = NULL, @DeviceType int = NULL, @StartTime datetime = NULL,
    @EndTime datetime = NULL, @Repeat int = NULL, @Note nvarchar(255) = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[NonWaterWindows]
SET [DeviceID] = @DeviceID, [DeviceType] = @DeviceType, [StartTime] = @StartTime, [EndTime] = @EndTime,
    [Repeat] = @Repeat, [Note] = @Note
WHERE [NonWWID] = @NonWWID
GO
IF OBJECT_ID(N'dbo.spDelete_NWW', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_NWW]
GO
CREATE PROCEDURE [dbo].[spDelete_NWW]
    @NonWWID int = NULL, @DeviceType int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[NonWaterWindows]
WHERE [NonWWID] = @NonWWID AND [DeviceType] = @DeviceType
GO
IF OBJECT_ID(N'dbo.spInsert_ACCNWW', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCNWW]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCNWW]
    @ID int = NULL, @ProgramID int = NULL, @Notes nvarchar(255) = NULL, @StartTime datetime = NULL,
    @EndTime datetime = NULL, @DailySchedule nvarchar(50) = NULL, @ReferenceDate datetime = NULL,
    @ControllerID int = NULL, @InUse bit = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[ACCNonWaterWindows] ON
    INSERT INTO [dbo].[ACCNonWaterWindows] ([ID], [ProgramID], [Notes], [StartTime], [EndTime], [DailySchedule], [ReferenceDate], [ControllerID],
        [InUse])
    VALUES (@ID, @ProgramID, @Notes, @StartTime, @EndTime, @DailySchedule, @ReferenceDate, @ControllerID, @InUse)
    SET IDENTITY_INSERT [dbo].[ACCNonWaterWindows] OFF
    SET @NewID = @ID
END
ELSE
BEGIN
    INSERT INTO [dbo].[ACCNonWaterWindows] ([ProgramID], [Notes], [StartTime], [EndTime], [DailySchedule], [ReferenceDate], [ControllerID],
        [InUse])
    VALUES (@ProgramID, @Notes, @StartTime, @EndTime, @DailySchedule, @ReferenceDate, @ControllerID, @InUse)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_ACCNWW', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ACCNWW]
GO
CREATE PROCEDURE [dbo].[spUpdate_ACCNWW]
    @ID int = NULL, @ProgramID int = NULL, @Notes nvarchar(255) = NULL, @StartTime datetime = NULL,
    @EndTime datetime = NULL, @DailySchedule nvarchar(50) = NULL, @ReferenceDate datetime = NULL,
    @ControllerID int = NULL, @InUse bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ACCNonWaterWindows]
SET [ProgramID] = @ProgramID, [Notes] = @Notes, [StartTime] = @StartTime, [EndTime] = @EndTime,
    [DailySchedule] = @DailySchedule, [ReferenceDate] = @ReferenceDate, [ControllerID] = @ControllerID,
    [InUse] = @InUse
WHERE [ID] = @ID
GO
IF OBJECT_ID(N'dbo.spDelete_ACCNWW', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ACCNWW]
GO
CREATE PROCEDURE [dbo].[spDelete_ACCNWW]
    @ID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ACCNonWaterWindows]
WHERE [ID] = @ID
GO
IF OBJECT_ID(N'dbo.spInsert_ACCSensor', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCSensor]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCSensor]
    @SensorID int = NULL, @ControllerID int = NULL, @LocalID int = NULL, @SensorType int = NULL,
    @SensorResponse int = NULL, @SensorTriggerDelay int = NULL, @SensorShutdownTime int = NULL,
    @SensorName nvarchar(50) = NULL, @SensorLocation int = NULL, @Address int = NULL, @DomId int = NULL,
    @Port int = NULL, @SendSensor bit = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[ACCSensors] ON
    INSERT INTO [dbo].[ACCSensors] ([SensorID], [ControllerID], [LocalID], [SensorType], [SensorResponse], [SensorTriggerDelay], [SensorShutdownTime],
        [SensorName], [SensorLocation], [Address], [DomId], [Port], [SendSensor])
    VALUES (@SensorID, @ControllerID, @LocalID, @SensorType, @SensorResponse, @SensorTriggerDelay, @SensorShutdownTime,
        @SensorName, @SensorLocation, @Address, @DomId, @Port, @SendSensor)
    SET IDENTITY_INSERT [dbo].[ACCSensors] OFF
    SET @NewID = @SensorID
END
ELSE
BEGIN
    INSERT INTO [dbo].[ACCSensors] ([ControllerID], [LocalID], [SensorType], [SensorResponse], [SensorTriggerDelay], [SensorShutdownTime],
        [SensorName], [SensorLocation], [Address], [DomId], [Port], [SendSensor])
    VALUES (@ControllerID, @LocalID, @SensorType, @SensorResponse, @SensorTriggerDelay, @SensorShutdownTime,
        @SensorName, @SensorLocation, @Address, @DomId, @Port, @SendSensor)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_ACCSensor', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ACCSensor]
GO
CREATE PROCEDURE [dbo].[spUpdate_ACCSensor]
    @SensorID int = NULL, @ControllerID int = NULL, @LocalID int = NULL, @SensorType int = NULL,
    @SensorResponse int = NULL, @SensorTriggerDelay int = NULL, @SensorShutdownTime int = NULL,
    @SensorName nvarchar(50) = NULL, @SensorLocation int = NULL, @Address int = NULL, @DomId int = NULL,
    @Port int = NULL, @SendSensor bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ACCSensors]
SET [ControllerID] = @ControllerID, [LocalID] = @LocalID, [SensorType] = @SensorType,
    [SensorResponse] = @SensorResponse, [SensorTriggerDelay] = @SensorTriggerDelay,
    [SensorShutdownTime] = @SensorShutdownTime, [SensorName] = @SensorName, [SensorLocation] = @SensorLocation,
    [Address] = @Address, [DomId] = @DomId, [Port] = @Port, [SendSensor] = @SendSensor
WHERE [SensorID] = @SensorID
GO
IF OBJECT_ID(N'dbo.spDelete_ACCSensor', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ACCSensor]
GO
CREATE PROCEDURE [dbo].[spDelete_ACCSensor]
    @SensorID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ACCSensors]
WHERE [SensorID] = @SensorID
GO
IF OBJECT_ID(N'dbo.spDelete_ACCSensors', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ACCSensors]
GO
CREATE PROCEDURE [dbo].[spDelete_ACCSensors]
    @ControllerID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ACCSensors]
WHERE [ControllerID] = @ControllerID
GO
IF OBJECT_ID(N'dbo.spInsert_ACCSensorResponse', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCSensorResponse]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCSensorResponse]
    @ACCSensorResponseID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @SensorInput int = NULL,
    @ProgramNumber int = NULL, @SiteResponse int = NULL, @ControllerResponseMode int = NULL,
    @ProgramResponse int = NULL, @SendSensorOperation bit = NULL, @Transferring bit = 0,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[ACCSensorResponses] ON
    INSERT INTO [dbo].[ACCSensorResponses] ([ACCSensorResponseID], [LocalID], [ControllerID], [SensorInput], [ProgramNumber], [SiteResponse], [ControllerResponseMode],
        [ProgramResponse], [SendSensorOperation])
    VALUES (@ACCSensorResponseID, @LocalID, @ControllerID, @SensorInput, @ProgramNumber, @SiteResponse, @ControllerResponseMode,
        @ProgramResponse, @SendSensorOperation)
    SET IDENTITY_INSERT [dbo].[ACCSensorResponses] OFF
    SET @NewID = @ACCSensorResponseID
END
ELSE
BEGIN
    INSERT INTO [dbo].[ACCSensorResponses] ([LocalID], [ControllerID], [SensorInput], [ProgramNumber], [SiteResponse], [ControllerResponseMode],
        [ProgramResponse], [SendSensorOperation])
    VALUES (@LocalID, @ControllerID, @SensorInput, @ProgramNumber, @SiteResponse, @ControllerResponseMode,
        @ProgramResponse, @SendSensorOperation)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_ACCSensorResponse', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ACCSensorResponse]
GO
CREATE PROCEDURE [dbo].[spUpdate_ACCSensorResponse]
    @ACCSensorResponseID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @SensorInput int = NULL,
    @ProgramNumber int = NULL, @SiteResponse int = NULL, @ControllerResponseMode int = NULL,
    @ProgramResponse int = NULL, @SendSensorOperation bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ACCSensorResponses]
SET [LocalID] = @LocalID, [ControllerID] = @ControllerID, [SensorInput] = @SensorInput,
    [ProgramNumber] = @ProgramNumber, [SiteResponse] = @SiteResponse,
    [ControllerResponseMode] = @ControllerResponseMode, [ProgramResponse] = @ProgramResponse,
    [SendSensorOperation] = @SendSensorOperation
WHERE [ACCSensorResponseID] = @ACCSensorResponseID
GO
IF OBJECT_ID(N'dbo.spDelete_ACCSensorResponse', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ACCSensorResponse]
GO
CREATE PROCEDURE [dbo].[spDelete_ACCSensorResponse]
    @ACCSensorResponseID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ACCSensorResponses]
WHERE [ACCSensorResponseID] = @ACCSensorResponseID
GO
IF OBJECT_ID(N'dbo.spDelete_ACCSensorResponses', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ACCSensorResponses]
GO
CREATE PROCEDURE [dbo].[spDelete_ACCSensorResponses]
    @ControllerID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ACCSensorResponses]
WHERE [ControllerID] = @ControllerID
GO
IF OBJECT_ID(N'dbo.spInsert_FlowMeter', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_FlowMeter]
GO
CREATE PROCEDURE [dbo].[spInsert_FlowMeter]
    @ID int = NULL, @LocalID int = NULL, @FlowMeterName nvarchar(50) = NULL, @ControllerID int = NULL,
    @FlowMeterType int = NULL, @PipeSize float = NULL, @Delay int = NULL, @Address int = NULL,
    @DomId int = NULL, @SensorLocation int = NULL, @Offset decimal(8, 2) = NULL, @KFactor decimal(8, 2) = NULL,
    @Port int = NULL, @SendFlowSensor bit = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[FlowMeters] ON
    INSERT INTO [dbo].[FlowMeters] ([ID], [LocalID], [FlowMeterName], [ControllerID], [FlowMeterType], [PipeSize], [Delay], [Address], [DomId],
        [SensorLocation], [Offset], [KFactor], [Port], [SendFlowSensor])
    VALUES (@ID, @LocalID, @FlowMeterName, @ControllerID, @FlowMeterType, @PipeSize, @Delay, @Address, @DomId,
        @SensorLocation, @Offset, @KFactor, @Port, @SendFlowSensor)
    SET IDENTITY_INSERT [dbo].[FlowMeters] OFF
    SET @NewID = @ID
END
ELSE
BEGIN
    INSERT INTO [dbo].[FlowMeters] ([LocalID], [FlowMeterName], [ControllerID], [FlowMeterType], [PipeSize], [Delay], [Address], [DomId],
        [SensorLocation], [Offset], [KFactor], [Port], [SendFlowSensor])
    VALUES (@LocalID, @FlowMeterName, @ControllerID, @FlowMeterType, @PipeSize, @Delay, @Address, @DomId,
        @SensorLocation, @Offset, @KFactor, @Port, @SendFlowSensor)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_FlowMeter', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_FlowMeter]
GO
CREATE PROCEDURE [dbo].[spUpdate_FlowMeter]
    @ID int = NULL, @LocalID int = NULL, @FlowMeterName nvarchar(50) = NULL, @ControllerID int = NULL,
    @FlowMeterType int = NULL, @PipeSize float = NULL, @Delay int = NULL, @Address int = NULL,
    @DomId int = NULL, @SensorLocation int = NULL, @Offset decimal(8, 2) = NULL, @KFactor decimal(8, 2) = NULL,
    @Port int = NULL, @SendFlowSensor bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[FlowMeters]
SET [LocalID] = @LocalID, [FlowMeterName] = @FlowMeterName, [ControllerID] = @ControllerID,
    [FlowMeterType] = @FlowMeterType, [PipeSize] = @PipeSize, [Delay] = @Delay, [Address] = @Address,
    [DomId] = @DomId, [SensorLocation] = @SensorLocation, [Offset] = @Offset, [KFactor] = @KFactor,
    [Port] = @Port, [SendFlowSensor] = @SendFlowSensor
WHERE [ID] = @ID
GO
IF OBJECT_ID(N'dbo.spDelete_FlowMeter', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_FlowMeter]
GO
CREATE PROCEDURE [dbo].[spDelete_FlowMeter]
    @FlowMeterID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[FlowMeters]
WHERE [ID] = @FlowMeterID
GO
IF OBJECT_ID(N'dbo.spInsert_Alarm', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Alarm]
GO
CREATE PROCEDURE [dbo].[spInsert_Alarm]
    @AlarmID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @Type int = NULL,
    @Date datetime = NULL, @StartTime datetime = NULL, @Duration int = NULL, @CompleteFlag bit = NULL,
    @NotReadFlag bit = NULL, @LocationID int = NULL, @ACCProgramID int = NULL, @ACCDescriptionCode int = NULL,
    @ACCReasonCode int = NULL, @ACCModeCode int = NULL, @LogType int = NULL, @Address int = NULL,
    @AddressType int = NULL, @ProgramIndex int = NULL, @FacepackFirmwareVersion int = NULL,
    @FacepackEngineeringVersion int = NULL, @SSGNumber int = NULL, @Transferring bit = 0,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[Alarms] ON
    INSERT INTO [dbo].[Alarms] ([AlarmID], [LocalID], [ControllerID], [Type], [Date], [StartTime], [Duration], [CompleteFlag], [NotReadFlag],
        [LocationID], [ACCProgramID], [ACCDescriptionCode], [ACCReasonCode], [ACCModeCode], [LogType],
        [Address], [AddressType], [ProgramIndex], [FacepackFirmwareVersion], [FacepackEngineeringVersion],
        [SSGNumber])
    VALUES (@AlarmID, @LocalID, @ControllerID, @Type, @Date, @StartTime, @Duration, @CompleteFlag, @NotReadFlag, @LocationID,
        @ACCProgramID, @ACCDescriptionCode, @ACCReasonCode, @ACCModeCode, @LogType, @Address, @AddressType,
        @ProgramIndex, @FacepackFirmwareVersion, @FacepackEngineeringVersion, @SSGNumber)
    SET IDENTITY_INSERT [dbo].[Alarms] OFF
    SET @NewID = @AlarmID
END
ELSE
BEGIN
    INSERT INTO [dbo].[Alarms] ([LocalID], [ControllerID], [Type], [Date], [StartTime], [Duration], [CompleteFlag], [NotReadFlag],
        [LocationID], [ACCProgramID], [ACCDescriptionCode], [ACCReasonCode], [ACCModeCode], [LogType],
        [Address], [AddressType], [ProgramIndex], [FacepackFirmwareVersion], [FacepackEngineeringVersion],
        [SSGNumber])
    VALUES (@LocalID, @ControllerID, @Type, @Date, @StartTime, @Duration, @CompleteFlag, @NotReadFlag, @LocationID,
        @ACCProgramID, @ACCDescriptionCode, @ACCReasonCode, @ACCModeCode, @LogType, @Address, @AddressType,
        @ProgramIndex, @FacepackFirmwareVersion, @FacepackEngineeringVersion, @SSGNumber)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spUpdate_Alarm', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Alarm]
GO
CREATE PROCEDURE [dbo].[spUpdate_Alarm]
    @AlarmID int = NULL, @CompleteFlag bit = NULL, @NotReadFlag bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Alarms]
SET [CompleteFlag] = @CompleteFlag, [NotReadFlag] = @NotReadFlag
WHERE [AlarmID] = @AlarmID
GO
IF OBJECT_ID(N'dbo.spDelete_Alarm', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Alarm]
GO
CREATE PROCEDURE [dbo].[spDelete_Alarm]
    @AlarmID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Alarms]
WHERE [AlarmID] = @AlarmID
GO
IF OBJECT_ID(N'dbo.spClearAlarmsByController', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spClearAlarmsByController]
GO
CREATE PROCEDURE [dbo].[spClearAlarmsByController]
    @ControllerID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Alarms]
WHERE [ControllerID] = @ControllerID
GO
IF OBJECT_ID(N'dbo.spGet_AlarmCounts', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spGet_AlarmCounts]
GO
CREATE PROCEDURE [dbo].[spGet_AlarmCounts]
    @Level int = 0
AS
SET NOCOUNT ON
-- @Level 0 counts the unread alarms of each site, any other level those of each controller.
IF (@Level = 0)
    SELECT c.[LocationID], COUNT(a.[AlarmID]) AS AlarmCt
    FROM [dbo].[Alarms] a INNER JOIN [dbo].[Controllers] c ON a.[ControllerID] = c.[ControllerID]
    WHERE a.[NotReadFlag] = 1
    GROUP BY c.[LocationID]
ELSE
    SELECT a.[ControllerID], COUNT(a.[AlarmID]) AS AlarmCt
    FROM [dbo].[Alarms] a
    WHERE a.[NotReadFlag] = 1
    GROUP BY a.[ControllerID]
GO
IF OBJECT_ID(N'dbo.spGet_AlarmCountsForRange', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spGet_AlarmCountsForRange]
GO
CREATE PROCEDURE [dbo].[spGet_AlarmCountsForRange]
    @ControllerID int = NULL,
    @StartDate datetime = NULL,
    @EndDate datetime = NULL
AS
SET NOCOUNT ON
SELECT COUNT(*) AS AlarmCt
FROM [dbo].[Alarms]
WHERE [ControllerID] = @ControllerID AND [StartTime] >= @StartDate AND [StartTime] <= @EndDate
GO
IF OBJECT_ID(N'dbo.spGetAlarmsByController', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spGetAlarmsByController]
GO
CREATE PROCEDURE [dbo].[spGetAlarmsByController]
    @ControllerID int = NULL,
    @DateStart datetime = NULL,
    @DateEnd datetime = NULL
AS
SET NOCOUNT ON
SELECT *
FROM [dbo].[Alarms]
WHERE [ControllerID] = @ControllerID AND [StartTime] >= @DateStart AND [StartTime] <= @DateEnd
ORDER BY [StartTime]
GO
IF OBJECT_ID(N'dbo.spInsert_HistoricalEvents', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_HistoricalEvents]
GO
CREATE PROCEDURE [dbo].[spInsert_HistoricalEvents]
    @LocalID int = NULL, @StationID int = NULL, @ProgramLocalID int = NULL, @StartTime datetime = NULL,
    @Duration int = NULL, @WaterFlow float = NULL, @EventDate datetime = NULL, @WaterFlowSetting int = NULL,
    @SSGID int = NULL, @SiteName varchar(150) = NULL, @ControllerName varchar(150) = NULL,
    @StationName varchar(150) = NULL, @ProgramName varchar(150) = NULL, @WaterDeficitReconciled int = NULL,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[HistoricalEvents] ([LocalID], [StationID], [ProgramLocalID], [StartTime], [Duration], [WaterFlow], [EventDate],
        [WaterFlowSetting], [SSGID], [SiteName], [ControllerName], [StationName], [ProgramName],
        [WaterDeficitReconciled])
VALUES (@LocalID, @StationID, @ProgramLocalID, @StartTime, @Duration, @WaterFlow, @EventDate,
        @WaterFlowSetting, @SSGID, @SiteName, @ControllerName, @StationName, @ProgramName,
        @WaterDeficitReconciled)
SET @NewID = SCOPE_IDENTITY()
GO
IF OBJECT_ID(N'dbo.spUpdate_HistoricalEvents', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_HistoricalEvents]
GO
CREATE PROCEDURE [dbo].[spUpdate_HistoricalEvents]
    @HistID int = NULL, @WaterDeficitReconciled int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[HistoricalEvents]
SET [WaterDeficitReconciled] = @WaterDeficitReconciled
WHERE [HistID] = @HistID
GO
IF OBJECT_ID(N'dbo.spDelete_HistoricalEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_HistoricalEvent]
GO
CREATE PROCEDURE [dbo].[spDelete_HistoricalEvent]
    @HistID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[HistoricalEvents]
WHERE [HistID] = @HistID
GO
IF OBJECT_ID(N'dbo.spInsert_StationLogItems', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_StationLogItems]
GO
CREATE PROCEDURE [dbo].[spInsert_StationLogItems]
    @ControllerID int = NULL, @StationIndex int = NULL, @StartTime datetime = NULL, @Duration int = NULL,
    @Description int = NULL, @Mode int = NULL, @ProgramIndex int = NULL, @DeviceType int = NULL,
    @FacepackFirmwareVersion int = NULL, @FacepackEngineeringVersion int = NULL, @SSGIndex int = NULL,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[StationLogItems] ([ControllerID], [StationIndex], [StartTime], [Duration], [Description], [Mode], [ProgramIndex],
        [DeviceType], [FacepackFirmwareVersion], [FacepackEngineeringVersion], [SSGIndex])
VALUES (@ControllerID, @StationIndex, @StartTime, @Duration, @Description, @Mode, @ProgramIndex, @DeviceType,
        @FacepackFirmwareVersion, @FacepackEngineeringVersion, @SSGIndex)
SET @NewID = SCOPE_IDENTITY()
GO
IF OBJECT_ID(N'dbo.spInsert_CommReports', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_CommReports]
GO
CREATE PROCEDURE [dbo].[spInsert_CommReports]
    @ReportDate datetime = NULL, @ReportTime datetime = NULL, @Description nvarchar(255) = NULL,
    @TransmissionType int = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[CommReports] ([ReportDate], [ReportTime], [Description], [TransmissionType])
VALUES (@ReportDate, @ReportTime, @Description, @TransmissionType)
SET @NewID = SCOPE_IDENTITY()
GO
IF OBJECT_ID(N'dbo.spInsert_CommListenerItems', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_CommListenerItems]
GO
CREATE PROCEDURE [dbo].[spInsert_CommListenerItems]
    @LocalID int = NULL, @CommReportID int = NULL, @CommMSGType int = NULL, @ItemTime datetime = NULL,
    @SiteID int = NULL, @ControllerID int = NULL, @SiteName nvarchar(150) = NULL,
    @ControllerName nvarchar(150) = NULL, @ItemText nvarchar(1000) = NULL, @Indentation int = NULL
AS
SET NOCOUNT ON
INSERT INTO [dbo].[CommListenerItems] ([LocalID], [CommReportID], [CommMSGType], [ItemTime], [SiteID], [ControllerID], [SiteName],
        [ControllerName], [ItemText], [Indentation])
VALUES (@LocalID, @CommReportID, @CommMSGType, @ItemTime, @SiteID, @ControllerID, @SiteName, @ControllerName,
        @ItemText, @Indentation)
GO
IF OBJECT_ID(N'dbo.spInsert_CommFailureItems', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_CommFailureItems]
GO
CREATE PROCEDURE [dbo].[spInsert_CommFailureItems]
    @LocalID int = NULL, @CommReportID int = NULL, @ItemTime datetime = NULL, @Command nvarchar(255) = NULL,
    @RootCommand nvarchar(255) = NULL, @SiteID int = NULL, @ControllerID int = NULL,
    @SiteName nvarchar(150) = NULL, @ControllerName nvarchar(150) = NULL
AS
SET NOCOUNT ON
INSERT INTO [dbo].[CommFailureItems] ([LocalID], [CommReportID], [ItemTime], [Command], [RootCommand], [SiteID], [ControllerID], [SiteName],
        [ControllerName])
VALUES (@LocalID, @CommReportID, @ItemTime, @Command, @RootCommand, @SiteID, @ControllerID, @SiteName,
        @ControllerName)
GO
IF OBJECT_ID(N'dbo.spInsert_CommSimpleSummaries', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_CommSimpleSummaries]
GO
CREATE PROCEDURE [dbo].[spInsert_CommSimpleSummaries]
    @CommReportID int = NULL, @IsAutoSync bit = NULL, @MainCommand nvarchar(255) = NULL,
    @TotalFailures int = NULL
AS
SET NOCOUNT ON
INSERT INTO [dbo].[CommSimpleSummaries] ([CommReportID], [IsAutoSync], [MainCommand], [TotalFailures])
VALUES (@CommReportID, @IsAutoSync, @MainCommand, @TotalFailures)
GO
IF OBJECT_ID(N'dbo.spInsert_ACCControllerFlowHistories', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCControllerFlowHistories]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCControllerFlowHistories]
    @CommDate datetime = NULL, @CommTime datetime = NULL, @ControllerID int = NULL, @TodayFlow float = NULL,
    @YesterdayFlow float = NULL, @ThisWeekFlow float = NULL, @LastWeekFlow float = NULL,
    @ThisMonthFlow float = NULL, @LastMonthFlow float = NULL, @ThisYearFlow float = NULL,
    @LastYearFlow float = NULL
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ACCControllerLevelFlowHistories] ([CommDate], [CommTime], [ControllerID], [TodayFlow], [YesterdayFlow], [ThisWeekFlow], [LastWeekFlow],
        [ThisMonthFlow], [LastMonthFlow], [ThisYearFlow], [LastYearFlow])
VALUES (@CommDate, @CommTime, @ControllerID, @TodayFlow, @YesterdayFlow, @ThisWeekFlow, @LastWeekFlow,
        @ThisMonthFlow, @LastMonthFlow, @ThisYearFlow, @LastYearFlow)
GO
IF OBJECT_ID(N'dbo.spInsert_ACCProgramFlowHistories', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCProgramFlowHistories]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCProgramFlowHistories]
    @CommDate datetime = NULL, @CommTime datetime = NULL, @ProgramID int = NULL, @TodayFlow float = NULL,
    @YesterdayFlow float = NULL, @ThisWeekFlow float = NULL, @LastWeekFlow float = NULL,
    @ThisMonthFlow float = NULL, @LastMonthFlow float = NULL, @ThisYearFlow float = NULL,
    @LastYearFlow float = NULL
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ACCProgramLevelFlowHistories] ([CommDate], [CommTime], [ProgramID], [TodayFlow], [YesterdayFlow], [ThisWeekFlow], [LastWeekFlow],
        [ThisMonthFlow], [LastMonthFlow], [ThisYearFlow], [LastYearFlow])
VALUES (@CommDate, @CommTime, @ProgramID, @TodayFlow, @YesterdayFlow, @ThisWeekFlow, @LastWeekFlow,
        @ThisMonthFlow, @LastMonthFlow, @ThisYearFlow, @LastYearFlow)
GO
IF OBJECT_ID(N'dbo.spInsert_ACCSSGLevelFlowHistories', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCSSGLevelFlowHistories]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCSSGLevelFlowHistories]
    @CommDate datetime = NULL, @CommTime datetime = NULL, @ControllerID int = NULL, @SSGID int = NULL,
    @SSGNumber int = NULL, @TodayFlow float = NULL, @YesterdayFlow float = NULL, @ThisWeekFlow float = NULL,
    @LastWeekFlow float = NULL, @ThisMonthFlow float = NULL, @LastMonthFlow float = NULL,
    @ThisYearFlow float = NULL, @LastYearFlow float = NULL
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ACCSSGLevelFlowHistories] ([CommDate], [CommTime], [ControllerID], [SSGID], [SSGNumber], [TodayFlow], [YesterdayFlow],
        [ThisWeekFlow], [LastWeekFlow], [ThisMonthFlow], [LastMonthFlow], [ThisYearFlow], [LastYearFlow])
VALUES (@CommDate, @CommTime, @ControllerID, @SSGID, @SSGNumber, @TodayFlow, @YesterdayFlow, @ThisWeekFlow,
        @LastWeekFlow, @ThisMonthFlow, @LastMonthFlow, @ThisYearFlow, @LastYearFlow)
GO
IF OBJECT_ID(N'dbo.spInsert_ACCStationLevelFlowHistories', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCStationLevelFlowHistories]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCStationLevelFlowHistories]
    @CommDate datetime = NULL, @CommTime datetime = NULL, @ControllerID int = NULL, @StationID int = NULL,
    @StationNumber int = NULL, @TodayFlow float = NULL, @YesterdayFlow float = NULL,
    @ThisWeekFlow float = NULL, @LastWeekFlow float = NULL, @ThisMonthFlow float = NULL,
    @LastMonthFlow float = NULL, @ThisYearFlow float = NULL, @LastYearFlow float = NULL
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ACCStationLevelFlowHistories] ([CommDate], [CommTime], [ControllerID], [StationID], [StationNumber], [TodayFlow], [YesterdayFlow],
        [ThisWeekFlow], [LastWeekFlow], [ThisMonthFlow], [LastMonthFlow], [ThisYearFlow], [LastYearFlow])
VALUES (@CommDate, @CommTime, @ControllerID, @StationID, @StationNumber, @TodayFlow, @YesterdayFlow,
        @ThisWeekFlow, @LastWeekFlow, @ThisMonthFlow, @LastMonthFlow, @ThisYearFlow, @LastYearFlow)
GO
IF OBJECT_ID(N'dbo.spDelete_CtlLevelFlowHistories', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_CtlLevelFlowHistories]
GO
CREATE PROCEDURE [dbo].[spDelete_CtlLevelFlowHistories]
    @ControllerID int = NULL, @CommDate datetime = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ACCControllerLevelFlowHistories]
WHERE [ControllerID] = @ControllerID AND [CommDate] = @CommDate
GO
IF OBJECT_ID(N'dbo.spDelete_ProgLevelFlowHistories', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ProgLevelFlowHistories]
GO
CREATE PROCEDURE [dbo].[spDelete_ProgLevelFlowHistories]
    @ProgramID int = NULL, @CommDate datetime = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ACCProgramLevelFlowHistories]
WHERE [ProgramID] = @ProgramID AND [CommDate] = @CommDate
GO
IF OBJECT_ID(N'dbo.spDelete_ACCSSGLevelFlowHistories', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ACCSSGLevelFlowHistories]
GO
CREATE PROCEDURE [dbo].[spDelete_ACCSSGLevelFlowHistories]
    @ControllerID int = NULL, @CommDate datetime = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ACCSSGLevelFlowHistories]
WHERE [ControllerID] = @ControllerID AND [CommDate] = @CommDate
GO
IF OBJECT_ID(N'dbo.spDelete_ACCStationLevelFlowHistories', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ACCStationLevelFlowHistories]
GO
CREATE PROCEDURE [dbo].[spDelete_ACCStationLevelFlowHistories]
    @ControllerID int = NULL, @CommDate datetime = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ACCStationLevelFlowHistories]
WHERE [ControllerID] = @ControllerID AND [CommDate] = @CommDate
GO
IF OBJECT_ID(N'dbo.spInsert_ACCFlowDetailPoint', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCFlowDetailPoint]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCFlowDetailPoint]
    @PointID int = NULL, @SiteID int = NULL, @ControllerID int = NULL, @Flow float = NULL,
    @MinuteVal int = NULL, @ReportDate datetime = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[ACCFlowDetailPoints] ON
    INSERT INTO [dbo].[ACCFlowDetailPoints] ([PointID], [SiteID], [ControllerID], [Flow], [MinuteVal], [ReportDate])
    VALUES (@PointID, @SiteID, @ControllerID, @Flow, @MinuteVal, @ReportDate)
    SET IDENTITY_INSERT [dbo].[ACCFlowDetailPoints] OFF
    SET @NewID = @PointID
END
ELSE
BEGIN
    INSERT INTO [dbo].[ACCFlowDetailPoints] ([SiteID], [ControllerID], [Flow], [MinuteVal], [ReportDate])
    VALUES (@SiteID, @ControllerID, @Flow, @MinuteVal, @ReportDate)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spInsert_ETRetrievalEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ETRetrievalEvent]
GO
CREATE PROCEDURE [dbo].[spInsert_ETRetrievalEvent]
    @ControllerID int = NULL, @ETMode int = NULL, @RetrievalTime datetime = NULL,
    @ETAccumulation decimal(10, 4) = NULL, @RainAccumulation decimal(10, 4) = NULL,
    @RollingETRate decimal(10, 4) = NULL, @CommActionType int = NULL, @Temp decimal(8, 2) = NULL,
    @Humidity decimal(8, 2) = NULL, @Solar decimal(8, 2) = NULL, @WindHour int = NULL, @WindMinute int = NULL,
    @Revision varchar(20) = NULL, @IsValid bit = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ETRetrievalEvent] ([ControllerID], [ETMode], [RetrievalTime], [ETAccumulation], [RainAccumulation], [RollingETRate],
        [CommActionType], [Temp], [Humidity], [Solar], [WindHour], [WindMinute], [Revision], [IsValid])
VALUES (@ControllerID, @ETMode, @RetrievalTime, @ETAccumulation, @RainAccumulation, @RollingETRate,
        @CommActionType, @Temp, @Humidity, @Solar, @WindHour, @WindMinute, @Revision, @IsValid)
SET @NewID = SCOPE_IDENTITY()
GO
IF OBJECT_ID(N'dbo.spUpdate_ETRetrievalEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ETRetrievalEvent]
GO
CREATE PROCEDURE [dbo].[spUpdate_ETRetrievalEvent]
    @ID int = NULL, @ControllerID int = NULL, @ETMode int = NULL, @RetrievalTime datetime = NULL,
    @ETAccumulation decimal(10, 4) = NULL, @RainAccumulation decimal(10, 4) = NULL,
    @RollingETRate decimal(10, 4) = NULL, @CommActionType int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ETRetrievalEvent]
SET [ControllerID] = @ControllerID, [ETMode] = @ETMode, [RetrievalTime] = @RetrievalTime,
    [ETAccumulation] = @ETAccumulation, [RainAccumulation] = @RainAccumulation,
    [RollingETRate] = @RollingETRate, [CommActionType] = @CommActionType
WHERE [ID] = @ID
GO
IF OBJECT_ID(N'dbo.spDelete_ETRetrievalEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ETRetrievalEvent]
GO
CREATE PROCEDURE [dbo].[spDelete_ETRetrievalEvent]
    @ID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ETRetrievalEvent]
WHERE [ID] = @ID
GO
IF OBJECT_ID(N'dbo.spInsert_ETDataPoint', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ETDataPoint]
GO
CREATE PROCEDURE [dbo].[spInsert_ETDataPoint]
    @ControllerID int = NULL, @ControllerName nvarchar(60) = NULL, @DateMarker datetime = NULL,
    @HourMarker int = NULL, @ET float = NULL, @Solar float = NULL, @Temp float = NULL, @Humidity float = NULL,
    @Rain float = NULL, @Wind float = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ETDetailDataPoints] ([ControllerID], [ControllerName], [DateMarker], [HourMarker], [ET], [Solar], [Temp], [Humidity],
        [Rain], [Wind])
VALUES (@ControllerID, @ControllerName, @DateMarker, @HourMarker, @ET, @Solar, @Temp, @Humidity, @Rain, @Wind)
SET @NewID = SCOPE_IDENTITY()
GO
IF OBJECT_ID(N'dbo.spUpdate_ETDataPoint', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ETDataPoint]
GO
CREATE PROCEDURE [dbo].[spUpdate_ETDataPoint]
    @CtlID int = NULL, @DateMarker datetime = NULL, @HourMarker int = NULL,
    @ControllerName nvarchar(60) = NULL, @ET float = NULL, @Solar float = NULL, @Temp float = NULL,
    @Humidity float = NULL, @Rain float = NULL, @Wind float = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ETDetailDataPoints]
SET [ControllerName] = @ControllerName, [ET] = @ET, [Solar] = @Solar, [Temp] = @Temp, [Humidity] = @Humidity,
    [Rain] = @Rain, [Wind] = @Wind
WHERE [ControllerID] = @CtlID AND [DateMarker] = @DateMarker AND [HourMarker] = @HourMarker
GO
IF OBJECT_ID(N'dbo.spDelete_ETDataPoint', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ETDataPoint]
GO
CREATE PROCEDURE [dbo].[spDelete_ETDataPoint]
    @ID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ETDetailDataPoints]
WHERE [ID] = @ID
GO
IF OBJECT_ID(N'dbo.spInsert_ETManualIrrigationDeficitRules', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ETManualIrrigationDeficitRules]
GO
CREATE PROCEDURE [dbo].[spInsert_ETManualIrrigationDeficitRules]
    @ControllerID int = NULL, @MaintenanceRadioManualSingleStationMode bit = NULL,
    @MaintenanceRadioManualSSGMode bit = NULL, @ICRManualSingleStationMode bit = NULL,
    @ManualOneStationMode bit = NULL, @ManualProgramMode bit = NULL, @ICRManualProgramMode bit = NULL,
    @CustomManualProgramMode bit = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ETManualIrrigationDeficitRules] ([ControllerID], [MaintenanceRadioManualSingleStationMode], [MaintenanceRadioManualSSGMode],
        [ICRManualSingleStationMode], [ManualOneStationMode], [ManualProgramMode], [ICRManualProgramMode],
        [CustomManualProgramMode])
VALUES (@ControllerID, @MaintenanceRadioManualSingleStationMode, @MaintenanceRadioManualSSGMode,
        @ICRManualSingleStationMode, @ManualOneStationMode, @ManualProgramMode, @ICRManualProgramMode,
        @CustomManualProgramMode)
SET @NewID = SCOPE_IDENTITY()
GO
IF OBJECT_ID(N'dbo.spUpdate_ETManualIrrigationDeficitRules', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ETManualIrrigationDeficitRules]
GO
CREATE PROCEDURE [dbo].[spUpdate_ETManualIrrigationDeficitRules]
    @ID int = NULL, @MaintenanceRadioManualSingleStationMode bit = NULL,
    @MaintenanceRadioManualSSGMode bit = NULL, @ICRManualSingleStationMode bit = NULL,
    @ManualOneStationMode bit = NULL, @ManualProgramMode bit = NULL, @ICRManualProgramMode bit = NULL,
    @CustomManualProgramMode bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ETManualIrrigationDeficitRules]
SET [MaintenanceRadioManualSingleStationMode] = @MaintenanceRadioManualSingleStationMode,
    [MaintenanceRadioManualSSGMode] = @MaintenanceRadioManualSSGMode,
    [ICRManualSingleStationMode] = @ICRManualSingleStationMode, [ManualOneStationMode] = @ManualOneStationMode,
    [ManualProgramMode] = @ManualProgramMode, [ICRManualProgramMode] = @ICRManualProgramMode,
    [CustomManualProgramMode] = @CustomManualProgramMode
WHERE [ID] = @ID
GO
IF OBJECT_ID(N'dbo.spDelete_ETManualIrrigationDeficitRules', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ETManualIrrigationDeficitRules]
GO
CREATE PROCEDURE [dbo].[spDelete_ETManualIrrigationDeficitRules]
    @ID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ETManualIrrigationDeficitRules]
WHERE [ID] = @ID
GO
IF OBJECT_ID(N'dbo.spInsert_Plant', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Plant]
GO
CREATE PROCEDURE [dbo].[spInsert_Plant]
    @Name nvarchar(50) = NULL, @Type int = NULL, @Variety int = NULL, @CropCoefficient decimal(18, 2) = NULL,
    @RootDepth decimal(18, 2) = NULL, @IsInUse bit = NULL, @IsFullET bit = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[Plants] ([Name], [Type], [Variety], [CropCoefficient], [RootDepth], [IsInUse], [IsFullET])
VALUES (@Name, @Type, @Variety, @CropCoefficient, @RootDepth, @IsInUse, @IsFullET)
SET @NewID = SCOPE_IDENTITY()
GO
IF OBJECT_ID(N'dbo.spUpdate_Plant', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Plant]
GO
CREATE PROCEDURE [dbo].[spUpdate_Plant]
    @PlantID int = NULL, @Name nvarchar(50) = NULL, @Type int = NULL, @Variety int = NULL,
    @CropCoefficient decimal(18, 2) = NULL, @RootDepth decimal(18, 2) = NULL, @IsInUse bit = NULL,
    @IsFullET bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Plants]
SET [Name] = @Name, [Type] = @Type, [Variety] = @Variety, [CropCoefficient] = @CropCoefficient,
    [RootDepth] = @RootDepth, [IsInUse] = @IsInUse, [IsFullET] = @IsFullET
WHERE [PlantID] = @PlantID
GO
IF OBJECT_ID(N'dbo.spDelete_Plant', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Plant]
GO
CREATE PROCEDURE [dbo].[spDelete_Plant]
    @PlantID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Plants]
WHERE [PlantID] = @PlantID
GO
IF OBJECT_ID(N'dbo.spInsert_Map', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Map]
GO
CREATE PROCEDURE [dbo].[spInsert_Map]
    @MapURI nvarchar(500) = NULL, @MapType int = NULL, @ServerSource int = NULL, @MapDesignation int = NULL,
    @NavigationParameters nvarchar(4000) = NULL, @IsRootMap bit = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[Maps] ([MapURI], [MapType], [ServerSource], [MapDesignation], [NavigationParameters], [IsRootMap])
VALUES (@MapURI, @MapType, @ServerSource, @MapDesignation, @NavigationParameters, @IsRootMap)
SET @NewID = SCOPE_IDENTITY()
GO
IF OBJECT_ID(N'dbo.spUpdate_Map', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Map]
GO
CREATE PROCEDURE [dbo].[spUpdate_Map]
    @MapID int = NULL, @MapURI nvarchar(500) = NULL, @MapType int = NULL, @ServerSource int = NULL,
    @MapDesignation int = NULL, @NavigationParameters nvarchar(4000) = NULL, @IsRootMap bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Maps]
SET [MapURI] = @MapURI, [MapType] = @MapType, [ServerSource] = @ServerSource,
    [MapDesignation] = @MapDesignation, [NavigationParameters] = @NavigationParameters,
    [IsRootMap] = @IsRootMap
WHERE [MapID] = @MapID
GO
IF OBJECT_ID(N'dbo.spDelete_Map', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Map]
GO
CREATE PROCEDURE [dbo].[spDelete_Map]
    @MapID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Maps]
WHERE [MapID] = @MapID
GO
IF OBJECT_ID(N'dbo.spGet_Resources', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spGet_Resources]
GO
CREATE PROCEDURE [dbo].[spGet_Resources]

AS
SET NOCOUNT ON
SELECT [ResourceID], [ResourceName], [OriginalString], [StringValue]
FROM [dbo].[Resources]
GO
IF OBJECT_ID(N'dbo.spGet_CustomManualsCount', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spGet_CustomManualsCount]
GO
CREATE PROCEDURE [dbo].[spGet_CustomManualsCount]

AS
SET NOCOUNT ON
SELECT COUNT(*) AS ItemCount
FROM [dbo].[CustomManuals]
GO
IF OBJECT_ID(N'dbo.spGet_SSGsCount', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spGet_SSGsCount]
GO
CREATE PROCEDURE [dbo].[spGet_SSGsCount]

AS
SET NOCOUNT ON
SELECT COUNT(*) AS ItemCount
FROM [dbo].[SSGs]
GO
IF OBJECT_ID(N'dbo.spGet_ProgramsCount', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spGet_ProgramsCount]
GO
CREATE PROCEDURE [dbo].[spGet_ProgramsCount]

AS
SET NOCOUNT ON
SELECT COUNT(*) AS ItemCount
FROM [dbo].[Programs]
GO
IF OBJECT_ID(N'dbo.spGet_StationsCount', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spGet_StationsCount]
GO
CREATE PROCEDURE [dbo].[spGet_StationsCount]

AS
SET NOCOUNT ON
SELECT COUNT(*) AS ItemCount
FROM [dbo].[Stations]
GO
IF OBJECT_ID(N'dbo.dba_SpaceUsed', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[dba_SpaceUsed]
GO
CREATE PROCEDURE [dbo].[dba_SpaceUsed]
    @SourceDB sysname = NULL
AS
SET NOCOUNT ON
SELECT OBJECT_NAME(s.[object_id]) AS TabName,
    CAST(SUM(s.[used_page_count]) * 8 / 1024.0 AS decimal(18, 2)) AS DataMB
FROM sys.dm_db_partition_stats s
WHERE OBJECTPROPERTY(s.[object_id], 'IsUserTable') = 1
GROUP BY s.[object_id]
ORDER BY TabName
GO