' Keeps one outbound TCP connection to a site, either straight to IP_Address:IP_Port or through a
' GPRS proxy, and reports traffic and status through events. doConnect picks the route. TCPConnect
' opens the socket and starts a background thread running doListenLoop, which reads the shared
' _stream and raises dataByteReceived for each chunk until the connection ends. SendData connects
' on demand before writing, and disConnect tears down the thread, socket and stream. The proxy
' route needs AccCoreRef set first, because after connecting it sends a generated key through that
' object and then checks whether the proxy kept the link open.
Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net.Sockets
Imports L337Toolkit
Imports ProxyKeyGen
Imports System.Net
Imports AccServerCore.AccCoreFramework.AccCore

Public Class ACCTCPClient

    Public Event dataReceived(ByVal data As String)
    ''' <summary>
    ''' The array is passed ByRef and is already trimmed to the bytes actually read, so handlers can
    ''' use data.Length directly.
    ''' </summary>
    Public Event dataByteReceived(ByRef data() As Byte)
    Public Event TCPconnectionUnexpectedlyClosed()
    Public Event MessageReceived(ByVal Msg() As Byte, ByVal notExpected As Boolean)
    Public Event Message(ByVal Msg As String)

    Private exHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ACCTCPClient", True)

#Region "Properties"
    '********************************
    '* Properties
    '********************************
    'GPRS stuff
    Private _useGPRS As Boolean
    Private _GPRSproxyIP As System.Net.IPAddress
    Private _GPRSProxyPort As Integer

    'BARE TCP
    Private _socket As TcpClient
    ''' <summary>
    ''' The listener thread, SendData and isConnected all use this stream. TCPConnect replaces it on
    ''' every connect, and disConnect closes it and sets it to Nothing.
    ''' </summary>
    Public _stream As NetworkStream

    ''' <summary>
    ''' These defaults stay in force until IP_Address and IP_Port are set, for example after the
    ''' parameterless constructor.
    ''' </summary>
    Private _ip_address As System.Net.IPAddress = System.Net.IPAddress.Parse("127.0.0.1")
    Private _ip_port As Integer = 78

    Private _AccCore As AccCoreFramework.AccCore
    ''' <summary>
    ''' Builds the key bytes that doConnect sends to the GPRS proxy, from the final site address and
    ''' port rather than from the proxy's own endpoint.
    ''' </summary>
    Private _ProxyKeyGen As New ProxyKeyGen.ProxyKeyGenerator

    Private _GPRSurl As String
    WriteOnly Property GPRSurl() As String
        Set(ByVal value As String)
            _GPRSurl = value
        End Set
    End Property

    WriteOnly Property UseGPRSProxy() As Boolean
        Set(ByVal value As Boolean)
            _useGPRS = value
        End Set
    End Property

    WriteOnly Property GPRSProxyIP() As System.Net.IPAddress
        Set(ByVal value As System.Net.IPAddress)
            _GPRSproxyIP = value
        End Set
    End Property

    WriteOnly Property GPRSProxyPort() As Integer
        Set(ByVal value As Integer)
            _GPRSProxyPort = value
        End Set
    End Property

    Public Property IP_Address() As System.Net.IPAddress
        Get
            Return _ip_address
        End Get
        Set(ByVal value As System.Net.IPAddress)
            _ip_address = value
        End Set
    End Property

    Public Property IP_Port() As Integer
        Get
            Return _ip_port
        End Get
        Set(ByVal value As Integer)
            _ip_port = value
        End Set
    End Property
    Private _listenThread As Threading.Thread

    Public TCPreceiveBuffer() As Byte

#End Region

#Region "Ctors"
    ''' <summary>
    ''' Only the TcpClient is created here, so addresses must be set through the properties before
    ''' connecting. If creation fails, _socket stays Nothing and SendData then throws
    ''' TCPNotConnectedException.
    ''' </summary>
    Public Sub New()
        Try
            'Direct TCP
            _socket = New TcpClient
        Catch ex As Exception

        End Try
    End Sub

    'Overload for GPRS
    Public Sub New(ByRef IPAddr As System.Net.IPAddress, ByRef IPPort As Integer, ByVal UseGPRS As Boolean, _
                     ByRef GPRSAddr As System.Net.IPAddress, ByRef GPRSPort As Integer, ByRef GPurl As String)
        ' Both the site endpoint and the proxy endpoint are stored. On the GPRS route, a non-empty
        ' GPurl is resolved at connect time and replaces GPRSAddr.
        Try
            'BARE TCP
            _ip_address = IPAddr
            _ip_port = IPPort
            _useGPRS = UseGPRS
            _GPRSproxyIP = GPRSAddr
            _GPRSProxyPort = GPRSPort
            _socket = New TcpClient
            _GPRSurl = GPurl
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Replaces the exception handler with one that writes to the given file and uses a different
    ''' source label.
    ''' </summary>
    Public Sub ResetExHandlerForSuperman(ByVal exFileName As String)
        exHandler = New UnexpectedExceptionHandler("accTCPListener", True, True, exFileName)
    End Sub
#Region "Methods"

    ''' <summary>
    ''' Connects lazily. If the socket is not connected, one doConnect attempt is made, and failure
    ''' surfaces as TCPNotConnectedException; a SocketException from the write is also announced
    ''' through Message before it is rethrown.
    ''' </summary>
    Public Sub SendData(ByVal chunk() As Byte)
        Try
            If _socket Is Nothing Then Throw New TCPNotConnectedException

            If Not _socket.Connected Then
                If Not doConnect() Then
                    Throw New TCPNotConnectedException
                End If
            End If

            ' TCPConnect normally sets the stream. This line covers a socket that is connected but
            ' has no stream yet.
            If _stream Is Nothing Then _stream = _socket.GetStream
            Try
                _stream.Write(chunk, 0, chunk.Length)
            Catch ex As SocketException
                RaiseEvent Message(ex.Message & " [" & ex.ErrorCode & "]")
                Throw ex
            Catch ex As Exception
                Throw ex
            End Try

        Catch ex As TCPNotConnectedException
            Throw ex
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Aborting the listener is optional because doListenLoop calls disConnect itself from its
    ''' Finally block, where the thread is already ending. The socket is closed and cleared only
    ''' while Connected; the stream is closed independently.
    ''' </summary>
    Public Sub disConnect(Optional ByVal AbortThread As Boolean = False)
        Dim x As System.Exception
        Dim y As Threading.ThreadAbortException

        Try
            If AbortThread Then
                If _listenThread IsNot Nothing Then
                    Try
                        _listenThread.Abort()
                    Catch ex As Exception

                    End Try
                    Try
                        _listenThread = Nothing
                    Catch ex As Exception

                    End Try
                End If
            End If

            If _socket IsNot Nothing Then
                If _socket.Connected Then
                    _socket.Close()
                    _socket = Nothing
                End If
            End If

            If _stream IsNot Nothing Then
                _stream.Close()
                _stream = Nothing
            End If

        Catch y
            'ignore
        Catch x
            ' A ThreadAbortException is ignored, and everything else goes to the shared exception
            ' handler.
            exHandler.HandleException(x, True)
        End Try

    End Sub

    ''' <summary>
    ''' Any previous TcpClient is discarded and a new one is made, since a closed TcpClient cannot
    ''' be reconnected. Connection errors are reported through Message and give False instead of
    ''' throwing.
    ''' </summary>
    Private Function TCPConnect(ByRef ip As IPAddress, ByRef port As Integer) As Boolean

        Dim se As SocketException
        Dim x As Exception
        Try
            If _socket IsNot Nothing Then _socket.Close()
            _socket = New TcpClient()
            Try
                _socket.Connect(ip, port)
                If _socket.Connected Then
                    _stream = _socket.GetStream()
                    _listenThread = New Threading.Thread(AddressOf doListenLoop)
                    ' As a background thread, the listener does not keep the process alive on
                    ' exit.
                    _listenThread.IsBackground = True
                    _listenThread.Start()
                    Return True
                End If
            Catch se
                RaiseEvent Message(se.Message & " [" & se.ErrorCode & "]")
            Catch x
                RaiseEvent Message("Connect Error: " & x.Message)
            End Try
            Return False
        Catch x
            exHandler.HandleException(x, True)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' On both routes the outcome is taken from isConnected after TCPConnect, not from TCPConnect's
    ''' return value. Any exception disconnects and returns False.
    ''' </summary>
    Public Function doConnect() As Boolean
        Try
            If Not _useGPRS Then
                'BARE TCP
                TCPConnect(_ip_address, _ip_port)

                If isConnected Then
                    Return True
                End If

                RaiseEvent Message("Unable to connect to Site [doConnect]")
                Return False

            Else    'If _useGPRS = True then GPRS

                'Am I using a URL or an IP
                If _GPRSurl <> "" Then
                    Dim temp As String
                    ' A literal IP passes through ResolveDNS unchanged, and a host name becomes
                    ' its first resolved address. Failure throws ArgumentException, which the
                    ' outer Catch turns into disConnect and False.
                    If ResolveDNS(_GPRSurl, _ip_port, temp) Then
                        _GPRSproxyIP = System.Net.IPAddress.Parse(temp)
                    Else
                        RaiseEvent Message("Unable to resolved DNS. No connection attempted.")
                        Throw New ArgumentException
                    End If
                End If

                'BARE TCP Call
                TCPConnect(_GPRSproxyIP, _GPRSProxyPort)

                If isConnected Then

                    Dim keyAttemptCtr As Integer = 0

                    Dim data() As Byte = _ProxyKeyGen.GenerateProxyKeyByteArray(_ip_address.ToString, _ip_port)

                    RaiseEvent Message("Sending key now...")

                    ' If CustomCommand returns False, control falls through to the shared failure
                    ' path below.
                    If _AccCore.CustomCommand(data, 1) Then     'This holds the send and the wait.

                        ' After ProxyDelay the proxy is expected to have dropped the link if it
                        ' rejected the key, so isConnected's probe decides the result.
                        delay_ms(_AccCore.ProxyDelay, True)

                        If Not isConnected Then
                            'Site doesn't want to talk w you
                            RaiseEvent Message("GPRS KEY FAILED")
                            Return False
                        Else
                            RaiseEvent Message("GPRS KEY ACCEPTED")
                            Return True
                        End If

                    End If

                Else
                    RaiseEvent Message("Unable to connect to proxy server [doConnect]")
                End If

                ' Each GPRS failure that reaches here closes the connection and raises
                ' TCPconnectionUnexpectedlyClosed before returning False.
                disConnect()
                RaiseEvent TCPconnectionUnexpectedlyClosed()
                Return False

            End If

        Catch ex As Exception
            exHandler.HandleException(ex, True)
            disConnect()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' portNo only appears in the Message text. For a host name, the first entry of AddressList is
    ''' used, whatever its address family.
    ''' </summary>
    Public Function ResolveDNS(ByVal ipAddrStr As String, ByVal portNo As Integer, ByRef resolvedIP As String) As Boolean
        Dim addresses() As IPAddress
        Dim h As IPHostEntry
        Dim ip As IPAddress
        If Not IPAddress.TryParse(ipAddrStr, ip) Then
            Try
                RaiseEvent Message("Searching for " & ipAddrStr & " : " & portNo.ToString & " ...")
                h = Dns.GetHostEntry(ipAddrStr)
                addresses = h.AddressList()
                resolvedIP = addresses(0).ToString()
                RaiseEvent Message(resolvedIP & " : " & portNo.ToString & " FOUND.")
                Return True
            Catch ex As Exception
                RaiseEvent Message(ipAddrStr & " : " & portNo.ToString & " NOT FOUND.")
                RaiseEvent Message("Error: " & ex.Message & " Please verify the IP address, domain name, port number or your DNS server and try again.")
                Return False
            End Try
        Else
            resolvedIP = ipAddrStr
            Return True
        End If

    End Function

    ''' <summary>
    ''' Runs on _listenThread until the remote side closes, the stream fails, or the thread is
    ''' aborted.
    ''' </summary>
    Private Sub doListenLoop()
        Dim data() As Byte
        Dim inBytes As Integer
        Dim x As Exception
        Dim ThreadAbortEx As Threading.ThreadAbortException
        Try
            'Listens for responses from the agent after sending binary data

            Dim size As Integer = 1024
            ReDim data(size)

            Try
                Do
                    ' VB array bounds are inclusive, so this gives 1025 bytes. Each pass allocates
                    ' a fresh array, so an array a handler kept from an earlier event is not
                    ' overwritten.
                    ReDim data(size)
                    inBytes = _stream.Read(data, 0, data.Length)
                    ' Trims to the count read: 10 bytes gives data(9), 10 elements. When Read
                    ' returns 0 because the peer closed, data(-1) is an empty array, raised once
                    ' before the loop ends.
                    ReDim Preserve data(inBytes - 1)
                    RaiseEvent dataByteReceived(data)
                Loop While inBytes <> 0
            Catch ex As IO.IOException
                RaiseEvent TCPconnectionUnexpectedlyClosed()
                RaiseEvent Message(ex.Message)
            Catch ex As ObjectDisposedException
                RaiseEvent TCPconnectionUnexpectedlyClosed()
                RaiseEvent Message(ex.Message)
            End Try
        Catch ThreadAbortEx
            'ignore this or we'll get an exception alert
        Catch x
            exHandler.HandleException(x, True)
        Finally
            ' Every exit tears down the connection and raises TCPconnectionUnexpectedlyClosed, so
            ' after an IOException or ObjectDisposedException handlers see that event twice.
            disConnect()
            RaiseEvent TCPconnectionUnexpectedlyClosed()
        End Try

    End Sub

    Private Sub dataIsRecieved(ByRef data() As Byte)
        Dim hexString As String = Nothing
        Dim sDateTimeStr As String
        Dim x As Exception
        Try
            If data.Length > 0 Then
                ' Each byte becomes two uppercase hex digits plus a space; bytes 5 and 171 give
                ' "05 AB ".
                For Each b As Byte In data
                    'force to two char
                    If Hex(b).ToString.Length < 2 Then
                        hexString &= "0" & Hex(b) & " "
                    Else
                        hexString &= Hex(b) & " "
                    End If
                Next
            End If

            sDateTimeStr = "Data rec'd in listening loop (" & System.DateTime.Now.ToShortTimeString & " + " & System.DateTime.Now.Second.ToString _
                & "." & System.DateTime.Now.Millisecond.ToString & " s): "

        Catch x
            exHandler.HandleException(x, True)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False when there is no socket. Otherwise a zero-length write probes the stream; an
    ''' IOException is reported through Message and TCPconnectionUnexpectedlyClosed and leaves the
    ''' result False.
    ''' </summary>
    Public ReadOnly Property isConnected() As Boolean
        Get
            Dim se As SocketException

            isConnected = False
            If _socket Is Nothing Then
                isConnected = False
                Exit Property
            Else
                Dim dummy(0) As Byte
                Try
                    If _stream IsNot Nothing Then

                        _stream.Write(dummy, 0, 0)

                    End If
                    Return _socket.Connected
                Catch ex As IOException
                    'This happens if it tries to write to a socket that was closed. We expect to give an error.
                    RaiseEvent Message("Port is not Connected")
                    RaiseEvent Message("Exception: " & ex.Message)
                    RaiseEvent TCPconnectionUnexpectedlyClosed()
                Catch ex As Exception
                    exHandler.HandleException(ex, True)
                End Try
            End If
        End Get
    End Property

    ''' <summary>
    ''' Must be set before doConnect takes the GPRS route, since the key is sent through this
    ''' object.
    ''' </summary>
    Public WriteOnly Property AccCoreRef() As AccCoreFramework.AccCore
        Set(ByVal value As AccCoreFramework.AccCore)
            _AccCore = value
        End Set
    End Property


#End Region

End Class
