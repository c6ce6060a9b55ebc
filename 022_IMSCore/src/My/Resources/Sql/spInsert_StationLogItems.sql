IF OBJECT_ID(N'dbo.spInsert_StationLogItems', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_StationLogItems]
GO
CREATE PROCEDURE [dbo].[spInsert_StationLogItems]
    @ControllerID int = NULL, @StationIndex int = NULL, @StartTime datetime = NULL, @Duration int = NULL,
    @Description int = NULL, @Mode int = NULL, @ProgramIndex int = NULL, @DeviceType int = NULL,
    @FacepackFirmwareVersion int = NULL, @FacepackEngineeringVersion int = NULL, @SSGIndex int = NULL,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
INSERT INTO [dbo].[StationLogItems] ([ControllerID], [StationIndex], [StartTime], [Duration], [Description], [Mode], [ProgramIndex],
        [DeviceType], [FacepackFirmwareVersion], [FacepackEngineeringVersion], [SSGIndex])
VALUES (@ControllerID, @StationIndex, @StartTime, @Duration, @Description, @Mode, @ProgramIndex, @DeviceType,
        @FacepackFirmwareVersion, @FacepackEngineeringVersion, @SSGIndex)
SET @NewID = SCOPE_IDENTITY()
GO