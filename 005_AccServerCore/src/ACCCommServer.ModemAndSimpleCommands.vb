' Modem handling and single-command wrappers for the controller link. PerformModemTransaction
' reconfigures and opens the shared ACore.oCommport, sends one AT string through
' ACore.SendCmdToModem and leaves the port open; PerformModemQuery wraps it and then always calls
' Disconnect. ModemTest works on its own throwaway SerialPort, so it never touches the shared
' port. Each command wrapper asks blnIsSpecificStation whether to try twice, then forwards a
' command code and an optional payload to ACore.SendMessage. The length it passes is the payload
' size plus one checksum byte, so 1 means no payload. Outcomes reach the caller through the
' ShowMessage event, the return value and ByRef status arguments.
Option Compare Text
Option Explicit On

#Region "Comments"
'DECLARES    - hold internal variables and types
'EVENTS      - Events associated with this class
'PROPERTIES  - properties and functions inherited from ACCSharedFunctions.Sub Class
'FUNCTIONS  - functions associated with this class for io.
#End Region

Imports System.IO
Imports System.IO.Ports
Imports System.Windows.Forms
Imports AccServerCore.ACCCommServer
Imports AccServerCore.AccCoreFramework
Imports System.Runtime.InteropServices

Partial Public Class ACCCommServer
    Inherits CommServerBase

    ''' <summary>
    ''' Raised with plain status text such as port open or failure messages, program names and
    ''' contact lines; the class takes no other action on these texts.
    ''' </summary>
    Event ShowMessage As MessageEventHandler
#Region "Declares"

#End Region

#Region "Events"
    ''' <summary>
    ''' Every catch block that calls HandleException reaches it through this field, so it must be
    ''' assigned before such a path runs.
    ''' </summary>
    Friend UnexpectedExceptionHandler As L337Toolkit.UnexpectedExceptionHandler


#End Region

#Region "Functions"


    ''' <summary>
    ''' Returns the modem's reply on success and ModemResponses.ERR on any exception, after raising
    ''' a message for it. On every path that gets past Open, the port is left open for the caller to
    ''' close.
    ''' </summary>
    Private Function PerformModemTransaction(ByVal atiCMD As String, ByVal comPort As Integer, ByVal baudRate As Integer) As ModemResponses
        Try

            'Verify any previous connection is disconnected
            If ACore.oCommport.IsOpen Then

                ' Closing first lets the property assignments below take effect; the one-second
                ' pause gives the port time to release before it is reopened.
                Me.Disconnect(False)
                AccCore.delay_ms(1000, True)

            End If
            With ACore.oCommport
                .Handshake = IO.Ports.Handshake.None
                .PortName = "COM" & comPort
                .ReceivedBytesThreshold = 1
                .BaudRate = baudRate
                .Parity = IO.Ports.Parity.None
                .DataBits = 8
                .StopBits = IO.Ports.StopBits.One
                .RtsEnable = True
                ' Open is what raises most of the exceptions caught below. The two-second wait
                ' that follows comes before any command is sent.
                .Open()
                AccCore.delay_ms(2000, True)   'Delay for a time to allow port to open

                ' The command must end in a carriage return for the modem to act on it, so vbCr is
                ' appended here rather than expected from callers.
                Dim eResponse As ModemResponses = ACore.SendCmdToModem(atiCMD & vbCr, False, False)
                Select Case eResponse
                    Case ModemResponses.CONNECT
                        RaiseEvent ShowMessage("Serial Port " & ACore.oCommport.PortName & " opened via modem.")

                    Case ModemResponses.CANCELLED
                        .ReceivedBytesThreshold = 1

                    Case ModemResponses.BUSY
                        RaiseEvent ShowMessage("BUSY signal detected")
                    Case Else
                        RaiseEvent ShowMessage("Serial Port " & ACore.oCommport.PortName & " failed to open via modem.")
                End Select

                .ReceivedBytesThreshold = 1

                Return eResponse
            End With

        Catch ex As InvalidOperationException
            RaiseEvent ShowMessage("The specified port is open")
            Return ModemResponses.ERR

        Catch ex As ArgumentOutOfRangeException
            RaiseEvent ShowMessage("One or more port properties are invalid")
            Return ModemResponses.ERR

        Catch ex As ArgumentException
            RaiseEvent ShowMessage("The port name does not begin with 'COM' or the file type of the port is not supported")
            Return ModemResponses.ERR

        Catch ex As IO.IOException
            RaiseEvent ShowMessage("The port does not exist or is in an invalid state")
            Return ModemResponses.ERR

        Catch ex As UnauthorizedAccessException
            RaiseEvent ShowMessage("Access is denied to the port")
            RaiseEvent ShowMessage(" - Another program may be occupying the port at this time")
            Return ModemResponses.ERR

        Catch ex As Exception
            RaiseEvent ShowMessage(ex.Message)
            Return ModemResponses.ERR

        End Try
    End Function

    ''' <summary>
    ''' Public entry that always closes the port, whatever the transaction returned, so a query
    ''' never leaves the shared port open. The inner function catches all exceptions itself and
    ''' returns ERR, so the outer Catch here only sees what escapes that.
    ''' </summary>
    Public Function PerformModemQuery(ByVal atiCMD As String, ByVal comPort As Integer, ByVal baudRate As Integer) As ModemResponses
        Try
            Return PerformModemTransaction(atiCMD, comPort, baudRate)
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            Try
                Me.Disconnect(False)
            Catch ex As Exception
                UnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Tries up to four times to get OK from a modem on the given port. ePortState ends as 3 on
    ''' success, 2 when no OK came back, 4 on InvalidOperationException and 5 on IOException. A
    ''' general exception with Err.Number 58 also gives 5; other general exceptions leave ePortState
    ''' as it was. The port is closed and disposed in Finally on every path.
    ''' </summary>
    Public Function ModemTest(ByVal intPortNum As Integer, ByRef ePortState As Integer, ByRef eModemResponse As ModemResponses, Optional ByVal blnClosePort As Boolean = True, Optional ByVal iBaudRate As Integer = 19200) As Boolean
        Dim m_Com As New SerialPort
        Dim lngHowMany As Integer = 0
        Dim j As Integer = 0
        Try
            ' Each pass closes and reopens the port, so every retry starts from a freshly opened
            ' port. DoEvents keeps the UI message loop running during the waits.
            Do While True
                ModemTest = False
                Application.DoEvents()

                If m_Com Is Nothing Then
                    ModemTest = False : Exit Function
                End If

                If m_Com.IsOpen Then
                    m_Com.Close()
                End If

                ePortState = 2
                Dim strResult As String
                Dim strModemInit As String = "ATV1Q0" & vbCrLf

                ' Zero and any baud rate outside the listed standard rates fall back to 19200. For
                ' example, 14400 is sent as 19200, while 57600 is used as given.
                If iBaudRate = 0 Then
                    'Set Comm port parameters for CenterPoint Modem ("AccCtr")
                    SetCommParameters(m_Com, 19200)
                ElseIf iBaudRate = 2400 Or iBaudRate = 4800 Or iBaudRate = 9600 Or iBaudRate = 19200 Or iBaudRate = 38400 Or iBaudRate = 57600 Or iBaudRate = 115200 Then
                    'Set Comm port parameters for Zoom Modem connected to Ctr-PT Junction box
                    SetCommParameters(m_Com, iBaudRate)
                Else
                    SetCommParameters(m_Com, 19200)
                End If
                ' An invalid port name is ignored here; Open below then runs with whatever name
                ' the port already holds, and any failure surfaces as one of the outer exceptions.
                Try
                    m_Com.PortName = "COM" & intPortNum
                Catch ex As Exception
                    'Do nothing
                End Try

                m_Com.Open()
                ' Discarding both buffers and then reading whatever is left ensures the later
                ' ReadExisting sees only the reply to the init string.
                m_Com.DiscardInBuffer()
                m_Com.DiscardOutBuffer()
                Try
                    m_Com.ReadExisting()
                Catch ex As Exception
                    'Do nothing, there may be nothing to read and that's OK.

                End Try
                AccCore.delay_ms(50, True)
                ' The init string asks for verbose, non-quiet result codes, so a working modem
                ' answers with the text OK. After the write, everything that arrived within two
                ' seconds is read at once.
                m_Com.Write(strModemInit)
                AccCore.delay_ms(2000, True)
                strResult = m_Com.ReadExisting


                ' InStr gives the 1-based position of "OK" plus CrLf, or 0 when absent. Any reply
                ' containing it counts as success, even if other text comes before it.
                lngHowMany = InStr(strResult, "OK" & vbCrLf)

                If lngHowMany > 0 Then
                    ModemTest = True
                    ePortState = 3
                    eModemResponse = ModemResponses.OK
                    Exit Function
                Else
                    ModemTest = False
                    ePortState = 2
                    eModemResponse = ModemResponses.NODIALTONE
                End If
                AccCore.delay_ms(500, True)
                j = j + 1
                ' j becomes 1 to 4 after the failed passes; at 4 the function returns False with
                ' NODIALTONE, the values set on the last failed pass.
                If j > 3 Then Exit Function
            Loop
        Catch ex As System.IO.IOException
            ePortState = 5
            eModemResponse = ModemResponses.ERR
            ModemTest = False
        Catch ex As System.InvalidOperationException
            ePortState = 4
            eModemResponse = ModemResponses.ERR
            ModemTest = False

        Catch ex As Exception
            ' Only this error number maps to port state 5 here; other general exceptions leave
            ' ePortState as it was.
            If Err.Number = 58 Then
                ePortState = 5
            End If
            eModemResponse = ModemResponses.ERR
            ModemTest = False

        Finally
            If m_Com.IsOpen Then m_Com.Close()

            m_Com.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Applies 8 data bits, no parity, one stop bit, no handshake, and raises both DTR and RTS. Any
    ''' exception is swallowed, so settings after a failing assignment are silently not applied.
    ''' </summary>
    Private Sub SetCommParameters(ByVal m_Com As SerialPort, ByVal BaudRate As Integer)
        Try
            If m_Com Is Nothing Then Exit Sub
            With m_Com
                .BaudRate = BaudRate
                .DataBits = 8
                .Parity = Parity.None
                .StopBits = StopBits.One
                .Handshake = Handshake.None
                .DiscardNull = False '-- was true before 12/23/08.
                .ReceivedBytesThreshold = 1
                .DtrEnable = True
                .RtsEnable = True
            End With

        Catch ex As Exception
            'do nothing

        End Try
    End Sub

    ''' <summary>
    ''' Shadows hides the CommServerBase member of the same name. Only calls made through an
    ''' ACCCommServer reference reach this pass-through to ACore.
    ''' </summary>
    Shadows Function CustomCommand(ByVal ByteArr() As Byte, ByVal cAddress As Integer) As Boolean
        Return ACore.CustomCommand(ByteArr, cAddress)
    End Function

    ''' <summary>
    ''' Each character of strPhone becomes one byte holding its digit value. For example, "0123"
    ''' gives bytes 0,1,2,3 and a message length of 5. A character CInt cannot convert raises an
    ''' exception that ends in a False return. An empty string sends length 1 with an empty array.
    ''' </summary>
    Public Function SetPhoneInfo(ByVal cAddress As Integer, ByVal strPhone As String, _
    Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim i As Integer
        Dim bArr(strPhone.Length - 1) As Byte
        Try

            For i = 0 To strPhone.Length - 1
                'Convert Phone Number String to Byte Array
                bArr(i) = CInt(strPhone.Substring(i, 1))
            Next i

            'Using Center Pivot Extended Data space, Set Phone Information in AIM, Phone Info Field
            If ACore.SendMessage(eACCcommands.SET_PHONE_INFO, cAddress, False, bArr.Length + 1, bArr, Nothing, AccStatus, False, Nothing, False) = True Then

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    'Gets Center Point Command Buffer
    Public Function CommGetGlobals(ByVal cAddress As Integer) As Boolean
        ' blnIsSpecificStation decides per address whether SendMessage should try twice; the same
        ' pattern repeats in every wrapper below.
        Dim blnTwiceTry As Boolean
        blnTwiceTry = blnIsSpecificStation(cAddress)
        Return ACore.SendMessage(eACCcommands.COMMODULE_GET_GLOBALS_92H, cAddress, blnTwiceTry, 1, Nothing, Nothing, AccCore.CommErrors.NoError, False, Nothing, False)
    End Function

    'Gets AMS type of Controller and Software Version Number
    'Data contained in Buffer B, not D
    Public Function CommGetVersion(ByVal cAddress As Integer) As Boolean
        Dim blnTwiceTry As Boolean
        Const hptCommGetBufD As Integer = 154

        blnTwiceTry = blnIsSpecificStation(cAddress)
        ' The constant 154 is passed directly as the command code instead of an eACCcommands
        ' member. The status argument is the literal NoError, so callers get only the Boolean.
        Return ACore.SendMessage(hptCommGetBufD, cAddress, blnTwiceTry, 1, Nothing, Nothing, AccCore.CommErrors.NoError, False, Nothing, False)
    End Function

    ''' <summary>
    ''' TestNumber sets the payload size. With no payload, length 1 is just the checksum byte.
    ''' </summary>
    Public Function CommTest(ByVal TestNumber As Integer, ByVal cAddress As Integer, ByVal eTest As eCommModuleCommands) As Boolean

        Try
            Dim i As Integer

            Dim iMessageLength As Integer

            Dim cTest(TestNumber - 1) As Byte

            ' Bytes step by 3 from 65 and wrap at 256 through the And mask. For example, i=0 gives
            ' 65, i=1 gives 68, and i=64 gives 257 And 255 = 1.
            For i = 0 To TestNumber - 1
                'Fill Test Array
                cTest(i) = (65 + i * 3) And 255
                'where test number is 0< x <251
            Next i

            'length of byte array plus (1) for final checksum byte
            iMessageLength = cTest.Length + 1

            Dim blnTwiceTry As Boolean
            blnTwiceTry = blnIsSpecificStation(cAddress)
            ' Only the two test kinds listed here send anything. For any other eTest value, or
            ' after an exception, the function reaches its end without a Return and yields False.
            If eTest = eCommModuleCommands.COMMODULE_TEST_9FH Then
                Return ACore.SendMessage(eACCcommands.COMMODULE_TEST_9FH, cAddress, blnTwiceTry, iMessageLength, cTest, Nothing, AccCore.CommErrors.NoError, False, Nothing, False)

            ElseIf eTest = eCommModuleCommands.FACEPACK_TEST_0FH Then
                Return ACore.SendMessage(eACCcommands.FACEPACK_TEST_0FH, cAddress, blnTwiceTry, iMessageLength, cTest, Nothing, AccCore.CommErrors.NoError, False, Nothing, False)


            End If

        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Generic form of the wrappers below: any command that takes no payload can be sent through
    ''' here by passing its code.
    ''' </summary>
    Public Function ACCSimpleCommand(ByVal cAddress As Integer, ByVal eCmd As eACCcommands, _
    Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim blnTwiceTry As Boolean

        blnTwiceTry = blnIsSpecificStation(cAddress)
        Return ACore.SendMessage(eCmd, cAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function Mute(ByVal cAddress As Integer, _
    Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim blnTwiceTry As Boolean

        blnTwiceTry = blnIsSpecificStation(cAddress)
        Return ACore.SendMessage(eACCcommands.MUTE_06H, cAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function UnMute(ByVal cAddress As Integer, _
    Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim blnTwiceTry As Boolean

        blnTwiceTry = blnIsSpecificStation(cAddress)
        Return ACore.SendMessage(eACCcommands.RESET_MUTE_07H, cAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)


    End Function

    Public Function ResetHeartbeatTimer(ByVal CAddress As Short, _
    Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        ' The Short address widens to Integer for blnIsSpecificStation and SendMessage, so callers
        ' of these Short overloads are limited to the Short range.
        Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)

        Return ACore.SendMessage(eACCcommands.RESET_HEARTBEAT_TIMER_08H, CAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function ForceHeartbeat(ByVal cAddress As Integer, _
    Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError, _
    Optional ByVal IsHeartbeatResponse As Boolean = False) As Boolean
        Dim blnTwiceTry As Boolean
        ' A heartbeat response skips blnIsSpecificStation, so it is always sent with blnTwiceTry
        ' False.
        If IsHeartbeatResponse = False Then
            blnTwiceTry = blnIsSpecificStation(cAddress)
        End If
        Return ACore.SendMessage(eACCcommands.FORCE_HEARTBEAT_09H, cAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function SetFCPMode(ByVal CAddress As Short, _
    Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)

        Return ACore.SendMessage(eACCcommands.SET_FCP_MODE_58H, CAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function CancelPauseIrrigation(ByVal CAddress As Short, _
    Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)

        Return ACore.SendMessage(eACCcommands.CANCEL_PAUSE_5BH, CAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function CancelProgrammableDaysOff(ByVal CAddress As Short, _
    Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)

        Return ACore.SendMessage(eACCcommands.CANCEL_PROG_OFF_54H, CAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function CancelSuspendIrrigation(ByVal CAddress As Short, _
        Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)

        Return ACore.SendMessage(eACCcommands.CANCEL_SUSP_55H, CAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function ClearDisplay(ByVal CAddress As Short, _
        Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)

        Return ACore.SendMessage(eACCcommands.CLR_DISPLAY_MSGS_59H, CAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function StopIrrigation(ByVal CAddress As Short, _
        Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)

        Return ACore.SendMessage(eACCcommands.STOP_IRRIGATION_51H, CAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function SuspendIrrigation(ByVal CAddress As Short, _
        Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean

        Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)
        Return ACore.SendMessage(eACCcommands.SUSP_IRRIGATION_53H, CAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function SetPause(ByVal cAddress As Integer, _
        Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean

        Dim blnTwiceTry As Boolean = blnIsSpecificStation(cAddress)
        'Send the Pause command to the controller.
        Return ACore.SendMessage(eACCcommands.SET_PAUSE_5AH, cAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function SetSystemEventMode(ByVal CAddress As Short, _
        Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean

        Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)
        'Send the SysEvent command to the controller.
        Return ACore.SendMessage(eACCcommands.SET_SYS_EVENT_MODE_57H, CAddress, blnTwiceTry, 1, Nothing, Nothing, AccStatus, False, Nothing, False)

    End Function

    Public Function GetProgramNames(ByVal CAddress As Short, ByRef pName As structProgramNames, _
        Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean

        ' The program number is the single payload byte, giving length 2. CByte throws for values
        ' outside 0 to 255, and that error ends in a False return through the Catch.
        Dim pString(0) As Byte
        pString(0) = CByte(pName.ProgNames(0).ProgNo)
        Dim Ret(1) As Byte
        Dim sTmp As String

        Try

            Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)
            If ACore.SendMessage(eACCcommands.GET_PROG_NAMES_32H, CAddress, blnTwiceTry, 2, pString, Ret, AccStatus, False, Nothing, False) Then
                ' The reply is turned into text by ArrayToString with argument 8. Only the first
                ' 12 characters are kept as the name, fewer if the text is shorter.
                sTmp = ACore.ArrayToString(Ret, 8)
                pName.ProgNames(0).ProgName = Left(sTmp, 12)
                RaiseEvent ShowMessage(pName.ProgNames(0).ProgName)
                Return True
            End If
            Return False
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
            Return False
        End Try

    End Function

    Public Function GetContactInformation(ByVal CAddress As Short, ByRef CInfo As structContactInformation, _
        Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean

        Dim sAll As String
        Dim Ret(1) As Byte
        Try

            Dim blnTwiceTry As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(eACCcommands.GET_CONTACT_INFO_31H, CAddress, blnTwiceTry, 1, Nothing, Ret, AccStatus, False, Nothing, False) Then
                ' Eight bytes are removed from the front and two from the end of the reply before
                ' the remainder is read as text.
                ACore.StripBeginningBytes(Ret, 8)
                ACore.StripEndBytes(Ret, 2)
                sAll = ACore.ArrayToString(Ret, 0)

                ' The text is cut into four 20-character lines: characters 1-20, 21-40, 41-60 and
                ' 61-80. Anything past 80 is dropped. A 50-character string gives a 10-character
                ' Line3 and an empty Line4, because Mid returns "" when the start is past the end.
                CInfo.Line1 = Left(sAll, 20)
                CInfo.Line2 = Mid(sAll, 21, 20)
                CInfo.Line3 = Mid(sAll, 41, 20)
                CInfo.Line4 = Mid(sAll, 61, 20)
                RaiseEvent ShowMessage(ControlChars.CrLf + CInfo.Line1 + ControlChars.CrLf + CInfo.Line2 + _
                    ControlChars.CrLf + CInfo.Line3 + ControlChars.CrLf + CInfo.Line4)
                Return True
            End If
            Return False
        Catch ex As Exception
            UnexpectedExceptionHandler.HandleException(ex, True)
            Return False

        End Try

    End Function

    Public Function CommSetGlobals(ByVal cAddress As Integer, ByVal DTMF As Byte, _
    ByVal DefaultMR As Byte, ByVal Master As Byte, ByVal ContrastValue As Byte) As Boolean
        ' The payload order is DTMF, DefaultMR, Master, ContrastValue, so the message length is 5.
        ' The status argument is the literal NoError, so the caller sees only the Boolean.
        Dim ByteArr() As Byte = New Byte() {DTMF, DefaultMR, Master, ContrastValue}
        Dim blnTwiceTry As Boolean

        blnTwiceTry = blnIsSpecificStation(cAddress)
        If ACore.SendMessage(eACCcommands.COMMODULE_SET_GLOBALS_91H, cAddress, blnTwiceTry, ByteArr.Length + 1, ByteArr, Nothing, AccCore.CommErrors.NoError, False, Nothing, False) Then
            'Message has been sent to the CIM/CIM2

            Return True
        Else
            Return False
        End If

    End Function

#End Region

End Class
