IF OBJECT_ID(N'dbo.spDelete_HistoricalEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_HistoricalEvent]
GO
CREATE PROCEDURE [dbo].[spDelete_HistoricalEvent]
    @HistID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[HistoricalEvents]
WHERE [HistID] = @HistID
GO