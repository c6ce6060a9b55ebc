Imports System.Net
Imports System.Net.Sockets
Imports DraraRen
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports IMMSACCComm
Imports IMSCore
Imports IMSCore.CoreFramework
Imports Xunit

' ACCComManager running a comm job through its ACCCommServer over TCP, against a controller
' played by a listener on the loopback address.
Public Class ACCComManagerTests

    ''' <summary>
    ''' Stand-in controller: answers each request with a frame of the same command and zeroed
    ''' data; records every request body.
    ''' </summary>
    Private Class FakeController
        Public ReadOnly Requests As New List(Of Byte())
        Public ReadOnly Port As Integer
        Private ReadOnly _listener As New TcpListener(IPAddress.Loopback, 0)

        Public Sub New()
            _listener.Start()
            Port = CType(_listener.LocalEndpoint, IPEndPoint).Port
            System.Threading.Tasks.Task.Run(AddressOf Serve)
        End Sub

        Private Sub Serve()
            Using client As TcpClient = _listener.AcceptTcpClient(), s As NetworkStream = client.GetStream()
                Try
                    Do
                        ' 5 sync bytes, 3C C3, destination, FCB, address, length; then command, data, CRC.
                        Dim head As Byte() = Read(s, 14)
                        Dim body As Byte() = Read(s, head(12) + 256 * head(13) + 2)
                        SyncLock Requests
                            Requests.Add(body)
                        End SyncLock
                        Dim data As Byte() = {body(0)}.Concat(New Byte(59) {}).ToArray()
                        Dim reply As New List(Of Byte) From {&H82, &H0, &HC1, head(10), head(11), CByte(data.Length), 0}
                        reply.AddRange(data)
                        ' CRC-16/XMODEM over the bytes after the sync bytes, high byte first.
                        Dim crc As Integer = 0
                        For Each b As Byte In reply
                            crc = crc Xor (CInt(b) << 8)
                            For i As Integer = 1 To 8
                                crc = If((crc And &H8000) <> 0, (crc << 1) Xor &H1021, crc << 1) And &HFFFF
                            Next
                        Next
                        Dim frame As Byte() = New Byte() {&HFF, &HFF, &HFF, &HFF, &HFF, &H3C, &HC3}.Concat(reply).Concat({CByte(crc >> 8), CByte(crc And &HFF)}).ToArray()
                        s.Write(frame, 0, frame.Length)
                    Loop
                Catch ex As Exception
                    ' the manager closed the link
                End Try
            End Using
        End Sub

        Private Shared Function Read(ByVal s As NetworkStream, ByVal count As Integer) As Byte()
            Dim buf(count - 1) As Byte
            Dim n As Integer = 0
            While n < count
                Dim got As Integer = s.Read(buf, n, count - n)
                If got = 0 Then Throw New IO.EndOfStreamException()
                n += got
            End While
            Return buf
        End Function
    End Class

    Private Shared Function RunSeasonAdjust(ByVal port As Integer, ByRef ctlr As ACCController, ByVal failures As List(Of CommFailureItem)) As CommActionResult_e
        Return Run(CommActionType_e.ControllerSeasonAdjust, New SeasonAdjustValues With {.AccSeasonAdjust = 80}, port, ctlr, failures)
    End Function

    ''' <summary>
    ''' A TCP site with controller 1 (with its default flow sensor and sensors) and a command for
    ''' it, handed to a manager whose parent is the program's CommunicationManager; failure items
    ''' are collected.
    ''' </summary>
    Private Shared Function Run(ByVal action As CommActionType_e, ByVal data As Object, ByVal port As Integer, ByRef ctlr As ACCController, ByVal failures As List(Of CommFailureItem)) As CommActionResult_e
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .CommEnabled = True,
            .CommType = IMMSEnums.CommType_e.TCPIP, .IPAddress = "127.0.0.1", .IPPort = port}
        sys.SystemSites.Add(site)
        ctlr = New ACCController With {.Site = site, .ControllerAddress = 1, .CommEnabled = True, .StationList = New Stations,
            .ProgramsList = New Programs}
        site.SiteControllers.Add(ctlr)
        ctlr.CreateDefaultFlowSensor()
        ctlr.CreateDefaultSensors(1, 1)
        Dim mgr As New ACCComManager()
        Dim parent As New CommunicationManager(Nothing, mgr, Nothing)
        AddHandler mgr.PostCommFailureItem, Sub(s, f) failures.Add(f)
        mgr.ActiveCommand = New CommAction With {.Action = action, .DevRef = ctlr, .CmdData = data,
            .PortSettings = New PortSettings(9600, 0, False, "", site, False, False, GlobalUtility.CommConnectionType.TCPIP, "127.0.0.1", port)}
        Return mgr.ExecuteCommCommand()
    End Function

    <Fact>
    Public Sub SeasonAdjustIsSentAndTheControllerStatusReadBack()
        Dim fake As New FakeController()
        Dim ctlr As ACCController = Nothing
        Dim failures As New List(Of CommFailureItem)

        Assert.Equal(CommActionResult_e.Success, RunSeasonAdjust(fake.Port, ctlr, failures))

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
