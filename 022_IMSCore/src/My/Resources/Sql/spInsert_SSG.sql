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