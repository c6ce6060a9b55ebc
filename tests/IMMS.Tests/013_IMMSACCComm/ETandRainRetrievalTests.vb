Imports AccServerCore
Imports ControllerEmulation
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports IMMSACCComm
Imports IMSCore
Imports IMSCore.CoreFramework
Imports Xunit

' Retrieve ET & rain: the ET sites CommunicationManager hands the ACC manager, each source's ET and
' rain accumulation read from the ACC controller stand-in and kept on the source.
Public Class ETandRainRetrievalTests

    <Fact>
    Public Sub TheETSourceOfEachSiteIsReadAndItsAccumulationKeptAndPassedToADependent()
        Dim requests As List(Of Byte())
        Dim ctlr As ACCController
        Dim dependent As ACCController
        Dim result As CommActionResult_e
        Using standIn As New AccControllerStandIn()
            ' the sensor's accumulation: 0.37 ET and 0.12 rain
            Dim loader As New ACCCommServer(standIn.Port, "127.0.0.1", True, False)
            loader.connectTCP()
            ' The values are given in hundredths: 37 is read back as 0.37 ET and 12 as 0.12 rain.
            Assert.True(loader.LoadETRainAccumulationData(1, 37, 12))
            Dim sys As New IMMSSystem With {.SystemSites = New Sites}
            Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .CommEnabled = True,
                .CommType = IMMSEnums.CommType_e.TCPIP, .IPAddress = "127.0.0.1", .IPPort = standIn.Port}
            sys.SystemSites.Add(site)
            ctlr = New ACCController With {.Site = site, .ControllerAddress = 1, .CommEnabled = True, .StationList = New Stations,
                .ProgramsList = New Programs, .SSGList = New SSGs, .IsETConnected = True}
            site.SiteControllers.Add(ctlr)
            ' The controller is its own ET source and is listed in the site's ETSources, which is
            ' how the retrieval reaches it.
            ctlr.ETSource = ctlr
            site.ETSources.Add(ctlr)
            ' Address 2 names ctlr as its ET source but is not in ETSources, so it gets values
            ' only through SyncControllerETValues.
            dependent = New ACCController With {.Site = site, .ControllerAddress = 2, .StationList = New Stations,
                .ProgramsList = New Programs, .SSGList = New SSGs, .ETSource = ctlr}
            site.SiteControllers.Add(dependent)
            Dim mgr As New ACCComManager()
            Dim parent As New CommunicationManager(Nothing, mgr, Nothing)
            ' CmdData maps each site's SiteID to the site, the form in which the ET sites reach
            ' the manager.
            mgr.ActiveCommand = New CommAction With {.Action = CommActionType_e.SystemGetETandRainAccumulation, .DevRef = ctlr,
                .CmdData = New Dictionary(Of Integer, IETSite) From {{site.SiteID, site}}}
            result = mgr.ExecuteCommCommand()
            ' as a trickle-down passes it on; nothing sets the point's WeeklyETAverage
            ACCComManager.SyncControllerETValues(ctlr, dependent)
            requests = standIn.Requests
        End Using

        Assert.Equal(CommActionResult_e.Success, result)
        Assert.Contains(requests, Function(r) r(0) = &HA2 AndAlso r(1) = 0)
        Assert.True(ctlr.ETandRainRetrieved)
        ' The third argument compares to two decimal places, so 37 hundredths matches 0.37 despite
        ' floating-point rounding.
        Assert.Equal(0.37, ctlr.ETandRainRetrievalPoint.LastETAccumulation, 2)
        Assert.Equal(0.12, ctlr.ETandRainRetrievalPoint.lastRainAccumulation, 2)
        Assert.Equal(0.37, dependent.ETandRainRetrievalPoint.LastETAccumulation, 2)
    End Sub
End Class
