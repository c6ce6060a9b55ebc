IF OBJECT_ID(N'dbo.spDelete_Map', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Map]
GO
CREATE PROCEDURE [dbo].[spDelete_Map]
    @MapID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Maps]
WHERE [MapID] = @MapID
GO