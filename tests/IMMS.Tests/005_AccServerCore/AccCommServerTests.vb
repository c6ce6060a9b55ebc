Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports AccServerCore
Imports AccServerCore.AccCoreFramework
Imports Xunit

' ACCCommServer over TCP against a controller played by a listener on the loopback address.
' Frames: 5 sync bytes, 3C C3, then destination, control, FCB, address, length, command, data, CRC.
Public Class AccCommServerTests
    Private Shared ReadOnly Start As Byte() = {&HFF, &HFF, &HFF, &HFF, &HFF, &H3C, &HC3}

    Private Shared Function Connect(ByRef controller As NetworkStream) As ACCCommServer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim server As New ACCCommServer(port, "127.0.0.1", True, False)
        server.connectTCP()
        controller = listener.AcceptTcpClient().GetStream()
        controller.ReadTimeout = 5000
        listener.Stop()
        Return server
    End Function

    Private Shared Sub Send(ByVal controller As NetworkStream, ByVal frame As Byte())
        Dim all As Byte() = Start.Concat(frame).ToArray()
        controller.Write(all, 0, all.Length)
    End Sub

    <Fact>
    Public Sub ProgramHeaderIsRequestedAndTheReplyParsed()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        Dim request(17) As Byte
        Dim fake = Tasks.Task.Run(Sub()
                                      Dim n As Integer = 0
                                      While n < request.Length
                                          n += controller.Read(request, n, request.Length - n)
                                      End While
                                      Send(controller, New Byte() {&H82, &H0, &HC1, &H2C, &H1, &H22, &H0, &H3E, &H2, &H1,
                                           &H10, &HE, &H10, &HE, &H10, &HE, &H10, &HE, &H10, &HE, &H10, &HE, &H10, &HE, &H10, &HE, &H10, &HE, &H10, &HE,
                                           &H3, &H4, &H5, &HE7, &H3, &H0, &H0, &H0, &H0, &HA, &H0, &H4E, &H9B})
                                  End Sub)
        Dim ph As New structProgramHeader With {.ProgramNo = 2}

        Assert.True(server.GetProgramHeader(300, ph))
        fake.Wait()
        ' Address 300 low byte first, length 2 (command + program byte), command 3E, program 2 sent as 1, CRC.
        Assert.Equal(New Byte() {&HFF, &HFF, &HFF, &HFF, &HFF, &H3C, &HC3, &H82, &H0, &HA9, &H2C, &H1, &H2, &H0, &H3E, &H1, &HD8, &H7F}, request)
        Assert.Equal(3600, ph.StartTime1)
        Assert.Equal(3600, ph.StartTime10)
        Assert.Equal(5, ph.NoWaterDays)
        Assert.Equal(999, ph.SeasonAdjust)
        Assert.Equal(10, ph.StationAdvanceDelay)
    End Sub

    <Fact>
    Public Sub MessageWithBadCrcIsRejected()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        Dim heartbeat As Boolean = False
        Dim rejected As New ManualResetEventSlim()
        AddHandler server.HeartbeatReceived, Sub(a As Integer, ack As Boolean) heartbeat = True
        AddHandler server.TCPparseErrorDetected, Sub() rejected.Set()

        ' A heartbeat from controller 300 whose last CRC byte is wrong (good: 1B 09).
        Send(controller, New Byte() {&H82, &H0, &HC1, &H2C, &H1, &H1, &H0, &H5, &H1B, &H8})

        Assert.True(rejected.Wait(5000))
        Assert.False(heartbeat)
        Assert.Equal(AccCore.CommErrors.InvalidCRC, server.LastCommError)
    End Sub

    <Fact>
    Public Sub ErrorResponseIsRejectedWithItsCode()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        Dim rejected As New ManualResetEventSlim()
        AddHandler server.TCPparseErrorDetected, Sub() rejected.Set()

        ' Command FF with error 6 (no more stations can be run), stored offset by 200.
        Send(controller, New Byte() {&H82, &H0, &HC1, &H2C, &H1, &H3, &H0, &HFF, &H0, &H6, &H4E, &H76})

        Assert.True(rejected.Wait(5000))
        Assert.Equal(AccCore.CommErrors.MaxStationsOn, server.LastCommError)
    End Sub
End Class
