Imports ControllerEmulation
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit

' The emulator caps each station runtime at the controller's MaxRuntime (IMMSControllerRules)
' through IMMSTools.ValidateTimeInt; on an ICC, program D is allowed six times that cap.
Public Class ControllerRulesTests

    ' 115 min at 105% is 120 min 45 s (121 min on program D), over the ICC cap of 120 min by less than a minute.
    <Theory>
    <InlineData(150, 100, 150 * 60)>
    <InlineData(115, 105, 121 * 60)>
    Public Sub IccRuntimeOverMaxRuntimeIsClampedExceptOnProgramD(ByVal minutes As Integer, ByVal seasonAdjust As Integer, ByVal programDSeconds As Integer)
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim site As New SiteConventional With {.System = sys, .SiteControllers = New Controllers}
        sys.SystemSites.Add(site)
        Dim ctlr As New BController(ControllerType_e.ICC_Controller) With {.Site = site, .StationList = New Stations, .ProgramsList = New Programs}
        site.SiteControllers.Add(ctlr)
        ctlr.CreateEmptyPrograms(sys)
        ctlr.ControllerMode = ControllerMode_e.ES_SCHEDULES_MODE
        ctlr.SeasonAdjust = seasonAdjust
        Dim sta As New Station With {.Controller = ctlr, .LocalID = 1, .StationID = 1}
        ctlr.StationList.Add(sta)

        ' The same minutes on program A (over the ICC cap of 120) and on program D (under its 720).
        For Each i As Integer In {0, 3}
            Dim prog As ProgramBase = ctlr.ProgramsList(i)
            prog.AddRuntime(New RuntimeBase(i + 1, 0, prog, sta))
            prog.Runtimes(0).Duration = minutes
            prog.ProgramStartTimes(0).StartTime = "6:00 AM"
            prog.GetProgramDuration(EmulationOptions_e.EMU_Simple_e, Today)
        Next

        Assert.Equal(CONTROLLERS_MAXRUNTIME_ICC * 60, ctlr.ProgramsList(0).TotalProgramRunTimePerStart)
        Assert.Equal(programDSeconds, ctlr.ProgramsList(3).TotalProgramRunTimePerStart)
    End Sub
End Class
