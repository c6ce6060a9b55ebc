Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit

' A controller's Flow Detail on the flow report, read from the database on the SQL Server stand-in.
<Collection("IMSCore database")>
Public Class FlowDetailTests

    ''' <summary>
    ''' Supplied by xUnit through the "IMSCore database" collection, so the same DbJobs is shared by
    ''' every test class in that collection.
    ''' </summary>
    Private ReadOnly _j As DbJobs

    Public Sub New(ByVal j As DbJobs)
        _j = j
    End Sub

    ' An ACC controller of the given ID, alone on site North of a new system in gallons.
    Private Shared Function AccControllerOfNewSystem(ByVal id As Integer) As ACCController
        ' A new system in gallons with one site, North, so the report sees only this controller.
        Dim sys As New IMMSSystem With {.WaterFlowUnit = FlowUnit_e.Gallons, .SystemName = "Sys", .SystemSites = New Sites}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .SiteName = "North"}
        sys.SystemSites.Add(site)
        Dim ctlr As New ACCController With {.Site = site, .ControllerType = ControllerType_e.ACC, .StationList = New Stations,
            .ProgramsList = New Programs, .SSGList = New SSGs, .ControllerID = id, .ControllerName = "C" & id}
        site.SiteControllers.Add(ctlr)
        Return ctlr
    End Function

    <Fact>
    Public Sub FlowDetailOfADayShowsThatDaysPointsInTheDetailChart()
        Dim ctlr As ACCController = AccControllerOfNewSystem(93)
        ' yesterday's first hour, a point a minute, stored as a retrieve stores them
        Dim pts As New ACCFlowDataPoints With {.RetrievalDate = Today.AddDays(-1)}
        For m As Integer = 0 To 59
            pts.Add(New FlowPoint With {.MinuteVal = m, .Flow = 5})
        Next
        ' Gets a connection to the test database and disposes it at once. This happens before
        ' AddDetailFlowDataPoints reads CurrentConnectionString.
        _j.Use(_j.DbName).Dispose()
        ACCController.AddDetailFlowDataPoints(ctlr, pts, GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

        ' as the controller's Flow Detail opens the report on yesterday
        Using f As New Form, report As New RenvaVio.ctlACCFlowSummaryReport
            f.Controls.Add(report)
            report.SystemObject = ctlr.Site.System
            ' The report is shown on a form before InitializeForFlowDetail is called.
            f.Show()
            report.InitializeForFlowDetail(ctlr)
            Dim chart As Infragistics.Win.UltraWinChart.UltraChart = CType(report.Controls.Find("ultraChartDetailFlow", True)(0), Infragistics.Win.UltraWinChart.UltraChart)
            Assert.True(chart.Visible)
            ' The chart's DataTable is expected to have one row per stored point, 60 here.
            Assert.Equal(60, CType(chart.DataSource, DataTable).Rows.Count)

            ' the rest of the day's 1440 minutes retrieved: each reading is shown
            For m As Integer = 60 To 1439
                ' Minutes 60 to 1439 add 1380 more points to the same collection, completing the
                ' 1440 minutes of a day.
                pts.Add(New FlowPoint With {.MinuteVal = m, .Flow = 5})
            Next
            ACCController.AddDetailFlowDataPoints(ctlr, pts, GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
            ' The report is initialised again so that it rereads the stored points, and the chart
            ' is then looked up again rather than reusing the earlier reference.
            report.InitializeForFlowDetail(ctlr)
            chart = CType(report.Controls.Find("ultraChartDetailFlow", True)(0), Infragistics.Win.UltraWinChart.UltraChart)
            Assert.Equal(1440, CType(chart.DataSource, DataTable).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RangeOfOneDayTitlesItsChartWithThatDay()
        Dim ctlr As ACCController = AccControllerOfNewSystem(94)
        Dim day As Date = Today.AddDays(-3)
        ' A single point at minute 0, three days back, gives the chosen day some data.
        Dim pts As New ACCFlowDataPoints With {.RetrievalDate = day}
        pts.Add(New FlowPoint With {.MinuteVal = 0, .Flow = 5})
        _j.Use(_j.DbName).Dispose()
        ACCController.AddDetailFlowDataPoints(ctlr, pts, GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

        ' Flow Detail opened on yesterday, then a range from and to that day
        Using f As New Form, report As New RenvaVio.ctlACCFlowSummaryReport
            f.Controls.Add(report)
            report.SystemObject = ctlr.Site.System
            f.Show()
            report.InitializeForFlowDetail(ctlr)
            ' Choosing optReportRange switches the report to a date range, and start and end are
            ' then both set to the same day.
            CType(report.Controls.Find("optReportRange", True)(0), RadioButton).PerformClick()
            CType(report.Controls.Find("dtpStart", True)(0), DateTimePicker).Value = day
            CType(report.Controls.Find("dtpEnd", True)(0), DateTimePicker).Value = day
            Dim chart As Infragistics.Win.UltraWinChart.UltraChart = CType(report.Controls.Find("ultraChartDetailFlow", True)(0), Infragistics.Win.UltraWinChart.UltraChart)
            Dim singleDay As Boolean
            ' singleDay is passed uninitialised and is left for GenerateChartDataSource to set.
            ' The test checks only the bottom title.
            report.GenerateChartDataSource(chart, singleDay)
            ' The bottom title must end with the day formatted by the current UI culture's short
            ' date pattern, so the check holds in any culture.
            Assert.EndsWith("Report Date: " & Format(day, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern), chart.TitleBottom.Text)
        End Using
    End Sub
End Class
