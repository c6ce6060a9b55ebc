IF OBJECT_ID(N'dbo.spUpdate_HistoricalEvents', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_HistoricalEvents]
GO
CREATE PROCEDURE [dbo].[spUpdate_HistoricalEvents]
    @HistID int = NULL, @WaterDeficitReconciled int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[HistoricalEvents]
SET [WaterDeficitReconciled] = @WaterDeficitReconciled
WHERE [HistID] = @HistID
GO