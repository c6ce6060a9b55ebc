IF OBJECT_ID(N'dbo.spInsert_Plant', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Plant]
GO
CREATE PROCEDURE [dbo].[spInsert_Plant]
    @Name nvarchar(50) = NULL, @Type int = NULL, @Variety int = NULL, @CropCoefficient decimal(18, 2) = NULL,
    @RootDepth decimal(18, 2) = NULL, @IsInUse bit = NULL, @IsFullET bit = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[Plants] ([Name], [Type], [Variety], [CropCoefficient], [RootDepth], [IsInUse], [IsFullET])
VALUES (@Name, @Type, @Variety, @CropCoefficient, @RootDepth, @IsInUse, @IsFullET)
SET @NewID = SCOPE_IDENTITY()
GO