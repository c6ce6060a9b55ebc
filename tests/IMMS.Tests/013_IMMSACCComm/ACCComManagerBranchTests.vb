Imports DraraRen
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports IMMSACCComm
Imports IMSCore
Imports IMSCore.CoreFramework
Imports Xunit

' Comm jobs ACCComManager runs for the system, a site or a controller, sent as the GUI builds them (the system's
' commands carry no port, the others their site's) to the ACC controller stand-in.
Public Class ACCComManagerBranchTests

    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ''' <summary>Controller 1 (comm ticked) on a TCP site of its own system, pointing at the stand-in.</summary>
    Private Shared Function TcpController(ByVal standIn As AccControllerStandIn) As ACCController
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .CommEnabled = True,
            .CommType = IMMSEnums.CommType_e.TCPIP, .IPAddress = "127.0.0.1", .IPPort = standIn.Port}
        sys.SystemSites.Add(site)
        Dim ctlr As New ACCController With {.Site = site, .ControllerType = IMMSEnums.ControllerType_e.ACC, .ControllerAddress = 1, .CommEnabled = True, .StationList = New Stations,
            .ProgramsList = New Programs}
        site.SiteControllers.Add(ctlr)
        Return ctlr
    End Function

    ''' <summary>
    ''' A manager retrieving the controller's site, connected to it; the controller has empty programs that its
    ''' retrieved copy shares.
    ''' </summary>
    Private Shared Function RetrievingConnected(ByVal ctlr As ACCController) As ACCComManager
        ctlr.CreateEmptyPrograms(ctlr.Site.System)
        ctlr.RetrievedController = New ACCControllerRetrieved With {.ProgramsList = ctlr.ProgramsList}
        Dim mgr As New ACCComManager()
        Dim parent As New CommunicationManager(Nothing, mgr, Nothing)
        mgr.ActiveCommand = New CommAction With {.Action = CommActionType_e.RetrieveWholeSite, .DevRef = ctlr.Site, .PortSettings = IMMSTools.GetACCSitePortSettings(ctlr)}
        Assert.True(CBool(GetType(ACCComManager).GetMethod("_connect", Flags).Invoke(mgr, New Object() {mgr.ActiveCommand.PortSettings, False})))
        Return mgr
    End Function

    ''' <summary>
    ''' A system with one TCP site holding controller 1 (with its custom manuals and flow sensor); the command goes
    ''' to the object pick chooses, through a manager whose parent is the program's
    ''' CommunicationManager. Returns the commands the controller was sent.
    ''' </summary>
    Private Shared Function Send(ByVal action As CommActionType_e, ByVal data As Object, ByVal pick As Func(Of ACCController, Object), ByRef result As CommActionResult_e) As Byte()
        Dim standIn As New AccControllerStandIn()
        Using standIn
            Dim ctlr As ACCController = TcpController(standIn)
            ctlr.CreateDefaultCustomManuals()
            ctlr.CreateDefaultFlowSensor()
            Dim mgr As New ACCComManager()
            Dim parent As New CommunicationManager(Nothing, mgr, Nothing)
            Dim dev As Object = pick(ctlr)
            mgr.ActiveCommand = New CommAction With {.Action = action, .DevRef = dev, .CmdData = data,
                .PortSettings = If(TypeOf dev Is IMMSSystem, Nothing, IMMSTools.GetACCSitePortSettings(ctlr))}
            result = mgr.ExecuteCommCommand()
        End Using
        Return standIn.Requests.Select(Function(r) r(0)).ToArray()
    End Function

    Private Shared ReadOnly OnController As Func(Of ACCController, Object) = Function(c) c
    Private Shared ReadOnly OnSite As Func(Of ACCController, Object) = Function(c) c.Site
    Private Shared ReadOnly OnSystem As Func(Of ACCController, Object) = Function(c) c.Site.System

    ''' <summary>
    ''' Each job, the object it is sent to and a command the controller must get: site comm check
    ''' (passes the site's enable check), system sync (its globals; it returns its result),
    ''' controller comm check (versions), controller off (days off), site rain off, system stop,
    ''' system off, alarm sync (active stations), one custom manual, all of them, a retrieve and a start;
    ''' reset sync flags and controller configure (contact info), flow sensor and sensor configure.
    ''' </summary>
    Public Shared Function Jobs() As IEnumerable(Of Object())
        Return New List(Of Object()) From {
            New Object() {CommActionType_e.SiteCommCheck, Nothing, OnSite, &H9A},
            New Object() {CommActionType_e.SystemSynch, Nothing, OnSystem, &H1},
            New Object() {CommActionType_e.CommCheck, Nothing, OnController, &H9A},
            New Object() {CommActionType_e.CntrlCommOnOff, New OnOffCommandData(True, 2), OnController, &H52},
            New Object() {CommActionType_e.SiteRainOffDays, New RainOffDays(3, 3), OnSite, &H52},
            New Object() {CommActionType_e.SyncSystemStopStations, Nothing, OnSystem, &H51},
            New Object() {CommActionType_e.SystemOnOff, New OnOffCommandData(True, 1), OnSystem, &H52},
            New Object() {CommActionType_e.AlarmSyncCheck, Nothing, OnSystem, &H72},
            New Object() {CommActionType_e.SendCustomManual, Nothing, New Func(Of ACCController, Object)(Function(c) c.CustomManualList(0)), &H2A},
            New Object() {CommActionType_e.CustomManuals, Nothing, OnController, &H2A},
            New Object() {CommActionType_e.ControllerRetrieveCustomManual, Nothing, New Func(Of ACCController, Object)(Function(c) c.CustomManualList(0)), &H4A},
            New Object() {CommActionType_e.ControllerStartCustomManual, Nothing, New Func(Of ACCController, Object)(Function(c) c.CustomManualList(0)), &H5D},
            New Object() {CommActionType_e.ResetSyncFlag, Nothing, OnController, &H11},
            New Object() {CommActionType_e.ControllerConfigure, Nothing, New Func(Of ACCController, Object)(Function(c)
                                                                                                              c.ContactInfo(0) = "Example Company"
                                                                                                              Return c
                                                                                                          End Function), &H11},
            New Object() {CommActionType_e.ControllerConfigureFlowSensor, Nothing, OnController, &H1B},
            New Object() {CommActionType_e.ControllerConfigureFlowSensor, Nothing, OnController, &H1C}}
    End Function

    <Theory>
    <MemberData(NameOf(Jobs))>
    Public Sub JobSendsItsCommandAndSucceeds(ByVal action As CommActionType_e, ByVal data As Object, ByVal pick As Func(Of ACCController, Object), ByVal command As Integer)
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(action, data, pick, result)
        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Contains(CByte(command), sent)
    End Sub

    ''' <summary>
    ''' Puts a controller with no address (0) ahead of controller 1 on its site: it fails, controller 1 does not.
    ''' </summary>
    Private Shared Function UnaddressedFirst(ByVal c As ACCController) As ACCController
        c.Site.SiteControllers.Insert(0, New ACCController With {.Site = c.Site, .ControllerType = IMMSEnums.ControllerType_e.ACC, .CommEnabled = True,
            .StationList = New Stations, .ProgramsList = New Programs})
        Return c
    End Function

    ''' <summary>
    ''' Puts an ACC site with controller 1 on a port nobody listens on any more ahead of the controller's site;
    ''' returns the system.
    ''' </summary>
    Private Shared Function UnreachableSiteFirst(ByVal c As ACCController) As IMMSSystem
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Dim site As New SiteACC With {.System = c.Site.System, .SiteControllers = New Controllers, .CommEnabled = True,
            .CommType = IMMSEnums.CommType_e.TCPIP, .IPAddress = "127.0.0.1", .IPPort = port}
        site.SiteControllers.Add(New ACCController With {.Site = site, .ControllerType = IMMSEnums.ControllerType_e.ACC, .ControllerAddress = 1, .CommEnabled = True,
            .StationList = New Stations, .ProgramsList = New Programs})
        c.Site.System.SystemSites.Clear()
        c.Site.System.SystemSites.Add(site)
        c.Site.System.SystemSites.Add(c.Site)
        Return c.Site.System
    End Function

    ''' <summary>
    ''' Jobs with a step that fails before a later one succeeds, and the command the later step sends: the
    ''' alarm sync and the site's on (globals) where the first controller has no address; the controller's
    ''' new clock, whose name read and write fail before the flow read; the system's rain off where the first
    ''' site cannot be reached.
    ''' </summary>
    Public Shared Function FailedSteps() As IEnumerable(Of Object())
        Return New List(Of Object()) From {
            New Object() {CommActionType_e.AlarmSyncCheck, Nothing, New Func(Of ACCController, Object)(Function(c) UnaddressedFirst(c).Site.System), &H72},
            New Object() {CommActionType_e.SiteOnOff, New OnOffCommandData(False, 0), New Func(Of ACCController, Object)(Function(c) UnaddressedFirst(c).Site), &H72},
            New Object() {CommActionType_e.GetNewClock, Nothing, OnController, &H72},
            New Object() {CommActionType_e.SystemRainOffDays, New RainOffDays(3, 3), New Func(Of ACCController, Object)(AddressOf UnreachableSiteFirst), &H52}}
    End Function

    <Theory>
    <MemberData(NameOf(FailedSteps))>
    Public Sub JobFailsWhenAnEarlierStepFailedThoughALaterOneSucceeds(ByVal action As CommActionType_e, ByVal data As Object, ByVal pick As Func(Of ACCController, Object), ByVal command As Integer)
        Dim result As CommActionResult_e
        Dim sent As Byte() = Send(action, data, pick, result)
        Assert.Contains(CByte(command), sent)
        Assert.Equal(CommActionResult_e.Failed, result)
    End Sub

    ''' <summary>
    ''' Muting the system's controllers where the first site cannot be reached: the second site's controller is
    ''' muted, and the action fails.
    ''' </summary>
    <Fact>
    Public Sub SystemMuteFailsWhenASiteCannotBeReached()
        Dim result As CommActionResult_e
        Using standIn As New AccControllerStandIn()
            Dim sys As IMMSSystem = UnreachableSiteFirst(TcpController(standIn))
            Dim mgr As New ACCComManager()
            Dim parent As New CommunicationManager(Nothing, mgr, Nothing)
            mgr.ActiveCommand = New CommAction With {.Action = CommActionType_e.SystemSynch, .DevRef = sys}
            result = CType(GetType(ACCComManager).GetMethod("DisableComToSystem", Flags).Invoke(mgr, New Object() {mgr.ActiveCommand}), CommActionResult_e)
            Assert.NotEmpty(standIn.Requests)
        End Using
        Assert.Equal(CommActionResult_e.Failed, result)
    End Sub

    ''' <summary>
    ''' Program A's fixed cycle read twice where an earlier retrieval left B's: the retrieved copy keeps one
    ''' entry of each.
    ''' </summary>
    <Fact>
    Public Sub FixedCycleProgramReadAgainReplacesOnlyItsOwnEntry()
        Using standIn As New AccControllerStandIn()
            Dim ctlr As ACCController = TcpController(standIn)
            Dim mgr As ACCComManager = RetrievingConnected(ctlr)
            ctlr.RetrievedController.RAW_FCPPrograms.Add(New AccServerCore.AccCoreFramework.structFCPProgram(0) With {.ProgramNo = 2})
            For Each p As Integer In {0, 0}
                Assert.True(CBool(GetType(ACCComManager).GetMethod("SetupACCProgramFixedCycle", Flags).Invoke(mgr, New Object() {ctlr, ctlr.ProgramsList(p)})))
            Next
            mgr.Disconnect(mgr.ActiveCommand.PortSettings)
            Assert.Equal(New Short() {2, 1}, ctlr.RetrievedController.RAW_FCPPrograms.Select(Function(f) f.ProgramNo).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' The program names read from a controller that stopped answering after the connection: each failed read
    ''' is posted as an error.
    ''' </summary>
    <Fact>
    Public Sub ProgramNameThatCannotBeReadIsPostedAsAnError()
        Dim posted As New List(Of CommListenerItem)
        Dim nameOfA As String = Nothing
        Dim standIn As New AccControllerStandIn()
        Using standIn
            Dim ctlr As ACCController = TcpController(standIn)
            Dim mgr As ACCComManager = RetrievingConnected(ctlr)
            standIn.Dispose()
            nameOfA = String.Format(I18n.GetString("SYNC_RETRIEV_502"), ctlr.ProgramsList(0).ProgramLetter, IMMSTools.GetFormattedControllerName(ctlr, False))
            AddHandler mgr.PostCommListenerItem, Sub(s, cli, csa) posted.Add(cli)
            Assert.False(CBool(GetType(ACCComManager).GetMethod("SetupACCProgramNames", Flags).Invoke(mgr, New Object() {ctlr})))
            mgr.Disconnect(mgr.ActiveCommand.PortSettings)
        End Using
        Assert.Equal(CommMSGType_e.Err, posted.First(Function(li) li.Message = nameOfA).CommMSGType)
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
End Class
