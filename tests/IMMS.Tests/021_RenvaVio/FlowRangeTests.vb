Imports ControllerEmulation
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit

' The flow report and the overview report over a range of days, read from the database on the SQL Server stand-in.
<Collection("IMSCore database")>
Public Class FlowRangeTests

    ''' <summary>
    ''' The shared database fixture for the "IMSCore database" collection, supplied by xUnit through
    ''' the constructor.
    ''' </summary>
    Private ReadOnly _j As DbJobs

    Public Sub New(ByVal j As DbJobs)
        _j = j
    End Sub

    <Fact>
    Public Sub RangeOfDaysShowsEachDaysTotalUpToTheEndDay()
        Dim first As Date = Today.AddDays(-5)
        ' each day's total as the flow detail retrieval writes it (its date as sortable text)
        Using cn = _j.Use(_j.DbName)
            cn.Open()
            For i As Integer = 0 To 2
                ' Each row is complete (IsComplete 1) with ReportType 0, and the totals are 100 ×
                ' (i + 1), that is 100, 200 and 300.
                Dim cmd As New SqlClient.SqlCommand("Insert into ACCFlowTotals (ControllerID,TotalFlow,CommDate,ReportType,IsComplete) VALUES   (@ControllerID, @TotalFlow, @CommDate,0,1) ", cn)
                cmd.Parameters.AddWithValue("@ControllerID", 91)
                cmd.Parameters.AddWithValue("@TotalFlow", 100 * (i + 1))
                ' CommDate is written as text in the sortable date format, the form in which the
                ' flow detail retrieval writes it, for the first day and the two days after it.
                cmd.Parameters.AddWithValue("@CommDate", Format(first.AddDays(i), GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetSortableDateTimeFormatString()))
                cmd.ExecuteNonQuery()
            Next
        End Using
        Dim sys As New IMMSSystem With {.WaterFlowUnit = FlowUnit_e.Gallons, .SystemName = "Sys", .SystemSites = New Sites}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .SiteName = "North"}
        sys.SystemSites.Add(site)
        ' Controller 91 matches the inserted rows. The report finds totals only for controllers
        ' listed on the system it is given.
        site.SiteControllers.Add(New ACCController With {.Site = site, .ControllerType = ControllerType_e.ACC, .StationList = New Stations,
            .ProgramsList = New Programs, .SSGList = New SSGs, .ControllerID = 91, .ControllerName = "C91"})

        Using report As New RenvaVio.ctlACCFlowSummaryReport
            report.SystemObject = sys
            CType(report.Controls.Find("optReportRange", True)(0), RadioButton).PerformClick()
            ' The end date is set before the start date. The expected rows cover first through
            ' first + 2, the end day included.
            CType(report.Controls.Find("dtpEnd", True)(0), DateTimePicker).Value = first.AddDays(2)
            CType(report.Controls.Find("dtpStart", True)(0), DateTimePicker).Value = first
            Dim rows As DataTable = CType(report.gridACCFlowTotals.DataSource, DataTable)
            ' One row per day, in date order, each holding that day's total.
            Assert.Equal({100.0, 200.0, 300.0}, rows.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Flow"))).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub RangeInCubicMetresShowsTheGallonTotalsAsCubicMetres()
        Dim first As Date = Today.AddDays(-5)
        Using cn = _j.Use(_j.DbName)
            cn.Open()
            ' A single total of 1000 for controller 92 on the first day, with the values written
            ' directly into the SQL.
            Dim cmd As New SqlClient.SqlCommand("Insert into ACCFlowTotals (ControllerID,TotalFlow,CommDate,ReportType,IsComplete) VALUES   (92, 1000, @CommDate,0,1) ", cn)
            cmd.Parameters.AddWithValue("@CommDate", Format(first, GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetSortableDateTimeFormatString()))
            cmd.ExecuteNonQuery()
        End Using
        ' The system's unit is CubicMeters, while the stored total is in gallons, so the report
        ' has to convert it.
        Dim sys As New IMMSSystem With {.WaterFlowUnit = FlowUnit_e.CubicMeters, .SystemName = "Sys", .SystemSites = New Sites}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .SiteName = "North"}
        sys.SystemSites.Add(site)
        site.SiteControllers.Add(New ACCController With {.Site = site, .ControllerType = ControllerType_e.ACC, .StationList = New Stations,
            .ProgramsList = New Programs, .SSGList = New SSGs, .ControllerID = 92, .ControllerName = "C92"})

        Using report As New RenvaVio.ctlACCFlowSummaryReport
            report.SystemObject = sys
            CType(report.Controls.Find("optReportRange", True)(0), RadioButton).PerformClick()
            CType(report.Controls.Find("dtpEnd", True)(0), DateTimePicker).Value = first
            CType(report.Controls.Find("dtpStart", True)(0), DateTimePicker).Value = first
            ' 1000 gallons are 3.785 cubic metres
            Dim rows As DataTable = CType(report.gridACCFlowTotals.DataSource, DataTable)
            ' 1000 gallons × about 0.003785 cubic metres per gallon ≈ 3.785, compared to 3 decimal
            ' places.
            Assert.Equal(3.785, CDbl(rows.Rows(0)("Flow")), 3)
        End Using
    End Sub

    <Fact>
    Public Sub RangeTotalsWithNoControllerListedGiveAnEmptyTable()
        ' Selects the test database by opening a connection and disposing it at once.
        _j.Use(_j.DbName).Dispose()
        Using report As New RenvaVio.ctlACCFlowSummaryReport
            ' the range export's totals query, while no controller is listed
            GetType(RenvaVio.ctlACCFlowSummaryReport).GetMethod("RenderWaterFlowSummaryPDFbtnGetFlowTotals_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(report, New Object() {1.0, Today.AddDays(-3), Today.AddDays(-1), False})
            ' IsType fails when DataSource is Nothing, so this checks that an empty DataTable is
            ' bound rather than nothing.
            Dim rows As DataTable = Assert.IsType(Of DataTable)(report.gridACCFlowTotals.DataSource)
            Assert.Equal(0, rows.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub OverviewReportMarksADayOnlyAnEarlierControllerWateredAsHavingHistory()
        ' the 2nd of last month: controller 95 watered, controller 96 did not
        Dim day As Date = Today.AddDays(1 - Today.Day).AddMonths(-1).AddDays(1)
        ' The SQL literal is built with the invariant culture, so the date text does not depend on
        ' the machine's culture. It records one event for LocalID 95 at 06:00 lasting 600, with
        ' EventDate set to midnight of that day.
        _j.Scalar(_j.DbName, "INSERT INTO HistoricalEvents (LocalID, StationID, ProgramLocalID, StartTime, Duration, EventDate) VALUES (95, 1, 1, '" &
            day.ToString("yyyy-MM-dd 06:00:00.000", Globalization.CultureInfo.InvariantCulture) & "', 600, '" & day.ToString("yyyy-MM-dd 00:00:00.000", Globalization.CultureInfo.InvariantCulture) & "')")
        Dim sys As New IMMSSystem With {.WaterFlowUnit = FlowUnit_e.Gallons, .SystemName = "Sys", .SystemSites = New Sites}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .SiteName = "North"}
        sys.SystemSites.Add(site)
        For Each id As Integer In {95, 96}
            site.SiteControllers.Add(New ACCController With {.Site = site, .ControllerType = ControllerType_e.ACC, .StationList = New Stations,
                .ProgramsList = New Programs, .SSGList = New SSGs, .ControllerID = id, .ControllerName = "C" & id})
        Next

        Using overview As New RenvaVio.ctlOverviewCalendar
            ' IsReport and System_IMMS are set before anything else, then DateChange(-1) moves the
            ' view one step back, the test's way of reaching last month.
            overview.IsReport = True
            overview.System_IMMS = sys
            overview.DateChange(-1)
            Dim tree As TreeView = CType(overview.Controls.Find("tvwOverview", True)(0), TreeView)
            ' Checks the first two nodes at the third level of the tree, which the test takes to
            ' be controllers 95 and 96 under site North.
            tree.Nodes(0).Nodes(0).Nodes(0).Checked = True
            tree.Nodes(0).Nodes(0).Nodes(1).Checked = True
            ' The end date (day + 2) is set before the start date (day - 1), so the range spans
            ' the 2nd.
            CType(overview.Controls.Find("dtpEnddate", True)(0), DateTimePicker).Value = day.AddDays(2)
            CType(overview.Controls.Find("dtpStartDate", True)(0), DateTimePicker).Value = day.AddDays(-1)
            ' Only the water filter is on, so only watering history is counted in the days' views.
            overview.Filters = New IMSCore.OverviewFilters With {.WaterFilter = True, .AlarmFilter = False, .NotesFilter = False, .NonWaterWindowFilter = False}
            overview.GenerateAndDisplay()
            ' m_htDayViewsByDate is private and is read by reflection. It is a Hashtable keyed by
            ' Date, and the 2nd's view must report historical events even though controller 96 did
            ' not water.
            Dim days As Hashtable = CType(GetType(RenvaVio.ctlOverviewCalendar).GetField("m_htDayViewsByDate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(overview), Hashtable)
            Assert.True(CType(days(day), RenvaVio.ctlSingleDayView).HasHistoricalEvents)
        End Using
    End Sub
End Class
