Imports AccCrypt_Net20
Imports System.Threading
Imports DraraRen.GlobalUtility
Imports L337Toolkit
Imports System.Net.Sockets
Imports AccCoreShared
Imports System.Xml.Serialization
Imports BRARENIA.AccCoreShared
Imports System.Xml
Imports System.Timers
Imports System.Windows.Forms

Namespace AccCoreFramework
Partial Public Class AccCore

#Region "Declarations"

    ' Exception Handler
    Private eh As L337Toolkit.UnexpectedExceptionHandler

    ' Varible used to determine if modem lock timer is enabled
    Private _modemLockEnabled As Boolean

    ' Modem lock timer tick count
    Private _modemLockTicks As Integer
    Private b As Integer
    Private c As Integer

    ' Exception Handler
    Private exHandler As L337Toolkit.UnexpectedExceptionHandler

    ' Constant values
    Private Const J As Integer = 114
    Private Const kConst As Integer = 255
    Private Const K As Integer = 128
    Private Const lConst As Integer = 130
    Private Const L As Integer = 132
    Private Const mConst As Integer = 169
    Private Const M As Integer = 161
    Private Const q As Integer = 13
    Private Const r As Integer = 4000
    Private Const t As Integer = 14

    Private _crcTable() As Integer ' CRC array

    Private _serialConnectData As ConnectData

#End Region


#Region "CRC"
    Private Sub InitCRCTable()
        Try
            ' 256 entries, one per byte value, each below 65536. _crcTable is only filled here, so this
            ' must run before any lookup into it.
            _crcTable = New Integer() {0, 4129, 8258, 12387, 16516, 20645, 24774, 28903, 33032, 37161, 41290, 45419, 49548,
            53677, 57806, 61935, 4657, 528, 12915, 8786, 21173, 17044, 29431, 25302, 37689, 33560, 45947, 41818, 54205,
            50076, 62463, 58334, 9314, 13379, 1056, 5121, 25830, 29895, 17572, 21637, 42346, 46411, 34088, 38153, 58862,
            62927, 50604, 54669, 13907, 9842, 5649, 1584, 30423, 26358, 22165, 18100, 46939, 42874, 38681, 34616, 63455,
            59390, 55197, 51132, 18628, 22757, 26758, 30887, 2112, 6241, 10242, 14371, 51660, 55789, 59790, 63919, 35144,
            39273, 43274, 47403, 23285, 19156, 31415, 27286, 6769, 2640, 14899, 10770, 56317, 52188, 64447, 60318, 39801,
            35672, 47931, 43802, 27814, 31879, 19684, 23749, 11298, 15363, 3168, 7233, 60846, 64911, 52716, 56781, 44330,
            48395, 36200, 40265, 32407, 28342, 24277, 20212, 15891, 11826, 7761, 3696, 65439, 61374, 57309, 53244, 48923,
            44858, 40793, 36728, 37256, 33193, 45514, 41451, 53516, 49453, 61774, 57711, 4224, 161, 12482, 8419, 20484,
            16421, 28742, 24679, 33721, 37784, 41979, 46042, 49981, 54044, 58239, 62302, 689, 4752, 8947, 13010, 16949,
            21012, 25207, 29270, 46570, 42443, 38312, 34185, 62830, 58703, 54572, 50445, 13538, 9411, 5280, 1153, 29798,
            25671, 21540, 17413, 42971, 47098, 34713, 38840, 59231, 63358, 50973, 55100, 9939, 14066, 1681, 5808, 26199,
            30326, 17941, 22068, 55628, 51565, 63758, 59695, 39368, 35305, 47498, 43435, 22596, 18533, 30726, 26663, 6336,
            2273, 14466, 10403, 52093, 56156, 60223, 64286, 35833, 39896, 43963, 48026, 19061, 23124, 27191, 31254, 2801,
            6864, 10931, 14994, 64814, 60687, 56684, 52557, 48554, 44427, 40424, 36297, 31782, 27655, 23652, 19525, 15522,
            11395, 7392, 3265, 61215, 65342, 53085, 57212, 44955, 49082, 36825, 40952, 28183, 32310, 20053, 24180, 11923,
            16050, 3793, 7920}
        Catch exc As Exception
            exHandler.HandleException(exc, True)
        End Try
    End Sub

#End Region

#Region "Methods"

#Region "Packet Manipulation"
    ''' <summary>
    ''' Shifts bytes from StartPt onward down to index 0, then shrinks the caller's array to Length
    ''' - StartPt. For example, 10 bytes with StartPt 3 leaves the former bytes 3..9 as a 7-byte
    ''' array. StartPt 0 changes nothing, and StartPt equal to Length leaves an empty array.
    ''' </summary>
    Sub StripBeginningBytes(ByRef ByteArray() As Byte, ByVal StartPt As Integer)
        Try
            ' strips off sendHeader bytes, and shifts array cells down

            For i As Integer = StartPt To ByteArray.Length - 1
                ByteArray(i - StartPt) = ByteArray(i)
            Next i

            'Trim last zero byte from ByteArray array
            ReDim Preserve ByteArray(ByteArray.Length - 1 - StartPt)
        Catch exc As Exception
            exHandler.HandleException(exc, True)
        End Try
    End Sub

    Sub StripEndBytes(ByRef ByteArray() As Byte, ByVal NumBytesToStrip As Integer)
        Try

            'Trim last zero byte from ByteArray array
            ReDim Preserve ByteArray(ByteArray.Length - NumBytesToStrip - 1)
        Catch exc As Exception
            exHandler.HandleException(exc, True)
        End Try
    End Sub
#End Region

#Region "Serial Ports"

    Private Function StripNullTerminators(ByVal s As String) As String
        Try
            ' Nothing and "" both return "" before any encoding work.
            If Len(s) = 0 Then
                Return ""
            End If

            Dim UnicodeBytes() As Byte
            Dim ASCIIBytes() As Byte
            Dim AsciiChars() As Char
            Dim AsciiString As String
            Dim asciienc As Text.Encoding
            Dim unicodeenc As Text.Encoding

            asciienc = Text.Encoding.ASCII
            unicodeenc = Text.Encoding.Unicode
            ' Converting to ASCII turns every non-ASCII character into '?', which the last Trim
            ' then removes from both ends together with NUL characters.
            UnicodeBytes = unicodeenc.GetBytes(s)
            ASCIIBytes = Text.Encoding.Convert(unicodeenc, asciienc, UnicodeBytes)
            ReDim AsciiChars(asciienc.GetCharCount(ASCIIBytes, 0, ASCIIBytes.Length))
            asciienc.GetChars(ASCIIBytes, 0, ASCIIBytes.Length, AsciiChars, 0)

            AsciiString = New String(AsciiChars)
            AsciiString = AsciiString.Trim(New Char() {Microsoft.VisualBasic.ChrW(0), "c"c})

            Return AsciiString.Trim(New Char() {Microsoft.VisualBasic.ChrW(0), "?"c})
        Catch exc As Exception
            eh.HandleException(exc, True)
        End Try
    End Function

    Public Function GetPortNames(ByVal numPorts As Integer) As ICollection
        Try
            ' Keyed by the integer port number so the values come back in numeric order (COM2
            ' before COM10). A repeated number makes Add throw, and the handler then leaves the
            ' result as Nothing.
            Dim SortedPortSList As New SortedList()
            Dim pNum As String
            Dim cc As Integer

            Dim Portnames() As String = System.IO.Ports.SerialPort.GetPortNames()
            ' With no ports listed, an empty array is returned rather than Nothing.
            If Portnames Is Nothing Then
                Dim tempports As New List(Of String)

                Return tempports.ToArray()
            Else
                For Each s As String In Portnames
                    pNum = StripNullTerminators(s)
                    If InStr(pNum, "COM", CompareMethod.Text) > 0 Then
                        ' Drops the first three characters and reads the rest with Val, which
                        ' yields 0 for text that does not start with a number. For example "COM12"
                        ' gives 12.
                        pNum = Right(pNum, Len(pNum) - 3)
                        cc = Val(pNum)
                        If cc <= numPorts Then
                            ' The name is rebuilt from the parsed number, so the returned text is
                            ' always "COM" plus digits.
                            pNum = "COM" & cc
                            SortedPortSList.Add(cc, pNum)
                        End If
                    End If
                Next

                Return SortedPortSList.Values()
            End If
        Catch exc As Exception
            exHandler.HandleException(exc, True)
        End Try
    End Function

    ''' <summary>
    ''' Opens the requested port
    ''' </summary>
    ''' <param name="Baudrate">Specify baudrate</param>
    ''' <param name="CommPort">Specify port</param>
    ''' <returns>Boolean</returns>
    Public Function OpenPort(ByVal Baudrate As Integer, ByVal CommPort As Integer, Optional ByVal useWriteDelay As Boolean = False, Optional ByVal Use1stopBit As Boolean = False)
        Try
            _serialConnectData = New ConnectData
            _serialConnectData.BaudeRate = Baudrate
            _serialConnectData.ComPort = CommPort

            _serialConnectData.ConnectType = DraraRen.GlobalUtility.CommConnectionType.Hardwire


            ' Reset the modem lock varibles
            ResetModemLock()


            ' Flag tcp as false
            isTCP = False


            ' Any connected TCP client is dropped first, so only one connection type is active at
            ' a time.
            If TCPClient IsNot Nothing Then

                If TCPClient.isConnected Then
                    ' Disconnect tcp client
                    TCPClient.disConnect(False)
                End If
            End If

            If oCommport Is Nothing Then
                oCommport = New IO.Ports.SerialPort
            End If

            ' Ensure port is closed before opening
            If oCommport.IsOpen Then
                ClosePortSimple()
            End If

            With oCommport
                ' set the properties of our SerialPort Object
                .PortName = "COM" & CommPort    ' Set port number

                .BaudRate = CType(Baudrate, String)   ' Set baud rates
                .DataBits = 8 ' Set data bits
                .Parity = System.IO.Ports.Parity.None 'Set parity to none
                ' Two stop bits is the default. Use1stopBit selects one.
                If Not Use1stopBit Then
                    .StopBits = System.IO.Ports.StopBits.Two  ' Set 2 stop bits
                Else
                    .StopBits = System.IO.Ports.StopBits.One  ' Set 1 stop bit
                End If

                .Handshake = System.IO.Ports.Handshake.None   ' Set no handshake

                '==================================================================
                ' Select threshold of one to trigger event, IMPORTANT !
                '==================================================================
                .ReceivedBytesThreshold = 1

                ' sets DTR (Data Terminal Ready) to true (make the connection)
                .DtrEnable = True
                ' sets RTS (Request To Send) to True (more hardware stuff)
                .RtsEnable = True

                .WriteTimeout = 2500

                .ReadTimeout = 2500

                If Not .IsOpen Then

                    .Open()    ' Open communication port 
                End If

                ' Gives the port 100 ms before IsOpen is checked and the result reported.
                delay_ms(100, True)

                If oCommport.IsOpen Then
                    RaiseEvent Message("COM Port " & oCommport.PortName & " opened.")
                Else
                    RaiseEvent Message("COM Port " & oCommport.PortName & " failed to open.")
                    Return False
                End If
            End With

            Return True
        Catch ex As InvalidOperationException
            RaiseEvent Message("The specified port is open")


        Catch ex As ArgumentOutOfRangeException
            RaiseEvent Message("One or more port properties are invalid")


        Catch ex As ArgumentException
            RaiseEvent Message("The port name does not begin with 'COM' or the file type of the port is not supported")

        Catch ex As IO.IOException
            RaiseEvent Message("The port does not exist or is in an invalid state")

        Catch ex As UnauthorizedAccessException
            RaiseEvent Message("Access is denied to the port")
            RaiseEvent Message(" - Another program may be occupying the port at this time")

        Catch ex As Exception
            RaiseEvent Message(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reuses whatever settings oCommport already has and changes only the port name. Every
    ''' failure, including oCommport being Nothing, is reported as ERR rather than thrown.
    ''' </summary>
    Public Function CheckModemDTR(ByVal comPort As Integer, ByVal strDTR As String) As ACCCommServer.ModemResponses
        Try

            Dim str As String

            If oCommport.IsOpen Then
                ' Close comm port if open
                ClosePortSimple()
            End If

            With oCommport
                ' Begin communication 
                .PortName = "COM" & comPort ' Set port number

                ' Open com port
                If Not .IsOpen Then
                    .Open()
                End If

                str = Trim(strDTR)
                ' Builds the command as "AT" + trimmed text + carriage return. For example " &D2 "
                ' becomes "AT&D2" followed by CR.
                str = "AT" & str & vbCr ' Dial number command
                Return SendCmdToModem(str, False, False)
            End With

        Catch ex As InvalidOperationException
            Return ACCCommServer.ModemResponses.ERR

        Catch ex As ArgumentOutOfRangeException
            Return ACCCommServer.ModemResponses.ERR

        Catch ex As ArgumentException
            Return ACCCommServer.ModemResponses.ERR

        Catch ex As IO.IOException
            Return ACCCommServer.ModemResponses.ERR

        Catch ex As UnauthorizedAccessException
            Return ACCCommServer.ModemResponses.ERR

        Catch ex As Exception
            Return ACCCommServer.ModemResponses.ERR
        End Try

    End Function

    ''' <summary>
    ''' The Finally block always closes the port, so True means only that the port could be opened,
    ''' and it is left closed. A failed close also makes the result False.
    ''' </summary>
    Public Function ValidatePort(ByVal CPort As String) As Boolean
        Dim ValidPort As Boolean
        ValidPort = True
        Try
            ' Check for instance where the port is already open
            With oCommport
                If .IsOpen Then
                    .Close()
                    ' Waits 1000 ms after closing before the same object is reopened under the new
                    ' name.
                    delay_ms(1000, True)
                End If

                .PortName = CPort
                .Open()
                If .IsOpen Then
                    ValidPort = True
                Else
                    ValidPort = False
                End If
            End With
            Return ValidPort

        Catch ex As InvalidOperationException
            ValidPort = False

        Catch ex As ArgumentOutOfRangeException
            ValidPort = False

        Catch ex As ArgumentException
            ValidPort = False

        Catch ex As IO.IOException
            ValidPort = False

        Catch ex As UnauthorizedAccessException
            ValidPort = False

        Catch ex As Exception
            ValidPort = False

        Finally
            If Not ClosePort() Then
                ValidPort = False
            End If
        End Try

        Return ValidPort
    End Function

    ''' <summary>
    ''' Returns True whether or not the port was open. It returns False only when closing throws,
    ''' because the function then ends without a Return.
    ''' </summary>
    Public Function ClosePort() As Boolean
        Try
            If oCommport.IsOpen Then
                oCommport.Close()

                RaiseEvent Message("COM Port " & oCommport.PortName & " closed.")

                ' Delay before completing a new connection
                delay_ms(1000, True)
            Else
                ' Fire an event that the port is not open
                If Not isTCP Then
                    RaiseEvent Message("Serial Port " & oCommport.PortName & " is not open (or does not exist).")
                End If

            End If

            Return True

        Catch exc As Exception
            exHandler.HandleException(exc, True)
            RaiseEvent Message("Close COM Port " & oCommport.PortName & " failed.")

        End Try
    End Function

    ''' <summary>
    ''' Closes without raising a Message and then waits 2000 ms. Because delay_ms only sleeps below
    ''' 2000, this wait always takes the busy loop that pumps window messages until the time has
    ''' passed.
    ''' </summary>
    Public Sub ClosePortSimple()
        Try
            ' Make sure we won't generate an error when trying to close an open
            ' port.
            If Not oCommport Is Nothing Then
                If oCommport.IsOpen Then
                    ' Force the close
                    oCommport.Close()

                    ' Add another extra delay after forcing the port.close
                    delay_ms(2000, True)
                End If
            End If

        Catch exc As Exception
            exHandler.HandleException(exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checks to see if the criteria for a modem is met
    ''' </summary>
    ''' <param name="strModem">Modem to specify</param>
    ''' <returns>Boolean</returns>
    Public Function IsModemConnected(ByVal strModem As String) As Boolean
        ' True only when connect data exists, marks a modem, names the same modem
        ' (case-insensitive), the port is open and carrier detect is held.
        If _serialConnectData Is Nothing Then
            Return False
        End If

        If _serialConnectData.IsModem Then
            ' Make certain string tested is the same as the current modem
            If String.Compare(strModem, _serialConnectData.ModemString, True) = 0 Then
                ' Ensure the communication port exists
                If oCommport Is Nothing Then
                    Return False
                End If

                ' Ensure the commport is open
                If oCommport.IsOpen Then
                    ' Make sure the modem has signaled that it is on-line
                    If oCommport.CDHolding Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shared and blocking. Below 2000 ms it sleeps the thread, then pumps messages once if doEves
    ''' is set. At 2000 ms or more it ignores doEves and spins on Application.DoEvents until
    ''' timeGetTime passes the deadline, so UI handlers can run again during the wait.
    ''' </summary>
    Public Shared Sub delay_ms(ByVal ms_count As Long, Optional ByVal doEves As Boolean = True)
        Try
            'M501 - see if the call is that short to warrant not calling thread.sleep
            If ms_count < 2000 Then
                Thread.Sleep(ms_count)
                If doEves AndAlso IsMessageThread() Then
                    Application.DoEvents()
                End If
                Exit Sub
            End If

            Dim initial As Long = 0

            initial = Int(ms_count) + AccCoreShared.timeGetTime()

            Do While AccCoreShared.timeGetTime() < initial
                If IsMessageThread() Then Application.DoEvents() Else Thread.Sleep(10)
            Loop
        Catch exc As Exception
            Debug.Print("")
        End Try
    End Sub

    ''' <summary>
    ''' True on the thread of the program's forms. Under Mono a DoEvents on a comm worker thread
    ''' takes the X events the UI thread waits for (a list that scrolls then hangs), so only this
    ''' thread pumps messages.
    ''' </summary>
    Public Shared Function IsMessageThread() As Boolean
        Return Application.OpenForms.Count = 0 OrElse Not Application.OpenForms(0).InvokeRequired
    End Function

    Public Function GetACCSettings() As ACCSettings

        ' Reads the settings file under DataFolderTools' data path. A missing file, or one that
        ' fails to deserialize, yields Nothing.
        Dim xpath As String = DataFolderTools.GetDataPath() & "\ACCSettings.xml"
        Dim ser As XmlSerializer = New XmlSerializer(GetType(ACCSettings))
        Dim accSetup As ACCSettings
        Dim tmpstring As String

        Try

            If System.IO.File.Exists(xpath) Then
                Using myFileStream As New System.IO.FileStream(xpath, IO.FileMode.Open, IO.FileAccess.Read)
                    Try
                        accSetup = CType(ser.Deserialize(myFileStream), ACCSettings)
                        'Now that we know that we have an ACCSettings.xml file, we are going to 
                        'making sure that it is not the old 1.0.0.3 version that did not include AT before 
                        'it. If it does not have it then we are simply going to place the AT at the beginning
                        'of the string
                        tmpstring = accSetup.ModemInitialization
                        If Len(tmpstring) > 0 Then
                            ' Adds "AT" only when it appears nowhere in the string,
                            ' case-insensitive. For example "&F" becomes "AT&F", while "at&f" is
                            ' unchanged. An empty string is left as is.
                            If InStr(tmpstring, "AT", CompareMethod.Text) <= 0 Then
                                tmpstring = "AT" + tmpstring
                                accSetup.ModemInitialization = tmpstring
                            End If
                        End If

                    Catch ex As Exception
                        ''If we get an exception at this point, then we know that the current ACCSettings.xml file is broken.

                    End Try

                    myFileStream.Close()

                    Return accSetup

                End Using
            Else
                'No world settings are available

            End If

            Return Nothing

        Catch ex As Exception

            exHandler.HandleException(ex, True)

        Finally

            'Do Nothing

        End Try
    End Function


    Private Sub GetACCSettings2()

        Dim accSetup As ACCSettings
        ' Reads from L337Toolkit.ProgramPaths.DataPathName, not DataFolderTools.GetDataPath.
        Dim xpath As String = L337Toolkit.ProgramPaths.DataPathName & "\ACCSettings.xml"
        Dim ser As XmlSerializer = New XmlSerializer(GetType(ACCSettings))
        Dim tmpstring As String
        Try

            If System.IO.File.Exists(xpath) Then

                Using myFileStream As New System.IO.FileStream(xpath, IO.FileMode.Open, IO.FileAccess.Read)
                    Try
                        accSetup = CType(ser.Deserialize(myFileStream), ACCSettings)
                        'Now that we know that we have an ACCSettings.xml file, we are going to 
                        'making sure that it is not the old 1.0.0.3 version that did not include AT before 
                        'it. If it does not have it then we are simply going to place the AT at the beginning
                        'of the string
                        tmpstring = accSetup.ModemInitialization
                        If Len(tmpstring) > 0 Then
                            If InStr(tmpstring, "AT", CompareMethod.Text) <= 0 Then
                                tmpstring = "AT" + tmpstring
                                accSetup.ModemInitialization = tmpstring
                            End If
                        End If
                        ' Only a parsed file updates CustomModemInitValue. A missing file clears
                        ' it, and a broken file leaves the previous value in place.
                        CustomModemInitValue = accSetup.ModemInitialization
                    Catch ex As Exception
                        ''If we get an exception at this point, then we know that the current ACCSettings.xml file is broken.

                    End Try

                    myFileStream.Close()

                End Using
            Else
                'No local settings are available
                CustomModemInitValue = ""

            End If

        Catch ex As Exception

            exHandler.HandleException(ex, True)
            Return
        Finally
            'nothing to do right now
        End Try
    End Sub

#End Region

#Region "Blazer Mode Test On"
    Private Sub ResetModemLock()
        Try
            _modemLockEnabled = False                  ' Set modem lock to false
            ' Stops the timer as well as clearing the flag and count, so no tick runs against the
            ' cleared state.
            _modemLockTmr.Enabled = False ' Stop timer
            _modemLockTicks = 0                      ' Reset tmr tick count
        Catch exc As Exception
            exHandler.HandleException(exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' The flag and tick count are cleared before the timer starts, so a call while the timer is
    ''' running starts the count over. _modemLockEnabled is set True only after the timer is started. Any exception
    ''' is swallowed without notice.
    ''' </summary>
    Private Sub SetModemLockTimeDelay()
        Try
            _modemLockEnabled = False

            _modemLockTicks = 0

            If Not _modemLockTmr.Enabled = True Then
                _modemLockTmr.Start()
            End If

            ' Set the global flag to reflect that the modem may be active online
            _modemLockEnabled = True

        Catch exc As Exception
        End Try
    End Sub
#End Region

#End Region

End Class
End Namespace
