Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports AccServerCore
Imports AccServerCore.AccCoreFramework
Imports Xunit

' ACCCommServer over TCP against a controller played by a listener on the loopback address.
' Frames: 5 sync bytes, 3C C3, then destination, control, FCB, address, length, command, data, CRC.
Public Class AccCommServerTests
    ''' <summary>
    ''' Send prepends these sync and start bytes to every frame the fake controller writes.
    ''' </summary>
    Private Shared ReadOnly Start As Byte() = {&HFF, &HFF, &HFF, &HFF, &HFF, &H3C, &HC3}

    ''' <summary>
    ''' Port 0 lets the system choose a free port, and the server then connects to it as a client.
    ''' The accepted stream is the controller's end. Its 5 s ReadTimeout turns a request that never
    ''' comes into an IOException instead of a hang. The listener is stopped after one accept, and
    ''' the accepted connection stays open.
    ''' </summary>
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
        ' The request buffer holds 18 bytes: the 7 prefix bytes and the 11 frame bytes asserted
        ' below.
        Dim request(17) As Byte
        ' The fake controller reads the whole request before it replies, so the reply can never
        ' overtake the request.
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
        ' Waiting for the fake ensures it has finished filling request before request is compared.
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
        ' The parse-error event sets the wait handle, so the test waits for the rejection itself
        ' and not for a fixed time.
        AddHandler server.TCPparseErrorDetected, Sub() rejected.Set()

        ' A heartbeat from controller 300 whose last CRC byte is wrong (good: 1B 09).
        Send(controller, New Byte() {&H82, &H0, &HC1, &H2C, &H1, &H1, &H0, &H5, &H1B, &H8})

        Assert.True(rejected.Wait(5000))
        ' A frame that fails its CRC must not raise the heartbeat, even though it is otherwise a
        ' heartbeat.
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

    ' Plays the controller: answers each request frame (command and data) with answer(cmd, data),
    ' the command and its data framed as the controller sends them, until the server disconnects.
    Private Shared Function Play(ByVal controller As NetworkStream, ByVal answer As Func(Of Byte, Byte(), Byte())) As Tasks.Task
        ' Play finds 3C C3 one byte at a time, skipping the sync bytes, and ends when ReadByte
        ' returns -1. The 7 head bytes are destination, control, FCB, the address low and high,
        ' and the length low and high. body holds the length bytes of command and data plus 2 CRC
        ' bytes. For example, length 2 gives body(3), that is 4 bytes: the command, one data byte
        ' and the CRC. The reply echoes the address and puts the CRC high byte first. An
        ' IOException ends the loop quietly.
        Return Tasks.Task.Run(Sub()
                                  Try
                                      Do
                                          Dim prev As Integer = 0, b As Integer = controller.ReadByte()
                                          While Not (prev = &H3C AndAlso b = &HC3)
                                              If b < 0 Then Return
                                              prev = b
                                              b = controller.ReadByte()
                                          End While
                                          Dim head(6) As Byte
                                          ReadAll(controller, head)
                                          Dim body(head(5) + 256 * head(6) + 1) As Byte
                                          ReadAll(controller, body)
                                          Dim a As Byte() = answer(body(0), body.Skip(1).Take(body.Length - 3).ToArray())
                                          Dim reply As New List(Of Byte) From {&H82, &H0, &HC1, head(3), head(4), CByte(a.Length Mod 256), CByte(a.Length \ 256)}
                                          reply.AddRange(a)
                                          Dim c As Integer = Crc(reply)
                                          reply.Add(CByte(c >> 8))
                                          reply.Add(CByte(c And &HFF))
                                          Send(controller, reply.ToArray())
                                      Loop
                                  Catch ex As IO.IOException
                                  End Try
                              End Sub)
    End Function

    ''' <summary>
    ''' Read may return fewer bytes than asked for, so ReadAll loops. A return of 0 means the peer
    ''' closed the stream, and the IOException that follows ends Play.
    ''' </summary>
    Private Shared Sub ReadAll(ByVal s As NetworkStream, ByVal buf As Byte())
        Dim n As Integer = 0
        While n < buf.Length
            Dim got As Integer = s.Read(buf, n, buf.Length - n)
            If got = 0 Then Throw New IO.IOException()
            n += got
        End While
    End Sub

    ' CRC-16/XMODEM over the bytes after 3C C3
    Private Shared Function Crc(ByVal bytes As IEnumerable(Of Byte)) As Integer
        ' A worked example: for the single byte 01, c starts at 0100. Seven shifts bring it to
        ' 8000, and the eighth gives (10000 Xor 1021) And FFFF = 1021.
        Dim c As Integer = 0
        For Each b As Byte In bytes
            c = c Xor (CInt(b) << 8)
            For i As Integer = 1 To 8
                c = If((c And &H8000) <> 0, (c << 1) Xor &H1021, c << 1) And &HFFFF
            Next
        Next
        Return c
    End Function

    ' A 14-byte log record: 30 Jun 2015 01:00:00, description, reason, station, run time and the
    ' mode word (program in bits 0-4, mode in bits 5-9, SSG from bit 10), each low byte first.
    Private Shared Function LogRecord(ByVal station As Integer, ByVal runTime As Integer, ByVal modeWord As Integer) As Byte()
        ' Worked mode words: 3 * 32 + 2 = 98 puts mode 3 in bits 5 to 9 and 2 in the program bits,
        ' and the server reads that back as program 3.
        Return {6, 30, 15, &H10, &HE, 0, 1, 0, CByte(station Mod 256), CByte(station \ 256),
                CByte(runTime Mod 256), CByte(runTime \ 256), CByte(modeWord Mod 256), CByte(modeWord \ 256)}
    End Function

    <Fact>
    Public Sub EventLogsReadInSeveralBatchesHoldOneEntryPerRecordWithTheirMode()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        ' Each log comes in a batch of two records, then one, then none; the server purges after each.
        Dim batches As New Dictionary(Of Byte, Queue(Of Integer)) From {
            {2, New Queue(Of Integer)({2, 1, 0})}, {3, New Queue(Of Integer)({2, 1, 0})}}
        ' Program 3 (sent as 2) in manual program mode (3) for the station log; the first custom
        ' manual program (20) in custom manual mode (4) for the alarm log.
        Dim fake = Play(controller, Function(cmd, data)
                                        ' Requests other than command 74 are echoed with their
                                        ' data, so the purges between batches are answered.
                                        If cmd <> &H74 Then Return New Byte() {cmd}.Concat(data).ToArray()
                                        Dim n As Integer = batches(data(0)).Dequeue()
                                        Dim a As New List(Of Byte) From {cmd, data(0), CByte(n)}
                                        For i As Integer = 1 To n
                                            ' Record i is for station i with a runtime of 60 × i
                                            ' seconds. Log 2 gets the station-log mode word and
                                            ' log 3 the alarm-log one.
                                            a.AddRange(LogRecord(i, 60 * i, If(data(0) = 2, 3 * 32 + 2, 4 * 32 + 20)))
                                        Next
                                        Return a.ToArray()
                                    End Function)

        Dim stationLog As structStationEventLog() = Nothing
        Assert.True(server.GetStationEventLog(300, stationLog))
        ' Stations 1 and 2 come from the first batch and 1 from the second. The empty third batch
        ' ends the read.
        Assert.Equal(New Integer() {1, 2, 1}, stationLog.Select(Function(r) CInt(r.Station)).ToArray())
        Assert.All(stationLog, Sub(r) Assert.Equal(enumModeID.ManualProgramMode, r.ModeID))
        Assert.All(stationLog, Sub(r) Assert.Equal(3, CInt(r.ProgramNo)))

        Dim alarmLog As structAlarmEventLog() = Nothing
        Assert.True(server.GetAlarmEventLog(300, alarmLog))
        Assert.Equal(New Integer() {1, 2, 1}, alarmLog.Select(Function(r) r.StationNo).ToArray())
        Assert.All(alarmLog, Sub(r) Assert.Equal(enumModeID.CustomManualProgramMode, r.ModeID))
        Assert.All(alarmLog, Sub(r) Assert.Equal(20, CInt(r.ProgramNo)))
        server.Disconnect(True)
    End Sub

    <Fact>
    Public Sub FlowTotalsReadOverSeveralPagesHoldOneEntryPerStation()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        ' Page sizes are given out in request order: two records, then one, then none, which ends
        ' the read.
        Dim pages As New Queue(Of Integer)({2, 1, 0})
        ' Station totals: each record's today total (tenths) is its station number times ten.
        Dim fake = Play(controller, Function(cmd, data)
                                        Dim n As Integer = pages.Dequeue()
                                        ' This is the index of the first record asked for, low
                                        ' byte first.
                                        Dim first As Integer = data(1) + 256 * data(2)
                                        Dim a As New List(Of Byte) From {cmd, data(0), data(1), data(2), CByte(n)}
                                        For i As Integer = 1 To n
                                            Dim rec(27) As Byte
                                            ' The today total is in tenths and equals (first + i)
                                            ' × 10. The first page starts at 0 and gives 1 and 2.
                                            ' The next page must start at 2 and gives 3.
                                            rec(0) = CByte((first + i) * 10)
                                            a.AddRange(rec)
                                        Next
                                        Return a.ToArray()
                                    End Function)
        Dim ft As New structFlowTotals With {.Category = enumFlowCategory.Station}

        Assert.True(server.GetFlowTotals(300, ft))
        Assert.Equal(New Single() {1, 2, 3}, ft.Flow.Select(Function(f) f.Today).ToArray())
        server.Disconnect(True)
    End Sub

    <Fact>
    Public Sub SystemGlobalsFailOnAShortReply()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        ' The full reply, as the stand-in sends it: 27 data bytes up to the dial position; then one
        ' cut off after the station count.
        Dim replies As New Queue(Of Byte())({
            New Byte() {2, &H90, 1, 0, 24, 0, 1, 0, 0, 6, 30, &HDF, 7, 0, 0, 0, 0, 0, 0, 1, 0, 0, 100, 0, 0, 0, 0, 1},
            New Byte() {2, &H90, 1, 0, 24, 0}})
        Dim fake = Play(controller, Function(cmd, data) replies.Dequeue())
        Dim sg As New structEventModeGlobals

        Assert.True(server.GetSystemGlobals(300, sg))
        Assert.Equal(400, sg.FirmwareVersion)
        Assert.Equal(24, sg.NumberOfStations)
        ' The second read gets the short reply and fails, even though the first read succeeded.
        Assert.False(server.GetSystemGlobals(300, sg))
        server.Disconnect(True)
    End Sub

    <Fact>
    Public Sub CommModuleGlobalsAndTestReportAnAnsweredSend()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        ' Every request is answered with its own command and data.
        Dim fake = Play(controller, Function(cmd, data) New Byte() {cmd}.Concat(data).ToArray())

        Assert.True(server.CommGetGlobals(300))
        Assert.True(server.CommTest(3, 300, ACCCommServer.eCommModuleCommands.COMMODULE_TEST_9FH))
        server.Disconnect(True)
    End Sub

    <Fact>
    Public Sub PhoneInfoReportsWhetherItWasAnswered()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        Dim fake = Play(controller, Function(cmd, data) New Byte() {cmd}.Concat(data).ToArray())

        Assert.True(server.ACoreRef.SetPhoneInfo(300, New Byte() {&HF9, 1, 2}))
        server.Disconnect(True)
        ' After Disconnect, the same call gets no answer and reports False.
        Assert.False(server.ACoreRef.SetPhoneInfo(300, New Byte() {&HF9, 1, 2}))
    End Sub

    <Fact>
    Public Sub ProgramRuntimesAreSentInBlocksAndAFailedBlockStopsTheSend()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        Dim blocks As Integer = 0
        Dim refuse As Boolean = False
        ' Answers each block with its data, or, once refuse is set, with error 6.
        Dim fake = Play(controller, Function(cmd, data)
                                        blocks += 1
                                        ' An error reply is the command FF, the refused command
                                        ' and code 6.
                                        If refuse Then Return New Byte() {&HFF, cmd, 6}
                                        Return New Byte() {cmd}.Concat(data).ToArray()
                                    End Function)
        ' 50 runtimes of program 1: a block of 40, then one of 10.
        Dim prt As structProgramRuntime() = Enumerable.Range(1, 50).Select(Function(n) New structProgramRuntime With {.ProgramNo = 1, .StationOrSSGNumber = n, .StationRuntime = 60}).ToArray()

        Assert.True(server.SetProgramRuntimes(300, prt))
        Assert.Equal(2, blocks)
        ' An error reply is no reply: the block fails when its single try times out.
        refuse = True
        blocks = 0
        ' With a single attempt the refused first block is not retried. A count of 1 shows the
        ' second block is never sent.
        server.tcpAttempts = 1
        Assert.False(server.SetProgramRuntimes(300, prt))
        Assert.Equal(1, blocks)
        server.Disconnect(True)
    End Sub

    <Fact>
    Public Sub SensorConfigurationIsNotSentWhenTheGlobalsCannotBeRead()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        Dim commands As New List(Of Byte)
        ' The globals request (02) is answered cut off after the station count, anything else
        ' with its data.
        Dim fake = Play(controller, Function(cmd, data)
                                        commands.Add(cmd)
                                        ' The globals reply is cut off after the station count, so
                                        ' reading the globals fails.
                                        If cmd = 2 Then Return New Byte() {2, &H90, 1, 0, 24, 0}
                                        Return New Byte() {cmd}.Concat(data).ToArray()
                                    End Function)

        Assert.False(server.SetControllerSensorConfiguration(300, New structControllerSensorConfiguration))
        ' Command 1C never reaches the controller once the globals read has failed.
        Assert.DoesNotContain(CByte(&H1C), commands)
        server.Disconnect(True)
    End Sub

    <Fact>
    Public Sub ProgramRuntimesReadOverPagesOfDifferentSizesHoldEachStationOnce()
        Dim controller As NetworkStream = Nothing
        Dim server As ACCCommServer = Connect(controller)
        ' Program 1 runs station n for 10n seconds, stations 1 to 5: three on the first page, two on the
        ' next, then none; no station groups. The header (3E) comes back zeroed.
        Dim fake = Play(controller, Function(cmd, data)
                                        ' The header reply is the command followed by 40 zero
                                        ' bytes.
                                        If cmd <> &H3F Then Return New Byte() {cmd}.Concat(New Byte(39) {}).ToArray()
                                        Dim first As Integer = data(1) + 256 * data(2)
                                        ' The page size depends on the first index asked for: 0
                                        ' gives 3 stations, 3 gives 2, and any other index gives
                                        ' none.
                                        Dim n As Integer = If(first = 0, 3, If(first = 3, 2, 0))
                                        Dim a As New List(Of Byte) From {cmd, CByte(n), 0}
                                        For st As Integer = first To first + n - 1
                                            ' The station is sent zero-based as st, with a runtime
                                            ' of 10 × (st + 1) low byte first. Bytes 0 to 4 read
                                            ' back as stations 1 to 5.
                                            a.AddRange(New Byte() {CByte(st), 0, CByte(10 * (st + 1)), 0})
                                        Next
                                        Return a.ToArray()
                                    End Function)
        Dim fcp As New structFCPProgram(0) With {.ProgramNo = 1}

        Assert.True(server.GetFCPProgram(300, fcp))
        Assert.Equal(New Integer() {1, 2, 3, 4, 5}, fcp.ProgramRuntimes.Select(Function(r) r.Number).ToArray())
        Assert.Equal(New Integer() {10, 20, 30, 40, 50}, fcp.ProgramRuntimes.Select(Function(r) r.Runtime).ToArray())
        server.Disconnect(True)
    End Sub
End Class
