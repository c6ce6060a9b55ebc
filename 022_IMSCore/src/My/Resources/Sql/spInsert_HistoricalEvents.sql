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