IF OBJECT_ID(N'dbo.spInsert_ACCSensorResponse', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_ACCSensorResponse]
GO
CREATE PROCEDURE [dbo].[spInsert_ACCSensorResponse]
    @ACCSensorResponseID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @SensorInput int = NULL,
    @ProgramNumber int = NULL, @SiteResponse int = NULL, @ControllerResponseMode int = NULL,
    @ProgramResponse int = NULL, @SendSensorOperation bit = NULL, @Transferring bit = 0,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[ACCSensorResponses] ON
    INSERT INTO [dbo].[ACCSensorResponses] ([ACCSensorResponseID], [LocalID], [ControllerID], [SensorInput], [ProgramNumber], [SiteResponse], [ControllerResponseMode],
        [ProgramResponse], [SendSensorOperation])
    VALUES (@ACCSensorResponseID, @LocalID, @ControllerID, @SensorInput, @ProgramNumber, @SiteResponse, @ControllerResponseMode,
        @ProgramResponse, @SendSensorOperation)
    SET IDENTITY_INSERT [dbo].[ACCSensorResponses] OFF
    SET @NewID = @ACCSensorResponseID
END
ELSE
BEGIN
    INSERT INTO [dbo].[ACCSensorResponses] ([LocalID], [ControllerID], [SensorInput], [ProgramNumber], [SiteResponse], [ControllerResponseMode],
        [ProgramResponse], [SendSensorOperation])
    VALUES (@LocalID, @ControllerID, @SensorInput, @ProgramNumber, @SiteResponse, @ControllerResponseMode,
        @ProgramResponse, @SendSensorOperation)
    SET @NewID = SCOPE_IDENTITY()
END
GO