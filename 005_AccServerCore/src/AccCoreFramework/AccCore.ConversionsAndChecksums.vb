' Frames, validates and decodes messages arriving on the TCP client, and supplies general byte,
' string and checksum conversion helpers. ParseReceivedMessage runs on each TCPClient.Message
' event. Under ReceiveBufferLock it finds the two start bytes, waits until the declared length has
' arrived, checks the additive checksum from CalcChecksum, and raises heartbeat, station-report,
' error or generic events. The shared ReceiveBuffer is kept at 4001 bytes between events, trimmed
' to ReceiveCount while a parse runs, and reset by ResetComState, ClearComBuffers or
' ClearComBuffersforSuspect; the last of these also restarts the receive timer. ChecksumCalc feeds
' a table-driven 16-bit CRC built on the shift and byte helpers at the end.
Imports System.Text
Imports System.Threading
Imports L337Toolkit
Imports System.IO.IsolatedStorage
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Timers

Namespace AccCoreFramework
Partial Public Class AccCore

#Region " Public Methods "

#Region " Internal Functions for Converting Numbers to Arrays of Bytes "

#End Region

#Region " Byte Conversion Functions (Public) "
#End Region

#Region " Byte Conversion Functions (Private) "
    'Parses a message from the receive buffer and raises the matching events
    Private Function ParseReceivedMessage() As Boolean Handles TCPClient.Message
        Dim CRCHi As Integer = 0
        Dim CRCLo As Integer = 0
        Try
            Dim Checksum As Byte
            Dim MsgLen As Integer
            Dim FCB As Integer
            Dim i As Integer
            Dim StartIdx As Integer
            Dim HeartbeatAddress As Integer
            Dim Stations As structActiveStations
            Dim StationsAddress As Integer

            ' Returns True only when a complete frame passed validation or carried no data; False
            ' covers incomplete data, cancellation, foreign senders, bad checksums, device error
            ' responses and exceptions. VSXStart and VSXLen stay -1 unless a start pair and a
            ' readable length byte are found.
            StartIdx = -1
            VSXStart = -1
            VSXLen = -1
            SyncLock ReceiveBufferLock
                ' Trims the 4001-byte working buffer to the bytes actually received, so the Length
                ' checks below measure real data. The incomplete-frame returns grow it back to
                ' 4001 bytes with Preserve so later bytes can be appended. With ReceiveCount 0 the
                ' array becomes empty and no start pair is found.
                ReDim Preserve ReceiveBuffer(ReceiveCount - 1)
                ParseState = enumParseMSGState.Idle
                ' Looks for the first MsgStartByte1 immediately followed by MsgStartByte2;
                ' StartIdx points at the byte after the pair, so a pair at indexes 0 and 1 gives
                ' StartIdx 2.
                For i = 0 To ReceiveCount - 3
                    If ReceiveBuffer(i) = MsgStartByte1 Then
                        ParseState = enumParseMSGState.HEX3C
                        If ReceiveBuffer.GetUpperBound(0) >= i + 1 AndAlso ReceiveBuffer(i + 1) = MsgStartByte2 Then
                            StartIdx = i + 2
                            Exit For
                        End If
                    End If
                Next
                ' Processes pending window messages before CommCancelled is checked, so a cancel
                ' that arrives during parsing ends the parse before any event is raised.
                Application.DoEvents()
                If CommCancelled Then
                    Return False
                End If
                ' No start pair yet: the bytes are kept, the 4001-byte capacity is restored and
                ' the parser waits for more data.
                If StartIdx = -1 Then
                    ReceiveCount = ReceiveBuffer.Length
                    ReDim Preserve ReceiveBuffer(4000)
                    Return False
                End If
                ' The length byte sits at StartIdx + 4 and at least one byte must follow it; with
                ' StartIdx 2 the buffer needs 8 bytes.
                If Not (StartIdx + 4 + 1 < ReceiveBuffer.Length) Then
                    ReceiveCount = ReceiveBuffer.Length
                    ReDim Preserve ReceiveBuffer(4000)
                    Return False
                End If
                If StartIdx <> -1 Then
                    VSXStart = StartIdx
                    ' The frame-control byte is read at StartIdx + 1 and the length byte at
                    ' StartIdx + 4; VSXStart and VSXLen publish the frame start and its declared
                    ' length.
                    FCB = ReceiveBuffer(1 + StartIdx)
                    MsgLen = ReceiveBuffer(4 + StartIdx)
                    VSXLen = MsgLen
                    ' A frame occupies StartIdx + MsgLen + 6 bytes, so StartIdx 2 with MsgLen 3
                    ' needs 11 bytes; anything shorter is treated as still arriving.
                    If MsgLen + 7 + StartIdx - 1 > ReceiveBuffer.Length Then
                        ReceiveCount = ReceiveBuffer.Length
                        ReDim Preserve ReceiveBuffer(4000)
                        ReceiveMessageFlag = False
                        Return False
                    End If
                    Application.DoEvents()
                    If CommCancelled Then
                        Return False
                    End If
                    If MsgLen > 0 And FCB > 0 AndAlso ReceiveCount < StartIdx + 5 + MsgLen + 2 - 1 Then
                        Return False
                    End If
                    ' The raw copy, including any bytes before the start pair, is what
                    ' MessageReceived handlers receive. After StripBeginningBytes, the indexes
                    ' used below (1, 2, 3, 5, 9) are read from the stripped buffer.
                    ORIGreceiveBuffer = CType(ReceiveBuffer.Clone(), Byte())
                    StripBeginningBytes(ReceiveBuffer, StartIdx)
                    ' Bit 0 of FCB marks a data-bearing frame, and its upper nibble must be 192 or
                    ' 224 to be handled. The values 208 and 160, and any other nibble, are
                    ' reported as foreign traffic, passed on with the Boolean set to True, and the
                    ' buffers are cleared. For example, FCB 193 is processed, while 209 masks to
                    ' 208 and is reported as a ping test.
                    If (FCB And 1) <> 0 Then
                        If Not ((FCB And 240) = 192) And Not ((FCB And 240) = 224) Then
                            If (FCB And 240) = 208 Then
                                RaiseEvent Message("Incoming message sent from PING TEST.")
                            ElseIf (FCB And 240) = 160 Then
                                RaiseEvent Message("Incoming message sent from CENTRAL.")
                            Else
                                RaiseEvent Message("Incoming message sent from UNRECOGNIZED SOURCE (i.e., unknown FCB).")
                            End If
                            RaiseEvent MessageReceived(ORIGreceiveBuffer, True)
                            ClearComBuffersforSuspect()
                            Return False
                        End If
                        ' Copies MsgLen + 6 bytes from the stripped buffer; CalcChecksum skips the
                        ' last of them, which is the transmitted checksum. With MsgLen 3 this is 9
                        ' bytes, and the checksum sits at index 8.
                        Dim MsgBytes(MsgLen + 5) As Byte
                        Array.Copy(ReceiveBuffer, MsgBytes, MsgBytes.Length)
                        Checksum = CalcChecksum(MsgBytes, True)
                        If Checksum = MsgBytes(MsgBytes.Length - 1) Then
                            RaiseEvent Message("Response received w/ good checksum")
                        Else
                            RaiseEvent Message("ERR: Response Received with Incorrect checksum")
                            ' A checksum mismatch records InvalidCRC, raises StopContinuous and
                            ' restarts the receive timer through ClearComBuffersforSuspect; no
                            ' MessageReceived event is raised for the frame.
                            SetCommError(CommErrors.InvalidCRC)
                            RaiseEvent StopContinuous()
                            ClearComBuffersforSuspect()
                            Return False
                        End If
                        If CRCHi = 0 And CRCLo = 0 Then
                            RaiseEvent Message("Response received w/ good CRC")
                        Else
                            RaiseEvent Message("Possible Error: Response Received with Incorrect CRC values")
                            SetCommError(CommErrors.InvalidCRC)
                            RaiseEvent MessageReceived(ORIGreceiveBuffer, False)
                            RaiseEvent StopContinuous()
                            Return False
                        End If
                        ' Byte 5 of the stripped buffer is the command; 255 marks a device error,
                        ' whose code CommErrorReceived reads from byte 9.
                        If ReceiveBuffer(5) = 255 Then
                            CommErrorReceived()
                            RaiseEvent Message("Command Response Error:  " & LastCommError.ToString())
                            RaiseEvent MessageReceived(ORIGreceiveBuffer, False)
                            Return False
                        End If
                        If ReceiveBuffer(5) = 5 Then
                            RaiseEvent Message("HEARTBEAT received")
                            ' The heartbeat address is bytes 1 and 2, low byte first. FCB 193
                            ' exactly reports False, while any other accepted data-bearing FCB,
                            ' such as 225, reports True.
                            HeartbeatAddress = TwoBytesToInt(ReceiveBuffer, 1)
                            If FCB = 193 Then
                                RaiseEvent HeartbeatReceived(HeartbeatAddress, False)
                            Else
                                RaiseEvent HeartbeatReceived(HeartbeatAddress, True)
                            End If
                        End If
                        If ReceiveBuffer(5) = 114 Then
                            Stations = New structActiveStations()
                            DecodeActiveStations(ReceiveBuffer, Stations)
                            ' Unlike the heartbeat, the station address is bytes 2 and 3 high byte
                            ' first, passed through doBCD2Dec; bytes 18 and 52 form 4660 before
                            ' that call.
                            StationsAddress = doBCD2Dec(ReceiveBuffer(2) * 256 + ReceiveBuffer(3))
                            If FCB = 193 Then
                                RaiseEvent ReportStations(Stations, StationsAddress, False)
                            Else
                                RaiseEvent ReportStations(Stations, StationsAddress, True)
                            End If
                        End If
                    Else
                        ' Frames without bit 0 in FCB skip checksum and command handling but are
                        ' still reported as received and return True.
                        RaiseEvent Message("FCB indicates no data contained in message.")
                    End If
                    RaiseEvent MessageReceived(ORIGreceiveBuffer, False)
                    Return True
                End If
                RaiseEvent MessageReceived(ReceiveBuffer, False)
                RaiseEvent Message("Incoming data ... non-ACC info")
                ClearComBuffersforSuspect()
                Return False
            End SyncLock
        Catch ex As Exception
            ' Any exception, including out-of-range reads rethrown by the byte helpers, is
            ' reported and treated as a failed parse.
            UnhandledException.HandleException(ex, True)
            Return False
        End Try
    End Function
    'Parses out all active stations from the message info bytes and stores them in ASTA
    Public Sub DecodeActiveStations(ByRef ibuf() As Byte, ByRef ASTA As structActiveStations)
        ' Field offsets are fixed: a timestamp in three bytes at 8, total flow in three bytes at
        ' 19, pump flags in bits 0 to 3 of byte 22, and the station count in two bytes at 23, all
        ' low byte first. ASTA is filled in place, so an exception part way through leaves the
        ' fields set so far.
        Dim StationcountCTR As Byte = 0
        Dim Stationbit As Byte
        Dim BitVal As Single
        Dim i As Byte

        Try
            ASTA.TimeStamp = ThreeBytesToInt(ibuf, 8)
            ASTA.CurrentTotalFlow = ThreeBytesToInt(ibuf, 19)
            ASTA.Pump1InUse = CBool(ibuf(22) And 1)
            ASTA.Pump2InUse = CBool(ibuf(22) And 2)
            ASTA.Pump3InUse = CBool(ibuf(22) And 4)
            ASTA.Pump4InUse = CBool(ibuf(22) And 8)
            ' CByte throws for a count above 255; the catch then leaves ActiveStations unchanged.
            ASTA.StationCount = CByte(TwoBytesToInt(ibuf, 23))
            ' This starts with 12 slots, indexes 0 to 11, grows as needed, and is filled in
            ' ascending station order.
            ReDim ASTA.ActiveStations(11)

            ' Reads the bitmap in bytes 25 to 37: 13 bytes of 8 bits covering stations 1 to 104.
            ' Bit b of byte 25 + i is station i * 8 + b + 1, and it counts only while that number
            ' is within StationCount. For example, byte 26 holding 5 sets bits 0 and 2, giving
            ' stations 9 and 11.
            For i = 0 To 12 Step 1
                For Stationbit = 0 To 7 Step 1
                    BitVal = 2 ^ Stationbit
                    If i * 8 + Stationbit + 1 <= ASTA.StationCount AndAlso (ibuf(i + 8 + 17) And BitVal) = BitVal Then
                        ' Past the twelve initial slots the array grows by one element per extra
                        ' station. With fewer than twelve active stations, the unused trailing
                        ' slots keep their default value.
                        If StationcountCTR > ASTA.ActiveStations.GetUpperBound(0) Then ReDim Preserve ASTA.ActiveStations(StationcountCTR)
                        ASTA.ActiveStations(StationcountCTR) = (i * 8) + Stationbit + 1
                        StationcountCTR += 1
                    End If
                Next
            Next
        Catch ex As Exception ' For FogBugz Case 1479
            UnhandledException.HandleException(ex, True)
        End Try
    End Sub
    Private Sub ResetComState()
        Try
            ' Returns the receive side to idle: the timer is stopped, the buffer is reallocated at
            ' 4001 zeroed bytes under the lock, and counters and flags are cleared.
            bufferCtr = 0
            CommCancelPending = False
            Application.DoEvents()
            ReceiveTimer.Enabled = False
            ReceiveTimerFiring = False
            SyncLock ReceiveBufferLock
                ReDim ReceiveBuffer(4000)
            End SyncLock
            ReceiveCount = 0
            ReceiveMessageFlag = False
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        Finally
            ' Runs in Finally so the send flag and error code are cleared even if the reset above
            ' throws.
            SendMessageFlag = 0
            ErrCode = 0
        End Try
    End Sub
    Private Sub SetCommError(ByVal commErr As CommErrors)
        Try
            ' Writes the same code to four fields, so readers of any of them see the same latest
            ' error.
            _LastCommError = commErr
            _lastError = commErr : mLastCommError = commErr : CommunicationError = commErr
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Sub
    Private Sub ClearComBuffers()
        Try
            ' Unlike ClearComBuffersforSuspect, this also clears the driver buffers but leaves the
            ' receive timer, send timeout count and cancel state untouched.
            ClearComDriverBuffers()
            bufferCtr = 0
            ReceiveMessageFlag = False
            SyncLock ReceiveBufferLock
                ReDim ReceiveBuffer(4000)
            End SyncLock
            SetCommError(CommErrors.NoError)
            ReceiveCount = 0

        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ClearComBuffersforSuspect()
        Try
            ' Used after foreign or badly checksummed frames: discards all received bytes, clears
            ' the error and the send timeout count, and leaves the receive timer running again.
            bufferCtr = 0
            ReceiveMessageFlag = False
            ' The timer is disabled before the reset and enabled again at the end, so its
            ' countdown starts afresh from the new interval of IDLETIME / 10.
            ReceiveTimer.Enabled = False
            ReceiveTimerFiring = False
            SendTimeoutCtr = 0
            CommCancelPending = False
            SyncLock ReceiveBufferLock
                ReDim ReceiveBuffer(4000)
            End SyncLock
            SetCommError(CommErrors.NoError)
            ReceiveCount = 0
            ReceiveTimer.Interval = IDLETIME / 10 'Started so we can wait for EnqTimeout and still retry
            ReceiveTimer.Enabled = True

        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CommErrorReceived()
        Try
            Dim ErrorCode As CommErrors
            ' The device error code is byte 9 of the stripped buffer, shifted by 200 into its own
            ' range of CommErrors; a device code of 3 becomes 203 in both the comm error and
            ' ErrCode.
            ErrorCode = CType(ReceiveBuffer(9), CommErrors)
            SetCommError(ErrorCode + 200)
            ErrCode = ErrorCode + 200
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Sub

    Private Function ConvertValueToLowerOrUpperByte(ByVal Val As Int32, ByVal isUpperByte As Boolean) As Byte
        Try
            ' Values of 65536 and above return 0 for either byte; otherwise 4660 gives 18 as the
            ' upper byte and 52 as the lower. Negative values are masked rather than rejected.
            If Val >= 65536 Then Return 0
            If isUpperByte = True Then
                Return CType((Val >> 8) And 255, Byte)
            Else
                Return CType(Val And 255, Byte)
            End If
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function
    Public Function ConvertTimetoSAM(ByRef dtTime As DateTime) As Integer
        Try
            Dim iMin As Integer
            Dim iHour As Integer
            Dim iTime As Integer
            ' Computes seconds after midnight from the hour and minute only, so 13:45:30 gives
            ' 49500 and the seconds are dropped.
            iMin = dtTime.Minute * 60
            iHour = dtTime.Hour * 60 * 60
            iTime = iMin + iHour
            Return iTime
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function

    Friend Function ConvertValueToHiLoByte(ByVal Val As Int32) As Byte()
        Dim ByteArr(1) As Byte
        Try
            ' Despite the name, the low byte comes first: 4660 gives {52, 18}. A negative value,
            ' or one of 65536 or more, overflows the Byte conversion, and the catch returns the
            ' array as filled so far.
            ByteArr(0) = CType(Val Mod 256, Byte)
            ByteArr(1) = CType((Val \ 256), Byte)
            Return ByteArr
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
            Return ByteArr
        End Try
    End Function

    Friend Function ConvertValueToHiLoByte(ByVal Val As Int16) As Byte()
        Dim ByteArr() As Byte
        Try
            ' BitConverter returns two bytes in the machine's byte order, which is low byte first
            ' on little-endian hardware.
            ByteArr = BitConverter.GetBytes(Val)
            Return ByteArr
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function

    Friend Function ConvertValueToBytes(ByVal Val As Int32) As Byte()
        Dim ByteArr() As Byte
        Try
            ' Returns four bytes in the machine's byte order.
            ByteArr = BitConverter.GetBytes(Val)
            Return ByteArr
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function
    Public Function ConvertStringToBytes(ByVal Str As String, ByVal MaxLen As Integer) As Byte()  'Converts String to Byte Array MaxLen Long
        Dim i As Integer
        ' For MaxLen of zero or more, the result has exactly MaxLen bytes. Characters are copied
        ' through Asc, text longer than MaxLen is cut off, and the rest is padded with spaces
        ' (32). For example, "AB" with MaxLen 4 gives {65, 66, 32, 32}, and an empty or Nothing
        ' string gives MaxLen spaces.
        Dim ByteArr(MaxLen - 1) As Byte

        Try
            If Len(Str) = 0 Then
                For i = 0 To ByteArr.Length - 1
                    ByteArr(i) = 32
                Next
                Return ByteArr
            End If

            For i = 0 To Str.Length - 1
                ByteArr(i) = Asc(Str.Substring(i, 1))
                If i = MaxLen - 1 Then
                    Return ByteArr
                End If
            Next

            ' After the copy loop, i equals the number of characters copied, so padding starts
            ' there and stops once i reaches MaxLen.
            Do While True
                If i < MaxLen Then ByteArr(i) = 32
                If i >= MaxLen Then Exit Do
                i += 1
            Loop
            Return ByteArr
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
            Return ByteArr
        End Try
    End Function
    Public Function ArrayToString(ByVal bytes() As Byte, Optional ByVal startIn As Integer = 0) As String
        Try
            ' Keeps only bytes 32 to 127, from startIn onward, and drops the rest without a
            ' placeholder. Because s starts as Nothing, a non-empty array with no printable byte
            ' in range returns Nothing rather than an empty string.
            If bytes.Length = 0 Then
                Return String.Empty
            End If
            Dim s As String = Nothing
            For i As Integer = startIn To bytes.Length - 1
                If bytes(i) >= 32 And bytes(i) <= 127 Then
                    s &= Chr(bytes(i))
                End If
            Next
            Return s
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function
    'This function returns all printable ASCII characters starting from Start and continuing for BLen bytes
    Public Function StringFromByteArr(ByRef byteArr() As Byte, ByVal Start As Integer, ByVal BLen As Integer) As String
        Dim i As Integer
        Dim instr As String = ""
        Try
            If byteArr.Length = 0 Then
                Return String.Empty
            End If

            ' Reads the window from Start to Start + BLen - 1, skipping positions past the end of
            ' the array and non-printable bytes; {72, 0, 105} with Start 0 and BLen 5 gives "Hi".
            ' Unlike ArrayToString, the result is an empty string when nothing qualifies.
            For i = Start To Start + BLen - 1
                If i <= byteArr.Length - 1 AndAlso (byteArr(i) >= 32 And byteArr(i) <= 127) Then
                    Try
                        instr = instr & Chr(byteArr(i))
                    Catch ex As Exception
                    End Try
                End If
            Next
            Return instr
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
            Return instr
        End Try
    End Function
#End Region

#Region " Conversion of Hi/Lo Byte Pairs back to Integers "
    Public Function TwoBytesToInt(ByRef buf() As Byte, ByVal Start As Integer) As Integer
        Try
            ' Little-endian, so {52, 18} gives 4660. Exceptions such as an index past the end go
            ' back to the caller instead of the shared handler.
            Return CType((buf(Start) + (buf(Start + 1)) * 256), Integer)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    Public Function ThreeBytesToInt(ByRef buf() As Byte, ByVal Start As Integer) As Integer
        Try
            ' Little-endian over three bytes, so the result is at most 16777215.
            Return CType((buf(Start) + (buf(Start + 1) * 256) + (buf(Start + 2) * 65536)), Integer)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
    Public Function GetRainAccumFrom3Bytes(ByRef buf() As Byte, ByVal Start As Integer) As Integer
        Try
            ' Only two bytes are combined, low byte first; the byte at Start + 2 is not read.
            Return CType((buf(Start) + (buf(Start + 1) * 256)), Integer)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
    Public Function FourBytesToInt(ByRef buf() As Byte, ByVal Start As Integer) As Integer
        Try
            ' The top bit of the fourth byte is masked off, so the result stays between 0 and
            ' 2147483647; {1, 0, 0, 128} gives 1.
            Return CType((buf(Start) + (buf(Start + 1) * 256) + (buf(Start + 2) * 65536) + ((buf(Start + 3) And 127) * 16777216)), Integer)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

#End Region

#Region " ChecksumCalc() "

    Private Sub ChecksumCalc(ByRef ibuf() As Byte, ByRef ByteChksumHi As Integer, ByRef ByteChksumLo As Integer, Optional ByVal bForwardSearch As Boolean = False)

        Dim i As Integer                        'for iterating through ByteArray
        Dim NextByte As Integer = 0             'Position in Byte Array next Byte is at
        Dim MixedIDByte As Integer = 0

        Try
            ' Picks where the CRC starts, then runs Calc16bitChecksum to the end of ibuf and
            ' returns the result through ByteChksumHi and ByteChksumLo. Without IsSuperman, it
            ' starts at the first byte 130, or at the first 132 when bForwardSearch is set; these
            ' match DLE_STANDARD and ETX_SUPERMAN. If no such byte is found, it starts at index 0.
            If IsSuperman = False Then
                For i = 0 To ibuf.Length - 1
                    If bForwardSearch = False Then
                        If ibuf(i) = 130 Then
                            NextByte = i
                            Exit For
                        End If
                    ElseIf ibuf(i) = 132 Then
                        NextByte = i
                        Exit For
                    End If
                Next
                Calc16bitChecksum(ibuf, NextByte, ByteChksumHi, ByteChksumLo, -1)
                Return
            End If

            ' VSXmixedID values 80 to 86 map to marker bytes 48 higher, 128 to 134. Any other ID
            ' leaves the marker at 0, so the first zero byte, or index 0 if there is none, becomes
            ' the start.
            Select Case VSXmixedID
                Case 80
                    MixedIDByte = 128
                Case 81
                    MixedIDByte = 129
                Case 82
                    MixedIDByte = 130
                Case 83
                    MixedIDByte = 131
                Case 84
                    MixedIDByte = 132
                Case 85
                    MixedIDByte = 133
                Case 86
                    MixedIDByte = 134
            End Select
            For i = 0 To ibuf.Length - 1
                If ibuf(i) = MixedIDByte Then
                    NextByte = i
                    Exit For
                End If
            Next
            Calc16bitChecksum(ibuf, NextByte, ByteChksumHi, ByteChksumLo, -1)

        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Sub

    Private Function Calc16bitChecksum(ByVal ibuf() As Byte, ByVal bytestart As Integer, ByRef ByteChksumHi As Integer, ByRef ByteChksumLo As Integer, Optional ByVal MsgLen As Integer = -1) As Boolean
        Dim CRC As Integer
        Dim i As Integer
        Dim Shifted As Integer
        Dim TableIndex As Integer
        Try
            ' Table-driven 16-bit CRC starting from 0: each byte is XORed with the CRC's high byte
            ' to pick one of 256 ChecksumTable entries, which is XORed into the CRC shifted left
            ' by eight bits. With MsgLen given, the range ends at index 6 + MsgLen, and a buffer
            ' too short for it returns False with the ByRef outputs unchanged; with -1 the range
            ' runs to the end of ibuf.
            CRC = 0
            If MsgLen <> -1 Then
                For i = bytestart To 6 + MsgLen
                    If i > ibuf.Length - 1 Then
                        Return False
                    End If
                    Shifted = CRCShiftRight(CRC)
                    TableIndex = Shifted Xor ibuf(i)
                    Shifted = CRCShiftLeft(CRC)
                    CRC = Shifted Xor ChecksumTable(TableIndex)
                Next
                ByteChksumHi = CRCHighByte(CRC)
                ByteChksumLo = CRCLowByte(CRC)
            Else
                For i = bytestart To ibuf.Length - 1
                    If i > ibuf.Length - 1 Then
                        Return False
                    End If
                    Shifted = CRCShiftRight(CRC)
                    TableIndex = Shifted Xor ibuf(i)
                    Shifted = CRCShiftLeft(CRC)
                    CRC = Shifted Xor ChecksumTable(TableIndex)
                Next
                ByteChksumHi = CRCHighByte(CRC)
                ByteChksumLo = CRCLowByte(CRC)
            End If
            Return True

        Catch ex As Exception
            UnhandledException.HandleException(ex, False)
            Return False
        End Try
    End Function

    Private Function CalcChecksum(ByVal ibuf() As Byte, Optional ByVal bSkipLastByte As Boolean = False) As Byte
        Dim LastByte As Integer
        Dim i As Integer
        Dim MixedIDByte As Integer = 0
        Dim Sum As Integer = 0
        Dim StartByte As Integer = 0
        Try
            ' Additive checksum starting at the first marker byte chosen from VSXmixedID as in
            ' ChecksumCalc, or at index 0 if it is absent. It sums to the end, or to the
            ' second-to-last byte when bSkipLastByte is set, modulo 256, and returns the
            ' two's-complement negation. For bytes 130, 5 and 10 the sum is 145 and the result
            ' 111, so sum plus checksum is 256.
            Select Case VSXmixedID
                Case 80
                    MixedIDByte = 128
                Case 81
                    MixedIDByte = 129
                Case 82
                    MixedIDByte = 130
                Case 83
                    MixedIDByte = 131
                Case 84
                    MixedIDByte = 132
                Case 85
                    MixedIDByte = 133
                Case 86
                    MixedIDByte = 134
            End Select
            For i = 0 To ibuf.Length - 1
                If ibuf(i) = MixedIDByte Then
                    StartByte = i
                    Exit For
                End If
            Next
            If bSkipLastByte = False Then
                LastByte = ibuf.Length - 1
            Else
                LastByte = ibuf.Length - 2
            End If
            For i = StartByte To LastByte
                Sum = (Sum + ibuf(i)) And 255
            Next
            Sum = (0 - Sum) And 255
            Return CByte(Sum)
        Catch ex As Exception
            UnhandledException.HandleException(ex, False)
        End Try
    End Function

    Private Function CRCShiftRight(ByVal Val As Integer) As Integer
        Try
            ' Floor division by 256 followed by a mask yields the high byte of a 16-bit value, and
            ' the floor keeps negative CRC values correct: 4660 gives 18 and -256 gives 255.
            Dim Mask As Integer = 255
            Val = CInt(Int(Val / 256))
            Val = Val And Mask
            Return Val
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function

    Private Function CRCShiftLeft(ByVal Val As Integer) As Integer
        Try
            Dim Mask As Integer
            ' Shifts left by eight bits and keeps 16 bits. Results above 32767, other than 32768,
            ' become their negative 16-bit form through ToSigned16. For example, 255 gives 65280,
            ' which becomes -256, while 4736 gives exactly 32768 and is kept.
            Dim Shifted As Integer = CInt(Val * 256.0)
            Mask = 65535
            Shifted = Shifted And Mask
            If Shifted > 32767 Then
                If Shifted = 32768 Then
                    Shifted = 32768
                Else
                    Shifted = ToSigned16(Shifted)
                End If
            End If
            Return Shifted
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function

    Private Function CRCHighByte(ByVal Val As Integer) As Byte
        Try
            ' Uses the same floor-based split as CRCShiftRight, so a negative CRC such as -2
            ' yields 255 here and 254 from CRCLowByte, its 16-bit two's-complement bytes.
            Val = CInt(Int(Val / 256))
            Val = Val And 255
            Return CByte(Val)
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function

    Private Function CRCLowByte(ByVal Val As Integer) As Byte
        Try
            Val = Val And 255
            Return CByte(Val)
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function

    Private Function ToSigned16(ByVal Val As Integer) As Integer
        Try
            ' Keeps the low 15 bits and subtracts 32768, which is the 16-bit two's-complement
            ' reading of inputs from 32769 to 65535; 65280 gives -256.
            If Val = 32768 Then
                Return 0
            End If
            Dim Mask As Integer = 32767
            Dim LowBits As Integer = Val And Mask
            Dim Result As Integer = LowBits - 32768
            Return Result
        Catch ex As Exception
            UnhandledException.HandleException(ex, True)
        End Try
    End Function

#End Region

#End Region


#Region " Class Variable Definitions "

    ''' <summary>
    ''' Working receive buffer, normally 4001 bytes; ParseReceivedMessage trims it to ReceiveCount
    ''' while parsing, and each resize in these methods holds ReceiveBufferLock.
    ''' </summary>
    Private ReceiveBuffer() As Byte
    ''' <summary>
    ''' SyncLock is re-entrant on the same thread, so ClearComBuffersforSuspect can take this lock
    ''' again while ParseReceivedMessage already holds it.
    ''' </summary>
    Private ReadOnly ReceiveBufferLock As New Object()
    Private ORIGreceiveBuffer() As Byte     'Copy of the received data before the leading bytes are stripped
    Private bufferCtr As Integer
    Private UnhandledException As UnexpectedExceptionHandler
    Private _LastCommError As CommErrors    'last comm error detected
    Private CommCancelPending As Boolean
    Private MessageSentFlag As Boolean
    ''' <summary>
    ''' Calc16bitChecksum indexes this with values from 0 to 255, so it needs at least 256 entries.
    ''' </summary>
    Private ChecksumTable() As Integer
    Private MaxQueues As Integer
    ''' <summary>
    ''' The two consecutive bytes that mark the start of a frame.
    ''' </summary>
    Private MsgStartByte1 As Integer
    Private MsgStartByte2 As Integer
    ''' <summary>
    ''' After a suspect frame, the receive timer restarts with a tenth of this value as its
    ''' interval.
    ''' </summary>
    Private IDLETIME As Integer
    Private VSXStart As Integer
    Private VSXLen As Integer
    Private SendMessageFlag As Integer
    Private ReceiveTimerFiring As Boolean
    Private ReceiveMessageFlag As Boolean
    Private SendTimeoutCtr As Integer
    ''' <summary>
    ''' Holds the last device error code plus 200; ResetComState clears it.
    ''' </summary>
    Private ErrCode As Integer

#End Region


#Region " Class Constants "
    Private Const MSG_OVERHEAD As Integer = 7
    Private Const STX_STANDARD As Integer = 114
    Private Const ENQ_VSX As Integer = 255
    Private Const DLE_SUPERMAN As Integer = 128
    Private Const DLE_STANDARD As Integer = 130
    Private Const ETX_SUPERMAN As Integer = 132
#End Region
End Class
End Namespace
