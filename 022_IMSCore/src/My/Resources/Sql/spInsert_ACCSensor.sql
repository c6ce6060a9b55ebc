IF OBJECT_ID(N'dbo.spInsert_ACCSensor', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCSensor]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCSensor]
    @SensorID int = NULL, @ControllerID int = NULL, @LocalID int = NULL, @SensorType int = NULL,
    @SensorResponse int = NULL, @SensorTriggerDelay int = NULL, @SensorShutdownTime int = NULL,
    @SensorName nvarchar(50) = NULL, @SensorLocation int = NULL, @Address int = NULL, @DomId int = NULL,
    @Port int = NULL, @SendSensor bit = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[ACCSensors] ON
    INSERT INTO [dbo].[ACCSensors] ([SensorID], [ControllerID], [LocalID], [SensorType], [SensorResponse], [SensorTriggerDelay], [SensorShutdownTime],
        [SensorName], [SensorLocation], [Address], [DomId], [Port], [SendSensor])
    VALUES (@SensorID, @ControllerID, @LocalID, @SensorType, @SensorResponse, @SensorTriggerDelay, @SensorShutdownTime,
        @SensorName, @SensorLocation, @Address, @DomId, @Port, @SendSensor)
    SET IDENTITY_INSERT [dbo].[ACCSensors] OFF
    SET @NewID = @SensorID
END
ELSE
BEGIN
    INSERT INTO [dbo].[ACCSensors] ([ControllerID], [LocalID], [SensorType], [SensorResponse], [SensorTriggerDelay], [SensorShutdownTime],
        [SensorName], [SensorLocation], [Address], [DomId], [Port], [SendSensor])
    VALUES (@ControllerID, @LocalID, @SensorType, @SensorResponse, @SensorTriggerDelay, @SensorShutdownTime,
        @SensorName, @SensorLocation, @Address, @DomId, @Port, @SendSensor)
    SET @NewID = SCOPE_IDENTITY()
END
GO