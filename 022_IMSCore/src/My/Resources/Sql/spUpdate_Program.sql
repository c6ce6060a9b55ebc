IF OBJECT_ID(N'dbo.spUpdate_Program', N'P') IS NOT NULL
    DROP PROCEDURE [dbo].[spUpdate_Program]
GO
CREATE PROCEDURE [dbo].[spUpdate_Program]
    @ProgramID int = NULL, @LocalID int = NULL, @ControllerID int = NULL, @EveryOtherDay bit = NULL,
    @WeekDay bit = NULL, @Interval bit = NULL, @Odd bit = NULL, @Even bit = NULL, @Sunday bit = NULL,
    @Monday bit = NULL, @Tuesday bit = NULL, @Wednesday bit = NULL, @Thursday bit = NULL, @Friday bit = NULL,
    @Saturday bit = NULL, @IntervalDays int = NULL, @FirstDate datetime = NULL, @ModifiedFlag bit = NULL,
    @SeasonAdjust int = NULL, @StartMode int = NULL, @SeasonAdjustMode int = NULL, @Name nvarchar(50) = NULL,
    @SafeName nvarchar(50) = NULL, @StationDelay int = NULL, @IntervalOnOffPattern nvarchar(50) = NULL,
    @OddEvenOnOffPattern nvarchar(50) = NULL, @IntervalOddEvenExclusion int = NULL, @IsETProg bit = NULL,
    @SendHeader bit = NULL, @SendRuntimes bit = NULL, @SendProgramName bit = NULL
AS
SET NOCOUNT ON
UPDATE [dbo].[Programs]
SET [LocalID] = @LocalID, [ControllerID] = @ControllerID, [EveryOtherDay] = @EveryOtherDay,
    [WeekDay] = @WeekDay, [Interval] = @Interval, [Odd] = @Odd, [Even] = @Even, [Sunday] = @Sunday,
    [Monday] = @Monday, [Tuesday] = @Tuesday, [Wednesday] = @Wednesday, [Thursday] = @Thursday,
    [Friday] = @Friday, [Saturday] = @Saturday, [IntervalDays] = @IntervalDays, [FirstDate] = @FirstDate,
    [ModifiedFlag] = @ModifiedFlag, [SeasonAdjust] = @SeasonAdjust, [StartMode] = @StartMode,
    [SeasonAdjustMode] = @SeasonAdjustMode, [Name] = @Name, [SafeName] = @SafeName,
    [StationDelay] = @StationDelay, [IntervalOnOffPattern] = @IntervalOnOffPattern,
    [OddEvenOnOffPattern] = @OddEvenOnOffPattern, [IntervalOddEvenExclusion] = @IntervalOddEvenExclusion,
    [IsETProgram] = @IsETProg, [SendHeader] = @SendHeader, [SendRuntimes] = @SendRuntimes,
    [SendProgramName] = @SendProgramName
WHERE [ProgramID] = @ProgramID
GO