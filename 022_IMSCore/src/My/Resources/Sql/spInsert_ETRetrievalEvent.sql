IF OBJECT_ID(N'dbo.spInsert_ETRetrievalEvent', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ETRetrievalEvent]
GO
CREATE PROCEDURE [dbo].[spInsert_ETRetrievalEvent]
    @ControllerID int = NULL, @ETMode int = NULL, @RetrievalTime datetime = NULL,
    @ETAccumulation decimal(10, 4) = NULL, @RainAccumulation decimal(10, 4) = NULL,
    @RollingETRate decimal(10, 4) = NULL, @CommActionType int = NULL, @Temp decimal(8, 2) = NULL,
    @Humidity decimal(8, 2) = NULL, @Solar decimal(8, 2) = NULL, @WindHour int = NULL, @WindMinute int = NULL,
    @Revision varchar(20) = NULL, @IsValid bit = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ETRetrievalEvent] ([ControllerID], [ETMode], [RetrievalTime], [ETAccumulation], [RainAccumulation], [RollingETRate],
        [CommActionType], [Temp], [Humidity], [Solar], [WindHour], [WindMinute], [Revision], [IsValid])
VALUES (@ControllerID, @ETMode, @RetrievalTime, @ETAccumulation, @RainAccumulation, @RollingETRate,
        @CommActionType, @Temp, @Humidity, @Solar, @WindHour, @WindMinute, @Revision, @IsValid)
SET @NewID = SCOPE_IDENTITY()
GO