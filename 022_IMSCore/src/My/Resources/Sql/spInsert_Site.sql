IF OBJECT_ID(N'dbo.spInsert_Site', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Site]
GO
CREATE PROCEDURE [dbo].[spInsert_Site]
    @LocationID int = NULL, @LocalID int = NULL, @SystemID int = NULL, @LocationName nvarchar(50) = NULL,
    @RFID int = NULL, @Description nvarchar(255) = NULL, @WaterFlow float = NULL, @WaterFlowUnits int = NULL,
    @CommType int = NULL, @PhoneNumber nvarchar(50) = NULL, @RepairFlag bit = NULL,
    @DamagedDate datetime = NULL, @DamagedTime datetime = NULL, @StartFlag bit = NULL, @SiteType int = NULL,
    @UseWriteDelay bit = NULL, @CommEnabled bit = NULL, @MapID int = NULL, @IPAddress nvarchar(45) = NULL,
    @IPPort int = NULL, @ComPort int = NULL, @Transferring bit = 0, @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[Locations] ON
    INSERT INTO [dbo].[Locations] ([LocationID], [LocalID], [SystemID], [LocationName], [RFID], [Description], [WaterFlow], [WaterFlowUnits],
        [CommType], [PhoneNumber], [RepairFlag], [DamagedDate], [DamagedTime], [StartFlag], [SiteType],
        [UseWriteDelay], [CommEnabled], [MapID], [IPAddress], [IPPort], [ComPort])
    VALUES (@LocationID, @LocalID, @SystemID, @LocationName, @RFID, @Description, @WaterFlow, @WaterFlowUnits, @CommType,
        @PhoneNumber, @RepairFlag, @DamagedDate, @DamagedTime, @StartFlag, @SiteType, @UseWriteDelay,
        @CommEnabled, @MapID, @IPAddress, @IPPort, @ComPort)
    SET IDENTITY_INSERT [dbo].[Locations] OFF
    SET @NewID = @LocationID
END
ELSE
BEGIN
    INSERT INTO [dbo].[Locations] ([LocalID], [SystemID], [LocationName], [RFID], [Description], [WaterFlow], [WaterFlowUnits],
        [CommType], [PhoneNumber], [RepairFlag], [DamagedDate], [DamagedTime], [StartFlag], [SiteType],
        [UseWriteDelay], [CommEnabled], [MapID], [IPAddress], [IPPort], [ComPort])
    VALUES (@LocalID, @SystemID, @LocationName, @RFID, @Description, @WaterFlow, @WaterFlowUnits, @CommType,
        @PhoneNumber, @RepairFlag, @DamagedDate, @DamagedTime, @StartFlag, @SiteType, @UseWriteDelay,
        @CommEnabled, @MapID, @IPAddress, @IPPort, @ComPort)
    SET @NewID = SCOPE_IDENTITY()
END
GO