IF OBJECT_ID(N'dbo.StationLogItems', N'U') IS NULL
CREATE TABLE [dbo].[StationLogItems] (
    [ID] int IDENTITY(1,1) NOT NULL,
    [ControllerID] int NULL,
    [StationIndex] int NULL,
    [StartTime] datetime NULL,
    [Duration] int NULL,
    [Description] int NULL,
    [Mode] int NULL,
    [ProgramIndex] int NULL,
    [DeviceType] int NULL,
    [FacepackFirmwareVersion] int NULL,
    [FacepackEngineeringVersion] int NULL,
    [SSGIndex] int NULL,
    CONSTRAINT [PK_StationLogItems] PRIMARY KEY ([ID])
)
GO