Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports ControllerEmulation
Imports Xunit

' A comm command picked on the tree's right-click menu, handed on as the main form hands it on,
' reaches the system's comm manager as a CommAction. A system is built in memory. So do a
' site's season adjust, with its dialog's percentage, and a map zone's flow totals.
Public Class CommCommandTests

    <Fact>
    Public Sub RightClickCommCommandOnAControllerReachesTheCommManager()
        Dim sys As New IMMSSystem With {.SystemName = "Sys", .SystemSites = New Sites, .WaterFlowUnit = FlowUnit_e.Gallons}
        App.Irrigation.SiteControllerBuilder.AddSite(sys, SiteType_e.ConventionalSite_e)
        Dim site As SiteBase = sys.SystemSites(0)
        site.CommType = CommType_e.Hardwire
        sys.CCCPort = GenericCommManager.mdlShared.CommPort_e.Comm_1
        Dim data As New IMMSAddData(IMMSAddType.AddController_e)
        data.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ICC, 8, "", 1)
        Dim ctlr As ControllerBase = App.Irrigation.SiteControllerBuilder.CreateController(sys, site, ControllerType_e.ICC, App.Irrigation.SiteControllerBuilder.ControllerDesignation_e.Standard, data, 1)
        sys.ComMGR = New CommunicationManager(New ValviRex.LegacyCommManager, New IMMSACCComm.ACCComManager, Nothing)
        ' A manager that is busy takes the command as its active one and starts no worker.
        sys.ComMGR.IsCommunicating = True
        Dim started As Boolean = False
        AddHandler sys.ComMGR.CommStarting, Sub(m) started = True

        Dim node As New CommanderTreenode(ctlr) With {.IMMSItem = ctlr}
        Dim menu As New IMMSGUI.IMMSSmartMenu(SystemFonts.DefaultFont) With {.HomeMode = False}
        menu.CommanderNode = node
        ' As frmMainGUI.ExecuteMenuCommand hands on a command its own handler leaves.
        AddHandler menu.PublishMenuCommand, Sub(c) App.Irrigation.CommandHandlers.ExecuteCommand(c, sys, node, Nothing)
        menu.Menu.MenuItems.OfType(Of ExtendedMenuItem)().Single(Function(m) m.Command IsNot Nothing AndAlso m.Command.Command = IMMSMenuCommand_e.ResetSensors).PerformClick()

        Assert.True(started)
        Dim action As CommAction = sys.ComMGR.ActiveCommand
        Assert.Equal(CommActionType_e.ControllerResetSensors, action.Action)
        Assert.Same(ctlr, action.DevRef)
        Assert.Equal(CommActionClass_e.ConventionalAction, action.CommActionClass)
        Assert.Equal(1, action.PortSettings.PortNumber)
    End Sub

    ' A TCP/IP site with ACC controller 1, and a comm manager that is busy, so a command is taken
    ' as its active one and no worker starts.
    Private Shared Function NewACCSystem(ByRef ctlr As ACCController) As IMMSSystem
        Dim sys As New IMMSSystem With {.SystemName = "Sys", .SystemSites = New Sites, .WaterFlowUnit = FlowUnit_e.Gallons}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .CommEnabled = True,
            .CommType = CommType_e.TCPIP, .IPAddress = "127.0.0.1", .IPPort = 1}
        sys.SystemSites.Add(site)
        ctlr = New ACCController With {.Site = site, .ControllerType = ControllerType_e.ACC, .ControllerAddress = 1, .CommEnabled = True, .SeasonAdjust = 100}
        site.SiteControllers.Add(ctlr)
        sys.ComMGR = New CommunicationManager(New ValviRex.LegacyCommManager, New IMMSACCComm.ACCComManager, Nothing)
        sys.ComMGR.IsCommunicating = True
        Return sys
    End Function

    <Fact>
    Public Sub SeasonAdjustOfAnACCSiteSendsThePercentageTypedInItsDialog()
        Dim ctlr As ACCController = Nothing
        Dim sys As IMMSSystem = NewACCSystem(ctlr)
        ' Once the dialog is open, 80 goes in the number box it shows, and OK is pressed.
        Dim answer As New Timer With {.Interval = 100}
        AddHandler answer.Tick, Sub()
                                    Dim dlg As Form = Application.OpenForms.OfType(Of IMMSGUI.frmSetSeasonAdjust)().FirstOrDefault()
                                    If dlg Is Nothing Then Return
                                    answer.Stop()
                                    Dim box As NumericUpDown = dlg.Controls.OfType(Of NumericUpDown)().FirstOrDefault(Function(u) u.Visible)
                                    If box IsNot Nothing Then box.Value = 80
                                    dlg.AcceptButton.PerformClick()
                                End Sub
        answer.Start()
        IMMSGUI.GUICommCommands.HandleSiteCommand(New IMMSCommand(IMMSCommandType_e.SiteControl, IMMSMenuCommand_e.SiteSeasonAdjust, ""), New CommanderTreenode(ctlr.Site) With {.IMMSItem = ctlr.Site}, sys)
        answer.Dispose()

        Assert.Equal(80, CType(sys.ComMGR.ActiveCommand.CmdData, SeasonAdjustValues).AccSeasonAdjust)
    End Sub

    <Fact>
    Public Sub FlowTotalsOfAnACCControllerZoneOnTheMapReadThatControllersFlowTotals()
        Dim ctlr As ACCController = Nothing
        Dim sys As IMMSSystem = NewACCSystem(ctlr)
        ' As the map container raises it for the zone's controller and the main form hands it on.
        Dim cmd As New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.ControllerFlowTotals, "Controller Flow Totals") With {.ObjectRef = ctlr}
        IMMSGUI.GUICommCommands.HandleControllerCommand(cmd, New CommanderTreenode(ctlr) With {.IMMSItem = ctlr}, sys)

        Dim action As CommAction = sys.ComMGR.ActiveCommand
        Assert.Equal(CommActionType_e.SystemGetSelectiveFlowTotals, action.Action)
        Assert.Same(ctlr, CType(action.CmdData, FlowTotalsParameters)(0))
    End Sub

    <Fact>
    Public Sub TheStopAModelChangeSendsAConventionalControllerGoesToTheConventionalManager()
        Dim sys As New IMMSSystem With {.SystemName = "Sys", .SystemSites = New Sites, .WaterFlowUnit = FlowUnit_e.Gallons}
        App.Irrigation.SiteControllerBuilder.AddSite(sys, SiteType_e.ConventionalSite_e)
        sys.SystemSites(0).CommType = CommType_e.Hardwire
        sys.CCCPort = GenericCommManager.mdlShared.CommPort_e.Comm_1
        Dim data As New IMMSAddData(IMMSAddType.AddController_e)
        data.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ICC, 8, "", 1)
        Dim ctlr As ControllerBase = App.Irrigation.SiteControllerBuilder.CreateController(sys, sys.SystemSites(0), ControllerType_e.ICC, App.Irrigation.SiteControllerBuilder.ControllerDesignation_e.Standard, data, 1)
        sys.ComMGR = New CommunicationManager(New ValviRex.LegacyCommManager, New IMMSACCComm.ACCComManager, Nothing)
        sys.ComMGR.IsCommunicating = True

        ' as frmMainGUI.AddNewController sends it before the controller is replaced
        Dim node As New CommanderTreenode(ctlr) With {.IMMSItem = ctlr}
        App.Irrigation.CommandHandlers.ExecuteCommand(New IMMSCommand(IMMSCommandType_e.IMMS_CONTROLLER, IMMSMenuCommand_e.STOP, ""), sys, node, Nothing, False)

        Dim action As CommAction = sys.ComMGR.ActiveCommand
        Assert.Same(ctlr, action.DevRef)
        Assert.Equal(CommActionClass_e.ConventionalAction, action.CommActionClass)
        Assert.Equal(1, action.PortSettings.PortNumber)
    End Sub

End Class
