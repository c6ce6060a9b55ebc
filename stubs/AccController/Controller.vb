' Stands in for one ACC controller (one per address): what it answers to each command IMMS sends.
' An answer is the command byte and its data; the data sits at offset 8 of the reply as the
' program's parsers (005 ACCCommServer) read it, so answer(k) is their offset 7 + k.
' Set commands are answered with their own data. What a later request reads back is kept: the
' clock and globals (01/02), season adjust (23), programmed days off (52/54), pause and suspend
' (5A/5B, 53/55), manual starts (56, 5C; 51 stops all) shown by the active stations (72) and the
' mode/alarm flags (73), the station parameters (13/33), start time options (17/37) and custom
' manuals (2A/4A, 50 events each, unused ones station FF), a day's flow detail (7B: every minute,
' no flow). Its ET sensor counts ET at ETPerDay through the day and keeps rain as loaded (F1 02): the
' ET and rain accumulation since its last reset (A2: 00 reads, 01 resets) or load, the 24-hour rate
' (A1), the hours of a day (A3) and the usage settings (A4/A5). Logs, alarms and flow totals (74, 73,
' 7A) come back empty (7A's controller totals zero), other requests with zeroed data.
Public Class Controller
    Public Const Firmware As Integer = 400      ' 4.00: the program's newer-firmware paths
    Public Const Stations As Integer = 24

    ' the command set of 005 ACCCommServer.eACCcommands; anything else is an unknown command
    Private Shared ReadOnly Known As New HashSet(Of Byte)(New Byte() {&H1, &H2, &H5, &H6, &H7, &H8, &H9, &HA, &HB, &HF,
        &H11, &H12, &H13, &H14, &H16, &H17, &H1B, &H1C, &H1D, &H1E, &H1F, &H22, &H23, &H24, &H25, &H27, &H28, &H2A,
        &H31, &H32, &H33, &H34, &H36, &H37, &H3B, &H3C, &H3D, &H3E, &H3F, &H47, &H4A,
        &H51, &H52, &H53, &H54, &H55, &H56, &H57, &H58, &H59, &H5A, &H5B, &H5C, &H5D,
        &H72, &H73, &H74, &H75, &H7A, &H7B, &H91, &H92, &H9A, &H9F,
        &HA1, &HA2, &HA3, &HA4, &HA5, &HA6, &HA7, &HA8, &HA9, &HAA, &HAB, &HAC, &HF1, &HF9})
    ' requests that read; the rest set, and get their data back
    Private Shared ReadOnly Reads As New HashSet(Of Byte)(New Byte() {&H2, &HA, &H31, &H32, &H33, &H34, &H36, &H37,
        &H3B, &H3C, &H3D, &H3E, &H3F, &H47, &H4A, &H72, &H73, &H74, &H75, &H7A, &H7B, &H92, &H9A, &H9F,
        &HA1, &HA2, &HA3, &HA5, &HA7, &HAA, &HAB, &HAC})

    Private ClockOffset As TimeSpan = TimeSpan.Zero
    ' bytes 7 to 18 of the last SET_GLOBALS (day change hours, flags, ET days, response mode,
    ' report interval, season adjust, stack mode and thresholds)
    Private ReadOnly Globals As Byte() = {0, 0, 0, 0, 0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 100, 0, 0, 0, 0}
    Private DaysOff As Integer = 0
    Private Paused, Suspended As Boolean
    ' running station number -> when it stops
    Private ReadOnly Running As New Dictionary(Of Integer, DateTime)
    Private ReadOnly StationRecords As New Dictionary(Of Integer, Byte())
    Private StartTimeOptions As Byte() = {0, 0, 0}
    ' program number -> the custom manual as 2A sent it
    Private ReadOnly CustomManuals As New Dictionary(Of Integer, Byte())
    ' the ET sensor (hundredths of an inch): ET a day, the accumulation as last loaded and from when, usage settings
    Public Const ETPerDay As Integer = 24
    Private ETHeld, RainHeld As Integer
    Private ETFrom As DateTime = DateTime.Now.Date
    Private ETUsage As Byte() = {0, 0}

    Private ReadOnly Property Clock As DateTime
        Get
            Return DateTime.Now + ClockOffset
        End Get
    End Property

    Public Function Answer(ByVal cmd As Byte, ByVal data As Byte()) As Byte()
        If Not Known.Contains(cmd) Then Return {&HFF, cmd, &HFF}    ' 255 + 200: UnknownCommand
        For Each st As Integer In Running.Where(Function(r) r.Value <= Clock).Select(Function(r) r.Key).ToList()
            Running.Remove(st)
        Next
        Select Case cmd
            Case &H1
                ClockOffset = New DateTime(data(5) + 256 * data(6), data(3), data(4), data(0), data(1), data(2)) - DateTime.Now
                Array.Copy(data, 7, Globals, 7, 12)
            Case &H2
                Dim t As DateTime = Clock
                Return {cmd, CByte(Firmware Mod 256), CByte(Firmware \ 256), 0, CByte(Stations Mod 256), CByte(Stations \ 256),
                    CByte(t.Hour), CByte(t.Minute), CByte(t.Second), CByte(t.Month), CByte(t.Day), CByte(t.Year Mod 256), CByte(t.Year \ 256),
                    Globals(7), Globals(8), Globals(9), Globals(10), Globals(11), Globals(12), Globals(13),
                    CByte(If(Suspended, 1, 0) + If(Paused, 2, 0)), CByte(If(DaysOff > 0, 32 + DaysOff, 0)),
                    Globals(14), Globals(15), Globals(16), Globals(17), Globals(18), 1}    ' dial at RUN
            Case &HA
                ' firmware low byte first, engineering revision, one master module (type 0, slot 0)
                Return {cmd, CByte(Firmware Mod 256), CByte(Firmware \ 256), 0, 0, CByte(Firmware Mod 256), CByte(Firmware \ 256), 0}
            Case &H9A
                ' communication module: firmware high byte first, revision, model 6 (LAN), hardware 1.00.000
                Return {cmd, CByte(Firmware \ 256), CByte(Firmware Mod 256), 0, 6, 1, 0, 0}
            Case &H13
                ' data(0) is the count; 27-byte records from 1, each led by its zero-based number
                For i As Integer = 0 To data(0) - 1
                    Dim rec As Byte() = data.Skip(1 + 27 * i).Take(27).ToArray()
                    StationRecords(rec(0) + 256 * rec(1)) = rec
                Next
            Case &H33
                ' up to 7 stations from the zero-based one asked for, 27 bytes each after the count
                Dim first As Integer = data(0) + 256 * data(1)
                Dim n As Integer = Math.Max(0, Math.Min(7, Stations - first))
                Dim reply As New List(Of Byte) From {cmd, CByte(n)}
                For st As Integer = first To first + n - 1
                    reply.AddRange(StationRecord(st))
                Next
                Return reply.ToArray()
            Case &H17
                StartTimeOptions = data.Take(3).ToArray()
            Case &H37
                Return New Byte() {cmd}.Concat(StartTimeOptions).ToArray()
            Case &H2A
                CustomManuals(data(0)) = data
            Case &H4A
                ' program, name, cycle/soak flag, then 50 events of station and run time
                Dim cm As Byte() = Nothing
                If Not CustomManuals.TryGetValue(data(0), cm) Then cm = New Byte(14) {}
                Dim reply As New List(Of Byte) From {cmd}
                reply.AddRange(cm.Take(14))
                For i As Integer = 0 To 49
                    reply.AddRange(If(i < cm(14), cm.Skip(15 + 4 * i).Take(4), New Byte() {&HFF, 0, 0, 0}))
                Next
                Return reply.ToArray()
            Case &H23
                Globals(14) = data(0)
                Globals(15) = data(1)
            Case &H52
                DaysOff = data(0) And 31
            Case &H54
                DaysOff = 0
            Case &H5A
                Paused = True
            Case &H5B
                Paused = False
            Case &H53
                Suspended = True
            Case &H55
                Suspended = False
            Case &H56
                ' program start from its zero-based starting station (512 up: a station group)
                Dim st As Integer = data(1) + 256 * data(2)
                If st < 512 Then Running(st + 1) = DateTime.MaxValue
            Case &H5C
                ' zero-based station and run time in seconds
                Running(data(0) + 256 * data(1) + 1) = Clock.AddSeconds(data(2) + 256 * data(3))
            Case &H51
                Running.Clear()
            Case &H72
                Dim t As Integer = CInt(Clock.TimeOfDay.TotalSeconds)
                Dim reply(30) As Byte
                reply(0) = cmd
                reply(1) = CByte(t And &HFF) : reply(2) = CByte((t >> 8) And &HFF) : reply(3) = CByte(t >> 16)
                ModeAlarms().CopyTo(reply, 4)
                reply(16) = CByte(Stations Mod 256) : reply(17) = CByte(Stations \ 256)
                For Each st As Integer In Running.Keys
                    If st <= Stations Then reply(18 + (st - 1) \ 8) = reply(18 + (st - 1) \ 8) Or CByte(1 << ((st - 1) Mod 8))
                Next
                Return reply
            Case &H73
                Return New Byte() {cmd}.Concat(ModeAlarms()).ToArray()
            Case &H74
                ' the log type asked for, then no records
                Return {cmd, data(0), 0}
            Case &H7A
                ' category and record offset asked for, then the controller's own totals (one
                ' zeroed 28-byte record) for the field controller category, no records for the others
                If data(0) = 0 Then Return New Byte() {cmd, data(0), data(1), data(2), 1}.Concat(New Byte(27) {}).ToArray()
                Return {cmd, data(0), data(1), data(2), 0}
            Case &H7B
                ' the day asked for (4 bytes) and a point offset (low byte first), then the day's
                ' flow detail from there, sixty points a page, one a minute and no flow
                Dim n As Integer = Math.Max(0, Math.Min(60, 1440 - (data(4) + 256 * data(5))))
                Return New Byte() {cmd, 0, 0, 0, 0, 0, 0, CByte(n)}.Concat(New Byte(2 * n - 1) {}).ToArray()
            Case &HA1
                ' revision, 24-hour ET, minutes since the last reading, then weather and the rain
                Return {cmd, 1, ETPerDay, 0, 0, 0, 0, 0, 0, CByte(RainHeld Mod 256), CByte(RainHeld \ 256), 0, 0, 0}
            Case &HA2
                Dim et As Integer = ETHeld + CInt(Math.Floor((DateTime.Now - ETFrom).TotalHours * ETPerDay / 24))
                If data(0) = 1 Then
                    ETHeld = 0 : RainHeld = 0 : ETFrom = DateTime.Now
                Else
                    Return {cmd, CByte(et Mod 256), CByte(et \ 256), CByte(RainHeld Mod 256), CByte(RainHeld \ 256), 0}
                End If
            Case &HA3
                ' the day, month, year and hour asked for, then the 24 hours up to that hour (9 bytes
                ' each: ET, solar, temperature, humidity, rain, wind), ET in the hours gone by
                Dim last As DateTime = New DateTime(data(2) + 256 * data(3), data(1), data(0)).AddHours(data(4))
                Dim reply As New List(Of Byte)(New Byte() {cmd}.Concat(data.Take(6)))
                reply.Add(24)
                For h As Integer = 23 To 0 Step -1
                    reply.AddRange({CByte(If(last.AddHours(-h) < DateTime.Now, ETPerDay \ 24, 0)), 0, 0, 0, 0, 0, 0, 0, 0})
                Next
                Return reply.ToArray()
            Case &HA4
                ETUsage = data.Take(2).ToArray()
            Case &HA5
                Return New Byte() {cmd}.Concat(ETUsage).ToArray()
            Case &HF1
                ' C3 3C, then 02: the ET and rain accumulation to hold (low byte first)
                If data(2) = 2 Then
                    ETHeld = data(3) + 256 * data(4) : RainHeld = data(5) + 256 * data(6) : ETFrom = DateTime.Now
                End If
        End Select
        If Reads.Contains(cmd) Then Return New Byte(200) {}.Select(Function(b, i) If(i = 0, cmd, b)).ToArray()
        Return New Byte() {cmd}.Concat(data).ToArray()
    End Function

    ' the flags of structModeAlarms, one bit each in its field order: controller pause (19),
    ' controller suspend (20), controller irrigating (23), rain shutdown (32)
    Private Function ModeAlarms() As Byte()
        Dim bits As New List(Of Integer)
        If Paused Then bits.Add(19)
        If Suspended Then bits.Add(20)
        If Running.Count > 0 Then bits.Add(23)
        If DaysOff > 0 Then bits.Add(32)
        Dim flags(4) As Byte
        For Each b As Integer In bits
            flags(b \ 8) = flags(b \ 8) Or CByte(1 << (b Mod 8))
        Next
        Return flags
    End Function

    ' a station as set by 13, else unnamed, no pumps and flow not learned (FFFF)
    Private Function StationRecord(ByVal st As Integer) As Byte()
        Dim rec As Byte() = Nothing
        If StationRecords.TryGetValue(st, rec) Then Return rec
        rec = New Byte(26) {}
        rec(0) = CByte(st Mod 256) : rec(1) = CByte(st \ 256)
        For i As Integer = 2 To 13
            rec(i) = 32
        Next
        rec(19) = &HFF : rec(20) = &HFF
        Return rec
    End Function
End Class
