Imports System.Threading
Imports System.IO
Imports DraraRen.GlobalUtility

Namespace AccCoreFramework
    Partial Public Class AccCore

#Region "Main Comm Methods"

#Region "***** PHX Support - 2014 - New methods to support ACC CPU=PHX ***************************************************"
        Public Function SetPhoneInfo(ByVal cAddress As Integer, ByVal ByteArr() As Byte) As Boolean
            Dim j As Integer
            Dim ByteLen As Integer
            Try
                ' The first byte is both the command code and the first body byte; the whole
                ' array, including that byte, goes out as the body. An empty or Nothing array
                ' throws and the function returns False.
                j = ByteArr(0)
                ByteLen = ByteArr.Length
                ' The packet width depends on Me.IsMixedVSX, not on the False passed here. A send
                ' that fails or gets no reply returns False before a reply buffer is shown.
                If Not SendMessage(CType(j, ACCCommServer.eACCcommands), cAddress, True, ByteLen, ByteArr, Nothing, CommErrors.NoError, False, ACCCommServer.ePHXcommands.None, False) Then Return False
                If ReceiveRAWmsgOutput IsNot Nothing Then
                    RaiseEvent Message(ArrayToString(ReceiveRAWmsgOutput, 0))
                End If
                Return True
            Catch ex As Exception
                logger.HandleException(ex, True)
                Return False
            End Try
        End Function

#End Region
#End Region

#Region "Overidden Code Methods"

        Public Overloads Sub AddINTRO(ByRef OutPutBuffer() As Byte, ByVal ActualCmd As Integer, ByVal cAddress As Integer, _
                               Optional ByVal CmdLength As Integer = 1, Optional ByVal ResponseRequired As Boolean = True, _
                               Optional ByVal IsPHX As Boolean = False, Optional ByVal IsMixedVSX As Boolean = False)

            ' This function adds an INTRO to the front of the array to be sent

            Try
                If Not IsMixedVSX Then
                    ' Indices 0 to 9 are left for AddPreamble; the header fields start at 10. The
                    ' finished packet is 15 header bytes, then the body, then 2 CRC bytes.
                    ReDim Preserve OutPutBuffer(9) ' Increase Output Buffer from zero to 9
                    AddPreamble(OutPutBuffer, ResponseRequired, IsPHX)

                    ReDim Preserve OutPutBuffer(14)

                    ' VS3/VS4 Protocol Message Preamble (10 bytes)
                    OutPutBuffer(10) = CommIDcode(cAddress, False)    ' Lo byte
                    OutPutBuffer(11) = CommIDcode(cAddress, True)   ' Hi byte
                    ' The length uses two bytes, low first. Example: 300 gives 44 and 1. A
                    ' negative length or one above 65535 overflows the Byte conversion.
                    OutPutBuffer(12) = CmdLength Mod (256)           ' LS part of msg length.
                    OutPutBuffer(13) = CmdLength \ 256             ' MS part of msg length.
                    OutPutBuffer(14) = ActualCmd                   ' The actual software command

                Else
                    ' The mixed header uses a 9-byte preamble, with no PHX flag, in indices 0 to
                    ' 8. The packet is 13 header bytes, the body, and a 1-byte checksum.
                    ReDim Preserve OutPutBuffer(8)   ' Increase Output Buffer from zero to 8
                    AddPreamble(OutPutBuffer, ResponseRequired)
                    ReDim Preserve OutPutBuffer(12)

                    ' VS4D/VS1 Mixed Protocol message Preamble (9 bytes HDR)
                    OutPutBuffer(9) = CommIDcode(doDec2bcd(cAddress), True)
                    ' The address goes in as packed BCD. The second CommIDcode argument is the
                    ' reverse of the branch above, so bytes 9 and 10 hold the pair in the opposite
                    ' order to bytes 10 and 11 there.
                    OutPutBuffer(10) = CommIDcode(doDec2bcd(cAddress), False)
                    ' There is a single length byte, so lengths above 255 wrap; 300 becomes 44.
                    OutPutBuffer(11) = CmdLength Mod (256)           ' LS part of msg length.
                    OutPutBuffer(12) = ActualCmd                   ' The actual software command
                End If

            Catch ex As Exception
                ' Exceptions stop here, including overflow, so the buffer may be only partly built
                ' while the caller goes on to add the body and CRC. The caller's OverflowException
                ' handler never sees these.
                logger.HandleException(ex, True)
            End Try

        End Sub

        Public Overloads Sub AddBODY(ByRef MsgBody() As Byte, ByRef OutputBuffer() As Byte)
            ' Sub to complete adding body of message

            Dim idx As Integer
            Dim idxBase As Integer
            ' The body is appended at the current end. An empty body leaves the length unchanged.
            ' Nothing for either array is logged here, not thrown.
            Try
                ' Determine base index.
                idxBase = OutputBuffer.Length

                ' Increment input to include msgbody
                ReDim Preserve OutputBuffer(OutputBuffer.Length + MsgBody.Length - 1)

                ' Loop, adding body
                For idx = 0 To MsgBody.Length - 1
                    OutputBuffer(idxBase + idx) = MsgBody(idx)
                Next idx
            Catch ex As Exception
                logger.HandleException(ex, True)
            End Try


        End Sub

        Public Overloads Sub AddCRC(ByRef OutputBuffer() As Byte, Optional ByVal IsPHX As Boolean = False, Optional ByVal IsMixedVSX As Boolean = False)
            Dim CRChi As Integer
            Dim CRClo As Integer
            Try
                ' The CRC or checksum covers every byte already in the buffer, so this must run
                ' after the intro and body.
                If Not IsMixedVSX Then
                    ' Calculates CRC and appends to buffer
                    ChecksumCalc(OutputBuffer, CRChi, CRClo, IsPHX)
                    ' Adds CRC to end of output buffer
                    ReDim Preserve OutputBuffer(OutputBuffer.Length + 1)
                    ' The CRC is written high byte first, in the last two positions.
                    OutputBuffer(OutputBuffer.Length - 2) = CRChi
                    OutputBuffer(OutputBuffer.Length - 1) = CRClo
                Else
                    Dim CheckSum As Byte = CalcChecksum(OutputBuffer, False)
                    ' Adds checksum to end of output buffer
                    ReDim Preserve OutputBuffer(OutputBuffer.Length)
                    OutputBuffer(OutputBuffer.Length - 1) = CType(CheckSum, Byte)
                End If
            Catch ex As Exception
                logger.HandleException(ex, True)
            End Try
        End Sub

#End Region   'Overidden Code Sections

#Region "Miscellaneous Methods"

        Private Function Dec2bcdhex(ByVal decval As Integer) As String
            Dim x1 As Integer
            Dim x2 As Integer
            Dim outVal As String

            x1 = Int(decval / 10)
            x2 = decval - (10 * x1)
            x1 = (x1 * 16) And 240
            x2 = x2 And 15

            Return outVal

        End Function

        Private Function doDec2bcd(ByVal dec_num As Integer) As Integer

            ' Function to convert an integer value into packed bcd format
            Dim idx As Integer
            Dim retVal As Integer

            retVal = 0
            ' Only four digits are kept; 12345 becomes 0x2345.
            For idx = 0 To 3
                retVal = retVal >> 4
                ' Each pass shifts the result right one digit and puts the next decimal digit in
                ' bits 12-15. After four passes the units digit sits in bits 0-3. Example: 42
                ' gives 0x2000, 0x4200, 0x0420, then 0x0042.
                retVal = retVal Or ((dec_num Mod 10) << 12)
                dec_num = dec_num \ 10
            Next idx
            Return retVal
        End Function

        Private Function doBCD2Dec(ByVal bcd_num As Integer) As Integer
            ' Function to convert a packed bcd value into an integer
            Dim Result As Long
            ' Each nibble is weighted 1, 10, 100, 1000, so 0x0042 gives 42. Nibbles above 9 are
            ' not rejected (0x00A0 gives 100), and bits above 15 are ignored. A zero argument
            ' skips the block, and the function returns Integer's default of 0.
            If bcd_num <> 0 Then
                Result = bcd_num And 15
                bcd_num = bcd_num \ 16
                Result = Result + 10 * (bcd_num And 15)
                bcd_num = bcd_num \ 16
                Result = Result + 100 * (bcd_num And 15)
                bcd_num = bcd_num \ 16
                Result = Result + 1000 * (bcd_num And 15)

                Return Result
            End If
        End Function


        Private Function ReOpenPort(ByVal cData As ConnectData) As Boolean

            Try
                Dim mOutCommCfg As ConnectData = cData
                RaiseEvent Message("Reconnecting to Port")
                If mOutCommCfg.IsModem() Then
                    ' A modem link with an empty modem string fails without trying to open the
                    ' port. A Nothing string throws, and the function returns the default False.
                    If mOutCommCfg.ModemString.Length > 0 Then
                        Return CBool(OpenPortModem(mOutCommCfg.BaudeRate, mOutCommCfg.ComPort, True, mOutCommCfg.ModemString, False, 295))
                    Else
                        Return False
                    End If
                Else
                    Return CBool(OpenPort(mOutCommCfg.BaudeRate, mOutCommCfg.ComPort, False, False))
                End If

            Catch ex As Exception
                ' After logging, the function returns the default False.
                errLogger.HandleException(ex, True)
            End Try

        End Function


        Public Sub SetModemLockValue(ByVal blnVal As Boolean, ByVal iTimeoutSec As Integer)
            Try
                CommCfg.LockToModem = blnVal
                ' When the lock is turned off, modemLockTime keeps its previous value.
                If blnVal Then
                    ' The timeout is clamped to the range MODEMLOCK_MIN_SEC to MODEMLOCK_MAX_SEC
                    ' before it is stored.
                    If iTimeoutSec < DraraRen.GlobalUtility.MODEMLOCK_MIN_SEC Then iTimeoutSec = CType(DraraRen.GlobalUtility.MODEMLOCK_MIN_SEC, Integer)
                    If iTimeoutSec > DraraRen.GlobalUtility.MODEMLOCK_MAX_SEC Then iTimeoutSec = CType(DraraRen.GlobalUtility.MODEMLOCK_MAX_SEC, Integer)
                    modemLockTime = iTimeoutSec
                    If CommCfg.ConnectType = CommConnectionType.Modem Then
                        'We need to init the Modem Lock Relay
                        SetModemLockTimeDelay()
                    End If
                End If  'blnVal
            Catch ex As Exception
                errLogger.HandleException(ex, True)
            End Try
        End Sub




#End Region


        Private Function SendRAWMessage(ByVal CmdBuffer() As Byte) As Boolean

            Return (If(isTCP = True, TCPSendRAWMessage(CmdBuffer), COMMSendRAWMessage(CmdBuffer)))

        End Function


        Private Function COMMSendRAWMessage(ByVal CmdBuffer() As Byte) As Boolean
            Try
                IsSending = True
                RaiseEvent ACCLEDchange(False, True)
                ' The result stays False unless the Write below completes. Every catch that lacks
                ' its own Return still yields False.
                COMMSendRAWMessage = False

                IsReceiving = False
                ClearReceiveArrays()  ' Start off with a fresh Rx array

                ' Loopback and access-denied state is reset on every send, so flags from an
                ' earlier command are not reported again.
                blnLoopBackDetected = False
                AccessToPortDeniedReported = False
                SendRAWmsgPackets.Clear()
                ReceiveRAWmsgPackets.Clear()

                ' Statistics are counted before the port checks, so sends that fail still add to
                ' _totalBytesSent and _totalPacketsSent.
                If STATS_KeepStats Then
                    Try
                        If CmdBuffer IsNot Nothing Then
                            _totalBytesSent += CmdBuffer.Length
                            _totalPacketsSent += 1
                        End If
                    Catch ex As Exception
                    End Try
                End If

                SendRAWmsgPackets.AddRange(CmdBuffer)  ' Keep the sent command for debug display

                If oCommport.IsOpen = False Then
                    RaiseEvent Message("Port is not open - send message failed.")
                    AccStatusVar = CommErrors.CommPortNotOpen
                    COMMSendRAWMessage = False
                    Exit Function
                End If
                ' This is an EXTRA MAX error checking code to try and detect incorrectly output ports
                If CommCfg.IsModem() AndAlso oCommport.CDHolding = False Then
                    'Attempt Port Recovery  ALWAYS  attempt to go start modem
                    If ReOpenPort(CommCfg) = False Then
                        ' This is reached only when a modem link has lost carrier detect and
                        ' reopening the port failed.
                        RaiseEvent Message("Port is not open - send message failed.")
                        AccStatusVar = CommErrors.CommPortNotOpen
                        COMMSendRAWMessage = False
                        Exit Function
                    End If
                End If

                RaiseEvent Message("COM ATTEMPT: #" & CStr(AttemptCount) & vbCr)

                'Flush output buffer
                oCommport.DiscardOutBuffer()

                'Flush input buffer
                oCommport.DiscardInBuffer()

                ' Ensure minimum delay before proceeding
                delay_ms(100, True)

                ' This discards any bytes that arrived during the 100 ms delay, so stale data is
                ' not taken as part of the reply.
                If oCommport.BytesToRead > 0 Then
                    oCommport.DiscardInBuffer()
                End If


                ' Send out this byte array
                oCommport.Write(CmdBuffer, 0, CmdBuffer.Length)

                COMMSendRAWMessage = True
                RaiseEvent MessageOutgoing(CmdBuffer)

            Catch ioErr As System.InvalidOperationException
                RaiseEvent Message("The specified port is open")
                AccStatusVar = CommErrors.CommPortNotOpen
                Return False

            Catch aErr As System.ArgumentOutOfRangeException
                ' ArgumentOutOfRangeException derives from ArgumentException, so this handler must
                ' stay above the next one.
                RaiseEvent Message("One or more port properties are invalid")
                AccStatusVar = CommErrors.InvalidPortParameters
                Return False

            Catch anErr As System.ArgumentException
                RaiseEvent Message("The port name does not begin with 'COM' or the file type of the port is not supported")
                AccStatusVar = CommErrors.InvalidPortParameters
                Return False

            Catch ioerr2 As System.IO.IOException
                RaiseEvent Message("The port does not exist or is in an invalid state")
                AccStatusVar = CommErrors.InvalidPortState
                Return False

            Catch uae As System.UnauthorizedAccessException
                RaiseEvent Message("Access is denied to the port")
                RaiseEvent Message(" - Another program may be occupying the port at this time")
                AccStatusVar = CommErrors.AccessToPortDenied
                ' There is no Return here; the result is False from the start of the method.
                ' AccessToPortDeniedReported records that this was shown.
                AccessToPortDeniedReported = True

            Catch ex As Exception
                logger.HandleException(ex, True)
                Return False
            Finally
                Try
                    ' This cleanup runs on every path, including the early Exit Function returns.
                    COMMCleanUpGarbageTransmission()
                Catch ex As Exception
                    logger.HandleException(ex, True)
                End Try
            End Try


        End Function

        Public Property LoopBackDeviceDetected As Boolean
            Get
                Return blnLoopBackDetected
            End Get
            Set(ByVal value As Boolean)
                blnLoopBackDetected = value
            End Set
        End Property


        Private Sub ClearReceiveArrays()

            Try
                ClearReceiveBuffer()
                PacketSize = 0
                readIdx = 0
                ' VB array bounds are upper indices, so these buffers hold 1025 and 513 bytes.
                ReceiveBuffer = New Byte(1024) {}
                RxDataBuffer = New Byte(512) {}
                LastRXdataIdxErr = -1
                SilentErrCnt = -1
                PreambleIdx = -1
                HasReceivedPreamble = False
                PreamblewithSKDReceived = False
                PacketCompleteReceived = False
                ' The lists are replaced, not cleared, so a reference taken earlier keeps the old
                ' contents.
                ReceivedPktList = New List(Of Byte)
                COMspecificPkts = New List(Of Byte)
            Catch ex As Exception
                logger.HandleException(ex, True)
            End Try

        End Sub

        Public Property LastReturnedMessage() As List(Of Byte)
            Get
                ' This returns the live list, so LastReturnedMessage.Clear() in COMMSendMessage
                ' empties ReceiveRAWmsgPackets itself.
                Return ReceiveRAWmsgPackets
            End Get
            Set(ByVal value As List(Of Byte))
                ReceiveRAWmsgPackets = value
            End Set
        End Property

        Public Property LastSentMessage() As List(Of Byte)
            Get
                Return SendRAWmsgPackets
            End Get
            Set(ByVal value As List(Of Byte))
                SendRAWmsgPackets = value
            End Set
        End Property
        Public Property TimeoutCounter() As Integer
            Get
                Return m_TimeoutCounter
            End Get
            Set(ByVal value As Integer)
                m_TimeoutCounter = value
            End Set
        End Property

        '---------------------------------------------
        Public Overloads Function SendMessage(ByVal eACC As ACCCommServer.eACCcommands, ByVal cAddress As Integer, _
                                ByVal ResponseRequired As Boolean, ByVal CmdLen As Integer, Optional ByRef MsgBody()  _
                                As Byte = Nothing, Optional ByRef InputBuffer() As Byte = Nothing, Optional ByRef AccStatus As CommErrors = CommErrors.NoError, Optional ByVal IsPHX As Boolean = False, Optional ByVal ePHX As ACCCommServer.ePHXcommands = ACCCommServer.ePHXcommands.None, Optional ByVal IsMixedVSX As Boolean = False) As Boolean
            ' The IsMixedVSX argument is not forwarded; both paths receive Me.IsMixedVSX, so
            ' framing follows the instance setting whatever the caller passes.
            If isTCP = True Then
                Return TCPSendMessage(eACC, cAddress, ResponseRequired, CmdLen, MsgBody, InputBuffer, AccStatus, IsPHX, ePHX, Me.IsMixedVSX)
            Else
                Return COMMSendMessage(eACC, cAddress, ResponseRequired, CmdLen, MsgBody, InputBuffer, AccStatus, IsPHX, ePHX, Me.IsMixedVSX)
            End If
        End Function

        Public Overloads Function COMMSendMessage(ByVal eACC As ACCCommServer.eACCcommands, ByVal cAddress As Integer, _
                                 ByVal ResponseRequired As Boolean, ByVal CmdLen As Integer, Optional ByRef MsgBody() As Byte = Nothing, _
                                 Optional ByRef InputBuffer() As Byte = Nothing, Optional ByRef AccStatus As CommErrors = CommErrors.NoError, Optional ByVal IsPHX As Boolean = False, Optional ByVal ePHX As ACCCommServer.ePHXcommands = ACCCommServer.ePHXcommands.None, Optional ByVal IsMixedVSX As Boolean = False) As Boolean

            '----- Prepare Variables ------

            Dim OutPutBuffer() As Byte 'sPreamble & cAddress & cmd & 2 x LENfield & MsgBody & CRC]

            Dim strReadCmdName As String

            Try

                ClearReceiveArrays()  ' Start off with a fresh Rx array
                ClearLastSentMsg()

                ' Request is accompanied with a two byte field which tells how many bytes of data should be returned to the PC.
                ' For commands not associated with reading database element the second byte of this array should be 0.

                ' **** This code is to handle the two commands where we expect two variable responses...
                ' If generic names are getting returned, try adding a special handler for that command.
                ' If the names are getting returned with with correct SPACE alignment - then do NOT add a
                ' special handler.
                If IsPHX = False Then
                    strReadCmdName = CType(eACC, ACCCommServer.eACCcommands).ToString ' Name associated with command
                    If eACC = ACCCommServer.eACCcommands.GET_COM_MODULE_VERSION_9AH Then  ' Check if command is for read field output
                        strReadCmdName = "GET_COM_MODULE_VERSION_9AH"
                    ElseIf eACC = ACCCommServer.eACCcommands.GET_STATION_EVENTLOG_74H Then
                        ' The event log command needs a body. With MsgBody Nothing this throws
                        ' before anything is sent, and the function returns False after logging.
                        If MsgBody(0) = 1 Then
                            strReadCmdName = "GET_SYSTEM_EVENTLOG_74H"
                        ElseIf MsgBody(0) = 2 Then
                            strReadCmdName = "GET_STATION_EVENTLOG_74H"
                        Else
                            strReadCmdName = "GET_ALARM_EVENTLOG_74H"
                        End If
                    End If
                Else  '' PHX commnad
                    strReadCmdName = CType(ePHX, ACCCommServer.ePHXcommands).ToString ' Name associated with command
                End If
                ' Demo mode returns before a packet is built. Only AccStatusVar is set; the ByRef
                ' AccStatus is left unchanged.
                If CommDemoMode Then
                    AccStatusVar = CommErrors.CommInDemoMode
                    Return False
                End If
                ' Move along for now....
                RaiseEvent MessageBlankLine()
                RaiseEvent Message("--------------- < NEW CMD > ---------------")
                RaiseEvent Message("Sending Command: <" & strReadCmdName & ">, " & " Address: [" & Format(cAddress, "000") & "]")

                ' *******************************************************************************
                ' *** Store current CMD # being processed so we can set state on INTRO msg read
                ' *******************************************************************************
                If IsPHX = False Then
                    ' The command number is stored before sending so the reply parser can set
                    ' state from it.
                    LastCMDSent = CType(eACC, Integer)
                Else
                    LastCMDSent = CType(ePHX, Integer)
                End If

                COMMSendMessage = True  ' Set default to pass.

                ' Add intro and CRC to array...
                If IsPHX = False Then
                    AddINTRO(OutPutBuffer, eACC, cAddress, CmdLen, ResponseRequired, IsPHX, IsMixedVSX)   'cmd = command to SCU.  cmd_len is length of response (0 - 255) cmdlen can reference database
                Else
                    AddINTRO(OutPutBuffer, ePHX, cAddress, CmdLen, ResponseRequired, IsPHX, IsMixedVSX)
                End If
                'cmd = command to SCU.  cmd_len is length of response (0 - 255) cmdlen can reference
                ' database items.


                ' Check if there is a msg body

                If MsgBody IsNot Nothing Then
                    AddBODY(MsgBody, OutPutBuffer)
                End If

                ' The CRC must be added last because it covers the intro and body.
                AddCRC(OutPutBuffer, IsPHX, IsMixedVSX)

                IsSending = True

                If CommCancelled = True Then
                    COMMSendMessage = False
                    Exit Function
                End If

                ' AttemptCount only grows here; it is shown in the COM ATTEMPT message.
                AttemptCount += 1

                If SendRAWMessage(OutPutBuffer) = False Then
                    COMMSendMessage = False
                    ' Clear memory
                    ClearLastSentMsg()
                    RaiseEvent Message("Send message failed.")
                    Exit Function
                End If

                ' This is checked again after the write, because cancellation can happen while
                ' sending.
                If CommCancelled Then   ' Could have been set by CloseComm() call
                    COMMSendMessage = False
                    Exit Function
                End If

                ' Return with no error...
                ' Check if ACC response required
                If ResponseRequired = True Then


                    If ParseReadMessage(OutPutBuffer) Then
                        COMMSendMessage = True
                        ' The reply is handed back only when the caller passes a non-Nothing
                        ' array.
                        If InputBuffer IsNot Nothing Then
                            InputBuffer = ReceiveRAWmsgOutput
                        End If
                    Else  ' No response; report error
                        If LoopBackDeviceDetected = False Then  '' LB flag set in ParseMessage
                            If AccStatusVar = CommErrors.AccessToPortDenied Then
                                ' Signal COMLINKSERVICE to shutdown
                                RaiseEvent PostPortProblemMSG(Me, AccStatusVar)
                            End If
                            LastReturnedMessage.Clear()
                            COMMSendMessage = False
                            RaiseEvent Message("ParseReceive failed of remaining bytes: Count = [" & ReceiveCount & "]: in SendMessage")
                        Else
                            RaiseEvent Message("Looback Device Detected")
                            Dim RxArray() As Byte = CType(ReceiveRAWmsgOutput.Clone(), Byte())
                            ' The copy is cut to the ReceiveCount bytes actually received; a count
                            ' of 0 gives an empty array.
                            ReDim Preserve RxArray(ReceiveCount - 1)

                            RaiseEvent MessageReceived(RxArray, False)  'Output 'received msgs' to main thread
                            COMMSendMessage = False
                        End If
                    End If

                    ' AccStatus is written only here, when a response was required and the send
                    ' succeeded.
                    AccStatus = AccStatusVar
                Else
                    RaiseEvent Message("OK - this command does not expect a response.")
                End If


            Catch ovErr As System.OverflowException
                ' Overflow returns False without logging.
                COMMSendMessage = False
            Catch ex As Exception
                COMMSendMessage = False
                logger.HandleException(ex, True)

            Finally
                Try
                    ' The LED reset, the clearing of the last sent message and IsSending = False
                    ' run on every exit, including the demo-mode return.
                    RaiseEvent ACCLEDchange(False, False)
                Catch ex As Exception
                End Try
                ClearLastSentMsg()
                IsSending = False



            End Try




        End Function
        Private Function TCPSendMessage(ByVal eACC As ACCCommServer.eACCcommands, ByVal cAddress As Integer, _
                               ByVal ResponseRequired As Boolean, ByVal CmdLen As Integer, Optional ByRef MsgBody() As Byte = Nothing, _
                                Optional ByRef InputBuffer() As Byte = Nothing, Optional ByRef AccStatus As CommErrors = CommErrors.NoError, Optional ByVal IsPHX As Boolean = False, Optional ByVal ePHX As ACCCommServer.ePHXcommands = ACCCommServer.ePHXcommands.None, Optional ByVal IsMixedVSX As Boolean = False) As Boolean


            '----- Prepare Variables ------

            Dim OutPutBuffer() As Byte 'sPreamble & cAddress & cmd & 2 x LENfield & MsgBody & CRC]
            Dim flgErrorOccurance As Boolean
            Dim NumTries As Integer

            Dim strReadCmdName As String

            Try
                ' The timer is stopped first so a timeout left over from an earlier command cannot
                ' end this one.
                tcpTimer.Enabled = False


                ' Request is accompanied with a two byte field which tells how many bytes of data should be returned to the PC.
                ' For commands not associated with reading database element the second byte of this array should be 0.

                ' **** This code is to handle the two commands where we expect two variable responses...
                ' If generic names are getting returned, try adding a special handler for that command.
                ' If the names are getting returned with with correct SPACE alignment - then do NOT add a
                ' special handler.
                If IsPHX = False Then
                    strReadCmdName = CType(eACC, ACCCommServer.eACCcommands).ToString ' Name associated with command
                    If eACC = ACCCommServer.eACCcommands.GET_COM_MODULE_VERSION_9AH Then  ' Check if command is for read field output
                        strReadCmdName = "GET_COM_MODULE_VERSION_9AH"
                    ElseIf eACC = ACCCommServer.eACCcommands.GET_STATION_EVENTLOG_74H Then
                        If MsgBody(0) = 1 Then
                            strReadCmdName = "GET_SYSTEM_EVENTLOG_74H"
                        ElseIf MsgBody(0) = 2 Then
                            strReadCmdName = "GET_STATION_EVENTLOG_74H"
                        Else
                            strReadCmdName = "GET_ALARM_EVENTLOG_74H"
                        End If
                    End If
                Else  '' PHX commnad
                    strReadCmdName = CType(ePHX, ACCCommServer.ePHXcommands).ToString ' Name associated with command
                End If
                If CommDemoMode Then
                    AccStatusVar = CommErrors.CommInDemoMode
                    Return False

                End If
                ' Move along for now....
                RaiseEvent MessageBlankLine()
                RaiseEvent Message("--------------- < NEW CMD > ---------------")
                RaiseEvent Message("Sending Command: <" & strReadCmdName & ">, " & " Address: [" & Format(cAddress, "000") & "]")

                If IsPHX = False Then
                    LastCMDSent = CType(eACC, Integer)
                Else
                    LastCMDSent = CType(ePHX, Integer)
                End If

                TCPSendMessage = True  ' Set default to pass.

                ' Add intro and CRC to array...
                If IsPHX = False Then
                    AddINTRO(OutPutBuffer, eACC, cAddress, CmdLen, ResponseRequired, IsPHX, IsMixedVSX)   'cmd = command to SCU.  cmd_len is length of response (0 - 255) cmdlen can reference database
                Else
                    AddINTRO(OutPutBuffer, CType(ePHX, Integer), cAddress, CmdLen, ResponseRequired, IsPHX, IsMixedVSX)
                End If
                'cmd = command to SCU.  cmd_len is length of response (0 - 255) cmdlen can reference
                ' database items.


                ' Check if there is a msg body

                If MsgBody IsNot Nothing Then
                    AddBODY(MsgBody, OutPutBuffer)
                End If

                AddCRC(OutPutBuffer, IsPHX, IsMixedVSX)

                If CommCancelled = True Then
                    TCPSendMessage = False
                    Exit Function
                End If
                ' Variable retry attempts
                If TCPattempts < 1 Then TCPattempts = 1


                ' TCPattempts was raised to at least 1 in place above, so the shared field
                ' itself changes.
                flgRetryFlag = False
                For NumTries = 1 To TCPattempts
                    TCPClearLastSentMsg()
                    If NumTries > 1 Then
                        RaiseEvent Message("TCP send retry - attempt #" & NumTries)
                        RaiseEvent TCPRetry()
                        flgRetryFlag = True
                    Else
                        flgRetryFlag = False
                    End If
                    flgMessageCompleted = False
                    If TCPSendRAWMessage(OutPutBuffer) = False Then
                        TCPSendMessage = False
                        ClearLastSentMsg()

                        RaiseEvent Message("Send message failed.")
                        Exit Function
                    End If

                    If CommCancelled Then   ' But could have been set by CloseComm() call
                        TCPSendMessage = False
                        Exit Function
                    End If

                    ' Every try waits 15 seconds, and m_TimeoutSec is overwritten each time.
                    m_TimeoutSec = 15
                    tcpTimer.Interval = m_TimeoutSec * 1000
                    tcpTimer.Enabled = True

                    ' Nothing in this loop sets flgMessageCompleted or
                    ' mtcpBlnTimedOut, so it ends only when another handler sets one
                    ' of them or delay_ms throws.
                    While flgMessageCompleted = False
                        Try
                            delay_ms(0, True)

                            ' Check Timer Object for reaching timeout
                            If mtcpBlnTimedOut = True Then
                                Exit While
                            End If
                        Catch kErr As System.Exception
                            ' exit loop for all ABORT reasons / errors
                            flgErrorOccurance = True
                            Exit While
                        End Try

                    End While
                    tcpTimer.Enabled = False

                    If flgErrorOccurance = True Then
                        RaiseEvent Message("Error detected in TCP wait loop.")
                        If NumTries < TCPattempts Then
                            ' On a try that is not the last, the flags are cleared and the packet
                            ' is resent. On the last try, TCPtimeoutEv is raised and the
                            ' function returns False.
                            GoTo SkipCheckIfMsgWasCompleted
                        Else
                            RaiseEvent TCPtimeoutEv()
                            TCPSendMessage = False
                            Exit Function
                        End If

                    End If

                    'See if we Timed Out ...
                    If mtcpBlnTimedOut = True Then
                        RaiseEvent Message("No response. Message timeout reached.")
                        TCPClearLastSentMsg()
                        If NumTries < TCPattempts Then
                            GoTo SkipCheckIfMsgWasCompleted
                        Else
                            RaiseEvent TCPtimeoutEv()
                            TCPSendMessage = False
                            Exit Function
                        End If

                    End If

                    ' Only flgMsgHasCompleted ends the retries early, and it is a different flag
                    ' from the flgMessageCompleted that the wait loop polls. If the wait loop ends
                    ' with flgMsgHasCompleted still False, the next try sends the packet again.
                    If flgMsgHasCompleted = True Then
                        Exit For
                    End If



SkipCheckIfMsgWasCompleted:
                    ' Clear status flags
                    flgErrorOccurance = False
                    flgMessageCompleted = False
                    mtcpBlnTimedOut = False
                Next
                ' Return with no error...
                ' Check if ACC response required
                If ResponseRequired = True Then
                    If Not InputBuffer Is Nothing Then
                        InputBuffer = ReceiveRAWmsgOutput
                    End If
                Else
                    RaiseEvent Message("OK - this command does not expect a response.")
                End If

                ' This is True even when the last try ended without flgMsgHasCompleted. AccStatus
                ' is never written on the TCP path.
                TCPSendMessage = True

            Catch ovErr As System.OverflowException
                TCPSendMessage = False

            Catch ex As Exception
                TCPSendMessage = False
                logger.HandleException(ex, True)

            Finally
                Try


                    ClearLastSentMsg()
                    flgMessageCompleted = False
                    ' Clearing the flags here stops a timeout or completion from this command
                    ' carrying into the next one.
                    mtcpBlnTimedOut = False
                    tcpTimer.Enabled = False
                    flgRetryFlag = False

                Catch ex As Exception
                End Try
            End Try


        End Function

        Private Function TCPSendRAWMessage(ByVal CmdBuffer() As Byte) As Boolean
            Try

                ' Sub to output send message
                If TCPClient Is Nothing Then
                    ' If TCPClient is still Nothing after this call, isConnected throws, and the
                    ' function returns False after logging.
                    connectTCP()  ' Future reconnect and preserve instance
                End If

                ' Bytes are counted before the connection check, so attempts made while
                ' unconnected are included.
                If STATS_KeepStats Then
                    Try
                        If CmdBuffer IsNot Nothing Then
                            _totalBytesSent += CmdBuffer.Length
                            _totalPacketsSent += 1
                        End If
                    Catch ex As Exception
                    End Try
                End If

                If Not TCPClient.isConnected Then
                    Return False
                End If

                TCPClient.SendData(CmdBuffer)

                'Tell everyone
                RaiseEvent MessageOutgoing(CmdBuffer)
                RaiseEvent ACCLEDchange(False, True)  'flash green

                Return True

            Catch kErr As TCPNotConnectedException
                RaiseEvent Message("ERROR: The TCP connection is not open.")
                Return False

            Catch ex As Exception
                ' There is no Return after logging, so the function yields the default False.
                logger.HandleException(ex, False)

            Finally
                Try
                    ' The COMM cleanup also runs after TCP sends.
                    COMMCleanUpGarbageTransmission()
                Catch ex As Exception
                    logger.HandleException(ex, True)
                End Try
            End Try


        End Function


    End Class

End Namespace
