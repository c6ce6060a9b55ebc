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