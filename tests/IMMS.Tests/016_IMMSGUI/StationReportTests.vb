Imports Xunit

' The station events report (Print on a controller's station tab), against the SQL Server stand-in.
<Collection("IMSCore database")>
Public Class StationReportTests

    ''' <summary>
    ''' The collection's shared database fixture, injected by xUnit.
    ''' </summary>
    Private ReadOnly _j As DbJobs

    Public Sub New(ByVal j As DbJobs)
        _j = j
    End Sub

    <Fact>
    Public Sub ReportListsOnlyItsControllersStations()
        ' Three station rows go into the fixture's shared database: two for controller 81 and one
        ' for controller 82.
        For Each row As String In {"(1, 81, 'North 1')", "(2, 81, 'North 2')", "(1, 82, 'South 1')"}
            _j.Scalar(_j.DbName, "INSERT INTO Stations (LocalID, ControllerID, StationName) VALUES " & row)
        Next
        ' The shared database is opened and disposed through Use before the report form runs its
        ' queries.
        _j.Use(_j.DbName).Dispose()
        Using f As New IMMSGUI.frmStationEventsReport
            f.Show()
            ' The grid is read right after Controller is set, so this assignment must fill it.
            f.Controller = New IMSCore.CoreFramework.ACCController With {.ControllerID = 81, .Site = New IMSCore.CoreFramework.SiteACC With {.System = New IMSCore.CoreFramework.IMMSSystem}, .ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACC}
            Dim grid = f.StationEventsViewer.Controls.OfType(Of Windows.Forms.DataGridView).Single()
            ' Only controller 81's stations may appear, in the order North 1, North 2. South 1
            ' must be left out.
            Assert.Equal({"North 1", "North 2"}, grid.Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(r) CStr(r.Cells("StationName").Value)))
        End Using
    End Sub
End Class
