IF OBJECT_ID(N'dbo.spUpdate_System', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_System]
GO
CREATE PROCEDURE [dbo].[spUpdate_System]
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
UPDATE [dbo].[Systems]
SET [SystemName] = @SystemName, [BaseUnitPort] = @BaseUnitPort, [ModemPort] = @ModemPort,
    [SyncPeriod] = @SyncPeriod, [SyncStartTime] = @SyncStartTime, [LastSyncDate] = @LastSyncDate,
    [LastSyncTime] = @LastSyncTime, [SpecialistName] = @SpecialistName,
    [SpecialistAccount] = @SpecialistAccount, [SpecialistAddress] = @SpecialistAddress,
    [SpecialistPhone] = @SpecialistPhone, [SpecialistFax] = @SpecialistFax,
    [SpecialistEmail] = @SpecialistEmail, [AccHardwirePort] = @AccHardwirePort,
    [AlarmSyncPeriod] = @AlarmSyncPeriod, [AlarmSyncStartTime] = @AlarmSyncStartTime,
    [LastAlarmSyncDate] = @LastAlarmSyncDate, [LastAlarmSyncTime] = @LastAlarmSyncTime,
    [WaterFlowUnit] = @WaterFlowUnit, [BackupTime] = @BackupTime,
    [GetFlowTotalsAtAlarmSync] = @GetFlowTotalsAtAlarmSync, [RootMapURI] = @RootMapURI
WHERE [SystemID] = @SystemID
GO