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