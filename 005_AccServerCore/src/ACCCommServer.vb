' Wraps an AccCoreFramework.AccCore instance so callers can configure and open serial or TCP links
' to an accessory, and keeps a per-application message log path under
' CommonApplicationData\GarviNia. The constructor builds ACore, points every exception-handler
' field at one UnexpectedExceptionHandler, and computes the log path. Most properties either pass
' straight through to ACore or keep a local copy and forward it. TCP endpoint and GPRS proxy
' values are only held here until connectTCP copies them into ACore just before connecting, so
' they must be set before that call.
Option Explicit On
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.Net.Mail
Imports L337Toolkit
Imports DraraRen

Partial Public Class ACCCommServer
    Inherits CommServerBase

#Region "    -- Constant(s) --"

    Public Const ALL_CALL_HEX As Integer = 6464
    Public Const ALL_CALL As Integer = 1940

    Public Const UNUSED_STATION As Integer = 256
    Public Const MAX_PROGRAMS As Integer = 6
    Public Const GLOBAL_SEASONAL_ADJUST As Integer = 999
    Public Const SET_OFF As Integer = 65535

    Private Const LOGTRAIL_FILENAME As String = "LogTrail.log"
    Private Const ALL_CALL_ADDRESS As Integer = 1940
    Private Const ASCII_OPEN_PAREN As Byte = 40
    Private Const MSG_BLOCK_SIZE As Integer = 50
    Private Const ASCII_TAB As Integer = 9
    Private Const ASCII_EOT As Integer = 4
    Private Const ASCII_CR As Integer = 13
    Friend Const MIN_STATION As Integer = 1

#End Region

#Region "    -- Variable(s) --"

    Private AccCommServerLogger As StreamWriter
    Private SupeLogNameAppend As String = ""

    ''' <summary>
    ''' Set to True only by the constructor, when a TCP link is requested with IsSuperman True.
    ''' </summary>
    Private SUPERMAN_CONNECTED As Boolean = False
    Private logFraming As String

    ''' <summary>
    ''' Leading and trailing backslashes let it sit between the CommonApplicationData path and
    ''' log_folder, which itself ends in a backslash, without any extra separator.
    ''' </summary>
    Public Const HUNTERPATH As String = "\GarviNia\"
    Public Const COMMSERVERLOGNAME As String = "CommServerMessages"
    Public Const COMMSERVEREXT As String = ".log"
    Public Const MAXLOGSIZE As Integer = 5000000

    ''' <summary>
    ''' Created in the constructor. Properties that dereference it without a Nothing check throw if
    ''' the constructor failed before assigning it.
    ''' </summary>
    Friend WithEvents ACore As AccCoreFramework.AccCore

#End Region

#Region "    -- Event(s) --"

    Public Event Message As MessageEventHandler
    Public Event MessageReceived As MessageReceivedEventHandler
    Public Event MessageOutgoing As MessageOutgoingEventHandler
    Public Event Waiting As WaitingEventHandler
    Public Event PostPortProblemMSG As PostPortProblemMSGEventHandler
    Public Event PostModemCMD As PostModemCMDEventHandler
    Public Event PostModemDialCMD As PostModemDialCMDEventHandler
    Public Event ForcedDisconnect As ForcedDisconnectEventHandler
    Public Event TCPconnectionUnexpectedlyClosed As TCPconnectionUnexpectedlyClosedEventHandler
    Public Event TCPparseErrorDetected As TCPparseErrorDetectedEventHandler
    Public Event TCPRetrySuccessful As TCPRetrySuccessfulEventHandler
    Public Event TCPRetry As TCPRetryEventHandler
    Public Event TCPtimeoutEv As TCPtimeoutEvEventHandler
    Public Event IncomingMsgReceived As IncomingMsgReceivedEventHandler
    Public Event StopContinuous As StopContinuousEventHandler
    Public Event ACCLEDchange As ACCLEDchangeEventHandler
    Public Event ReportStations As ReportStationsEventHandler
    Public Event HeartbeatReceived As HeartbeatReceivedEventHandler

#End Region

#Region "    -- Property(ies) --"

    '********************************************************
    'normally used during TCP connection attempts, this defaults to FALSE, unless forced to TRUE by the poll routine initiating the TCP connection
    Public Property tcpReceived() As Boolean
        Get
            Return ACore.TCPreceived
        End Get
        Set(ByVal value As Boolean)
            ACore.TCPreceived = value
        End Set
    End Property

    Public Property ProxyDelay() As Integer
        Get
            Return ACore.ProxyDelay
        End Get
        Set(ByVal value As Integer)
            ACore.ProxyDelay = value
        End Set
    End Property


    '********************************************************
    'Sets the number of attempts that will be made to establish a TCP connection
    Public Property tcpAttempts() As Integer
        Get
            Return ACore.TCPattempts
        End Get
        Set(ByVal value As Integer)
            ACore.TCPattempts = value
        End Set
    End Property

    Private bAutoReconnect As Boolean
    '********************************************************
    ' Auto reconnect attempt.
    Public Property autoReconnect() As Boolean
        Get
            Return bAutoReconnect
        End Get
        Set(ByVal value As Boolean)
            bAutoReconnect = value
        End Set
    End Property

    ''' <summary>
    ''' Cached here so the getter returns the last value set, while the setter also pushes it into
    ''' ACore.tcpTimeoutInterval.
    ''' </summary>
    Dim iTcpTimeout As Integer
    '********************************************************
    ' TCP timeout property
    Public Property tcpTimeout() As Integer
        Get
            Return iTcpTimeout
        End Get
        Set(ByVal value As Integer)
            iTcpTimeout = value
            ACore.tcpTimeoutInterval = value
        End Set
    End Property

    ''' <summary>
    ''' Read by ACore only when connectTCP copies it across, so a change after connecting takes
    ''' effect on the next connectTCP call.
    ''' </summary>
    Dim iTcpPort As Integer
    '********************************************************
    'port number variable for TCP connections
    Public Property ipPort() As Integer
        Get
            Return iTcpPort
        End Get
        Set(ByVal value As Integer)
            iTcpPort = value
        End Set
    End Property

    ''' <summary>
    ''' Like iTcpPort, this reaches ACore only through connectTCP.
    ''' </summary>
    Dim myTcpIP As System.Net.IPAddress
    '********************************************************
    'ipAddress variable for TCP connections
    Public Property ipAddr() As System.Net.IPAddress
        Get
            Return myTcpIP
        End Get
        Set(ByVal value As System.Net.IPAddress)
            myTcpIP = value
        End Set
    End Property


    ''' <summary>
    ''' The three GPRS proxy fields and mGPRSurl are held locally and copied into ACore together by
    ''' connectTCP.
    ''' </summary>
    Private mGPRSProxyIP As System.Net.IPAddress
    Public Property GPRSProxyIP() As System.Net.IPAddress
        Get
            Return mGPRSProxyIP
        End Get
        Set(ByVal value As System.Net.IPAddress)
            mGPRSProxyIP = value
        End Set
    End Property

    Private mGPRSProxyPort As Integer
    Public Property GPRSProxyPort() As Integer
        Get
            Return mGPRSProxyPort
        End Get
        Set(ByVal value As Integer)
            mGPRSProxyPort = value
        End Set
    End Property

    Private mUseGPRSProxy As Boolean = False
    Public Property UseGPRSProxy() As Boolean
        Get
            Return mUseGPRSProxy
        End Get
        Set(ByVal value As Boolean)
            mUseGPRSProxy = value
        End Set
    End Property

    Private mGPRSurl As String
    ''' <summary>
    ''' for DSE users.  GPRS url
    ''' </summary>
    Public Property GPRSurl() As String
        Get
            Return mGPRSurl
        End Get
        Set(ByVal value As String)
            mGPRSurl = value
        End Set
    End Property

    ''' <summary>
    ''' Kept locally for the getter and mirrored into ACore on every set.
    ''' </summary>
    Private bIsMixedVSX As Boolean
    Public Property IsMixedVSX() As Boolean
        Get
            Return bIsMixedVSX
        End Get
        Set(ByVal value As Boolean)
            bIsMixedVSX = value
            ACore.IsMixedVSX = value
        End Set
    End Property

    Public Property SupeLogName() As String
        Get
            Return SupeLogNameAppend
        End Get
        Set(ByVal value As String)
            ' Changing the suffix rebuilds the log path at once, so later messages go to the
            ' renamed file.
            SupeLogNameAppend = value
            readyAccCommLog()
        End Set
    End Property

    Public ReadOnly Property ACoreRef() As AccCoreFramework.AccCore
        Get
            Return ACore
        End Get
    End Property

    ''' <summary>
    ''' The log folder is named after the entry assembly, so each host program writes to its own
    ''' subfolder. For an entry assembly called App the log becomes
    ''' CommonApplicationData\GarviNia\App\CommServerMessages.log.
    ''' </summary>
    Private log_folder As String = Reflection.Assembly.GetEntryAssembly.GetName.Name() + "\"
    ''' <summary>
    ''' Resolves to CommonApplicationData + \GarviNia\ + entry assembly name + \.
    ''' </summary>
    Private _commFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + HUNTERPATH + log_folder
    ''' <summary>
    ''' Field initializers run in declaration order, so this is built before any SupeLogName value
    ''' is assigned and carries no suffix until readyAccCommLog recomputes it.
    ''' </summary>
    Private _logAccServer As String = _commFolder + COMMSERVERLOGNAME + SupeLogNameAppend + COMMSERVEREXT
    Friend exHandler As New UnexpectedExceptionHandler("ACCCommServer", True)

#End Region

    ''' <summary>
    ''' Writes a single timestamped line to LogTrail.log in the GarviNia folder, creating the folder
    ''' first if needed. The time part is the short time followed by two-digit seconds and
    ''' three-digit milliseconds, so 7 s and 42 ms give "…:07:042 -- " before the event text.
    ''' </summary>
    Private Sub LogTrail(ByVal eventType As String)
        Try
            Dim eventTime As Object = Now()
            Dim eventMessage As String = CStr(Now.Date) + " " + FormatDateTime(eventTime, DateFormat.ShortTime) + ":" + Format(eventTime.Second, "00") + ":" + Format(eventTime.Millisecond, "000") + " -- " + eventType

            Dim directoryName As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\GarviNia"
            If Not Directory.Exists(directoryName) Then
                Directory.CreateDirectory(directoryName)
            End If
            ' Opening with append False truncates the file, so it only ever holds the most recent
            ' entry.
            Using sw As New StreamWriter(directoryName + "\LogTrail.log", False)
                ' flush buffer as soon as possible, don't buffer
                sw.AutoFlush = True
                sw.WriteLine(eventMessage)
                sw.Close()
            End Using
        Catch ex As Exception
            ' Any file error is handed to exHandler instead of being thrown to the caller.
            Me.exHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "    -- Dialog Box Managers --"


#End Region

#Region "    -- Initialize --"

    ''' <summary>
    ''' Rebuilds the log path from the folder, base name, current suffix and extension, then passes
    ''' it to LogTrail and sendLoggingEvent. With suffix "_B" the file name becomes
    ''' CommServerMessages_B.log.
    ''' </summary>
    Private Sub readyAccCommLog()
        Try
            _logAccServer = _commFolder + COMMSERVERLOGNAME + SupeLogNameAppend + COMMSERVEREXT
            LogTrail(_logAccServer)
            sendLoggingEvent(_logAccServer)
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' tcpPort and localAddr are used only when TCP is True. Otherwise ACore is built for loopback
    ''' with port 0 and no TCP.
    ''' </summary>
    Public Sub New(Optional ByVal tcpPort As Integer = 0, Optional ByVal localAddr As String = "127.0.0.1", Optional ByVal TCP As Boolean = False, Optional ByVal IsSuperman As Boolean = True)
        Try
            ' Only the base GarviNia folder is ensured here. The per-application log subfolder is
            ' not created by this class.
            If Not Directory.Exists(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\GarviNia") Then
                Directory.CreateDirectory(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + "\GarviNia")
            End If

            If TCP Then
                iTcpPort = tcpPort
                ' IPAddress.Parse throws on an unparseable localAddr. The outer Catch then reports
                ' it before ACore is assigned.
                myTcpIP = Net.IPAddress.Parse(localAddr)
                If Not IsSuperman Then
                    ACore = New AccCoreFramework.AccCore(tcpPort, localAddr, TCP, False)
                Else
                    SUPERMAN_CONNECTED = IsSuperman
                    ACore = New AccCoreFramework.AccCore(tcpPort, localAddr, TCP, True)
                    Me.exHandler = New UnexpectedExceptionHandler("accCommServer", True, True, localAddr + "_" + tcpPort.ToString)
                    ACore.ResetExHandler(localAddr + "_" + tcpPort.ToString)
                End If
            Else
                ACore = New AccCoreFramework.AccCore(0, "127.0.0.1", False, False)
            End If

            ' The pieces' own handler fields all report through exHandler
            MyExceptionHandler = exHandler : UnexpectedExceptionHandler = exHandler : eh = exHandler
            UnexpectedException = exHandler : oExceptionHandler = exHandler : ExceptionHandler = exHandler

            ' sets the path of the messages sent between the Acc and the cc
            readyAccCommLog()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reads ACCSettings.xml from the AccCore data folder and copies its ModemInitialization into
    ''' ACore.CustomModemInitValue.
    ''' </summary>
    Private Sub LoadACCSettings()
        Dim dataFolder As String = AccCoreFramework.DataFolderTools.GetDataPath
        Dim SettingsFileName As String = dataFolder + "\ACCSettings.xml"

        Dim m_xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(GlobalUtility.ACCSettings))
        Dim m_ACCSettings As GlobalUtility.ACCSettings
        Try
            If File.Exists(SettingsFileName) Then
                Using fs As New FileStream(SettingsFileName, FileMode.Open, FileAccess.Read)
                    Try
                        ' If the settings file cannot be deserialized, the error is reported and
                        ' CustomModemInitValue keeps its previous value.
                        m_ACCSettings = CType(m_xmlSerializer.Deserialize(fs), GlobalUtility.ACCSettings)
                        ACore.CustomModemInitValue = m_ACCSettings.ModemInitialization
                    Catch ex As Exception
                        exHandler.HandleException(ex, True)
                    End Try
                    fs.Close()
                End Using
            Else
                ' With no settings file, the custom modem init value is reset rather than left at
                ' an earlier value.
                ACore.CustomModemInitValue = ""
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region


#Region "    --  Method(s) --"

    ''' <summary>
    ''' Unlike the plain pass-through properties, this checks ACore first and reports False when it
    ''' was never created.
    ''' </summary>
    Public ReadOnly Property IsTCPConnected() As Boolean
        Get
            Dim result As Boolean = False

            If Not ACore Is Nothing Then
                result = ACore.isTCPConnected
            End If

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Pushes the stored endpoint, the TCP flag and all GPRS proxy settings into ACore before
    ''' ACore.connectTCP, because the connection uses whatever ACore holds at that moment.
    ''' </summary>
    Public Sub connectTCP()
        ACore.IPPort = iTcpPort
        ACore.IPAddr = myTcpIP
        ' Setting the backing field keeps the isTCP getter consistent with the flag given to ACore
        ' on the next line.
        bIsTCP = True
        ACore.isTCP = True
        ACore.UseGPRSProxy = Me.UseGPRSProxy
        ACore.GPRSProxyIP = Me.GPRSProxyIP
        ACore.GPRSProxyPort = Me.GPRSProxyPort
        ACore.GPRSurl = Me.GPRSurl
        ACore.connectTCP()
    End Sub

    ''' <summary>
    ''' Overwrites the stored endpoint, so later calls to the parameterless overload reuse this port
    ''' and address.
    ''' </summary>
    Public Sub connectTCP(ByVal ipPortVal As Integer, ByVal ipAddVal As System.Net.IPAddress)
        iTcpPort = ipPortVal
        myTcpIP = ipAddVal
        connectTCP()
    End Sub

    Public Sub connectTCP(ByVal ipPortVal As Integer, ByVal IPAddr_URL As String)
        iTcpPort = ipPortVal
        Dim strIP As String
        If ResolveDNS(IPAddr_URL, ipPortVal, strIP) Then
            ' If the resolved text does not parse, TryParse sets myTcpIP to Nothing and connectTCP
            ' still runs with that value.
            System.Net.IPAddress.TryParse(strIP, myTcpIP)
            connectTCP()
        End If
    End Sub

    ''' <summary>
    ''' determines if you are using a domain name or an IP for the address.
    ''' </summary>
    ''' <param name="ipAddrStr">The IP address string</param>
    ''' <returns>True when the address could be resolved</returns>
    Public Function ResolveDNS(ByVal ipAddrStr As String, ByVal portNo As Integer, ByRef resolvedIP As String) As Boolean
        ' Returns True with resolvedIP set either to the input unchanged, when it already parses
        ' as an address, or to the first address DNS returns for it. portNo is only used in the
        ' log messages.
        Dim ipHostInfo As System.Net.IPHostEntry
        Dim ipArray() As System.Net.IPAddress
        Dim defaultIP As System.Net.IPAddress

        If Not System.Net.IPAddress.TryParse(ipAddrStr, defaultIP) Then
            Try

                WriteToLog("Searching for " & ipAddrStr & " : " & portNo.ToString & " ...", False)
                ipHostInfo = System.Net.Dns.GetHostEntry(ipAddrStr)
                ipArray = ipHostInfo.AddressList
                ' An empty AddressList makes this index throw, which lands in the Catch and yields
                ' False.
                resolvedIP = ipArray(0).ToString
                WriteToLog(resolvedIP & " : " & portNo.ToString & " FOUND.", False)
                Return True
            Catch ex As Exception
                ' On any lookup failure resolvedIP is left untouched and both lines are written
                ' through WriteToLog.
                WriteToLog(ipAddrStr & " : " & portNo.ToString & " NOT FOUND.", False)
                WriteToLog("Error: " & ex.Message & " Please verify the IP address, domain name, port number or your DNS server and try again.", False)
                Return False
            End Try
        Else
            resolvedIP = ipAddrStr
            Return True
        End If
    End Function

    ' set to true when a timeout occurs 
    Private bTcpTimedOut As Boolean
    ''' <summary>
    ''' Reads and writes ACore's flag directly.
    ''' </summary>
    Public Property tcpTimedOut() As Boolean
        Get
            Return ACore.tcpTimedOut
        End Get
        Set(ByVal value As Boolean)
            ACore.tcpTimedOut = value
        End Set
    End Property

    Private bIsTCP As Boolean = False
    ''' <summary>
    ''' Stored locally and forwarded to ACore only when ACore exists, so setting it before
    ''' construction completes does not throw.
    ''' </summary>
    Public Property isTCP() As Boolean
        Get
            Return bIsTCP
        End Get
        ' when true a tcp connection is attempted.  when false a com or virtual com port is attempted.
        Set(ByVal value As Boolean)
            bIsTCP = value
            If Not ACore Is Nothing Then
                ACore.isTCP = bIsTCP
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any exception from either Clear is swallowed, so a caller cannot tell whether both buffers
    ''' were emptied.
    ''' </summary>
    Public Sub ClearLastSentAndReturned()
        Try
            ACore.LastSentMessage.Clear()
            ACore.LastReturnedMessage.Clear()
        Catch
            ' do nothing, since other than garbage collection issues, there isn't much that can
            ' be done here.
        End Try
    End Sub


    Public ReadOnly Property LoopBackDeviceDetected() As Boolean
        Get
            Return ACore.LoopBackDeviceDetected
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing both when ACore is missing and when ACore has no port object.
    ''' </summary>
    Public ReadOnly Property ComPortRef() As SerialPort
        Get
            If ACore IsNot Nothing AndAlso ACore.ComPortRef IsNot Nothing Then
                Return ACore.ComPortRef
            End If
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Defaults to False here and is forwarded to ACore only when ACore exists.
    ''' </summary>
    Private bDestroyPortAfterDisconnect As Boolean = False
    Public Property DestroyPortAfterDisconnect() As Boolean
        Get
            Return bDestroyPortAfterDisconnect
        End Get
        Set(ByVal value As Boolean)
            bDestroyPortAfterDisconnect = value
            If Not ACore Is Nothing Then
                ACore.DestroyPortAfterDisconnect = value
            End If
        End Set
    End Property

    'current modem state
    Public Property ModemConnectedAt() As String
        Get
            Return ACore.ModemConnectAt
        End Get
        Set(ByVal Value As String)
            ACore.ModemConnectAt = Value
        End Set
    End Property

    ''' <summary>
    ''' Like DestroyPortAfterDisconnect, this keeps a local copy and forwards it only when ACore
    ''' exists.
    ''' </summary>
    Private bCommCancelled As Boolean
    Public Property CommCancelled() As Boolean
        Get
            Return bCommCancelled
        End Get
        Set(ByVal Value As Boolean)
            bCommCancelled = Value
            If Not ACore Is Nothing Then
                ACore.CommCancelled = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Defaults to True. This class stores the flag without reading it.
    ''' </summary>
    Private bLogCommData As Boolean = True
    Public Property LogCommData() As Boolean
        Get
            Return bLogCommData
        End Get
        Set(ByVal Value As Boolean)
            bLogCommData = Value
        End Set
    End Property

#End Region

#Region "    -- Variable/property --"

    Private bContinuousStarted As Boolean
    Public Property ContinuousStarted() As Boolean
        Get
            Return bContinuousStarted
        End Get
        Set(ByVal Value As Boolean)
            bContinuousStarted = Value
        End Set
    End Property

    ''' <summary>
    ''' Current number of retries to reach the accessory.  Defaults to 0
    ''' </summary>
    Public Property CommRetries() As Integer
        Get
            Return ACore.CommRetries
        End Get
        Set(ByVal Value As Integer)
            ACore.CommRetries = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored locally and passed to ACore on set. The setter throws if ACore is Nothing.
    ''' </summary>
    Private objCommInvoke As Object

    Public Property SynchronizingObject() As Object
        Get
            Return objCommInvoke
        End Get
        Set(ByVal Value As Object)
            objCommInvoke = Value
            ACore.SynchronizingObject = Value
        End Set
    End Property


    ''' <summary>
    ''' CommTimeOut, PortType, BaudRate and Port are pure pass-throughs with no Nothing check on
    ''' ACore.
    ''' </summary>
    Public Property CommTimeOut() As Integer
        Get
            Return ACore.CommTimeOut
        End Get
        Set(ByVal Value As Integer)
            ACore.CommTimeOut = Value
        End Set
    End Property

    Public Property PortType() As ePortType
        Get
            Return ACore.PortType
        End Get
        Set(ByVal Value As ePortType)
            ACore.PortType = Value
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            Return ACore.BaudRate
        End Get
        Set(ByVal Value As Integer)
            ACore.BaudRate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the serial port to use.  Use the FindValidPorts property to determine what ports are valid
    ''' </summary>
    Public Property Port() As Integer
        Get
            Return ACore.Port
        End Get
        Set(ByVal Value As Integer)
            ACore.Port = Value
        End Set
    End Property

    ''' <summary>
    ''' Finds all valid serial ports from COM1 to COM16
    ''' </summary>
    Public ReadOnly Property ValidPorts() As String()
        Get
            ' The array always starts with "None", followed by each of COM1 to COM16 that
            ' ACore.ValidatePort accepts. If only COM3 and COM7 pass, the result is
            ' {"None","COM3","COM7"}.
            Try
                Dim ports As New List(Of String)
                ports.Add("None")

                For c As Integer = 1 To 16
                    If ACore.ValidatePort("COM" & c) Then
                        ports.Add("COM" & c)
                    End If
                Next

                Return ports.ToArray
            Catch ex As Exception
                exHandler.HandleException(ex, True)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Default indexed property. CInt rounds half to even, so an index of 2.5 asks ACore for 2
    ''' ports and 3.5 asks for 4.
    ''' </summary>
    Default Public ReadOnly Property FindValidPorts(ByVal numPorts As Single) As ICollection
        Get
            Return ACore.GetPortNames(CInt(numPorts))
        End Get
    End Property

    ''' <summary>
    ''' Forwards the DTR check to ACore. If it throws, the exception is reported and the function
    ''' returns the default ModemResponses value.
    ''' </summary>
    Public Function CheckModemDTR(ByVal comPort As Integer, ByVal strDTRIn As String) As ModemResponses
        Try
            Return ACore.CheckModemDTR(comPort, strDTRIn)
        Catch ex As Exception
            Me.exHandler.HandleException(ex, True)
        End Try
    End Function

#End Region
End Class
