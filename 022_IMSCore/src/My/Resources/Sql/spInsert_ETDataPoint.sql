IF OBJECT_ID(N'dbo.spInsert_ETDataPoint', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ETDataPoint]
GO
CREATE PROCEDURE [dbo].[spInsert_ETDataPoint]
    @ControllerID int = NULL, @ControllerName nvarchar(60) = NULL, @DateMarker datetime = NULL,
    @HourMarker int = NULL, @ET float = NULL, @Solar float = NULL, @Temp float = NULL, @Humidity float = NULL,
    @Rain float = NULL, @Wind float = NULL, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[ETDetailDataPoints] ([ControllerID], [ControllerName], [DateMarker], [HourMarker], [ET], [Solar], [Temp], [Humidity],
        [Rain], [Wind])
VALUES (@ControllerID, @ControllerName, @DateMarker, @HourMarker, @ET, @Solar, @Temp, @Humidity, @Rain, @Wind)
SET @NewID = SCOPE_IDENTITY()
GO