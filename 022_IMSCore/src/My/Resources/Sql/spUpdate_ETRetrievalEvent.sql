IF OBJECT_ID(N'dbo.spUpdate_ETRetrievalEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ETRetrievalEvent]
GO
CREATE PROCEDURE [dbo].[spUpdate_ETRetrievalEvent]
    @ID int = NULL, @ControllerID int = NULL, @ETMode int = NULL, @RetrievalTime datetime = NULL,
    @ETAccumulation decimal(10, 4) = NULL, @RainAccumulation decimal(10, 4) = NULL,
    @RollingETRate decimal(10, 4) = NULL, @CommActionType int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ETRetrievalEvent]
SET [ControllerID] = @ControllerID, [ETMode] = @ETMode, [RetrievalTime] = @RetrievalTime,
    [ETAccumulation] = @ETAccumulation, [RainAccumulation] = @RainAccumulation,
    [RollingETRate] = @RollingETRate, [CommActionType] = @CommActionType
WHERE [ID] = @ID
GO