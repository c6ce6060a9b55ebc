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