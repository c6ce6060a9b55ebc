Imports ControllerEmulation
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit

' A system with one conventional site, one controller and its stations, built in memory the way
' the add-controller screen builds them, and the rules the model keeps on it.
Public Class SystemModelTests

    Private Shared Function BuildController(ByVal sys As IMMSSystem, ByVal ct As ControllerType_e, ByVal stationCount As Integer) As BController
        sys.SystemSites = New Sites
        Dim site As New SiteConventional With {.System = sys, .SiteControllers = New Controllers}
        sys.SystemSites.Add(site)
        Dim ctlr As New BController(ct) With {.Site = site, .StationList = New Stations, .ProgramsList = New Programs}
        site.SiteControllers.Add(ctlr)
        ctlr.CreateEmptyPrograms(sys)
        For i As Integer = 1 To stationCount
            Dim sta As New Station With {.Controller = ctlr, .LocalID = CShort(i), .StationID = sys(TableType.Stations_tt_e)}
            sys(TableType.Stations_tt_e) += 1
            ctlr.StationList.Add(sta)
            For Each p As ProgramBase In ctlr.ProgramsList
                p.AddRuntime(New RuntimeBase(sys(TableType.RunTimes_tt_e), 0, p, sta))
                sys(TableType.RunTimes_tt_e) += 1
            Next
        Next
        Return ctlr
    End Function

    <Fact>
    Public Sub StationAndProgramCountsFollowTheControllerType()
        Dim sys As New IMMSSystem
        Dim ctlr As BController = BuildController(sys, ControllerType_e.ICC_Controller, 3)

        Assert.Equal(48, ctlr.MaxStationCount)
        Assert.Equal(4, ctlr.StationModuleCount)
        Assert.Equal(4, ctlr.ProgramSlots)
        Assert.Equal(3, ctlr.ProgramsList(0).Runtimes.Count)
        Assert.Equal(1, sys.GetTotalControllerCount(ControllerType_e.ICC_Controller))

        ctlr.ControllerType = ControllerType_e.SRC_Controller
        Assert.Equal(9, ctlr.MaxStationCount)
        Assert.Equal(6, ctlr.StationModuleCount)
        Assert.Equal(ctlr.Rules.MinStations, ctlr.MinStationCount)
    End Sub

    <Fact>
    Public Sub ProgramRuntimeIsTheSeasonAdjustedStationRuntimesTimesTheActiveStarts()
        Dim sys As New IMMSSystem
        Dim ctlr As BController = BuildController(sys, ControllerType_e.ICC_Controller, 2)
        ctlr.ControllerMode = ControllerMode_e.ES_SCHEDULES_MODE
        ctlr.SeasonAdjust = 50
        Dim prog As ProgramBase = ctlr.ProgramsList(0)
        prog.Runtimes(0).Duration = 10
        prog.Runtimes(1).Duration = 5
        prog.ProgramStartTimes(0).StartTime = "6:00 AM"
        prog.ProgramStartTimes(1).StartTime = "6:00 PM"

        prog.GetProgramDuration(EmulationOptions_e.EMU_Simple_e, Today)

        ' 50% of 10 min is 300 s; 50% of 5 min is 150 s, rounded up to whole minutes: 180 s.
        Assert.Equal(480, prog.TotalProgramRunTimePerStart)
        Assert.Equal(2 * 480, prog.TotalProgramRunTimePerProgram)
    End Sub

    ' A day given as blank text: the program's own handler logs the error and the day counts no runtime.
    <Fact>
    Public Sub ProgramBandRuntimeForABlankDayIsLoggedAndZero()
        Dim sys As New IMMSSystem
        Dim ctlr As BController = BuildController(sys, ControllerType_e.ICC_Controller, 1)

        Assert.Equal(0, ctlr.ProgramsList(0).GetStartTimeProgramBandRuntime(EmulationOptions_e.EMU_Simple_e, "", 1))
    End Sub

    <Fact>
    Public Sub FlowUnitsChangeConvertsSiteControllerAndStationFlows()
        Dim sys As New IMMSSystem With {.WaterFlowUnit = FlowUnit_e.GPM}
        Dim ctlr As BController = BuildController(sys, ControllerType_e.ICC_Controller, 1)
        Dim site As SiteBase = ctlr.Site
        site.WaterFlowUnits = WaterFlowSetting_e.GPM
        site.MaxWaterFlow = 100
        ctlr.WaterFlowUnits = WaterFlowSetting_e.GPM
        ctlr.MaxWaterFlow = 50
        Dim sta As Station = ctlr.StationList(0)
        sta.WaterFlowSetting = WaterFlowSetting_e.GPM
        sta.WaterFlow = 10

        IMMSSQLDBAccess.IMMSSQL2005DBAccess.HandleUnitsChange(sys, FlowUnit_e.CubicMeters, FlowUnit_e.GPM)

        Assert.Equal(FlowUnit_e.CubicMeters, sys.WaterFlowUnit)
        Assert.Equal(22.712, site.MaxWaterFlow, 3)
        Assert.Equal(WaterFlowSetting_e.M3PH, ctlr.WaterFlowUnits)
        Assert.Equal(11.356, ctlr.MaxWaterFlow, 3)
        Assert.Equal(WaterFlowSetting_e.M3PH, sta.WaterFlowSetting)
        Assert.Equal(2.271, sta.WaterFlow, 3)
    End Sub

    ' A site and a controller holding their flow in GPH, switched to a gallons system, hold it in GPM.
    <Fact>
    Public Sub FlowUnitsChangeToGallonsConvertsGphFlowsToGpm()
        Dim sys As New IMMSSystem With {.WaterFlowUnit = FlowUnit_e.Liters}
        Dim ctlr As BController = BuildController(sys, ControllerType_e.ICC_Controller, 1)
        Dim site As SiteBase = ctlr.Site
        site.WaterFlowUnits = WaterFlowSetting_e.GPH
        site.MaxWaterFlow = 120
        ctlr.WaterFlowUnits = WaterFlowSetting_e.GPH
        ctlr.MaxWaterFlow = 60

        IMMSSQLDBAccess.IMMSSQL2005DBAccess.HandleUnitsChange(sys, FlowUnit_e.GPM, FlowUnit_e.Liters)

        Assert.Equal(WaterFlowSetting_e.GPM, site.WaterFlowUnits)
        Assert.Equal(2.0, site.MaxWaterFlow, 3)
        Assert.Equal(WaterFlowSetting_e.GPM, ctlr.WaterFlowUnits)
        Assert.Equal(1.0, ctlr.MaxWaterFlow, 3)
    End Sub

    ' A station's ET settings loaded from its row report success.
    <Fact>
    Public Sub StationEtSettingsLoadedFromARowReportSuccess()
        Dim sys As New IMMSSystem With {.PlantsObj = New Plants}
        sys.PlantsObj.Add(New Plant With {.SystemObj = sys, .PlantID = 7})
        Dim sta As Station = BuildController(sys, ControllerType_e.ICC_Controller, 1).StationList(0)
        Dim t As New DataTable
        For Each col As String In {"PlantID", "Maturity", "SunExposure", "SoilType", "SprinklerType", "PrecipRate", "Deficit", "Program", "ETAdjustPct", "ETAmount", "Efficiency", "SlopePct", "CycleSoadMode"}
            t.Columns.Add(col)
        Next
        Dim row As DataRow = t.NewRow()
        row("PlantID") = 7
        row("PrecipRate") = 1.2

        Assert.True(IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetETStationParams(row, sta))
        Assert.Equal(1.2, sta.PrecipRate, 3)
    End Sub

    ' A B controller station holds its flow in the unit shown, two places for cubic metres.
    <Fact>
    Public Sub DisplayedFlowInCubicMetresKeepsTwoPlacesOnABControllerStation()
        Dim sys As New IMMSSystem
        Dim ctlr As BController = BuildController(sys, ControllerType_e.ICC_Controller, 1)
        Dim sta As Station = ctlr.StationList(0)
        sta.WaterFlowSetting = WaterFlowSetting_e.M3PH
        Dim item As New BasicStationSettingsItem(sta)

        item.DisplayedFlow = 2.27

        Assert.Equal(2.27, sta.WaterFlow, 2)
    End Sub

    ' A program not yet given a controller takes a name, a first date and an overlap setting.
    <Fact>
    Public Sub AProgramWithoutAControllerTakesItsSettings()
        Dim p As New CoreFramework.ACCProgram

        p.ProgramName = "Front"
        p.FirstDate = Today
        p.ProgramStackOverlapSetting = ProgramStackOverlapSetting.Overlap

        Assert.Equal("Front", p.ProgramName)
        Assert.Equal(ControllerEmulation.SharedLib.DataStatus_e.Modified, p.DataStatus)
    End Sub

    <Fact>
    Public Sub AStationAddedLaterHasItsRuntimeEditsSentInEveryProgram()
        Dim sys As New IMMSSystem
        Dim ctlr As BController = BuildController(sys, ControllerType_e.ICC_Controller, 1)
        Dim sta As New Station With {.Controller = ctlr, .LocalID = 2, .StationID = sys(TableType.Stations_tt_e)}
        ctlr.StationList.Add(sta)
        ControllerBase.AddStationRuntimes(sys, ctlr, sta)

        For Each p As ProgramBase In ctlr.ProgramsList
            p.SendRuntimes = False
            p.Runtimes(1).Duration = 10
            Assert.True(p.SendRuntimes)
        Next
    End Sub

    <Fact>
    Public Sub MissingCustomManualsAreAddedUpToFourNumberedOneToFour()
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers}
        sys.SystemSites.Add(site)
        Dim ctlr As New ACCController With {.Site = site}
        ctlr.CustomManualList.Add(New CustomManual With {.Controller = ctlr, .LocalID = 1})
        ctlr.CustomManualList.Add(New CustomManual With {.Controller = ctlr, .LocalID = 3})

        ctlr.AddMissingCustomManuals()

        Assert.Equal({1, 2, 3, 4}, ctlr.CustomManualList.Cast(Of CustomManual).Select(Function(cm) cm.LocalID).ToArray())
    End Sub

    ' An even-day ACC program whose on/off pattern leaves only Sunday on (index 0, as it is sent to
    ' the controller) runs on an even Sunday and not on an even Tuesday.
    <Fact>
    Public Sub EvenDayAccProgramKeepsItsWeekdayPattern()
        Dim p As New CoreFramework.ACCProgram
        p.ProgramSchedule.SchedMode = ScheduleMode.even_sm
        p.ProgramSchedule.OddEvenOnOffPattern = "YNNNNNN"

        Assert.True(p.RunsToday(#3/10/2024#))
        Assert.False(p.RunsToday(#3/12/2024#))
    End Sub

    ' A saved ACC non-water window removed from an ACC window list is marked for deletion, so the
    ' list's save deletes its row.
    <Fact>
    Public Sub SavedAccWindowRemovedFromItsListIsMarkedForDeletion()
        Dim site As New SiteACC With {.System = New IMMSSystem, .SiteControllers = New Controllers}
        Dim ctlr As New ACCController With {.Site = site}
        Dim w As NonWaterWindowACC = New CoreFramework.ACCProgram(ctlr, 1).NonWaterWindowACC
        w.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.Loaded)
        Dim list As New NonWaterWindowsACC
        list.Add(w)

        list.remove(w)

        Assert.Equal(ControllerEmulation.SharedLib.DataStatus_e.Deleted, w.DataStatus)
    End Sub

    ' A repeating non-water window is active on a later day at a time inside its hours, and not
    ' outside them; a window whose start is later than its end runs over midnight.
    <Fact>
    Public Sub RepeatingNonWaterWindowIsActiveOnLaterDaysInsideItsHours()
        Dim d As Date = #3/4/2024#
        Dim daily As New NonWaterWindow With {.DeviceRef = New IMMSSystem, .StartTime = d.AddHours(8), .EndTime = d.AddHours(10), .RepeatType = NonWaterWindow.RepeatType_rt.Daily}
        Assert.True(daily.IsActiveAtTime(d.AddDays(5).AddHours(9), d.AddDays(5).AddHours(9)))

        Dim weekly As New NonWaterWindow With {.DeviceRef = New IMMSSystem, .StartTime = d.AddHours(22), .EndTime = d.AddHours(6), .RepeatType = NonWaterWindow.RepeatType_rt.Weekly}
        Assert.True(weekly.IsActiveAtTime(d.AddDays(7).AddHours(23), d.AddDays(7).AddHours(23)))

        Dim overnight As New NonWaterWindow With {.DeviceRef = New IMMSSystem, .StartTime = d.AddHours(22), .EndTime = d.AddHours(6), .RepeatType = NonWaterWindow.RepeatType_rt.Daily}
        Assert.True(overnight.IsActiveAtTime(d.AddDays(5).AddHours(3), d.AddDays(5).AddHours(3)))
        Assert.False(overnight.IsActiveAtTime(d.AddDays(5).AddHours(12), d.AddDays(5).AddHours(12)))
    End Sub
End Class
