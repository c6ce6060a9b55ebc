Imports ControllerEmulation
Imports Xunit

Public Class EmulatorTests
    Private Shared ReadOnly Day As New Date(2026, 3, 10)

    Private Shared Function Run(ByVal ctl As TestController) As StartTimeProgramBands
        ctl.Emulator = New Emulator(ctl)
        ctl.Emulator.RunEmulator(Nothing, EmulationOptions_e.EMU_Simple_e, Day.ToString("yyyy-MM-dd"), Day.ToString("yyyy-MM-dd"))
        Return ctl.Emulator.BandCollectionsByDay(0)
    End Function

    Private Shared Function StartOf(ByVal bands As StartTimeProgramBands, ByVal prog As IProgram) As TimeSpan
        For Each b As StartTimeProgramBand In bands
            If b.ParentStartTime.ParentProgram Is prog Then Return b.StartTimeEmulated.TimeOfDay
        Next
        Throw New Xunit.Sdk.XunitException("no band for program " & prog.ProgramIndex)
    End Function

    <Fact>
    Public Sub ConventionalDayStacksProgramsAndOverlapsTheRest()
        Dim ctl As New TestController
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
        Dim ctl As New TestController With {.Mode = ControllerMode_e.Smartstack_e, .MaxSlots = 1}
        ctl.AddProgram(1, ProgramStackOverlapSetting.Overlap_e, "08:00", 1200)
        Dim b = ctl.AddProgram(2, ProgramStackOverlapSetting.Overlap_e, "08:05", 600)

        Assert.Equal(New TimeSpan(8, 20, 0), StartOf(Run(ctl), b))
    End Sub

    <Fact>
    Public Sub VerificationGanttGivesOverlappingProgramsTheirOwnRowsAtTheirStarts()
        Dim ctl As New TestController
        ctl.AddProgram(1, ProgramStackOverlapSetting.Overlap_e, "06:00", 7200)
        ctl.AddProgram(2, ProgramStackOverlapSetting.Overlap_e, "07:00", 3600)
        Run(ctl)

        Dim gantt As New ctlVerificationGantt With {.Width = 480}
        gantt.PopulateDatabase(ctl, 1, Day, 1)

        Dim bars As New List(Of EmuRectangleGraphic)
        For Each de As DictionaryEntry In gantt.GraphicsDatabase.GraphicObjects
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
End Class
