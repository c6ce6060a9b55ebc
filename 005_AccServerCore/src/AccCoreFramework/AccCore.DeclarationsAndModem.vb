Option Strict Off
Option Explicit On

Imports System.io, System.threading, System.Runtime.InteropServices
Imports L337Toolkit
Imports System.reflection
Imports System.IO.Ports

Namespace AccCoreFramework

    Partial Public Class AccCore
#Region "Block Declarations"

#Region "PHX Local Enum Declarations"

        ''' <summary>
        ''' Values 1–9 are local port faults; 201–212 and 453–455 sit 200 above the phxCommErrors
        ''' codes of the same meaning, e.g. CRCBad 254 becomes BadCRC 454.
        ''' </summary>
        Public Enum CommErrors
            NoError = 0

            ''' <summary>
            ''' Members after NoResponse take the next number implicitly (CommPortNotOpen 2 through
            ''' InvalidPortState 9), so inserting a member here renumbers every one below it.
            ''' </summary>
            NoResponse = 1 'Hardware asserted - no response
            CommPortNotOpen 'Software-Comm port has not been opened
            ReceiveBufferOverflow
            InvalidCRC
            ModemPortNotOpen
            CommInDemoMode
            AccessToPortDenied 'Another process is using the comm port currently
            InvalidPortParameters
            InvalidPortState

            DataOutOfRange = 201
            SystemEventBufferFull = 204
            MaxStationsOn = 206
            CommTestFailure = 208
            InvalidCharacter = 209
            PacketOutOfSequence = 210
            OperationalControlFailure = 211
            SSGModeError = 212

            CommandIncomplete = 453
            BadCRC = 454
            UnknownCommand = 455

            ErrorTimeout = NoResponse
            HW_FW_Mismatch = 456
            NoFlowDataForDate = 457
            CustomManualDoesNotContainProgram = 458
        End Enum

        Public Enum phxCommErrors
            NoError = 0
            OutOfRangeValue = 1
            NoMoreUserFieldControllerPrograms = 2
            UserFieldControllerProgramNotFound = 3
            SystemEventBufferFull = 4
            FieldControllerProgramIDZero = 5
            NoMoreStationsCanBeRun = 6
            StationSizeIsZero = 7
            CommTestFailed = 8
            InvalidASCIICharacter = 9
            SequentialPacketOutOfSequence = 10
            OperationCommandCannotBeExecuted = 11
            TryingSSGWhileNotInSSGSmartStackMode = 12

            CommmandIncomplete = 253
            CRCBad = 254
            CommandUnknown = 255
        End Enum

#End Region

#Region "Constants"
        Private Const ESC As Integer = 255
        Private Const LF As Integer = 161
        Private Const TIMEFORPHXRESPONSE As Integer = 1000
        Private Const MODEMRESPONSETIMEOUT As Integer = 4000
#End Region

#Region "Modem Communication Variables"

        Private mReceiveTimeCount As Integer
        Private mblnCommPortOpen As Boolean
        Private mblnCommDemoMode As Boolean
        Private mblnComErr As Boolean
        Private gstrConfig As String
        Private gblnTimeOut As Boolean
        Private mintCommCounter As Integer
#End Region

#Region "State Machine Variables"

        Private mModemResponse As ACCCommServer.ModemResponses
        Private Enum enumParseMSGState
            Idle = 0
            HEX3C = 1       'header 2 byte flag option
            HEXC3 = 2       'header 3 byte status option
            HEX82 = 3       'header 3 Cmd and Subject byte option
        End Enum

#End Region

#Region "Modular Level Variables"

        Private mtcpBlnTimedOut As Boolean

        Private mExceptionHandler As L337Toolkit.UnexpectedExceptionHandler
        Private mCommExceptionHandler As L337Toolkit.UnexpectedExceptionHandler

#End Region

#Region "Delegates"
        Public Delegate Sub ACCLEDchangeEventHandler(ByVal Rec As Boolean, ByVal Xmit As Boolean)
        Public Delegate Sub ForcedDisconnectEventHandler(ByVal sender As Object)
        Public Delegate Sub HeartbeatReceivedEventHandler(ByVal cAddress As Integer, ByVal AckRequired As Boolean)
        Public Delegate Sub IncomingMsgReceivedEventHandler()
        Public Delegate Sub IncrementTransmissionCounterEventHandler()
        Public Delegate Sub MessageBlankLineEventHandler()
        Public Delegate Sub MessageEventHandler(ByVal Msg As String)
        Public Delegate Sub MessageOutgoingEventHandler(ByVal OutMsg() As Byte)
        Public Delegate Sub MessageReceivedEventHandler(ByVal InMsg() As Byte, ByVal NotExpected As Boolean)
        Public Delegate Sub MessageReceivedRawEventHandler(ByVal InMsg() As Byte)
        Public Delegate Sub PostDisconnectEventHandler(ByVal sender As Object, ByVal strMSG As String)
        Public Delegate Sub PostMessageToStatusWindowEventHandler(ByVal sender As Object, ByVal strMSG As String, ByVal blnFailure As Boolean)
        Public Delegate Sub PostModemCmdEventHandler(ByVal sender As Object, ByVal strMSG As String)
        Public Delegate Sub PostModemDialCmdEventHandler(ByVal sender As Object, ByVal strMSG As String)
        Public Delegate Sub PostPortProblemMSGEventHandler(ByVal sender As Object, ByVal comE As Object)
        Public Delegate Sub ReportStationsEventHandler(ByVal aSta As structActiveStations, ByVal cAddress As Integer, ByVal IsAckRequired As Boolean)
        Public Delegate Sub StationsOnReceivedEventHandler(ByVal cAddress As Integer)
        Public Delegate Sub StopContinuousEventHandler()
        Public Delegate Sub TCPRetryEventHandler()
        Public Delegate Sub TCPRetrySuccessfulEventHandler()
        Public Delegate Sub TCPconnectionUnexpectedlyClosedEventHandler()
        Public Delegate Sub TCPparseErrorDetectedEventHandler()
        Public Delegate Sub TCPtimeoutEvEventHandler()
        Public Delegate Sub WaitingEventHandler(ByVal sender As Object)
#End Region

#Region "Events"
#End Region

#Region "Connect Variables"
        ''' <summary>
        ''' Compared case-insensitively with the next init string while locking to the modem; a
        ''' match with carrier still present lets OpenPortModem keep the live call instead of
        ''' redialing.
        ''' </summary>
        Private LastModemString As String
        Private mconnData As DraraRen.GlobalUtility.ConnectData
        Private PortPersisted As Boolean
        Private ModemLockSecondsElapsed As Integer
        Private modemLockTime As Integer
#End Region


#End Region

#Region "Modem Methods"

        Private Delegate Sub RETRYOPERATION()

        ''' <summary>
        ''' Opens the connection to the comport (modem) to initialize session
        ''' </summary>
        ''' <returns>The last response received from the modem</returns>
        ''' <param name="Baudrate">Rate of transfer to the port</param>
        ''' <param name="CommPort">Identification number of the comport</param>
        ''' <param name="PortType">Specifies whether this is a serial or TCP connection</param>
        ''' <param name="ModemStr">Contains the string needed to initialize a modem to connect to the site</param>
        Public Function OpenPortModem(ByVal Baudrate As Integer, ByVal CommPort As Integer, Optional ByVal PortType As Boolean = False, Optional ByVal ModemStr As String = "", _
                    Optional ByVal blnLockOnModem As Boolean = False, Optional ByVal iModLockTimeout As Integer = 295) As ACCCommServer.ModemResponses

            Dim blnNewPort As Boolean
            Dim ModResponse As ACCCommServer.ModemResponses
            Dim i As Integer
            Dim strConfig As String
            Dim iRetryCounter As Integer

            Try

                'Param Addition
                mconnData = New DraraRen.GlobalUtility.ConnectData
                mconnData.BaudeRate = Baudrate
                mconnData.ComPort = CommPort
                mconnData.LockToModem = blnLockOnModem
                mconnData.ModemString = ModemStr
                mconnData.ConnectType = DraraRen.GlobalUtility.CommConnectionType.Modem
                ' Disconnect routes on isTCP, so it must be cleared here for later hangups to take
                ' the modem path.
                isTCP = False

                ' Clamp the lock time into the MODEMLOCK_MIN_SEC to MODEMLOCK_MAX_SEC range; the
                ' default of 295 is also subject to this clamp.
                If iModLockTimeout < DraraRen.GlobalUtility.MODEMLOCK_MIN_SEC Then
                    iModLockTimeout = DraraRen.GlobalUtility.MODEMLOCK_MIN_SEC
                End If
                If iModLockTimeout > DraraRen.GlobalUtility.MODEMLOCK_MAX_SEC Then
                    iModLockTimeout = DraraRen.GlobalUtility.MODEMLOCK_MAX_SEC
                End If
                'SET THE NEW PORT BOOLEAN TO FALSE TO DICTATE WHETHER THE PORT IS NEW OR NOT
                blnNewPort = False

                'MODEM LOCK LENGTH IN SECONDS THAT WILL IMMEDIATELY AVERT THE AUTOREQUEST
                modemLockTime = CType(iModLockTimeout, Integer)

                'DROP ANY OPEN TCP CONNECTION BEFORE USING THE MODEM
                If TCPClient IsNot Nothing Then
                    ' Only a connected client is dropped; the TCP client object itself is kept.
                    If TCPClient.isConnected Then TCPClient.disConnect(False)
                End If

                'CREATE AN INTANCE OF THE COMPORT OBJECT
                If (oCommport Is Nothing) Then oCommport = New System.IO.Ports.SerialPort

                ' Lock path: the call is kept up only when the init string matches the previous
                ' one and carrier detect is still asserted; every other case falls through to a
                ' full reset and redial.
                If blnLockOnModem Then
                    If Len(LastModemString) > 0 Then
                        If String.Compare(LastModemString, ModemStr, ignoreCase:=True) = 0 Then
                            'THE SAME OLD INIT STRING & LOCKING TO MODEM ON LET'S AVOID HANGING UP THE LINE
                            ResetModemLock()

                            'DETERMINE IF A CARRIER IS PRESENT AS A POINT OF REFERENCE
                            If oCommport.IsOpen AndAlso oCommport.CDHolding Then
                                ' This early return skips ATZ and the dial, so the port keeps
                                ' whatever settings it was opened with.
                                ModResponse = ACCCommServer.ModemResponses.OK
                                Return ModResponse
                            End If
                        Else
                            ' A new init string replaces the remembered one before dialing, so a
                            ' later call with the same string can reuse this call.
                            LastModemString = ModemStr
                            blnNewPort = True
                            ResetModemLock()
                        End If
                    Else
                        blnNewPort = True
                        LastModemString = ModemStr
                        ResetModemLock()
                    End If

                Else
                    ' Without a lock the port is closed first, so the settings block below reopens
                    ' it with the parameters passed in.
                    CloseModemPort()
                    blnNewPort = True
                    'ASSUME THAT WE HAVE NO LOCK TO MODEM

                    'SET CONNECTION IN PERSIST MODE TO FALSE
                    PortPersisted = False

                    'SET SECONDS ELAPSED TO ZERO AS WE ARE AT MODEM TIME ZERO
                    ModemLockSecondsElapsed = 0
                    ' Cleared so the next locked call counts as new and dials, whatever its
                    ' string.
                    LastModemString = ""
                End If

                With oCommport
                    .Handshake = System.IO.Ports.Handshake.None
                    ' Port settings are applied only when the port is closed; an already open port
                    ' keeps its earlier name, baud rate and framing. For example, CommPort 3 opens
                    ' "COM3" with 8 data bits, no parity and 1 stop bit.
                    If Not .IsOpen Then
                        .PortName = "COM" & CommPort
                        .ReceivedBytesThreshold = 1
                        .BaudRate = Baudrate
                        .Parity = System.IO.Ports.Parity.None
                        .DataBits = 8
                        .StopBits = System.IO.Ports.StopBits.One
                        .DtrEnable = True 'Causes quick modems to reset
                        .Open()
                    End If

                    'SO WE ARE NOT CONNECTED TO MODEM ALREADY OR THIS IS A NEW PORT
                    Do
                        ' Order matters: ATZ resets the modem, the optional config string
                        ' (gstrConfig, trimmed, skipped when blank) is applied next, and the dial
                        ' string goes last with ExpectOK so it is posted as a dial command.
                        ModResponse = SendCmdToModem("ATZ" & vbCr)
                        WaitForModemReset()
                        strConfig = Trim(gstrConfig)
                        If Len(strConfig) > 0 Then ModResponse = SendCmdToModem(strConfig & vbCr, , True)
                        ' Only this dial response decides the outcome; the ATZ and config
                        ' responses are overwritten.
                        ModResponse = SendCmdToModem(ModemStr, True)

                        'COMMUNICATE WITH COMPORT AND SEND THE STRING OF CHARACTERS. RUN IT ONLY ONCE
                        Select Case ModResponse
                            Case ACCCommServer.ModemResponses.CONNECT
                                RaiseEvent Message("COM Port " & oCommport.PortName & " opened via modem.")
                                Exit Do
                            Case ACCCommServer.ModemResponses.CANCELLED
                                .ReceivedBytesThreshold = 1
                                Exit Do
                            ' BUSY has an empty case, so control leaves the Select and goes on to
                            ' the hangup and wait below; every other response leaves the loop.
                            Case ACCCommServer.ModemResponses.BUSY
                            Case Else
                                'IF WE GET TO HERE THEN WE ARE NOT CONNECTED
                                RaiseEvent Message("COM Port " & oCommport.PortName & " failed to open via modem.")
                                Exit Do
                        End Select

                        'SEND FAILURE MESSAGE TO USER
                        RaiseEvent Message("BUSY signal detected")

                        'BUMP RETRYCOUNTER
                        iRetryCounter += 1

                        'INSTANTIATE THE QUEUE SO WE CAN GET SPECIFIC INPUT AND ALLOW US TO WAIT 45 SEC, HANGUP AND RETRY DIAL. IF BUSY x3. EXIT WITHOUT CONN
                        Dim objQByte As ab.modQueue = New ab.modQueue
                        ' Standard checks key, mouse button, paint and hotkey messages only (see
                        ' modQueue), so DoEvents runs only when user input or a repaint is
                        ' pending.
                        objQByte.QueueUsed = ab.modQueue.QueueMessagesUsed.Standard

                        'HANG UP ESTABLISHED CARRIER CONNECTION
                        Disconnect(False)

                        'HAVE WE BEEN BUSY 3 TIMES. IF SO EXIT LOOP
                        If iRetryCounter > 2 Then Exit Do

                        ' At most three dials: after the third BUSY the loop exits and BUSY is
                        ' returned. Between dials the wait is 45 one-second steps, so two retries
                        ' add about 90 seconds. The next ATZ reopens the port if the hangup closed
                        ' it, because SendCmdToModem opens a closed port.
                        For i = 1 To 45
                            'DELAY SO WE CAN GATHER MSSAGES
                            Delay_MS(1000, True)

                            'RELINQUISH CONTROL SO WE CAN TEST THE CANCEL BOOLEAN
                            objQByte.CheckMessageQueue()

                            'EXIT ROUTINE IF THE CANCEL BOOLEAN IS SET TOO TRUE VIA THE FORM
                            If CommCancelled Then
                                ' A cancel during the wait returns at once, without another dial.
                                ModResponse = ACCCommServer.ModemResponses.CANCELLED
                                Return ModResponse
                            End If
                        Next i
                    Loop

                    'WE HAVE OPENED THE COMPORT AND AT LEAST YOU CAN CALL IT AN ALREADY ESTABLISHED SESSION ALBEIT NOT 100%, BUT AT LEAST IT SHOULD BE CONNECTED
                    .ReceivedBytesThreshold = 1
                End With
            Catch ex As InvalidOperationException
                ' Failures inside SendCmdToModem and Disconnect are handled there, so these mostly
                ' report errors from setting up and opening the port; every one returns ERR.
                RaiseEvent Message("The specified port is open")
                ModResponse = ACCCommServer.ModemResponses.ERR
            Catch ex As ArgumentOutOfRangeException
                RaiseEvent Message("One or more port properties are invalid")
                ModResponse = ACCCommServer.ModemResponses.ERR
            Catch ex As ArgumentException
                RaiseEvent Message("The port name does not begin with 'COM' or the file type of the port is not supported")
                ModResponse = ACCCommServer.ModemResponses.ERR
            Catch ex As IO.IOException
                RaiseEvent Message("The port does not exist or is in an invalid state")
                ModResponse = ACCCommServer.ModemResponses.ERR
            Catch ex As UnauthorizedAccessException
                RaiseEvent Message("Access is denied to the port")
                RaiseEvent Message(" - Another program may be occupying the port at this time")
                ModResponse = ACCCommServer.ModemResponses.ERR
            Catch ex As Exception
                RaiseEvent Message(ex.Message)
                ModResponse = ACCCommServer.ModemResponses.ERR
            End Try

            Return ModResponse
        End Function

        ''' <summary>
        ''' Sends a string command to the connected modem
        ''' </summary>
        ''' <param name="strCommand">String of characters that are being sent to the modem</param>
        ''' <param name="ExpectOK">True when the command is a dial command</param>
        ''' <returns>Returns the response of the modem</returns>
        Friend Function SendCmdToModem(ByVal strCommand As String, Optional ByVal ExpectOK As Boolean = False, Optional NoAskPostDialCmd As Boolean = False) As ACCCommServer.ModemResponses

            Dim lngTimeout As Date
            Dim gblnOK As Boolean
            Dim strCopy As String
            Dim strDisplayCopy As String
            Dim responseBuffer As String

            ' mblnComErr stays True for the whole exchange, and the Finally clears it even on
            ' cancel or exception, so parsing is not left suppressed.
            Try

                'SET FLAG TO PREVENT PARSING LOGIC
                mblnComErr = True

                ' Reopening a closed port here is what lets the redial loop continue after a
                ' hangup.
                If Not oCommport.IsOpen Then oCommport.Open()

                ' A fixed 1 s pause precedes every command, so the three commands of one dial
                ' attempt cost at least 3 s before any response.
                Delay_MS(1000, True)

                RaiseEvent Message("ModemOUT: " & strCommand)

                'ASK BEFORE END-USER INTERVENTION DIALOG IS CALLED!
                If ExpectOK Then
                    ' Dial strings raise PostModemDialCmd; config strings go out through
                    ' PostModemCmd with an "<init>" prefix, letting listeners tell them apart.
                    RaiseEvent PostModemDialCmd(Me, strCommand)
                Else
                    If NoAskPostDialCmd Then
                        RaiseEvent PostModemCmd(Me, "<init>" & strCommand)
                    Else
                        RaiseEvent PostModemCmd(Me, strCommand)
                    End If
                End If

                'SIGNAL STARTING TRANSMISSION
                RaiseEvent ACCLEDchange(False, True)

                'WRITE COMMAND STRING TO SERIAL PORT
                oCommport.Write(strCommand)

                'INIT MESSAGE RESPONSE AS TIMEOUT
                mModemResponse = ACCCommServer.ModemResponses.TIMEOUT

                'THE FIRST TIME WE GO INTO THE LOOP WE RETURN MODEMRESPONSE AS TIMEOUT
                SendCmdToModem = ACCCommServer.ModemResponses.TIMEOUT

                'SET TIMEOUT FOR OK AS 65 SECONDS
                lngTimeout = DateAdd(DateInterval.Second, 65, Date.Now)

                'INIT VARIABLES
                strCopy = ""

                'WAIT FOR RESPONSE FROM PHX
                While Date.Now <= lngTimeout

                    'DELAY BETWEEN READS OF THE PORT
                    Delay_MS(500, True)

                    'EXIT ROUTINE IF THE CANCEL BOOLEAN IS SET TOO TRUE VIA THE FORM
                    If CommCancelled Then
                        ' Cancel is polled every 500 ms for up to 65 s, about 130 reads. Returning
                        ' here still runs the Finally, so the LED is reset and parsing re-enabled.
                        SendCmdToModem = ACCCommServer.ModemResponses.CANCELLED
                        Exit Function
                    End If

                    'CHECK TO SEE IF ANYTHING IN BUFFER; entire message will be received as a whole from parsing code
                    strCopy = oCommport.ReadExisting()

                    'WHILE AT LEAST 2 SECONDS REMAIN BEFORE THE TIMEOUT SIGNAL END TRANSMISSION to the LED change object
                    If Math.Abs(DateDiff(DateInterval.Second, Date.Now, lngTimeout)) >= 2 Then
                        RaiseEvent ACCLEDchange(False, False)
                    End If

                    ' ReadExisting returns whatever has arrived, often part of a line, so keyword
                    ' tests run on the accumulated buffer rather than on this chunk.
                    If Len(strCopy) > 0 Then
                        'SIGNAL RECEPTION
                        RaiseEvent ACCLEDchange(True, False)
                        responseBuffer &= strCopy
                    End If

                    ' Two phases: until a keyword is seen the buffer is searched for one; after
                    ' that the loop only waits for a CR or LF anywhere in the buffer, which may
                    ' already be present.
                    If gblnOK Then
                        'A RESPONSE WAS RECOGNIZED; WAIT UNTIL A CRorLF IS RECEIVED
                        Select Case InStr(responseBuffer, vbCr) Or InStr(responseBuffer, vbLf)
                            ' The Or combines two character positions; the result is nonzero when
                            ' either CR or LF is present, e.g. 0 Or 5 = 5.
                            Case Is <> 0
                                Exit While
                        End Select
                    Else
                        'SET THE RETURN FROM THE FUNCTION BASED ON STRING ELEMENTS RECEIVED BACK
                        If InStr(responseBuffer, "OK") <> 0 Then
                            ' Keywords are tried in this order and the first hit latches, so a
                            ' buffer holding both "OK" and "CONNECT" reports OK. "DIAL" also
                            ' matches text such as "NO DIALTONE".
                            mModemResponse = ACCCommServer.ModemResponses.OK
                            gblnOK = True

                        ElseIf InStr(responseBuffer, "ERROR") <> 0 Then
                            mModemResponse = ACCCommServer.ModemResponses.ERR
                            gblnOK = True

                        ElseIf InStr(responseBuffer, "DIAL") <> 0 Then
                            mModemResponse = ACCCommServer.ModemResponses.NODIALTONE
                            gblnOK = True

                        ElseIf InStr(responseBuffer, "CONNECT") <> 0 Then
                            mModemResponse = ACCCommServer.ModemResponses.CONNECT
                            gblnOK = True
                            'Used to show baud rate
                            ModemConnectAt = responseBuffer.Clone()
                            ModemConnectAt = DraraRen.GlobalUtility.TrimALL(ModemConnectAt, True)
                        ElseIf InStr(responseBuffer, "NO CARRIER") <> 0 Then
                            mModemResponse = ACCCommServer.ModemResponses.NOCARRIER
                            gblnOK = True
                        ElseIf InStr(responseBuffer, "BUSY") <> 0 Then
                            mModemResponse = ACCCommServer.ModemResponses.BUSY
                            gblnOK = True
                        End If
                    End If


                End While

                ' Reaching the deadline hangs up and forces TIMEOUT. With LockToModem set and no
                ' force, ManageModemDisconnect skips that hangup.
                If Date.Now > lngTimeout Then
                    'DISCONNECT PHX FROM ESTABLISHED DIAL
                    Disconnect(False)
                    mModemResponse = ACCCommServer.ModemResponses.TIMEOUT
                End If

                If Len(responseBuffer) > 0 Then
                    ' When the buffer contains the echoed command it is shown trimmed; otherwise
                    ' characters from PrintableCharacters are also stripped from both ends.
                    If InStr(responseBuffer, strCommand) <> 0 Then
                        strDisplayCopy = responseBuffer.Clone()
                        strDisplayCopy = DraraRen.GlobalUtility.TrimALL(strDisplayCopy, True)
                        RaiseEvent Message("ModemRESPONSE: " & strDisplayCopy)

                    Else
                        strDisplayCopy = responseBuffer.Clone()
                        strDisplayCopy = DraraRen.GlobalUtility.TrimALL(strDisplayCopy, True)
                        strDisplayCopy = strDisplayCopy.Trim(PrintableCharacters)
                        RaiseEvent Message("ModemRESPONSE: " & strDisplayCopy)

                    End If
                Else
                    ' With nothing received, the enum name is shown instead, normally TIMEOUT.
                    RaiseEvent Message("ModemRESPONSE: " & mModemResponse.ToString)
                End If

                SendCmdToModem = mModemResponse

            Catch ex As Exception
                ' After an exception the return value is whatever was last assigned: TIMEOUT once
                ' the write has happened, otherwise the enum's default value.
                mCommExceptionHandler.HandleException(ex, True)
            Finally
                'SET FLAG TO ALLOW PARSING LOGIC
                mblnComErr = False

                'SIGNAL END TRANSMISSION
                RaiseEvent ACCLEDchange(False, False)
            End Try

        End Function

        ''' <summary>
        ''' Define a private variable to hold the array of characters trimmed from modem responses
        ''' </summary>
        ''' <returns>Character array of the characters 0 - 31 and 127 - 255</returns>
        Private ReadOnly Property PrintableCharacters() As Char()
            Get
                'Hold an array of characters (values 0 to 31 and 127 - 255)
                Static mstrPrintChars() As Char = Nothing
                Try
                    ' Built once per instance on first use and cached in the Static local. 32
                    ' codes (0–31) plus 129 codes (127–255) make 161 entries, indices 0–160.
                    If mstrPrintChars Is Nothing Then
                        'Array of 161 characters (0 - 31 and 127 - 255)
                        ReDim mstrPrintChars(160)
                        Dim i As Integer

                        'Load characters from 0 - 31
                        For i = 0 To 31
                            mstrPrintChars(i) = Chr(i)
                        Next i

                        'Load characters from 127 - 255
                        Dim j As Integer = 32
                        ' j continues at 32, so the upper range fills indices 32–160 right after
                        ' the control codes.
                        i = 127
                        While i <= 255
                            mstrPrintChars(j) = Chr(i)
                            j += 1
                            i += 1
                        End While
                    End If

                Catch ex As Exception
                    mExceptionHandler.HandleException(ex, True)
                End Try

                'Return char array of characters
                Return mstrPrintChars
            End Get
        End Property

        ''' <summary>
        ''' Trims control characters (value 32 and below) from both ends of a string
        ''' </summary>
        ''' <param name="sValue">String to be trimmed</param>
        Public Function TrimNonPrintingCharacters(ByVal sValue As String) As String
            Dim LenEntireString As Long
            Dim indexToRemove As Long
            Dim charFromString As String
            Dim TrimmedString As String

            Try
                'START WITH THE STRING PASSED IN
                TrimmedString = sValue

                'GET THE LENGTH OF THE STRING PASSED IN
                LenEntireString = Len(sValue)

                ' Characters with an Asc value of 32 or less are dropped from both ends, so spaces
                ' go too; e.g. vbCrLf & " OK " & vbCrLf becomes "OK". An empty or Nothing input is
                ' returned as given.
                If LenEntireString > 0 Then
                    'LOOP THROUGH EACH CHARACTER TOP DIRECTION (LEFT TO RIGHT)
                    'Find the start of non-control characters
                    For indexToRemove = 1 To LenEntireString
                        'GET A CHARACTER FROM THE STRING
                        charFromString = Mid$(TrimmedString, CType(indexToRemove, Integer), 1)

                        'CONTROL CHARACTERS ARE LESS THAT OR EQUAL TO DECIMAL 32
                        If Asc(charFromString) > 32 Then Exit For
                    Next indexToRemove

                    'DRAW OUT ALL CONTROL CHARACTERS FROM THE STRING FROM THE LEFT, WORKING RIGHT
                    TrimmedString = Mid$(TrimmedString, CType(indexToRemove, Integer))

                    'REEVALUATE THE LENGTH OF THE RESULTING STRING
                    LenEntireString = Len(TrimmedString)

                    ' If the left pass consumed everything, Mid$ returned an empty string and this
                    ' pass is skipped; Left$ of an empty string stays empty, so an all-control
                    ' input yields "".
                    If LenEntireString > 0 Then
                        'LOOP THROUGH EACH CHARACTER BOTTOM DIRECTION (RIGHT TO LEFT)
                        For indexToRemove = LenEntireString To 1 Step -1
                            'GET A CHARACTER FROM THE STRING
                            charFromString = Mid$(TrimmedString, CType(indexToRemove, Integer), 1)

                            'CONTROL CHARACTERS ARE LESS THAT OR EQUAL TO DECIMAL 32
                            If Asc(charFromString) > 32 Then Exit For
                        Next indexToRemove
                    End If

                    'DRAW OUT ALL CONTROL CHARACTERS FROM THE STRING FROM THE RIGHT
                    TrimmedString = Left$(TrimmedString, CType(indexToRemove, Integer))
                End If

                'SET THE TRIMMED STRING VALUE AS THE RETURN VALUE
                TrimNonPrintingCharacters = TrimmedString

            Catch ex As Exception
                mExceptionHandler.HandleException(ex, True)
                ' On any error the untouched input is returned.
                TrimNonPrintingCharacters = sValue
            End Try
        End Function

        ''' <summary>
        ''' Closes connection to the MODEM and the comport as well
        ''' </summary>
        ''' <param name="blnForceDisconn"></param>
        Private Sub ManageModemDisconnect(ByVal blnForceDisconn As Boolean)
            Try
                'DON'T DO ANYTHING UNLESS oCommport IS AVAILABLE AND A CONNECTION IS OPEN
                If Not oCommport Is Nothing Then
                    ' Nothing happens when the port is missing or closed: no hangup and no
                    ' PostDisconnect event.
                    If oCommport.IsOpen Then

                        'AVERT AUTO REQUESTS IF WE ARE A MODEM WHICH INTENDS TO LOCK ONTO A SITE

                        If mconnData.IsModem() Then
                            ' A locked modem stays connected unless the caller forces it; this
                            ' early exit also skips the disconnect events and leaves the port
                            ' open.
                            If Not blnForceDisconn AndAlso mconnData.LockToModem Then
                                RaiseEvent Message("Modem disconnect averted --> <Persist connection=true>")
                                Exit Sub
                            End If

                            'TOGGLE DTR TO DROP THE MODEM CONNECTION
                            PulseDTRpinSignal()

                            Try 'Protecting from 0x8000FFFF (-2147418113) 'ERROR_E_UNEXPECTED'
                                'BEFORE WE CLOSE OUT DO THE ESCAPE MODE OF THE MODEM
                                If oCommport.IsOpen AndAlso oCommport.CDHolding Then
                                    ' The escape runs only if carrier is still present after the
                                    ' DTR pulse. The Hayes escape needs silence before and after
                                    ' "+++", which the 1.25 s pauses give, and ATH is sent once
                                    ' the modem is back in command mode.
                                    Delay_MS(1250, True)
                                    oCommport.Write("+++")
                                    Delay_MS(1250, True)
                                    oCommport.Write("ATH" & vbCr)
                                    Delay_MS(500, True)
                                End If
                            Catch ex As Exception
                                mCommExceptionHandler.HandleException(ex, True)
                            End Try

                        End If

                        ' Forced disconnects raise ForcedDisconnect in addition to PostDisconnect;
                        ' both fire before the port is closed.
                        If blnForceDisconn Then
                            RaiseEvent PostDisconnect(Me, "ACCCommServer Auto-disconnected")
                            RaiseEvent ForcedDisconnect(Me)
                        Else
                            RaiseEvent PostDisconnect(Me, "ACCCommServer Disconnected")
                        End If


                        Try
                            'RELASE PORT
                            ClosePortSimple()

                        Catch ex As Exception
                            mCommExceptionHandler.HandleException(ex, True)
                        End Try
                    End If
                End If

            Catch ex As Exception
                mCommExceptionHandler.HandleException(ex, True)
            End Try


        End Sub

        ''' <summary>
        ''' Disconnects the current TCP or modem connection
        ''' </summary>
        Public Sub Disconnect(Optional ByVal blnForceDisconn As Boolean = False)
            Try

                ' isTCP decides the path. For TCP, PostDisconnect is raised even when no client
                ' was connected, and the force flag only affects the modem path.
                If isTCP Then
                    ManageTCPDisconnect()
                    RaiseEvent PostDisconnect(Me, "ACCCommServer TCPIP Disconnected")
                Else
                    ManageModemDisconnect(blnForceDisconn)
                End If

            Catch ex As Exception
                mCommExceptionHandler.HandleException(ex, True)
            End Try

        End Sub

        ''' <summary>
        ''' This method closes a TCP connection
        ''' </summary>
        Private Sub ManageTCPDisconnect()
            ' With no client or no live connection this does nothing and skips the ProxyDelay
            ' wait.
            If TCPClient IsNot Nothing Then
                If TCPClient.isConnected Then
                    'Send the 2 IAC messages to clear the ring indicator
                    'LIMITATION 4-16-08: TCPIP does not have an established dataterminal link in software
                    TCPClient.disConnect(True)
                    'The disconnect sequence is :
                    '1) Send IAC
                    '2) get reply from proxy
                    '3) Send DO
                    '4) get Reply from proxy
                    '5) toggle the DTR
                    '
                    'We need sufficient delay for the proxy to process the IAC sequence.
                    'Otherwise, the DTR will be line manipulated prior to completing the IAC sequence
                    'could bork the proxy connection.
                    Delay_MS(ProxyDelay, True)

                    'Raise Event
                    RaiseEvent Message(CStr(ProxyDelay) & "ms Disconnect Delay")

                End If
            End If
        End Sub


        ''' <summary>
        ''' Close the Comport on the local system
        ''' </summary>
        Private Sub CloseModemPort()
            ' Unlike ManageModemDisconnect this ignores LockToModem and raises no disconnect
            ' events; a modem line is always hung up before the port is closed.
            Try

                'Ensure the comport is open
                If Not oCommport.IsOpen Then Exit Sub

                'CLEAR ANY ACCUMULATED MESSAGES IN DATAIN
                oCommport.DiscardInBuffer()
                'For a slower modem, allow a delay before sending AT commands
                Delay_MS(100, True)

                'CLEAR ANY ACCUMULATED MESSAGES IN DATAOUT
                oCommport.DiscardOutBuffer()
                'For a slower modem, allow a delay before sending AT commands
                Delay_MS(100, True)

                ' Pending output was discarded above, so it cannot be sent ahead of the escape
                ' sequence.
                If mconnData.IsModem() Then

                    'TOGGLE DTR TO DROP THE MODEM CONNECTION
                    PulseDTRpinSignal()

                    'BEFORE WE CLOSE OUT DO THE ESCAPE MODE OF THE MODEM
                    If oCommport.CDHolding Then 'asserted
                        Delay_MS(1250, True)
                        oCommport.Write("+++")
                        Delay_MS(1250, True)
                        oCommport.Write("ATH" & vbCr)
                        Delay_MS(500, True)
                    End If
                End If

                'Close comm port
                If oCommport.IsOpen Then
                    oCommport.Close()
                    Delay_MS(250, True)
                End If

            Catch ex As Exception
                mCommExceptionHandler.HandleException(ex, True)
            End Try
        End Sub
        Private mblnDestroyPortAfterDisconnect As Boolean
        Public Property DestroyPortAfterDisconnect() As Boolean
            Get
                Return mblnDestroyPortAfterDisconnect
            End Get
            Set(ByVal Value As Boolean)
                mblnDestroyPortAfterDisconnect = Value
            End Set
        End Property

        ''' <summary>
        ''' Pulses the DTR pin of the comport to get a modem to hang up
        ''' </summary>
        Private Sub PulseDTRpinSignal()
            Try
                With oCommport
                    ' The starting DTR state is saved and restored. The pulse is high 200 ms then
                    ' low 200 ms, about 400 ms in all, so a caller that had DTR off ends with it
                    ' off.
                    Dim val As Boolean = .DtrEnable
                    'Pulse the DTR pin ON the comport; it is in a held state throughout the communication session
                    .DtrEnable = True
                    Delay_MS(200, True)
                    .DtrEnable = False
                    Delay_MS(200, True)
                    .DtrEnable = val

                End With

            Catch ex As Exception
                mExceptionHandler.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Hangup the Modem. We have no connection to the site at this point.
        ''' </summary>
        Public Sub HangUpModem()
            ' Only the DTR pulse: no escape sequence, no ATH, and the port stays open.
            Try
                'Pulse the DTR pin
                PulseDTRpinSignal()
            Catch ex As Exception
                mCommExceptionHandler.HandleException(ex, True)
            End Try
        End Sub
#End Region

#Region "Port Settings"


        ''' <summary>
        ''' Gets or sets whether this program is in demo mode or not for offline testing of the
        ''' PHX communication protocol
        ''' </summary>
        ''' <value>Boolean value specifying whether the program is in demo or development mode</value>
        ''' <returns>True if program is in demo mode; False if program is not in demo mode</returns>
        Public Property CommDemoMode() As Boolean
            Get
                Return mblnCommDemoMode
            End Get
            Set(ByVal Value As Boolean)
                mblnCommDemoMode = Value

            End Set
        End Property

#End Region

#Region "Timers"

        Private Sub ReceiveTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReceiveTimer.Elapsed
            ' Each tick adds a tenth of CommTimeOut, so the timeout flag is set on about the tenth
            ' tick whatever the interval; e.g. CommTimeOut 4000 adds 400 per tick. Once the count
            ' reaches 300, every tick reports the LED idle. Elapsed runs on a thread-pool thread
            ' unless a SynchronizingObject is set.
            Try

                'UP TIMER COUNT WHICH WILL BE USED WHEN A COMMAND IS EXPECTED BUT FAILS TO FIRE ('OK' or 'ERROR')
                mReceiveTimeCount += CommTimeOut / 10

                'UP TIMER COUNT WHICH WILL BE USED WHEN A COMMAND IS EXPECTED BUT FAILS (MAYBE NO INPUT ECHOED 'AT') OR HAS NOT RESPONDED YET
                If mReceiveTimeCount >= CommTimeOut Then
                    ReceiveTimer.Enabled = False
                    gblnTimeOut = True
                    mReceiveTimeCount = 0
                Else
                    If mReceiveTimeCount >= 300 Then
                        RaiseEvent ACCLEDchange(False, False)
                    End If
                End If
            Catch ex As Exception
                mExceptionHandler.HandleException(ex, True)
            End Try
        End Sub
#End Region

#Region "Port Methods"

        ''' <summary>
        ''' Remove the datareceived event handler
        ''' </summary>
        Public Sub RemoveDataReceivedHandler()
            Try
                ' Removing a handler that is not attached has no effect, so repeated calls do
                ' nothing further.
                RemoveHandler oCommport.DataReceived, AddressOf oCommport_DataReceived
            Catch ex As Exception
                mExceptionHandler.HandleException(ex, True)
            End Try
        End Sub

        Private Sub oCommport_PinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs) Handles oCommport.PinChanged
            ' Only carrier-detect changes on a modem connection are reported. SerialPort raises
            ' PinChanged on a secondary thread, so Message listeners get this off the UI thread.
            Try
                'SHOW THE SIGNAL MODIFICATION
                If mconnData.IsModem() AndAlso e.EventType = SerialPinChange.CDChanged Then
                    RaiseEvent Message("<< Carrier Detect Changed >>")
                End If
            Catch ex As Exception
                mExceptionHandler.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' tcp timer elapsed; this tells us if the tcp timeout has elapsed.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Private Sub tcpTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcpTimer.Elapsed
            'GET TIMEOUT STATUS SO LONG AS THE WATCH ISN'T STOPPED
            mtcpBlnTimedOut = True
            'STOP TIMER
            tcpTimer.Enabled = False
        End Sub

#End Region

#Region "State Machine Methods"

        ''' <summary>
        ''' connection closed unexpetedly
        ''' could be due to TCP reset (closesocket) or serial disconnect
        ''' </summary>
        Private Sub TCPClient_TCPconnectionUnexpectedlyClosed() Handles TCPClient.TCPconnectionUnexpectedlyClosed
            RaiseEvent TCPconnectionUnexpectedlyClosed()
        End Sub

        ''' <summary>
        ''' Translate message events from TCPIP object to the Message event
        ''' </summary>
        ''' <param name="strMsg"></param>
        Private Sub TCPClient_Message(ByVal strMsg As String) Handles TCPClient.Message
            RaiseEvent Message(strMsg)

        End Sub
        ''' <summary>
        ''' Translates tcpClient.MessageRecieved to MessageReceived.
        ''' </summary>
        ''' <param name="Data"></param>
        ''' <param name="notExpected"></param>
        Private Sub tcpClient_MessageReceived(ByVal Data() As Byte, ByVal notExpected As Boolean) Handles TCPClient.MessageReceived
            RaiseEvent MessageReceived(Data, notExpected)
        End Sub

#End Region

        Delegate Sub PortDisconnect()

    End Class

    Public Structure structFCPProgram
        Public ProgramNo As Short
        Public Mode As enumProgramMode
        Public ProgramStarts() As FCPStartTime
        Public ProgramRuntimes() As structFCPRuntime
        Public SchedType As enumScheduleType
        Public Sunday As Boolean
        Public Monday As Boolean
        Public Tuesday As Boolean
        Public Wednesday As Boolean
        Public Thursday As Boolean
        Public Friday As Boolean
        Public Saturday As Boolean
        Public OddEven As enumOddEvenType
        Public IntervalLength As Integer
        Public IntervalNextWater As Integer 'This a calculated variable not retrieved from the PHX
        Public UseGlobalSeasonalAdjust As Boolean
        Public SeasonAdjust As Integer
        Public SeasonAdjustType As enumSeasonAdjustType
        'User Defined Rain Delay
        Public NoWaterWindowStart As Integer
        Public NoWaterWindowStartIsOff As Boolean
        Public NoWaterWindowEnd As Integer
        Public NoWaterWindowEndIsOff As Boolean
        'User Defined Station Advance Delay
        Public StationAdvanceDelayIsOff As Boolean
        Public StationAdvanceDelay As Integer

        ''' <summary>
        ''' There are always ten start slots, all marked off, whatever EventCount is; runtimes get
        ''' EventCount entries, and 0 gives an empty array. The default constructor leaves both
        ''' arrays Nothing.
        ''' </summary>
        Public Sub New(ByVal EventCount As Integer)
            'Create array of starts and runtimes based on event count
            ReDim ProgramStarts(9)
            For i As Integer = 0 To 9
                ProgramStarts(i).StartIsOff = True
            Next
            ReDim Me.ProgramRuntimes(EventCount - 1)
        End Sub

    End Structure

    Public Structure structEventInfo
        Implements IComparable

        Public StationNo As Integer
        Public StartTime As Integer
        Public Runtime As Integer

        ''' <summary>
        ''' Orders by StartTime, then StationNo; e.g. (600, station 3) sorts before (600, station
        ''' 5), which sorts before (700, station 1). Only equal start and station compare as 0.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' obj must be a boxed structEventInfo; any other type makes this conversion throw.
            Dim t As structEventInfo = CType(obj, structEventInfo)

            'Use the StartTime of 2 event structs to determine which struct is larger
            If Me.StartTime < t.StartTime Then
                Return -1
            ElseIf Me.StartTime > t.StartTime Then
                Return 1
            Else
                'StartTime are equal check the Station Numbers
                If Me.StationNo < t.StationNo Then
                    Return -1
                ElseIf Me.StationNo > t.StationNo Then
                    Return 1
                Else
                    Return 0
                End If
            End If
        End Function
    End Structure

    Public Structure structETSensorReadings

        Public Revision As Byte
        Public ET24Hour As Single
        Public LastUpdate As Date
        Public Temperature As Byte
        Public Humidity As Byte
        Public SolarRadiation As Integer
        Public Rainfall As Single
        Public WindHour As Byte
        Public WindMinute As Byte

        ''' <summary>
        ''' Only Revision is set; every other field starts at its type's default (0, False or
        ''' Date.MinValue).
        ''' </summary>
        Public Sub New(ByVal rev As Byte)
            Revision = rev
        End Sub

    End Structure

    Public Structure structETUsageAndAlarmThresholds
        Public HardwareCheckCMDPassed As Boolean
        Public UseETSensor As Boolean
        Public RainThreshold As Single
        Public WindThreshold As Byte
        Public TempThreshold As Byte
        Public UseSensorCMDPassed As Boolean
        Public AlarmThresholdsCMDPassed As Boolean

        ''' <summary>
        ''' The three ...CMDPassed flags are not set here and start False.
        ''' </summary>
        Public Sub New(ByVal useET As Boolean, ByVal rainThresh As Single, ByVal windThresh As Byte, ByVal tempThresh As Byte)
            UseETSensor = useET
            RainThreshold = rainThresh
            WindThreshold = windThresh
            TempThreshold = tempThresh
        End Sub

    End Structure

End Namespace
