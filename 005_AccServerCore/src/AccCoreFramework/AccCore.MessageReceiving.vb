' Waits for and validates a framed reply from a serial port after a command has been sent.
' ReceiveResponseDirect loops: it checks for port errors, the retry limit and cancellation,
' resends the command while retries remain, and calls ReceiveBytesFromPorts under MyLock to append
' new bytes to ReceiveRaw at ReceiveCount. Each successful read is first compared with the last
' transmission to spot an echo, then passed to AssembleVSXDirectMessages or AssembleVSX1000Msgs,
' depending on IsMixedVSX. AssembleVSXDirectMessages finds the two header bytes, checks length,
' FCB and CRC, and raises events by command byte. ReceiveRaw normally has upper bound 4000 with
' ReceiveCount marking the filled part; it is trimmed to ReceiveCount for parsing or reporting and
' then regrown. The assembler records the header position and length in mintParseBeginIndex and
' mintCummulativeMessageLength, which the wait loop reads to report how many bytes are still
' missing.
Imports L337Toolkit
Imports System.Math
Imports System.Threading
Imports System.Runtime.CompilerServices

Namespace AccCoreFramework
Partial Public Class AccCore
    ''' <summary>
    ''' Command byte compared with index 7 of the stripped frame; a match makes
    ''' AssembleVSXDirectMessages accept the frame as the reply.
    ''' </summary>
    Private mintLastCommand As Integer
    ''' <summary>
    ''' Accumulation buffer indexed by ReceiveCount; its SyncRoot is the lock both the wait loop and
    ''' the readers take.
    ''' </summary>
    Private ReceiveRaw() As Byte
    ''' <summary>
    ''' Copy of ReceiveRaw taken before the leading bytes are stripped, so the MessageReceived
    ''' events report the frame as it arrived.
    ''' </summary>
    Private ReceiveImage() As Byte
    ''' <summary>
    ''' Incremented once for every byte stored by either receive method.
    ''' </summary>
    Private mintActualDataLength As Integer
    Private HandleExHandler As UnexpectedExceptionHandler
    Private TestExHandler As UnexpectedExceptionHandler
    ''' <summary>
    ''' Port errors here end the wait loop at once, and values above 200 make it wait and resend;
    ''' device error responses are passed to SetCommError as their error number plus 200.
    ''' </summary>
    Private mLastCommError As CommErrors

#Region "Privates"
    ''' <summary>
    ''' Set when the port reports access denied.
    ''' </summary>
    Private mblnRxCancelled As Boolean
    Private mintUnKnownBytes As Integer

    ' Message Format bytes
    Private HEADER_BYTE_START As Integer            ' First MSG Byte (FC [3C] B1 A1 A2 L1 L2 MSG CRC1 CRC2)
    ''' <summary>
    ''' Must directly follow HEADER_BYTE_START; the parser accepts the first position where the two
    ''' bytes occur as a pair, and intStartAt is the index just after them.
    ''' </summary>
    Private HEADER_BYTE_LEADER As Integer           ' Second MSG Byte

    ' Constants for Message Formats
    Private Const COMMAND_BYTE_INDEX As Integer = 7
    ''' <summary>
    ''' Command byte that makes the parser decode the active-stations list and raise ReportStations.
    ''' </summary>
    Private Const ACT_STATIONS_HEX As Integer = &H72
    ''' <summary>
    ''' Command byte that marks an error response; the error number is read from index 9.
    ''' </summary>
    Private Const COMMERROR_HEX As Integer = &HFF
    ''' <summary>
    ''' When this follows the header pair, ParseState is set to HEX82; the parse path itself does
    ''' not change.
    ''' </summary>
    Private Const RGB_CONFIRM_HEX As Integer = &H82
    Private Const HB_SENDTIMER_PERIOD As Integer = &H84

    ''' <summary>
    ''' Limit on wait-loop passes; once mintParsingIteration exceeds it, the wait ends with
    ''' NoResponse or with the stored parse error state.
    ''' </summary>
    Private ITERATIONS As Integer
    ''' <summary>
    ''' Every stored byte is also appended here; these methods never clear it.
    ''' </summary>
    Private NewMessage As Collections.Generic.List(Of Byte)
    ''' <summary>
    ''' Index just after the header pair, or -1 while no header has been found in the current parse.
    ''' </summary>
    Private mintParseBeginIndex As Integer
    ''' <summary>
    ''' Length field from the frame, or -1 before a header is found; the wait loop adds it to the
    ''' begin index to estimate how long the buffer must be.
    ''' </summary>
    Private mintCummulativeMessageLength As Integer
    ''' <summary>
    ''' Counts wait-loop passes; each pass that resends or waits after an error adds one.
    ''' </summary>
    Private mintParsingIteration As Integer
    ''' <summary>
    ''' While True, each wait pass reports the partial buffer, pauses 75 ms and resends within
    ''' CommRetries.
    ''' </summary>
    Private mblnGotStartByte As Boolean
    ''' <summary>
    ''' Set while a read is in progress and cleared in the readers' Finally blocks, as well as by
    ''' the assembler when it needs more data.
    ''' </summary>
    Private mblnGettingBytesInProgress As Boolean
    ''' <summary>
    ''' Cleared on every exit from ReceiveResponseDirect.
    ''' </summary>
    Private mblnReceiveLock As Boolean              ' Serial Port Timer Locking Device
    ''' <summary>
    ''' Over 10000 the wait loop only logs a timeout; it does not stop waiting.
    ''' </summary>
    Private mintMSElapsed As Integer
    ''' <summary>
    ''' Running total of stored bytes; never reset in these methods.
    ''' </summary>
    Private mintTotalReceivedBytes As Integer

#End Region

#Region "PUBLIC INTERFACE EVENTS"

#End Region

#Region "Locks and Parse State"
    ''' <summary>
    ''' Taken with Monitor.TryEnter, so a wait pass that cannot get it skips reading and loops again
    ''' instead of blocking.
    ''' </summary>
    Private MyLock As Object
    ''' <summary>
    ''' Re-entry guard for the readers: set before copying bytes and cleared in Finally, so a second
    ''' entry while it is set returns False.
    ''' </summary>
    Private mblnCoughtAnError As Boolean
    ''' <summary>
    ''' If positive when the iteration limit is reached, it is cast to CommErrors and reported in
    ''' place of NoResponse.
    ''' </summary>
    Private mintParseErrorState As Integer
    ''' <summary>
    ''' Progress of the header scan: Idle, then HEX3C, HEXC3 and possibly HEX82.
    ''' </summary>
    Private ParseState As enumParseMSGState
#End Region

#Region "PRIVATE FUNCTIONS - Receive Methods"

    ''' <summary>
    ''' Loops until a complete, accepted reply is assembled (True) or until an error, cancellation,
    ''' an echo or the iteration limit ends the wait (False, the default on Exit Function).
    ''' utCommand is resent on retries.
    ''' </summary>
    Private Function ReceiveResponseDirect(ByRef utCommand() As Byte) As Boolean

        ' Fixed frame overhead used to estimate the needed buffer length. Example for direct mode:
        ' length 4 and begin index 2 need 4 + 9 + 2 = 15 bytes, so a 12-byte buffer gives "Need
        ' [3] more bytes".
        Dim intFCBStartByte As Integer

        Try
            Dim Missing As Integer

            If IsMixedVSX = False Then
                intFCBStartByte = 9
            Else
                intFCBStartByte = 6
            End If

            ' The whole wait loop holds the buffer lock, and the readers take the same SyncRoot
            ' again, which Monitor allows on the same thread.
            SyncLock ReceiveRaw.SyncRoot
                Do
                    ' These port errors end the wait at once; only AccessToPortDenied is also
                    ' reported through PostPortProblemMSG.
                    Select Case CType(mLastCommError, CommErrors)   ' check for port errors
                        Case CommErrors.AccessToPortDenied   ' comm port access denied
                            RaiseEvent PostPortProblemMSG(Me, mLastCommError)
                            Return False
                        Case CommErrors.InvalidPortParameters   ' invalid port parameters.
                            Return False
                        Case CommErrors.InvalidPortState   ' invalid port state.
                            Return False
                    End Select
                    ' Retry limit reached: report the shortfall if a header was found, record the
                    ' error, and stop continuous operation.
                    If mintParsingIteration > ITERATIONS Then
                        ReceiveResponseDirect = False
                        ' A begin index above zero means the assembler found the header pair
                        ' during its last pass.
                        If (mintCummulativeMessageLength > 0) AndAlso (mintParseBeginIndex > 0) Then
                            If (mintCummulativeMessageLength + intFCBStartByte + mintParseBeginIndex) > ReceiveRaw.Length Then
                                Missing = Abs(mintCummulativeMessageLength + intFCBStartByte + mintParseBeginIndex - ReceiveRaw.Length)
                                If Missing = 1 Then
                                    RaiseEvent Message("MSG TOO SHORT - Need [" & Missing & "] more byte")
                                Else
                                    RaiseEvent Message("MSG TOO SHORT - Need [" & Missing & "] more bytes")
                                End If
                            End If
                        End If

                        RaiseEvent Message("Max comm attempts reached, exiting WaitForResponse loop")
                        ' A recorded parse error takes priority over the generic NoResponse.
                        If mintParseErrorState > 0 Then
                            SetCommError(CType(mintParseErrorState, CommErrors))
                        Else
                            SetCommError(CommErrors.NoResponse)
                        End If
                        RaiseEvent StopContinuous()
                        Exit Function
                    End If

                    ' Only logs; the loop keeps going until the iteration limit or another exit.
                    If mintMSElapsed > 10000 Then
                        RaiseEvent Message("WaitResponse Loop: ReceiveTMR has exceeded 10 sec.")
                        RaiseEvent Message("Timeout Waiting for Response")
                    End If

                    ' Pumps pending window messages before the cancel and loopback flags are
                    ' checked.
                    Application.DoEvents()

                    If CommCancelled Then Return False

                    If LoopBackDeviceDetected = True Then Return False

                    ' Incoming Message collecting partial message data
                    If (mintParsingIteration <= ITERATIONS) And (mblnGotStartByte = True) Then
                        ' Trims to the filled bytes so the event reports only real data, then
                        ' regrows to upper bound 4000 with the contents kept so later reads can
                        ' append. With ReceiveCount 0 the trim gives an empty array.
                        ReDim Preserve ReceiveRaw(ReceiveCount - 1)  ' truncate serial port input buffer
                        RaiseEvent MessageReceived(ReceiveRaw, False)
                        ReDim Preserve ReceiveRaw(4000)
                        ' Gives the rest of a partial frame time to arrive before the shortfall is
                        ' checked.
                        delay_ms(75, True)

                        If LoopBackDeviceDetected = True Then Return False
                        If (mintCummulativeMessageLength > 0) AndAlso (mintParseBeginIndex > 0) AndAlso (mintCummulativeMessageLength + intFCBStartByte + mintParseBeginIndex > ReceiveRaw.Length) Then
                            Missing = Abs(mintCummulativeMessageLength + intFCBStartByte + mintParseBeginIndex - ReceiveRaw.Length)
                            If Missing = 1 Then
                                RaiseEvent Message("MSG TOO SHORT - Need [" & Missing & "] more byte")
                            Else
                                RaiseEvent Message("MSG TOO SHORT - Need [" & Missing & "] more bytes")
                            End If
                            RaiseEvent MessageBlankLine()
                        End If
                        ' The counter rises on every partial pass, but the command is resent only
                        ' while it is within CommRetries; after that the loop just waits until
                        ' ITERATIONS is exceeded.
                        mintParsingIteration += 1   ' increment receive attempt counter
                        If mintParsingIteration <= CommRetries Then       ' retry halted comm
                            If Not SendRAWMessage(utCommand) Then
                                Application.DoEvents()
                                If CommCancelled Then Return False
                                RaiseEvent Message("Retry of previous command failed.")
                                Exit Function
                            End If
                        End If

                        ' Comm error encountered, sleep delay time before retry is permitted
                    ElseIf mLastCommError > 200 Then
                        ' Device-reported error path: report the buffer, wait 500 ms, then resend
                        ' within the same retry budget.
                        ReDim Preserve ReceiveRaw(ReceiveCount - 1)
                        RaiseEvent MessageReceived(ReceiveRaw, False)
                        ReDim Preserve ReceiveRaw(4000)
                        RaiseEvent Message("Comm Error: " & mLastCommError.ToString)

                        ' repetitive, re-request until the request times out or until we get a good response.
                        delay_ms(500, True)
                        If LoopBackDeviceDetected = True Then Return False
                        mintParsingIteration += 1
                        If mintParsingIteration <= CommRetries Then
                            If Not SendRAWMessage(utCommand) Then
                                Application.DoEvents()
                                If CommCancelled Then Return False
                                RaiseEvent Message("Retry of previous command failed.")
                                Exit Function
                            End If
                        End If
                    End If

                    ' Attempt to receive bytes.
                    Dim blnSuccess As Boolean = False
                    ' Tracks whether TryEnter succeeded, so Finally releases MyLock only when this
                    ' pass holds it.
                    Dim blnLockTaken As Boolean = False
                    Try
                        ' TryEnter returns at once; when the lock is busy, blnSuccess stays False
                        ' and the pass continues without reading.
                        If Monitor.TryEnter(MyLock) = True Then
                            blnLockTaken = True
                            blnSuccess = ReceiveBytesFromPorts()
                        End If
                    Catch ex As Exception
                        TestExHandler.HandleException(ex, True)
                    Finally
                        If blnLockTaken Then Monitor.Exit(MyLock)
                    End Try

                    ' Only when new bytes were stored is the buffer checked for an echo and passed
                    ' to the assembler.
                    If blnSuccess = True Then
                        ' If the received bytes exactly equal the last transmission, the port is
                        ' echoing; the flag is set and the wait ends.
                        If CoughtFeedBackMsg() Then
                            LoopBackDeviceDetected = True
                            Return False
                        Else
                            LoopBackDeviceDetected = False
                        End If
                        ' The assembler is chosen by IsMixedVSX, matching the choice of
                        ' intFCBStartByte above.
                        If IsMixedVSX = False Then
                            If AssembleVSXDirectMessages() Then
                                Return True
                            Else
                                ' An incomplete or rejected frame leaves the loop running, so
                                ' later reads append to what is already buffered.
                                ReceiveResponseDirect = False
                                mblnGettingBytesInProgress = False
                            End If
                        Else
                            If AssembleVSX1000Msgs() Then
                                Return True
                            Else
                                ReceiveResponseDirect = False
                                mblnGettingBytesInProgress = False
                            End If
                        End If

                    Else
                        ' After a failed read, only these two errors end the wait; any other read
                        ' failure just leads to another pass.
                        If (CType(mLastCommError, CommErrors) = CommErrors.AccessToPortDenied) Then
                            Return False
                        ElseIf (CType(mLastCommError, CommErrors) = CommErrors.ReceiveBufferOverflow) Then
                            Return False
                        End If
                    End If
                Loop

            End SyncLock

        Catch ex As Exception
            TestExHandler.HandleException(ex, True)

        Finally
            ' Runs on every exit, including the early Returns inside the loop.
            mblnReceiveLock = False
        End Try

    End Function

    ''' <summary>
    ''' Detects an echo by rendering the last sent and last received bytes as two-digit hex text and
    ''' comparing the strings. It returns False when nothing has been received or when an exception
    ''' is handled.
    ''' </summary>
    Private Function CoughtFeedBackMsg() As Boolean
        Try
            If (LastReturnedMessage.Count = 0) OrElse (LastReturnedMessage.Count = 0) Then
                Return False
            Else
                Dim Last As String
                Dim byteLastTx() As Byte = LastSentMessage.ToArray
                For x As Integer = 0 To byteLastTx.Length - 1 Step 1
                    ' Pads single-digit values so each byte becomes two characters and a space.
                    ' Example: &H5 becomes "05 ", &H3C becomes "3C ".
                    If (Hex(byteLastTx(x)).ToString.Length = 1) Then
                        Last = Last & "0" & Hex(byteLastTx(x)) & " "
                    Else
                        Last = Last & Hex(byteLastTx(x)) & " "
                    End If
                Next
                Dim lastTX As String = Last

                ' LastReturnedMessage holds the whole filled buffer, so a match needs the
                ' accumulated bytes to equal the sent bytes exactly.
                Dim byteLastRx() As Byte = LastReturnedMessage.ToArray
                Last = ""
                For x As Integer = 0 To byteLastRx.Length - 1 Step 1
                    If (Hex(byteLastRx(x)).ToString.Length = 1) Then
                        Last = Last + "0" & Hex(byteLastRx(x)) & " "
                    Else
                        Last = Last + Hex(byteLastRx(x)) & " "
                    End If
                Next
                Dim lastRX As String = Last

                ' Equal strings mean equal byte sequences, because every byte takes exactly three
                ' characters.
                If lastRX = lastTX Then
                    Return True
                Else
                    Return False
                End If

            End If

        Catch ex As Exception
            HandleExHandler.HandleException(ex, True)
        End Try
    End Function

    ' Receives bytes into a byte array
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Private Function ReceiveBytesFromPorts() As Boolean
        Dim intCount As Integer
        Dim NewBuffer() As Byte
        Dim intReceiveCount As Integer
        Dim intByteCount As Integer

        Try
            ' Nothing is read while comm is cancelled or before the buffer exists.
            If CommCancelled Then Return False
            If ReceiveRaw Is Nothing Then Return False
            If ReceiveRaw.Length = 0 Then Return False

            SyncLock ReceiveRaw.SyncRoot
                Try
                    ' Each port exception is mapped to a CommErrors value that the wait loop
                    ' reacts to.
                    intReceiveCount = oCommport.BytesToRead
                Catch ex2 As InvalidOperationException
                    ' determine if the port is open.
                    RaiseEvent Message("The specified port is not open")
                    SetCommError(CommErrors.CommPortNotOpen)
                    Return False
                Catch ex2 As ArgumentOutOfRangeException
                    RaiseEvent Message("One or more port properties are invalid")
                    SetCommError(CommErrors.InvalidPortParameters)
                    Return False
                Catch ex2 As ArgumentException
                    RaiseEvent Message("The port name does not begin with 'COM' or the file type of the port is not supported")
                    SetCommError(CommErrors.InvalidPortParameters)
                    Return False
                Catch ex2 As IO.IOException
                    RaiseEvent Message("The port does not exist or is in an invalid state")
                    SetCommError(CommErrors.InvalidPortState)
                    Return False
                Catch ex2 As UnauthorizedAccessException
                    RaiseEvent Message("Access is denied to the port")
                    RaiseEvent Message(" - Another program may be occupying the port at this time")
                    ' This handler does not return; intReceiveCount stays 0, so the check below
                    ' returns False.
                    SetCommError(CommErrors.AccessToPortDenied)
                    mblnRxCancelled = True      ' pauses all comm until the end of wait cycle 
                Catch ex2 As Exception
                    RaiseEvent Message(ex2.Message)
                    Return False
                End Try

                ' Nothing waiting counts as a failed read, and the wait loop simply passes again.
                If intReceiveCount = 0 Then Return False
                mblnGettingBytesInProgress = True

                ' Guard set before copying and cleared in Finally, so only one copy runs at a
                ' time.
                If mblnCoughtAnError Then Return False
                mblnCoughtAnError = True

                ReDim NewBuffer(intReceiveCount - 1)

                Try
                    ' Read may return fewer bytes than requested; intByteCount, not
                    ' intReceiveCount, bounds the copy.
                    intByteCount = oCommport.Read(NewBuffer, 0, intReceiveCount)
                Catch ex2 As InvalidOperationException
                    RaiseEvent Message("The specified port is not open")
                    SetCommError(CommErrors.CommPortNotOpen)
                    Return False
                Catch ex2 As ArgumentOutOfRangeException
                    RaiseEvent Message("One or more port properties are invalid")
                    SetCommError(CommErrors.InvalidPortParameters)
                    Return False
                Catch ex2 As ArgumentException
                    RaiseEvent Message("The port name does not begin with 'COM' or the file type of the port is not supported")
                    SetCommError(CommErrors.InvalidPortParameters)
                    Return False
                Catch ex2 As IO.IOException
                    RaiseEvent Message("The port does not exist or is in an invalid state")
                    SetCommError(CommErrors.InvalidPortState)
                    Return False
                Catch ex2 As UnauthorizedAccessException
                    RaiseEvent Message("Access is denied to the port")
                    RaiseEvent Message(" - Another program may be occupying the port at this time")
                    SetCommError(CommErrors.AccessToPortDenied)
                    mblnRxCancelled = True      ' pauses all comm until the end of wait cycle 
                Catch ex2 As Exception
                    RaiseEvent Message(ex2.Message)
                    Return False
                End Try

                Try
                    If intByteCount = 0 Then
                        Return False
                    End If

                    For intCount = 0 To intByteCount - 1
                        ' Stores at most 4000 bytes; on the next byte the buffers are reset and
                        ' ReceiveBufferOverflow ends the wait loop.
                        If (ReceiveCount < 4000) Then
                            ' Put buffer into class receive buffer for processing
                            If (intCount <= NewBuffer.Length - 1) Then
                                ReceiveRaw(ReceiveCount) = NewBuffer(intCount)
                                NewMessage.Add(NewBuffer(intCount))
                                ReceiveCount += 1

                                mintTotalReceivedBytes += 1
                                mintActualDataLength += 1
                            End If
                        Else
                            RaiseEvent Message("<< RECEIVE BUFFER OVERFLOW >>")
                            SetCommError(CommErrors.ReceiveBufferOverflow)
                            ResetCommBuffers()
                            Return False
                        End If
                    Next

                    ' Replaced with the entire filled buffer, not only this read. Example: 3 bytes
                    ' held before and 2 read now give 5 bytes.
                    LastReturnedMessage.Clear()
                    If (ReceiveRaw IsNot Nothing) Then
                        ' Trims a clone so ReceiveRaw keeps its full size for further appends.
                        Dim ReceivedBuffer() As Byte = DirectCast(ReceiveRaw.Clone(), Byte())
                        If ReceiveCount >= 1 Then
                            ReDim Preserve ReceivedBuffer(ReceiveCount - 1)
                            LastReturnedMessage.AddRange(ReceivedBuffer)
                        End If
                    End If
                    Return True

                Catch ex As Exception
                    HandleExHandler.HandleException(ex, True)
                End Try
            End SyncLock

        Catch chk As Exception
            HandleExHandler.HandleException(chk, True)
        Finally
            ' Clears both flags on every exit, including the early Returns after they were set.
            mblnGettingBytesInProgress = False  ' clear LOCK 
            mblnCoughtAnError = False
        End Try
    End Function

    ' Receives bytes into a byte array
    <MethodImpl(MethodImplOptions.Synchronized)> _
    Private Function ReceiveBytesFromTCPBuffer() As Boolean
        Dim bytes As Byte()
        Try

            bytes = TCPClient.TCPreceiveBuffer

            Dim x As String
            If bytes.Length > 0 Then
                For Each Item As Byte In bytes
                    If (Hex(Item).ToString.Length < 2) Then
                        x = x & "0" & Hex(Item) & " "
                    Else
                        x = x & Hex(Item) & " "
                    End If
                Next
            End If

            Dim intReceiveCount As Integer = bytes.Length

            ' With an empty buffer this declares a zero-length array before the check below
            ' returns.
            Dim NewBuffer(intReceiveCount - 1) As Byte
            ' Nothing converts to False for a Boolean return.
            If intReceiveCount = 0 Then Return Nothing
            mblnGettingBytesInProgress = True

            ' Same re-entry guard as the serial reader; this method has no Finally, so the flag is
            ' cleared elsewhere.
            If mblnCoughtAnError Then Return False
            mblnCoughtAnError = True

            Dim intByteCount As Integer
            intByteCount = bytes.Length
            bytes.CopyTo(NewBuffer, 0)

            If intReceiveCount = 0 Then Return False

            Dim intCount As Integer
            For intCount = 0 To intReceiveCount - 1
                ' Same 4000-byte limit and overflow handling as the serial reader.
                If (ReceiveCount < 4000) Then
                    ' Put buffer into class receive buffer for processing
                    If (intCount <= NewBuffer.Length - 1) Then
                        ReceiveRaw(ReceiveCount) = NewBuffer(intCount)
                        NewMessage.Add(NewBuffer(intCount))
                        ReceiveCount += 1

                        mintTotalReceivedBytes += 1
                        mintActualDataLength += 1
                    End If
                Else ' TCP receive buffer overflowed
                    RaiseEvent Message("<< RECEIVE BUFFER OVERFLOW >>")
                    SetCommError(CommErrors.ReceiveBufferOverflow)
                    ResetCommBuffers()
                    Return False
                End If
            Next

            ' LastReturnedMessage again becomes the whole filled buffer, which is what the echo
            ' check compares.
            LastReturnedMessage.Clear()
            If (ReceiveRaw IsNot Nothing) Then
                Dim ReceivedBuffer() As Byte = DirectCast(ReceiveRaw.Clone(), Byte())
                If ReceiveCount >= 1 Then
                    ReDim Preserve ReceivedBuffer(ReceiveCount - 1)
                    LastReturnedMessage.AddRange(ReceivedBuffer)
                End If
            End If
            Return True

        Catch chk As Exception
            HandleExHandler.HandleException(chk, True)
        End Try

    End Function

    ''' <summary>
    ''' Parses ReceiveRaw as one framed reply. It returns True for a heartbeat, an active-stations
    ''' report, a reply to mintLastCommand, or a frame whose FCB bit 0 is clear. It returns False
    ''' when the frame is incomplete, has another source, fails CRC, carries an error, or answers
    ''' another command, so the wait loop keeps reading or retries.
    ''' </summary>
    Private Function AssembleVSXDirectMessages() As Boolean
        Dim lngCRC1, lngCRC2 As Integer 'CRC payload
        Dim aintCommand As Integer
        Dim intRouteCommand As Integer
        Dim intStartAt As Integer = -1
        Dim byteFCB As Integer
        Dim intMsgCmdLength As Integer

        Try
            ' Reset at the start of each parse, so the wait loop's shortfall message uses only
            ' values from this pass.
            mintParseBeginIndex = -1
            mintCummulativeMessageLength = -1
            SyncLock ReceiveRaw.SyncRoot
                ' Trimmed to the filled bytes so Length checks below mean received data. Where the
                ' paths below set ReceiveCount to the trimmed length, that is its previous value,
                ' so the bytes stay and the next read appends after them.
                ReDim Preserve ReceiveRaw(ReceiveCount - 1)
                ParseState = enumParseMSGState.Idle
                ' Stops at ReceiveCount - 3 so the byte two after the start byte is always in
                ' range. Example: 10 bytes scan indices 0 to 7.
                For intParseIndex As Integer = 0 To ReceiveCount - 3        ' Check for characters remaining 
                    If ReceiveRaw(intParseIndex) = HEADER_BYTE_START Then
                        ParseState = enumParseMSGState.HEX3C
                        ' The start byte alone sets HEX3C; a header counts only when the leader
                        ' byte follows at once.
                        If (ReceiveRaw.GetUpperBound(0) >= intParseIndex + 1 AndAlso ReceiveRaw(intParseIndex + 1) = HEADER_BYTE_LEADER) Then     ' Look for C3 in next byte position.
                            ParseState = enumParseMSGState.HEXC3
                            intStartAt = intParseIndex + 2
                            If ReceiveRaw(intParseIndex + 2) = RGB_CONFIRM_HEX Then
                                ParseState = enumParseMSGState.HEX82
                            End If
                            ' The first header pair found wins; anything before it is dropped
                            ' later by StripBeginningBytes.
                            Exit For
                        End If
                    End If
                Next
                System.Windows.Forms.Application.DoEvents()
                If CommCancelled Then Return False
                ' No header yet: the buffer is kept at full size and the caller waits for more
                ' bytes.
                If intStartAt = -1 Then   ' C3 not found, no message, clear buffer
                    ReceiveCount = ReceiveRaw.Length
                    ReDim Preserve ReceiveRaw(4000)
                    Return False
                End If  ' C3 was found, its location is now at intStartAt      ' MsgData length sits 5(6-1),6 from intStartAt
                ' The two length bytes at intStartAt + 5 and + 6 must exist. Example: intStartAt 2
                ' needs Length of at least 9.
                If (intStartAt + 5) + 1 >= ReceiveRaw.Length Then
                    ReceiveCount = ReceiveRaw.Length            ' not enough data bytes on inbound msg, clear the buffer
                    ReDim Preserve ReceiveRaw(4000)                 '     shouldn't happen because it would fail CRC
                    Return False
                End If
                If intStartAt <> -1 Then
                    mintParseBeginIndex = intStartAt
                    ' FCB sits two bytes after intStartAt; its low bit and high nibble decide the
                    ' path below.
                    byteFCB = ReceiveRaw(intStartAt + 2)

                    ' Little-endian 16-bit length: low byte first. Example: &H10 then &H01 gives
                    ' 16 + 256 = 272.
                    intMsgCmdLength = CInt(ReceiveRaw(intStartAt + 5) + ReceiveRaw(intStartAt + 6) * 256)
                    mintCummulativeMessageLength = intMsgCmdLength

                    ' Check for msg length greater than the received data, return until more data is avail
                    If (intMsgCmdLength + 9 + intStartAt > ReceiveRaw.Length) Then
                        ' Too short for the declared length: the bytes are kept and False lets the
                        ' wait loop read more.
                        ReceiveCount = ReceiveRaw.Length        ' not enough data bytes on inbound msg, clear the buffer
                        ReDim Preserve ReceiveRaw(4000)             '     shouldn't happen because it would fail CRC
                        mblnGettingBytesInProgress = False
                        Return False
                    Else
                        ' Msg data length OK and data is all here, so continue
                    End If

                    System.Windows.Forms.Application.DoEvents()
                    If CommCancelled Then Return False

                    ' A second completeness check when both length and FCB are nonzero. Example:
                    ' intStartAt 2 and length 4 need ReceiveCount - 1 to reach 2 + 7 + 4 + 1 = 14,
                    ' i.e. 15 bytes.
                    If (intMsgCmdLength > 0) And (byteFCB > 0) Then
                        If (ReceiveCount - 1) < ((intStartAt + 7) + intMsgCmdLength + 2 - 1) Then
                            Return False
                        End If
                    End If

                    ' Snapshot taken before stripping, so the events report the bytes as received.
                    ReceiveImage = DirectCast(ReceiveRaw.Clone(), Byte())
                    ' Indices used from here on (3, 7, 9) are read from the stripped buffer.
                    StripBeginningBytes(ReceiveRaw, intStartAt)

                    ' FCB analysis
                    If ((byteFCB And &H1) <> 0) Then
                        ' START CRC VALIDATION of the REMAINING MESSAGE
                        If Not ((((byteFCB And &HF0) = &HC0) Or ((byteFCB And &HF0) = &HE0))) Then
                            ' Only high nibbles C and E go on to CRC checking; other sources are
                            ' logged, reported with the True flag, passed to
                            ' IntraDeviceRepeaterOnly, and return False.
                            If ((byteFCB And &HF0) = &HD0) Then
                                RaiseEvent Message("Incoming message sent from PING TEST.")
                            ElseIf ((byteFCB And &HF0) = &HA0) Then
                                RaiseEvent Message("Incoming message sent from CENTRAL.")
                            Else
                                RaiseEvent Message("Incoming message sent from UNRECOGNIZED SOURCE (i.e., unknown FCB).")
                            End If
                            RaiseEvent MessageReceived(ReceiveImage, True)
                            IntraDeviceRepeaterOnly()
                            Return False
                        End If

                        ' This is a return packet that needs CRC check
                        ' CRC calculation commences at STX
                        If Calc16bitChecksum(ReceiveRaw, 0, lngCRC1, lngCRC2, intMsgCmdLength + 2) = False Then
                            RaiseEvent MessageReceived(ReceiveImage, False)
                            RaiseEvent Message("Incomplete incoming message!")
                            ReceiveCount = ReceiveRaw.Length
                            ReDim Preserve ReceiveRaw(4000)
                            mblnGettingBytesInProgress = False
                            Return False
                        End If
                        ' Check calculated CRC with CRC in message
                        If (lngCRC1 = 0) And (lngCRC2 = 0) Then
                            ' Both computed values being zero is treated as a matching CRC.
                            RaiseEvent Message("Response received w/ good CRC")
                        Else
                            ' A CRC mismatch records InvalidCRC and stops continuous operation.
                            RaiseEvent Message("Possible Error: Response Received with Incorrect CRC values")
                            SetCommError(CommErrors.InvalidCRC)
                            RaiseEvent MessageReceived(ReceiveImage, False)
                            RaiseEvent StopContinuous()
                            Return False
                        End If

                        ' Command carries all errors
                        If ReceiveRaw(7) = COMMERROR_HEX Then
                            ' Error number at index 9 plus 200 is the CommErrors value, which is
                            ' why the wait loop treats values above 200 as device errors.
                            SetCommError(CType(ReceiveRaw(9) + 200, CommErrors))
                            RaiseEvent Message("Command Response Error:  " & LastCommError.ToString)
                            RaiseEvent MessageReceived(ReceiveImage, False)
                            Return False
                        End If

                        ' Check for command error response
                        If (ReceiveRaw(7) = COMMERROR_HEX) Then
                            RaiseEvent Message("FF response detected with error number of:  " & ReceiveRaw(9).ToString)
                            RaiseEvent StopContinuous()
                            Return False
                        End If

                        ' Is it a Heartbeat command response (=05H)
                        If ReceiveRaw(7) = &H5 Then
                            ' The address comes from bytes 3 and 4; an FCB of exactly &HC1 gives
                            ' the False flag, and any other accepted FCB gives True.
                            RaiseEvent Message("HEARTBEAT received")
                            aintCommand = TwoBytesToInt(ReceiveRaw, 3)
                            If byteFCB = &HC1 Then
                                RaiseEvent HeartbeatReceived(aintCommand, False)
                            Else
                                RaiseEvent HeartbeatReceived(aintCommand, True)
                            End If
                            IntraDeviceRepeaterOnly()
                            Return True
                        End If

                        ' ACT_STATIONS
                        If (ReceiveRaw(7) = ACT_STATIONS_HEX) Then
                            Dim aActiveStations As structActiveStations
                            ' The station list is decoded from the stripped buffer, and bytes 3
                            ' and 4 give the address passed with it.
                            DecodeActiveStations(ReceiveRaw, aActiveStations)
                            Dim Decoded As Integer = TwoBytesToInt(ReceiveRaw, 3)
                            If byteFCB = &HC1 Then
                                RaiseEvent ReportStations(aActiveStations, Decoded, False)
                            Else
                                RaiseEvent ReportStations(aActiveStations, Decoded, True)
                            End If
                            RaiseEvent MessageReceived(ReceiveImage, False)
                            Return True
                        End If

                        ' Response to the last sent command
                        If ReceiveRaw(7) = mintLastCommand Then
                            ' A reply to the last sent command jumps to the shared success exit.
                            GoTo L040_4
                        End If

                        Try
                            ' Any other command byte is logged with its address and rejected so
                            ' the wait loop can retry.
                            intRouteCommand = TwoBytesToInt(ReceiveRaw, 3)
                            RaiseEvent Message("Received command " & Hex(ReceiveRaw(7)) & "H from Address " & intRouteCommand & ", does not match sent command " & mintLastCommand.ToString)
                        Catch ex As Exception
                            TestExHandler.HandleException(ex, True)
                        End Try
                        Return False                                            ' Command check failed, retry 

                    Else    ' FCB:Bit 0 of the FCB is clear (off)
                        '   Msg contained Status info only, no data
                        RaiseEvent Message("FCB indicates no data contained in message.")
                    End If
' Shared success exit, reached by a matching command or an FCB with bit 0 clear.
L040_4:
                    RaiseEvent MessageReceived(ReceiveImage, False)
                    Return True
                Else
                    RaiseEvent MessageReceived(ReceiveRaw, False)
                    RaiseEvent Message("Incoming data ... non-ACC info")
                    ClearReceiveBuffer()
                    Return False
                End If
            End SyncLock

        Catch chk As Exception
            ' Any exception during parsing rejects the frame.
            TestExHandler.HandleException(chk, True)
            Return False
        Finally
        End Try
    End Function

#End Region

End Class

End Namespace
