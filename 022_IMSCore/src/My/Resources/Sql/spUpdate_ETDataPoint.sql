IF OBJECT_ID(N'dbo.spUpdate_ETDataPoint', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ETDataPoint]
GO
CREATE PROCEDURE [dbo].[spUpdate_ETDataPoint]
    @CtlID int = NULL, @DateMarker datetime = NULL, @HourMarker int = NULL,
    @ControllerName nvarchar(60) = NULL, @ET float = NULL, @Solar float = NULL, @Temp float = NULL,
    @Humidity float = NULL, @Rain float = NULL, @Wind float = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ETDetailDataPoints]
SET [ControllerName] = @ControllerName, [ET] = @ET, [Solar] = @Solar, [Temp] = @Temp, [Humidity] = @Humidity,
    [Rain] = @Rain, [Wind] = @Wind
WHERE [ControllerID] = @CtlID AND [DateMarker] = @DateMarker AND [HourMarker] = @HourMarker
GO