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