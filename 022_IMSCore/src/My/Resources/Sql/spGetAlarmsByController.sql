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