' Packs controller settings (contact text, program headers, station runtimes, system events and
' program names) into byte buffers and sends each one to the controller at CAddress through
' ACore.SendMessage. Each method returns whether its send succeeded and hands the status back
' through the optional ByRef AccStatus. Every method that sends asks blnIsSpecificStation whether
' to request an acknowledgement, and passes a length one greater than its payload. Runtime and
' event lists go out in blocks of at most 40 entries, either built inline or prepared by
' GetNextChunk. Each block carries its zero-based index, a 128 flag on the last block, its entry
' count and a program or day byte. SetFCPProgram sends a header first and then calls
' SetFCPRuntimes, while GetVersion works the other way, decoding a response into version and
' module fields.
Partial Public Class ACCCommServer
    Inherits CommServerBase

#Region "Internal constants/vars that can affect operation of the server"

    ' Events

    ' Various Constants

    Friend eh As L337Toolkit.UnexpectedExceptionHandler

#End Region

#Region "Easy Retrieve Stuff"

    ' Subs to request information quickly
    Public Function EasyRetrieve(ByVal CAddress As Short, ByVal ERfunction As Byte, ByVal ERBuNum As Byte, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ' Format two byte array
        Dim ERbuffer(1) As Byte
        ' The two-byte payload is ERfunction followed by ERBuNum; the length 3 passed to
        ' SendMessage is one more than this payload.
        ERbuffer(0) = ERfunction
        ERbuffer(1) = ERBuNum
        Dim RequestAck As Boolean

        RequestAck = blnIsSpecificStation(CAddress)

        ' Nothing is passed as the response buffer, so only success or failure comes back, with
        ' the detailed status left in AccStatus.
        If ACore.SendMessage(ACCCommServer.eACCcommands.EASY_RETRIEVE_0BH, CAddress, RequestAck, 3, ERbuffer, Nothing, AccStatus) Then

            Return True

        Else

            Return False

        End If

    End Function

#End Region

#Region "Various stuff"

    Public Function ProgrammableDaysOff(ByVal CAddress As Short, ByVal Days As Byte, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ' Format one byte array
        Dim POFFbuffer(0) As Byte
        ' One-byte payload; the length 2 given to SendMessage counts it plus one.
        POFFbuffer(0) = Days
        Dim RequestAck As Boolean

        RequestAck = blnIsSpecificStation(CAddress)

        If ACore.SendMessage(ACCCommServer.eACCcommands.PROG_OFF_52H, CAddress, RequestAck, 2, POFFbuffer, Nothing, AccStatus) Then

            Return True

        Else

            Return False

        End If

    End Function

    Public Function SetContactInformation(ByVal CAddress As Short, ByVal CInfo As AccCoreFramework.structContactInformation, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Try

            Dim ContactInfoString As String
            ' Each of the four lines is padded with spaces and cut to exactly 20 characters, so
            ' the string is always 80 characters: a Line1 of "Office" becomes "Office" plus 14
            ' spaces, and a 25-character line loses its last 5.
            ContactInfoString = Left(CInfo.Line1 & Space(20), 20) + Left(CInfo.Line2 & Space(20), 20) + Left(CInfo.Line3 & Space(20), 20) + Left(CInfo.Line4 & Space(20), 20)

            Dim ContactInfo() As Byte
            ' The 80 requested here matches the fixed text width, so the length sent is 81.
            ContactInfo = ACore.ConvertStringToBytes(ContactInfoString, 80)

            Dim RequestAck As Boolean
            RequestAck = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.SET_CONTACT_INFO_11H, CAddress, RequestAck, ContactInfo.Length + 1, ContactInfo, Nothing, AccStatus) Then

                ' Success

                Return True

            Else

                Return False

            End If

        Catch ex As Exception
            ' Errors are routed to eh, which must already be set. This Catch has no Return, so the
            ' function then yields False by default.
            eh.HandleException(ex, True)

        End Try

    End Function

#End Region

#Region "Firmware Version Requester"

    Public Function GetVersion(ByVal CAddress As Short, ByRef VersionNo As AccCoreFramework.structVersion, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ' Only a placeholder. The reads below go up to offset 10 and beyond, so they rely on the
        ' response returned through temp being longer than these three bytes.
        Dim temp(2) As Byte
        Dim RequestAck As Boolean

        ' Send command
        RequestAck = blnIsSpecificStation(CAddress)
        If ACore.SendMessage(ACCCommServer.eACCcommands.GET_VERSION_0AH, CAddress, RequestAck, 1, Nothing, temp, AccStatus) Then

            ' Response layout as read here: a two-byte firmware version at offset 8, the
            ' engineering revision at 10, then 4-byte module records from offset 11.
            VersionNo.FirmwareVersion = ACore.TwoBytesToInt(temp, 8)
            VersionNo.EngineeringRevision = temp(10)

            Dim ModuleCount, i As Integer

            ' Below 14 bytes no module records are decoded, and ModuleInfo is left as the caller
            ' passed it in.
            If temp.Length >= 14 Then
                ' Integer division drops a partial trailing record: 21 bytes give (21 - 13) \ 4 =
                ' 2 modules, at offsets 11 and 15. Responses of 14 to 16 bytes give 0, and ReDim
                ' to -1 leaves an empty array.
                ModuleCount = (temp.Length - 13) \ 4
                ReDim VersionNo.ModuleInfo(ModuleCount - 1)
                For i = 0 To VersionNo.ModuleInfo.Length - 1
                    ' The record's first byte holds the module type in its high nibble and the
                    ' slot in its low nibble, so &H32 gives type 3, slot 2. A two-byte module
                    ' version and an engineering revision byte follow.
                    VersionNo.ModuleInfo(i).ModType = CType(temp(11 + i * 4) \ 16, AccCoreFramework.enumModuleTypes)
                    VersionNo.ModuleInfo(i).SlotNumber = CByte(temp(11 + i * 4) And &HF)
                    VersionNo.ModuleInfo(i).ModVersion = TwoBytesToInt(temp, 11 + i * 4 + 1)
                    VersionNo.ModuleInfo(i).ModEngRev = temp(11 + i * 4 + 3)
                Next
            End If

            Return True

        Else

            Return False

        End If

    End Function

#End Region

#Region "File Transfers"

#Region "Programs and Runtimes"

    Public Function SetFCPProgram(ByVal CAddress As Short, ByVal FCP As AccCoreFramework.structFCPProgram, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Try

            ' Initialize
            Dim Errors As Byte
            Dim buf() As Byte

            ' Initialize buffer, put in program number and mode
            ReDim buf(34)
            ' The wire program number is zero-based, so program 1 is sent as 0; ProgramNo must be
            ' at least 1 to fit in the byte.
            buf(0) = FCP.ProgramNo - 1
            buf(1) = FCP.Mode

            Dim j As Integer
            ' Ten start times fill bytes 2 to 21, two bytes each; a start flagged off is sent as
            ' SET_OFF instead of its time.
            For j = 0 To 9
                If FCP.ProgramStarts(j).StartIsOff Then
                    ACore.ConvertValueToHiLoByte(SET_OFF).CopyTo(buf, j * 2 + 2)
                Else
                    ACore.ConvertValueToHiLoByte(FCP.ProgramStarts(j).StartTime).CopyTo(buf, j * 2 + 2)
                End If
            Next

            ' This is a tricky one, time for some bit maths!
            buf(22) = FCP.SchedType

            ' OK, first determine which days are on
            Dim DayField As Integer
            ' Days map to bits 0 to 6, from Monday = 1 through Sunday = 64; Monday, Wednesday and
            ' Friday give 1 + 4 + 16 = 21.
            DayField += IIf(FCP.Monday, 1, 0)
            DayField += IIf(FCP.Tuesday, 2, 0)
            DayField += IIf(FCP.Wednesday, 4, 0)
            DayField += IIf(FCP.Thursday, 8, 0)
            DayField += IIf(FCP.Friday, 16, 0)
            DayField += IIf(FCP.Saturday, 32, 0)
            DayField += IIf(FCP.Sunday, 64, 0)

            ' Next check the odd/even calculation
            If FCP.OddEven = AccCoreFramework.enumOddEvenType.None Then
                DayField += 128
                DayField += UNUSED_STATION
            Else
                DayField += IIf(FCP.OddEven = AccCoreFramework.enumOddEvenType.OddDays, 128, 0)
                DayField += IIf(FCP.OddEven = AccCoreFramework.enumOddEvenType.EvenDays, UNUSED_STATION, 0)
            End If

            ' The combined day field fills bytes 23 and 24, after the schedule type at 22 and
            ' before the interval bytes at 25 and 26.
            ACore.ConvertValueToHiLoByte(DayField).CopyTo(buf, 23)
            buf(25) = FCP.IntervalLength
            buf(26) = FCP.IntervalNextWater

            ' Seasonal adjust priority: the global marker wins over the SolarSync marker, and
            ' FCP.SeasonAdjust is sent only when neither applies.
            If FCP.UseGlobalSeasonalAdjust Then
                ACore.ConvertValueToHiLoByte(GLOBAL_SEASONAL_ADJUST).CopyTo(buf, 27)
            ElseIf FCP.SeasonAdjustType = AccCoreFramework.enumSeasonAdjustType.SolarSyncSeasonAdjust Then
                ACore.ConvertValueToHiLoByte(SOLARSYNC_SEASONAL_ADJUST).CopyTo(buf, 27)
            Else
                ACore.ConvertValueToHiLoByte(FCP.SeasonAdjust).CopyTo(buf, 27)
            End If

            ' The no-water window start and end occupy bytes 29-30 and 31-32, each sent as SET_OFF
            ' when flagged off; the advance delay fills the last two bytes, 33-34.
            If FCP.NoWaterWindowStartIsOff Then
                ACore.ConvertValueToHiLoByte(SET_OFF).CopyTo(buf, 29)
            Else
                ACore.ConvertValueToHiLoByte(FCP.NoWaterWindowStart).CopyTo(buf, 29)
            End If

            If FCP.NoWaterWindowEndIsOff Then
                ACore.ConvertValueToHiLoByte(SET_OFF).CopyTo(buf, 31)
            Else
                ACore.ConvertValueToHiLoByte(FCP.NoWaterWindowEnd).CopyTo(buf, 31)
            End If

            ACore.ConvertValueToHiLoByte(FCP.StationAdvanceDelay).CopyTo(buf, 33)


            Dim RequestAck As Boolean
            RequestAck = blnIsSpecificStation(CAddress)

            ' The 35-byte header goes out first; its runtimes follow in separate messages below.
            If ACore.SendMessage(ACCCommServer.eACCcommands.SET_PROG_HDR_1EH, CAddress, RequestAck, buf.Length + 1, buf, Nothing, AccStatus) Then

                ' Success

                RaiseEvent Message("Program header downloaded")

            Else

                RaiseEvent Message("Program header download failed")

                ' Failure
                Errors += 1
                ' A failed header returns early only when TimeOutCounter is at least 1. Otherwise
                ' the runtimes are still attempted, and the header failure still makes the overall
                ' result False.
                If Me.TimeOutCounter >= 1 Then
                    Return False
                End If

            End If

            Dim res As Boolean
            ' AccStatus is not passed on, so the caller's AccStatus reflects the header send only.
            res = SetFCPRuntimes(CAddress, FCP.ProgramNo, FCP.ProgramRuntimes)
            If Not res Then

                Errors += 1

                RaiseEvent Message("Runtimes download failed")

            Else

                RaiseEvent Message("Runtimes downloaded")

            End If

            ' True only if neither the header nor the runtimes failed.
            If Errors = 0 Then
                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sends runtimes in blocks of 40 through GetNextChunk. An empty array sends nothing and counts
    ''' as success.
    ''' </summary>
    Private Function SetFCPRuntimes(ByVal CAddress As Short, ByVal ProgramNo As Byte, ByVal Runtimes() As AccCoreFramework.structFCPRuntime, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        ' Created 9/26/2005 to handle file transfers for FCP

        Try

            Dim StationsSent As Integer
            Dim buf() As Byte
            Dim j As Integer ' iterator for number of stations being processed
            Dim k As Integer ' iterator for number of stations being processed + number already processed
            Dim RequestAck As Boolean

            ' Check to make sure there is something to do
            If Runtimes.Length = 0 Then Return True

            ' Main loop to break transfer into chunks
            Do While GetNextChunk(Runtimes.Length, 40, StationsSent, buf)

                ' GetNextChunk has filled bytes 0 to 2 (block index, last-block flag, entry
                ' count); byte 3 carries the zero-based program number.
                buf(3) = ProgramNo - 1

                For j = 0 To buf(2) - 1
                    ' StationsSent has already been advanced past this block, so subtracting the
                    ' block's count gives its first index. With 95 runtimes the third block holds
                    ' 15 entries and k runs from 80 to 94.
                    k = StationsSent - buf(2) + j
                    ' Each 4-byte entry holds a station code and then the runtime. An SSG is sent
                    ' as Number + 511 and a plain station as Number - 1, so SSG 3 becomes 514 and
                    ' station 3 becomes 2.
                    ACore.ConvertValueToHiLoByte(CInt(IIf(Runtimes(k).IsSSG, Runtimes(k).Number + 511, Runtimes(k).Number - 1))).CopyTo(buf, 4 + j * 4)
                    ACore.ConvertValueToHiLoByte(Runtimes(k).Runtime).CopyTo(buf, 6 + j * 4)
                Next

                RequestAck = blnIsSpecificStation(CAddress)
                ' Any failed block ends the transfer at once; blocks already sent stay sent.
                If Not ACore.SendMessage(ACCCommServer.eACCcommands.SET_PROG_STA_RT_1FH, CAddress, RequestAck, buf.Length + 1, buf, Nothing, AccStatus) Then
                    Return False
                End If

            Loop

            Return True

        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False

        End Try

    End Function

    Friend Function GetNextChunk(ByVal TotalCount As Integer, ByVal BlockSize As Integer, ByRef SentCount As Integer, ByRef Buffer() As Byte) As Boolean
        ' Handles chunking data into blocks of entries for downloading

        Try

            ' Returning False here ends the caller's Do While loop once every entry is covered.
            If SentCount = TotalCount Then Return False


            Dim j As Integer
            ' A block is full unless it would run past the end, when it holds the remainder: 95
            ' entries in blocks of 40 give 40, 40, then 95 Mod 40 = 15. This holds only if
            ' SentCount starts at 0 and is changed only by this function, keeping it a multiple of
            ' BlockSize until the last block.
            j = IIf(SentCount + BlockSize > TotalCount, TotalCount Mod BlockSize, BlockSize)
            ' The buffer is four header bytes plus four bytes per entry, so a full block of 40
            ' takes 164 bytes.
            ReDim Buffer(3 + j * 4)

            ' Zero-based block index, taken before SentCount advances: 0, 1 and 2 in the 95-entry
            ' example. Past 255 blocks CByte overflows and the Catch handles it.
            Buffer(0) = CByte(SentCount \ BlockSize)

            SentCount += j

            ' 128 marks the final block, the same flag that SetProgramRuntimes and SetSystemEvents
            ' set by hand.
            Buffer(1) = IIf(SentCount = TotalCount, 128, 0)
            Buffer(2) = j

            Return True


        Catch ex As Exception
            eh.HandleException(ex, True)

        End Try

    End Function

    Public Function SetProgramHeader(ByVal CAddress As Short, ByVal PH As AccCoreFramework.structProgramHeader, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Try

            ' Initialize buffer, put in program number and mode
            Dim buf(34) As Byte
            ' Unlike SetFCPProgram, ProgramNo is sent as given, and start times and windows are
            ' sent as raw values with no off flags. GetIntByte splits each value into two bytes,
            ' the False byte first and the True byte second, in the same 35-byte layout.
            buf(0) = PH.ProgramNo
            buf(1) = PH.Mode

            ' Add start times
            buf(2) = GetIntByte(PH.StartTime1, False)
            buf(3) = GetIntByte(PH.StartTime1, True)
            buf(4) = GetIntByte(PH.StartTime2, False)
            buf(5) = GetIntByte(PH.StartTime2, True)
            buf(6) = GetIntByte(PH.StartTime3, False)
            buf(7) = GetIntByte(PH.StartTime3, True)
            buf(8) = GetIntByte(PH.StartTime4, False)
            buf(9) = GetIntByte(PH.StartTime4, True)
            buf(10) = GetIntByte(PH.StartTime5, False)
            buf(11) = GetIntByte(PH.StartTime5, True)
            buf(12) = GetIntByte(PH.StartTime6, False)
            buf(13) = GetIntByte(PH.StartTime6, True)
            buf(14) = GetIntByte(PH.StartTime7, False)
            buf(15) = GetIntByte(PH.StartTime7, True)
            buf(16) = GetIntByte(PH.StartTime8, False)
            buf(17) = GetIntByte(PH.StartTime8, True)
            buf(18) = GetIntByte(PH.StartTime9, False)
            buf(19) = GetIntByte(PH.StartTime9, True)
            buf(20) = GetIntByte(PH.StartTime10, False)
            buf(21) = GetIntByte(PH.StartTime10, True)

            ' Add schedule parameters
            buf(22) = PH.SchedType
            ' Sched is sent as a single two-byte value in bytes 23 and 24, where SetFCPProgram
            ' builds a day and odd/even bit field instead.
            buf(23) = GetIntByte(PH.Sched, False)
            buf(24) = GetIntByte(PH.Sched, True)
            buf(25) = PH.IntervalLength
            buf(26) = PH.IntervalNextWater

            ' Add seasonal adjust
            If Not PH.UseSolarSyncSeasonalAdjust Then
                ' With UseSolarSyncSeasonalAdjust the SOLARSYNC_SEASONAL_ADJUST marker replaces
                ' SeasonAdjust; this header has no global-adjust option.
                buf(27) = GetIntByte(PH.SeasonAdjust, False)
                buf(28) = GetIntByte(PH.SeasonAdjust, True)
            Else
                buf(27) = GetIntByte(SOLARSYNC_SEASONAL_ADJUST, False)
                buf(28) = GetIntByte(SOLARSYNC_SEASONAL_ADJUST, True)
            End If

            ' No water window and advance delay
            buf(29) = GetIntByte(PH.NoWaterWindowStart, False)
            buf(30) = GetIntByte(PH.NoWaterWindowStart, True)
            buf(31) = GetIntByte(PH.NoWaterWindowEnd, False)
            buf(32) = GetIntByte(PH.NoWaterWindowEnd, True)
            buf(33) = GetIntByte(PH.StationAdvanceDelay, False)
            buf(34) = GetIntByte(PH.StationAdvanceDelay, True)

            ' Send all above data using this call
            Dim RequestAck As Boolean
            RequestAck = blnIsSpecificStation(CAddress)
            ' The send result is returned directly; on an exception the Catch falls through and
            ' False is returned by default.
            Return ACore.SendMessage(ACCCommServer.eACCcommands.SET_PROG_HDR_1EH, CAddress, RequestAck, buf.Length + 1, buf, Nothing, AccStatus)

        Catch ex As Exception
            eh.HandleException(ex, True)

        End Try

    End Function

    Public Function SetProgramRuntimes(ByVal CAddress As Short, ByVal PRT() As AccCoreFramework.structProgramRuntime, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Try

            ' An empty list returns False without sending, whereas SetFCPRuntimes treats an empty
            ' list as success.
            If PRT.Length = 0 Then Return False

            ' First determine what we are sending
            Dim RuntimesLeft As Integer
            Dim LoopCycles As Integer
            ' LoopCycles is the block count rounded up: 95 runtimes leave 15 and need 3 blocks,
            ' while 80 leave 0 and need exactly 2.
            RuntimesLeft = PRT.Length Mod 40
            If RuntimesLeft = 0 Then
                LoopCycles = PRT.Length \ 40
            Else
                LoopCycles = (PRT.Length \ 40) + 1
            End If

            For i As Integer = 1 To LoopCycles

                ' First, create buffer to hold stations
                Dim buf() As Byte
                ' Only the last block carries the 128 flag. It is short when there is a remainder,
                ' and otherwise a full 164-byte block of 40, as with 80 runtimes.
                If i = LoopCycles And RuntimesLeft <> 0 Then
                    ReDim buf(3 + 4 * RuntimesLeft)
                    buf(1) = 128
                    buf(2) = RuntimesLeft
                ElseIf i = LoopCycles Then
                    ReDim buf(163)
                    buf(1) = 128
                    buf(2) = 40
                ElseIf i < LoopCycles Then
                    ReDim buf(163)
                    buf(1) = 0
                    buf(2) = 40
                End If

                ' Next load file info
                buf(0) = i - 1  ' Current offset
                ' The program number is taken from the first entry alone, so every runtime in PRT
                ' is sent under PRT(0)'s program.
                buf(3) = PRT(0).ProgramNo - 1   ' Program number

                ' Add stations to buffer
                For j As Integer = 0 To buf(2) - 1
                    Dim k As Integer
                    ' k indexes across blocks: block i starts at entry 40 * (i - 1), so block 3
                    ' starts at entry 80.
                    k = j + 40 * (i - 1)
                    ' Station or SSG numbers are sent zero-based with no SSG offset, unlike in
                    ' SetFCPRuntimes.
                    buf(4 + j * 4) = GetIntByte(PRT(k).StationOrSSGNumber - 1, False)
                    buf(5 + j * 4) = GetIntByte(PRT(k).StationOrSSGNumber - 1, True)
                    buf(6 + j * 4) = GetIntByte(PRT(k).StationRuntime, False)
                    buf(7 + j * 4) = GetIntByte(PRT(k).StationRuntime, True)
                Next

                ' Send run times
                Dim RequestAck As Boolean
                RequestAck = blnIsSpecificStation(CAddress)
                If Not ACore.SendMessage(ACCCommServer.eACCcommands.SET_PROG_STA_RT_1FH, CAddress, RequestAck, buf.Length + 1, buf, Nothing, AccStatus) Then Return False

            Next
            Return True

        Catch ex As Exception
            eh.HandleException(ex, True)

        End Try

    End Function

#End Region

#Region "Delete One Day Events"

    Public Function DeleteOneDayEvents(ByVal CAddress As Short, ByVal ETDay As Byte, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Try

            ' Initialize buffer, put in event day
            Dim buf(0) As Byte
            ' The whole payload is the single ETDay byte, so the length sent is 2.
            buf(0) = ETDay

            ' Send information using this call
            Dim RequestAck As Boolean
            RequestAck = blnIsSpecificStation(CAddress)
            Return ACore.SendMessage(ACCCommServer.eACCcommands.DEL_DAY_EVENTS_25H, CAddress, RequestAck, buf.Length + 1, buf, Nothing, AccStatus)

        Catch ex As Exception
            eh.HandleException(ex, True)

        End Try

    End Function

#End Region

#Region "System Events"

    Public Function SetSystemEvents(ByVal CAddress As Short, ByVal SSE As AccCoreFramework.structSystemEvents, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Try

            ' First determine what we are sending
            Dim RuntimesLeft As Byte
            Dim LoopCycles As Byte
            ' Uses the same 40-per-block rounding as SetProgramRuntimes, but an empty EventInfo
            ' gives 0 cycles, so the loop is skipped and True is returned without sending
            ' anything.
            RuntimesLeft = SSE.EventInfo.Length Mod 40
            If RuntimesLeft = 0 Then
                LoopCycles = CByte(SSE.EventInfo.Length \ 40)
            Else
                LoopCycles = CByte((SSE.EventInfo.Length \ 40) + 1)
            End If

            For i As Integer = 1 To LoopCycles

                ' First, create buffer to hold stations
                Dim buf() As Byte
                If i = LoopCycles And RuntimesLeft <> 0 Then
                    ' Entries are 6 bytes here, so a full block is 4 + 240 = 244 bytes and a
                    ' remainder of 5 gives 34.
                    ReDim buf(3 + 6 * RuntimesLeft)
                    buf(1) = 128
                    buf(2) = RuntimesLeft
                ElseIf i = LoopCycles Then
                    ReDim buf(243)
                    buf(1) = 128
                    buf(2) = 40
                ElseIf i < LoopCycles Then
                    ReDim buf(243)
                    buf(1) = 0
                    buf(2) = 40
                End If

                ' Next load file info
                buf(0) = i - 1  ' Current offset
                ' Byte 3 carries the event day rather than a program number.
                buf(3) = SSE.Day    ' Day

                ' Add stations to buffer
                For j As Integer = 0 To buf(2) - 1
                    Dim k As Integer
                    k = j + 40 * (i - 1)
                    ' Each entry holds a three-byte start time split low, middle and high by
                    ' GetIntByte, then a one-byte zero-based station number, then a two-byte
                    ' runtime.
                    buf(4 + 6 * j) = GetIntByte(SSE.EventInfo(k).StartTime, eBytePosition.Low)
                    buf(5 + 6 * j) = GetIntByte(SSE.EventInfo(k).StartTime, eBytePosition.Med)
                    buf(6 + 6 * j) = GetIntByte(SSE.EventInfo(k).StartTime, eBytePosition.High)
                    buf(7 + 6 * j) = SSE.EventInfo(k).StationNo - 1
                    buf(8 + 6 * j) = GetIntByte(SSE.EventInfo(k).Runtime, False)
                    buf(9 + 6 * j) = GetIntByte(SSE.EventInfo(k).Runtime, True)
                Next

                ' Send run times
                Dim RequestAck As Boolean
                RequestAck = blnIsSpecificStation(CAddress)
                If Not ACore.SendMessage(ACCCommServer.eACCcommands.SET_SYS_EVENTS_27H, CAddress, RequestAck, buf.Length + 1, buf, Nothing, AccStatus) Then Return False

            Next

            Return True

        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False

        End Try

    End Function

#End Region

#Region "Program Names"

    Public Function SetProgramNames(ByVal CAddress As Short, ByVal PNames As AccCoreFramework.structProgramNames, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Try

            ' Predefine variables
            Dim i As Integer
            Dim SendBuf() As Byte
            Dim j As Integer = 12
            Dim m As Integer
            ' SendBuf starts with one byte for the program count and grows by 13 bytes per
            ' program.
            ReDim SendBuf(0)

            ' First element of data contains number of programs being sent
            SendBuf(0) = PNames.Count

            ' The loop runs to PNames.Count, so ProgNames must hold at least that many entries,
            ' and Count must fit in the byte written to SendBuf(0).
            For i = 0 To PNames.Count - 1

                ' Allocate memory for new entry
                If SendBuf Is Nothing Then
                    ReDim SendBuf(12)
                Else
                    ' ReDim Preserve keeps earlier entries while adding 13 bytes, so 3 programs
                    ' give 1 + 3 * 13 = 40 bytes.
                    ReDim Preserve SendBuf(SendBuf.Length - 1 + 13)
                End If

                ' Fill in buffer space
                m = SendBuf.Length - 13

                ' Now load data for a single entry
                SendBuf(m) = CByte(PNames.ProgNames(i).ProgNo)  ' Fill in program number
                ' m is the start of the new entry, 1 + 13 * i. It holds the program number byte,
                ' then the name from GetHardwareSafeName converted to j = 12 bytes to fill the
                ' rest of the entry.
                ACore.ConvertStringToBytes(GetHardwareSafeName(PNames.ProgNames(i).ProgName, PNames.ProgNames(i).SafeName), j).CopyTo(SendBuf, m + 1) ' Fill in program name

            Next

            ' Send message
            Dim RequestAck As Boolean
            RequestAck = blnIsSpecificStation(CAddress)
            Return ACore.SendMessage(ACCCommServer.eACCcommands.SET_PROG_NAMES_12H, CAddress, RequestAck, SendBuf.Length + 1, SendBuf, Nothing, AccStatus)

        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False

        End Try

    End Function

#End Region

#End Region

End Class
