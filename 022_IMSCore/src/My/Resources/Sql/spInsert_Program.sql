IF OBJECT_ID(N'dbo.spInsert_Program', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spInsert_Program]
GO
CREATE PROCEDURE [dbo].[spInsert_Program]
    @ProgramID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @EveryOtherDay bit = NULL,
    @WeekDay bit = NULL, @Interval bit = NULL, @Odd bit = NULL, @Even bit = NULL, @Sunday bit = NULL,
    @Monday bit = NULL, @Tuesday bit = NULL, @Wednesday bit = NULL, @Thursday bit = NULL, @Friday bit = NULL,
    @Saturday bit = NULL, @IntervalDays int = NULL, @FirstDate datetime = NULL, @ModifiedFlag bit = NULL,
    @SeasonAdjust int = NULL, @StartMode int = NULL, @SeasonAdjustMode int = NULL, @Name nvarchar(50) = NULL,
    @SafeName nvarchar(50) = NULL, @StationDelay int = NULL, @IntervalOnOffPattern nvarchar(50) = NULL,
    @OddEvenOnOffPattern nvarchar(50) = NULL, @IntervalOddEvenExclusion int = NULL, @IsETProg bit = NULL,
    @SendHeader bit = NULL, @SendRuntimes bit = NULL, @SendProgramName bit = NULL, @Transferring bit = 0,
    @NewID int = NULL OUTPUT
AS
SET NOCOUNT ON
IF (@Transferring = 1)
BEGIN
    SET IDENTITY_INSERT [dbo].[Programs] ON
    INSERT INTO [dbo].[Programs] ([ProgramID], [LocalID], [ControllerID], [EveryOtherDay], [WeekDay], [Interval], [Odd], [Even], [Sunday], [Monday],
        [Tuesday], [Wednesday], [Thursday], [Friday], [Saturday], [IntervalDays], [FirstDate], [ModifiedFlag],
        [SeasonAdjust], [StartMode], [SeasonAdjustMode], [Name], [SafeName], [StationDelay],
        [IntervalOnOffPattern], [OddEvenOnOffPattern], [IntervalOddEvenExclusion], [IsETProgram], [SendHeader],
        [SendRuntimes], [SendProgramName])
    VALUES (@ProgramID, @LocalID, @ControllerID, @EveryOtherDay, @WeekDay, @Interval, @Odd, @Even, @Sunday, @Monday, @Tuesday,
        @Wednesday, @Thursday, @Friday, @Saturday, @IntervalDays, @FirstDate, @ModifiedFlag, @SeasonAdjust,
        @StartMode, @SeasonAdjustMode, @Name, @SafeName, @StationDelay, @IntervalOnOffPattern,
        @OddEvenOnOffPattern, @IntervalOddEvenExclusion, @IsETProg, @SendHeader, @SendRuntimes,
        @SendProgramName)
    SET IDENTITY_INSERT [dbo].[Programs] OFF
    SET @NewID = @ProgramID
END
ELSE
BEGIN
    INSERT INTO [dbo].[Programs] ([LocalID], [ControllerID], [EveryOtherDay], [WeekDay], [Interval], [Odd], [Even], [Sunday], [Monday],
        [Tuesday], [Wednesday], [Thursday], [Friday], [Saturday], [IntervalDays], [FirstDate], [ModifiedFlag],
        [SeasonAdjust], [StartMode], [SeasonAdjustMode], [Name], [SafeName], [StationDelay],
        [IntervalOnOffPattern], [OddEvenOnOffPattern], [IntervalOddEvenExclusion], [IsETProgram], [SendHeader],
        [SendRuntimes], [SendProgramName])
    VALUES (@LocalID, @ControllerID, @EveryOtherDay, @WeekDay, @Interval, @Odd, @Even, @Sunday, @Monday, @Tuesday,
        @Wednesday, @Thursday, @Friday, @Saturday, @IntervalDays, @FirstDate, @ModifiedFlag, @SeasonAdjust,
        @StartMode, @SeasonAdjustMode, @Name, @SafeName, @StationDelay, @IntervalOnOffPattern,
        @OddEvenOnOffPattern, @IntervalOddEvenExclusion, @IsETProg, @SendHeader, @SendRuntimes,
        @SendProgramName)
    SET @NewID = SCOPE_IDENTITY()
END
GO