Imports DraraRen
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports IMMSACCComm
Imports IMSCore
Imports IMSCore.CoreFramework
Imports Xunit

' The comm jobs ACCComManager had no branch for, sent as the GUI builds them (the system's
' commands carry no port, the others their site's) to the ACC controller stand-in.
Public Class ACCComManagerBranchTests

    ''' <summary>
    ''' A system with one TCP site holding controller 1 (with its custom manuals); the command goes
    ''' to the object pick chooses, through a manager whose parent is the program's
    ''' CommunicationManager. Returns the commands the controller was sent.
    ''' </summary>
    Private Shared Function Send(ByVal action As CommActionType_e, ByVal data As Object, ByVal pick As Func(Of ACCController, Object), ByRef result As CommActionResult_e) As Byte()
        Dim standIn As New AccControllerStandIn()
        Using standIn
            Dim sys As New IMMSSystem With {.SystemSites = New Sites}
            Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .CommEnabled = True,
                .CommType = IMMSEnums.CommType_e.TCPIP, .IPAddress = "127.0.0.1", .IPPort = standIn.Port}
            sys.SystemSites.Add(site)
            Dim ctlr As New ACCController With {.Site = site, .ControllerType = IMMSEnums.ControllerType_e.ACC, .ControllerAddress = 1, .CommEnabled = True, .StationList = New Stations,
                .ProgramsList = New Programs}
            site.SiteControllers.Add(ctlr)
            ctlr.CreateDefaultCustomManuals()
            Dim mgr As New ACCComManager()
            Dim parent As New CommunicationManager(Nothing, mgr, Nothing)
            Dim dev As Object = pick(ctlr)
            mgr.ActiveCommand = New CommAction With {.Action = action, .DevRef = dev, .CmdData = data,
                .PortSettings = If(TypeOf dev Is IMMSSystem, Nothing, IMMSTools.GetACCSitePortSettings(ctlr))}
            result = mgr.ExecuteCommCommand()
        End Using
        Return standIn.Requests.Select(Function(r) r(0)).ToArray()
    End Function

    <Fact>
    Public Sub SiteCommCheckPassesTheEnableCheckAndReadsEachController()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.SiteCommCheck, Nothing, Function(c) c.Site, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Equal(New Byte() {&H9A, &HA, &H74, &H72}, sent)
    End Sub

    <Fact>
    Public Sub SystemSyncSendsTheGlobalsAndSucceeds()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.SystemSynch, Nothing, Function(c) c.Site.System, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Contains(CByte(&H1), sent)
    End Sub

    <Fact>
    Public Sub ControllerComCheckReadsVersionAndStatus()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.CommCheck, Nothing, Function(c) c, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Equal(New Byte() {&H9A, &HA, &H2, &H74, &H72}, sent)
    End Sub

    <Fact>
    Public Sub ControllerOffSetsItsDaysOff()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.CntrlCommOnOff, New OnOffCommandData(True, 2), Function(c) c, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Contains(CByte(&H52), sent)
    End Sub

    <Fact>
    Public Sub SiteRainOffSetsItsControllersDaysOff()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.SiteRainOffDays, New RainOffDays(3, 3), Function(c) c.Site, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Contains(CByte(&H52), sent)
    End Sub

    <Fact>
    Public Sub SystemStopStopsEveryController()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.SyncSystemStopStations, Nothing, Function(c) c.Site.System, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Equal(CByte(&H51), sent(0))
    End Sub

    <Fact>
    Public Sub SystemOffSetsTheDaysOffOfEachSite()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.SystemOnOff, New OnOffCommandData(True, 1), Function(c) c.Site.System, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Contains(CByte(&H52), sent)
    End Sub

    <Fact>
    Public Sub AlarmSyncReadsTheModeAlarmsOfEachSite()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.AlarmSyncCheck, Nothing, Function(c) c.Site.System, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Equal(CByte(&H72), sent.Last())
    End Sub

    <Fact>
    Public Sub FlowTotalsAreReadForTheListedControllers()
        Dim result As CommActionResult_e
        Dim listed As New FlowTotalsParameters
        Dim sent As Byte() = Send(CommActionType_e.DO_ACCESS_GET_FLOW_TOTALS, listed, Function(c)
                                                                                          listed.Add(c)
                                                                                          Return c.Site.System
                                                                                      End Function, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Equal(CByte(&H72), sent.Last())
    End Sub

    <Fact>
    Public Sub OneCustomManualIsSentToItsController()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.SendCustomManual, Nothing, Function(c) c.CustomManualList(0), result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Contains(CByte(&H2A), sent)
    End Sub

    <Fact>
    Public Sub AllCustomManualsAreSent()
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(CommActionType_e.CustomManuals, Nothing, Function(c) c, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Equal(4, sent.Count(Function(b) b = &H2A))
    End Sub
End Class
