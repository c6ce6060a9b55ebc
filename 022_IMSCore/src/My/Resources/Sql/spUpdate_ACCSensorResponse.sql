IF OBJECT_ID(N'dbo.spUpdate_ACCSensorResponse', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_ACCSensorResponse]
GO
CREATE PROCEDURE [dbo].[spUpdate_ACCSensorResponse]
    @ACCSensorResponseID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @SensorInput int = NULL,
    @ProgramNumber int = NULL, @SiteResponse int = NULL, @ControllerResponseMode int = NULL,
    @ProgramResponse int = NULL, @SendSensorOperation bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[ACCSensorResponses]
SET [LocalID] = @LocalID, [ControllerID] = @ControllerID, [SensorInput] = @SensorInput,
    [ProgramNumber] = @ProgramNumber, [SiteResponse] = @SiteResponse,
    [ControllerResponseMode] = @ControllerResponseMode, [ProgramResponse] = @ProgramResponse,
    [SendSensorOperation] = @SendSensorOperation
WHERE [ACCSensorResponseID] = @ACCSensorResponseID
GO