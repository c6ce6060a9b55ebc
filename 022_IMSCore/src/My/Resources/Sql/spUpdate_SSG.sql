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