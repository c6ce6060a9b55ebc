Imports L337Toolkit
Imports DraraRen.GlobalUtility

Namespace AccCoreFramework
''' <summary>
''' The state and helpers of the message layer that the other AccCore pieces use and do not hold.
''' A packet to a controller is: 5 sync bytes, 3C C3, destination, control byte, FCB, address
''' (low, high), length (low, high; the command byte plus the body), command, body, CRC (high, low).
''' A reply starts the same way after 3C C3; its CRC makes the CRC over the whole frame zero.
''' </summary>
Partial Public Class AccCore

#Region "Send/receive state"
    Private logger As UnexpectedExceptionHandler
    Private errLogger As UnexpectedExceptionHandler
    Private SendRAWmsgPackets As New List(Of Byte)
    Private ReceiveRAWmsgPackets As New List(Of Byte)
    Private ReceiveRAWmsgOutput() As Byte
    Private ReceivedPktList As New List(Of Byte)
    Private COMspecificPkts As New List(Of Byte)
    Private RxDataBuffer() As Byte
    Private AccessToPortDeniedReported As Boolean
    Private blnLoopBackDetected As Boolean
    Private AttemptCount As Integer
    Private IsSending As Boolean
    Private IsReceiving As Boolean
    Private PacketSize As Integer
    Private readIdx As Integer
    Private LastRXdataIdxErr As Integer
    Private SilentErrCnt As Integer
    Private PreambleIdx As Integer
    Private HasReceivedPreamble As Boolean
    Private PreamblewithSKDReceived As Boolean
    Private PacketCompleteReceived As Boolean
    Private flgRetryFlag As Boolean
    Private flgMessageCompleted As Boolean
    Private flgMsgHasCompleted As Boolean
    Private m_TimeoutSec As Integer
    Private m_TimeoutCounter As Integer
#End Region

    ' The last comm error, as set through SetCommError
    Private Property AccStatusVar() As CommErrors
        Get
            Return _lastError
        End Get
        Set(ByVal value As CommErrors)
            SetCommError(value)
        End Set
    End Property

    ' The command a reply must carry
    Private Property LastCMDSent() As Integer
        Get
            Return mintLastCommand
        End Get
        Set(ByVal value As Integer)
            mintLastCommand = value
            PING_MSG = value
        End Set
    End Property

    ' Settings of the current connection: modem, serial port or TCP
    Private ReadOnly Property CommCfg() As ConnectData
        Get
            If mconnData IsNot Nothing Then Return mconnData
            If _serialConnectData IsNot Nothing Then Return _serialConnectData
            If _connectData Is Nothing Then _connectData = New ConnectData
            Return _connectData
        End Get
    End Property

    Private Sub InitFields()
        logger = _exHandler : errLogger = _exHandler : exHandler = _exHandler : eh = _exHandler
        UnhandledException = _exHandler : CoreExceptionHandler = _exHandler : SerialExceptionHandler = _exHandler
        HandleExHandler = _exHandler : TestExHandler = _exHandler
        mExceptionHandler = _exHandler : mCommExceptionHandler = _exHandler
        InitCRCTable()
        ChecksumTable = _crcTable
        SYNC_BYTE = ENQ_VSX
        HEADER1 = &H3C : HEADER2 = &HC3
        HEADER_BYTE_START = HEADER1 : HEADER_BYTE_LEADER = HEADER2
        MsgStartByte1 = HEADER1 : MsgStartByte2 = HEADER2
        CNTL_BYTE = 0
        ITERATIONS = MAX_COMM_RETRIES
        IDLETIME = _commTimeOut
        MyLock = New Object : SerialLock = New Object
        NewMessage = New List(Of Byte)
        ReceiveRaw = New Byte(4000) {}
        ReceiveBuffer = New Byte(4000) {}
        TCPreceivedBytes = New List(Of Byte) : TCPMessageBody = New List(Of Byte)
        ReadyForTCPParsing = True : ReadyForSerialParsing = True
    End Sub

    ' The 10-byte preamble (9 bytes for mixed VSX) in front of the address
    Private Sub AddPreamble(ByRef OutPutBuffer() As Byte, ByVal ResponseRequired As Boolean, Optional ByVal IsPHX As Boolean = False)
        If OutPutBuffer.Length = 9 Then
            BuildMVSXTCPHeader(OutPutBuffer, ResponseRequired)
        Else
            BuildTCPHeaderandDestINFO(OutPutBuffer, ResponseRequired, IsPHX)
        End If
    End Sub

    Private Function CommIDcode(ByVal cAddress As Integer, ByVal HighByte As Boolean) As Byte
        If HighByte Then Return CByte((cAddress >> 8) And 255)
        Return CByte(cAddress And 255)
    End Function

    Public Function IntToThreeBytes(ByVal Value As Integer) As Byte()
        Return New Byte() {CByte(Value And 255), CByte((Value >> 8) And 255), CByte((Value >> 16) And 255)}
    End Function

    ''' <summary>
    ''' Waits for the reply to the packet just sent. The port's DataReceived handler assembles and
    ''' checks it; a rejected reply (bad CRC, error response) ends the wait at once.
    ''' </summary>
    Private Function ParseReadMessage(ByVal OutPutBuffer() As Byte) As Boolean
        Dim waited As Integer = 0
        Do
            If PacketCompleteReceived Then Return True
            If CommCancelled OrElse LoopBackDeviceDetected Then Return False
            If AccStatusVar <> CommErrors.NoError Then Return False
            If waited >= CommTimeOut Then
                AccStatusVar = CommErrors.NoResponse
                Return False
            End If
            delay_ms(10, True)
            waited += 10
        Loop
    End Function

    ' A checked frame is in ReceiveRaw (from the byte after 3C C3): if it answers the last
    ' command, hand it to the waiting sender
    Private Sub HandleParsedSerialMessage()
        Dim cmdIdx As Integer = If(IsMixedVSX, 5, 7)
        If ReceiveRaw.Length <= cmdIdx OrElse ReceiveRaw(cmdIdx) <> LastCMDSent Then Return
        ReceiveRAWmsgOutput = CType(ReceiveRaw.Clone(), Byte())
        PacketCompleteReceived = True
        flgMsgHasCompleted = True
        flgMessageCompleted = True
    End Sub

    ' A TCP reply to the last command: hand it to TCPSendMessage
    Private Sub TCPReplyReceived() Handles Me.IncomingMsgReceived
        If leftOverByteArray IsNot Nothing AndAlso leftOverByteArray.Length > 7 AndAlso leftOverByteArray(7) = LastCMDSent Then
            ReceiveRAWmsgOutput = CType(leftOverByteArray.Clone(), Byte())
            flgMsgHasCompleted = True
            flgMessageCompleted = True
        End If
    End Sub

    ' Mixed VSX frames in the serial buffer
    Private Function AssembleVSX1000Msgs() As Boolean
        Dim bytes() As Byte = CType(ReceiveRaw.Clone(), Byte())
        ReDim Preserve bytes(ReceiveCount - 1)
        If Not ACC_MVSX_RES_ParseTCPMessage(bytes) Then Return False
        ReceiveRaw = CType(leftOverByteArray.Clone(), Byte())
        Return True
    End Function

    ' The error code of an error response (command FF) is its byte 9, stored offset by 200
    Private Sub GetLastCommError()
        Dim idx As Integer = If(IsMixedVSX, 7, 9)
        If leftOverByteArray IsNot Nothing AndAlso leftOverByteArray.Length > idx Then
            SetCommError(CType(leftOverByteArray(idx) + 200, CommErrors))
        End If
    End Sub

    Private Sub CleanUpAccCoreVars()
        RCVstate = enumParseMSGState.Idle
        IncomingMessageCompleted = False
        SerialCommandPending = False
    End Sub

    Private Sub ClearLastSentMsg()
        SendRAWmsgPackets.Clear()
    End Sub

    Private Sub TCPClearLastSentMsg()
        ClearLastSentMsg()
        flgMsgHasCompleted = False
        ReceiveRAWmsgOutput = Nothing
    End Sub

    Private Sub ClearComDriverBuffers()
        If oCommport IsNot Nothing AndAlso oCommport.IsOpen Then
            oCommport.DiscardInBuffer()
            oCommport.DiscardOutBuffer()
        End If
    End Sub

    ' Empties the serial receive buffer and its parse state for the next reply
    Private Sub ClearReceiveBuffer()
        SyncLock MyLock
            ReceiveRaw = New Byte(4000) {}
            ReceiveCount = 0
            NewMessage.Clear()
            mintParsingIteration = 0
            mblnGotStartByte = False
            PacketCompleteReceived = False
            SetCommError(CommErrors.NoError)
        End SyncLock
    End Sub

    Private Sub ResetCommBuffers()
        ClearComDriverBuffers()
        ClearReceiveBuffer()
    End Sub

    ' A frame from another device (or a heartbeat) was taken off the line: wait for the next one
    Private Sub IntraDeviceRepeaterOnly()
        ReceiveCount = 0
        ReceiveRaw = New Byte(4000) {}
    End Sub

    Private Sub COMMCleanUpGarbageTransmission()
        IsSending = False
    End Sub

    Private Sub WaitForModemReset()
        Delay_MS(1000, True)
    End Sub

End Class
End Namespace
