Imports System.Net
Imports System.Net.Sockets
Imports DraraRen
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports IMMSACCComm
Imports IMSCore
Imports IMSCore.CoreFramework
Imports Xunit

' ACCComManager running a comm job through its ACCCommServer over TCP, against the ACC controller
' stand-in (stubs/AccController) on the loopback address.
Public Class ACCComManagerTests

    Private Shared Function RunSeasonAdjust(ByVal port As Integer, ByRef ctlr As ACCController, ByVal failures As List(Of CommFailureItem)) As CommActionResult_e
        Return Run(CommActionType_e.ControllerSeasonAdjust, New SeasonAdjustValues With {.AccSeasonAdjust = 80}, port, ctlr, failures)
    End Function

    ''' <summary>
    ''' A TCP site with controller 1 (with the programs, manuals, sensors, flow sensor and groups a
    ''' new controller gets) and a command for it (or for the site), handed on as the program does
    ''' through the manager's parent, the program's CommunicationManager; failure items are collected.
    ''' </summary>
    Friend Shared Function Run(ByVal action As CommActionType_e, ByVal data As Object, ByVal port As Integer, ByRef ctlr As ACCController, ByVal failures As List(Of CommFailureItem), Optional ByVal forSite As Boolean = False) As CommActionResult_e
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .CommEnabled = True,
            .CommType = IMMSEnums.CommType_e.TCPIP, .IPAddress = "127.0.0.1", .IPPort = port}
        sys.SystemSites.Add(site)
        ctlr = New ACCController With {.Site = site, .ControllerAddress = 1, .CommEnabled = True, .StationList = New Stations,
            .ProgramsList = New Programs, .SSGList = New SSGs}
        site.SiteControllers.Add(ctlr)
        ' as SiteControllerBuilder.CreateController gives a new ACC controller
        ctlr.CreateEmptyPrograms(sys)
        ctlr.CreateDefaultNonWaterWindows()
        ctlr.CreateDefaultCustomManuals()
        ctlr.CreateDefaultSensors(1, 1)
        ctlr.CreateDefaultFlowSensor()
        ctlr.CreateDefaultSSGs(True)
        ACCController.AddSSGRuntimes(ctlr, True)
        Dim mgr As New ACCComManager()
        Dim parent As New CommunicationManager(Nothing, mgr, Nothing)
        AddHandler mgr.PostCommFailureItem, Sub(s, f) failures.Add(f)
        parent.ActiveCommand = New CommAction With {.Action = action, .DevType = DeviceType_e.ACCControllerType, .DevRef = If(forSite, CObj(site), ctlr), .CmdData = data,
            .PortSettings = New PortSettings(9600, 0, False, "", site, False, False, GlobalUtility.CommConnectionType.TCPIP, "127.0.0.1", port)}
        Return mgr.ExecuteCommCommand()
    End Function

    <Fact>
    Public Sub SeasonAdjustIsSentAndTheControllerStatusReadBack()
        Dim ctlr As ACCController = Nothing
        Dim failures As New List(Of CommFailureItem)
        Dim fake As New AccControllerStandIn()
        Using fake
            Assert.Equal(CommActionResult_e.Success, RunSeasonAdjust(fake.Port, ctlr, failures))
        End Using

        ' Versions and globals, the season adjust (80 = 50 hex), then alarm log and active stations.
        Assert.Equal(New Byte() {&H9A, &HA, &H2, &H23, &H74, &H72}, fake.Requests.Select(Function(r) r(0)).ToArray())
        Assert.Equal(New Byte() {&H23, &H50, 0}, fake.Requests(3).Take(3).ToArray())
        Assert.Equal(80, ctlr.SeasonAdjust)
        Assert.NotNull(ctlr.ModeAlarms)
        Assert.Empty(failures)
    End Sub

    <Fact>
    Public Sub ControllerIsSynchronisedWithTheStandIn()
        Dim ctlr As ACCController = Nothing
        Dim failures As New List(Of CommFailureItem)
        Using standIn As New AccControllerStandIn()
            Assert.Equal(CommActionResult_e.Success, Run(CommActionType_e.ControllerSynch, Nothing, standIn.Port, ctlr, failures))
        End Using
        ' The contact lines, pump/master valve, flow sensor and sensor settings went down; the
        ' controller's globals came back with the stand-in's 24 stations.
        Assert.Empty(failures)
        Assert.True(ctlr.DownloadSucceeded)
        Assert.Equal("24", ctlr.TrueStationSize)
    End Sub

    <Fact>
    Public Sub SiteControllersAreRetrievedFromTheStandIn()
        Dim ctlr As ACCController = Nothing
        Using standIn As New AccControllerStandIn()
            Assert.Equal(CommActionResult_e.Success, Run(CommActionType_e.RetrieveWholeSite, Nothing, standIn.Port, ctlr, New List(Of CommFailureItem), True))
        End Using
        ' the globals read first are kept as the last retrieved; the retrieved copy the screen
        ' shows has the stand-in's 24 stations
        Assert.True(ctlr.LastRetrievedGlobals.Retrieved)
        Assert.Equal(24, ctlr.RetrievedController.StationList.Count)
    End Sub

    <Fact>
    Public Sub PausedControllerReportsItsPauseInTheModeAlarms()
        Dim ctlr As ACCController = Nothing
        Using standIn As New AccControllerStandIn()
            Assert.Equal(CommActionResult_e.Success, Run(CommActionType_e.ControllerPauseIrrigation, Nothing, standIn.Port, ctlr, New List(Of CommFailureItem)))
        End Using
        ' the mode/alarm flags read back after the pause (5A) carry it
        Assert.True(ctlr.ModeAlarms.ControllerPauseMode)
    End Sub

    <Fact>
    Public Sub ETSensorThresholdsAndUsageAreSentUnderTheControllerHardwareTabsActions()
        Dim ctlr As ACCController = Nothing
        Dim standIn As New AccControllerStandIn()
        Using standIn
            ' Send ET sensor, then Use sensor's Yes and No, as the tab's toolbar hands them on
            Assert.Equal(CommActionResult_e.Success, Run(CommActionType_e.SET_CONTROLLER_ETSOURCESENSOR_MODE, Nothing, standIn.Port, ctlr, New List(Of CommFailureItem)))
            Assert.Equal(CommActionResult_e.Success, Run(CommActionType_e.SET_CONTROLLER_USE_ETSOURCESENSOR, True, standIn.Port, ctlr, New List(Of CommFailureItem)))
            Assert.Equal(CommActionResult_e.Success, Run(CommActionType_e.SET_CONTROLLER_USE_ETSOURCESENSOR, False, standIn.Port, ctlr, New List(Of CommFailureItem)))
        End Using
        ' the thresholds went down once; the sensor flag as 1, then 0
        Assert.Single(standIn.Requests, Function(r) r(0) = &HA6)
        Assert.Equal(New Byte() {1, 0}, standIn.Requests.Where(Function(r) r(0) = &HA4).Select(Function(r) r(1)).ToArray())
    End Sub

    <Fact>
    Public Sub SiteDateTimeSucceedsOnlyWhenTheSiteIsReached()
        Dim ctlr As ACCController = Nothing
        Using standIn As New AccControllerStandIn()
            Assert.Equal(CommActionResult_e.Success, Run(CommActionType_e.SiteDatetime, Nothing, standIn.Port, ctlr, New List(Of CommFailureItem), True))
        End Using
        ' a port nobody listens on any more: nothing was sent, so the site's date/time failed
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Assert.Equal(CommActionResult_e.Failed, Run(CommActionType_e.SiteDatetime, Nothing, port, ctlr, New List(Of CommFailureItem), True))
    End Sub

    <Fact>
    Public Sub UnreachableSiteIsReportedAsAFailedCommand()
        ' A port nobody listens on any more.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim ctlr As ACCController = Nothing
        Dim failures As New List(Of CommFailureItem)

        Assert.Equal(CommActionResult_e.Failed, RunSeasonAdjust(port, ctlr, failures))

        ' The command is posted as failed, then the connection it could not open; nothing
        ' reached the controller.
        Assert.Equal(2, failures.Count)
        Assert.Equal("RequestConnection", failures(1).Command)
        Assert.Null(ctlr.ModeAlarms)
        Assert.NotEqual(80, ctlr.SeasonAdjust)
    End Sub
End Class
