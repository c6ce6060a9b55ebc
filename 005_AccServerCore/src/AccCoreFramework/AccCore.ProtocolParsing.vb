' Receives framed protocol messages over TCP and serial for AccCore, and builds the fixed headers
' for outgoing TCP frames. Each TCP chunk is appended to TCPbufferBytes, and the whole buffer goes
' to one of two parsers, chosen by IsMixedVSX. Each parser finds the HEADER1/HEADER2 pair, checks
' length, FCB and checksum, and raises events such as HeartbeatReceived or ReportStations. The
' parser's Boolean result and the NeedOneClearOutOfMsg and NeedCompleteClearOutOfMsg flags it sets
' decide whether the handler discards the buffer or keeps it so a later chunk can complete a
' partial frame. Serial data takes a separate path: the port event reads bytes under SerialLock,
' then assembles and handles messages unless a serial command is pending.
Imports System.IO.Ports
Imports System.Threading
Imports System.Windows.Forms

Namespace AccCoreFramework
Partial Public Class AccCore
#Region "Class Properites, Methods and Events"

#Region "Properites"
    Public Shared Sub PrintHexBytes(ByVal bytes As Byte())
        If bytes Is Nothing OrElse bytes.Length = 0 Then Return
        For i As Integer = 0 To bytes.Length - 1

        Next
    End Sub

    ''' <summary>
    ''' Command code that ParseACCProtocolMessage accepts as the expected reply; a command byte
    ''' equal to it ends parsing with True.
    ''' </summary>
    Private PING_MSG As Integer
    ''' <summary>
    ''' Copy of the last frame a parser trimmed and stripped, taken before the FCB, checksum and
    ''' command checks, so it is set even for frames that are later rejected.
    ''' </summary>
    Private leftOverByteArray As Byte()
    Private bytesArray As Byte()
    Private TCPreceivedMessageBytes As Byte()
    ''' <summary>
    ''' When True, oCommport_DataReceived returns after raising only the LED event.
    ''' </summary>
    Private IgnoreSerialData As Boolean
    Private tcpDataBufferStartPoint As Integer
    Private ParseTCPdataMsgLength As Integer
    Private SerialExceptionHandler As L337Toolkit.UnexpectedExceptionHandler
    ''' <summary>
    ''' Set False after any failed TCP parse, and True again after a successful parse or a complete
    ''' clear-out.
    ''' </summary>
    Private ReadyForTCPParsing As Boolean
    ''' <summary>
    ''' Set False together with ReadyForTCPParsing on a failed TCP parse; ClearTCPBufferBytes sets
    ''' it True again.
    ''' </summary>
    Private ReadyForSerialParsing As Boolean
    ''' <summary>
    ''' When True, a successful TCP parse also raises TCPRetrySuccessful.
    ''' </summary>
    Private SentInitTCPMsg As Boolean
    ''' <summary>
    ''' TCP bytes not yet consumed; grows with each chunk until ClearTCPBufferBytes sets it to
    ''' Nothing.
    ''' </summary>
    Private TCPbufferBytes As Byte()
    ''' <summary>
    ''' Set by a parser so that tcpClient_dataByteReceived discards the buffer after a failed parse
    ''' and re-enables TCP parsing; reset once acted on.
    ''' </summary>
    Private NeedCompleteClearOutOfMsg As Boolean
    ''' <summary>
    ''' Set after an error response; the handler then discards the buffer once but leaves
    ''' ReadyForTCPParsing False. It is checked before NeedCompleteClearOutOfMsg, so if both flags
    ''' are set, only this one is acted on and reset.
    ''' </summary>
    Private NeedOneClearOutOfMsg As Boolean
    Private CoreExceptionHandler As L337Toolkit.UnexpectedExceptionHandler
    Private TCPreceivedBytes As List(Of Byte)
    ''' <summary>
    ''' Read after serial reads: ReceiveBufferOverflow ends the event early, and AccessToPortDenied
    ''' is reported through PostPortProblemMSG.
    ''' </summary>
    Private CommunicationError As CommErrors
    Private CommandCancelledByUser As Boolean
    ''' <summary>
    ''' Written at index 8 by BuildTCPHeaderandDestINFO only; the mixed VSX header has no control
    ''' byte.
    ''' </summary>
    Private CNTL_BYTE As Integer
    Private RetryCount As Integer
    ''' <summary>
    ''' Fills indices 0 to 4 of each outgoing header.
    ''' </summary>
    Private SYNC_BYTE As Integer
    ''' <summary>
    ''' Pair that both parsers search for to locate a frame and that both builders write at indices
    ''' 5 and 6.
    ''' </summary>
    Private HEADER1 As Integer
    Private HEADER2 As Integer
    ''' <summary>
    ''' Matches the seven bytes from idxStartPoint up to the first data byte in
    ''' ParseACCProtocolMessage; ACC_FRAME_OVERHEAD adds the two trailing bytes, and the parser uses
    ''' the literal 9 for that same total.
    ''' </summary>
    Private Const ACC_HEADER_SIZE As Integer = 7
    ''' <summary>
    ''' Command byte of a station report, decoded by DecodeActiveStations in both parsers.
    ''' </summary>
    Private Const REPORT_STATIONS_RESP As Integer = 114
    ''' <summary>
    ''' Command byte value that marks an error response; the parsers record it through
    ''' GetLastCommError and request one buffer clear.
    ''' </summary>
    Private Const ERROR_RESP As Integer = 255
    ''' <summary>
    ''' Destination bytes for outgoing frames; mixed VSX IDs 80 to 86 map onto 128 to 134, and these
    ''' constants name three of them.
    ''' </summary>
    Private Const REACH_ADDR As Integer = 128
    Private Const CENTRAL_ADDR As Integer = 130
    Private Const MDP_ADDR As Integer = 132
    ''' <summary>
    ''' Last header byte for frames with a body; REQUEST_NO_MSG_BYTE is written instead when
    ''' bHasMessageBody is False.
    ''' </summary>
    Private Const REQUEST_BYTE As Integer = 169
    Private Const REQUEST_NO_MSG_BYTE As Integer = 161
    Private Const ACC_FRAME_OVERHEAD As Integer = 9
    ''' <summary>
    ''' Progress flags for an incoming frame, reset by ClearTCPBufferBytes and read by
    ''' ReadyToAnalyzeMESSAGE.
    ''' </summary>
    Private gotValidStartPointANDmessageHEADER As Boolean
    Private gotMESSAGEBODY As Boolean
    Private gotMESSAGEcheckSUM As Boolean
    Private TCPMessageBody As List(Of Byte)
    ''' <summary>
    ''' Reset to -1 by ClearTCPBufferBytes, together with the two VSX variants below.
    ''' </summary>
    Private TCPdataBufferEndPoint As Integer
    Private TCPdataBufferEndPointVSX As Integer
    Private TCPdataBufferEndPointVSX2 As Integer
    ''' <summary>
    ''' While True, serial data events return without reading; the parsers set it False when a frame
    ''' is incomplete or its checksum call fails.
    ''' </summary>
    Private IncomingMessageCompleted As Boolean
    ''' <summary>
    ''' While True, serial events neither read nor assemble messages.
    ''' </summary>
    Private SerialCommandPending As Boolean
    ''' <summary>
    ''' Running count of TCP bytes received; each chunk is counted once, even though the buffer is
    ''' rescanned on every call.
    ''' </summary>
    Private NUMbytesPROCESSED As Integer
    ''' <summary>
    ''' Taken with Monitor.TryEnter around serial reads, so a second DataReceived call that finds it
    ''' held skips reading instead of waiting.
    ''' </summary>
    Private SerialLock As Object
    ''' <summary>
    ''' Reset to Idle at the start of each TCP parse.
    ''' </summary>
    Private RCVstate As enumParseMSGState
#End Region

#Region "Methods"
    'receiving from tcp client
    Private Sub tcpClient_dataByteReceived(ByRef bytes() As Byte)
        ' Appends each received chunk to TCPbufferBytes and then parses the whole buffer; bytes
        ' stay buffered across calls until a parse succeeds or a parser asks for a clear-out.
        Dim sHexMsg As String
        Try
            ' The LED event is raised for every chunk, before any parsing.
            RaiseEvent AccLedChange(True, False)
            ' A Nothing or empty buffer is replaced by a copy of the chunk; otherwise the buffer
            ' grows by ReDim Preserve and the chunk is copied after the old end. Example: 10
            ' buffered bytes and a 6-byte chunk give a 16-byte buffer with the chunk at 10 to 15.
            If TCPbufferBytes Is Nothing Then
                ReDim TCPbufferBytes(bytes.Length - 1)
                bytes.CopyTo(TCPbufferBytes, 0)
            Else
                If TCPbufferBytes.Length < 1 Then
                    ReDim TCPbufferBytes(bytes.Length - 1)
                    bytes.CopyTo(TCPbufferBytes, 0)
                Else
                    Dim TempLength As Integer = TCPbufferBytes.Length
                    ReDim Preserve TCPbufferBytes(TCPbufferBytes.Length + bytes.Length - 1)
                    bytes.CopyTo(TCPbufferBytes, TempLength)
                End If
            End If

            If TCPbufferBytes.Length > 0 Then
                ' The hex text covers every byte of the accumulated buffer, including bytes kept
                ' from earlier calls; only the newly received bytes are counted.
                For Each t As Byte In TCPbufferBytes
                    If Hex(t).ToString.Length < 2 Then
                        sHexMsg &= "0" & Hex(t) & " "
                    Else
                        sHexMsg &= Hex(t) & " "
                    End If
                Next
                NUMbytesPROCESSED += bytes.Length
            End If
            Dim sBytes As String = "TCP Data Received ACCCore (" & System.DateTime.Now.ToShortTimeString + " + " + System.DateTime.Now.Second.ToString + "." + System.DateTime.Now.Millisecond.ToString + " s): "

            Dim FirstParseResult As Boolean
            ' Parsing runs only while TCPClient reports a connection; mixed VSX frames have a
            ' different layout, so they go to their own parser.
            If TCPClient.isConnected Then
                If IsMixedVSX = False Then
                    FirstParseResult = ParseACCProtocolMessage(TCPbufferBytes)
                Else
                    FirstParseResult = ACC_MVSX_RES_ParseTCPMessage(TCPbufferBytes)
                End If
            Else
                FirstParseResult = False
                RaiseEvent tcpConnectionUnexpectedlyClosed()
            End If

            ' On failure the buffer is kept unless a parser set a clear flag, so an incomplete
            ' frame can be finished by later chunks. ReadyForTCPParsing is restored only on the
            ' complete clear-out path.
            If FirstParseResult = False Then
                ReadyForTCPParsing = False
                ReadyForSerialParsing = False
                RaiseEvent TCPparseErrorDetected()
                If NeedOneClearOutOfMsg Then
                    ClearTCPBufferBytes()
                    NeedOneClearOutOfMsg = False
                ElseIf NeedCompleteClearOutOfMsg Then
                    ReadyForTCPParsing = True
                    ClearTCPBufferBytes()
                    NeedCompleteClearOutOfMsg = False
                End If
            Else
                ' On success the whole buffer is discarded, including any bytes received after the
                ' parsed frame, before IncomingMsgReceived is raised.
                Try
                    If SentInitTCPMsg = True Then
                        RaiseEvent TCPRetrySuccessful()
                    End If
                    ClearTCPBufferBytes()
                    RaiseEvent IncomingMsgReceived()
                Catch ex As Exception
                    CoreExceptionHandler.HandleException(ex, True)
                Finally
                    ' Runs even when a listener throws, so TCP parsing is re-enabled after every
                    ' successful parse.
                    ReadyForTCPParsing = True
                End Try
            End If


        Catch ex As Exception
            CoreExceptionHandler.HandleException(ex, True)
        Finally
            ' bytes is ByRef, so the caller's array is replaced by a new zeroed 1025-element array
            ' whether or not the chunk was handled.
            ReDim bytes(1024)
        End Try
    End Sub

    ''' <summary>
    ''' Resets all TCP receive state to how it was before any byte of a frame arrived, and
    ''' re-enables serial parsing. Both the handler and the parsers call it, sometimes twice for one
    ''' frame, which only repeats the same reset.
    ''' </summary>
    Private Sub ClearTCPBufferBytes()
        ReadyForSerialParsing = True
        TCPbufferBytes = Nothing
        tcpDataBufferStartPoint = 0
        ParseTCPdataMsgLength = 0
        TCPdataBufferEndPoint = -1
        TCPdataBufferEndPointVSX = -1
        TCPdataBufferEndPointVSX2 = -1

        gotValidStartPointANDmessageHEADER = False
        gotMESSAGEBODY = False
        gotMESSAGEcheckSUM = False
        TCPreceivedBytes = New List(Of Byte)
        TCPMessageBody = New List(Of Byte)
    End Sub

    'for heartbeat (if applicable) and ping test commands
    Private Function ParseACCProtocolMessage(ByVal bytesIn As Byte()) As Boolean
        ' Finds the first HEADER1/HEADER2 pair, checks that a whole frame has arrived, then
        ' validates the FCB, the checksum and the command byte. Returns True for heartbeats,
        ' station reports, ping replies and frames without data. Returns False either with no
        ' clear flag, so the caller keeps buffering, or with a clear flag for a rejected frame.
        Try
            Dim serviceAddress As Integer
            Dim dataFCB As Integer

            Dim desiredMsgLen As Integer
            Dim idxStartPoint As Integer = -1
            Dim idxLengthandDataBytes As Integer = -1

            Dim ucBytes As Integer
            ucBytes = bytesIn.Length
            ' Resizing to the same length still allocates a new array, so the later resizing and
            ' stripping work on a copy and leave the caller's TCPbufferBytes as it was.
            ReDim Preserve bytesIn(ucBytes - 1)

            Dim arrLeftOver() As Byte = CType(bytesIn.Clone, Byte())


            RCVstate = enumParseMSGState.Idle

            ' The loop stops at ucBytes - 3, so a pair in the last two bytes is not taken;
            ' idxStartPoint is the index just after HEADER2. Example: a header at 5 and 6 gives
            ' idxStartPoint 7.
            For i As Integer = 0 To ucBytes - 3
                If bytesIn(i) = HEADER1 AndAlso (bytesIn.GetUpperBound(0) >= i + 1 AndAlso bytesIn(i + 1) = HEADER2) Then
                    '   The correct start point bytes were found in the incoming data REG
                    '   Therefore, set idxStartPoint to index of inputdata + 2.
                    '       Data following is FCB, Length byte1, Length byte2, Data Bytes, Checksum1, Checksum2
                    idxStartPoint = i + 2
                    Exit For
                End If
            Next

            ' A user cancel discards the buffer through NeedCompleteClearOutOfMsg, whatever the
            ' data holds.
            If CommCancelled Then
                NeedCompleteClearOutOfMsg = True
                CleanUpAccCoreVars()
                Return False
            End If

            ' A dropped connection or empty input raises tcpConnectionUnexpectedlyClosed. bytesIn
            ' is ByVal, so the ReDim to 4000 here and below changes only this method's array.
            If TCPClient.isConnected = False Or bytesIn.Length = 0 Then
                ucBytes = bytesIn.Length
                ReDim Preserve bytesIn(4000)
                RaiseEvent tcpConnectionUnexpectedlyClosed()
                CleanUpAccCoreVars()
                Return False
            ElseIf idxStartPoint = -1 Then '    no start point bytes were found in the incoming data REG
                ucBytes = bytesIn.Length
                ReDim Preserve bytesIn(4000)
                RaiseEvent Message("ERR: No start point or header found - length: " & ucBytes)
                CleanUpAccCoreVars()
                Return False
            ElseIf (idxStartPoint + 5 + 1) >= bytesIn.Length Then '  message is too short to contain a complete header and footer
                ucBytes = bytesIn.Length
                ReDim Preserve bytesIn(4000)
                RaiseEvent Message("ERR: Message too short [" & ucBytes & "]")
                CleanUpAccCoreVars()
                Return False
            End If
            If idxStartPoint <> -1 Then
                '       Data following is FCB, Length byte1, Length byte2, Data Bytes, Checksum1, Checksum2
                dataFCB = bytesIn(2 + idxStartPoint)
                desiredMsgLen = bytesIn(5 + idxStartPoint) + bytesIn(6 + idxStartPoint) * 256
                idxLengthandDataBytes = desiredMsgLen

                ' A whole frame spans desiredMsgLen + 9 bytes from idxStartPoint. Example:
                ' idxStartPoint 7 and length 4 need 20 bytes; with fewer, False is returned with
                ' no clear flag and the buffer waits for more data.
                If desiredMsgLen + 9 + idxStartPoint > bytesIn.Length Then
                    ucBytes = bytesIn.Length
                    IncomingMessageCompleted = False
                    CleanUpAccCoreVars()
                    Return False
                Else
                    ' DoEvents runs pending window messages, so CommCancelled is checked again
                    ' straight after to catch a cancel made meanwhile.
                    Application.DoEvents()
                    If CommCancelled Then
                        NeedCompleteClearOutOfMsg = True
                        ClearTCPBufferBytes()
                        CleanUpAccCoreVars()
                        Return False
                    End If
                    If desiredMsgLen > 0 And dataFCB > 0 Then
                        If ucBytes - 1 < (idxStartPoint + 7 + desiredMsgLen + 2 - 1) Then
                            CleanUpAccCoreVars()
                            Return False
                        End If
                    End If
                    ' Trims the copy to exactly one frame, dropping any bytes after it;
                    ' MessageReceived listeners also get any bytes that came before the header.
                    ReDim Preserve bytesIn(desiredMsgLen + 9 + idxStartPoint - 1)
                    RaiseEvent MessageReceived(bytesIn, False)

                    ' From here on, index 7 is read as the command byte, and offset 3 is read
                    ' through TwoBytesToInt.
                    StripBeginningBytes(bytesIn, idxStartPoint)
                    leftOverByteArray = CType(bytesIn.Clone, Byte())


                    ' FCB bit 0 marks a frame with data; without it the frame is accepted as True
                    ' with a message. A high nibble of C0 or E0 continues parsing, while D0, A0
                    ' and any other value are reported and end with a clear and False. Example:
                    ' &HC1 passes both tests, and &HD1 is reported as a ping test.
                    If (dataFCB And &H1) Then
                        If (dataFCB And &HF0) <> &HC0 And (dataFCB And &HF0) <> &HE0 Then
                            If (dataFCB And &HF0) = &HD0 Then
                                RaiseEvent Message("Incoming message sent from PING TEST.")
                            ElseIf (dataFCB And &HF0) = &HA0 Then
                                ' Through the GPRS proxy, a nonzero command byte in an A0 frame is
                                ' reported as a command the proxy echoed back.
                                If UseGPRSProxy Then
                                    If bytesIn(7) <> 0 Then
                                        RaiseEvent Message("The proxy server is not accepting the following command and is echoing it back : " & Hex(bytesIn(7)))
                                    End If
                                Else
                                    RaiseEvent Message("Incoming message sent from CENTRAL - no parsing req'd.")
                                End If
                            Else
                                RaiseEvent Message("ERR: Incoming message sent from UNRECOGNIZED SOURCE (i.e., unknown FCB).")
                            End If

                            ' Rejected sources clear the buffer here and also request a complete
                            ' clear-out, which makes the caller re-enable TCP parsing.
                            NeedCompleteClearOutOfMsg = True
                            ClearTCPBufferBytes()
                            CleanUpAccCoreVars()
                            Return False
                        End If

                        Dim CRCbyte1 As Integer
                        Dim CRCbyte2 As Integer
                        ' The Boolean result of Calc16bitChecksum decides completeness, and two
                        ' zero output bytes mean the CRC matched. A False result keeps the buffer;
                        ' a mismatch sets InvalidCRC, stops continuous operation and requests a
                        ' complete clear-out.
                        Dim chkSumResult As Boolean = Calc16bitChecksum(bytesIn, 0, CRCbyte1, CRCbyte2, desiredMsgLen + 2)

                        If chkSumResult = False Then
                            RaiseEvent Message("ERR: Incomplete incoming message!")
                            ucBytes = bytesIn.Length
                            ReDim Preserve bytesIn(4000)
                            IncomingMessageCompleted = False
                            CleanUpAccCoreVars()
                            Return False
                        Else
                            If CRCbyte1 = 0 And CRCbyte2 = 0 Then
                                RaiseEvent Message("Response received w/ good CRC")

                                ' clean out message body bytes since we are handling the currently queued mssg...
                                ClearTCPBufferBytes()
                            Else
                                RaiseEvent Message("ERR: Response Received with Incorrect CRC values")

                                SetCommError(CommErrors.InvalidCRC)
                                RaiseEvent StopContinuous()
                                NeedCompleteClearOutOfMsg = True
                                ' clean out message body bytes since we are handling the currently queued mssg...
                                ClearTCPBufferBytes()
                                CleanUpAccCoreVars()
                                Return False

                            End If
                        End If
                        ' An error response is cleared here and again by the caller through
                        ' NeedOneClearOutOfMsg, and that path leaves ReadyForTCPParsing False.
                        If bytesIn(7) = ERROR_RESP Then
                            GetLastCommError()
                            RaiseEvent Message("ERR: Command Response Error:  " & LastCommError.ToString)

                            ClearTCPBufferBytes()
                            CleanUpAccCoreVars()

                            NeedOneClearOutOfMsg = True

                            Return False
                        End If
                        'check if this msg is hearbeat , else parse normally (back out)
                        If CInt(bytesIn(7)) = 5 Then
                            Dim hbCount As Integer
                            RaiseEvent Message("HEARTBEAT received")
                            hbCount = TwoBytesToInt(bytesIn, 3)
                            If dataFCB = &HC1 Then
                                RaiseEvent HeartbeatReceived(hbCount, False)
                            Else
                                RaiseEvent HeartbeatReceived(hbCount, True)
                            End If
                            CleanUpAccCoreVars()
                            Return True
                        End If
                        ' A station report follows the same FCB rule for its last argument; if
                        ' TwoBytesToInt throws, the address stays 0 and the report is still
                        ' raised.
                        If CInt(bytesIn(7)) = REPORT_STATIONS_RESP Then

                            Dim RcvdStations As structActiveStations
                            Dim idAddressID2 As Integer
                            DecodeActiveStations(bytesIn, RcvdStations)

                            Try
                                idAddressID2 = TwoBytesToInt(bytesIn, 3)
                            Catch ex As Exception
                            End Try

                            If dataFCB = &HC1 Then
                                RaiseEvent ReportStations(RcvdStations, idAddressID2, False)
                            Else
                                RaiseEvent ReportStations(RcvdStations, idAddressID2, True)
                            End If
                            RaiseEvent MessageReceived(bytesArray, False)

                            Return True
                        End If
                        ' A command byte equal to PING_MSG is the expected reply; any other value
                        ' reaches the mismatch message and a complete clear-out.
                        If CInt(bytesIn(7)) = PING_MSG Then
                            Return True
                        End If
                        ' serviceAddress is read only for the mismatch message.
                        Try
                            serviceAddress = TwoBytesToInt(bytesIn, 3)
                        Catch ex As Exception
                            CoreExceptionHandler.HandleException(ex, True)

                        End Try

                        RaiseEvent Message("ERR: Received command " & Hex(bytesIn(7)) & "H from Address " & serviceAddress & ", does not match sent command " & Hex(PING_MSG.ToString) & "H")

                        NeedCompleteClearOutOfMsg = True

                        CleanUpAccCoreVars()
                        Return False
                    Else
                        ' A frame whose FCB has bit 0 clear counts as handled, so the caller
                        ' clears the buffer.
                        RaiseEvent Message("ERR: FCB indicates no data contained in message.")
                        Return True
                    End If
                End If

            Else
                RaiseEvent Message("ERR: Incoming data ... non-ACC info")
                NeedCompleteClearOutOfMsg = True
                ClearTCPBufferBytes()
                CleanUpAccCoreVars()
                Return False
            End If
        Catch ex As Exception
            CoreExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Private Function ACC_MVSX_RES_ParseTCPMessage(ByVal bytesIn As Byte()) As Boolean
        ' Parses the mixed VSX frame: the FCB is one byte after idxStartPoint, the length is a
        ' single byte at idxStartPoint + 4, and one checksum byte ends the frame. Unlike
        ' ParseACCProtocolMessage, a cancel or a rejected FCB source returns False with no clear
        ' flag. Any data frame that passes the checksum and is not an error response returns True,
        ' whatever its command.
        Try
            Dim dataFCB As Integer

            Dim desiredMsgLen As Integer
            Dim idxStartPoint As Integer = -1
            Dim idxLengthandDataBytes As Integer = -1

            Dim ucBytes As Integer
            ucBytes = bytesIn.Length
            ReDim Preserve bytesIn(ucBytes - 1)

            Dim arrLeftOver() As Byte = CType(bytesIn.Clone, Byte())


            RCVstate = enumParseMSGState.Idle

            For i As Integer = 0 To ucBytes - 3
                If bytesIn(i) = HEADER1 AndAlso (bytesIn.GetUpperBound(0) >= i + 1 AndAlso bytesIn(i + 1) = HEADER2) Then
                    '   The correct start point bytes were found in the incoming data REG
                    '   Therefore, set idxStartPoint to index of inputdata + 2.
                    '       Data following is FCB, Length byte1, Length byte2, Data Bytes, Checksum1, Checksum2
                    idxStartPoint = i + 2
                    Exit For
                End If
            Next

            ' Returns False with no clear flag, so the caller keeps the buffer even after a
            ' cancel.
            If CommCancelled Then
                Return False
            End If

            If idxStartPoint = -1 Then '    no start point bytes were found in the incoming data REG
                ucBytes = bytesIn.Length
                ReDim Preserve bytesIn(4000)
                RaiseEvent Message("ERR: No start point or header found - length: " & ucBytes)
                CleanUpAccCoreVars()
                Return False
            ElseIf (idxStartPoint + 5 + 1) >= bytesIn.Length Then '  message is too short to contain a complete header and footer
                ucBytes = bytesIn.Length
                ReDim Preserve bytesIn(4000)
                RaiseEvent Message("ERR: Message too short [" & ucBytes & "]")
                CleanUpAccCoreVars()
                Return False
            End If

            If idxStartPoint <> -1 Then
                '       Data following is FCB, Length byte1, Length byte2, Data Bytes, Checksum1, Checksum2
                dataFCB = bytesIn(1 + idxStartPoint)
                desiredMsgLen = bytesIn(4 + idxStartPoint)
                idxLengthandDataBytes = desiredMsgLen

                'want to see if the message is longer than anything other mssg we've seen in ACC.  Cancel and restart if so
                If desiredMsgLen + 7 + idxStartPoint - 1 > bytesIn.Length Then
                    ucBytes = bytesIn.Length
                    ReDim Preserve bytesIn(4000)
                    IncomingMessageCompleted = False
                    RaiseEvent Message("ERR: Incoming message is too long")
                    CleanUpAccCoreVars()
                    Return False
                End If
                Application.DoEvents()
                If CommCancelled Then
                    Return False
                End If
                If desiredMsgLen > 0 And dataFCB > 0 Then
                    If ucBytes < (idxStartPoint + 7 + desiredMsgLen - 1) Then
                        CleanUpAccCoreVars()
                        Return False
                    End If
                End If
                ' An upper bound of desiredMsgLen + idxStartPoint + 5 keeps exactly one frame,
                ' which is 16 elements in the example above.
                ReDim Preserve bytesIn(desiredMsgLen + 7 + idxStartPoint - 2)
                RaiseEvent MessageReceived(bytesIn, False)

                StripBeginningBytes(bytesIn, idxStartPoint)
                leftOverByteArray = CType(bytesIn.Clone, Byte())

                ' Same FCB rules as the standard parser, but rejected sources return False without
                ' any clear flag.
                If (dataFCB And &H1) Then
                    If (dataFCB And &HF0) <> &HC0 And (dataFCB And &HF0) <> &HE0 Then
                        If (dataFCB And &HF0) = &HD0 Then
                            RaiseEvent Message("Incoming message sent from PING TEST.")
                        ElseIf (dataFCB And &HF0) = &HA0 Then
                            RaiseEvent Message("Incoming message sent from CENTRAL - no parsing req'd.")
                        Else
                            RaiseEvent Message("ERR: Incoming message sent from UNRECOGNIZED SOURCE (i.e., unknown FCB).")
                        End If

                        CleanUpAccCoreVars()
                        Return False
                    End If

                    ' The result of CalcChecksum must equal the last byte of the frame; a mismatch
                    ' sets InvalidCRC, stops continuous operation and requests a complete
                    ' clear-out.
                    Dim CheckSumResult As Byte = CalcChecksum(bytesIn, True)
                    If CheckSumResult = bytesIn(bytesIn.Length - 1) Then
                        RaiseEvent Message("Response received w/ good checksum")
                    Else
                        RaiseEvent Message("ERR: Response Received with Incorrect checksum")
                        SetCommError(CommErrors.InvalidCRC)
                        RaiseEvent StopContinuous()

                        NeedCompleteClearOutOfMsg = True
                        CleanUpAccCoreVars()
                        Return False
                    End If


                    ' In this layout the command byte sits at index 5 after stripping, not at 7.
                    If bytesIn(5) = ERROR_RESP Then
                        GetLastCommError()
                        RaiseEvent Message("ERR: Command Response Error:  " & LastCommError.ToString)

                        NeedOneClearOutOfMsg = True
                        Return False
                    End If
                    'check if this msg is hearbeat , else parse normally (back out)
                    If CInt(bytesIn(5)) = 5 Then
                        Dim hbCount As Integer
                        RaiseEvent Message("HEARTBEAT received")
                        hbCount = TwoBytesToInt(bytesIn, 3)
                        If dataFCB = &HC1 Then
                            RaiseEvent HeartbeatReceived(hbCount, False)
                        Else
                            RaiseEvent HeartbeatReceived(hbCount, True)
                        End If
                        CleanUpAccCoreVars()
                        Return True
                    End If
                    ' Station reports raise ReportStations and then fall through to the common
                    ' True result.
                    If CInt(bytesIn(5)) = REPORT_STATIONS_RESP Then
                        Dim RcvdStations As structActiveStations
                        Dim idAddressID2 As Integer
                        DecodeActiveStations(bytesIn, RcvdStations)
                        ' The station address is the two bytes after the FCB, high byte first in
                        ' packed BCD, as AddINTRO writes it for mixed VSX.
                        idAddressID2 = doBCD2Dec(bytesIn(2) * 256 + bytesIn(3))

                        If dataFCB = &HC1 Then
                            RaiseEvent ReportStations(RcvdStations, idAddressID2, False)
                        Else
                            RaiseEvent ReportStations(RcvdStations, idAddressID2, True)
                        End If
                    End If
                Else
                    RaiseEvent Message("ERR: FCB indicates no data contained in message.")
                End If
                ' Every data frame that passes the checks above ends here with True, including
                ' unknown commands, and so do frames with FCB bit 0 clear.
                Return True
            Else
                RaiseEvent Message("ERR: Incoming data ... non-ACC info")
                CleanUpAccCoreVars()
                Return False
            End If
        Catch ex As Exception
            CoreExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function


    Private Sub BuildTCPHeaderandDestINFO(ByRef bytesIn As Byte(), Optional ByVal bHasMessageBody As Boolean = True, Optional ByVal bDestIsMDP As Boolean = False)
        ' Writes a ten-byte header in place: five SYNC_BYTE values, HEADER1 and HEADER2 at 5 and
        ' 6, the destination at 7, CNTL_BYTE at 8 and the request byte at 9, so bytesIn needs at
        ' least ten elements. After the For loop i equals 5, and the later writes depend on that.
        Try
            Dim i As Integer
            '   Write the return preamble for the TCP header, 5 sync bytes
            For i = 0 To 4
                bytesIn(i) = SYNC_BYTE
            Next

            '   Set the header bytes
            bytesIn(i) = HEADER1
            bytesIn(i + 1) = HEADER2

            '   Next byte is FCB.  Known values must be used depending on VSX Type
            If IsSuperman = False Then
                If bDestIsMDP = False Then
                    bytesIn(i + 2) = CENTRAL_ADDR
                Else
                    bytesIn(i + 2) = MDP_ADDR
                End If
            Else
                Dim accMixedDest As Integer
                ' VSXmixedID 80 to 86 maps to 128 to 134, always the ID plus 48; for example, 83
                ' gives 131. Any other ID leaves accMixedDest at 0.
                Select Case VSXmixedID
                    Case 80
                        accMixedDest = REACH_ADDR
                    Case 81
                        accMixedDest = 129
                    Case 82
                        accMixedDest = CENTRAL_ADDR
                    Case 83
                        accMixedDest = 131
                    Case 84
                        accMixedDest = MDP_ADDR
                    Case 85
                        accMixedDest = 133
                    Case 86
                        accMixedDest = 134
                End Select
                bytesIn(i + 2) = CByte(accMixedDest)
            End If
            '   Next byte is the control byte
            bytesIn(i + 3) = CNTL_BYTE

            If bHasMessageBody = True Then
                bytesIn(i + 4) = REQUEST_BYTE
            Else
                bytesIn(i + 4) = REQUEST_NO_MSG_BYTE
            End If

        Catch ex As Exception
            CoreExceptionHandler.HandleException(ex, True)

        End Try

    End Sub


    Private Sub BuildMVSXTCPHeader(ByRef bytesIn As Byte(), Optional ByVal bHasMessageBody As Boolean = True)
        ' Writes a nine-byte mixed VSX header. It always uses the VSXmixedID destination and has
        ' no control byte, so the request byte lands at index 8.
        Try
            Dim i As Integer
            '   Write the return preamble for the TCP header, 5 sync bytes
            For i = 0 To 4
                bytesIn(i) = SYNC_BYTE
            Next

            '   Set the header bytes
            bytesIn(i) = HEADER1
            bytesIn(i + 1) = HEADER2

            '   Next byte is the destination, depending on VSX Type
            Dim accMixedDest As Integer
            Select Case VSXmixedID
                Case 80
                    accMixedDest = REACH_ADDR
                Case 81
                    accMixedDest = 129
                Case 82
                    accMixedDest = CENTRAL_ADDR
                Case 83
                    accMixedDest = 131
                Case 84
                    accMixedDest = MDP_ADDR
                Case 85
                    accMixedDest = 133
                Case 86
                    accMixedDest = 134
            End Select
            bytesIn(i + 2) = CByte(accMixedDest)

            If bHasMessageBody = True Then
                bytesIn(i + 3) = REQUEST_BYTE
            Else
                bytesIn(i + 3) = REQUEST_NO_MSG_BYTE
            End If
        Catch ex As Exception
            CoreExceptionHandler.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' True only when the header and body flags are both set and TCPreceivedMessageBytes exists.
    ''' gotMESSAGEcheckSUM is not consulted, and ClearTCPBufferBytes makes this property False.
    ''' </summary>
    Friend ReadOnly Property ReadyToAnalyzeMESSAGE() As Boolean
        Get
            If gotValidStartPointANDmessageHEADER Then
                If gotMESSAGEBODY Then
                    If TCPreceivedMessageBytes IsNot Nothing Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Detaches the TCP data handler, after which received chunks are no longer buffered or parsed
    ''' here; errors go to the one-argument HandleException overload.
    ''' </summary>
    Public Sub RemovetcpClientHandler()
        Try
            RemoveHandler TCPClient.dataByteReceived, AddressOf tcpClient_dataByteReceived

        Catch ex As Exception
            CoreExceptionHandler.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' SerialPort raises this event on a secondary thread, not the UI thread. It returns early
    ''' without reading while serial data is ignored, demo mode is on, a command is pending or an
    ''' incoming message is complete; the LED event fires before any of these checks.
    ''' </summary>
    Private Sub oCommport_DataReceived(ByVal sender As Object, ByVal args As SerialDataReceivedEventArgs) Handles oCommport.DataReceived
        Try
            Dim ex As Exception
            RaiseEvent AccLedChange(True, False)
            If IgnoreSerialData Then
                Return
            End If
            If CommDemoMode Then
                Return
            End If
            If SerialCommandPending Or IncomingMessageCompleted Then
                Return
            End If
            Dim lockTaken As Boolean = False
            Try
                ' TryEnter does not wait: a call that finds the lock held skips the read but still
                ' goes on to assemble messages below. A failed read with ReceiveBufferOverflow
                ' returns after Finally has released the lock.
                lockTaken = Monitor.TryEnter(SerialLock)
                If lockTaken Then
                    If ReceiveBytesFromPorts() = False Then
                        If CommunicationError = CommErrors.ReceiveBufferOverflow Then
                            Return
                        End If
                    End If
                End If
            Catch innerEx As Exception
                ex = innerEx
                SerialExceptionHandler.HandleException(ex, True)
            Finally
                If lockTaken Then
                    Monitor.Exit(SerialLock)
                End If
            End Try
            ' Assembly runs outside the lock. The assembler is chosen by IsMixedVSX, and
            ' HandleParsedSerialMessage runs only when the assembler reports a complete message.
            If Not SerialCommandPending Then
                If IsMixedVSX = False Then
                    If AssembleVSXDirectMessages() Then
                        HandleParsedSerialMessage()
                    End If
                ElseIf AssembleVSX1000Msgs() Then
                    HandleParsedSerialMessage()
                End If
            End If
            ' Only AccessToPortDenied is reported to listeners. The outer Catch passes every
            ' other exception from this handler to the serial exception handler.
            Select Case CommunicationError
                Case CommErrors.AccessToPortDenied
                    RaiseEvent PostPortProblemMSG(Me, CommunicationError)
            End Select
        Catch ex As Exception
            SerialExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


#End Region

#End Region

End Class
End Namespace
