IF OBJECT_ID(N'dbo.spUpdate_Alarm', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Alarm]
GO
CREATE PROCEDURE [dbo].[spUpdate_Alarm]
    @AlarmID int = NULL, @CompleteFlag bit = NULL, @NotReadFlag bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Alarms]
SET [CompleteFlag] = @CompleteFlag, [NotReadFlag] = @NotReadFlag
WHERE [AlarmID] = @AlarmID
GO