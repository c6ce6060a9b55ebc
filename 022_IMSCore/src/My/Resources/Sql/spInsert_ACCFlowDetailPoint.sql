IF OBJECT_ID(N'dbo.spInsert_ACCFlowDetailPoint', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCFlowDetailPoint]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCFlowDetailPoint]
    @PointID int = NULL, @SiteID int = NULL, @ControllerID int = NULL, @Flow float = NULL,
    @MinuteVal int = NULL, @ReportDate datetime = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[ACCFlowDetailPoints] ON
    INSERT INTO [dbo].[ACCFlowDetailPoints] ([PointID], [SiteID], [ControllerID], [Flow], [MinuteVal], [ReportDate])
    VALUES (@PointID, @SiteID, @ControllerID, @Flow, @MinuteVal, @ReportDate)
    SET IDENTITY_INSERT [dbo].[ACCFlowDetailPoints] OFF
    SET @NewID = @PointID
END
ELSE
BEGIN
    INSERT INTO [dbo].[ACCFlowDetailPoints] ([SiteID], [ControllerID], [Flow], [MinuteVal], [ReportDate])
    VALUES (@SiteID, @ControllerID, @Flow, @MinuteVal, @ReportDate)
    SET @NewID = SCOPE_IDENTITY()
END
GO