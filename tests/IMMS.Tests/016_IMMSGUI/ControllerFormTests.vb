Imports ControllerEmulation
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit
Imports B = App.Irrigation.SiteControllerBuilder

' The tree's Add and Delete Stations dialogs and the verification screen, on a system built in
' memory.
Public Class ControllerFormTests

    Private Shared Function NewSystem() As IMMSSystem
        Return New IMMSSystem With {.SystemName = "Sys", .SystemSites = New Sites, .WaterFlowUnit = FlowUnit_e.Gallons}
    End Function

    Private Shared Function Node(ByVal item As IIMMSCommander) As CommanderTreenode
        Return New CommanderTreenode(item) With {.IMMSItem = item}
    End Function

    ' An ACC site whose controllers are stored at address 2, then 1: the Add dialog offers 3 first.
    <Fact>
    Public Sub AddControllerOffersOnlyFreeAddressesWhateverTheStoredOrder()
        Dim sys As IMMSSystem = NewSystem()
        Dim first As ControllerBase = GuiTests.NewAccController(sys)
        Dim site As SiteBase = first.Site
        Dim data As New IMMSAddData(IMMSAddType.AddController_e)
        data.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ACC, 6, "", 1)
        Dim second As ControllerBase = B.CreateController(sys, site, ControllerType_e.ACC, B.ControllerDesignation_e.Standard, data, 1)
        first.ControllerAddress = 2
        second.ControllerAddress = 1
        Using f As New IMMSGUI.frmAdd(IMMSAddType.Controller, Node(site))
            Assert.Equal(3, CInt(f.cboAddresses.Items(0)))
            Assert.Equal(997, f.cboAddresses.Items.Count)
        End Using
    End Sub

    ' An ICC controller of 24 stations may be cut to 16 or 8: a listed total typed over the
    ' selection is taken, one not listed is not.
    <Fact>
    Public Sub DeleteStationsTakesOnlyAListedTotal()
        Dim sys As IMMSSystem = NewSystem()
        B.AddSite(sys, SiteType_e.ConventionalSite_e)
        Dim data As New IMMSAddData(IMMSAddType.AddController_e)
        data.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ICC, 8, "", 1)
        Dim ctlr As ControllerBase = B.CreateController(sys, sys.SystemSites(0), ControllerType_e.ICC, B.ControllerDesignation_e.Standard, data, 1)
        B.AddStations(ctlr, 24 - ctlr.StationList.Count, sys, ctlr.WaterFlowUnits)
        For Each typed As String In {"8", "12"}
            Using f As New IMMSGUI.frmDeleteStations(Node(ctlr))
                f.Show()
                f.cboStationsToDel.SelectedIndex = 0
                f.cboStationsToDel.Text = typed
                f.btnOK.PerformClick()
                Assert.Equal(typed = "12", f.Cancelled)
                Assert.Equal(If(typed = "12", 0, 8), f.StationsToDel)
            End Using
        Next
    End Sub

    ' Program A waters station 1 at 20 gpm, over the controller's 10, for 20 minutes from 6 AM and
    ' from 11:50 PM: the second run still flows when the verified day ends, and is listed up to it.
    <Fact>
    Public Sub VerificationListsAFlowViolationStillOpenAtTheEnd()
        Dim sys As IMMSSystem = NewSystem()
        Dim ctlr As ControllerBase = GuiTests.NewAccController(sys)
        ctlr.MaxWaterFlow = 10
        ctlr.Site.MaxWaterFlow = 100
        Dim prog As ProgramBase = ctlr.ProgramsList(0)
        prog.ProgramStartTimes(0).StartTime = "6:00 AM"
        prog.ProgramStartTimes(1).StartTime = "11:50 PM"
        prog.Runtimes(0).Duration = 1200
        ctlr.StationList(0).WaterFlow = 20
        Using f As New IMMSGUI.frmVerResults
            f.Init(sys)
            f.Show()
            f.btnRunVerification.PerformClick()
            ' the verified day is today, the screen's first choice
            Dim rows = f.UltraGrid1.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow)().Select(Function(r) CStr(r.Cells("ViolationStart").Value) & " - " & CStr(r.Cells("ViolationEnd").Value))
            Dim t As Func(Of Double, String) = Function(h) Date.Today.AddHours(h).ToString()
            Assert.Equal({t(6) & " - " & t(6 + 1 / 3), t(23 + 5 / 6) & " - " & t(24)}, rows)
        End Using
    End Sub
End Class
