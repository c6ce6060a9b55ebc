Imports ControllerEmulation
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSSQLDBAccess
Imports Xunit

' The report screens' queries (alarms of a day, ET report data, station-group flow totals), against the SQL Server stand-in.
<Collection("IMSCore database")>
Public Class ReportQueryTests

    ''' <summary>
    ''' The same collection fixture as the database job tests, so these report rows land in the
    ''' shared database.
    ''' </summary>
    Private ReadOnly _j As DbJobs

    Public Sub New(ByVal j As DbJobs)
        _j = j
    End Sub

    ''' <summary>
    ''' The least controller the report queries need: an ID, and a site whose system sets the flow
    ''' unit. No rows are saved for the controller itself.
    ''' </summary>
    Private Shared Function Controller(ByVal id As Integer) As ACCController
        Dim sys As New IMMSSystem With {.WaterFlowUnit = FlowUnit_e.Gallons}
        Return New ACCController With {.ControllerID = id, .Site = New SiteACC With {.System = sys}}
    End Function

    <Fact>
    Public Sub AlarmsOfADayTakeInTheAfternoonUpToTheDaysEndTime()
        Dim day As Date = New Date(2026, 3, 10)
        ' The alarm's Date sits at midnight and its StartTime at 14:30. The range asked for ends
        ' 86399 seconds after midnight, at 23:59:59, so an afternoon alarm must fall inside it.
        _j.Scalar(_j.DbName, "INSERT INTO Alarms (LocalID, ControllerID, Type, Date, StartTime) VALUES (1, 71, 1, '2026-03-10 00:00:00.000', '2026-03-10 14:30:00.000')")
        Using cn = _j.Use(_j.DbName)
            ' as the overview's day view asks: midnight to 23:59:59
            Dim alarms = IMMSSQL2005DBAccess.GetAlarmsByControllerAndDate(cn, Controller(71), day, day.AddSeconds(86399))
            Assert.Equal(1, alarms.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ETHourlyReportReadsItsUnitExpression()
        _j.Scalar(_j.DbName, "INSERT INTO ETDetailDataPoints (ControllerID, DateMarker, HourMarker, ET, Solar, Temp, Humidity, Rain, Wind) VALUES (72, '2026-03-10 00:00:00.000', 6, 0.02, 300, 20, 50, 0, 3)")
        ' GetETDetailData takes no connection, so Use only aims the shared connection string at
        ' the fixture database.
        _j.Use(_j.DbName).Dispose()
        ' the field ctlETReporting builds for hourly ET
        Dim dt As DataTable = ACCController.GetETDetailData(Controller(72), New Date(2026, 3, 9), New Date(2026, 3, 11), "(ET * 25.400) as [ET]")
        Assert.Equal(1, dt.Rows.Count)
        ' The passed expression is applied to the stored value: 0.02 × 25.4 = 0.508, compared to
        ' three decimals.
        Assert.Equal(0.508, CDbl(dt.Rows(0)("ET")), 3)
    End Sub

    <Fact>
    Public Sub ETRetrievalTimesReportReadsItsUnitExpression()
        _j.Scalar(_j.DbName, "INSERT INTO ETRetrievalEvent (ControllerID, RetrievalTime, ETAccumulation, IsValid) VALUES (73, '2026-03-10 22:00:00.000', 0.15, 1)")
        _j.Use(_j.DbName).Dispose()
        ' A factor of 1.000 leaves the stored 0.15 unchanged, so any change would come from
        ' reading the wrong column.
        Dim dt As DataTable = ACCController.GetETRetrievalEvents(Controller(73), New Date(2026, 3, 9), New Date(2026, 3, 11), "(ETAccumulation * 1.000) as [ET]")
        Assert.Equal(0.15, CDbl(dt.Rows(0)("ET")), 3)
    End Sub

    <Fact>
    Public Sub FlowSummaryOfADayKeepsTheTotalsOfAGroupAboveTheNumberOfGroupsWithFlow()
        ' groups 1 and 4 ran that day, as the flow summary report reads them
        _j.Scalar(_j.DbName, "INSERT INTO ACCSSGLevelFlowHistories (CommDate, CommTime, ControllerID, SSGNumber, TodayFlow, YesterdayFlow, ThisWeekFlow, LastWeekFlow, ThisMonthFlow, LastMonthFlow, ThisYearFlow, LastYearFlow) VALUES " &
            "('2026-03-10 00:00:00.000', '2026-03-10 06:00:00.000', 81, 1, 5, 0, 0, 0, 0, 0, 0, 0), " &
            "('2026-03-10 00:00:00.000', '2026-03-10 06:00:00.000', 81, 4, 7, 0, 0, 0, 0, 0, 0, 0)")
        Dim ctl As ACCController = Controller(81)
        Using cn = _j.Use(_j.DbName)
            ' Fills ctl.SSGLevelFlowTotals from that day's rows for controller 81.
            Assert.True(CBool(IMMSSQL2005DBAccess.GetACCSSGLevelFlowHistories(cn, ctl, New Date(2026, 3, 10))))
        End Using
        Assert.Equal(5.0F, ctl.SSGLevelFlowTotals.Flow(0).Today)
        ' Flow is indexed from zero, so group 4 is Flow(3). Only two groups had flow, yet group
        ' 4's total must still land at index 3.
        Assert.Equal(7.0F, ctl.SSGLevelFlowTotals.Flow(3).Today)
    End Sub
End Class
