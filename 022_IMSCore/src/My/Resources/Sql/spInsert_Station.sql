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