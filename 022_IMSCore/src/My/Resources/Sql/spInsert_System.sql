IF OBJECT_ID(N'dbo.spInsert_System', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_System]
GO
CREATE PROCEDURE [dbo].[spInsert_System]
    @SystemID int = NULL, @SystemName nvarchar(50) = NULL, @BaseUnitPort int = NULL, @ModemPort int = NULL,
    @SyncPeriod int = NULL, @SyncStartTime datetime = NULL, @LastSyncDate datetime = NULL,
    @LastSyncTime datetime = NULL, @SpecialistName nvarchar(100) = NULL,
    @SpecialistAccount nvarchar(100) = NULL, @SpecialistAddress nvarchar(100) = NULL,
    @SpecialistPhone nvarchar(30) = NULL, @SpecialistFax nvarchar(30) = NULL,
    @SpecialistEmail nvarchar(100) = NULL, @AccHardwirePort int = NULL, @AlarmSyncPeriod int = NULL,
    @AlarmSyncStartTime datetime = NULL, @LastAlarmSyncDate datetime = NULL,
    @LastAlarmSyncTime datetime = NULL, @WaterFlowUnit int = NULL, @BackupTime datetime = NULL,
    @GetFlowTotalsAtAlarmSync bit = NULL, @RootMapURI nvarchar(500) = NULL
AS
SET NOCOUNT ON
SET IDENTITY_INSERT [dbo].[Systems] ON
INSERT INTO [dbo].[Systems] ([SystemID], [SystemName], [BaseUnitPort], [ModemPort], [SyncPeriod], [SyncStartTime], [LastSyncDate], [LastSyncTime], [SpecialistName], [SpecialistAccount], [SpecialistAddress], [SpecialistPhone], [SpecialistFax], [SpecialistEmail], [AccHardwirePort], [AlarmSyncPeriod], [AlarmSyncStartTime], [LastAlarmSyncDate], [LastAlarmSyncTime], [WaterFlowUnit], [BackupTime], [GetFlowTotalsAtAlarmSync], [RootMapURI])
VALUES (@SystemID, @SystemName, @BaseUnitPort, @ModemPort, @SyncPeriod, @SyncStartTime, @LastSyncDate, @LastSyncTime, @SpecialistName, @SpecialistAccount, @SpecialistAddress, @SpecialistPhone, @SpecialistFax, @SpecialistEmail, @AccHardwirePort, @AlarmSyncPeriod, @AlarmSyncStartTime, @LastAlarmSyncDate, @LastAlarmSyncTime, @WaterFlowUnit, @BackupTime, @GetFlowTotalsAtAlarmSync, @RootMapURI)
SET IDENTITY_INSERT [dbo].[Systems] OFF
GO