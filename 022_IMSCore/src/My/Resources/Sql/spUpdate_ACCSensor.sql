IF OBJECT_ID(N'dbo.spUpdate_ACCSensor', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ACCSensor]
GO
CREATE PROCEDURE [dbo].[spUpdate_ACCSensor]
    @SensorID int = NULL, @ControllerID int = NULL, @LocalID int = NULL, @SensorType int = NULL,
    @SensorResponse int = NULL, @SensorTriggerDelay int = NULL, @SensorShutdownTime int = NULL,
    @SensorName nvarchar(50) = NULL, @SensorLocation int = NULL, @Address int = NULL, @DomId int = NULL,
    @Port int = NULL, @SendSensor bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ACCSensors]
SET [ControllerID] = @ControllerID, [LocalID] = @LocalID, [SensorType] = @SensorType,
    [SensorResponse] = @SensorResponse, [SensorTriggerDelay] = @SensorTriggerDelay,
    [SensorShutdownTime] = @SensorShutdownTime, [SensorName] = @SensorName, [SensorLocation] = @SensorLocation,
    [Address] = @Address, [DomId] = @DomId, [Port] = @Port, [SendSensor] = @SendSensor
WHERE [SensorID] = @SensorID
GO