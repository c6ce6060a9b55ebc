' Gathers program-wide declarations: a winmm timer import, shared comm-log state, serial-protocol
' byte constants and size limits, status and result enums, a timer-owner interface, and one
' blocking delay routine. Members are Public on a Module, so any code in the project reaches them
' unqualified, and the two log fields are single shared instances. The only executable logic is
' delay_ms, which sleeps in slices and, for longer waits, calls GetInputState on a clsDoEvents
' object between slices. Whether comm logging is on is fixed when the code is compiled, through
' the TRACE symbol.
Imports System.IO
Imports System.Collections.Specialized
Imports GenericCommManager

' -----------------------------------------------------------
Public Module mdlDeclarations
    ''' <summary>
    ''' Win32 timeGetTime gives milliseconds since Windows started as a 32-bit unsigned count, so it
    ''' wraps after about 49.7 days and elapsed-time math across the wrap must subtract in unsigned
    ''' arithmetic.
    ''' </summary>
    Public Declare Function timeGetTime Lib "winmm.dll" () As UInteger
    ' ---------   com port ------------------
#If TRACE Then
    ''' <summary>
    ''' A Const, so code under If WRITE_COMM_LOG is compiled away entirely in builds without TRACE.
    ''' </summary>
    Public Const WRITE_COMM_LOG As Boolean = True
#Else
    Public Const WRITE_COMM_LOG As Boolean = False
#End If
    ''' <summary>
    ''' Shared by every caller in the process; nothing here opens, guards or closes it.
    ''' </summary>
    Public _commLog As StreamWriter
    Public _commLogCollection As StringCollection

#Region "Fenlazo Loop Constants"
    Public Const MAX_NUM_CONTROLLERS As Integer = 100
    Public Const MAX_NUM_LOCATIONS As Integer = 100
    Public Const SOH As Byte = &H1
    Public Const ACK As Byte = &H6
    Public Const CAN As Byte = &H18 'In this comm the CAN byte serves as the NAK byte
    Public Const NAK As Byte = &H15 'In the Fenlazo loop this byte means something entirely different
    Public Const ENQ As Byte = &H5
    Public Const EOT As Byte = &H4
#End Region

#Region "Fenlazo Status Definitions"
    ''' <summary>
    ''' Starts at 0, so a default-initialized variable reads as eNothingHappened.
    ''' </summary>
    Public Enum EnumHubStatus
        eNothingHappened
        eSystemCommOK           'means the system is on and sytem comm is fine.
        eHubLinked              'means the hub is found on a pc or connected. 
        eAlarmDownload          'means the download is an alarm or event.
        eHubDisconnected
    End Enum
#End Region

    Public Const MAX_NUM_NODES As Integer = 110
    Public Const STATUS_EVENT As Integer = 64
    Public Const TIME_RETURN As Integer = 16


#Region "delaymsecs() controls the time delay in a BIOS nit"
    '--------------------------------------------------------------
    'purpose: place a high-resolution delay
    'inputs: ms_count - number of msecs
    'returns: nothing
    Public Sub delay_ms(ByVal ms_count As Integer)
        Try
            ' Waits up to 2000 ms are one uninterrupted sleep. A value of -1 is Timeout.Infinite
            ' and blocks forever; other negative values make Sleep throw, which the Catch hands to
            ' the exception handler.
            If ms_count <= 2000 Then
                Threading.Thread.Sleep(ms_count)
            Else
                Dim Def As New clsDoEvents()
                Def.QueueUsed = clsDoEvents.QueueMessagesUsed.PostedMessageQueue
                Dim i As Integer
                If ms_count <= 10000 Then
                    ' Integer division drops the remainder: 2550 runs 25 slices of 100 ms, or 2500
                    ' ms, with GetInputState called after each slice.
                    For i = 1 To ms_count \ 100
                        Threading.Thread.Sleep(100)
                        Def.GetInputState()
                    Next i
                Else
                    ' Above 10000 ms the slices grow to one second, so 12500 gives 12 iterations,
                    ' or 12000 ms.
                    For i = 1 To ms_count \ 1000
                        Threading.Thread.Sleep(1000)
                        Def.GetInputState()
                    Next i
                End If
            End If
        Catch ex As Exception
            Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("mdlDeclarations")
            ueh.HandleException(ex, True)
        End Try
    End Sub
#End Region

    '#######
    'for Com port tests
    '#######
    Public Enum ComPortResponse
        ''' <summary>
        ''' Numbering starts at 1, so 0 matches no member; the rest follow as 2 through 6.
        ''' </summary>
        LoopTestPassed = 1
        LoopTestTimeOut
        CommPassed
        CommInUse
        CommPortInvalid
        CommTestError
    End Enum

#Region "public win32 structures for high speed timers"
    Private Structure FILETIME
        Dim dwLowDateTime As Int64
        Dim dwHighDateTime As Int64
    End Structure
    Public gBaudRate As Integer = 9600


#End Region

    Enum EnumSensorType
        eNoSensor
        eRainSensor
        eFreezeSensor
        eWindSensor
        eWeatherSensor
        eFlowSensor
    End Enum

#Region "EnumHubEnablement is a Flags enum"

    ''' <summary>
    ''' Enumerates the enablement results for hubs. [resolves to System.Int32]
    ''' </summary>
    ''' <remarks></remarks>
    <Flags()> _
    Public Enum HubEnablement_e
        ''' <summary>
        ''' Flags values are single bits meant to be combined: InvalidComPort Or ErrorConnecting is
        ''' &amp;HA (2 + 8), and each bit is tested with And.
        ''' </summary>
        Ready = &H1
        InvalidComPort = &H2
        InvalidPhoneNumber = &H4
        ErrorConnecting = &H8
        ErrorInitializing = &H10
    End Enum

#End Region
#Region "Interfaces defined at the app level to which modules subscribe"
    ''' <summary>
    ''' Implementers hand over a WinForms timer and return a list built for the given
    ''' CommTransmissionReport.
    ''' </summary>
    Public Interface ITimerOwner
        Property Tmr() As System.Windows.Forms.Timer
        Function GetDataSource(ByVal rpt As CommTransmissionReport) As System.Collections.IList
    End Interface

#End Region

#Region "Communication Definitions"
    Public Enum EnumConfigNumbers
        ''' <summary>
        ''' Values skip from 3 to 8, so casting 4 through 7 to this enum yields no named member.
        ''' </summary>
        eSRCConfig = 1
        eICCConfig = 2
        ePROCConfig = 3
        eSRRConfig = 8
    End Enum


    Public Enum MsCommErrConstants
        comBreak = 1001
        comCDTO = 1007
        comCTSTO = 1002
        comDCB = 1011
        comDCBError = 8021
        comDSRTO = 1003
        comFrame = 1004
        comGetNotSupported = 394
        comInvalidPropertyValue = 380
        comNoOpen = 8012
        comOverrun = 1006
        comPortAlreadyOpen = 8005
        comPortInvalid = 8002
        comPortNotOpen = 8018
        comPortOpen = 8000
        comReadError = 8020
        comRxOver = 1008
        comRxParity = 1009
        comSetCommStateFailed = 8015
        comSetNotSupported = 383
        comTxFull = 1010
    End Enum

    Public Enum EnumProgramWaterday
        ''' <summary>
        ''' Weekdays take bits 0 to 6, so a program's days can be stored as one Or-ed mask.
        ''' </summary>
        eWDSunday = &H1
        eWDMonday = &H2
        eWDTuesday = &H4
        eWDWednesday = &H8
        eWDThursday = &H10
        eWDFriday = &H20
        eWDSaturday = &H40
        eWDSkipday = &H80
        eWDevenDay = &H100
        eWDoddDay = &H200
        ''' <summary>
        ''' Equals the Or of all seven weekday bits: 1+2+4+8+16+32+64 = 127.
        ''' </summary>
        eWDAllDaysOff = &H7F '127
        ''' <summary>
        ''' Shares &amp;H200 with eWDoddDay, so the two compare equal and a mask test for one also
        ''' matches the other.
        ''' </summary>
        eWDICCInterval = &H200 'actual interval day required
    End Enum
#End Region

#Region "enumeration for devices to sync"
    Public Enum SyncDeviceType
        SystemType '0 Not operating
        LocationType '1 Locations, Button , Paused
        ControllerType '2 Controllers, Buttons
        StationType '3 Station Text, Buttons
        ProgramType '4 Programs, Buttons , Start Minutes
        AlarmType '5
    End Enum

    Public Enum SyncMGRStatus_e
        Idle
        ManualAction
        AutoAction
    End Enum

#End Region

#Region "comm port test Constants"
    ' comm port tests
    Private Const COMM_TEST_CONST_01 As Long = &H80S
    ''' <summary>
    ''' The S suffix makes these Short literals that widen to Long; each hex value here fits below
    ''' &amp;H8000, so none of them turns negative.
    ''' </summary>
    Private Const COMM_TEST_CONST_02 As Long = &H80S
    Private Const COMM_TEST_CONST_03 As Long = -1
    Private Const COMM_TEST_CONST_04 As Long = &HC0S
    Private Const COMM_TEST_CONST_05 As Long = 0
    Private Const COMM_TEST_CONST_06 As Long = 1
    Private Const COMM_TEST_CONST_07 As Long = &H102S
    ''' <summary>
    ''' An unsuffixed hex literal is an Integer, so &amp;HFFFF is 65535 here and not -1.
    ''' </summary>
    Private Const COMM_TEST_CONST_08 As Integer = &HFFFF

    Private Const COMM_TEST_CONST_09 As Long = 183S  '&HB7 
    Private Const COMM_TEST_CONST_10 As Long = &H80S
    Private Const COMM_TEST_CONST_11 As Long = 1
    Private Const COMM_TEST_CONST_12 As Long = 4
    Private Const COMM_TEST_CONST_13 As Long = 2
    Private Const COMM_TEST_CONST_14 As Long = &H20S
    Private Const COMM_TEST_CONST_15 As Long = 8
    Private Const COMM_TEST_CONST_16 As Long = &H40S
    Private Const COMM_TEST_CONST_17 As Long = 16   '&H10
    Private Const COMM_TEST_CONST_18 As Long = 6
    Private Const COMM_TEST_CONST_19 As Long = 7   '&H7
    Private Const COMM_TEST_CONST_20 As Long = &HBFS
    Private Const COMM_TEST_CONST_21 As Long = &HFFS


#End Region

#Region "local alarms created"
    Public Const ALARM_OFFSET As Integer = 200
#End Region
End Module
