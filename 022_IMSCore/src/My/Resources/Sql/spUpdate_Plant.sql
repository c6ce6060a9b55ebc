IF OBJECT_ID(N'dbo.spUpdate_Plant', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Plant]
GO
CREATE PROCEDURE [dbo].[spUpdate_Plant]
    @PlantID int = NULL, @Name nvarchar(50) = NULL, @Type int = NULL, @Variety int = NULL,
    @CropCoefficient decimal(18, 2) = NULL, @RootDepth decimal(18, 2) = NULL, @IsInUse bit = NULL,
    @IsFullET bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Plants]
SET [Name] = @Name, [Type] = @Type, [Variety] = @Variety, [CropCoefficient] = @CropCoefficient,
    [RootDepth] = @RootDepth, [IsInUse] = @IsInUse, [IsFullET] = @IsFullET
WHERE [PlantID] = @PlantID
GO