IF COL_LENGTH(N'dbo.Alarms', N'LogType') IS NULL
    ALTER TABLE [dbo].[Alarms] ADD [LogType] int NULL
GO
IF COL_LENGTH(N'dbo.Alarms', N'Address') IS NULL
    ALTER TABLE [dbo].[Alarms] ADD [Address] int NULL
GO
IF COL_LENGTH(N'dbo.Alarms', N'AddressType') IS NULL
    ALTER TABLE [dbo].[Alarms] ADD [AddressType] int NULL
GO
IF COL_LENGTH(N'dbo.Alarms', N'ProgramIndex') IS NULL
    ALTER TABLE [dbo].[Alarms] ADD [ProgramIndex] int NULL
GO
IF OBJECT_ID(N'dbo.spInsert_Alarm', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Alarm]
GO
CREATE PROCEDURE [dbo].[spInsert_Alarm]
    @AlarmID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @Type int = NULL,
    @Date datetime = NULL, @StartTime datetime = NULL, @Duration int = NULL, @CompleteFlag bit = NULL,
    @NotReadFlag bit = NULL, @LocationID int = NULL, @ACCProgramID int = NULL, @ACCDescriptionCode int = NULL,
    @ACCReasonCode int = NULL, @ACCModeCode int = NULL, @LogType int = NULL, @Address int = NULL,
    @AddressType int = NULL, @ProgramIndex int = NULL, @FacepackFirmwareVersion int = NULL,
    @FacepackEngineeringVersion int = NULL, @SSGNumber int = NULL, @Transferring bit = 0,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[Alarms] ON
    INSERT INTO [dbo].[Alarms] ([AlarmID], [LocalID], [ControllerID], [Type], [Date], [StartTime], [Duration], [CompleteFlag], [NotReadFlag],
        [LocationID], [ACCProgramID], [ACCDescriptionCode], [ACCReasonCode], [ACCModeCode], [LogType],
        [Address], [AddressType], [ProgramIndex], [FacepackFirmwareVersion], [FacepackEngineeringVersion],
        [SSGNumber])
    VALUES (@AlarmID, @LocalID, @ControllerID, @Type, @Date, @StartTime, @Duration, @CompleteFlag, @NotReadFlag, @LocationID,
        @ACCProgramID, @ACCDescriptionCode, @ACCReasonCode, @ACCModeCode, @LogType, @Address, @AddressType,
        @ProgramIndex, @FacepackFirmwareVersion, @FacepackEngineeringVersion, @SSGNumber)
    SET IDENTITY_INSERT [dbo].[Alarms] OFF
    SET @NewID = @AlarmID
END
ELSE
BEGIN
    INSERT INTO [dbo].[Alarms] ([LocalID], [ControllerID], [Type], [Date], [StartTime], [Duration], [CompleteFlag], [NotReadFlag],
        [LocationID], [ACCProgramID], [ACCDescriptionCode], [ACCReasonCode], [ACCModeCode], [LogType],
        [Address], [AddressType], [ProgramIndex], [FacepackFirmwareVersion], [FacepackEngineeringVersion],
        [SSGNumber])
    VALUES (@LocalID, @ControllerID, @Type, @Date, @StartTime, @Duration, @CompleteFlag, @NotReadFlag, @LocationID,
        @ACCProgramID, @ACCDescriptionCode, @ACCReasonCode, @ACCModeCode, @LogType, @Address, @AddressType,
        @ProgramIndex, @FacepackFirmwareVersion, @FacepackEngineeringVersion, @SSGNumber)
    SET @NewID = SCOPE_IDENTITY()
END
GO
IF OBJECT_ID(N'dbo.spDelete_Alarm', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spDelete_Alarm]
GO
CREATE PROCEDURE [dbo].[spDelete_Alarm]
    @AlarmID int = NULL
AS
SET NOCOUNT ON
DELETE FROM [dbo].[Alarms]
WHERE [AlarmID] = @AlarmID
GO