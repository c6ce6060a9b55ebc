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