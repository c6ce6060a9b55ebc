IF OBJECT_ID(N'dbo.spInsert_FlowMeter', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_FlowMeter]
GO
CREATE PROCEDURE [dbo].[spInsert_FlowMeter]
    @ID int = NULL, @LocalID int = NULL, @FlowMeterName nvarchar(50) = NULL, @ControllerID int = NULL,
    @FlowMeterType int = NULL, @PipeSize float = NULL, @Delay int = NULL, @Address int = NULL,
    @DomId int = NULL, @SensorLocation int = NULL, @Offset decimal(8, 2) = NULL, @KFactor decimal(8, 2) = NULL,
    @Port int = NULL, @SendFlowSensor bit = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[FlowMeters] ON
    INSERT INTO [dbo].[FlowMeters] ([ID], [LocalID], [FlowMeterName], [ControllerID], [FlowMeterType], [PipeSize], [Delay], [Address], [DomId],
        [SensorLocation], [Offset], [KFactor], [Port], [SendFlowSensor])
    VALUES (@ID, @LocalID, @FlowMeterName, @ControllerID, @FlowMeterType, @PipeSize, @Delay, @Address, @DomId,
        @SensorLocation, @Offset, @KFactor, @Port, @SendFlowSensor)
    SET IDENTITY_INSERT [dbo].[FlowMeters] OFF
    SET @NewID = @ID
END
ELSE
BEGIN
    INSERT INTO [dbo].[FlowMeters] ([LocalID], [FlowMeterName], [ControllerID], [FlowMeterType], [PipeSize], [Delay], [Address], [DomId],
        [SensorLocation], [Offset], [KFactor], [Port], [SendFlowSensor])
    VALUES (@LocalID, @FlowMeterName, @ControllerID, @FlowMeterType, @PipeSize, @Delay, @Address, @DomId,
        @SensorLocation, @Offset, @KFactor, @Port, @SendFlowSensor)
    SET @NewID = SCOPE_IDENTITY()
END
GO