Imports ControllerEmulation
Imports Xunit

Public Class EmulatorTests
    ''' <summary>
    ''' Day is the only emulated day. Run passes it as both the first and the last date, in
    ''' yyyy-MM-dd form, and the Gantt tests draw the same date.
    ''' </summary>
    Private Shared ReadOnly Day As New Date(2026, 3, 10)

    ''' <summary>
    ''' Builds a fresh Emulator for the controller and stores it in ctl.Emulator, where the tests
    ''' later read Status and EmuDisplay reads the emulation. It then runs a simple emulation over
    ''' the one day and returns the band collection of day index 0.
    ''' </summary>
    Private Shared Function Run(ByVal ctl As TestController) As StartTimeProgramBands
        ctl.Emulator = New Emulator(ctl)
        ctl.Emulator.RunEmulator(Nothing, EmulationOptions_e.EMU_Simple_e, Day.ToString("yyyy-MM-dd"), Day.ToString("yyyy-MM-dd"))
        Return ctl.Emulator.BandCollectionsByDay(0)
    End Function

    ''' <summary>
    ''' Matches programs by reference and returns the time of day of that program's emulated start.
    ''' It throws when the program has no band, as a program with zero runtime has none.
    ''' </summary>
    Private Shared Function StartOf(ByVal bands As StartTimeProgramBands, ByVal prog As IProgram) As TimeSpan
        For Each b As StartTimeProgramBand In bands
            If b.ParentStartTime.ParentProgram Is prog Then Return b.StartTimeEmulated.TimeOfDay
        Next
        Throw New Xunit.Sdk.XunitException("no band for program " & prog.ProgramIndex)
    End Function

    ''' <summary>
    ''' Every entry is cast to EmuRectangleGraphic, so the database must hold only rectangles. The
    ''' bars are sorted by X so that assertions can read them left to right.
    ''' </summary>
    Private Shared Function BarsOf(ByVal db As EmuGraphicObjectsDB) As List(Of EmuRectangleGraphic)
        Dim bars As New List(Of EmuRectangleGraphic)
        For Each de As DictionaryEntry In db.GraphicObjects
            bars.Add(CType(de.Value, EmuRectangleGraphic))
        Next
        bars.Sort(Function(p, q) p.X.CompareTo(q.X))
        Return bars
    End Function

    <Fact>
    Public Sub ConventionalDayStacksProgramsAndOverlapsTheRest()
        Dim ctl As New TestController
        ' The AddProgram arguments are program index, stack or overlap setting, start time and
        ' runtime in seconds. A runs from 06:00 to 06:30.
        Dim a = ctl.AddProgram(1, ProgramStackOverlapSetting.Stack_e, "06:00", 1800)
        Dim b = ctl.AddProgram(2, ProgramStackOverlapSetting.Stack_e, "06:10", 600)
        Dim c = ctl.AddProgram(3, ProgramStackOverlapSetting.Overlap_e, "06:05", 900)
        ctl.AddProgram(4, ProgramStackOverlapSetting.Stack_e, "07:00", 0)

        Dim bands = Run(ctl)

        Assert.Equal(EmulatorStatus_e.Finished, ctl.Emulator.Status)
        Assert.Equal(3, bands.Count)                              ' the program with no runtime gets no band
        Assert.Equal(New TimeSpan(6, 0, 0), StartOf(bands, a))
        Assert.Equal(New TimeSpan(6, 30, 0), StartOf(bands, b))   ' waits for A to end: 06:00 + 1800 s
        Assert.Equal(New TimeSpan(6, 5, 0), StartOf(bands, c))    ' overlap starts at once
    End Sub

    <Fact>
    Public Sub SmartstackSlotLimitRejectsASecondStartUntilASlotFrees()
        ' With one slot, A holds it from 08:00 until 08:20 (1200 s). B is set to overlap, but at
        ' 08:05 it finds no free slot, so it starts at 08:20 when A frees the slot.
        Dim ctl As New TestController With {.Mode = ControllerMode_e.Smartstack_e, .MaxSlots = 1}
        ctl.AddProgram(1, ProgramStackOverlapSetting.Overlap_e, "08:00", 1200)
        Dim b = ctl.AddProgram(2, ProgramStackOverlapSetting.Overlap_e, "08:05", 600)

        Assert.Equal(New TimeSpan(8, 20, 0), StartOf(Run(ctl), b))
    End Sub

    <Fact>
    Public Sub VerificationGanttGivesOverlappingProgramsTheirOwnRowsAtTheirStarts()
        Dim ctl As New TestController
        ' A runs from 06:00 to 08:00 and B from 07:00 to 08:00, so the two share the 07:00 to
        ' 08:00 hour.
        ctl.AddProgram(1, ProgramStackOverlapSetting.Overlap_e, "06:00", 7200)
        ctl.AddProgram(2, ProgramStackOverlapSetting.Overlap_e, "07:00", 3600)
        Run(ctl)

        ' At a width of 480 px, one hour is 20 px. Band bars sit one pixel to the right of their
        ' hour, so 06:00 lands at X 121.
        Dim gantt As New ctlVerificationGantt With {.Width = 480}
        gantt.PopulateDatabase(ctl, 1, Day, 1)

        Dim bars As New List(Of EmuRectangleGraphic)
        For Each de As DictionaryEntry In gantt.GraphicsDatabase.GraphicObjects
            ' The graphics database holds more than band bars, so only rectangles whose ObjectRef
            ' is a StartTimeProgramBand are kept.
            If TypeOf CType(de.Value, EmuRectangleGraphic).ObjectRef Is StartTimeProgramBand Then bars.Add(CType(de.Value, EmuRectangleGraphic))
        Next
        bars.Sort(Function(p, q) p.X.CompareTo(q.X))

        Assert.Equal(2, bars.Count)
        Assert.Equal(6 * 20 + 1, bars(0).X, 1)     ' 480 px / 24 h = 20 px an hour
        Assert.Equal(7 * 20 + 1, bars(1).X, 1)
        Assert.Equal(2 * 20, bars(0).Width, 1)
        Assert.True(bars(1).X < bars(0).X + bars(0).Width)   ' they overlap in time...
        Assert.NotEqual(bars(0).Y, bars(1).Y)                 ' ...and sit on separate rows
    End Sub

    <Fact>
    Public Sub IccProgramDEndingDoesNotFreeTheStackOfAProgramStillRunning()
        ' A B controller stacks every band; its program D runs beside them and takes no stack.
        Dim ctl As New TestController With {.Family = ControllerFamily_e.BControllerFamily}
        ' A stacks from 06:00 to 07:00 and D (index 4) runs from 06:10 to 06:20. B at 06:25 must
        ' still wait for A, even though D has already ended.
        ctl.AddProgram(1, ProgramStackOverlapSetting.Stack_e, "06:00", 3600, New BProgram)
        ctl.AddProgram(4, ProgramStackOverlapSetting.Stack_e, "06:10", 600, New BProgram)
        Dim b = ctl.AddProgram(2, ProgramStackOverlapSetting.Stack_e, "06:25", 600, New BProgram)

        Assert.Equal(New TimeSpan(7, 0, 0), StartOf(Run(ctl), b))   ' waits for A, not for D's end at 06:20
    End Sub

    <Fact>
    Public Sub VerificationGanttDrawsEachNonWaterWindowOnceWithinTheDay()
        Dim ctl As New TestController With {.Family = ControllerFamily_e.BControllerFamily}
        ctl.AddProgram(1, ProgramStackOverlapSetting.Stack_e, "06:00", 3600)
        ' The controller's windows: daily from 22:00 the day before to 06:00, and monthly on the
        ' 10th since November of the year before.
        ctl.ControllerNonWaterWindows.Add(New TestNonWaterWindow(Day.AddHours(-2), Day.AddHours(6), 1))
        ctl.ControllerNonWaterWindows.Add(New TestNonWaterWindow(New Date(2025, 11, 10, 12, 0, 0), New Date(2025, 11, 10, 14, 0, 0), 3))
        ' Two programs with no run that day share one window, 16:00 to 17:00.
        Dim common As New TestNonWaterWindow(Day.AddHours(16), Day.AddHours(17), 1)
        ' Both programs hold the same window object, and the drawing shows it only once.
        ctl.AddProgram(2, ProgramStackOverlapSetting.Stack_e, "06:00", 0).NonWaterWindow = common
        ctl.AddProgram(3, ProgramStackOverlapSetting.Stack_e, "06:00", 0).NonWaterWindow = common
        Run(ctl)

        Dim gantt As New ctlVerificationGantt With {.Width = 480}
        gantt.PopulateDatabase(ctl, 1, Day, 1)

        Dim bars = BarsOf(gantt.NonWWGraphicsDB)
        ' The daily window splits at midnight into 00:00 to 06:00 (X 0, width 120) and 22:00 to
        ' 24:00 (X 440, width 40). The monthly window falls on the 10th, which is Day, from 12:00
        ' to 14:00 (X 240). The shared window runs 16:00 to 17:00 (X 320, width 20). Non-water
        ' bars get no one-pixel offset, unlike band bars.
        Assert.Equal(New Single() {0, 12 * 20, 16 * 20, 22 * 20}, bars.Select(Function(r) r.X).ToArray())
        Assert.Equal(New Single() {6 * 20, 2 * 20, 1 * 20, 2 * 20}, bars.Select(Function(r) r.Width).ToArray())
    End Sub

    <Fact>
    Public Sub EmuDisplayDrawsNonWaterBandsInTheirRowOnADayWithoutBands()
        Dim ctl As New TestController
        ' Program 2 runs from 06:00 but its non-water window sits at 12:00 to 14:00.
        ctl.AddProgram(2, ProgramStackOverlapSetting.Overlap_e, "06:00", 1800).NonWaterWindow = New TestNonWaterWindow(Day.AddHours(12), Day.AddHours(14), 1)
        Run(ctl)

        Dim disp As New EmuDisplay With {.Width = 480}
        disp.PopulateDatabase(ctl.Emulator, 2)     ' only day 1 was emulated

        Dim bar = BarsOf(disp.NonWWGraphicsDB).Single()
        ' Program 2's row is the second 15 px row, starting at Y 15. The bar's height is 15 × 0.25
        ' = 3.75 and its top is at 15 + 5.25 = 20.25.
        Assert.Equal(15 * 0.25, bar.Height, 2)       ' a quarter of the 15 px row
        Assert.Equal(15 + 15 * 0.35, bar.Y, 2)       ' about mid-height in program 2's row
    End Sub

    <Fact>
    Public Sub PathPointInsertKeepsToTheGivenPickTolerance()
        Dim line As BrivanixPathGraphic = New BrivanixPolylineGraphic
        ' GraphicsPath point type 0 starts a figure and type 1 draws a line, so the path is one
        ' straight segment.
        line.GPath = New Drawing2D.GraphicsPath(New PointF() {New PointF(0, 0), New PointF(100, 0)}, New Byte() {0, 1})
        Dim found() As PointF = Nothing
        Dim newType As Byte

        ' A pick 20 units off a 100-unit segment, with a 3-unit tolerance, adds no point.
        Assert.Equal(New Integer() {-1, -1}, line.RefineSegmentInPointArray(New PointF(50, 20), 3, line, found, newType))
        Assert.Equal(2, line.GPath.PointCount)
        ' A pick within the tolerance goes in between the segment's points.
        Assert.Equal(New Integer() {0, 1}, line.RefineSegmentInPointArray(New PointF(50, 2), 3, line, found, newType))
        ' The new point goes in at index 1, which pushes the old end point to index 2.
        Assert.Equal(New PointF(50, 2), line.GPath.PathPoints(1))
    End Sub

    <Fact>
    Public Sub PolylineCloneCarriesTheLinePath()
        Dim line As New BrivanixPolylineGraphic With {.GraphicProperties = New EmuGraphicStyle, .Key = "L1"}
        line.UpdateGPath(New PointF() {New PointF(0, 0), New PointF(100, 0), New PointF(100, 50)}, New Byte() {0, 1, 1})

        Dim copy = CType(line.Clone(), BrivanixPolylineGraphic)
        Assert.Equal(line.GPath.PathPoints, copy.GPath.PathPoints)
        ' GetSize gives the extent of the points: 100 wide and 50 high.
        Assert.Equal(New SizeF(100, 50), copy.GetSize())
        ' Moving the copy leaves the original where it was.
        copy.TranslatePath(10, 10)
        ' Moving the copy leaves the original untouched, which shows the clone does not share the
        ' original's path object.
        Assert.Equal(New PointF(0, 0), line.GPath.PathPoints(0))
    End Sub

    <Fact>
    Public Sub FlowPointsCloneHoldsTheReadingsOfItsDay()
        Dim pts As New SharedLib.ACCFlowDataPoints With {.RetrievalDate = Day, .ID = 7}
        pts.Add(New SharedLib.FlowPoint With {.MinuteVal = 0, .Flow = 5})
        pts.Add(New SharedLib.FlowPoint With {.MinuteVal = 1, .Flow = 6.5F})
        ' The clone must carry RetrievalDate and every FlowPoint, including the fractional flow of
        ' 6.5.
        Dim copy = CType(pts.Clone(), SharedLib.ACCFlowDataPoints)
        Assert.Equal(Day, copy.RetrievalDate)
        Assert.Equal(2, copy.Count)
        Assert.Equal(6.5F, copy(1).Flow)
        Assert.Equal(1, copy(1).MinuteVal)
    End Sub
End Class
