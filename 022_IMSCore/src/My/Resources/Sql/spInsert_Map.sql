IF OBJECT_ID(N'dbo.spInsert_Map', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Map]
GO
CREATE PROCEDURE [dbo].[spInsert_Map]
    @MapURI nvarchar(500) = NULL, @MapType int = NULL, @ServerSource int = NULL, @MapDesignation int = NULL,
    @NavigationParameters nvarchar(4000) = NULL, @IsRootMap bit = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[Maps] ([MapURI], [MapType], [ServerSource], [MapDesignation], [NavigationParameters], [IsRootMap])
VALUES (@MapURI, @MapType, @ServerSource, @MapDesignation, @NavigationParameters, @IsRootMap)
SET @NewID = SCOPE_IDENTITY()
GO