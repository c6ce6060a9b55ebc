IF OBJECT_ID(N'dbo.spUpdate_Map', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Map]
GO
CREATE PROCEDURE [dbo].[spUpdate_Map]
    @MapID int = NULL, @MapURI nvarchar(500) = NULL, @MapType int = NULL, @ServerSource int = NULL,
    @MapDesignation int = NULL, @NavigationParameters nvarchar(4000) = NULL, @IsRootMap bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Maps]
SET [MapURI] = @MapURI, [MapType] = @MapType, [ServerSource] = @ServerSource,
    [MapDesignation] = @MapDesignation, [NavigationParameters] = @NavigationParameters,
    [IsRootMap] = @IsRootMap
WHERE [MapID] = @MapID
GO