Imports ControllerEmulation
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit

' The flow report over a range of days, read from the database on the SQL Server stand-in.
<Collection("IMSCore database")>
Public Class FlowRangeTests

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
                Dim cmd As New SqlClient.SqlCommand("Insert into ACCFlowTotals (ControllerID,TotalFlow,CommDate,ReportType,IsComplete) VALUES   (@ControllerID, @TotalFlow, @CommDate,0,1) ", cn)
                cmd.Parameters.AddWithValue("@ControllerID", 91)
                cmd.Parameters.AddWithValue("@TotalFlow", 100 * (i + 1))
                cmd.Parameters.AddWithValue("@CommDate", Format(first.AddDays(i), GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetSortableDateTimeFormatString()))
                cmd.ExecuteNonQuery()
            Next
        End Using
        Dim sys As New IMMSSystem With {.WaterFlowUnit = FlowUnit_e.Gallons, .SystemName = "Sys", .SystemSites = New Sites}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .SiteName = "North"}
        sys.SystemSites.Add(site)
        site.SiteControllers.Add(New ACCController With {.Site = site, .ControllerType = ControllerType_e.ACC, .StationList = New Stations,
            .ProgramsList = New Programs, .SSGList = New SSGs, .ControllerID = 91, .ControllerName = "C91"})

        Using report As New RenvaVio.ctlACCFlowSummaryReport
            report.SystemObject = sys
            CType(report.Controls.Find("optReportRange", True)(0), RadioButton).PerformClick()
            CType(report.Controls.Find("dtpEnd", True)(0), DateTimePicker).Value = first.AddDays(2)
            CType(report.Controls.Find("dtpStart", True)(0), DateTimePicker).Value = first
            Dim rows As DataTable = CType(report.gridACCFlowTotals.DataSource, DataTable)
            Assert.Equal({100.0, 200.0, 300.0}, rows.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Flow"))).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub RangeInCubicMetresShowsTheGallonTotalsAsCubicMetres()
        Dim first As Date = Today.AddDays(-5)
        Using cn = _j.Use(_j.DbName)
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand("Insert into ACCFlowTotals (ControllerID,TotalFlow,CommDate,ReportType,IsComplete) VALUES   (92, 1000, @CommDate,0,1) ", cn)
            cmd.Parameters.AddWithValue("@CommDate", Format(first, GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetSortableDateTimeFormatString()))
            cmd.ExecuteNonQuery()
        End Using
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
            Assert.Equal(3.785, CDbl(rows.Rows(0)("Flow")), 3)
        End Using
    End Sub

    <Fact>
    Public Sub RangeTotalsWithNoControllerListedGiveAnEmptyTable()
        _j.Use(_j.DbName).Dispose()
        Using report As New RenvaVio.ctlACCFlowSummaryReport
            ' the range export's totals query, while no controller is listed
            GetType(RenvaVio.ctlACCFlowSummaryReport).GetMethod("RenderWaterFlowSummaryPDFbtnGetFlowTotals_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(report, New Object() {1.0, Today.AddDays(-3), Today.AddDays(-1), False})
            Dim rows As DataTable = Assert.IsType(Of DataTable)(report.gridACCFlowTotals.DataSource)
            Assert.Equal(0, rows.Rows.Count)
        End Using
    End Sub
End Class
