IF OBJECT_ID(N'dbo.spUpdate_Site', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Site]
GO
CREATE PROCEDURE [dbo].[spUpdate_Site]
    @LocationID int = NULL, @LocalID int = NULL, @SystemID int = NULL, @LocationName nvarchar(50) = NULL,
    @RFID int = NULL, @Description nvarchar(255) = NULL, @WaterFlow float = NULL, @WaterFlowUnits int = NULL,
    @CommType int = NULL, @PhoneNumber nvarchar(50) = NULL, @RepairFlag bit = NULL,
    @DamagedDate datetime = NULL, @DamagedTime datetime = NULL, @StartFlag bit = NULL, @SiteType int = NULL,
    @UseWriteDelay bit = NULL, @CommEnabled bit = NULL, @MapID int = NULL, @IPAddress nvarchar(45) = NULL,
    @IPPort int = NULL, @ComPort int = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Locations]
SET [LocalID] = @LocalID, [SystemID] = @SystemID, [LocationName] = @LocationName, [RFID] = @RFID,
    [Description] = @Description, [WaterFlow] = @WaterFlow, [WaterFlowUnits] = @WaterFlowUnits,
    [CommType] = @CommType, [PhoneNumber] = @PhoneNumber, [RepairFlag] = @RepairFlag,
    [DamagedDate] = @DamagedDate, [DamagedTime] = @DamagedTime, [StartFlag] = @StartFlag,
    [SiteType] = @SiteType, [UseWriteDelay] = @UseWriteDelay, [CommEnabled] = @CommEnabled, [MapID] = @MapID,
    [IPAddress] = @IPAddress, [IPPort] = @IPPort, [ComPort] = @ComPort
WHERE [LocationID] = @LocationID
GO