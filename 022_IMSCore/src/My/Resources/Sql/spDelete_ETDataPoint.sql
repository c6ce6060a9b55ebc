IF OBJECT_ID(N'dbo.spDelete_ETDataPoint', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_ETDataPoint]
GO
CREATE PROCEDURE [dbo].[spDelete_ETDataPoint]
    @ID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[ETDetailDataPoints]
WHERE [ID] = @ID
GO