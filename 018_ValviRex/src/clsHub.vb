' Runs a serial or dial-up link to a hub. It opens and configures the port, dialling first when
' ComType is Modem, then hails the hub with ENQ until it answers NAK, and then exchanges
' CRC-framed packets. Outgoing data is built per interface in MyIF (program and sensor commands)
' or in CrcCommands (initialization), and SendBuff sends it packet by packet, each answered by
' ACK, NAK or CAN. Alarms come back through HailOK, Send_and_HandleEOT and ReceiveAlarms into the
' shared Buf array, which RetrieveAlarms and GetHubID then read. Every wait is a polling loop on
' flags and millisecond counters that the timer handlers and DataReceived set, with
' CancelCommunications checked in between; CarrierDetect records whether the link is up,
' ConnectLink sets it, Disconnect clears it, and most send paths reconnect on their own when it is
' False.
Imports System.Threading
Imports System.ComponentModel

Partial Public Class clsHub

#Region " Enums "

    ''' <summary>
    ''' Selects which buffer SendBuff frames and sends. The numeric values matter because callers
    ''' pass plain Integers: Initialize passes 3 for Initialization and SendProgram passes 1 for
    ''' Program, and ReadThresholdOK compares its Integer argument against SensorCommand.
    ''' </summary>
    Friend Enum BuffType
        None
        Program
        SensorCommand
        Initialization
    End Enum

    ''' <summary>
    ''' SendBuff and Send_and_HandleEOT keep their waits in milliseconds that grow by 1000 per tick,
    ''' so the test counter / 1000 &gt;= TIME_OUT is met after ten ticks.
    ''' </summary>
    Private Const TIME_OUT As Integer = 10 'Seconds
    ''' <summary>
    ''' ResetHub hails at most RETRYS - 1 times, which is four.
    ''' </summary>
    Private Const RETRYS As Integer = 5

    'These CRC values are Momentarilly reversed from values defined in the ORG_CRC.h in the SI foreground firmware
    Private Const CRC_SOH As Byte = 1
    ''' <summary>
    ''' These control values are only ever compared with the first byte of a received chunk, and
    ''' DumpInput and DumpOutputByte print them by name.
    ''' </summary>
    Private Const CRC_ACK As Byte = 6
    Private Const CRC_CAN As Byte = 24
    Private Const CRC_NAK As Byte = 21
    Private Const CRC_ENQ As Byte = 5
    Private Const CRC_EOT As Byte = 4

    ''' <summary>
    ''' Result of the last modem exchange, kept in lastModemRes. ModemOK accepts only Ok and
    ''' Connect_e, and CommCancelled is returned when a cancel request stops a modem wait.
    ''' </summary>
    Public Enum ModemResponses
        Ok = 0
        busy_e
        NoDialtone_e
        NoCarrier_e
        Connect_e
        Error_e
        Timeout_e
        CommCancelled = 100
    End Enum

    Public Delegate Sub PortDisconnect()

#End Region

#Region " Declares "

    ''' <summary>
    ''' Disconnect, Delay, the hail routines and the modem routines read oCommport.IsOpen and write
    ''' to it directly, so the port object has to be assigned before any of them runs.
    ''' </summary>
    Public oCommport As IO.Ports.SerialPort

    ''' <summary>
    ''' _Tmr is wired to Tmr_Tick and reached through PrimaryTimer; HailHub and HailLoopTest count
    ''' its one-second ticks through m_hailTick. _modemTmr feeds modemElapsedTime for the modem
    ''' waits.
    ''' </summary>
    Private WithEvents _Tmr As System.Timers.Timer
    Private WithEvents _modemTmr As System.Timers.Timer

    ''' <summary>
    ''' Milliseconds since a modem command was written, raised by 1000 per _modemTmr tick and reset
    ''' to 0 by ModemDial and after each command in SendModemCommands.
    ''' </summary>
    Private modemElapsedTime As Integer = 0
    ''' <summary>
    ''' Per-interface packet builders indexed by interface number 0 to 100. An index outside that
    ''' range, or an entry AssignIF has not yet created, makes the methods that forward to it fail.
    ''' </summary>
    Private MyIF(100) As ControllerInterface
    Public fileName As String
    Public PhoneNum As String
    ''' <summary>
    ''' Requested modem baud. ConnectLink and TryToOpen map 0 or an unlisted rate to a default
    ''' before opening.
    ''' </summary>
    Private m_BaudRate As Integer = 9600
    Private m_synchronizingObject As Object
    Private m_commType As IMSCore.IMMSEnums.CommType_e
    ''' <summary>
    ''' True while the link is believed up. ConnectLink sets it from the hail result, Disconnect
    ''' clears it, and OnPinChanged clears it on a carrier change during a modem session; the send
    ''' and receive paths call ConnectLink again whenever they find it False.
    ''' </summary>
    Private CarrierDetect As Boolean
    Private m_carrierDetectChange As Boolean
    ''' <summary>
    ''' Tick flags set by timer handlers and cleared by the polling loop that counts them, so each
    ''' tick is counted once.
    ''' </summary>
    Private m_hailTick As Boolean
    Private m_alarmTick As Boolean
    Private CommLostError As Boolean
    Private m_alarmCmdTick As Boolean
    ''' <summary>
    ''' Millisecond counters for the per-call timers in SendBuff and Send_and_HandleEOT, raised by
    ''' 1000 per tick and set back to 0 when a wait starts or a reply is handled.
    ''' </summary>
    Private m_SendBufferTimer As Integer
    Private m_EotTimer As Integer
    ''' <summary>
    ''' Set by DataReceived after bytes arrive and cleared by the readers, so a polling loop reacts
    ''' only to data flagged after it last reset the flag.
    ''' </summary>
    Private SerialPortBytesReceived As Boolean
    ''' <summary>
    ''' Text form of the CRC lookup table; the constructor converts its 256 entries into CrcTable,
    ''' which CalculateCRC indexes with a value from 0 to 255.
    ''' </summary>
    Private CrcTableStrings() As String
    Private CrcTable(256) As Integer
    ''' <summary>
    ''' Next free position in Buf. StoreAlarmPacket appends there, and ClearAlarmBuffer zeroes Buf
    ''' up to it and sets it back to 0.
    ''' </summary>
    Private AlarmBufIndex As Integer
    ''' <summary>
    ''' Alarm data gathered by ReceiveAlarms, read back as 4-byte records by RetrieveAlarms and
    ''' GetHubID. Its 3001 bytes bound how much alarm data one session can hold.
    ''' </summary>
    Private Buf(3000) As Byte
    Private m_eCommPort As GenericCommManager.mdlShared.CommPort_e = 0
    ''' <summary>
    ''' Hub identity sent in hail and initialization packets, also kept split into rfidHighByte and
    ''' rfidLowByte. RFidentity keeps the three in step; writing RFid directly would leave the byte
    ''' pair stale.
    ''' </summary>
    Private RFid As Integer
    Private rfidHighByte As Byte
    Private rfidLowByte As Byte
    Private m_cancelCommunications As Boolean
    Private m_alarmsRetrieved As Boolean
    ''' <summary>
    ''' Initialization packet built by BuildInitializationPacket. CrcCommandsPtr ends at its length,
    ''' 11, which SendBuff uses as the buffer size.
    ''' </summary>
    Private CrcCommands(15) As Byte
    Private CrcCommandsPtr As Integer
    ''' <summary>
    ''' When True, SendHubCmds counts every acknowledged send as a failure.
    ''' </summary>
    Private m_abortCommands As Boolean
    Private lastModemRes As ModemResponses
    Private m_connectBaud As Integer
    Private m_eventArgs As New L337Toolkit.UnexpectedExceptionHandler("clsHub")
    ''' <summary>
    ''' Exposed as HubStatus. ConnectLink sets eHubLinked or eHubDisconnected from its result, and
    ''' Disconnect sets eHubDisconnected.
    ''' </summary>
    Private m_repairState As EnumHubStatus = EnumHubStatus.eSystemCommOK
    'These variables are added for the online Hub Update feature.
    Private m_KeepConnectedState As Boolean = False
    Private m_HubEnablementState As HubEnablement_e = HubEnablement_e.Ready
    ''' <summary>
    ''' Result of the last OpenPort call, read by ComPtrOK. Closing the port does not change it.
    ''' </summary>
    Private ComIsOpen As Boolean
    Private m_maxRetries As Integer = 3
    ''' <summary>
    ''' Bounds the retry loops. Initialize, SendProgram and SendHubCmds run while their counter is
    ''' &lt;= CrcTries, so up to four sends; DemandAlarms stops at &lt; CrcTries, three rounds;
    ''' HailHub sends at most CrcTries ENQs.
    ''' </summary>
    Private CrcTries As Integer = 3
    ''' <summary>
    ''' Set by ModemDial to 45 seconds ahead when the modem answers BUSY.
    ''' </summary>
    Private m_nextOKModemConnectTime As Date
    ''' <summary>
    ''' Reply text to the ATI7 query in TryToOpen, emptied at the start of each TryToOpen.
    ''' </summary>
    Private m_modemQueryResponse As String = ""
    'Event declarations
    Public Event ACCLEDchange(ByVal Rec As Boolean, ByVal Xmit As Boolean)
    Public Event MessageSent(ByVal sender As Object, ByVal strMSG As String)
    Public Event MessagePost(ByVal sender As Object, ByVal strMSG As String)
    Public Event MessageReceived(ByVal sender As Object, ByVal strMSG As String)
    Public Event PostConnectMessage(ByVal sender As Object, ByVal strMSG As String)
    Public Event PostPortOpenError(ByVal sender As Object, ByVal strMSG As String)
    Public Event PostModemResponse(ByVal sender As Object, ByVal strModemResp As String)
    Public Event PostDetailedProgressInfo(ByVal sender As Object, ByVal strMSG As String)
    ''' <summary>
    ''' Trimmed copy of the buffer SendBuff prepared most recently.
    ''' </summary>
    Private sendBuf() As Byte
    ''' <summary>
    ''' Source of the cancel flag read by CancelCommunications; CheckForCancel also casts it to
    ''' LegacyCommManager to reach the background worker.
    ''' </summary>
    Private WithEvents _parentCommServer As GenericCommManager.mdlDeclarations.ICommServer

#End Region

#Region " Create and DumpWriteToLog Function "

    ''' <summary>
    ''' Loads the CRC table, creates both one-second timers with the primary one disabled, and
    ''' always ends by setting the default identity 65331. Its bytes 255 and 51 are stored directly
    ''' and match what ConvertInt gives, since 255 * 256 + 51 = 65331.
    ''' </summary>
    Public Sub New()
        Try
            Dim i As Integer
            ' The initializer turns these integer literals into strings and the loop below
            ' converts them back; the order is the table order CalculateCRC relies on.
            CrcTableStrings = New String() { _
                0, 4129, 8258, 12387, 16516, 20645, 24774, 28903, _
                33032, 37161, 41290, 45419, 49548, 53677, 57806, 61935, _
                4657, 528, 12915, 8786, 21173, 17044, 29431, 25302, _
                37689, 33560, 45947, 41818, 54205, 50076, 62463, 58334, _
                9314, 13379, 1056, 5121, 25830, 29895, 17572, 21637, _
                42346, 46411, 34088, 38153, 58862, 62927, 50604, 54669, _
                13907, 9842, 5649, 1584, 30423, 26358, 22165, 18100, _
                46939, 42874, 38681, 34616, 63455, 59390, 55197, 51132, _
                18628, 22757, 26758, 30887, 2112, 6241, 10242, 14371, _
                51660, 55789, 59790, 63919, 35144, 39273, 43274, 47403, _
                23285, 19156, 31415, 27286, 6769, 2640, 14899, 10770, _
                56317, 52188, 64447, 60318, 39801, 35672, 47931, 43802, _
                27814, 31879, 19684, 23749, 11298, 15363, 3168, 7233, _
                60846, 64911, 52716, 56781, 44330, 48395, 36200, 40265, _
                32407, 28342, 24277, 20212, 15891, 11826, 7761, 3696, _
                65439, 61374, 57309, 53244, 48923, 44858, 40793, 36728, _
                37256, 33193, 45514, 41451, 53516, 49453, 61774, 57711, _
                4224, 161, 12482, 8419, 20484, 16421, 28742, 24679, _
                33721, 37784, 41979, 46042, 49981, 54044, 58239, 62302, _
                689, 4752, 8947, 13010, 16949, 21012, 25207, 29270, _
                46570, 42443, 38312, 34185, 62830, 58703, 54572, 50445, _
                13538, 9411, 5280, 1153, 29798, 25671, 21540, 17413, _
                42971, 47098, 34713, 38840, 59231, 63358, 50973, 55100, _
                9939, 14066, 1681, 5808, 26199, 30326, 17941, 22068, _
                55628, 51565, 63758, 59695, 39368, 35305, 47498, 43435, _
                22596, 18533, 30726, 26663, 6336, 2273, 14466, 10403, _
                52093, 56156, 60223, 64286, 35833, 39896, 43963, 48026, _
                19061, 23124, 27191, 31254, 2801, 6864, 10931, 14994, _
                64814, 60687, 56684, 52557, 48554, 44427, 40424, 36297, _
                31782, 27655, 23652, 19525, 15522, 11395, 7392, 3265, _
                61215, 65342, 53085, 57212, 44955, 49082, 36825, 40952, _
                28183, 32310, 20053, 24180, 11923, 16050, 3793, 7920}

            ' Only indices 0 to 255 are filled, which covers every index CalculateCRC can form
            ' from the Xor of two byte values.
            For i = 0 To 255
                CrcTable(i) = CLng(CrcTableStrings(i))
            Next

            ' Assigned through the property so that the WithEvents field _Tmr is set and Tmr_Tick
            ' is attached.
            PrimaryTimer = New System.Timers.Timer()
            _modemTmr = New System.Timers.Timer()
            _modemTmr.Interval = 1000
            PrimaryTimer.Interval = 1000
            PrimaryTimer.Enabled = False

        Catch ex As Exception
            ' A failure is reported by event, by message box and to the exception handler; the
            ' defaults in Finally are still applied.
            RaiseEvent MessagePost(Me, "Error initializing ComPort for SI")
            MsgBox("Error initializing ComPort for SI", MsgBoxStyle.OkOnly)
            m_eventArgs.HandleException(ex, True)
        Finally
            CarrierDetect = False
            AlarmBufIndex = 0
            RFid = 65331
            rfidHighByte = 255
            rfidLowByte = 51
        End Try
    End Sub

    ''' <summary>
    ''' Passes a log line to MessagePost listeners. A listener that throws is handed to the
    ''' exception handler instead of reaching the caller.
    ''' </summary>
    Public Sub WriteToLog(ByVal strMSG As String)
        Try
            RaiseEvent MessagePost(Me, strMSG)
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    Public Property MaxRetries() As Integer
        Get
            Return m_maxRetries
        End Get
        Set(ByVal Value As Integer)
            m_maxRetries = Value
        End Set
    End Property
    Public Property CarrierDetectChange() As Boolean
        Get
            Return m_carrierDetectChange
        End Get
        Set(ByVal value As Boolean)
            m_carrierDetectChange = value
        End Set
    End Property
    Public Property HubEnablement() As HubEnablement_e
        Get
            Return m_HubEnablementState
        End Get
        Set(ByVal value As HubEnablement_e)
            m_HubEnablementState = value
        End Set
    End Property
    Public Property ParentCommServer As GenericCommManager.mdlDeclarations.ICommServer
        Get
            Return _parentCommServer
        End Get
        Set(value As GenericCommManager.mdlDeclarations.ICommServer)
            _parentCommServer = value
        End Set
    End Property

    Public Property KeepConnected() As Boolean
        Get
            Return m_KeepConnectedState
        End Get
        Set(ByVal Value As Boolean)
            m_KeepConnectedState = Value
        End Set
    End Property
    Public Property HubStatus() As EnumHubStatus
        Get
            Return m_repairState
        End Get
        Set(ByVal Value As EnumHubStatus)
            m_repairState = Value
        End Set
    End Property

    'Deal with cancel requests and can be called at many other places
    Public Function CheckForCancel() As Boolean
        ' Returns True only after a cancel has been seen, having hung up and marked the background
        ' worker's event args as cancelled; otherwise it returns False. Any failure, such as
        ' ParentCommServer not being a LegacyCommManager or being Nothing, is logged and also
        ' yields False.
        Try
            ' Or evaluates both sides, so CancelCommunications is read even when the worker
            ' already has a cancel pending.
            If DirectCast(ParentCommServer, LegacyCommManager).Parent.BackGroundWorker.CancellationPending Or CancelCommunications Then
                Disconnect()
                ' Flags the worker's event args so the worker reports the run as cancelled, not
                ' just stopped.
                DirectCast(ParentCommServer, LegacyCommManager).Parent.WorkerEventArgs.Cancel = True
                Return True
            End If
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    Public Property AlarmsRetrieved() As Boolean
        Get
            Return m_alarmsRetrieved
        End Get
        Set(ByVal Value As Boolean)
            m_alarmsRetrieved = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the identity also splits it into the byte fields BuildInitializationPacket and
    ''' HailOK send; for example 4660 gives high byte 18 and low byte 52. Only bits 0 to 15 survive
    ''' the split.
    ''' </summary>
    Public Property RFidentity() As Integer
        Get
            Return RFid
        End Get
        Set(ByVal value As Integer)
            RFid = value
            ConvertInt(RFid, rfidHighByte, rfidLowByte)
        End Set
    End Property

    Public Property ComType() As IMSCore.IMMSEnums.CommType_e
        Get
            Return m_commType
        End Get
        Set(ByVal Value As IMSCore.IMMSEnums.CommType_e)
            m_commType = Value
        End Set
    End Property
    Public Property ComPortNumber() As GenericCommManager.mdlShared.CommPort_e
        Get
            Return m_eCommPort
        End Get
        Set(ByVal Value As GenericCommManager.mdlShared.CommPort_e)
            m_eCommPort = Value
        End Set
    End Property
    Public Property NextOKModemConnectTime() As Date
        Get
            Return m_nextOKModemConnectTime
        End Get
        Set(ByVal Value As Date)
            m_nextOKModemConnectTime = Value
        End Set
    End Property
    Public Property LastModemResponseValue() As ModemResponses
        Get
            Return lastModemRes
        End Get
        Set(ByVal Value As ModemResponses)
            lastModemRes = Value
        End Set
    End Property
    ''' <summary>
    ''' Text for lastModemRes. CommCancelled falls to Case Else, so the property returns Nothing for
    ''' it.
    ''' </summary>
    Public ReadOnly Property LastModemResponse() As String
        Get
            Select Case lastModemRes
                Case ModemResponses.busy_e
                    Return "Phone line is busy"
                Case ModemResponses.Connect_e
                    Return "Connected"
                Case ModemResponses.Error_e
                    Return "Modem error"
                Case ModemResponses.NoCarrier_e
                    Return "Carrier was not detected"
                Case ModemResponses.NoDialtone_e
                    Return "No dial tone detected"
                Case ModemResponses.Ok
                    Return "OK"
                Case ModemResponses.Timeout_e
                    Return "Modem command timed out"
                Case Else
            End Select
        End Get
    End Property

    Public Property BaudRate() As Integer
        Get
            Return m_BaudRate
        End Get
        Set(ByVal value As Integer)
            m_BaudRate = value
        End Set
    End Property

    ''' <summary>
    ''' Applied at once to the two long-lived timers. SendBuff, HailOK, ReceiveAlarms and
    ''' Send_and_HandleEOT copy it into the timers they create per call, so a change reaches them on
    ''' their next call. A timer later swapped in through PrimaryTimer does not receive it.
    ''' </summary>
    Public Property SynchronizingObject() As Object
        Get
            Return m_synchronizingObject
        End Get
        Set(ByVal value As Object)
            m_synchronizingObject = value
            If _Tmr IsNot Nothing Then
                _Tmr.SynchronizingObject = value
            End If
            If _modemTmr IsNot Nothing Then
                _modemTmr.SynchronizingObject = value
            End If
        End Set
    End Property

    Public Property ModemQueryResponse() As String
        Get
            Return m_modemQueryResponse
        End Get
        Set(ByVal value As String)
            m_modemQueryResponse = value
        End Set
    End Property

#End Region

#Region " Methods and Functions "

    ''' <summary>
    ''' Reads the cancel flag from ParentCommServer. If that read throws, for example because
    ''' ParentCommServer is Nothing, it processes pending window messages and falls back to
    ''' m_cancelCommunications. The wait loops of this class poll this property between steps.
    ''' </summary>
    Public ReadOnly Property CancelCommunications As Boolean
        Get
            Try
                Return ParentCommServer.ComCancelled
            Catch ex As Exception

            End Try
            System.Windows.Forms.Application.DoEvents()
            Return m_cancelCommunications
        End Get
    End Property

#Region " Private Methods and Functions "

    ''' <summary>
    ''' Reports the flag OpenPort last left, not the live state of oCommport, so after Disconnect
    ''' closes the port it still returns the last OpenPort result.
    ''' </summary>
    Private Function ComPtrOK() As Boolean
        Try
            Return ComIsOpen
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' True only when the last modem result was Ok or Connect_e. ConnectLink refuses to dial
    ''' otherwise, so a modem session needs an earlier exchange that set one of those, such as
    ''' TryToOpen.
    ''' </summary>
    Private Function ModemOK() As Boolean
        Try
            If LastModemResponseValue = ModemResponses.Ok Or LastModemResponseValue = ModemResponses.Connect_e Then Return True
            Return False
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Sends the initialization packet and returns True once the hub acknowledges it. The counter
    ''' starts at 0 and the loop runs while it is &lt;= CrcTries, so with CrcTries 3 there are at
    ''' most four sends, each failed one followed by ResetHub. A cancel, a modem result other than
    ''' Ok or Connect_e, or a port OpenPort did not open ends it at once with False.
    ''' </summary>
    Public Function Initialize() As Boolean
        Dim oDoEvents As New GenericCommManager.mdlShared.clsDoEvents
        Try

            BuildInitializationPacket(rfidHighByte, rfidLowByte)    ' Moved this here because now the RFid can changes during the app

            ' 3 is BuffType.Initialization, which makes SendBuff send CrcCommands. i and j are
            ' Object, so the arithmetic and the comparisons are late-bound.
            Dim j As Object = 3
            Dim rtn As Boolean = False
            Dim i As Object = 0
            Do While i <= CrcTries And rtn = False
                oDoEvents.GetInputState()

                If CancelCommunications Then
                    Return False
                End If

                ' SendBuff reconnects when CarrierDetect is False, so a disconnect left by
                ' ResetHub on the previous pass is recovered here.
                rtn = SendBuff(0, j)

                If CancelCommunications Then
                    Return False
                End If

                ' If the rtn value equals zero there was a clear indication from the SI
                ' that the CRC was incorrect.  When not in a modem based script CanError indicates a
                ' possible serial problem.  Comming here because LastError is when CanError also
                ' indicates an HW/IF problem.

                ' When doingModem based scripts CanError is set in OpenPort.  It indicates an unconnected
                ' phone line.  This could happend if the phone ring is set to high, the
                ' number of rings not enough or other problems.  INITIALIZATION failure
                ' needs general info about modem communication failure.  FAILED INITIALIZATION
                ' DO NOT indicate a hub SW/HW problem.

                ' At this point I don't know how to differentiate between an HW/IF problem and
                ' an unhooked phone line.
                ' This code will deal only with the phone line.
                ' We could possible disconnect the connect byte for one of the SI's.

                If ComType = IMSCore.IMMSEnums.CommType_e.Modem Then
                    If Not ModemOK() Then Return False   'Deal with modem.
                End If

                'Deal with errors
                If Not ComPtrOK() Then Return False
                i = i + 1

                'Else another error has occured.  The alarms buffer was cleared and error was set.
                If rtn = False Then
                    ' ResetHub re-hails up to four times and disconnects if none is answered; the
                    ' next SendBuff then reconnects through ConnectLink.
                    ResetHub()
                End If
            Loop

            Return rtn

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Replaces any earlier entry for IFnumber and seeds its buffer with three bytes: IF number,
    ''' device 0, and command 12 for None controllers or 9 for every other type.
    ''' IFnumber must be 0 to 100, the MyIF bound.
    ''' </summary>
    Public Sub AssignIF(ByVal IFnumber As Integer, ByVal IF_type As Integer)

        Dim CMD As Byte
        Dim DevNum As Byte = 0

        Try

            MyIF(IFnumber) = New ControllerInterface
            With MyIF(IFnumber)
                .LoadHub(RFid)
                .IF_Num = IFnumber
                .IFtype = IF_type
                If .IFtype = IMSCore.IMMSEnums.ControllerType_e.None Then
                    CMD = 12
                Else
                    CMD = 9
                End If
                .WriteByte(CType(IFnumber, Byte))
                .WriteByte(DevNum)
                .WriteByte(CMD)

            End With

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' WriteData and PacketizePG forward to MyIF(IFnumber) and log a failure. GetPacketBuffer and
    ''' GetPktBufSize forward the same way but let an exception, such as one from a missing entry,
    ''' reach the caller.
    ''' </summary>
    Public Sub WriteData(ByVal IFnumber As Integer, ByVal intDataToWrite As Integer)
        Try
            MyIF(IFnumber).WriteData(intDataToWrite)
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    Public Sub PacketizePG(ByVal IFnumber As Integer)
        Try
            MyIF(IFnumber).PacketizePG()
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    Public Function GetPacketBuffer(ByVal IFnumber As Integer, ByVal byteToGet As Short) As Byte
        Dim rtn As Byte
        rtn = MyIF(IFnumber).GetPacketBuffer(byteToGet)
        Return rtn
    End Function

    Public Function GetPktBufSize(ByVal IFnumber As Integer) As Object
        Dim rtn As Object
        rtn = MyIF(IFnumber).GetPktBufSize()
        Return rtn
    End Function

#End Region

    ''' <summary>
    ''' Assigns bytes for a sensor who's containing object is a hub
    ''' </summary>
    ''' <param name="IFnumber">irrelvent for a hub sensor assignment</param>
    ''' <param name="SensorNum">This number designates the location 0 - 7</param>
    ''' <param name="CommandNum">This number designates the assigned command number</param>
    ''' <param name="SensorType">Sensor TYpe</param>
    ''' <param name="intTrigDelay">Time in seconds S00, 100, 200, 300,..800</param>
    ''' <param name="intActiveDelay">Time in decrete numbers 0=none, 1=&lt;1, 2=&lt;2, 3=&lt;3, F (hex)= special</param>
    Public Sub SensorCmd(ByVal IFnumber As Integer, ByVal SensorNum As Integer, ByVal CommandNum As Integer, ByVal SensorType As EnumSensorType, ByVal intTrigDelay As Integer, ByVal intActiveDelay As Integer)
        Dim cmdByte As Byte
        ' The command byte is 0 for no sensor and CommandNum + 1 otherwise, so CommandNum 0 gives
        ' 1. CommandNum 255 overflows CByte, and with no handler here the exception reaches the
        ' caller.
        If SensorType = EnumSensorType.eNoSensor Then
            cmdByte = 0
        Else
            cmdByte = CByte(CommandNum + 1)
        End If
        'Is this a special case? && this is a special special case for a TR8 radio
        If intTrigDelay = 15 Then
            'the first delay is not used for the special active delay
            MyIF(IFnumber).SetCommands(4, CType(SensorNum, Byte), CType(SensorType, Byte), 0, CByte(intTrigDelay))
            ' Exiting here leaves only the single command just stored. It carries the raw 15
            ' rather than a ConvertTriggerDelay code (which would give 1 for 15), and no off
            ' command or active-delay command is added.
            Exit Sub
        End If
        'Set the Off command for this combination
        MyIF(IFnumber).SetCommands(cmdByte, CType(SensorNum, Byte), CType(SensorType, Byte), 0, 0)
        'Set the ON command for this combination (with delays)
        MyIF(IFnumber).SetCommands(4, CType(SensorNum, Byte), CType(SensorType, Byte), 0, ConvertTriggerDelay(intTrigDelay))
        'Set the ON command for this combination (with delays)
        MyIF(IFnumber).SetCommands(4, CType(SensorNum, Byte), CType(SensorType, Byte), 1, ConvertActiveDelay(intActiveDelay))

    End Sub

    ''' <summary>
    ''' Stores command 9 in the interface's own entry, so MyIF(IFtoKill) must already have been
    ''' created by AssignIF.
    ''' </summary>
    Public Sub KillIF(ByVal IFtoKill As Byte)
        Dim KillIFCmd As Byte = 9
        Dim SInum As Byte = IFtoKill
        MyIF(SInum).SetCommands(KillIFCmd, IFtoKill, 1, 0, 0)
    End Sub

#End Region

#Region " Public Property Methods and Functions "

    ''' <summary>
    ''' IFnumber and positionToGet are untyped, so these calls are late-bound. There is no handler,
    ''' so a missing entry throws to the caller.
    ''' </summary>
    Public Function GetSensBufSize(ByVal IFnumber) As Object
        Dim rtn As Object
        rtn = MyIF(IFnumber).GetSensBufSize()
        Return rtn
    End Function

    Public Function GetSensBufByte(ByVal IFnumber, ByVal positionToGet) As Object
        Dim rtn As Object
        rtn = MyIF(IFnumber).GetSensBufByte(positionToGet)
        Return rtn
    End Function

    ''' <summary>
    ''' Each pass discards the port's input and output buffers and processes window messages; the
    ''' milliSecs wait happens only when NumTimes &gt; 1. Delay(3, 250) therefore flushes three
    ''' times over about 750 ms, while Delay(1, 500) flushes once and returns at once. NumTimes of 0
    ''' or less is treated as 1.
    ''' </summary>
    Private Sub Delay(ByVal NumTimes As Integer, ByVal milliSecs As Integer)
        Try
            Dim i As Integer
            'see that numtimes is not less than one.
            If NumTimes <= 0 Then
                NumTimes = 1
            End If
            For i = 1 To NumTimes
                If oCommport.IsOpen() Then
                    oCommport.DiscardInBuffer()
                    oCommport.DiscardOutBuffer()
                End If

                System.Windows.Forms.Application.DoEvents()
                If NumTimes > 1 Then
                    delay_ms(milliSecs)
                End If
            Next
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hails up to four times, flushing the port between tries, and returns True at the first NAK
    ''' answer. Each HailHub can take about 6 s, so a silent hub costs about 24 s before Disconnect
    ''' clears CarrierDetect, closes the port and False is returned.
    ''' </summary>
    Public Function ResetHub() As Boolean
        'Make sure that there is a valid communication with Ack byte from the SI
        Try
            Dim HubOK As Boolean = False
            Dim i As Integer = 1
            For i = 1 To RETRYS - 1
                If HailHub() Then
                    'Resolved error - Reset LastError
                    HubOK = True
                    Exit For
                End If
                'tried to reset hub - LastError was not Reset
                Delay(1, 500)
            Next
            If Not HubOK Then
                'failed to reset hub , and LastError was not Reset
                Disconnect()
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Sends the program packets built for IFnumber, which SendBuff closes with EOT, and returns
    ''' True on success. Like Initialize it allows up to CrcTries + 1 sends with ResetHub after each
    ''' failure. A cancel, a modem result other than Ok or Connect_e, or a port not opened by
    ''' OpenPort returns False at once. Finally clears the progress text on every exit.
    ''' </summary>
    Public Function SendProgram(ByVal IFnumber As Integer) As Boolean
        Dim crcAck As Boolean
        Dim oDoEvents As New GenericCommManager.mdlShared.clsDoEvents
        oDoEvents.QueueUsed = GenericCommManager.mdlShared.clsDoEvents.QueueMessagesUsed.CrcThere

        'Go thru communcation loop
        Try

            ' 1 is BuffType.Program, which also makes SendBuff send EOT after the last packet.
            Dim j As Integer = 1
            crcAck = False
            Dim i As Integer = 0
            Do While i <= CrcTries And crcAck = False

                If CancelCommunications Then
                    Disconnect()
                    Return False
                End If

                crcAck = SendBuff(IFnumber, j)

                If ComType = IMSCore.IMMSEnums.CommType_e.Modem Then
                    If Not ModemOK() Then
                        'data has not been sent - Package again and re-try
                        Return False        'Modem issue cannot be retried, must exit
                    End If
                End If

                If Not ComPtrOK() Then Return False
                i = i + 1
                If crcAck Then Exit Do   'Trap a successfull crc here

                ResetHub()
                oDoEvents.GetInputState()
            Loop

            Return crcAck

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
            RaiseEvent PostDetailedProgressInfo(Me, "")  'clear so Scripter can be refreshed
        End Try
    End Function

    ''' <summary>
    ''' Logs a framed packet: the SOH, Pkt# and PktCmp# bytes, the hub ID from bytes 3 and 4, the
    ''' data length at byte 5, then the data and the two CRC bytes after it. The walk is driven by
    ''' byte 5, so a buffer shorter than that length needs ends in the exception handler.
    ''' </summary>
    Public Sub DumpBuffer(ByVal iBufSize As Integer, ByVal bytBuffer() As Byte)

        'Reports the contents of an array of bytes for debug.
        Dim l As Integer
        Dim pktLength As Integer
        Dim newLocValue As Long
        Dim sOutputString As String
        ' Device address and locations
        If bytBuffer Is Nothing Then Exit Sub
        If bytBuffer.Length = 0 Then Exit Sub
        Try

            l = 0
            sOutputString = "Buffer SOH: " & Hex(bytBuffer(l)) & " Pkt#: " & Hex(bytBuffer(l + 1)) & " PktCmp#: " & Hex(bytBuffer(l + 2)) & " HubID#: " & Hex((CLng(bytBuffer(l + 3)) * 256) + bytBuffer(l + 4)) & " Len: " & bytBuffer(l + 5)
            RaiseEvent MessageSent(Me, sOutputString)
            pktLength = bytBuffer(5)
            l = l + 6
            Do Until l >= pktLength + 6
                ' An odd data length is logged byte by byte. An even one is read as pairs: the
                ' address is the first byte's high nibble plus 16 times the second byte, and the
                ' data is the first byte's low nibble. For example 0x35, 0x12 gives address 3 + 18
                ' * 16 = 291 (hex 123) and data 5.
                If ((pktLength \ 2) * 2) <> pktLength Then
                    sOutputString = "Count: " & l & " Byte : " & Hex(bytBuffer(l))
                    RaiseEvent MessageSent(Me, sOutputString)
                    l = l + 1
                Else
                    newLocValue = ((bytBuffer(l) And &HF0) \ CInt(16)) + CType(bytBuffer(l + 1), Byte) * 16
                    sOutputString = "Count: " & l & " Byte 1: " & Hex(bytBuffer(l)) & " Byte 2: " & Hex(bytBuffer(l + 1)) & " Addr HEX: " & Hex(newLocValue) & ", Addr Dec: " & newLocValue & " Data: " & Hex(bytBuffer(l) And &HF)
                    RaiseEvent MessageSent(Me, sOutputString)
                    l = l + 2
                End If
            Loop

            ' l now points just past the data, at the CRC high and low bytes.
            RaiseEvent MessageSent(Me, " CRC: " & Hex((CLng(bytBuffer(l)) * 256) + bytBuffer(l + 1)))
            l = l + 2

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Logs one sent byte, naming the protocol control values and printing anything else in hex.
    ''' </summary>
    Public Sub DumpOutputByte(ByVal bytOut As Byte)
        Try

            Select Case bytOut
                Case CRC_SOH
                    RaiseEvent MessageSent(Me, "SENT SOH: ")
                Case CRC_CAN
                    RaiseEvent MessageSent(Me, "SENT CAN: ")
                Case CRC_ACK
                    RaiseEvent MessageSent(Me, "SENT ACK: ")
                Case CRC_NAK
                    RaiseEvent MessageSent(Me, "SENT NAK: ")
                Case CRC_ENQ
                    RaiseEvent MessageSent(Me, "SENT ENQ: ")
                Case CRC_EOT
                    RaiseEvent MessageSent(Me, "SENT EOT: ")
                Case Else
                    RaiseEvent MessageSent(Me, "HEX Output: " & Hex(bytOut))
            End Select
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Logs a received chunk on one line. Chunks of one to three bytes get control values named;
    ''' longer chunks are printed wholly in hex. For example a lone 21 is shown as NAK.
    ''' </summary>
    Public Sub DumpInput(ByVal strFromLoc As String, ByVal bytInput() As Byte)

        'Reports the contents of an array of bytes for debug.
        Dim l As Integer
        Dim sOutputString As String
        ' Device address and locations
        If bytInput Is Nothing Then Exit Sub
        If bytInput.Length = 0 Then Exit Sub
        Try

            If LBound(bytInput) < 0 Then
                Exit Sub
            End If
            sOutputString = "Received in " & strFromLoc & " : "
            For l = LBound(bytInput) To UBound(bytInput)
                If UBound(bytInput) < 3 Then
                    Select Case bytInput(l)
                        Case CRC_SOH
                            sOutputString &= "SOH: "
                        Case CRC_CAN
                            sOutputString &= "CAN: "
                        Case CRC_ACK
                            sOutputString &= "ACK: "
                        Case CRC_NAK
                            sOutputString &= "NAK: "
                        Case CRC_ENQ
                            sOutputString &= "ENQ: "
                        Case CRC_EOT
                            sOutputString &= "EOT: "
                        Case Else
                            sOutputString &= "HEX(" & Hex(bytInput(l)) & "): "
                    End Select
                Else
                    sOutputString &= "HEX(" & Hex(bytInput(l)) & "): "
                End If
            Next

            RaiseEvent MessageReceived(Me, sOutputString)

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sends the sensor command buffer for IFnumber; inside SendBuff each ACK of this buffer type
    ''' is followed by an EOT exchange. At most CrcTries + 1 sends, with ResetHub after each
    ''' failure. While m_abortCommands is True an acknowledged send counts as failed, so the loop
    ''' uses all its attempts and returns False. Cancel is seen only inside SendBuff.
    ''' </summary>
    Public Function SendHubCmds(ByVal IFnumber) As Boolean
        ' the enable/disable command is sent as one of the commands only if the 
        ' MDCS.hubEnable/Disable had been previously set
        Dim crcAck As Boolean
        Dim Buftype As Object = CInt(BuffType.SensorCommand)

        'Go thru communcation loop
        crcAck = False
        Dim j As Object
        Dim i As Object = 0
        j = 0
        Try
            Do While i <= CrcTries And crcAck = False
                crcAck = SendBuff(IFnumber, Buftype)
                i = i + 1
                If crcAck = False Then
                    ResetHub()
                End If
                If crcAck And m_abortCommands Then crcAck = False  'Moved here because this function is called a lot and setting false reduces redundant code in the scripter
            Loop
            Return crcAck
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Program and command buffers live in the interface entry, while the alarm buffer is the
    ''' shared Buf.
    ''' </summary>
    Public Sub ResetProgramBuf(ByVal IFnumber)
        MyIF(IFnumber).ResetProgramBuf()
    End Sub
    Public Sub ResetAlarmBuf()
        ClearAlarmBuffer()
    End Sub
    Public Sub ResetCmdBuf(ByVal IFnumber)
        MyIF(IFnumber).ResetCommandBuf()
    End Sub

    ''' <summary>
    ''' Fetches alarms under this hub's own identity: connect if needed, HailOK(1), send EOT, then
    ''' ReceiveAlarms. Up to CrcTries rounds, three, pausing 1 s after a failed step, or 4 s for a
    ''' modem and 2 s otherwise when no link could be made. True only when ReceiveAlarms succeeded,
    ''' with the data left in Buf for RetrieveAlarms. The LEDs are set idle on every exit.
    ''' </summary>
    Public Function DemandAlarms() As Boolean
        Dim ImHailed As Boolean = False
        Dim AlarmsOK As Boolean = False
        Dim Ready2ReceiveAlarms As Boolean = False
        Dim retryCount As Integer
        Dim Start As Integer = 1
        retryCount = 0

        Try

            Do While AlarmsOK = False And retryCount < CrcTries

                If CancelCommunications Then
                    Disconnect()
                    Return False
                End If

                ' A live link is reused; ConnectLink runs only when the link is down.
                If (CarrierDetect = False) Then CarrierDetect = ConnectLink(True)

                If Not ComPtrOK() Then Return False
                If CancelCommunications Then 'This is the communication lost error
                    Return False
                End If

                If CarrierDetect = True Then

                    ImHailed = HailOK(Start)

                    If ImHailed Then
                        Ready2ReceiveAlarms = Send_and_HandleEOT()

                        If Ready2ReceiveAlarms Then

                            AlarmsOK = ReceiveAlarms()

                            If (AlarmsOK = False) Then
                                delay_ms(1000)
                            End If

                        ElseIf Not Ready2ReceiveAlarms Then
                            delay_ms(1000)
                        End If

                    ElseIf Not ImHailed Then
                        delay_ms(1000)
                    End If

                Else   'Carrier detect is not True, increment retry
                    'The section below is not reached if the alarm retrieval works OK
                    If ComType = IMSCore.IMMSEnums.CommType_e.Modem Then
                        delay_ms(4000)
                    Else
                        delay_ms(2000)
                    End If
                End If
                retryCount = retryCount + 1
            Loop

            'Deal with errors
            If AlarmsOK = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally

            RaiseEvent ACCLEDchange(False, False)
        End Try
    End Function

    ''' <summary>
    ''' Walks Buf in 4-byte records of interface, command, location high and location low, and
    ''' returns {command, location} pairs for records addressed to IFnumber or to 254. For example
    ''' the record 3, 5, 1, 44 with IFnumber 3 gives {5, 300}, since 1 * 256 + 44 = 300.
    ''' </summary>
    Public Function RetrieveAlarms(ByVal IFnumber) As Collection
        Dim commandCode As Byte
        Dim locHi As Byte
        Dim locLo As Byte
        Dim lastIndex As Integer
        Dim i As Integer
        Dim alarmIF As Integer
        Dim RetrievedAlarmLoc As Integer
        Dim AlarmBuffer As New Collection

        'Must Check for 254 elements at i to find the alarm location
        lastIndex = AlarmBufIndex - 1
        Do While i <= lastIndex
            alarmIF = Buf(i)
            i = i + 1
            'Place each alarm and locations next to each other and add them to the MDCS.retrievedAlarms collection
            If alarmIF = IFnumber Or alarmIF = 254 Then
                commandCode = Buf(i)
                i = i + 1
                locHi = Buf(i)
                i = i + 1
                locLo = Buf(i)
                i = i + 1
                RetrievedAlarmLoc = ConvertBytesToInt(locHi, locLo)
                AlarmBuffer.Add(New Object() {commandCode, RetrievedAlarmLoc})
            Else
                ' A record for another interface is skipped whole: its command and both location
                ' bytes.
                i = i + 3
            End If
        Loop

        Return AlarmBuffer

    End Function

    ''' <summary>
    ''' Clears Buf, hails with the ID pair 255, 255 (hail type 2), receives alarms and takes the hub
    ''' ID from the first record. Returns 0 when the exchange failed, and GetHubID's 65535 when the
    ''' first record does not start with 254.
    ''' </summary>
    Public Function QueryHubID() As Integer
        Dim ReturnVal As Integer
        Dim alarmResponse As Boolean

        'Clear out buffer which determines the alarms
        ClearAlarmBuffer()

        'Does our availabiltiy to commerce with the hub thru error states
        alarmResponse = QueryHubAlarms()

        'Extract the alarm from the alarm buffer
        If alarmResponse = True Then
            ReturnVal = GetHubID()
        Else
            ReturnVal = 0  'and error must have occurred not a value
        End If
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Connects when the port is closed or CarrierDetect is False, otherwise reuses the link. Or
    ''' evaluates both sides, so a Nothing port throws and the handler leaves the result False.
    ''' </summary>
    Public Function ConnectPCandHub() As Boolean
        Try
            If Not oCommport.IsOpen Or Not CarrierDetect Then
                CarrierDetect = ConnectLink(True)
            End If
            Return CarrierDetect
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Any open port is closed first so OpenCOMLoopTest can set the port name and its fixed
    ''' settings; its ComPortResponse comes back as an Integer.
    ''' </summary>
    Public Function ConnectLoopTest() As Integer  'Does light weight version of the HailLoopTest for passthru commands
        Try
            If oCommport.IsOpen Then oCommport.Close()  'close port in case one is open
            If Not oCommport.IsOpen Then
                Return OpenCOMLoopTest()
            End If
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Hangs up a modem that is still open, then in Finally always clears CarrierDetect, closes the
    ''' port (a close error is ignored) and sets HubStatus to eHubDisconnected. The cancel paths all
    ''' call it, so afterwards the next send has to reconnect through ConnectLink.
    ''' </summary>
    Public Sub Disconnect()
        Try

            WriteToLog("Disconnecting from Site")

            If oCommport.IsOpen AndAlso m_commType = IMSCore.IMMSEnums.CommType_e.Modem Then OnHook()

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally

            CarrierDetect = False

            Try
                If oCommport.IsOpen Then
                    ClosePortSimple()
                End If
            Catch ex As Exception
            End Try

            HubStatus = EnumHubStatus.eHubDisconnected
        End Try
    End Sub

    ''' <summary>
    ''' Returns True after ClosePortSimple, which catches its own errors.
    ''' </summary>
    Public Function ClosePort() As Boolean
        Try
            ClosePortSimple()
            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Closes the port when there is one and it is open, then waits 2 s before returning; a Nothing
    ''' port is skipped.
    ''' </summary>
    Public Function ClosePortSimple() As Boolean
        Try

            'Close the port if open
            If Not oCommport Is Nothing Then
                If oCommport.IsOpen Then
                    oCommport.Close()
                    delay_ms(2000)
                End If
            End If
            Return True

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Runs ClosePortSimple on the calling thread, so it too blocks for the 2 s wait when the port
    ''' was open.
    ''' </summary>
    Public Sub DoPortCloseAsync()
        'Close the port if open
        Try

            ClosePortSimple()

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " SerialPort Read and Writes "
    ''' <summary>
    ''' Reads everything the port holds into a new array sized to BytesToRead, and returns Nothing
    ''' when nothing is waiting. The arrival flag is cleared before the read, so bytes arriving
    ''' during it raise the flag again for the caller's next poll. A short read trims the array and
    ''' is logged; a read of 0 leaves it full size and zero-filled.
    ''' </summary>
    Private Function BuffByteAvailable() As Byte()
        'Returns a byte from an available buffer
        'add error correction if the byte from the com port is not avilable
        Dim BytesAvailable As Integer
        Dim ReadSize As Integer 'The number of bytes read into the buf variable
        Dim strBuffer As Byte()  'a return variable
        Try
            BytesAvailable = oCommport.BytesToRead
            If BytesAvailable = 0 Then
                Return strBuffer
            Else
                ReDim strBuffer(BytesAvailable - 1)

                'reset byte received flag
                SerialPortBytesReceived = False
                'get all the bytes of the buffer
                ReadSize = oCommport.Read(strBuffer, 0, BytesAvailable)
                If ReadSize <> BytesAvailable Then
                    If ReadSize >= 1 Then
                        ReDim Preserve strBuffer(ReadSize - 1)
                    End If
                    RaiseEvent MessagePost(Me, "Actual Byte Count of " & ReadSize & " <> BytesToRead Count of " & BytesAvailable)
                End If
                Return strBuffer
            End If

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Handles one reply to a sent packet through SendBuff's variables: LastPacketCount is its
    ''' packetStart, PktRead its next-packet index, BytesInPkt its count of bytes sent, and
    ''' firstByte the packet's data length. Returns the reply byte for ACK, NAK or CAN and Nothing
    ''' for no data or junk, with wasSent telling SendBuff whether to stop waiting.
    ''' </summary>
    Private Function ReadThresholdOK(ByRef ackReceived As Boolean, ByRef retry As Integer, ByRef firstByte As Byte, ByRef LastPacketCount As Integer, ByRef PktRead As Integer, ByRef BytesInPkt As Integer, ByVal BuffT As Integer, ByRef wasSent As Boolean, ByRef CommLost As Boolean, Optional ByVal IsHailLoopTest As Boolean = False) As Object

        'This function is where the bytes are read from the serial port.  The ReadThreshold = 1 so a byte available
        'used for the assignment of the bytesAvailable variable here.
        'This approach helps with the slow update of the Windows buffer apparent in Win2000 and 95
        'the bytes read is evaluated here too and not just the number of bytes.
        Dim strBuffer As Byte()
        Try
            Dim tmpStatus As Integer

            ' Returning here leaves wasSent unchanged, so SendBuff keeps waiting.
            If oCommport.BytesToRead = 0 Then
                'see if the next byte is here
                Return strBuffer
            End If
            Dim j As Integer = 0
            ' Takes up to two reads to obtain a non-empty chunk.
            Do
                strBuffer = BuffByteAvailable()
                If strBuffer IsNot Nothing Then
                    If strBuffer.Length > 0 Then Exit Do
                End If
                j = j + 1
            Loop Until j > 1
            If strBuffer IsNot Nothing Then
                If strBuffer.Length > 0 Then
                    'this toggles the ACC LEDs in channel setup mode
                    RaiseEvent ACCLEDchange(True, False)

                    'Report for debug
                    Try
                        DumpInput("Sendbuffer", CType(strBuffer.Clone, Byte())) 'Dotfuscator issue introduced by clone command.
                        RaiseEvent MessagePost(Me, "---------")
                    Catch ex As Exception
                    End Try

                    ' Only the first byte of the chunk decides the outcome; any later bytes in it
                    ' are dropped.
                    Select Case strBuffer(0)
                        Case CRC_ACK

                            ' Moving packetStart to PktRead, the index just past the packet, makes
                            ' SendBuff frame the next packet there.
                            wasSent = True
                            LastPacketCount = PktRead
                            'reset to transmit value
                            m_SendBufferTimer = 0
                            ackReceived = True

                            'Special instance for the sensor command buffer
                            If BuffT = BuffType.SensorCommand Then
                                ' Each acknowledged sensor-command packet is followed here by an
                                ' EOT exchange before SendBuff moves on.
                                tmpStatus = CInt(Send_and_HandleEOT())
                            End If
                            ReadThresholdOK = strBuffer(0)
                            Exit Function

                        Case CRC_NAK

                            wasSent = True 'at least one of these better be true during a NAK
                            ' Only the byte counter moves back, by data length + 8. packetStart is
                            ' left as it is, so the same packet is sent again.
                            BytesInPkt = BytesInPkt - (firstByte + 8)   'Subtract this 
                            'reset to transmit value
                            m_SendBufferTimer = 0

                            'try the send loop only so many times
                            'retry returns 5 times before loss of comunication
                            retry = retry + 1
                            ' The sixth NAK for the whole buffer sets CommLost, and SendBuff
                            ' leaves its packet loop on the next pass; the count is not reset when
                            ' a packet is acknowledged.
                            If retry > 5 Then
                                CommLost = True
                            End If

                            ReadThresholdOK = strBuffer(0)
                            Exit Function

                        Case CRC_CAN

                            wasSent = True 'at least one of these better be true during a CAN
                            'reset to transmit value
                            m_SendBufferTimer = 0
                            ' CAN rewinds both the packet start and the byte count to 0, so
                            ' SendBuff sends the whole buffer again from its first packet.
                            LastPacketCount = 0
                            BytesInPkt = 0
                            ReadThresholdOK = strBuffer(0)
                            Exit Function

                        Case Else

                            'None out of the above where selected so let's deal with bad data in the buffer
                            RaiseEvent MessagePost(Me, "Junk byte was received in SendBuffer @ " & Now.ToString)  'It is important that the word junk is contained in this string, the script for Deadzone buffer errors searches for the word junk and retries
                            ' wasSent stays False, so SendBuff goes on waiting for a valid reply
                            ' until its timeout.
                            wasSent = False
                            Exit Function

                    End Select
                End If
            End If
            Exit Function

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Writes one byte after discarding unsent output and logs it; a closed port sends nothing. The
    ''' arrival flag is cleared first so the caller's wait sees only a reply to this byte, and
    ''' ACCLEDchange(False, True) marks the send.
    ''' </summary>
    Private Sub SendByte(ByVal bytOut As Byte)
        Dim outBuf() As Byte
        Try
            SerialPortBytesReceived = False
            RaiseEvent ACCLEDchange(False, True)
            If oCommport.IsOpen Then
                oCommport.DiscardOutBuffer()
                outBuf = New Byte() {bytOut}
                oCommport.Write(outBuf, 0, outBuf.Length)
                DumpOutputByte(bytOut)
            End If
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Send Buffer "

    ''' <summary>
    ''' Copies the selected buffer into a local array, makes sure the link is up, then sends it
    ''' packet by packet, waiting up to TIME_OUT seconds for each reply while ReadThresholdOK moves
    ''' packetStart and the byte count on ACK, NAK or CAN. Returns True when every byte was
    ''' acknowledged and, for a program buffer, the closing EOT too. A cancel, a failed connect, a
    ''' reply timeout, six NAKs or any exception give False.
    ''' </summary>
    Private Function SendBuff(ByVal IFnumber As Integer, ByVal BuffT As Integer) As Boolean
        'Purpose:
        '   This function accepts a packetized array of bytes for transmit too the hub.
        'Assumptions:
        '   The Hub and PC should be "physically connected" at this point.

        Dim BufferSize As Long
        Dim BuftypeStr As String
        Dim hubAcked As Boolean
        Dim ImAwake As Boolean
        Dim ComLost As Boolean
        Dim wasSent As Boolean
        ' Room for 6401 bytes; a larger buffer throws while being copied and ends in the Catch
        ' with False.
        Dim bytBuf(6400) As Byte
        Dim bytesToSend() As Byte
        Dim oDoEvents As New GenericCommManager.mdlShared.clsDoEvents
        oDoEvents.QueueUsed = GenericCommManager.mdlShared.clsDoEvents.QueueMessagesUsed.SensorCmdBuffer
        Dim j As Integer
        Dim tmpread As Integer
        Dim retryCount As Integer
        Dim i As Integer
        Dim LastPacketRead As Long
        Dim packetStart As Long
        Dim charIndex As Integer
        Dim sOutputLine As String

        ' Per-call timer whose ticks raise m_SendBufferTimer by 1000; Finally stops, unhooks and
        ' disposes it.
        Dim SbTmr As New System.Timers.Timer(1000)
        SbTmr.SynchronizingObject = SynchronizingObject

        AddHandler SbTmr.Elapsed, AddressOf Tmr_SendBufferTick

        Dim returnValue As Object

        Try
            LastPacketRead = 0
            sOutputLine = ""
            SerialPortBytesReceived = False
            m_SendBufferTimer = 0
            ComLost = False
            tmpread = 0
            SbTmr.Enabled = False
            retryCount = 0
            ' Any other BuffT, or a missing MyIF entry, leaves BufferSize at 0: no packet is sent
            ' and the packet loop ends at once.
            Select Case BuffT

                Case BuffType.Program
                    If MyIF(IFnumber) IsNot Nothing Then
                        BufferSize = MyIF(IFnumber).GetPktBufSize
                        For i = 0 To BufferSize - 1
                            bytBuf(i) = MyIF(IFnumber).GetPacketBuffer(i)
                        Next
                    End If

                    BuftypeStr = "PROGRAM"
                Case BuffType.SensorCommand

                    If MyIF(IFnumber) IsNot Nothing Then
                        BufferSize = MyIF(IFnumber).GetSensBufSize
                        For i = 0 To BufferSize - 1
                            bytBuf(i) = MyIF(IFnumber).GetSensBufByte(i)
                        Next
                    End If
                    BuftypeStr = "SENSOR"
                    RaiseEvent PostDetailedProgressInfo(Me, "")  'clear so Scripter can be refreshed

                Case BuffType.Initialization
                    ' CrcCommandsPtr is 11 after BuildInitializationPacket, so this buffer is a
                    ' single packet.
                    BufferSize = CrcCommandsPtr
                    For i = 0 To BufferSize - 1
                        bytBuf(i) = CrcCommands(i)
                    Next
                    BuftypeStr = "INITIALIZATION"
                    RaiseEvent PostDetailedProgressInfo(Me, "")  'clear so Scripter can be refreshed
            End Select
            sendBuf = bytBuf
            ReDim Preserve sendBuf(BufferSize - 1)  'don't keep more bytes than what is passed

            ' Without a link nothing is sent; the caller's retry loop decides what happens next.
            If Not CarrierDetect Then
                CarrierDetect = ConnectLink(True)
                If Not CarrierDetect Then
                    Return False 'Couldn't establish communications
                End If
            End If

            If CancelCommunications Then 'Deal with cancel requests
                Disconnect()
                Return False
            End If

            'Throttle data rate for modem based connection
            oCommport.ReceivedBytesThreshold = 1

            If CarrierDetect Then
                packetStart = 0
                'Loop until all the bytes have been sent
                Do While True
                    If CancelCommunications Then 'Deal with cancel requests
                        Disconnect()
                        Return False
                    End If

                    Dim ValidDataReceived As Integer = 0
                    ' LastPacketRead counts bytes sent, and a NAK or CAN moves it back, so
                    ' reaching BufferSize means every packet was acknowledged.
                    If LastPacketRead >= BufferSize Or ComLost Then
                        Exit Do 'All Data bytes have been packetized or communication was lost, Exit the Do data loop
                    End If

                    If Not CarrierDetect Then
                        CarrierDetect = ConnectLink(True)
                        If Not CarrierDetect Then
                            Return False      'Couldn't establish communications
                        Else
                            CommLostError = False     'Clear comm lost error and retry
                        End If
                    End If

                    Dim nextByte As Byte = bytBuf(packetStart + 1)  'assign the command
                    Dim bytesInBuffer As Byte = bytBuf(packetStart + 5)  'How many bytes are in the buffer?
                    ' A packet is its data length, read at offset 5, plus 8 framing bytes; the
                    ' initialization packet holds 3 there, so 11 bytes go out. A length above 247
                    ' overflows this Byte and ends in the Catch.
                    Dim totalBytesInPacket As Byte = bytesInBuffer + 8
                    bytesToSend = New Byte(totalBytesInPacket - 1) {}
                    bytesToSend(0) = bytBuf(packetStart)
                    ' tmpread walks the source bytes and ends just past the packet, which
                    ' ReadThresholdOK copies into packetStart on ACK.
                    tmpread = packetStart + 1
                    ' In all LastPacketRead rises by the packet size: 1 here plus 1 for each
                    ' remaining byte.
                    LastPacketRead = LastPacketRead + 1

                    For j = 1 To totalBytesInPacket - 1
                        bytesToSend(j) = bytBuf(tmpread)
                        tmpread = tmpread + 1
                        LastPacketRead = LastPacketRead + 1
                    Next j

                    For charIndex = 0 To totalBytesInPacket - 1 'convert the packet to a string
                        sOutputLine = sOutputLine & Chr(bytesToSend(charIndex))
                    Next charIndex

                    If CancelCommunications Then 'Deal with cancel requests
                        Disconnect()
                        Return False
                    End If

                    RaiseEvent MessagePost(Me, "Sending Data (SendBuffer) : " & Now.ToString)
                    Try
                        DumpBuffer(totalBytesInPacket - 1, CType(bytesToSend.Clone, Byte()))
                    Catch ex As Exception
                    End Try

                    'Lights off here when communications are lost
                    RaiseEvent ACCLEDchange(False, True)

                    ' Stale unsent output is dropped so only this packet goes out.
                    oCommport.DiscardOutBuffer()

                    'calculate the progress
                    Dim SensorPercentProgress As Single = Math.Round((LastPacketRead / BufferSize) * 100, 1)
                    ' Progress is bytes sent over buffer size, to one decimal: after the first
                    ' 11-byte packet of a 33-byte buffer it shows 33.3.
                    RaiseEvent PostDetailedProgressInfo(Me, CStr(SensorPercentProgress))

                    '...it is not obvious from here that this function is blocking the thread it is called on until the hub responds.
                    '----------------------------------------------------------------------------------------------------------
                    delay_ms(150) 'delay needed here after declaring the data & before writing the bytes
                    '----------------------------------------------------------------------------------------------------------

                    'Send the array of bytes
                    oCommport.Write(bytesToSend, 0, bytesToSend.Length)
                    sOutputLine = ""
                    'Wait here until all bytes are written
                    Do
                        oDoEvents.GetInputState()
                    Loop Until oCommport.BytesToWrite = 0

                    ' Restarted for each packet, paired with the counter reset below.
                    SbTmr.Enabled = True

                    wasSent = False
                    ' Each packet gets a fresh wait starting from 0.
                    m_SendBufferTimer = 0

                    'Run in synchroncy with the timer event
                    returnValue = Nothing
                    Do
                        If CancelCommunications Then 'Deal with cancel requests
                            Disconnect()
                            Return False
                        End If

                        returnValue = Nothing
                        ' Reads only after DataReceived flagged new bytes; junk leaves wasSent
                        ' False and the wait continues.
                        If SerialPortBytesReceived Then
                            'Make sure the return value was OK
                            returnValue = ReadThresholdOK(hubAcked, retryCount, bytesInBuffer, packetStart, tmpread, LastPacketRead, BuffT, wasSent, ComLost)
                        End If

                        If wasSent Then Exit Do
                        ' Ten ticks without a deciding reply end the wait.
                        If m_SendBufferTimer / 1000 >= TIME_OUT Then Exit Do

                        oDoEvents.GetInputState()

                    Loop
                    SbTmr.Enabled = False

                    ' No ACK, NAK or CAN in time marks the link lost, which ends the packet loop
                    ' on its next pass.
                    If Not wasSent Then
                        ComLost = True
                        SbTmr.Enabled = False
                    End If

                    If (m_SendBufferTimer / 1000) >= TIME_OUT Then
                        RaiseEvent MessagePost(Me, "Timeout occurred in SendBuffer : Buf Type = " & BuftypeStr)
                    End If

                    oDoEvents.GetInputState()
                Loop

                'Send an EOT to the hub after the last packet of a program buffer
                If Not ComLost And BuffT = BuffType.Program Then

                    ' Only a program buffer is closed with EOT here; a sensor buffer already
                    ' exchanged EOT after each ACK inside ReadThresholdOK.
                    RaiseEvent MessagePost(Me, "Ready to send End Of Transmission (EOT)")
                    ImAwake = Send_and_HandleEOT()

                    If Not ImAwake Then
                        ' An unanswered EOT fails the whole program send even though every packet
                        ' was acknowledged.
                        ComLost = True
                    End If

                End If
            Else
                ComLost = True  'false to true
                RaiseEvent MessagePost(Me, "Hub never sent NAK during Hail")
            End If

            If ComLost Then
                RaiseEvent MessagePost(Me, "ComLost = True : in SendBuffer")
                Return False
            End If

            Return True

        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
            ' Any exception, including an oversized buffer or packet, makes the send fail.
            Return False
        Finally
            ' Unhooking and disposing in every case stops ticks from reaching m_SendBufferTimer
            ' after the call.
            RemoveHandler SbTmr.Elapsed, AddressOf Tmr_SendBufferTick
            SbTmr.Enabled = False
            SbTmr.Dispose()

            RaiseEvent ACCLEDchange(False, False)
        End Try

    End Function

#End Region

#Region " Private Hub Communcations Functions "

    ''' <summary>
    ''' Opens at a fixed 1200 baud, 8N1, no handshake, with DTR and RTS on, then hails with
    ''' HailLoopTest. The port name is set only while the port is closed. Open errors are mapped by
    ''' exception type to CommInUse and CommPortInvalid; any other failure gives CommTestError.
    ''' </summary>
    Private Function OpenCOMLoopTest() As ComPortResponse
        Try
            If Not oCommport.IsOpen Then
                ' SerialPort rejects a PortName change while the port is open, so the name is set
                ' only when it is closed.
                oCommport.PortName = "COM" & CStr(m_eCommPort)
            End If
            With oCommport
                .BaudRate = 1200
                .DataBits = 8
                .Parity = IO.Ports.Parity.None
                .StopBits = IO.Ports.StopBits.One
                .Handshake = IO.Ports.Handshake.None
                .ReceivedBytesThreshold = 1
                .DtrEnable = True
                .RtsEnable = True
                .Open()
            End With

            'NOTE: If DTR or RTS is disabled and then reenabled, then
            'currently a delay of over 2.5 seconds is necessary for the hub's
            'serial chip to be fully serviced (either reset or brought back out of sleep mode).
            delay_ms(250)

            oCommport.ReceivedBytesThreshold = 1
            If oCommport.IsOpen Then oCommport.DiscardInBuffer()

            ' The hail decides the result: an echoed ENQ gives LoopTestPassed and a NAK gives
            ' CommPassed.
            Return HailLoopTest()

        Catch ex As UnauthorizedAccessException
            Return ComPortResponse.CommInUse
        Catch ex As IO.IOException
            Return ComPortResponse.CommPortInvalid
        Catch ex As ArgumentException
            Return ComPortResponse.CommPortInvalid
        Catch ex As Exception
            Select Case Err.Number
                Case 8005
                    Return ComPortResponse.CommInUse
                Case 8002
                    Return ComPortResponse.CommPortInvalid
                Case Else
                    Return ComPortResponse.CommTestError
            End Select
        End Try
    End Function

    ''' <summary>
    ''' Opens serPort at bRate, with no handshake for a hardwired link and RTS handshake otherwise,
    ''' then raises DTR and waits 250 ms. An open port is reused unless blnDisconnect asks for it to
    ''' be closed first, and its name changes only while closed. Connect messages are posted only
    ''' when blnDisconnect is True. ComIsOpen ends True only on success.
    ''' </summary>
    Public Function OpenPort(ByVal serPort As IO.Ports.SerialPort, ByVal bRate As Integer, ByVal portNum As Integer, ByVal blnDisconnect As Boolean) As Boolean
        Dim strMsg As String
        Dim strSettings As String
        Try
            RaiseEvent MessagePost(Me, "---------")
            RaiseEvent MessagePost(Me, "Entering OpenPort")
            RaiseEvent MessagePost(Me, "---------")
            ComIsOpen = False
            With serPort
                ' Errors while closing or naming are ignored here; Open below then reports the
                ' problem through the typed Catch blocks.
                Try
                    If blnDisconnect AndAlso .IsOpen Then
                        .Close()
                    End If
                    If Not .IsOpen Then
                        .PortName = "COM" & CStr(portNum)
                    End If
                Catch ex As Exception
                End Try
                .BaudRate = bRate
                If ComType = IMSCore.IMMSEnums.CommType_e.Hardwire Then
                    .Handshake = IO.Ports.Handshake.None
                Else
                    .Handshake = IO.Ports.Handshake.RequestToSend
                End If
                If Not .IsOpen Then
                    .Open()
                End If
                .DtrEnable = True
                delay_ms(250)
                ' Success is judged on oCommport, the port each caller in this class passes as
                ' serPort.
                If oCommport.IsOpen Then
                    strSettings = "BaudRate = " & bRate
                    strSettings = strSettings & ", Handshake = " & .Handshake.ToString
                    strMsg = String.Format(GenericCommManager.I18n.GetString("CLSH_COM0OPE_1128"), portNum)
                    If blnDisconnect Then
                        RaiseEvent PostConnectMessage(Me, strMsg)
                        strMsg = String.Format(GenericCommManager.I18n.GetString("CLSH_SETTING_1129"), strSettings)
                        RaiseEvent PostConnectMessage(Me, strMsg)
                    End If
                Else
                    Return False
                End If
            End With
            Return True
        Catch ex As InvalidOperationException
            ' Each typed failure posts a localized message and returns the default False.
            RaiseEvent PostPortOpenError(Me, GenericCommManager.I18n.GetString("ACCC_THESPEC_4"))
        Catch ex As ArgumentOutOfRangeException
            ' ArgumentOutOfRangeException derives from ArgumentException, so it has to be caught
            ' first to get its own message.
            RaiseEvent PostPortOpenError(Me, GenericCommManager.I18n.GetString("ACCC_ONEORMO_5"))
        Catch ex As ArgumentException
            RaiseEvent PostPortOpenError(Me, GenericCommManager.I18n.GetString("ACCC_THEPORT_6"))
        Catch ex As IO.IOException
            RaiseEvent PostPortOpenError(Me, GenericCommManager.I18n.GetString("ACCC_THEPORT_7"))
        Catch ex As UnauthorizedAccessException
            RaiseEvent PostPortOpenError(Me, GenericCommManager.I18n.GetString("ACCC_ACCESSI_8"))
            RaiseEvent PostPortOpenError(Me, GenericCommManager.I18n.GetString("ACCC_ANOTHER_9"))
        Catch ex As Exception
            RaiseEvent MessagePost(Me, "Error in OpenPort : " & ex.Message)
            m_eventArgs.HandleException(ex, True)
            Return False
        Finally
            ' OpenPort here reads the function's own return value, which is True only on the
            ' Return True path.
            If OpenPort Then
                ComIsOpen = True
            End If
        End Try
    End Function

    ''' <summary>
    ''' TryToOpen applies these before opening. A hardwired link is forced to 1200 baud with no
    ''' handshake whatever baud is passed; other links take baud with RTS handshake. Timeouts of -1
    ''' make reads and writes wait without limit.
    ''' </summary>
    Private Sub SetPortSettings(ByVal baud As Integer)
        Try
            With oCommport
                .DataBits = 8
                .Parity = IO.Ports.Parity.None
                .StopBits = IO.Ports.StopBits.One
                If ComType = IMSCore.IMMSEnums.CommType_e.Hardwire Then
                    .BaudRate = 1200
                    .Handshake = IO.Ports.Handshake.None
                    .DtrEnable = True
                    .RtsEnable = True
                Else
                    .BaudRate = baud
                    .Handshake = IO.Ports.Handshake.RequestToSend
                    .DtrEnable = True
                    .RtsEnable = True
                End If
                .DiscardNull = False
                .ReceivedBytesThreshold = 1
                .ReadTimeout = -1
                .WriteTimeout = -1
                .WriteBufferSize = 1024
                .ReadBufferSize = 100
            End With
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Formats the baud rate with a fixed N,8,1 suffix; parity, data and stop bits are not read
    ''' from the port. Returns an empty string if the port cannot be read.
    ''' </summary>
    Private Function GetPortSettings() As String
        Dim rtn As String
        Try
            rtn = CStr(oCommport.BaudRate) & ",N,8,1"
        Catch ex As Exception
            rtn = ""
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Builds AT&amp;D2 or AT&amp;D3 plus the dial subcommand: AT&amp;D2 only when the configured
    ''' DTR setting is exactly &amp;D2, with DT used when the subcommand is empty. For example an
    ''' empty subcommand and any other DTR setting give AT&amp;D3DT, to which ConnectLink appends
    ''' the trimmed phone number and CR.
    ''' </summary>
    Private Function GetDialPrefix() As Object
        Try
            Dim strDTR As String = GenericCommManager.mdlDeclarations.GET_MODEM_DTR()
            Dim strDial As String = GenericCommManager.mdlDeclarations.GET_MODEM_DialSubCommand()
            If Len(strDial) = 0 Then
                strDial = "DT"
            End If
            If strDTR = "&D2" Then
                Return "AT&D2" & strDial
            End If
            Return "AT&D3" & strDial
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Opens the link and hails the hub, returning True only when HailHub gets a NAK. A modem link
    ''' needs ModemOK, gets its baud normalised, is opened and, when blnVerbose is True, dialled
    ''' with retries; a hardwired link is opened at 1200 baud and flushed. Finally sets
    ''' CarrierDetect and HubStatus from the result, so callers that assign the return value to
    ''' CarrierDetect store the same value.
    ''' </summary>
    Friend Function ConnectLink(ByVal blnVerbose As Boolean) As Boolean
        Dim connected As Boolean
        Dim busyRetries As Integer
        Dim startTime As Date
        Dim blnHailed As Boolean
        Dim modemResult As ModemResponses
        Dim elapsedSec As Integer
        Dim maxBusyRetries As Integer = 2
        Try
            Dim strDial As String
            Dim strPhone As String
            Dim delaySecs As Integer
            Dim oDoEvents As GenericCommManager.mdlShared.clsDoEvents
            Dim v As Integer

            If m_commType = IMSCore.IMMSEnums.CommType_e.Modem Then
                If Not ModemOK() Then
                    Return False
                End If
                strPhone = Trim(PhoneNum)
                strDial = GetDialPrefix() + strPhone + vbCr
                If blnVerbose Then
                    RaiseEvent MessagePost(Me, "Connecting to modem [" & strDial & "]" & vbCr)
                End If
                ' Baud 0 or any rate outside the list uses 9600; for example 14400 becomes 9600.
                m_connectBaud = BaudRate
                If m_connectBaud = 0 Then
                    m_connectBaud = 9600
                ElseIf Not (m_connectBaud = 1200 Or m_connectBaud = 2400 Or m_connectBaud = 4800 Or m_connectBaud = 9600 Or m_connectBaud = 19200 Or m_connectBaud = 38400 Or m_connectBaud = 57600 Or m_connectBaud = 115200) Then
                    m_connectBaud = 9600
                End If
                If blnVerbose Then
                    RaiseEvent MessagePost(Me, "CommPort Settings: [" & GetPortSettings() & "]" & vbCr)
                End If
                If OpenPort(oCommport, m_connectBaud, m_eCommPort, blnVerbose) Then
                    ' Without blnVerbose no number is dialled; the line is taken as already
                    ' connected and the hail below decides.
                    If blnVerbose Then
                        delay_ms(2000)
                        startTime = Now
                        RaiseEvent MessagePost(Me, "Time Before Modem Connection Attempt: " & CStr(Now))
                        Do
                            ' Each attempt waits up to 45 s for the modem's reply to the dial
                            ' string.
                            modemResult = ModemDial(strDial, 45)
                            RaiseEvent MessagePost(Me, "Time After Modem Connection Attempt: " & CStr(Now))
                            elapsedSec = DateDiff("s", startTime, Now)
                            RaiseEvent MessagePost(Me, "Elapsed Time = (" & elapsedSec & " sec) ")
                            If modemResult = ModemResponses.Connect_e Then Exit Do
                            ' Every failed attempt hangs up and closes the port before the retry
                            ' or exit; ModemDial reopens it on the next attempt.
                            If oCommport.IsOpen OrElse CarrierDetect Then
                                Disconnect()
                            End If
                            connected = False
                            If CancelCommunications Then
                                connected = False
                            End If
                            Select Case modemResult
                                Case ModemResponses.Error_e
                                    RaiseEvent MessagePost(Me, "Modem command error")
                                    RaiseEvent PostConnectMessage(Me, "Modem command error")
                                    Exit Do
                                Case ModemResponses.NoDialtone_e
                                    RaiseEvent MessagePost(Me, "No dialtone")
                                    RaiseEvent PostConnectMessage(Me, "No dialtone")
                                    Exit Do
                                ' Busy, no carrier and timeout share one counter, and dialling
                                ' stops once it passes 2, so the third such result ends it. A busy
                                ' line waits 45 s before redialling, the others 2 s, with cancel
                                ' checked each second.
                                Case ModemResponses.busy_e, ModemResponses.NoCarrier_e, ModemResponses.Timeout_e
                                    busyRetries = busyRetries + 1
                                    delaySecs = 2
                                    If modemResult = ModemResponses.busy_e Then
                                        RaiseEvent MessagePost(Me, "Busy signal detected on phone line")
                                        RaiseEvent PostConnectMessage(Me, "Busy signal detected on phone line")
                                        maxBusyRetries = 2
                                        delaySecs = 45
                                    ElseIf modemResult = ModemResponses.NoCarrier_e Then
                                        RaiseEvent MessagePost(Me, "No Carrier detected")
                                        RaiseEvent PostConnectMessage(Me, "No Carrier detected")
                                        maxBusyRetries = 2
                                        delaySecs = 2
                                    ElseIf modemResult = ModemResponses.Timeout_e Then
                                        RaiseEvent MessagePost(Me, "Modem timed out")
                                        RaiseEvent PostConnectMessage(Me, "Modem timed out")
                                        delaySecs = 2
                                    End If
                                    If busyRetries > maxBusyRetries Then Exit Do
                                    RaiseEvent PostConnectMessage(Me, GenericCommManager.I18n.GetString("CLSH_DELAYIN_1130"))
                                    oDoEvents = New GenericCommManager.mdlShared.clsDoEvents
                                    Try
                                        For v = 1 To delaySecs
                                            delay_ms(1000)
                                            If CancelCommunications Then
                                                Return False
                                            End If
                                        Next
                                    Catch ex As Exception
                                    End Try
                                Case Else
                                    RaiseEvent MessagePost(Me, "Problem connecting to modem - " & modemResult.ToString)
                                    RaiseEvent PostConnectMessage(Me, "Problem connecting to modem - " & modemResult.ToString)
                                    Exit Do
                            End Select
                        Loop
                    Else
                        connected = True
                        modemResult = ModemResponses.Connect_e
                    End If
                Else
                    Return False
                End If
            Else
                ' Hardwire: open at 1200, flush both buffers and wait 1.5 s before hailing.
                If OpenPort(oCommport, 1200, m_eCommPort, blnVerbose) Then
                    If oCommport.IsOpen Then
                        oCommport.DiscardInBuffer()
                        oCommport.DiscardOutBuffer()
                    End If
                    RaiseEvent MessagePost(Me, "CommPort Settings: [" & GetPortSettings() & "]")
                    RaiseEvent MessagePost(Me, "Time = " & CStr(Now))
                    delay_ms(1500)
                    oCommport.ReceivedBytesThreshold = 1
                Else
                    Return False
                End If
            End If

            ' Whatever the dial loop ended with, the link counts as up only if the hub answers the
            ' hail.
            blnHailed = HailHub()
            connected = blnHailed

        Catch ex As Exception
            connected = False
            m_eventArgs.HandleException(ex, True)
        Finally
            ' ConnectLink is the function's return value; setting it in Finally also covers the
            ' exception path, where connected is False.
            ConnectLink = connected
            If connected Then
                HubStatus = EnumHubStatus.eHubLinked
                CarrierDetect = True
            Else
                HubStatus = EnumHubStatus.eHubDisconnected
                CarrierDetect = False
            End If
        End Try
    End Function

    ''' <summary>
    ''' Sends ENQ up to five times, waiting about two primary-timer ticks for any byte after each.
    ''' An echoed ENQ returns LoopTestPassed and a NAK returns CommPassed; other bytes lead to the
    ''' next ENQ. After five tries it returns LoopTestTimeOut. It polls BytesToRead directly rather
    ''' than the arrival flag.
    ''' </summary>
    Private Function HailLoopTest() As ComPortResponse
        Dim blnDone As Boolean
        Dim inBuf() As Byte
        Dim outBuf(1) As Byte
        Try
            Dim maxTicks As Integer
            Dim maxTries As Integer
            Dim ticks As Integer
            Dim tries As Integer
            Dim oDoEvents As GenericCommManager.mdlShared.clsDoEvents
            Dim bytesAvailable As Integer
            Dim bytesRead As Integer

            maxTicks = 2
            maxTries = 5
            PrimaryTimer.Interval = 1000
            blnDone = False
            If oCommport.IsOpen Then
                oCommport.DiscardInBuffer()
            End If
            SerialPortBytesReceived = False
            tries = 0
            PrimaryTimer.Enabled = True
            oDoEvents = New GenericCommManager.mdlShared.clsDoEvents
            Do Until blnDone Or tries = maxTries
                outBuf(0) = CRC_ENQ
                SendByte(outBuf(0))
                tries = tries + 1
                ticks = 0
                Do
                    oDoEvents.GetInputState()
                    If m_hailTick Then
                        ticks = ticks + 1
                        m_hailTick = False
                    End If
                Loop Until oCommport.BytesToRead > 0 Or ticks = maxTicks
                If oCommport.BytesToRead > 0 Then
                    bytesAvailable = oCommport.BytesToRead
                    ' One spare element is allocated and trimmed to the bytes actually read.
                    ReDim inBuf(bytesAvailable)
                    bytesRead = oCommport.Read(inBuf, 0, bytesAvailable)
                    If bytesRead > 0 Then
                        ReDim Preserve inBuf(bytesRead - 1)
                    End If
                    RaiseEvent ACCLEDchange(True, False)
                    DumpInput("HailLoopTest", inBuf)
                    SerialPortBytesReceived = False
                    If inBuf(0) = CRC_ENQ Then
                        blnDone = True
                        Return ComPortResponse.LoopTestPassed
                    End If
                    If inBuf(0) = CRC_NAK Then
                        blnDone = True
                        Return ComPortResponse.CommPassed
                    End If
                End If
            Loop
            If tries >= maxTries Then
                Return ComPortResponse.LoopTestTimeOut
            End If
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
            PrimaryTimer.Enabled = False
        End Try
    End Function

    ''' <summary>
    ''' Sends ENQ and waits about two primary-timer ticks for a reply, repeating until a chunk
    ''' starting with NAK arrives or CrcTries ENQs, three, have gone out. Returns True on NAK and
    ''' False otherwise; a cancel disconnects and returns False. Each attempt takes about 2 s, so a
    ''' silent hub costs about 6 s.
    ''' </summary>
    Friend Function HailHub() As Boolean
        Dim blnNakReceived As Boolean
        Dim inBuf() As Byte
        Dim outBuf(1) As Byte
        Dim oDoEvents As New GenericCommManager.mdlShared.clsDoEvents
        Try
            Dim maxTries As Integer
            Dim maxTicks As Integer
            Dim ticks As Integer
            Dim tries As Integer
            Dim bytesAvailable As Integer
            Dim bytesRead As Integer

            maxTicks = 2
            maxTries = 3
            PrimaryTimer.Interval = 1000
            blnNakReceived = False
            If oCommport.IsOpen Then
                oCommport.DiscardInBuffer()
            End If
            SerialPortBytesReceived = False
            tries = 0
            PrimaryTimer.Enabled = True
            ' The loop stops after CrcTries sends while the failure test below compares with
            ' maxTries; both are 3.
            Do Until blnNakReceived Or tries = CrcTries
                outBuf(0) = CRC_ENQ
                SendByte(outBuf(0))
                tries = tries + 1
                ticks = 0
                If CancelCommunications Then
                    Disconnect()
                    Return False
                End If
                Do
                    oDoEvents.GetInputState()
                    If CancelCommunications Then
                        Disconnect()
                        Return False
                    End If
                    If m_hailTick Then
                        ticks = ticks + 1
                        m_hailTick = False
                    End If
                Loop Until SerialPortBytesReceived Or ticks = maxTicks
                ' The flag is set by DataReceived after its 60 ms settle delay, so more of the
                ' reply is usually waiting by now.
                If SerialPortBytesReceived Then
                    bytesAvailable = oCommport.BytesToRead
                    ' If the flag is set but BytesToRead is 0, the single element stays 0, which
                    ' is not NAK, and another ENQ follows.
                    ReDim inBuf(bytesAvailable)
                    bytesRead = oCommport.Read(inBuf, 0, bytesAvailable)
                    If bytesRead > 0 Then
                        ReDim Preserve inBuf(bytesRead - 1)
                    End If
                    RaiseEvent ACCLEDchange(True, False)
                    DumpInput("HailHub", inBuf)
                    SerialPortBytesReceived = False
                    If inBuf(0) = CRC_NAK Then
                        blnNakReceived = True
                    End If
                End If
            Loop
            PrimaryTimer.Enabled = False
            If tries >= maxTries And Not blnNakReceived Then
                Return False
            End If
            Return True
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
            PrimaryTimer.Enabled = False
        End Try
    End Function

    ''' <summary>
    ''' Sends the 11-byte alarm-return command and expects ACK. hailType 1 puts the stored identity
    ''' bytes in the ID field, 2 puts 255, 255, and any other value leaves 0, 0. The command is
    ''' resent after each NAK, CAN or junk reply. It returns True on ACK, and False after 10 silent
    ''' ticks, more than five NAKs, more than ten junk replies, a cancel or a failed reconnect.
    ''' </summary>
    Private Function HailOK(ByVal hailType As Integer) As Boolean
        Dim blnAck As Boolean
        Dim blnNoResponse As Boolean
        Dim crcHi As Byte
        Dim crcLo As Byte
        Dim idHi As Byte
        Dim idLo As Byte
        Dim junkCount As Integer
        Dim cmdBuf(11) As Byte
        Dim inBuf() As Byte
        Dim oDoEvents As New GenericCommManager.mdlShared.clsDoEvents
        Dim cmdLength As Integer
        Dim nakCount As Integer
        Dim ticks As Integer
        Dim AlarmTmr As New System.Timers.Timer(1000)
        AlarmTmr.SynchronizingObject = SynchronizingObject
        AddHandler AlarmTmr.Elapsed, AddressOf Tmr_AlarmCmdTick
        Try
            Select Case hailType
                Case 1
                    idHi = rfidHighByte
                    idLo = rfidLowByte
                Case 2
                    idHi = 255
                    idLo = 255
            End Select
            ' Frame: start 1, sequence 1, 254, two ID bytes, data length 3, data 254, 1, 16, then
            ' the CRC over bytes 0 to 8. Data length 3 plus 8 framing bytes gives the 11 bytes
            ' written, the same layout SendBuff uses; cmdBuf has one spare byte.
            cmdBuf(0) = 1
            cmdBuf(1) = 1
            cmdBuf(2) = 254
            cmdBuf(3) = idHi
            cmdBuf(4) = idLo
            cmdBuf(5) = 3
            cmdBuf(6) = 254
            cmdBuf(7) = 1
            cmdBuf(8) = 16
            cmdLength = 9
            CalculateCRC(cmdBuf, 0, 8, crcHi, crcLo)
            cmdBuf(9) = crcHi
            cmdBuf(10) = crcLo
            nakCount = 0
            AlarmTmr.Interval = 1000
            AlarmTmr.Enabled = True
            ticks = 0
            ' Connect and flush errors are ignored here; the send loop below checks the link
            ' again.
            Try
                If Not CarrierDetect Then
                    CarrierDetect = ConnectLink(True)
                    If Not CarrierDetect Then
                        Return False
                    End If
                    CommLostError = False
                End If
                If oCommport.IsOpen Then
                    oCommport.DiscardOutBuffer()
                    oCommport.DiscardInBuffer()
                End If
            Catch ex As Exception
            End Try
            DumpBuffer(10, cmdBuf)
            Do Until blnAck Or blnNoResponse Or nakCount > 5 Or junkCount > 10
                blnAck = False
                blnNoResponse = False
                ticks = 0
                If CancelCommunications Then
                    Return False
                End If
                If Not CarrierDetect Then
                    CarrierDetect = ConnectLink(True)
                    If Not CarrierDetect Then
                        Return False
                    End If
                End If
                AlarmTmr.Interval = 1000
                AlarmTmr.Enabled = True
                oCommport.Write(cmdBuf, 0, 11)
                ' Waits up to ten one-second ticks for DataReceived to flag a reply.
                Do Until SerialPortBytesReceived Or ticks >= 10
                    oDoEvents.GetInputState()
                    If m_alarmCmdTick Then
                        ticks = ticks + 1
                        m_alarmCmdTick = False
                    End If
                Loop
                If SerialPortBytesReceived Then
                    ReDim inBuf(255)
                    ' The ReDim array is replaced by BuffByteAvailable's result, which is Nothing
                    ' when the flag was set but no bytes remain; that case simply resends the
                    ' command.
                    inBuf = BuffByteAvailable()
                    RaiseEvent ACCLEDchange(True, False)
                    DumpInput("AlarmReturnCommand", inBuf)
                    If inBuf IsNot Nothing AndAlso inBuf.Length > 0 Then
                        Select Case inBuf(0)
                            Case CRC_ACK
                                blnAck = True
                            Case CRC_NAK
                                Try
                                    RaiseEvent MessagePost(Me, "AlarmReturnCommand: NAK received from remote SI")
                                Catch ex As Exception
                                End Try
                                nakCount = nakCount + 1
                            ' CAN is only logged and counts toward no limit, so a hub answering
                            ' only CAN is resent to until it falls silent or a cancel arrives.
                            Case CRC_CAN
                                Try
                                    RaiseEvent MessagePost(Me, "AlarmReturnCommand: CAN received from remote SI")
                                Catch ex As Exception
                                End Try
                            Case Else
                                Try
                                    junkCount = junkCount + 1
                                    RaiseEvent MessagePost(Me, "AlarmReturnCommand - Junk data received:  HEX(" & Hex(inBuf(0)) & ") ")
                                Catch ex As Exception
                                End Try
                        End Select
                    End If
                Else
                    ' Silence ends the loop with blnNoResponse, so False is returned.
                    blnNoResponse = True
                    AlarmTmr.Enabled = False
                    RaiseEvent ACCLEDchange(False, False)
                End If
            Loop
            AlarmTmr.Enabled = False
            If blnAck Then
                Return True
            End If
            Return False
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
            RemoveHandler AlarmTmr.Elapsed, AddressOf Tmr_AlarmCmdTick
            AlarmTmr.Enabled = False
            AlarmTmr.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Receives alarm packets after the EOT handshake, starting with a NAK. Bytes are assembled in
    ''' packetBuf: byte 0 must be SOH or EOT, byte 1 is the sequence number, byte 3 the data length.
    ''' A complete packet is CRC-checked, its data appended to Buf and ACKed; a bad start, bad CRC
    ''' or stalled packet gets NAK, and a sequence or length error clears Buf and gets CAN. EOT ends
    ''' the session with a final ACK and True; ten idle ticks outside a packet end it with False and
    ''' Buf cleared.
    ''' </summary>
    Private Function ReceiveAlarms() As Boolean
        Dim crcHi As Byte
        Dim crcLo As Byte
        Dim inBuf() As Byte
        Dim packetStart As Integer
        Dim bytesRead As Integer
        Dim blnCrcGood As Boolean
        Dim blnSeqError As Boolean
        Dim blnEOT As Boolean
        Dim blnNakSent As Boolean
        Dim blnPacketDone As Boolean
        Dim blnTimeoutNak As Boolean
        Dim blnTimedOut As Boolean
        Dim packetBuf(40) As Byte
        Dim blnDataIn As Boolean
        Dim oDoEvents As New GenericCommManager.mdlShared.clsDoEvents
        Dim t As Integer
        Dim packetIndex As Integer
        Dim packetEnd As Integer
        Dim packetLength As Integer
        Dim lastSeq As Integer
        Dim seqNum As Integer
        Dim dataLength As Integer
        Dim tickCount As Integer
        Dim AlarmTmr As New System.Timers.Timer(1000)
        AlarmTmr.SynchronizingObject = SynchronizingObject
        AddHandler AlarmTmr.Elapsed, AddressOf Tmr_AlarmTick
        Try
            ' Three flushes over about 750 ms before the opening NAK keep stale bytes from being
            ' taken as a packet.
            Delay(3, 250)
            oCommport.ReceivedBytesThreshold = 1
            AlarmTmr.Interval = 1000
            packetBuf(0) = 0
            SendByte(CRC_NAK)
            tickCount = 0
            packetIndex = 0
            seqNum = 0
            lastSeq = 0
            packetLength = 0
            dataLength = 0
            blnTimedOut = False
            blnPacketDone = False
            blnTimeoutNak = False
            blnCrcGood = False
            blnEOT = False
            blnDataIn = False
            RaiseEvent MessagePost(Me, "Enter receive alarms:")
            AlarmTmr.Enabled = True
            ' Each pass reads a flagged chunk, counts timer ticks, pauses, parses the chunk and
            ' then checks the idle limit.
            Do Until blnEOT Or blnTimedOut
                blnNakSent = False
                blnSeqError = False
                blnPacketDone = False
                If CancelCommunications Then
                    Disconnect()
                    Return False
                End If
                If SerialPortBytesReceived Then
                    RaiseEvent ACCLEDchange(True, False)
                    inBuf = BuffByteAvailable()
                    If inBuf IsNot Nothing AndAlso inBuf.Length > 0 Then
                        bytesRead = inBuf.Length
                        blnDataIn = True
                    End If
                    DumpInput("ReceiveAlarms", inBuf)
                End If
                If m_alarmTick Then
                    tickCount = tickCount + 1
                    m_alarmTick = False
                    AlarmTmr.Enabled = True
                End If
                ' The 100 ms pause per pass lets more of a packet arrive before it is parsed.
                delay_ms(100)
                If blnDataIn Then
                    blnDataIn = False
                    For t = 0 To bytesRead - 1
                        packetBuf(packetIndex) = inBuf(t)
                        If packetIndex = 0 Then
                            packetStart = packetIndex
                            If Not (packetBuf(packetIndex) = CRC_EOT) And Not (packetBuf(packetIndex) = CRC_SOH) Then
                                blnNakSent = True
                                Delay(3, 250)
                                packetIndex = 0
                                packetLength = 0
                                RaiseEvent MessagePost(Me, "Start byte in not SOH or EOT - Send NAK")
                                SendByte(CRC_NAK)
                            ElseIf packetBuf(packetIndex) = CRC_EOT Then
                                blnEOT = True
                            End If
                        ElseIf packetIndex = 1 Then
                            seqNum = packetBuf(packetIndex)
                            ' Sequence numbers must rise by one from 1; any other value, a repeat
                            ' included, restarts the whole collection.
                            If seqNum <> lastSeq + 1 Then
                                blnSeqError = True
                                Delay(3, 250)
                                packetIndex = 0
                                packetLength = 0
                                ClearAlarmBuffer()
                                lastSeq = 0
                                RaiseEvent MessagePost(Me, "Packet sequence error - Send CAN")
                                SendByte(CRC_CAN)
                            End If
                        ElseIf packetIndex = 3 Then
                            dataLength = packetBuf(packetIndex)
                            ' Packet length is data length plus 6: four header bytes and two CRC
                            ' bytes. The largest accepted length, 33, makes 39 bytes and fits
                            ' packetBuf's 41 slots. For example data length 8 gives 14 bytes, and
                            ' the CRC check runs at packetIndex 13.
                            packetLength = dataLength + 6
                            If dataLength > 33 Then
                                blnSeqError = True
                                Delay(3, 250)
                                packetIndex = 0
                                packetLength = 0
                                ClearAlarmBuffer()
                                lastSeq = 0
                                RaiseEvent MessagePost(Me, "Packet length byte > 33 - Send CAN")
                                SendByte(CRC_CAN)
                            End If
                        End If
                        ' The CRC runs over the whole packet including its trailing CRC pair, and
                        ' the packet is accepted only when the result is 0, 0.
                        If packetIndex >= packetLength - 1 And packetLength > 5 Then
                            packetEnd = packetIndex
                            CalculateCRC(packetBuf, packetStart, packetEnd, crcHi, crcLo)
                            If crcHi = 0 And crcLo = 0 Then
                                ' StoreAlarmPacket keeps bytes 4 to packetLength - 3, exactly the
                                ' dataLength data bytes.
                                StoreAlarmPacket(packetBuf, packetLength)
                                blnPacketDone = True
                                lastSeq = seqNum
                                packetLength = 0
                                packetIndex = 0
                                blnCrcGood = True
                                tickCount = 0
                                RaiseEvent MessagePost(Me, "CRC good - Send ACK")
                                SendByte(CRC_ACK)
                            Else
                                blnNakSent = True
                                Delay(3, 250)
                                packetIndex = 0
                                packetLength = 0
                                RaiseEvent MessagePost(Me, "CRC Bad - Send NAK")
                                SendByte(CRC_NAK)
                            End If
                        End If
                        ' After a NAK or CAN the rest of this chunk is dropped. After a good
                        ' packet packetIndex stays 0, so the next byte starts a new packet in
                        ' packetBuf(0).
                        If blnNakSent Or blnSeqError Then
                            Exit For
                        ElseIf blnPacketDone Then
                            blnPacketDone = False
                        Else
                            packetIndex = packetIndex + 1
                        End If
                    Next
                End If
                ' Ten ticks without a good packet: a packet cut off past its header is NAKed and
                ' waiting resumes; otherwise the session ends.
                If tickCount >= 10 Then
                    If packetIndex <= packetLength - 1 And packetIndex > 4 Then
                        Delay(3, 250)
                        blnTimedOut = False
                        tickCount = 0
                        blnTimeoutNak = True
                        blnNakSent = True
                        packetIndex = 0
                        packetLength = 0
                        RaiseEvent MessagePost(Me, "Timeout - Send NAK")
                        SendByte(CRC_NAK)
                    Else
                        blnTimedOut = True
                    End If
                End If
                oDoEvents.GetInputState()
            Loop
            ' Success needs the last packet start to have been EOT; the final ACK tells the hub
            ' the session is complete.
            If packetBuf(0) = CRC_EOT And Not blnTimedOut Then
                RaiseEvent MessagePost(Me, "Its good - Send ACK")
                SendByte(CRC_ACK)
                AlarmTmr.Enabled = False
                Return True
            End If
            ClearAlarmBuffer()
            blnTimedOut = True
            tickCount = 0
            AlarmTmr.Enabled = False
            Return False
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
            RemoveHandler AlarmTmr.Elapsed, AddressOf Tmr_AlarmTick
            AlarmTmr.Dispose()
            RaiseEvent ACCLEDchange(False, False)
        End Try
    End Function

    ''' <summary>
    ''' Sends EOT and waits for ACK, resending after NAK or any other reply; the link is reconnected
    ''' first if it is down. At most six EOTs go out, and one 10 s budget on m_EotTimer covers all
    ''' of them, not each. Returns True only on ACK; Finally stops and disposes the per-call timer.
    ''' </summary>
    Private Function Send_and_HandleEOT() As Boolean
        Dim tries As Integer
        Dim blnAck As Boolean = False
        Dim blnTimedOut As Boolean = False
        m_EotTimer = 0
        Dim inBuf() As Byte
        Dim oDoEvents As New GenericCommManager.mdlShared.clsDoEvents
        Dim EotTmr As New System.Timers.Timer(1000)
        EotTmr.SynchronizingObject = SynchronizingObject
        AddHandler EotTmr.Elapsed, AddressOf Tmr_EotTick
        EotTmr.Start()
        Try
            Dim bytesAvailable As Integer
            Dim bytesRead As Integer
            Do Until blnAck Or blnTimedOut
                If Not CarrierDetect Then
                    CarrierDetect = ConnectLink(True)
                    If Not CarrierDetect Then
                        Return False
                    End If
                End If
                If tries > 5 Then Exit Do
                tries = tries + 1
                SendByte(CRC_EOT)
                ' Ends on the arrival flag or when the shared budget is spent; once spent, the
                ' next pass times out without waiting.
                Do Until SerialPortBytesReceived Or m_EotTimer / 1000 >= TIME_OUT
                    oDoEvents.GetInputState()
                Loop
                If SerialPortBytesReceived Then
                    bytesAvailable = oCommport.BytesToRead
                    ReDim inBuf(bytesAvailable)
                    bytesRead = oCommport.Read(inBuf, 0, bytesAvailable)
                    If bytesRead > 0 Then
                        ReDim Preserve inBuf(bytesRead - 1)
                    End If
                    RaiseEvent ACCLEDchange(True, False)
                    DumpInput("Send_and_HandleEOT", inBuf)
                    SerialPortBytesReceived = False
                    Select Case inBuf(0)
                        Case CRC_ACK
                            blnAck = True
                            Exit Do
                        Case CRC_NAK
                            'NAK received, the EOT is sent again
                    End Select
                Else
                    If m_EotTimer / 1000 >= TIME_OUT Then
                        blnTimedOut = True
                        Exit Do
                    End If
                    delay_ms(150)
                End If
            Loop
            If blnAck Then
                RaiseEvent MessagePost(Me, "Send_and_HandleEOT command succeeded")
                Return True
            End If
            RaiseEvent MessagePost(Me, "Send_and_HandleEOT command failed")
            Return False
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
            EotTmr.Enabled = False
            m_EotTimer = 0
            RemoveHandler EotTmr.Elapsed, AddressOf Tmr_EotTick
            EotTmr.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Holds DTR high for 250 ms, drops it for 250 ms, then restores the state it found; 0.5 s in
    ''' all.
    ''' </summary>
    Private Sub ToggleDTR()
        Dim blnDtr As Boolean
        Try
            With oCommport
                blnDtr = .DtrEnable
                .DtrEnable = True
                delay_ms(250)
                .DtrEnable = False
                delay_ms(250)
                .DtrEnable = blnDtr
            End With
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Pulses DTR, then, only if carrier is still present, sends +++ with 1.25 s of silence on each
    ''' side and ATH to hang up, waiting 0.5 s after.
    ''' </summary>
    Private Sub OnHook()
        Try
            ToggleDTR()
            If oCommport.CDHolding Then
                delay_ms(1250)
                oCommport.Write("+++")
                delay_ms(1250)
                oCommport.Write("ATH" & vbCr)
                delay_ms(500)
            End If
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " CRC and Byte Conversions "

    ''' <summary>
    ''' Table-driven 16-bit CRC over data(startIndex) to data(endIndex) inclusive, starting from 0.
    ''' For each byte the table index is the CRC's high byte Xor the data byte, and the new CRC is
    ''' the CRC shifted left 8 bits Xor that table entry. Senders append crcHi then crcLo; receivers
    ''' run the CRC over the packet including that pair and look for 0, 0.
    ''' </summary>
    Private Sub CalculateCRC(ByVal data() As Byte, ByVal startIndex As Integer, ByVal endIndex As Integer, ByRef crcHi As Byte, ByRef crcLo As Byte)
        Dim crc As Integer
        Dim i As Integer
        Dim temp As Integer
        Dim tableIndex As Integer
        Try
            crc = 0
            For i = startIndex To endIndex
                temp = GetHighByte(crc)
                tableIndex = temp Xor data(i)
                temp = ShiftLeftByte(crc)
                crc = temp Xor CrcTable(tableIndex)
            Next
            crcHi = HiByte(crc)
            crcLo = LoByte(crc)
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Bits 8 to 15 of value. Int floors, so the negative values ShiftLeftByte can produce still
    ''' give the right bits: -256 gives Int(-1) And 255 = 255, the high byte of 65280.
    ''' </summary>
    Private Function GetHighByte(ByVal value As Object) As Integer
        Dim mask As Integer
        Try
            mask = 255
            value = Int(value / 256)
            value = value And mask
            GetHighByte = CInt(value)
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Shifts left by 8 and keeps 16 bits, returning results above 32767 as the negative Integer
    ''' with the same low 16 bits. For example 255 gives 65280, returned as -256, while 4660 (hex
    ''' 1234) gives 13312 (hex 3400). 32768 itself is returned unchanged.
    ''' </summary>
    Private Function ShiftLeftByte(ByVal value As Object) As Integer
        Dim mask As Long
        Dim result As Long
        Try
            result = CLng(value)
            result = result * (2 ^ 8)
            mask = 65535
            result = result And mask
            If result > 32767 Then
                If result = 32768 Then
                    result = 32768
                Else
                    result = ConvertToSigned(result)
                End If
            End If
            ShiftLeftByte = CInt(result)
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Same extraction as GetHighByte but as a Byte; for 65331 it gives 255.
    ''' </summary>
    Private Function HiByte(ByVal value As Object) As Byte
        value = Int(value / 256)
        value = value And 255
        Dim rtn As Byte = CByte(value)
        Return rtn
    End Function

    ''' <summary>
    ''' Low 8 bits as a Byte; 65331 gives 51 and -256 gives 0.
    ''' </summary>
    Private Function LoByte(ByVal value As Object) As Byte
        value = value And 255
        Dim rtn As Byte = CByte(value)
        Return rtn
    End Function

    ''' <summary>
    ''' Maps 32769 to 65535 onto -32767 to -1 by taking the low 15 bits minus 32768: 65280 gives
    ''' 32512 - 32768 = -256. ShiftLeftByte handles 32768 before calling.
    ''' </summary>
    Private Function ConvertToSigned(ByVal value As Object) As Integer
        Try
            If value = 32768 Then
                Return 0
            End If
            Dim mask As Integer = 32767
            Dim lowBits As Integer = CInt(value And mask)
            Dim result As Long = lowBits - 32768
            ConvertToSigned = CInt(result)
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Combines two bytes high first: 1 and 44 give 300.
    ''' </summary>
    Private Function ConvertBytesToInt(ByVal hiByteValue As Byte, ByVal loByteValue As Byte) As Long
        Dim result As Long
        Try
            result = hiByteValue
            result = result * (2 ^ 8)
            result = result + loByteValue
            result = result And 65535
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
        Return result
    End Function

    Private Sub ConvertInt(ByVal value As Integer, ByRef hiByteValue As Byte, ByRef loByteValue As Byte)
        Try
            hiByteValue = HiByte(value)
            loByteValue = LoByte(value)
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a packet's data bytes, dropping the four header bytes and two CRC bytes. Once
    ''' AlarmBufIndex passes 3000 the write throws, and ReceiveAlarms' handler then ends the receive
    ''' with False.
    ''' </summary>
    Private Sub StoreAlarmPacket(ByVal packet As Object, ByVal packetLength As Object)
        Dim i As Integer
        For i = 0 To packetLength - 1
            If (i >= 4) And (i < packetLength - 2) Then
                Buf(AlarmBufIndex) = packet(i)
                AlarmBufIndex = AlarmBufIndex + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Zeroes Buf from 0 through AlarmBufIndex and resets the index, so RetrieveAlarms and GetHubID
    ''' cannot read records from an earlier session.
    ''' </summary>
    Private Sub ClearAlarmBuffer()
        Dim i As Integer
        Try
            For i = 0 To AlarmBufIndex
                Buf(i) = 0
            Next
            AlarmBufIndex = 0
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the 11-byte initialization packet into CrcCommands: 1, 1, 254, the two identity
    ''' bytes, data length 3, data 254, 2, 0, then the CRC over bytes 0 to 8. The header matches
    ''' HailOK's; only the data bytes differ. CrcCommandsPtr ends at 11.
    ''' </summary>
    Private Sub BuildInitializationPacket(ByVal hiByteValue As Byte, ByVal loByteValue As Byte)
        CrcCommandsPtr = 0
        CrcCommands(CrcCommandsPtr) = 1
        Dim crcHi As Byte
        Dim crcLo As Byte
        Dim packetStart As Integer = CrcCommandsPtr
        CrcCommandsPtr = CrcCommandsPtr + 1
        CrcCommands(CrcCommandsPtr) = 1
        CrcCommandsPtr = CrcCommandsPtr + 1
        CrcCommands(CrcCommandsPtr) = 254
        CrcCommandsPtr = CrcCommandsPtr + 1
        CrcCommands(CrcCommandsPtr) = hiByteValue
        CrcCommandsPtr = CrcCommandsPtr + 1
        CrcCommands(CrcCommandsPtr) = loByteValue
        CrcCommandsPtr = CrcCommandsPtr + 1
        CrcCommands(CrcCommandsPtr) = 3
        CrcCommandsPtr = CrcCommandsPtr + 1
        CrcCommands(CrcCommandsPtr) = 254
        CrcCommandsPtr = CrcCommandsPtr + 1
        CrcCommands(CrcCommandsPtr) = 2
        CrcCommandsPtr = CrcCommandsPtr + 1
        CrcCommands(CrcCommandsPtr) = 0
        Dim packetEnd As Integer = CrcCommandsPtr
        CrcCommandsPtr = CrcCommandsPtr + 1
        CalculateCRC(CrcCommands, packetStart, packetEnd, crcHi, crcLo)
        CrcCommands(CrcCommandsPtr) = crcHi
        CrcCommandsPtr = CrcCommandsPtr + 1
        CrcCommands(CrcCommandsPtr) = crcLo
        CrcCommandsPtr = CrcCommandsPtr + 1
    End Sub

    ''' <summary>
    ''' Up to three rounds of connect, HailOK(2), EOT and ReceiveAlarms; only a failed connect is
    ''' followed by a 4 s pause.
    ''' </summary>
    Private Function QueryHubAlarms() As Boolean
        Dim blnReady As Boolean
        Dim blnAlarmsOK As Boolean
        Dim blnHailed As Boolean = False
        blnAlarmsOK = False
        blnReady = False
        Dim tries As Integer = 0
        Dim hailType As Integer = 2
        Try
            Do While Not blnAlarmsOK And tries < 3
                If Not CarrierDetect Then
                    CarrierDetect = ConnectLink(True)
                Else
                    CarrierDetect = True
                End If
                If CarrierDetect Then
                    blnHailed = HailOK(hailType)
                    If blnHailed Then
                        blnReady = Send_and_HandleEOT()
                        If blnReady Then
                            blnAlarmsOK = ReceiveAlarms()
                        End If
                    End If
                Else
                    delay_ms(4000)
                End If
                tries = tries + 1
            Loop
            If blnAlarmsOK Then
                Return True
            End If
            Return False
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Reads the hub ID from the first record when its first byte is 254, taking bytes 2 and 3 high
    ''' first; 254, x, 255, 51 gives 65331. Any other first byte, including a cleared buffer's 0,
    ''' gives 65535.
    ''' </summary>
    Private Function GetHubID() As Integer
        Dim rtn As Integer
        Dim hiByteValue As Byte
        Dim loByteValue As Byte
        Dim firstByte As Integer = Buf(0)
        If firstByte = 254 Then
            hiByteValue = Buf(2)
            loByteValue = Buf(3)
            Dim hubId As Integer = hiByteValue
            hubId = hubId * 256
            rtn = hubId Or loByteValue
        Else
            rtn = 65535
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Maps a delay to a code by upper bounds: 0 gives 0, up to 20 gives 1, 21-40 gives 2, 41-60
    ''' gives 3, 61-80 gives 4, 81-120 gives 5, 121-140 gives 6, 141-160 gives 7, 161-300 gives 8.
    ''' Above 300 no branch matches and 0 comes back; a negative value gives 1. For example 100
    ''' gives 5.
    ''' </summary>
    Public Function ConvertTriggerDelay(ByVal ActualDelayTime As Object) As Byte
        Dim rtn As Byte
        If ActualDelayTime = 0 Then
            rtn = 0
        ElseIf ActualDelayTime <= 20 Then
            rtn = 1
        ElseIf ActualDelayTime <= 40 Then
            rtn = 2
        ElseIf ActualDelayTime <= 60 Then
            rtn = 3
        ElseIf ActualDelayTime <= 80 Then
            rtn = 4
        ElseIf ActualDelayTime <= 120 Then
            rtn = 5
        ElseIf ActualDelayTime <= 140 Then
            rtn = 6
        ElseIf ActualDelayTime <= 160 Then
            rtn = 7
        ElseIf ActualDelayTime <= 300 Then
            rtn = 8
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' 0 gives 0, 1-2 gives 1, 3-5 gives 2, 6-10 gives 3, 11-20 gives 4, 21-30 gives 5, 31-40 gives
    ''' 6, 41-50 gives 7, 51-60 gives 8, 61-70 gives 9 and 71-80 gives 15. Above 80 gives 0 and a
    ''' negative value gives 1.
    ''' </summary>
    Public Function ConvertActiveDelay(ByVal ActualDelayTime As Integer) As Byte
        Dim rtn As Byte
        If ActualDelayTime = 0 Then
            rtn = 0
        ElseIf ActualDelayTime <= 2 Then
            rtn = 1
        ElseIf ActualDelayTime <= 5 Then
            rtn = 2
        ElseIf ActualDelayTime <= 10 Then
            rtn = 3
        ElseIf ActualDelayTime <= 20 Then
            rtn = 4
        ElseIf ActualDelayTime <= 30 Then
            rtn = 5
        ElseIf ActualDelayTime <= 40 Then
            rtn = 6
        ElseIf ActualDelayTime <= 50 Then
            rtn = 7
        ElseIf ActualDelayTime <= 60 Then
            rtn = 8
        ElseIf ActualDelayTime <= 70 Then
            rtn = 9
        ElseIf ActualDelayTime <= 80 Then
            rtn = 15
        End If
        Return rtn
    End Function

#End Region

#Region " Modem Functions "

    ''' <summary>
    ''' Opens the port, sends ATV1Q0 and waits for "OK" plus CR LF, then sends ATI7 and keeps its
    ''' reply in ModemQueryResponse. ePortState is 3 on success and 2 when the modem does not
    ''' answer, with lastModemRes then set to NoDialtone_e. An exception gives 4, 5 or 6 by
    ''' exception type. The port is always closed in Finally, which adds 2 s. Baud 0 or any rate not
    ''' listed uses 19200.
    ''' </summary>
    Public Function TryToOpen(ByVal intPortNum As Integer, ByRef ePortState As Integer, Optional ByVal blnClosePort As Boolean = True, Optional ByVal timeout_millisec As Integer = 10000) As Boolean
        Dim rtn As Boolean
        Dim strExpected As String
        Dim cmdCount As Integer
        Dim startTime As Date
        Dim strResponse As String
        Dim strCommand As String = "ATV1Q0" & vbCrLf
        strExpected = "OK"
        cmdCount = 1
        Dim strSend As String
        Dim strRead As String = ""
        ModemQueryResponse = ""
        Try
            Dim oDoEvents As GenericCommManager.mdlShared.clsDoEvents
            rtn = False
            ePortState = 2
            m_connectBaud = BaudRate
            If m_connectBaud = 0 Then
                SetPortSettings(19200)
            ElseIf m_connectBaud = 2400 Or m_connectBaud = 4800 Or m_connectBaud = 9600 Or m_connectBaud = 19200 Or m_connectBaud = 38400 Or m_connectBaud = 57600 Or m_connectBaud = 115200 Then
                SetPortSettings(m_connectBaud)
            Else
                SetPortSettings(19200)
            End If
            RaiseEvent MessagePost(Me, "CommPort Settings: [" & GetPortSettings() & "]" & vbCr)
            If Not oCommport.IsOpen Then
                oCommport.PortName = "COM" & CStr(intPortNum)
            End If
            oCommport.Open()
            ' Two passes: ATV1Q0 must answer OK, then ATI7 is sent and its reply, OK included, is
            ' kept. Each command gets the full timeout_millisec from its own start time.
            Do
                strSend = strCommand
                startTime = Now
                oCommport.Write(strSend)
                delay_ms(200)
                strResponse = ""
                oDoEvents = New GenericCommManager.mdlShared.clsDoEvents
                oDoEvents.QueueUsed = GenericCommManager.mdlShared.clsDoEvents.QueueMessagesUsed.SensorCmdBuffer
                Do
                    strRead = oCommport.ReadExisting()
                    If Len(strRead) > 0 Then
                        strResponse = strResponse & strRead
                    End If
                    ' OK counts only when followed by CR LF somewhere in the gathered text.
                    If InStr(strResponse, strExpected & vbCrLf) <> 0 Then
                        rtn = True
                        ePortState = 3
                        lastModemRes = ModemResponses.Ok
                        Exit Do
                    End If
                    oDoEvents.GetInputState()
                    If (Now - startTime).TotalMilliseconds > timeout_millisec Then
                        Exit Do
                    End If
                Loop
                If Not rtn Then
                    ePortState = 2
                    lastModemRes = ModemResponses.NoDialtone_e
                    Return False
                End If
                If cmdCount <> 1 Then Exit Do
                cmdCount = cmdCount + 1
                strCommand = "ATI7" & vbCrLf
                strExpected = "OK"
            Loop
            ModemQueryResponse = strResponse
        Catch ex As UnauthorizedAccessException
            ePortState = ComPortResponse.CommInUse
        Catch ex As IO.IOException
            ePortState = ComPortResponse.CommPortInvalid
        Catch ex As ArgumentException
            ePortState = ComPortResponse.CommPortInvalid
        Catch ex As Exception
            Select Case Err.Number
                Case 8005
                    ePortState = 4
                Case 8002
                    ePortState = 5
                Case 57
                    ePortState = 5
                Case Else
                    ePortState = 6
            End Select
        Finally
            DoPortCloseAsync()
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Writes each non-empty command and polls the reply every 500 ms until a result word has been
    ''' seen and a line end follows, until timeoutSec passes, or until a cancel. The first word
    ''' matched in the order OK, ERROR, DIAL, CONNECT, NO CARRIER, BUSY sets lastModemRes, where
    ''' callers read the outcome. A cancel returns CommCancelled; otherwise the function returns
    ''' rtn's default, Ok.
    ''' </summary>
    Private Function SendModemCommands(ByVal commands() As String, ByVal timeoutSec As Integer, Optional ByVal blnInit As Boolean = False) As ModemResponses
        Dim blnGotResponse As Boolean
        Dim busyCount As Integer
        Dim rtn As ModemResponses
        Dim blnTimedOut As Boolean
        Dim strResponse As String
        Dim oDoEvents As New GenericCommManager.mdlShared.clsDoEvents
        Try
            ' An open failure is ignored here; a write to a closed port then fails into the outer
            ' handler.
            If Not oCommport.IsOpen Then
                oCommport.Open()
            End If
        Catch ex As Exception
        End Try
        Dim strCmd As String
        Dim strRead As String
        Try
            For Each strCmd In commands
                If Len(strCmd) > 0 Then
                    RaiseEvent MessagePost(Me, "Modem cmd --> " & strCmd & " @ " & Now.ToString)
                    If blnInit Then
                        RaiseEvent PostConnectMessage(Me, GenericCommManager.I18n.GetString("CTLS_MODEM_1671") & " <init>  --> " & strCmd)
                    Else
                        RaiseEvent PostConnectMessage(Me, GenericCommManager.I18n.GetString("CTLS_MODEM_1671") & " --> " & strCmd)
                    End If
                    RaiseEvent ACCLEDchange(False, True)
                    oCommport.Write(strCmd)
                    _modemTmr.Enabled = True
                    strResponse = ""
                    Do
                        ' modemElapsedTime is counted by _modemTmr and set back to 0 after each
                        ' command.
                        If modemElapsedTime > timeoutSec * 1000 Then
                            blnTimedOut = True
                            Exit Do
                        End If
                        If CancelCommunications Then
                            Disconnect()
                            Return ModemResponses.CommCancelled
                        End If
                        delay_ms(500)
                        strRead = oCommport.ReadExisting()
                        strResponse = strResponse & strRead
                        If blnGotResponse Then
                            ' The two positions are Or'd, so any CR or LF ends the wait once a
                            ' result word was seen.
                            If (InStr(strResponse, vbCr) Or InStr(strResponse, vbLf)) <> 0 Then
                                Exit Do
                            End If
                        ElseIf InStr(strResponse, "OK") <> 0 Then
                            lastModemRes = ModemResponses.Ok
                            blnGotResponse = True
                        ElseIf InStr(strResponse, "ERROR") <> 0 Then
                            lastModemRes = ModemResponses.Error_e
                            blnGotResponse = True
                        ElseIf InStr(strResponse, "DIAL") <> 0 Then
                            lastModemRes = ModemResponses.NoDialtone_e
                            blnGotResponse = True
                        ElseIf InStr(strResponse, "CONNECT") <> 0 Then
                            lastModemRes = ModemResponses.Connect_e
                            blnGotResponse = True
                            Try
                                If Len(strRead) > 0 Then
                                    RaiseEvent PostConnectMessage(Me, strRead)
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf InStr(strResponse, "NO CARRIER") <> 0 Then
                            lastModemRes = ModemResponses.NoCarrier_e
                            blnGotResponse = True
                        ElseIf InStr(strResponse, "BUSY") <> 0 Then
                            lastModemRes = ModemResponses.busy_e
                            blnGotResponse = True
                            ' BUSY ends the wait on either branch; this busyCount starts at 0 on
                            ' every call.
                            If busyCount < 2 Then
                                busyCount = busyCount + 1
                                Exit Do
                            End If
                            busyCount = 0
                            Exit Do
                        End If
                        oDoEvents.GetInputState()
                    Loop
                    modemElapsedTime = 0
                    delay_ms(200)
                End If
            Next
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Reads the modem initialization string from the settings XML in the common application data
    ''' folder, with DTD processing prohibited. A missing file gives an empty string; a file that
    ''' fails to deserialize gives Nothing, which callers treat like empty because Len(Nothing) is
    ''' 0.
    ''' </summary>
    Private Function GetModemInitString() As String
        Dim settings As DraraRen.GlobalUtility.ACCSettings
        Dim serializer As System.Xml.Serialization.XmlSerializer
        Dim strPath As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ACCSettings.xml"
        serializer = New System.Xml.Serialization.XmlSerializer(GetType(DraraRen.GlobalUtility.ACCSettings))
        Try
            If IO.File.Exists(strPath) Then
                Using fs As New IO.FileStream(strPath, IO.FileMode.Open, IO.FileAccess.Read)
                    Try
                        settings = CType(serializer.Deserialize(System.Xml.XmlReader.Create(fs, New System.Xml.XmlReaderSettings With {.DtdProcessing = System.Xml.DtdProcessing.Prohibit})), DraraRen.GlobalUtility.ACCSettings)
                        Return settings.ModemInitialization
                    Catch ex As Exception
                    End Try
                    fs.Close()
                    Exit Function
                End Using
            End If
            Return ""
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Resets the modem and dials: closes the port (2 s), sends ATZ and AT&amp;F with 5 s each,
    ''' then any configured init string, then writes dialString and waits up to timeoutSec for a
    ''' result word. A timeout hangs up and returns Timeout_e, and a cancel returns CommCancelled;
    ''' otherwise the matched result is returned. The send LED goes off after the first second of
    ''' waiting.
    ''' </summary>
    Private Function ModemDial(ByVal dialString As String, ByVal timeoutSec As Integer) As ModemResponses
        ' Static, so BUSY replies are counted across calls; it is reset at the third BUSY or when
        ' a call ends with any other result.
        Static busyCount As Integer
        Dim blnGotResponse As Boolean
        Dim blnTimedOut As Boolean
        Dim strResponse As String
        Dim rtn As ModemResponses
        Dim oDoEvents As New GenericCommManager.mdlShared.clsDoEvents
        Try
            Dim blnLedOff As Boolean
            Dim cmds(1) As String
            Dim strInit As String
            Dim strRead As String

            modemElapsedTime = 0
            DoPortCloseAsync()
            cmds(0) = "ATZ" & vbCr
            SendModemCommands(cmds, 5, False)
            cmds(0) = "AT&F" & vbCr
            SendModemCommands(cmds, 5, False)
            strInit = GetModemInitString()
            If Len(strInit) > 0 Then
                ' An init string without AT anywhere, in any letter case, gets AT put in front:
                ' &K3 becomes AT&K3.
                If Not (InStr(strInit, "AT", CompareMethod.Text) > 0) Then
                    strInit = "AT" & strInit
                End If
                cmds(0) = strInit & vbCr
                SendModemCommands(cmds, 5, True)
            End If
            If CancelCommunications Then
                Disconnect()
                Return ModemResponses.CommCancelled
            End If
            RaiseEvent PostConnectMessage(Me, GenericCommManager.I18n.GetString("FORM_DIALING_120") & " --> " & dialString)
            If Not oCommport.IsOpen Then
                oCommport.Open()
                delay_ms(150)
            End If
            RaiseEvent ACCLEDchange(False, True)
            oCommport.Write(dialString)
            rtn = ModemResponses.Timeout_e
            _modemTmr.Enabled = True
            blnLedOff = False
            Do
                If modemElapsedTime > timeoutSec * 1000 Then
                    RaiseEvent MessagePost(Me, "ModemCommand <" & dialString & "> @ " & Now.ToString)
                    blnTimedOut = True
                    Exit Do
                End If
                If modemElapsedTime > 1000 AndAlso Not blnLedOff Then
                    RaiseEvent ACCLEDchange(False, False)
                    blnLedOff = True
                End If
                If CancelCommunications Then
                    Disconnect()
                    Return ModemResponses.CommCancelled
                End If
                delay_ms(500)
                strRead = oCommport.ReadExisting()
                strResponse = strResponse & strRead
                If blnGotResponse Then
                    If (InStr(strResponse, vbCr) Or InStr(strResponse, vbLf)) <> 0 Then
                        Exit Do
                    End If
                ElseIf InStr(strResponse, "OK") <> 0 Then
                    lastModemRes = ModemResponses.Ok
                    blnGotResponse = True
                ElseIf InStr(strResponse, "ERROR") <> 0 Then
                    lastModemRes = ModemResponses.Error_e
                    blnGotResponse = True
                ElseIf InStr(strResponse, "DIAL") <> 0 Then
                    lastModemRes = ModemResponses.NoDialtone_e
                    blnGotResponse = True
                ElseIf InStr(strResponse, "CONNECT") <> 0 Then
                    lastModemRes = ModemResponses.Connect_e
                    blnGotResponse = True
                    Try
                        If Len(strRead) > 0 Then
                            RaiseEvent PostConnectMessage(Me, strRead)
                        End If
                    Catch ex As Exception
                    End Try
                ElseIf InStr(strResponse, "NO CARRIER") <> 0 Then
                    lastModemRes = ModemResponses.NoCarrier_e
                    blnGotResponse = True
                ElseIf InStr(strResponse, "BUSY") <> 0 Then
                    ' A BUSY reply also records the earliest time for the next attempt, 45 s
                    ' later.
                    Me.NextOKModemConnectTime = Now.AddSeconds(45)
                    lastModemRes = ModemResponses.busy_e
                    blnGotResponse = True
                    If busyCount < 2 Then
                        busyCount = busyCount + 1
                        Exit Do
                    End If
                    busyCount = 0
                    Exit Do
                End If
                oDoEvents.GetInputState()
            Loop
            RaiseEvent MessagePost(Me, """" & strResponse & """: " & CStr(Now))
            If blnTimedOut Then
                Disconnect()
                lastModemRes = ModemResponses.Timeout_e
                Return lastModemRes
            End If
            Return lastModemRes
        Catch ex As Exception
            m_eventArgs.HandleException(ex, True)
        Finally
            _modemTmr.Enabled = False
            If lastModemRes <> ModemResponses.busy_e Then
                busyCount = 0
            End If
        End Try
        ' Reached only after a handled exception; it returns Timeout_e if the dial string was
        ' already written and Ok before that.
        Return rtn
    End Function

#End Region

    ''' <summary>
    '''  Timer used to count the response ticks while hailing the hub.
    ''' </summary>
    Public Property PrimaryTimer() As System.Timers.Timer
        Get
            Return _Tmr
        End Get
        Set(ByVal value As System.Timers.Timer)
            ' Replacing the timer re-points the WithEvents field, so Tmr_Tick follows the new
            ' timer; the new one does not receive SynchronizingObject.
            _Tmr = value
        End Set
    End Property

#Region " Command State "

    ''' <summary>
    ''' Plain holder for one command with its context and result; it has no behavior of its own.
    ''' </summary>
    Friend Class CommandState

        Private m_activeCommand As GenericCommManager.mdlDeclarations.CommAction
        Private m_context As mdlShared.CommContext
        Private m_commResult As mdlShared.CommResult

        Public Property ActiveCommand() As GenericCommManager.mdlDeclarations.CommAction
            Get
                Return m_activeCommand
            End Get
            Set(ByVal value As GenericCommManager.mdlDeclarations.CommAction)
                m_activeCommand = value
            End Set
        End Property

        Public Property Context() As mdlShared.CommContext
            Get
                Return m_context
            End Get
            Set(ByVal value As mdlShared.CommContext)
                m_context = value
            End Set
        End Property

        Public Property CommResult() As mdlShared.CommResult
            Get
                Return m_commResult
            End Get
            Set(ByVal value As mdlShared.CommResult)
                m_commResult = value
            End Set
        End Property

    End Class

#End Region

End Class
