IF OBJECT_ID(N'dbo.spUpdate_FlowMeter', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_FlowMeter]
GO
CREATE PROCEDURE [dbo].[spUpdate_FlowMeter]
    @ID int = NULL, @LocalID int = NULL, @FlowMeterName nvarchar(50) = NULL, @ControllerID int = NULL,
    @FlowMeterType int = NULL, @PipeSize float = NULL, @Delay int = NULL, @Address int = NULL,
    @DomId int = NULL, @SensorLocation int = NULL, @Offset decimal(8, 2) = NULL, @KFactor decimal(8, 2) = NULL,
    @Port int = NULL, @SendFlowSensor bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[FlowMeters]
SET [LocalID] = @LocalID, [FlowMeterName] = @FlowMeterName, [ControllerID] = @ControllerID,
    [FlowMeterType] = @FlowMeterType, [PipeSize] = @PipeSize, [Delay] = @Delay, [Address] = @Address,
    [DomId] = @DomId, [SensorLocation] = @SensorLocation, [Offset] = @Offset, [KFactor] = @KFactor,
    [Port] = @Port, [SendFlowSensor] = @SendFlowSensor
WHERE [ID] = @ID
GO