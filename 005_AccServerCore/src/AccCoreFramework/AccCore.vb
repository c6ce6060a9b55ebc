' Holds the state and setup of a communication core that talks to stations over either a TCP
' client or a serial port, chosen by the constructor's TCP flag. In TCP mode the constructor
' builds an ACCTCPClient and wires its byte event. In serial mode it configures the port and the
' receive and modem-lock timers, and attaches DataReceived. connectTCP rebuilds the client from
' the IP, port and GPRS proxy properties, so those properties must be set before it is called.
' CustomCommand splits a caller's byte array into a command byte and a payload, passes them to
' SendMessage, and in superman mode then reports the trimmed _readBuffer as text.
Option Explicit On
Imports System
Imports Microsoft.VisualBasic
Imports System.Timers
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Threading
Imports System.Environment
Imports L337Toolkit
Imports System.Net
Imports DraraRen
Imports DraraRen.GlobalUtility




Namespace AccCoreFramework
Partial Public Class AccCore

#Region "Events "

    Public Event ACCLEDchange As ACCLEDchangeEventHandler
    Public Event HeartbeatReceived As HeartbeatReceivedEventHandler
    Public Event StationsOnReceived As StationsOnReceivedEventHandler
    Public Event Waiting As WaitingEventHandler
    Public Event TCPconnectionUnexpectedlyClosed As TCPconnectionUnexpectedlyClosedEventHandler
    Public Event TCPparseErrorDetected As TCPparseErrorDetectedEventHandler
    Public Event TCPRetry As TCPRetryEventHandler
    Public Event TCPRetrySuccessful As TCPRetrySuccessfulEventHandler
    Public Event TCPtimeoutEv As TCPtimeoutEvEventHandler
    Public Event IncomingMsgReceived As IncomingMsgReceivedEventHandler

#End Region

#Region "Constant Parameters"

    Dim _commCancelled As Boolean
    Dim _msgFrameCount As Integer 'Which Data Frame is this (Large Number of messages different frames)
    Dim _readBuffer() As Byte
    Dim Packet() As Byte
    ''' <summary>
    ''' VB array bounds are upper indexes, so this frame holds 1025 bytes; _workBuffer below holds
    ''' 513.
    ''' </summary>
    Dim _dataFrame(1024) As Byte
    Dim _workBuffer(512) As Byte
    Dim Receiving As Boolean 'trying to catch a message coming accross
    Dim _rcvPacketCount As Integer = 0
    Dim _bytesLeftToProcess As Integer = 0
    Dim _customModemInitValue As String
    Dim _rcvByteCount As Integer
    ''' <summary>
    ''' Replaced by the constructor in superman TCP mode and by ResetExHandler, so each endpoint can
    ''' get its own handler name.
    ''' </summary>
    Dim _exHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("AccCore")
    Dim _isContinuousInterrupt As Boolean = False
    Private Const MAX_ERROR_RATE As Integer = 10
    Dim _receivedAcknowledgement As Boolean = False

#End Region

#Region "Serial Port Objects"
    Private Const COMMAND_ACK As Integer = 2
    Private Const COMMAND_NAK As Integer = 1

    Private WithEvents _modemLockTmr As System.Timers.Timer

    Dim _canceled As Boolean = False
    ''' <summary>
    ''' CInt rounds MODEMLOCK_MAX_SEC to a whole number of seconds when it is not already an
    ''' integer.
    ''' </summary>
    Dim _lockModemTimeSec As Integer = CInt(GlobalUtility.MODEMLOCK_MAX_SEC) 'Setting modemLockTime
    Dim _rawStartIdx As Integer
#End Region

#Region "TCP/IP"
    Dim _isTCP As Boolean = False

    ' tcp communications handles
    Private WithEvents TCPClient As ACCTCPClient
#End Region

#Region "Runtime Properties"

    Dim _acctcpAddress As IPAddress
    ''' <summary>
    ''' Port 78 stays in use until IPPort is set; InitTCPClient and connectTCP both read this field.
    ''' </summary>
    Dim _acctcpPort As Integer = 78
    Dim _tcpReceived As Boolean
    Dim _tcpTimedOut As Boolean
    Dim _acctcpTimeOutInterval As Integer
    Dim _tcpAttempts As Integer
    Dim _waiting As Boolean

    ''' <summary>
    ''' Created at field initialization, so this timer exists in both serial and TCP mode.
    ''' </summary>
    Private WithEvents tcpTimer As New System.Timers.Timer

    Dim _acctcpGPRSProxyAddr As IPAddress
    Dim _acctcpGPRSProxyPort As Integer
    Dim _acctcpGPRSUseproxy As Boolean
    Dim _proxyDelay As Integer = 2000
    Dim _acctcpGPRSurl As String
#End Region

#Region "Other Properties"
    Dim GPRSProxyActive As Boolean = False
    Dim _isMixedVSX As Boolean
    Dim _isSuperman As Boolean
    Dim _vsxMixedID As Integer
    Dim modemInitStr() As Byte 'Holds answer string

    Private stopReceiveTimer As Boolean
#End Region

#Region "Fields - Fields"

    Private fullyConnected As Boolean
    Dim KeyGen As ProxyKeyGen.ProxyKeyGenerator = New ProxyKeyGen.ProxyKeyGenerator
    ''' <summary>
    ''' A second handler, used by connectTCP and CustomCommand; ResetExHandler replaces only
    ''' _exHandler, not this one.
    ''' </summary>
    Dim _uex As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("AccCore", True)
#End Region

#Region "Port Objects"
    ''' <summary>
    ''' Created at field initialization in both modes; InitPort discards it and creates a fresh
    ''' instance, and both the constructor and InitPort attach DataReceived with AddHandler.
    ''' </summary>
    Friend WithEvents oCommport As New System.IO.Ports.SerialPort
    Private WithEvents ReceiveTimer As New System.Timers.Timer
#End Region

#Region "Main Messaging Class Properties"

    '----------------  Message Receive  ------------------------
    Dim _msBuffer As System.Collections.Generic.List(Of Byte) = New List(Of Byte)

    Dim _errLogFILE As String = ProgramPaths.DataPathName() & "\CommServerDebug.log" 'name of log file
    Dim _lastError As CommErrors
    Dim acknowledged As Boolean
    Dim _srMessage As Boolean
    Dim errLogWriter As System.IO.StreamWriter

    Dim _receiveStream As System.Collections.Generic.List(Of Byte) = New List(Of Byte)
    Dim _logStream As System.Collections.Generic.List(Of Byte) = New List(Of Byte)
    Dim _bcd As Integer
    Dim _bcdList() As Integer

#End Region

#Region "Declaration of Charactors for Receive String Parsing "
    ''' <summary>
    ''' Hex gives the hexadecimal text and CInt parses it back as decimal text; for single digits 0
    ''' to 9 both texts match, so Hex(6) gives "6" and ACK holds 6, while IS_ZERO, IS_NOT_ZERO and
    ''' STX hold 0, 1 and 2.
    ''' </summary>
    Dim IS_ZERO As Integer = CInt(Hex(0))
    Dim IS_NOT_ZERO As Integer = CInt(Hex(1))
    Dim STX As Integer = CInt(Hex(2))
    Dim ACK As Integer = CInt(Hex(6))
    ''' <summary>
    ''' The broadcast address equals MAX_BYTE_VALUE, which is 255.
    ''' </summary>
    Dim _broadcastAddress As Integer = MAX_BYTE_VALUE
    Dim _heartbeatIntervalSec As Integer = 60
    Dim _maxStations As Integer = 195
#End Region

#Region "Declaration of Embedded Program Constants for AccCore class"

    Private Const PACKET_HEADER_BYTES As Integer = 9
    Private Const RESPONSE_HEADER_BYTES As Integer = 7
    Private Const PACKET_TYPE_BITPOS As Integer = 4
    Private Const MAX_STATION_FUNCTION As Integer = 7
    Private Const OVERHEAD_BYTES As Integer = 5
    Private Const MAX_COMM_RETRIES As Integer = 5
    Private Const EXTENDED_COMMAND As Integer = 114
    Private Const MAX_BYTE_VALUE As Integer = 255
    Private Const HIGH_BIT_MASK As Integer = 128
    Private Const STATUS_REQUEST_COMMAND As Integer = 130
    Private Const STATUS_RESPONSE_COMMAND As Integer = 132
    Private Const VERSION_REQUEST_COMMAND As Integer = 169
    Private Const VERSION_RESPONSE_COMMAND As Integer = 161
    Private Const ONE_SECOND_MS As Integer = 1000
    Private Const HALF_SECOND_MS As Integer = 500

    ' Constants used when receiving a broadcast message to all stations
    Private Const ORIGINATION_TYPE_BROADCAST As Integer = 2
    Private Const ORIGINATION_TYPE_STATION_RESPONSE As Integer = 1

    Private Const MAX_PREAMBLE_PENDING As Integer = 5
    Private Const PREAMBLE_DELAY_SEC As Integer = 4
    Private Const CR As Integer = 13
    ''' <summary>
    ''' Equals PREAMBLE_DELAY_SEC times ONE_SECOND_MS: 4 × 1000 = 4000.
    ''' </summary>
    Private Const PREAMBLE_DELAY_MS As Integer = 4000
    ''' <summary>
    ''' Sizes _readBuffer in the constructor's Finally block; ReDim with 4000 as the upper bound
    ''' gives 4001 bytes.
    ''' </summary>
    Private Const SERVER_READ_SIZE_TCP As Integer = 4000

    ' PACKET CONSTANTS
    Private Const PACKET_DEPLOYMENT_TYPE As Integer = 8
    Private Const PROP_SIGN_ACCMASTER As Integer = 9
    Private Const ADDRESS_TYPE_BITPOS As Integer = 4
    Private Const MIN_RESPONSE_LENGTH As Integer = 14
    Private Const MIN_PACKET_LENGTH As Integer = 12
    Private Const MAX_DATA_BYTES As Integer = 1940

#End Region

#Region "Port Declarations & Properties"

    Dim _baudRate As Integer = 4800
    Dim _port As Integer
    Dim _portType As ACCCommServer.ePortType = ACCCommServer.ePortType.NotSpecified
    Dim _modemConnectAt As String
    Dim _commRetries As Integer = 3
    Dim _commTimeOut As Integer = 3000

    Dim sending As Boolean
    Dim CustomWrite As Boolean 'Is custom write being performed
    Dim CustomModemInit As Boolean 'is custom modem init being performed
    Dim rStream As System.Collections.Generic.List(Of Byte) = New List(Of Byte)
    Dim throwAwayByte As Byte

#End Region

#Region "Message Send/Receive Variables"
    Dim _lastAddress As Integer = -1
    Dim _lastCommand As Integer = -1
    Dim _lastStationFunction As Integer = -1
    Dim ReceivedCount As Integer   'Holds the number of bytes received from the serial port
    Dim ModemLockTimeCount As Integer 'Holds modem lock timer count

    Dim VBF As Boolean
    Dim VPF As Boolean
    Dim VCF As Boolean
    Dim VTF As Boolean

    Dim ModemLockTimeSeconds As Integer  'Holds modem lock timer interval, seconds
    Dim _modemResponses As ACCCommServer.ModemResponses

    Dim _totalBytesSent As Integer
    Dim _totalBytesReceived As Integer
    Dim _totalPacketsSent As Integer
    Dim _totalMessagesReceived As Integer

    Dim _synchronizingObject As Object
    Private bKeepStats As Boolean = True
#End Region

#Region "Message Events"

    Public Event MessageBlankLine As MessageBlankLineEventHandler
    Public Event Message As MessageEventHandler
    Public Event MessageReceived As MessageReceivedEventHandler
    Public Event MessageOutgoing As MessageOutgoingEventHandler
    Public Event MessageReceivedRaw As MessageReceivedRawEventHandler

    Public Event StopContinuous As StopContinuousEventHandler
    Public Event IncrementTransmissionCounter As IncrementTransmissionCounterEventHandler
    Public Event ReportStations As ReportStationsEventHandler
    Public Event PostMessageToStatusWindow As PostMessageToStatusWindowEventHandler
    Public Event PostModemCmd As PostModemCmdEventHandler
    Public Event PostModemDialCmd As PostModemDialCmdEventHandler
    Public Event PostPortProblemMSG As PostPortProblemMSGEventHandler
    Public Event PostDisconnect As PostDisconnectEventHandler
    Public Event ForcedDisconnect As ForcedDisconnectEventHandler

#End Region

#Region "Receive Message Variables"

    Dim LockingObjectTCP As Object = New Object
    Dim _receiveFailure As Boolean
    Dim _transmissionCounter As Integer
    Dim _parseState As enumParseMSGState = enumParseMSGState.Idle
    Dim _connectData As GlobalUtility.ConnectData
    Dim _incomingMessage As String = ""

#End Region

    '------------------------------------------ AccCore Constructor -------------------------------------------
    Sub New(Optional ByVal tcpPort As Integer = 0, Optional ByVal localAddr As String = "127.0.0.1", Optional ByVal TCP As Boolean = False, Optional ByVal IsSuperman As Boolean = False)
        ' The mode flags are stored first because the branch below reads _isTCP, and InitFields
        ' runs before any transport is built.
        Try
            _isTCP = TCP
            _isSuperman = IsSuperman
            InitFields()

            If (_isTCP) Then
                InitTCPClient()
                If IsSuperman Then
                    _exHandler = New UnexpectedExceptionHandler("accCore", True, IsSuperman, localAddr & "_" & tcpPort.ToString())
                End If
            Else
                ReceiveTimer.Enabled = False
                ' The interval is a tenth of the comm timeout: with the default 3000 ms the timer
                ' ticks every 300 ms.
                ReceiveTimer.Interval = (_commTimeOut / 10)
                With oCommport
                    .DtrEnable = False
                    ' A threshold of 1 raises DataReceived for every arriving byte, and the
                    ' infinite timeouts make reads and writes wait instead of throwing
                    ' TimeoutException.
                    .ReceivedBytesThreshold = 1
                    .RtsEnable = True
                    .ReadTimeout = System.IO.Ports.SerialPort.InfiniteTimeout
                    .WriteTimeout = System.IO.Ports.SerialPort.InfiniteTimeout
                End With
                ' This timer ticks once a second and is created only in serial mode, which is why
                ' the SynchronizingObject setter checks it for Nothing.
                _modemLockTmr = New System.Timers.Timer(1000)
                AddHandler oCommport.DataReceived, AddressOf oCommport_DataReceived
            End If

        Catch ex As Exception
            ' A setup failure is handed to the handler and construction goes on; the Finally block
            ' still sizes _readBuffer.
            _exHandler.HandleException(ex, True)
        Finally
            Try
                ' Placed in Finally so that _readBuffer exists even when transport setup threw,
                ' since CustomCommand reads it later.
                ReDim _readBuffer(SERVER_READ_SIZE_TCP)
            Catch e1 As Exception
                _exHandler.HandleException(e1, True)
            End Try
        End Try

    End Sub

#Region "Exception Handling"

    ''' <summary>
    ''' connectTCP passes "address_port", so in superman mode exception output is named per
    ''' endpoint.
    ''' </summary>
    Public Sub ResetExHandler(ByVal exFileName As String)
        _exHandler = New UnexpectedExceptionHandler("accCore", True, True, exFileName)

    End Sub

#End Region

#Region "TCP/IP Functions"

    '-------------------------------------- TCP Functions-----------------------------------------------
    Private Sub InitTCPClient()
        Try

            ' Each call builds a new client from the current address, port and GPRS proxy
            ' settings, and the field then refers to the new client instead of any earlier one.
            TCPClient = New ACCTCPClient(_acctcpAddress, _acctcpPort,
                                         _acctcpGPRSUseproxy, _acctcpGPRSProxyAddr, _acctcpGPRSProxyPort, _acctcpGPRSurl)
            ' Gives the client a reference back to this core.
            TCPClient.AccCoreRef = Me

            RemovetcpClientHandler()

            ' TCP bytes go to the TCP handler, which RemovetcpClientHandler detaches again.
            AddHandler TCPClient.dataByteReceived, AddressOf tcpClient_dataByteReceived
        Catch ex As Exception
            _exHandler.HandleException(ex, True)
        End Try
    End Sub

    Public ReadOnly Property isTCPConnected() As Boolean
        Get
            ' Reports False when no client has been built.
            Dim connected As Boolean = False
            If Not TCPClient Is Nothing Then
                connected = TCPClient.isConnected
            End If
            Return connected
        End Get
    End Property

    Public Sub connectTCP()
        Try
            ' In serial mode the call does nothing.
            If (_isTCP) Then
                ' Records the transport type, address and port used for this attempt.
                _connectData = New GlobalUtility.ConnectData
                _connectData.ConnectType = GlobalUtility.CommConnectionType.TCPIP
                _connectData.TCPIPConfig.IpAddress = _acctcpAddress
                _connectData.TCPIPConfig.IpPort = _acctcpPort
                ' An open connection is closed before the client is replaced, so the old socket is
                ' not left open.
                If Not TCPClient Is Nothing AndAlso TCPClient.isConnected Then
                    TCPClient.disConnect(False)
                End If
                ' The attempt count restarts from CommRetries on each connect; after clamping it
                ' is 1 to 5, with a default of 3.
                _tcpAttempts = _commRetries
                ' The client is rebuilt here so that changes made to IPAddr, IPPort or the GPRS
                ' properties since construction take effect.
                InitTCPClient()
                TCPClient.doConnect()
                If _isSuperman Then
                    TCPClient.ResetExHandlerForSuperman(_acctcpAddress.ToString() & "_" & _acctcpPort.ToString())
                    ResetExHandler(_acctcpAddress.ToString() & "_" & _acctcpPort.ToString())
                End If
            End If
        Catch ex As Exception
            ' Connect errors go to _uex instead of the caller, so callers can check isTCPConnected
            ' afterwards.
            _uex.HandleException(ex, True)
        End Try
    End Sub

    Public Property IPAddr() As IPAddress
        Get
            Return _acctcpAddress
        End Get
        Set(ByVal value As IPAddress)
            ' Setting the address does not reconnect; the new value is used at the next
            ' connectTCP.
            _acctcpAddress = value
        End Set
    End Property

    Public Property IPPort() As Integer
        Get
            Return _acctcpPort
        End Get
        Set(ByVal value As Integer)
            _acctcpPort = value
        End Set
    End Property

    Public Property ProxyDelay() As Integer
        Get
            Return _proxyDelay
        End Get
        Set(ByVal value As Integer)
            _proxyDelay = value
        End Set
    End Property

    Public Property tcpTimeoutInterval() As Integer
        Get
            Return _acctcpTimeOutInterval
        End Get
        Set(ByVal value As Integer)
            _acctcpTimeOutInterval = value
        End Set
    End Property

    Public Property GPRSProxyIP() As IPAddress
        Get
            Return _acctcpGPRSProxyAddr
        End Get
        Set(ByVal value As IPAddress)
            _acctcpGPRSProxyAddr = value
        End Set
    End Property

    Public Property GPRSProxyPort() As Integer
        Get
            Return _acctcpGPRSProxyPort
        End Get
        Set(ByVal value As Integer)
            _acctcpGPRSProxyPort = value
        End Set
    End Property

    Public Property UseGPRSProxy() As Boolean
        Get
            Return _acctcpGPRSUseproxy
        End Get
        Set(ByVal value As Boolean)
            _acctcpGPRSUseproxy = value
        End Set
    End Property

    Public Property GPRSurl() As String
        Get
            Return _acctcpGPRSurl
        End Get
        Set(ByVal value As String)
            _acctcpGPRSurl = value
        End Set
    End Property

    Public Property IsMixedVSX() As Boolean
        Get
            Return _isMixedVSX
        End Get
        Set(ByVal value As Boolean)
            _isMixedVSX = value
        End Set
    End Property

    Public Property IsSuperman() As Boolean
        Get
            Return _isSuperman
        End Get
        Set(ByVal value As Boolean)
            _isSuperman = value
        End Set
    End Property

    Public Property VSXmixedID() As Integer
        Get
            Return _vsxMixedID
        End Get
        Set(ByVal value As Integer)
            _vsxMixedID = value
        End Set
    End Property

#End Region

#Region "Port Functions"

    ''' <summary>
    ''' Rebuilds the serial port object: the current port is closed if open, the code pauses, and a
    ''' new SerialPort gets the same handshake and timeout settings as the constructor. Port name
    ''' and baud rate are not set here.
    ''' </summary>
    Sub InitPort()
        Try

            If oCommport Is Nothing = False Then
                Try
                    If (oCommport.IsOpen) Then
                        oCommport.Close()
                    End If
                    ' The 350 ms pause comes after closing and before the replacement port is
                    ' created.
                    delay_ms(350, True)   'Let me value be based on something.......
                Catch ex As Exception
                    _exHandler.HandleException(ex, True)
                End Try
            End If
            oCommport = New System.IO.Ports.SerialPort
            ' The handler is attached to the new instance; the old instance is not reused.
            AddHandler oCommport.DataReceived, AddressOf oCommport_DataReceived
            With oCommport
                .DtrEnable = False
                .ReceivedBytesThreshold = 1
                .RtsEnable = True
                .ReadTimeout = System.IO.Ports.SerialPort.InfiniteTimeout
                .WriteTimeout = System.IO.Ports.SerialPort.InfiniteTimeout
            End With
        Catch ex As Exception

        End Try


    End Sub

#End Region

#Region "Class Properties"

    Public Property TCPattempts() As Integer
        Get
            Return _tcpAttempts
        End Get
        Set(ByVal value As Integer)
            _tcpAttempts = value
        End Set
    End Property

    Public Property TCPreceived() As Boolean
        Get
            Return _tcpReceived
        End Get
        Set(ByVal value As Boolean)
            _tcpReceived = value
        End Set
    End Property

    Public Property tcpTimedOut() As Boolean
        Get
            Return _tcpTimedOut
        End Get
        Set(ByVal value As Boolean)
            _tcpTimedOut = value
        End Set
    End Property

    Public Property isTCP() As Boolean
        Get
            Return _isTCP
        End Get
        Set(ByVal value As Boolean)
            ' Setting the flag only announces the mode through Message; it neither builds the TCP
            ' client nor configures the serial port, which happens only in the constructor.
            _isTCP = value
            Try
                If (_isTCP) Then
                    RaiseEvent Message("In TCP/IP communication mode.")
                Else
                    RaiseEvent Message("In Serial communication mode.")
                End If
            Catch ex As Exception
                ' A handler of Message that throws produces a message box here instead of
                ' propagating.
                System.Windows.Forms.MessageBox.Show(ex.Message)
            End Try
        End Set
    End Property

    Public Property SynchronizingObject() As Object
        Get
            Return _synchronizingObject
        End Get
        Set(ByVal value As Object)
            _synchronizingObject = value
            If Not _modemLockTmr Is Nothing Then
                ' Only the modem-lock timer gets the synchronizing object; CType throws if value
                ' does not implement ISynchronizeInvoke.
                _modemLockTmr.SynchronizingObject = CType(value, System.ComponentModel.ISynchronizeInvoke)
            End If
        End Set
    End Property

    Public Property ReceiveCount() As Integer
        Get
            Return ReceivedCount
        End Get
        Set(ByVal value As Integer)
            ReceivedCount = value
        End Set
    End Property

    ''' <summary>
    ''' Zeroes the four traffic counters and leaves bKeepStats as it is.
    ''' </summary>
    Public Sub ClearStats()
        _totalBytesReceived = 0
        _totalBytesSent = 0
        _totalPacketsSent = 0
        _totalMessagesReceived = 0
    End Sub

    Public Property STATS_TotalBytesSent() As Integer
        Get
            Return _totalBytesSent
        End Get
        Set(ByVal value As Integer)
            _totalBytesSent = value
        End Set
    End Property

    Public Property STATS_TotalBytesReceived() As Integer
        Get
            Return _totalBytesReceived
        End Get
        Set(ByVal value As Integer)
            _totalBytesReceived = value
        End Set
    End Property

    Public Property STATS_TotalPacketsSent() As Integer
        Get
            Return _totalPacketsSent
        End Get
        Set(ByVal value As Integer)
            _totalPacketsSent = value
        End Set
    End Property

    Public Property STATS_TotalMessagesReceived() As Integer
        Get
            Return _totalMessagesReceived
        End Get
        Set(ByVal value As Integer)
            _totalMessagesReceived = value
        End Set
    End Property

    Public Property STATS_KeepStats() As Boolean
        Get
            Return bKeepStats
        End Get
        Set(ByVal value As Boolean)
            bKeepStats = value
        End Set
    End Property

    Public Property ComPortRef() As System.IO.Ports.SerialPort
        Get
            Return oCommport
        End Get
        Set(ByVal value As System.IO.Ports.SerialPort)
            oCommport = value
        End Set
    End Property

    Public Property CommCancelled() As Boolean
        Get
            Return _commCancelled
        End Get
        Set(ByVal value As Boolean)
            _commCancelled = value
        End Set
    End Property

    Public Property CommRetries() As Integer
        Get
            Return _commRetries
        End Get
        Set(ByVal value As Integer)
            _commRetries = value
            ' Clamps retries into 1 to 5: 0 or a negative value becomes 1, and 8 becomes 5.
            If _commRetries <= 0 Then
                _commRetries = 1
            ElseIf _commRetries > 5 Then
                _commRetries = 5
            End If
        End Set
    End Property

    Public Property CommTimeOut() As Integer
        Get
            Return _commTimeOut
        End Get
        Set(ByVal value As Integer)
            ' The ReceiveTimer interval was derived from the timeout in the constructor, so a
            ' later change here does not alter that interval.
            _commTimeOut = value
        End Set
    End Property

    Public Property PortType() As ACCCommServer.ePortType
        Get
            Return _portType
        End Get
        Set(ByVal value As ACCCommServer.ePortType)
            _portType = value
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            Return _baudRate
        End Get
        Set(ByVal value As Integer)
            _baudRate = value
        End Set
    End Property

    Public Property Port() As Integer
        Get
            Return _port
        End Get
        Set(ByVal value As Integer)
            _port = value
        End Set
    End Property

    Public Property ModemConnectAt() As String
        Get
            Return _modemConnectAt
        End Get
        Set(ByVal value As String)
            _modemConnectAt = value
        End Set
    End Property

    Public Property CustomModemInitValue() As String
        Get
            Return _customModemInitValue
        End Get
        Set(ByVal value As String)
            _customModemInitValue = value
        End Set
    End Property

    Public ReadOnly Property LastCommError() As CommErrors
        Get
            Return _lastError
        End Get
    End Property

#End Region

#Region "Message Send"

    ''' <summary>
    ''' The first byte of ByteArr is the command and the rest is the payload; the result is True
    ''' when the send and any report finished without an exception.
    ''' </summary>
    Public Function CustomCommand(ByVal ByteArr() As Byte, ByVal cAddress As Integer) As Boolean
        Dim success As Boolean
        Dim command As Integer
        Dim length As Integer
        Try
            ' An empty array throws here; the Catch turns that into a False result.
            command = ByteArr(0)
            ' The length is taken before the strip, so it counts the command byte: a 3-byte array
            ' passes 3 while the payload is 2 bytes.
            length = ByteArr.Length
            StripBeginningBytes(ByteArr, 1)
            ' Address 6464 sends with the third SendMessage argument False, and every other
            ' address sends with True.
            If cAddress = 6464 Then
                SendMessage(CType(command, ACCCommServer.eACCcommands), cAddress, False, length, ByteArr, Nothing, CommErrors.NoError, False, ACCCommServer.ePHXcommands.None, False)
            Else
                SendMessage(CType(command, ACCCommServer.eACCcommands), cAddress, True, length, ByteArr, Nothing, CommErrors.NoError, False, ACCCommServer.ePHXcommands.None, False)
            End If
            ' In superman mode, 7 leading and 2 trailing bytes of the shared read buffer are
            ' removed, and the rest is raised as text prefixed with "*- ".
            If IsSuperman AndAlso Not _readBuffer Is Nothing AndAlso _readBuffer.Length >= 7 Then
                StripBeginningBytes(_readBuffer, 7)
                StripEndBytes(_readBuffer, 2)
                RaiseEvent Message("*- " & ArrayToString(_readBuffer, 0))
            End If
            ' True means only that no exception occurred, not that a station answered.
            success = True
        Catch ex As Exception
            _uex.HandleException(ex, True)
            success = False
        End Try
        Return success
    End Function

#End Region

End Class
End Namespace
