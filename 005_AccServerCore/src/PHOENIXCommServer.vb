' Builds PHOENIX controller commands, sends them through the ACC communication core and decodes
' the controllers' replies; the class is compiled only when PHXm is True. Nearly every method
' follows one path: pack its arguments into a byte array Snd, get the box type from
' DeviceType(CAddress), and pass both to ACore.SendMessage with CMcmdPHXData and an ePHXcommands
' code, giving the payload length plus one. Report methods pass a small Reply array and then read
' fields at fixed offsets, mostly starting at index 8, so they depend on SendMessage handing back
' a larger, filled array. The three properties keep their values in step with ACore, and the log
' readers fetch a batch, purge it and ask again until a reply holds no records. Most failures go
' to the inherited ExHandler and come back to the caller as False.
#If PHXm = True Then
Option Explicit On

Imports L337Toolkit
Imports AccServerCore.AccCoreFramework
Imports AccServerCore.AccCoreFramework.AccCore

''' <summary>
''' Puts the PHOENIX message set (IPhoenixComm) on top of ACCCommServer. DeviceType, ExHandler,
''' ACore, SendMessage's command constants and the byte helpers are not declared in this class, so
''' every method depends on the base class or the imported core for transport, addressing and error
''' handling.
''' </summary>
Public Class PHOENIXCommServer
    Inherits ACCCommServer
    'Phoenix ACC
    Implements IPhoenixComm
    '----------------------------------------------------------------------------
    'This class contains Public components of
    'PHOENIX Command and Response messages.
    '----------------------------------------------------------------------------
    'Private member vrbs.
    Private Const cQBoxTT As Byte = 40
    Private Const cTmeOut As Byte = 30


    ''' <summary>
    ''' Backing field for VSXmixed. The setter mirrors every write into ACore.IsMixedVSX, so the two
    ''' copies agree only while writes go through the property.
    ''' </summary>
    Private fIsMixedVSX As Boolean
    ''' <summary>
    ''' Backing field for VSXmixedID. It is never left at 0 by the property setter, because a 0
    ''' written there is replaced by 128.
    ''' </summary>
    Private fVSXmixedID As Integer
    Private fIsSuperman As Boolean

    ''' <summary>
    ''' Shadows hides the base class event of the same name, so only handlers attached through a
    ''' PHOENIXCommServer-typed reference receive these messages. It is raised by
    ''' phxGetSystemGlobals, phxReportProgramName and phxReportFlow.
    ''' </summary>
    Shadows Event phxMessage(ByVal Msg As String)


    ''' <summary>
    ''' Forwards every argument unchanged to ACCCommServer. The defaults are port 0, the loopback
    ''' address and TCP False; this class adds no setup of its own.
    ''' </summary>
    Public Sub New(Optional ByVal tcpPort As Integer = 0, Optional ByVal localAddr As String = "127.0.0.1", Optional ByVal TCP As Boolean = False, Optional ByVal IsSuperman As Boolean = False)
        MyBase.New(tcpPort, localAddr, TCP, IsSuperman)

    End Sub 'New

#Region "Communication Server Utilities"
    ''' <summary>
    ''' Setting this writes the flag both to this object and to ACore.IsMixedVSX. Reading it returns
    ''' only the local copy, which can differ from ACore if ACore is changed elsewhere.
    ''' </summary>
    Public Property VSXmixed() As Boolean
        Get
            Return Me.fIsMixedVSX
        End Get
        Set(ByVal Value As Boolean)
            Me.fIsMixedVSX = Value
            ACore.IsMixedVSX = Value
        End Set
    End Property

    Public Property VSXmixedID() As Integer
        Get
            Return Me.fVSXmixedID
        End Get
        Set(ByVal Value As Integer)
            ' Zero is not stored as zero: both the local field and ACore.VSXmixedID receive 128
            ' instead. Any other value, including a negative one, is stored as given.
            If Value = 0 Then
                Me.fVSXmixedID = 128
                ACore.VSXmixedID = 128
            Else
                Me.fVSXmixedID = Value
                ACore.VSXmixedID = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same mirroring pattern as VSXmixed: the value is written to the local field and to
    ''' ACore.IsSuperman, and the getter returns only the local field.
    ''' </summary>
    Public Property IsSuperman() As Boolean
        Get
            Return Me.fIsSuperman
        End Get
        Set(ByVal Value As Boolean)
            Me.fIsSuperman = Value
            ACore.IsSuperman = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds ExHandler so that later handled exceptions are written to exfilename. Two handlers
    ''' are constructed one after the other, and only the last one stays assigned to ExHandler.
    ''' </summary>
    Public Function ResetExHandlerForSuperman(ByVal exfilename As String)
        ExHandler = New UnexpectedExceptionHandler("phxCommServer", True, True, exfilename)
        ExHandler = New UnexpectedExceptionHandler("acCommServer", True, True, exfilename)
    End Function
#End Region

#Region "PHX Utility Functions"
    'PHOENIX FUNCTION
    'Message:   Set System Global Attributes Message
    'Direction: Command to ASC 3 : 00 
    'Response:  None
    Public Function phxSetSystemGlobals(ByVal CAddress As Short, ByVal SG As phxStructEventModeGlobals, _
                            Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetSystemGlobals
        '
        Dim Snd(18) As Byte
        Try
            ' Bytes 0 to 6 carry the controller clock taken from SG.CurrentDate: hour, minute,
            ' second, month and day as single bytes, then the year split across two bytes.
            Snd(0) = Hour(SG.CurrentDate)
            Snd(1) = Minute(SG.CurrentDate)
            Snd(2) = Second(SG.CurrentDate)
            Snd(3) = Month(SG.CurrentDate)
            Snd(4) = Day(SG.CurrentDate)
            ' The year goes low byte first. For example, 2024 gives 2024 Mod 256 = 232 in Snd(5)
            ' and 2024 \ 256 = 7 in Snd(6), because 7 * 256 + 232 = 2024.
            Snd(5) = Year(SG.CurrentDate) Mod 256
            Snd(6) = Year(SG.CurrentDate) \ 256
            Snd(7) = SG.SysDayChangeHour
            Snd(8) = SG.FCPDayChangeHour
            ' Packs four Booleans into one flag byte: bit value 1 is 24-hour mode, 2 is daylight
            ' saving, 4 is metric and 8 is event mode. For example, 24-hour mode plus metric with
            ' the other two off gives 1 + 4 = 5. phxGetSystemGlobals unpacks the same bits from
            ' the reply.
            Snd(9) = IIf(SG.TwentyFourHourMode = True, 1, 0) * &H1 + _
                      IIf(SG.UseDaylightSaving = True, 1, 0) * &H2 + _
                      IIf(SG.UseMetric = True, 1, 0) * &H4 + _
                      IIf(SG.UseEventMode = True, 1, 0) * &H8
            Snd(10) = SG.CurrentETAPDay
            Snd(11) = SG.MaxETAPDay
            Snd(12) = SG.ResponseMode
            Snd(13) = SG.ReportInterval
            ' The seasonal adjust occupies Snd(14) and Snd(15). WateringEndTime follows in Snd(16)
            ' and Snd(17), low byte first, as the year does.
            ACore.IntToTwoBytes(SG.GlobalSeasonalAdjust).CopyTo(Snd, 14)
            Snd(16) = SG.WateringEndTime Mod 256
            Snd(17) = SG.WateringEndTime \ 256
            Snd(18) = SG.Language

            Dim boxType As Boolean
            boxType = DeviceType(CAddress)
            ' Snd(18) declares 19 bytes, so the length passed is 20: the 19-byte payload plus one.
            ' No reply buffer is given because this command expects no data back.
            Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
            True, ePHXcommands.phx_SET_GLOBALS_03H) 'send command...
            '-------------------------------------------------------------------------
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message:   Report System Global Message
    '           Report system global attributes 
    'Direction: Command 00 : Response 04 
    Public Function phxGetSystemGlobals(ByVal CAddress As Short, ByRef SG As phxStructEventModeGlobals, _
                            Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxGetSystemGlobals
        ' Reply fields start two bytes earlier when IsMixedVSX is True: index 6 instead of 8.
        ' Every read below is relative to offset, so the whole layout shifts together.
        Dim offset As Integer
        Dim Reply(1) As Byte
        If IsMixedVSX = True Then
            offset = 6
        Else
            offset = 8
        End If
        Try
            Dim boxType As Boolean
            boxType = DeviceType(CAddress)
            ' Sends the request with no payload (length 1 and Snd Nothing). Reply is declared with
            ' only two elements, so the offset reads below depend on SendMessage replacing it with
            ' the full reply.
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, 1, Nothing, _
                 Reply, phxStatus, True, ePHXcommands.phx_GET_GLOBALS_04H) Then
                ' The inner handlers swallow every exception, including a reply too short for the
                ' later offsets. Fields decoded before the failure keep their new values, later
                ' fields keep whatever SG held before, and the function still returns True.
                Try
                    ' Two-byte values in this reply are read low byte first. For example, bytes 16
                    ' and 2 give 16 + 2 * 256 = 528.
                    SG.FirmwareVersion = Reply(offset) + Reply(offset + 1) * 256 'Firmware Version
                    SG.EngineeringRevision = Reply(offset + 2) 'Engineering Std Compliance (Revision)
                    SG.NumberOfStations = Reply(offset + 3) + Reply(offset + 4) * 256 'Number of Station Maximum
                    Dim [CDate] As Date
                    ' The date starts at offset+5, and the next field is read at offset+12, so
                    ' BytesToDate is given a seven-byte block. The decoded time is also reported
                    ' through phxMessage.
                    [CDate] = BytesToDate(Reply, CShort(offset + 5))
                    SG.CurrentDate = [CDate]
                    RaiseEvent phxMessage("Get Sys Globals: CONTROLLER TIME = " & [CDate].ToLongTimeString)
                    SG.SysDayChangeHour = Reply(offset + 12)
                    SG.FCPDayChangeHour = Reply(offset + 13)
                    ' The flag byte at offset+14 uses the same bit values (1, 2, 4, 8) that
                    ' phxSetSystemGlobals writes. Each And result is nonzero exactly when its bit
                    ' is set, and that decides the Boolean.
                    SG.TwentyFourHourMode = Reply(offset + 14) And 1
                    SG.UseDaylightSaving = Reply(offset + 14) And 2
                    SG.UseMetric = Reply(offset + 14) And 4
                    SG.UseEventMode = Reply(offset + 14) And 8
                    SG.CurrentETAPDay = Reply(offset + 15)
                    SG.MaxETAPDay = Reply(offset + 16)
                    SG.ResponseMode = Reply(offset + 17)
                    SG.ReportInterval = Reply(offset + 18)
                    ' A second flag byte at offset+19 carries suspend (1), pause (2) and sensor
                    ' decoder alarms (4). These three are report-only: phxSetSystemGlobals does
                    ' not send them.
                    SG.SuspendMode = Reply(offset + 19) And 1
                    SG.PauseMode = Reply(offset + 19) And 2
                    SG.SensorDecAlarmsOn = Reply(offset + 19) And 4
                    ' One byte holds two fields: the low five bits (mask 31) give shutdown days
                    ' from 0 to 31, and bit value 32 gives the active flag. For example, byte 37
                    ' gives 5 days with the shutdown active.
                    SG.ProgrammedShutdownDays = Reply(offset + 20) And 31
                    SG.ProgrammedShutdownActive = Reply(offset + 20) And 32
                    SG.GlobalSeasonalAdjust = Reply(offset + 21) + Reply(offset + 22) * 256
                    SG.WateringEndTime = Reply(offset + 23) + Reply(offset + 24) * 256
                    SG.Language = Reply(offset + 25)
                Catch ex As System.IndexOutOfRangeException
                Catch ex As Exception

                End Try
                ' Reached whenever SendMessage succeeded, even if the parsing above stopped early.
                Return True
            Else
                Return False
            End If
        Catch ex As OverflowException
            Return False
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message:   Set All Program Names
    '           This message allows all 60 ASC program numbers to be initialized with
    '           a program number and a corresponding name.
    'Direction: Command to ASC 15 : Response = None
    Public Function phxSetProgramNames(ByVal CAddress As Short, ByVal PNames As phxStructProgramNames, _
                            Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetProgramNames
        '
        Try
            Dim mBytePosition As Integer = 12
            Dim unicodeConverter As New System.Text.UnicodeEncoding
            Dim Ret() As Byte
            Dim i As Integer

            ' Ret starts as one byte holding the program count. Each program then adds a 25-byte
            ' record: the program number followed by 24 bytes of name.
            ReDim Ret(0)
            'Number of programs to be set
            Ret(0) = PNames.Count
            For i = 0 To PNames.Count - 1
                ' The array grows by 25 for every program. With two programs Ret is 1 + 2 * 25 =
                ' 51 bytes, and 52 is passed as the length.
                ReDim Preserve Ret(Ret.Length - 1 + 25)
                Dim iStartPosition = Ret.Length - 25
                'Program number
                Ret(iStartPosition) = PNames.ProgNames(i).ProgNo
                'Name (24 bytes Unicode = (2 bytes per char x 12 chars )
                Dim Nm() As Byte = unicodeConverter.GetBytes(PNames.ProgNames(i).ProgName)
                ' UnicodeEncoding writes two bytes per character, so a name of up to 12 characters
                ' fits; shorter names leave the rest of their 24 bytes zero. A name longer than 12
                ' characters makes CopyTo run past the end of Ret, and the exception path then
                ' returns False.
                Nm.CopyTo(Ret, iStartPosition + 1)
            Next
            '---------------------------------------------------------------
            'send command...
            Dim boxType As Boolean
            boxType = DeviceType(CAddress)
            ' All programs go in one message; unlike the block and event setters, this method does
            ' not split the data into several messages.
            Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Ret.Length + 1, Ret, Nothing, phxStatus, _
                       True, ePHXcommands.phx_SET_PROGRAM_NAMES_15H)
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try

    End Function

    'PHOENIX FUNCTION
    'Message:    SET STATION BLOCK PARAMETERS
    'Direction: Command to ASC 18 : Response: None
    'NOTE: “0” means station not in block.
    '       Z (255) means no station 
    Public Function phxSetBlockParameters(ByVal CAddress As Short, ByVal BlkParms As phxStructBlockParameters, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetBlockParameters
        Dim i As Integer
        Dim Snd() As Byte
        Dim unicodeConverter As New System.Text.UnicodeEncoding
        Dim Nm() As Byte
        Dim Spos As Integer
        Dim NumOfBlks As Integer

        Try
            NumOfBlks = BlkParms.Count
            ' Every message is assembled in a 256-byte buffer, which holds up to five 45-byte
            ' records after the count byte. The buffer is trimmed to the exact size just before
            ' sending.
            ReDim Snd(255)
            ' Snd(0) is reserved for the number of blocks in the current message, so records start
            ' at index 1.
            Spos = 1
            For i = 0 To NumOfBlks - 1
                Dim BlkNo As Integer = i
                Snd(Spos) = BlkParms.Blk(BlkNo).BlockID
                Nm = unicodeConverter.GetBytes(BlkParms.Blk(BlkNo).Name) 'BlockName
                Nm.CopyTo(Snd, Spos + 1)
                ' Each record is laid out as: block ID at Spos, name in Spos+1 to Spos+24, then
                ' ten two-byte station numbers at Spos+25 through Spos+44. phxReportStationBlocks
                ' reads the same layout back from replies.
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station1).CopyTo(Snd, Spos + 1 + 24) 'Station1
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station2).CopyTo(Snd, Spos + 3 + 24) 'Station2
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station3).CopyTo(Snd, Spos + 5 + 24) 'Station3
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station4).CopyTo(Snd, Spos + 7 + 24) 'Station4
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station5).CopyTo(Snd, Spos + 9 + 24) 'Station5
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station6).CopyTo(Snd, Spos + 11 + 24) 'Station6
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station7).CopyTo(Snd, Spos + 13 + 24) 'Station7
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station8).CopyTo(Snd, Spos + 15 + 24) 'Station8
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station9).CopyTo(Snd, Spos + 17 + 24) 'Station9
                ACore.IntToTwoBytes(BlkParms.Blk(BlkNo).Station10).CopyTo(Snd, Spos + 19 + 24) 'Station10
                ' A message is sent after every fifth block and after the last block, so blocks go
                ' out in groups of at most five.
                If i = NumOfBlks - 1 Or (i + 1) Mod 5 = 0 Then
                    ' Trims the buffer to Spos + 45 bytes, which ends at the current record. For
                    ' the fifth block Spos is 1 + 4 * 45 = 181, so the array becomes 226 bytes:
                    ' one count byte plus five records.
                    ReDim Preserve Snd(Spos - 1 + 45) '45 bytes per block record
                    ' The count byte is 5 for a full group, otherwise the remainder. With seven
                    ' blocks the first message carries 5 and the second, sent at i = 6, carries 7
                    ' Mod 5 = 2.
                    Snd(0) = IIf((i + 1) Mod 5 = 0, 5, (i + 1) Mod 5)
                    Dim boxType As Boolean = DeviceType(CAddress)
                    If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, _
                        Nothing, phxStatus, True, ePHXcommands.phx_SET_STATION_BLK_PARAMS_18H) Then
                        ' After a successful send the buffer and write position are reset for the
                        ' next group. The loop continues only if phxStatus still reads NoError;
                        ' otherwise the method stops with False, so earlier groups stay sent and
                        ' later ones are not sent.
                        ReDim Snd(255)
                        Spos = 1
                        If phxStatus = phxCommErrors.NoError Then Continue For
                        Return False
                    Else
                        Return False
                    End If
                Else
                    ' Advances to the next record slot: 1 ID byte + 24 name bytes + 10 stations *
                    ' 2 bytes = 45.
                    Spos = Spos + (1 + 24 + (2 * 10))
                End If
            Next

            ' Also the result when BlkParms.Count is zero, in which case nothing is sent.
            Return True
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    '                 Set Flow Sensor  
    'Message: This message indicates the dedicated ACC input port, the K population factor
    '         (pulses per second per gallon per minute) and the K population factor offset
    'Direction: Command to ASC: 19 : Response: None
    Public Function phxSetFlowSensor(ByVal CAddress As Short, ByVal sFS As phxStructFlowSensor, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetFlowSensor
        Dim Arr() As Byte
        Dim i As Integer
        Dim Snd(8) As Byte

        Try
            ' The payload is 9 bytes: the sensor port in Snd(0), then the K factor in Snd(1) to
            ' Snd(4) and the offset in Snd(5) to Snd(8), each as four bytes.
            Snd(0) = sFS.SensorPort
            ' Fractional settings are sent as whole numbers scaled by 1000. For example, a K
            ' factor of 1.25 becomes 1250. CInt rounds any remaining fraction to the nearest whole
            ' number, with halves going to the even one.
            Arr = ACore.IntToFourBytes(CInt(sFS.KFactor * 1000))
            ' The per-byte Try blocks silently skip any byte that cannot be written, so a
            ' conversion that returns more than four bytes cannot stop the send.
            For i = 0 To Arr.Length - 1
                Try
                    Snd(1 + i) = Arr(i)
                Catch ex As System.Exception
                End Try
            Next
            Arr = ACore.IntToFourBytes(CInt(sFS.Offset * 1000))
            For i = 0 To Arr.Length - 1
                Try
                    ' The bounds check keeps the offset bytes within Snd(5) to Snd(8); any bytes
                    ' beyond those are dropped.
                    If 5 + i <= Snd.Length - 1 Then
                        Snd(5 + i) = Arr(i)
                    End If
                Catch ex As System.Exception
                End Try
            Next

            '---------------------------------------------------------------
            'send command...
            Dim boxType As Boolean
            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
                       True, ePHXcommands.phx_SET_FLOW_SENSOR_19H) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message:   Set Contact Information 
    'Direction: Command: 1A : Response none
    Public Function phxSetContactInfo(ByVal CAddress As Short, ByVal FCP As phxStructContactInfo, _
                                      Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetContactInfo
    End Function

    'PHOENIX FUNCTION
    'Message:   Set FCP Time and Day Schedules 
    '           NOTE: can set only one FCP program 
    '           at a time
    'Direction: Command 1A   : Response None
    Public Function phxSetFCPSchedule(ByVal CAddress As Short, ByVal FCP As phxStructFCPSchedule, _
                            Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetFCPSchedule
        Dim MsgLen As Integer
        Dim Snd(34) As Byte
        Dim SubTotalDayWaterDays As Integer

        Try
            ' Each Snd index plus 8 is the reply offset where phxReportFCPSchedule reads the same
            ' field (for example Snd(0) and Reply(8), Snd(28) and Reply(36)). The trailing numbers
            ' on these lines are those reply positions.
            Snd(0) = FCP.ProgramNo            '8
            Snd(1) = FCP.TimeScheduleType     '9
            ' Every time word is written as two bytes, the GetWordByte False byte first and the
            ' True byte second. Start times 1 to 8 fill Snd(8) to Snd(23).
            Snd(2) = GetWordByte(FCP.RepeatingStartTime, False) '10
            Snd(3) = GetWordByte(FCP.RepeatingStartTime, True) '11
            Snd(4) = GetWordByte(FCP.RepeatingEndTime, False) '12
            Snd(5) = GetWordByte(FCP.RepeatingEndTime, True) '13
            Snd(6) = FCP.RepeatingCycles        '14
            Snd(7) = FCP.SensorNumber           '15
            Snd(8) = GetWordByte(FCP.StartTime1, False) '16
            Snd(9) = GetWordByte(FCP.StartTime1, True) '17
            Snd(10) = GetWordByte(FCP.StartTime2, False)  '18
            Snd(11) = GetWordByte(FCP.StartTime2, True)  '19
            Snd(12) = GetWordByte(FCP.StartTime3, False) '20
            Snd(13) = GetWordByte(FCP.StartTime3, True) '21
            Snd(14) = GetWordByte(FCP.StartTime4, False) '22
            Snd(15) = GetWordByte(FCP.StartTime4, True) '23
            Snd(16) = GetWordByte(FCP.StartTime5, False) '24
            Snd(17) = GetWordByte(FCP.StartTime5, True) '25
            Snd(18) = GetWordByte(FCP.StartTime6, False) '26
            Snd(19) = GetWordByte(FCP.StartTime6, True) '27
            Snd(20) = GetWordByte(FCP.StartTime7, False) '28
            Snd(21) = GetWordByte(FCP.StartTime7, True)  '29
            Snd(22) = GetWordByte(FCP.StartTime8, False) '30
            Snd(23) = GetWordByte(FCP.StartTime8, True) '31
            ' Bytes 24 to 27 sit where the report reply holds start times 9 and 10; this method
            ' always fills them with &HFF.
            Snd(24) = &HFF    '32
            Snd(25) = &HFF    '33
            Snd(26) = &HFF    '34
            Snd(27) = &HFF    '35
            Snd(28) = FCP.DaySchedType          '36
            If FCP.Monday Then SubTotalDayWaterDays = SubTotalDayWaterDays + 1      '37
            If FCP.Tuesday Then SubTotalDayWaterDays = SubTotalDayWaterDays + 2     '37
            If FCP.Wednesday Then SubTotalDayWaterDays = SubTotalDayWaterDays + 4   '37
            If FCP.Thursday Then SubTotalDayWaterDays = SubTotalDayWaterDays + 8    '37
            If FCP.Friday Then SubTotalDayWaterDays = SubTotalDayWaterDays + 16     '37
            If FCP.Saturday Then SubTotalDayWaterDays = SubTotalDayWaterDays + 32   '37
            If FCP.Sunday Then SubTotalDayWaterDays = SubTotalDayWaterDays + 64     '37
            ' The day-of-week word sent is FCP.DOWwaterDays as given; the sum built from the seven
            ' day flags above is not written into Snd.
            Snd(29) = GetWordByte(FCP.DOWwaterDays, False) '39 Set Days Of WeeK
            Snd(30) = GetWordByte(FCP.DOWwaterDays, True)
            Snd(31) = FCP.IntervalLength        '40
            Snd(32) = FCP.IntervalNextWater     '41
            ' Sent as 1 when GlobalAdjustActive is True and 0 otherwise.
            Snd(33) = If(FCP.GlobalAdjustActive = True, 1, 0)  '38
            Snd(34) = FCP.StationDelay    '42
            ' 35 payload bytes plus one gives a length of 36.
            MsgLen = Snd.Length + 1

            '---------------------------------------------------------------

            'send command...

            Dim boxType As Boolean
            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, MsgLen, Snd, Nothing, phxStatus, _
                True, ePHXcommands.phx_SET_FCP_SCHEDULE_1AH) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' This Catch has no Return, so after ExHandler runs the function returns the default
            ' Boolean, False.
            ExHandler.HandleException(ex)
        End Try

    End Function

    'PHOENIX FUNCTION
    '                 Set FCP Runtime for Stations in a Program
    '                 (Note: A Station may appear once per program only)
    'Direction: Command ASC 21  Response None
    '    Byte    Description    
    '    0$15 PHX Command Code 21
    '    1-2 Checksum
    '    3 0 Broadcast Address
    '    4 Byte Count (52, 88, or 64 per Programmable I/O Up to 21 st.
    '    5 $47=’G’ Freeway Message
    '    6    63 PHX Command Code 3Fh
    '    7    Program No.
    '    8    Event No.1
    'Start Event (2 bytes)
    '    9    Runtime Block (2 bytes)
    '10
    '11
    'Note:  use cSeventNo to determine if a runtime block must follow this
    'runtime.
    '56
    '57
    Public Function phxSetFCPRuntimes(ByVal CAddress As Short, ByVal ProgramNo As Byte, _
                            ByVal RT() As phxStructFCPRuntime, _
                            Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetFCPRuntimes
        Dim i, j, start, index As Integer
        Dim Snd() As Byte
        Dim boxType As Boolean
        Try
            ' An empty runtime array returns True without contacting the controller.
            If RT.Length = 0 Then Return True

            '---------------------------------------------------------------
            index = 0
            ' The loop relies on SetPacketSize to allocate Snd for each packet, store that
            ' packet's record count in Snd(2) and move index past the packet; it ends the loop
            ' when no records remain. ProgramNo is written into every packet.
            While SetPacketSize(RT.Length, cQBoxTT, index, Snd)
                Snd(3) = ProgramNo
                ' Each runtime record takes four bytes starting at Snd(4), so record j occupies
                ' Snd(4 + 4j) to Snd(7 + 4j).
                For j = 0 To Snd(2) - 1 '13 stations max in 56 bytes packet
                    ' Because index already points past this packet, subtracting Snd(2) gives the
                    ' first RT element the packet carries. For example, if Snd(2) is 13 and index
                    ' is 13, i runs from 0 to 12. A block event number such as 3 goes out as 1003,
                    ' which phxReportFCPRuntimes turns back into 3 with IsBlock set.
                    i = index - Snd(2) + j  ' i=-(13 - j) + index - 0 (for first packet)
                    'Event No.
                    ' A delay goes out as SET_OFF in the event number; a block adds 1000.
                    ACore.IntToTwoBytes(IIf(RT(i).IsDelay, SET_OFF, IIf(RT(i).IsBlock, RT(i).EventNumber + 1000, RT(i).EventNumber))). _
                    CopyTo(Snd, 4 + (4 * j))
                    'Runtime
                    ' The runtime is written into the second two bytes of the 4-byte record at 6 +
                    ' 4j.
                    ACore.IntToTwoBytes(RT(i).Runtime).CopyTo(Snd, 6 + (4 * j))
                Next
                boxType = DeviceType(CAddress)
                ' The packets are sent in order; the first failure returns False, leaving earlier
                ' packets sent and later ones unsent.
                If Not ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, True, _
                            ePHXcommands.phx_SET_FCP_RUNTIMES_21H) Then

                    Return False
                End If
            End While
            '------------------------------------------------------------------
            Return True
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    '                Set Sensor Operation
    'Direction: Command 4D  : Response none
    Public Function phxSetSensorOperation(ByVal CAddress As Short, ByVal SO As phxStructSensorOperation, _
                Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetSensorOperation
        Dim i As Integer
        ' Room for six entries of three bytes each: the program number, then sensors 1/2, then
        ' sensors 3/4.
        Dim Snd(17) As Byte
        Dim boxType As Boolean
        Try
            For i = 1 To SO.SensorAction.Length
                ' Entries with program number 0 are skipped, so their three bytes stay zero. A
                ' seventh or later entry with a nonzero program would write past Snd, and the
                ' exception path would return False.
                If SO.SensorAction(i - 1).ProgramNumber > 0 Then
                    Snd(((i - 1) * 3)) = SO.SensorAction(i - 1).ProgramNumber 'prog no 
                    ' Two sensor actions share each byte: the first in the high four bits (times
                    ' 16), the second in the low four. For example, actions 2 and 3 give 2 * 16 +
                    ' 3 = 35 (&H23). phxGetSensorOperation splits the bytes the same way. An
                    ' action above 15 can push the byte past 255 and fail the conversion.
                    Snd(((i - 1) * 3) + 1) = SO.SensorAction(i - 1).Sensor1_Action * 16 + SO.SensorAction(i - 1).Sensor2_Action
                    Snd(((i - 1) * 3) + 2) = SO.SensorAction(i - 1).Sensor3_Action * 16 + SO.SensorAction(i - 1).Sensor4_Action
                End If
            Next

            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
                            True, ePHXcommands.phx_SET_SENSOR_ACTION_4DH) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message: Set Global Seasonal Adjustment; 
    '         Message to global seasonally adjust all
    '         stations with active FCP schedules
    'Direction: Command 58H   Response: None
    Public Function phxSetGlobalSeasonAdjust(ByVal CAddress As Short, ByVal SA As Short, _
                Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetGlobalSeasonAdjust
        Dim Snd(1) As Byte
        Dim boxType As Boolean
        Try
            ' The adjustment goes out low byte first: 300 gives 44 and 1. A negative SA gives a
            ' negative Mod result that cannot be stored in a Byte, so the exception path returns
            ' False.
            Snd(0) = SA Mod 256
            Snd(1) = SA \ 256

            '---------------------------------------------------------------
            'send command...
            boxType = DeviceType(CAddress)
            Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
                               True, ePHXcommands.phx_SET_GLOBAL_ADJUST_23H)
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message  STOP STATIONS (AND REMOVE FROM ACTIVE LIST)
    'Direction: Command to ASC 24 : Response: None
    'Byte Description
    '0 $18 PHX Command Code 24
    '1-2 Checksum
    '3 0 Broadcast Address
    '4 Byte Count (4 per Programmable I/O, up to 21 st.)
    '5 $47=’G’ Freeway Message
    '6 $64 PHX Command Code 64h 100
    '7 Stop Option
    '  (l=stop stations in cfmfg and remove from FCPs,
    '   2=remove from FCP but let stations run,
    '   3=stop station and remove from system Event,
    '   4-Reserved, 5 = Stop Runtime Block)
    '   8 Number of Stations in this message(1 to 21)
    '   9 Station 1
    '10 0
    '11 -
    '58 Station 21
    '59 0
    Public Function phxStopandDeleteStations(ByVal CAddress As Short, ByVal SDS As phxStructStopStations, _
                Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxStopandDeleteStations
        Dim Snd() As Byte
        Dim i As Integer
        Dim boxType As Boolean
        Try
            ' Snd is only allocated when there is at least one station. With an empty list,
            ' Snd.Length fails on Nothing and the method returns False through ExHandler.
            If SDS.StationInfo.Length > 0 Then
                ' One count byte plus three bytes per station: with two stations Snd(6) gives 7
                ' bytes.
                ReDim Snd(SDS.StationInfo.Length * 3)
                For i = 1 To SDS.StationInfo.Length
                    ' Each station record holds its stop mode in the first byte and its two-byte
                    ' station number in the next two.
                    Snd((i - 1) * 3 + 1) = SDS.StationInfo(i - 1).Mode
                    ACore.IntToTwoBytes(SDS.StationInfo(i - 1).StationNo).CopyTo(Snd, ((i - 1) * 3) + 2)
                Next
                ' The count byte is written last and needs at most 255 stations to fit in a Byte;
                ' more than that fails the conversion and returns False.
                Snd(0) = SDS.StationInfo.Length
            End If
            '---------------------------------------------------------------
            'send command...
            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
                            True, ePHXcommands.phx_STOP_STATIONS_24H) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message:  Delete One Day Events;
    '          Indicates a time day event that
    '          should be removed from memory
    'Direction: Command 25H   Response: None
    Public Function phxDeleteOneDayEvents(ByVal CAddress As Short, ByVal ETDay As Byte, _
                                          Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxDeleteOneDayEvents
        Dim Snd(0) As Byte 'event time number sent to ASC
        Dim boxType As Boolean
        Try
            Snd(0) = ETDay
            '---------------------------------------------------------------
            'send command...
            boxType = DeviceType(CAddress)
            Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
                           True, ePHXcommands.phx_DELETE_ONE_DAY_SYSEVENTS_25H)
        Catch ex As Exception
            ' This Catch has no Return, so a handled exception leaves the function returning False
            ' by default.
            ExHandler.HandleException(ex)
        End Try

    End Function

    'PHOENIX FUNCTION: 
    'Message:    PURGE LOG
    '            This message is used to purge the selected log from the controllers memory. 
    '            Once a log is purged it can no longer be accessed.
    'Command:     29H
    Public Function phxPurgeLog(ByVal CAddress As Short, _
                                ByVal LogType As enumLogType, _
                                Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxPurgeLog
        Dim Snd() As Byte
        Dim boxType As Boolean
        Dim x As Integer
        Dim bRet As Boolean

        Try
            '---------------------------------------------------------------
            'send command...
            boxType = DeviceType(CAddress)
            'Try to send command 2 times to make sure
            For x = 0 To 1
                ReDim Snd(0)
                Snd(0) = LogType

                bRet = ACore.SendMessage(CMcmdPHXData, CAddress, boxType, _
                            Snd.Length + 1, Snd, Nothing, phxStatus, True, ePHXcommands.phx_PURGE_LOG_28H)

                If bRet = True Then
                    Return True
                Else
                    AccCore.delay_ms(500)
                End If
            Next

            ' Reached only when both attempts failed, so this is False; phxStatus holds whatever
            ' the last SendMessage left in it.
            Return bRet
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message:   RESET CONTROLLER DATA
    '           This message requests that a controller to erase selected portions of its internal 
    '           controller databases from its memory.
    'Command:     2AH
    Public Function phxResetControllerData(ByVal CAddress As Short, ByVal ResetCode As Byte, _
                                        Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxResetControllerData
        '
        Dim Snd(0) As Byte 'event time number sent to ASC
        Dim boxType As Boolean
        Try
            ' A single reset-code byte is the whole payload; which databases a code selects is
            ' decided by the controller.
            Snd(0) = ResetCode
            '---------------------------------------------------------------
            'send command...
            boxType = DeviceType(CAddress)
            Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
                           True, ePHXcommands.phx_RESET_CONTROLLER_DATA_29H)
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message :  Stop Program STOP PROGRAM 
    '           All stations in the program that are not part of another 
    '           still-active program will be deactivated. With the stop program command, 
    '           the program is removed from the active FCP list and all stations with runtimes are deactivated.
    'Command: 2CH      Response: N/A
    Public Function phxStopProgram(ByVal CAddress As Short, ByVal ProgNum As Byte, _
                        Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxStopProgram
        Dim Snd(0) As Byte
        Dim boxType As Boolean
        Try
            ' A single program-number byte is the whole payload.
            Snd(0) = ProgNum
            '---------------------------------------------------------------
            'send command...
            boxType = DeviceType(CAddress)
            Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
                           True, ePHXcommands.phx_STOP_PROGRAM_2BH)
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Direction: Command: 2C   : Response: none
    'Message: Set System Events
    Public Function phxSetSystemEvents(ByVal CAddress As Short, ByVal SE As phxStructSystemEvents, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As _
                    Boolean Implements IPhoenixComm.phxSetSystemEvents
        Dim Snd() As Byte

        Dim i As Integer

        Dim CountPerTime As Integer
        Dim Spot As Integer
        Dim NumOfEvents As Byte
        Dim NumOfMsgs As Byte
        Dim TimeNo As Integer
        Dim Count As Byte
        Dim MsgCount As Integer
        Dim boxType As Boolean

        Try
            '
            NumOfEvents = SE.EventInfo.Length Mod 30
            '
            If NumOfEvents = 0 Then NumOfMsgs = SE.EventInfo.Length \ 30 Else _
                NumOfMsgs = SE.EventInfo.Length \ 30 + 1
            ' Events are split into messages of 30. For example, 65 events give NumOfEvents = 5
            ' and NumOfMsgs = 3: two full messages and a last one carrying 5. Exactly 60 gives
            ' NumOfEvents = 0 and two full messages. With no events NumOfMsgs is 0, nothing is
            ' sent, and True is returned.
            For MsgCount = 1 To NumOfMsgs
                ' A short final message is sized 4 header bytes plus 6 bytes per event; with 5
                ' events that is 34 bytes.
                If MsgCount = NumOfMsgs And Not NumOfEvents = 0 Then
                    ReDim Snd(4 + ((NumOfEvents * 6) - 1))
                    ' &H80 in Snd(1) marks the last message of the series, and earlier messages
                    ' carry 0 there. Snd(2) holds the number of events in this message.
                    Snd(1) = &H80
                    Snd(2) = NumOfEvents

                ElseIf MsgCount = NumOfMsgs Then
                    ReDim Snd(4 + (30 * 6) - 1)
                    Snd(1) = &H80
                    Snd(2) = 30
                ElseIf MsgCount < NumOfMsgs Then
                    ReDim Snd(4 + (30 * 6) - 1)
                    Snd(1) = 0
                    Snd(2) = 30
                End If
                ' The rest of the header is the zero-based message number in Snd(0) and the day in
                ' Snd(3).
                Snd(0) = MsgCount - 1
                Snd(3) = SE.Day
                ' Each event is six bytes starting at Snd(4): start time, station number and
                ' runtime, each split by GetWordByte with the False byte first.
                For Count = 0 To CInt(Snd(2) - 1)
                    ' Maps the slot in this message back to the caller's array. For example, in
                    ' the third message, slot 4 reads SE.EventInfo(4 + 60) = EventInfo(64).
                    TimeNo = Count + (30 * (MsgCount - 1))
                    Snd(4 + (6 * Count)) = GetWordByte(SE.EventInfo(TimeNo).StartTime, False)
                    Snd(5 + (6 * Count)) = GetWordByte(SE.EventInfo(TimeNo).StartTime, True)
                    Snd(6 + (6 * Count)) = GetWordByte(SE.EventInfo(TimeNo).StationNo, False)
                    Snd(7 + (6 * Count)) = GetWordByte(SE.EventInfo(TimeNo).StationNo, True)
                    Snd(8 + (6 * Count)) = GetWordByte(SE.EventInfo(TimeNo).Runtime, False)
                    Snd(9 + (6 * Count)) = GetWordByte(SE.EventInfo(TimeNo).Runtime, True)
                Next

                boxType = DeviceType(CAddress)
                If Not ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
                                        True, ePHXcommands.phx_SET_SYSTEM_EVENTS_2CH) Then Return False
            Next
            Return True
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    ' Message: Report Program Name; 
    '          ASC response to 4AH
    ' Direction: Command (optional) 4A : Response 49	 
    Public Function phxReportProgramName(ByVal CAddress As Short, ByVal progNo As Integer, _
                    ByRef PN As phxStructProgName, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportProgramName

        Dim unicodeConverter As New System.Text.UnicodeEncoding
        ' Holds the one-byte program number. progNo is copied in before the Try, so a value above
        ' 255 raises OverflowException to the caller instead of reaching ExHandler.
        Dim Snd(0) As Byte
        Dim Reply(1) As Byte
        Dim Str As String
        Dim boxtype As Boolean
        'Set program no to access.
        Snd(0) = progNo
        ' The request carries progNo; PN.ProgNo is overwritten afterwards by reply byte 8.
        Try
            boxtype = DeviceType(CAddress)
            ' The length 2 is the one-byte payload plus one, matching the Snd.Length + 1 used
            ' elsewhere.
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxtype, 2, Snd, Reply, phxStatus, True, _
                            ePHXcommands.phx_REPORT_PROGRAM_NAME_49H) Then

                ' The name is 24 bytes of two-byte characters starting at Reply(9), which decodes
                ' to at most 12 characters; Left only bounds the result. Any zero padding stays in
                ' the string and in the phxMessage text.
                Str = unicodeConverter.GetString(Reply, 9, 24)
                PN.ProgName = Left(Str, 12)
                PN.ProgNo = Reply(8)
                RaiseEvent phxMessage("Program " & Reply(8) & ": " & Str)
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
        Return True
    End Function

    'PHOENIX FUNCTION
    'Message: Station Blocks are groups of up to 10 (ASC) or 8 (ACC)
    '         stations that can be scheduled by one event or run 
    '         individually as isolated event. Station Blocks are 
    '         designed to be used with Sequential Rotation events.
    'Direction: Command: 4B : Response 4C ResponseErr
    Public Function phxReportStationBlocks(ByVal CAddress As Short, ByRef BP As phxStructBlockParameters, _
                        Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportStationBlocks
        Dim Snd(0) As Byte
        Dim bretry As Boolean
        Dim Reply(1) As Byte
        Dim Loop1 As Integer

        Dim unicodeConverter As New System.Text.UnicodeEncoding
        Dim Nm() As Byte
        Dim BlockPos As Integer
        Dim GetEnd As Integer
        Dim pos As Integer
        Dim NumOfBlocks As Integer
        Dim boxType As Boolean
        Dim StationNo As Integer
        Dim StationBlock1 As Integer

        Try
            ' The caller must set BP.Count to the number of blocks wanted. Blk is resized to that
            ' count and loses its previous contents; a count of 0 leaves Blk empty, sends nothing
            ' and returns True.
            NumOfBlocks = BP.Count
            Loop1 = 1
            ReDim BP.Blk(NumOfBlocks - 1)
            While Loop1 <= NumOfBlocks
                ' Each request asks for replies starting at block number Loop1, which is 1-based
                ' and always the first block not yet filled.
                Snd(0) = Loop1

                boxType = DeviceType(CAddress)
                If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Reply, phxStatus, True, _
                ePHXcommands.phx_REPORT_STATION_BLOCKS_4BH) Then

                    ' Reply(8) holds how many 45-byte block records follow, starting at Reply(9).
                    ' The layout matches the one phxSetBlockParameters sends.
                    GetEnd = Reply(8)       'ReportNumberOfStations
                    pos = 9                     'offsets for each block report
                    If GetEnd > 0 Then
                        For i As Integer = 0 To (GetEnd - 1)
                            ' Records fill Blk in arrival order: each record goes to slot Loop1 -
                            ' 1, and Loop1 then moves on.
                            BlockPos = Loop1 - 1
                            BP.Blk(BlockPos).BlockID = Reply(pos) 'ReportBlockNo
                            Dim tName As String = unicodeConverter.GetString(Reply, pos + 1, 24)
                            BP.Blk(BlockPos).Name = Left(tName, 12) 'ReportBlockName
                            ' The ten station words sit at pos+25 through pos+44, right after the
                            ' ID byte and the 24-byte name.
                            BP.Blk(BlockPos).Station1 = BytesToWord(Reply, pos + 25)
                            BP.Blk(BlockPos).Station2 = BytesToWord(Reply, pos + 27)
                            BP.Blk(BlockPos).Station3 = BytesToWord(Reply, pos + 29)
                            BP.Blk(BlockPos).Station4 = BytesToWord(Reply, pos + 31)
                            BP.Blk(BlockPos).Station5 = BytesToWord(Reply, pos + 33)
                            BP.Blk(BlockPos).Station6 = BytesToWord(Reply, pos + 35)
                            BP.Blk(BlockPos).Station7 = BytesToWord(Reply, pos + 37)
                            BP.Blk(BlockPos).Station8 = BytesToWord(Reply, pos + 39)
                            BP.Blk(BlockPos).Station9 = BytesToWord(Reply, pos + 41)
                            BP.Blk(BlockPos).Station10 = BytesToWord(Reply, pos + 43)
                            Loop1 = Loop1 + 1
                            pos = pos + 45
                            ' Stops as soon as every requested block is filled, even if the reply
                            ' holds more records.
                            If Loop1 > NumOfBlocks Then Return True
                        Next
                        ' The next request starts at the first unfilled block. For example, with
                        ' Count 7 and five records in the first reply, the second request sends 6.
                        Continue While
                    Else
                        ' A reply with no records ends the read with True; blocks not yet filled
                        ' keep default values.
                        Return True
                    End If
                Else
                    Return False
                End If
            End While
            Return True
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message: Report one program's Fixed Calendar Program time and day
    '         programming parameters (one program at a time)
    'Direction: Request: Command 52 : Response 42 ; no error response available
    'Note: Check Reply for common error to verify valid request to get schedule
    '      (e.g. program number out of range)
    Public Function phxReportFCPSchedule(ByVal CAddress As Short, ByRef FCP As phxStructFCPSchedule, _
                                            Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As _
                                            Boolean Implements IPhoenixComm.phxReportFCPSchedule
        Dim Snd(0) As Byte
        Dim Reply(0) As Byte
        '
        Dim boxType As Boolean
        '
        '
        Try
            ' Only the program number is sent; every other FCP field is overwritten from the
            ' reply.
            Snd(0) = FCP.ProgramNo
            '
            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Reply, phxStatus, True, _
            ePHXcommands.phx_REPORT_FCP_SCHEDULE_42H) Then
                ' Each offset here is the Snd index used by phxSetFCPSchedule plus 8. Start times
                ' 9 and 10, which phxSetFCPSchedule always fills with &HFF, are read from 32 to
                ' 35.
                FCP.ProgramNo = Reply(8)     'ReportProgramNo
                FCP.TimeScheduleType = Reply(9)     'ReportTimeSchedulType
                FCP.RepeatingStartTime = BytesToWord(Reply, 10)  'ReportRepeatingStartTime
                FCP.RepeatingEndTime = BytesToWord(Reply, 12)    'ReportRepeatingEndTime
                FCP.RepeatingCycles = Reply(14)     'ReportRepeatingCycles
                FCP.SensorNumber = Reply(15)

                FCP.StartTime1 = BytesToWord(Reply, 16)     'ReportStartTime1
                FCP.StartTime2 = BytesToWord(Reply, 18)     'ReportStartTime2
                FCP.StartTime3 = BytesToWord(Reply, 20)     'ReportStartTime3
                FCP.StartTime4 = BytesToWord(Reply, 22)    'ReportStartTime4
                FCP.StartTime5 = BytesToWord(Reply, 24)     'ReportStartTime5
                FCP.StartTime6 = BytesToWord(Reply, 26)     'ReportStartTime6
                FCP.StartTime7 = BytesToWord(Reply, 28)     'ReportStartTime7
                FCP.StartTime8 = BytesToWord(Reply, 30)     'ReportStartTime8
                FCP.StartTime9 = BytesToWord(Reply, 32)     'ReportStartTime9
                FCP.StartTime10 = BytesToWord(Reply, 34)    'ReportStartTime10
                FCP.DaySchedType = Reply(36)    'ReportDaySchedType
                FCP.DOWwaterDays = BytesToWord(Reply, 37)
                ' The day flags are taken from the bits of the day-of-week word: 1 is Monday
                ' through 64 is Sunday. For example, a word of 65 (64 + 1) sets only Monday and
                ' Sunday.
                FCP.Monday = (FCP.DOWwaterDays And 1) = 1
                FCP.Tuesday = (FCP.DOWwaterDays And 2) = 2
                FCP.Wednesday = (FCP.DOWwaterDays And 4) = 4
                FCP.Thursday = (FCP.DOWwaterDays And 8) = 8
                FCP.Friday = (FCP.DOWwaterDays And 16) = 16
                FCP.Saturday = (FCP.DOWwaterDays And 32) = 32
                FCP.Sunday = (FCP.DOWwaterDays And 64) = 64
                FCP.IntervalLength = Reply(39)  'ReportIntervalLength 
                FCP.IntervalNextWater = Reply(40)   'ReportIntervalNextWaterDay
                FCP.GlobalAdjustActive = Reply(41)  'ReportFCPGlobalAdjustActive
                FCP.StationDelay = Reply(42)    'ReportStationDelay
            Else
                Return False
            End If
            '---------------------------------------------------------------------
            Return True
        Catch ex As Exception
            ' No Return follows ExHandler here, so a handled exception makes the function return
            ' False by default.
            ExHandler.HandleException(ex)
        End Try

    End Function

    'PHOENIX FUNCITON
    'Message: Report one program's FCP runtime matrix; 
    ' 	       PHX Response to Get FCP Runtimes, PHX Command 4F
    ' Cmd #  :  43H
    Public Function phxReportFCPRuntimes(ByVal CAddress As Short, ByVal ProgramNo As Byte, _
                        ByVal startStationNo As Integer, ByRef PRT() As phxStructFCPRuntime, _
                        Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportFCPRuntimes
        Dim mCntr, mTotStations As Integer
        Dim Snd(1) As Byte
        Dim Reply() As Byte
        Dim boxType As Boolean
        ReDim Reply(0)
        'Get packet for specified Program
        'StartStationNo:1-98 (controller reports 21 stations starting with station specified)
        Dim Offset As Byte = 3  'offsets for starting point in uSensor buffer
        Dim ProgSize As Integer
        Try
            ' The request is the program number plus the station to start the report from.
            Snd(0) = ProgramNo
            Snd(1) = startStationNo

            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Reply, phxStatus, True, _
            ePHXcommands.phx_REPORT_FCP_RUNTIMES_43H) Then
                ' Reply(8) holds the number of runtime records that follow. PRT is resized to that
                ' count, keeping any existing elements, and a count of 0 leaves it empty.
                ProgSize = Reply(8)          'number of packets for chosen program
                mTotStations = Reply(9)
                ReDim Preserve PRT(ProgSize - 1)
                For mCntr = 0 To ProgSize - 1
                    ' Records start at Reply(11) (8 + Offset) and take four bytes each: the event
                    ' word, then the runtime word. For example, record 2 reads its event at 19 and
                    ' its runtime at 21.
                    PRT(mCntr).EventNumber = BytesToWord(Reply, (8 + Offset) + (mCntr * 4))
                    PRT(mCntr).Runtime = BytesToWord(Reply, ((8 + Offset) + (mCntr * 4)) + 2)
                    ' Undoes the block encoding used by phxSetFCPRuntimes: 1003 becomes event 3
                    ' with IsBlock True. A value of exactly 1000 is left as it is.
                    If PRT(mCntr).EventNumber > 1000 Then
                        PRT(mCntr).EventNumber -= 1000
                        PRT(mCntr).IsBlock = True
                    End If
                Next
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message:   REPORT a given controller's system event or calendar events; 
    '           i.e. an asc, exch controller. The events are passed back 13 events at a time. 
    '           The application must track the event order since by design the controller does 
    '           not know the event order without the appropriate dbhead information
    'Direction: Send Command code 30
    Public Function phxReportSystemEvents(ByVal CAddress As Short, ByVal Day As Byte, ByVal StartEv As Byte, _
                        ByRef SE As phxStructSystemEvents, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportSystemEvents
        Dim Reply(0) As Byte
        Dim Snd() As Byte
        Dim Num As Byte
        Dim boxType As Boolean
        Try
            ' The request has four bytes: the day, the starting event as two bytes (GetWordByte
            ' False byte first), then a count of &H32.
            Num = &H32 '50
            ReDim Preserve Snd(3)
            Snd(0) = Day
            Snd(1) = GetWordByte(StartEv, False)
            Snd(2) = GetWordByte(StartEv, True)
            Snd(3) = Num
            boxType = DeviceType(CAddress)
            ' Returns whatever SendMessage reports. SE is not written in this method, and a
            ' handled exception returns False by default.
            Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Reply, phxStatus, True, _
                ePHXcommands.phx_REPORT_SYSTEM_EVENTS_48H)
        Catch ex As Exception
            ExHandler.HandleException(ex)
        End Try
    End Function 'phxReportSystemEvents

    'PHOENIX FUNCTION
    'Message:  GET sensor operation -------
    'Direction: Command: 4C  : Response: 4D ResponseErr
    Public Function phxGetSensorOperation(ByVal CAddress As Short, ByRef cSo As phxStructSensorOperation, _
                            Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxGetSensorOperation
        Dim Snd(0) As Byte
        Dim bretry As Boolean
        Dim Reply(0) As Byte
        Dim cnt As Integer
        Dim Loop1 As Integer
        Dim SensorPos As Integer
        Dim pos As Integer
        Dim NumOfSensors As Integer
        Dim boxType As Boolean
        Dim StationNo As Integer
        Dim StationBlock1 As Integer
        Dim Offset As Integer
        Dim LoopEnd As Integer
        Dim StationOffset As Integer

        Try
            boxType = DeviceType(CAddress)
            ' Unlike the other methods, this one sends raw command &H4C directly instead of
            ' CMcmdPHXData with an ePHXcommands code, and passes False for the last two arguments.
            If ACore.SendMessage(&H4C, CAddress, boxType, 1, Nothing, Reply, _
               phxStatus, False, False) Then
                ' Always resizes to 32 entries, replacing whatever cSo.SensorAction held. Each
                ' entry reads three bytes from index 8 + 3x.
                ReDim cSo.SensorAction(31)
                'Reply 96 Bytes 3 bytes per sensor to recv SensorAction,Sensor1/Sensor2, Sensor3/Sensor4 total 31 Action for Sensor
                'Reply Data start at 8 index
                For x As Integer = 0 To 31
                    cSo.SensorAction(x).ProgramNumber = Reply(8 + (x * 3))
                    ' Splits each shared byte back into its two sensor actions: \ 16 keeps the
                    ' high four bits and And 15 the low four. For example, &H23 gives actions 2
                    ' and 3.
                    cSo.SensorAction(x).Sensor1_Action = Reply(8 + (x * 3) + 1) \ 16
                    cSo.SensorAction(x).Sensor2_Action = Reply(8 + (x * 3) + 1) And 15
                    cSo.SensorAction(x).Sensor3_Action = Reply(8 + (x * 3) + 2) \ 16
                    cSo.SensorAction(x).Sensor4_Action = Reply(8 + (x * 3) + 2) And 15
                Next
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'PROGRAMABLE OFF 2.25.2 (deactivates stations)
    'Start time scheduling with Duration of N number of Days
    'Command: 52H    Response: N/A
    Public Function phxStopIrrigation(ByVal CAddress As Short, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxStopIrrigation
        Dim boxType As Boolean

        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        ' The commands from here to phxForceHeartbeat carry no payload: length 1 and Snd Nothing.
        ' Most have no Try, so an exception raised while sending reaches the caller instead of
        ' ExHandler.
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                           True, ePHXcommands.phx_STOP_IRRIGATION_51H)
    End Function

    'PHOENIX FUNCTION
    'Command: 52H    Response: N/A
    Public Function phxProgrammableOff(ByVal CAddress As Short, ByVal Days As Byte, _
                Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxProgrammableOff
        '
        Dim cLen As Integer = 2
        ' cLen is 2: this one-byte day count plus one. A day count above 255 cannot be passed,
        ' because Days is a Byte.
        Dim Snd(0) As Byte
        Snd(0) = Days
        '---------------------------------------------------------------
        If ACore.SendMessage(CMcmdPHXData, CAddress, DeviceType(CAddress), _
                            cLen, Snd, Nothing, phxStatus, True, ePHXcommands.phx_PROGRAMMABLE_OFF_52H) Then
            Return True
        Else
            Return False
        End If
    End Function

    'PHOENIX FUNCTION
    'Command: 53H    Response: N/A
    Public Function phxSuspendIrrigation(ByVal CAddress As Short, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSuspendIrrigation
        '53H is the only command in PDM 2.25.2 that can NO LONGER be sent
        Dim boxType As Boolean

        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                           True, ePHXcommands.phx_SUSPEND_IRRIGATION_53H)
    End Function

    'PHOENIX FUNCTION
    ' Cancel Programmable Off
    'Command: 54H   Response: none
    Public Function phxCancelProgrammableOff(ByVal CAddress As Short, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxCancelProgrammableOff
        '
        Dim boxType As Boolean
        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                           True, ePHXcommands.phx_CANCEL_PROGRAMMABLE_OFF_54H)
        '
    End Function

    'PHOENIX FUNCTION 
    'CANCEL SUSPEND
    'Command: 55H   Response: N/A
    Public Function phxCancelSuspend(ByVal CAddress As Short, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxCancelSuspend
        Dim boxType As Boolean
        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                                True, ePHXcommands.phx_CANCEL_SUSPEND_55H)
    End Function

    'PHOENIX FUNCTION
    'START FCP From Station From ACC
    'Command: 56H   Response: None
    Public Function phxStartFCPFromStation(ByVal CAddress As Short, ByVal Program As Byte, _
                    ByVal Station As Short, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxStartFCPFromStation
        Dim Snd(2) As Byte
        Dim boxType As Boolean

        Try
            Snd(0) = Program
            ' The payload is three bytes: the program in Snd(0), then the station number as two
            ' bytes in Snd(1) and Snd(2).
            ACore.IntToTwoBytes(Station).CopyTo(Snd, 1)

            '---------------------------------------------------------------
            'send command...
            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, _
               phxStatus, True, ePHXcommands.phx_START_FCP_FROM_STATION_56H) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    ' Set System Event Mode
    'Command: 57H    Response: None
    Public Function phxSetSystemEventMode(ByVal CAddress As Short, _
                Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetSystemEventMode

        Dim boxType As Boolean
        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                           True, ePHXcommands.phx_SET_SYSTEM_EVENT_MODE_57H)
    End Function

    'PHOENIX FUNCTION: 
    'Command: 58H        Response: none
    Public Function phxSetFCPMode(ByVal CAddress As Short, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetFCPMode
        Dim boxType As Boolean
        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                           True, ePHXcommands.phx_SET_FCP_MODE_58H)
    End Function

    'PHOENIX FUNCTION
    'Message:  CLEAR DISPLAY ASC RESPONSE TO 1byte (00H)
    'Direction: Command to ASC 59 : Response: None
    Public Function phxClearDisplay(ByVal CAddress As Short, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxClearDisplay
        Dim boxType As Boolean
        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                           True, ePHXcommands.phx_CLEAR_DISPLAY_59H)

    End Function

    'PHOENIX FUNCTION
    'Message: Set Pause Mode
    'Direction: Command: 5AH 
    Public Function phxSetPauseMode(ByVal CAddress As Short, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxSetPauseMode
        Dim boxType As Boolean
        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                           True, ePHXcommands.phx_SET_PAUSE_MODE_5AH)
    End Function

    'PHOENIX FUNCTION
    'Message: Cancel Pause Mode 5BH
    'Direction: Command: 5BH   Response: none;
    Public Function phxCancelPauseMode(ByVal CAddress As Short, _
                     Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxCancelPauseMode
        Dim boxType As Boolean
        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                           True, ePHXcommands.phx_CANCEL_PAUSE_MODE_5BH)
    End Function

    'PHOENIX FUNCTION
    'Command: 09H    Response: Init
    Public Function phxForceHeartbeat(ByVal CAddress As Short, _
                        Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxForceHeartbeat
        Dim boxType As Boolean

        '---------------------------------------------------------------
        'send command...
        boxType = DeviceType(CAddress)
        Return ACore.SendMessage(CMcmdPHXData, CAddress, boxType, &H1, Nothing, Nothing, phxStatus, _
                           True, ePHXcommands.phx_FORCE_HEARTBEAT_09H)
    End Function

    'PHOENIX FUNCTION
    'Message: START STATION
    '           Command: Start Station With Run Time Cmd #: 5CH
    'Command: 5CH Response: N/A
    Public Function phxStartStation(ByVal CAddress As Short, ByVal Device As Short, _
            ByVal RunTime As Short, Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxStartStation
        Dim Snd(3) As Byte
        Dim boxType As Boolean

        Try
            ' The payload is four bytes: the device number in Snd(0) and Snd(1), then the runtime
            ' in Snd(2) and Snd(3).
            ACore.IntToTwoBytes(Device).CopyTo(Snd, 0)
            ACore.IntToTwoBytes(RunTime).CopyTo(Snd, 2)

            '---------------------------------------------------------------
            'send command...
            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
               True, ePHXcommands.phx_START_STATION_5CH) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message: Start FCP from a step From ACC
    ' Command:    5DH   Response:  none
    Public Function phxStartFCPFromStep(ByVal CAddress As Short, ByVal ProgNum As Byte, _
                    ByVal EventNo As Byte, _
                    Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxStartFCPFromStep
        '
        Dim Snd(1) As Byte
        Dim boxType As Boolean
        Try
            Snd(0) = ProgNum
            ' The payload is the program number followed by the event to start from; EventNo is a
            ' Byte, so this test only matches 0.
            If EventNo <= 0 Then
                Snd(1) = 0
            Else
                Snd(1) = EventNo
            End If

            '---------------------------------------------------------------
            'send command...

            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Nothing, phxStatus, _
                True, ePHXcommands.phx_START_FCP_FROM_STEP_5DH) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message: Report 80 Active Stations
    'Direction: Command: 5FH response 71
    Public Function phxReportActiveStations(ByVal CAddress As Short, ByRef aSta As phxStructActiveStations, _
                        Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportActiveStations
        Dim i As Byte
        Dim Reply(0) As Byte
        Dim boxType As Boolean

        Try
            boxType = DeviceType(CAddress)

            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, 1, Nothing, Reply, phxStatus, _
            True, ePHXcommands.phx_REPORT_ACTIVE_STATIONS_71H) Then                       'Send actual cmd to unit/ACC

                ' Reply layout: a three-byte time stamp at 8 to 10, the mode and alarm block from
                ' 11, the station count at 19, then one station byte each from 20.
                aSta.TimeStamp = ACore.ThreeBytesToInt(Reply, 8)                'ReportTimeStamp
                ' Uses the same parser as phxReportModeAlarms, but from offset 11 instead of 8,
                ' because the time stamp comes first in this reply.
                aSta.ModeAlarm = phxReportModeAlarms_fromReply(Reply, 11)                 'ReportModeAlarms
                aSta.StationCount = Reply(19)
                ' Always allocates 80 slots. Slots past StationCount stay zero, and a count above
                ' 80 fails the copy; that exception path returns False by default.
                ReDim aSta.ActiveStations(79)
                ' i is a Byte, so a count of 0 skips the loop. Station k is read from Reply(19 +
                ' k).
                For i = 1 To aSta.StationCount
                    aSta.ActiveStations(i - 1) = Reply(19 + i)
                Next
                '---------------------------------------------------------------------

                Return True

            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
        End Try
    End Function
    '----------------------------------------------------------------------------------------------------------------
    'PHOENIX FUNCTION:
    ' Message: Report Mode Alarms
    ' Direction: Command: 61H response 73 ResponseErr
    Public Function phxReportModeAlarms(ByVal CAddress As Short, _
            ByRef MA As phxStructModeAlarms, _
            Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportModeAlarms

        Dim Reply(0) As Byte
        Dim boxType As Boolean
        Try
            boxType = DeviceType(CAddress)

            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, 1, Nothing, Reply, phxStatus, _
            True, ePHXcommands.phx_REPORT_MODE_ALARMS_73H) Then                       'Send actual cmd to unit/ACC
                ' The whole mode and alarm structure comes from the reply starting at index 8 and
                ' replaces MA.
                MA = phxReportModeAlarms_fromReply(Reply, 8)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
        End Try
    End Function
    'PHOENIX FUNCTION
    'Message: Report one Controller Log per command
    'DIRECTION: Command 74H    Response 7D
    Public Function phxReportLogs(ByVal CAddress As Short, _
        ByVal LogType As Byte, _
        Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean

        ' Chooses a log reader by type: 1 controller, 2 station, 3 alarm. The array argument is
        ' Nothing, so the decoded records are not handed back and the caller gets only the success
        ' flag. Any other type returns False without sending anything.
        Select Case LogType
            Case 1
                Return phxReportControllerLogs(CAddress, LogType, Nothing, phxStatus)
            Case 2
                Return phxReportStationLogs(CAddress, LogType, Nothing, phxStatus)
            Case 3
                Return phxReportAlarmLogs(CAddress, LogType, Nothing, phxStatus)
        End Select
    End Function

    'PHOENIX FUNCTION
    'Message: Report one Controller Log per command
    'DIRECTION: Command 74H    Response 7D
    Public Function phxReportControllerLogs(ByVal CAddress As Short, _
        ByVal Logtype As Byte, _
        ByRef CL() As phxStructControllerEventLog, _
        Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportControllerLogs
        Dim i, j, m As Integer
        Dim Reply(1) As Byte    'Reply data for 9 bytes = 8 bytes Header Resposne ...No data
        Dim Snd(0) As Byte
        Dim p As Integer
        Dim pos As Integer
        Dim boxType As Boolean
        Dim StationNo As Integer
        Dim NumOfRecords As Integer

        Dim dTemp As DateTime
        Dim TwoBytes As Integer    'TwoBytes is not really two bytes, but instead 15 bit field
        Dim days As Integer
        Dim baseDate As DateTime
        Dim addedDate As DateTime

        ' m counts records across every batch, starting at 1, so CL(m - 1) is always the next free
        ' slot, even after the array has grown.
        m = 1
        Try
            ' Drains the log in batches: request, decode, purge, then request again. The loop ends
            ' only with a reply holding no records (True), or with a failed send or purge (False).
            ' Records already decoded stay in CL either way.
            While True
                Snd(0) = Logtype
                boxType = DeviceType(CAddress)
                If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Reply, phxStatus, True, _
                ePHXcommands.phx_REPORT_LOGS_74H) Then
                    ' Reply(9) holds this batch's record count. Records start at Reply(10) and are
                    ' 14 bytes each.
                    NumOfRecords = Reply(9)    'NumorRecordsINMsg
                    If NumOfRecords = 0 Then Return True

                    ' The first batch allocates CL and later batches extend it, keeping earlier
                    ' records. A caller passing a non-empty CL gets the new records after its own.
                    If CL Is Nothing Then
                        ReDim CL(NumOfRecords - 1)
                    Else
                        ReDim Preserve CL(CL.Length + NumOfRecords - 1)
                    End If

                    pos = 10
                    For i = 0 To NumOfRecords - 1
                        p = m - 1
                        CL(p).EventDate = LogBytesToDate(Reply, pos) 'Activity Date Time 6 Bytes start at index=10 from the Reply packet
                        CL(p).Description = Reply(pos + 6)

                        Select Case CL(p).Description
                            Case enumSystemEventLog.CustomManualProgramResetByCentral
                                'Program number and other data
                                TwoBytes = ACore.TwoBytesToInt(Reply, pos + 12)
                                ' Program number is the low five bits (0 to 31) of the word at
                                ' pos+12; this reader does not add 1.
                                CL(p).ProgramNo = TwoBytes And &H1F 'Program Number
                            Case enumSystemEventLog.FCPResetByCentral
                                TwoBytes = ACore.TwoBytesToInt(Reply, pos + 12)
                                CL(p).ProgramNo = TwoBytes And &H1F      'Program Number

                            Case enumSystemEventLog.TimeDateChangedByUser
                                ' For date changes, the word at pos+10 counts days with 1 meaning
                                ' 1 January 2000, and the word at pos+12 is stored unchanged as
                                ' MAMTime. For example, day value 366 gives 365 days after the
                                ' base, which is 31 December 2000.
                                TwoBytes = ACore.TwoBytesToInt(Reply, pos + 12)   'get date
                                days = ACore.TwoBytesToInt(Reply, pos + 10) - 1   'integer = 11 bits
                                dTemp = New DateTime(2000, 1, 1)
                                baseDate = dTemp
                                addedDate = baseDate.AddDays(days)
                                CL(p).ChangedTime = addedDate
                                CL(p).MAMTime = TwoBytes

                            Case enumSystemEventLog.TimeDateChangedByCentral
                                TwoBytes = ACore.TwoBytesToInt(Reply, pos + 12)
                                days = ACore.TwoBytesToInt(Reply, pos + 10) - 1   'integer = 11 bits
                                baseDate = New DateTime(2000, 1, 1)
                                dTemp = baseDate
                                addedDate = dTemp.AddDays(days)
                                CL(p).ChangedTime = addedDate
                                CL(p).MAMTime = TwoBytes
                        End Select

                        m = m + 1
                        pos = pos + 14
                    Next
                    ' Purges with SystemEvents_1 whatever Logtype was requested, so the next
                    ' request returns the records that follow.
                    If Not phxPurgeLog(CAddress, enumLogType.SystemEvents_1) Then Return False
                Else
                    Return False
                End If
            End While
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message: Report Station Logs from one controller
    'Direction: Command 74H    Response 7D
    Public Function phxReportStationLogs(ByVal CAddress As Short, _
        ByVal Logtype As Byte, _
        ByRef SL() As phxStructStationEventLog, _
        Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportStationLogs

        Dim i, j, m As Integer
        Dim addonInfo As Integer
        Dim Reply(1) As Byte    'Reply data for 9 bytes = 8 bytes Header Resposne ...No data
        Dim Snd(0) As Byte
        Dim p As Integer
        Dim pos As Integer
        Dim boxType As Boolean
        Dim StationNo As Integer
        Dim NumOfRecords As Integer
        Dim invalidFields As InvalidStationLogFields
        Dim markedFields As New List(Of String)
        ' m numbers records across batches, starting at 1. It selects the slot in SL and is also
        ' the record number written to the log.
        m = 1

        Try

            While True
                Snd(0) = Logtype
                boxType = DeviceType(CAddress)
                If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Reply, phxStatus, True, _
                ePHXcommands.phx_REPORT_LOGS_74H) Then
                    NumOfRecords = Reply(9)    'NumorRecordsINMsg
                    If NumOfRecords = 0 Then
                        Return True
                    End If

                    If SL Is Nothing Then
                        ReDim SL(NumOfRecords - 1)
                    Else
                        ReDim Preserve SL(SL.Length + NumOfRecords - 1)
                    End If

                    pos = 10
                    ' markedFields is cleared once per record.
                    For i = 0 To NumOfRecords - 1
                        p = m - 1
                        markedFields.Clear()

                        ' Each record starts valid. Every field below is decoded in its own Try,
                        ' so one bad field marks the record invalid and records its name without
                        ' stopping the rest. invalidFields is only ever OR-ed into, so it collects
                        ' flags from all records in the call.
                        SL(p).IsValid = True
                        Try
                            SL(p).EventDate = LogBytesToDate(Reply, pos) 'Activity Date Time 6 Bytes start at index=10 from the Reply packet
                        Catch ex As Exception
                            SL(p).IsValid = False
                            invalidFields = invalidFields Or InvalidStationLogFields.InvalidEventDate
                            markedFields.Add(InvalidStationLogFields.InvalidEventDate.ToString)
                        End Try

                        Try
                            SL(p).Description = Reply(pos + 6)
                        Catch ex As Exception
                            SL(p).IsValid = False

                            invalidFields = invalidFields Or InvalidStationLogFields.InvalidDescription
                            markedFields.Add(InvalidStationLogFields.InvalidDescription.ToString)
                        End Try

                        Try
                            SL(p).Station = ACore.TwoBytesToInt(Reply, pos + 8)
                        Catch ex As Exception
                            SL(p).IsValid = False

                            invalidFields = invalidFields Or InvalidStationLogFields.InvalidStation
                            markedFields.Add(InvalidStationLogFields.InvalidStation.ToString)
                        End Try

                        Try
                            SL(p).RunTime = ACore.TwoBytesToInt(Reply, pos + 10)
                            ' A runtime above 21600 is kept but marks the record invalid.
                            If SL(p).RunTime > 21600 Then
                                SL(p).IsValid = False
                                invalidFields = invalidFields Or InvalidStationLogFields.InvalidRuntime
                                markedFields.Add(InvalidStationLogFields.InvalidRuntime.ToString)
                            End If
                        Catch ex As Exception
                            SL(p).IsValid = False

                            invalidFields = invalidFields Or InvalidStationLogFields.InvalidRuntime
                            markedFields.Add(InvalidStationLogFields.InvalidRuntime.ToString)
                        End Try


                        Try
                            addonInfo = ACore.TwoBytesToInt(Reply, pos + 12)
                        Catch ex As Exception
                            SL(p).IsValid = False
                            invalidFields = invalidFields Or InvalidStationLogFields.InvalidEventID
                            markedFields.Add(InvalidStationLogFields.InvalidEventID.ToString)
                        End Try

                        Try
                            ' The word at pos+12 packs three fields. For example, &H0845: program
                            ' is (&H45 And &H1F) + 1 = 6, mode is (&H0845 And &H3F0) \ 32 = 64 \
                            ' 32 = 2, and block is (&H0845 And &H7C00) / 1024 = 2048 / 1024 = 2.
                            ' Unlike the controller and alarm log readers, this one adds 1 to the
                            ' program number.
                            SL(p).ProgramNo = (addonInfo And &H1F) + 1
                        Catch ex As Exception
                            SL(p).IsValid = False
                            invalidFields = invalidFields Or InvalidStationLogFields.InvalidProgram
                            markedFields.Add(InvalidStationLogFields.InvalidProgram.ToString)
                        End Try

                        Try
                            ' The mask keeps bits 4 to 9, but dividing by 32 drops bit 4, so
                            ' ModeID comes from bits 5 to 9.
                            SL(p).ModeID = ((addonInfo And &H3F0) \ 32)
                        Catch ex As Exception
                            SL(p).IsValid = False
                            invalidFields = invalidFields Or InvalidStationLogFields.InvalidModeID
                            markedFields.Add(InvalidStationLogFields.InvalidModeID.ToString)
                        End Try

                        Try
                            If SL(p).Station <= 500 Then
                                ' The block number is taken only for stations up to 500; the
                                ' masked value is a multiple of 1024, so this division is exact.
                                ' Other stations get -1.
                                SL(p).BlockNo = (addonInfo And &H7C00) / 1024
                            Else
                                SL(p).BlockNo = -1
                            End If
                        Catch ex As Exception
                            SL(p).IsValid = False
                        End Try

                        ' Block 0 is normalised to -1, so -1 is the single "no block" value for
                        ' callers.
                        If SL(p).BlockNo = 0 Then SL(p).BlockNo = -1
                        If SL(p).BlockNo > 64 Then SL(p).BlockNo = -1

                        'Log out the marked fields
                        Try
                            ' Only invalid records are logged: a marker line, then the names of
                            ' the failed fields. Logging failures go to ExHandler and do not stop
                            ' the batch.
                            If Not SL(p).IsValid Then
                                WriteToLog("STATION EVENT LOG MARKER", False)
                                If markedFields.Count > 0 Then
                                    Dim mf As String = Join(markedFields.ToArray, ",")
                                    WriteToLog("MARKED FIELDS FOR RECORD (" & m & ") = " & mf, False)
                                End If
                            End If
                        Catch ex As Exception
                            ExHandler.HandleException(ex)
                        End Try

                        m = m + 1
                        pos = pos + 14
                    Next
                    ' Purges DeviceEvents_2 so that the next request returns the records that
                    ' follow; a failed purge ends the read with False.
                    If Not phxPurgeLog(CAddress, enumLogType.DeviceEvents_2) Then
                        Return False
                    End If
                Else
                    Return False
                End If
            End While
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function
    'PHOENIX FUNCITON
    Public Function phxReportAlarmLogs(ByVal CAddress As Short, _
         ByVal Logtype As Byte, _
         ByRef AL() As phxStructAlarmEventLog, _
         Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportAlarmLogs

        Dim i, j, m As Integer
        Dim addonInfo As Integer
        Dim Reply(1) As Byte
        Dim Snd(0) As Byte
        Dim p As Integer
        Dim pos As Integer
        Dim boxType As Boolean
        Dim StationNo As Integer
        Dim NumOfRecords As Integer
        m = 1
        Try
            While True
                Snd(0) = Logtype
                boxType = DeviceType(CAddress)
                If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, Snd.Length + 1, Snd, Reply, phxStatus, True, _
                ePHXcommands.phx_REPORT_LOGS_74H) Then
                    NumOfRecords = Reply(9)    'NumorRecordsINMsg
                    If NumOfRecords = 0 Then Return True
                    If AL Is Nothing Then
                        ReDim AL(NumOfRecords - 1)
                    Else
                        ReDim Preserve AL(AL.Length + NumOfRecords - 1)
                    End If

                    pos = 10
                    For i = 0 To NumOfRecords - 1

                        p = m - 1
                        ' A record is decoded only if the reply reaches at least index pos+11.
                        ' Otherwise a debug note is written and the slot keeps default values,
                        ' while m and pos still advance.
                        If Reply.Length > (pos + 11) Then
                            AL(p).EventDate = LogBytesToDate(Reply, pos)
                            AL(p).Description = Reply(pos + 6)
                            AL(p).Reason = Reply(pos + 7)
                            AL(p).StationNo = ACore.TwoBytesToInt(Reply, pos + 8)

                            addonInfo = ACore.TwoBytesToInt(Reply, pos + 12)
                            ' Program is the low five bits of the word at pos+12, and ModeID comes
                            ' from bits 5 to 9, as in the station log. BlockNo starts at -1 and is
                            ' only replaced for station-related alarms.
                            AL(p).ProgramNo = addonInfo And &H1F    'program number

                            AL(p).ModeID = ((addonInfo And &H3F0) \ 32) '2^5 ... MODE ID
                            AL(p).BlockNo = -1
                            Select Case AL(p).Description
                                Case enumAlarmEventLog.RTCFault

                                ' For these alarms the block comes from bits 10 to 14 of the word
                                ' at pos+12, but only for stations up to 98; higher station
                                ' numbers keep -1.
                                Case enumAlarmEventLog.MissedIrrigation, enumAlarmEventLog.StationFault, enumAlarmEventLog.StationDecoderFailure
                                    If AL(p).StationNo <= 98 Then
                                        AL(p).BlockNo = (addonInfo And &H7C00) / 1024  '2^10;//;Block Number
                                    Else
                                        AL(p).BlockNo = -1
                                    End If

                                Case enumAlarmEventLog.SensorStateChanged
                                    ' The whole word becomes SensorType only when it is 5 or less;
                                    ' larger values leave SensorType unchanged.
                                    If addonInfo <= 5 Then
                                        AL(p).SensorType = addonInfo
                                    End If

                                Case enumAlarmEventLog.SensorDecoderFault
                                    ' For sensor decoder faults the whole word at pos+12 replaces
                                    ' the five-bit program number set above.
                                    AL(p).ProgramNo = addonInfo
                            End Select

                            If AL(p).BlockNo = 0 Then AL(p).BlockNo = -1
                            If AL(p).BlockNo > 64 Then AL(p).BlockNo = -1
                        Else
                            Dim h As New L337Toolkit.UnexpectedExceptionHandler("ACCComServer")
                            h.WriteToDebugFile("Byte array size too small!")
                        End If

                        m = m + 1
                        pos = pos + 14

                    Next
                    ' Purges AlarmEvents_3 before asking for the next batch, as the other two log
                    ' readers do for their own types.
                    If Not phxPurgeLog(CAddress, enumLogType.AlarmEvents_3) Then
                        Return False
                    End If
                Else
                    Return False
                End If
            End While
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message: Report current flow
    'Direction: Command 79H
    Public Function phxReportFlow(ByVal CAddress As Short, ByRef CurrentFlow As Integer, _
                Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportFlow
        Dim Reply(0) As Byte
        Dim boxType As Boolean
        Try
            boxType = DeviceType(CAddress)
            If ACore.SendMessage(CMcmdPHXData, CAddress, boxType, 1, Nothing, Reply, phxStatus, _
                True, ePHXcommands.phx_REPORT_FLOW_79H) Then
                ' The four-byte value at index 8 is in tenths. Dividing by 10 and storing the
                ' result in an Integer rounds to the nearest whole number, with halves going to
                ' the even one: 1234 gives 123, and 125 gives 12.
                CurrentFlow = ACore.FourBytesToInt(Reply, 8) / 10
                RaiseEvent phxMessage("Flow: " & CurrentFlow.ToString)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function

    'PHOENIX FUNCTION
    'Message: Report firmware and module versions
    'Direction: Command 0AH
    Public Function phxReportVersion(ByVal CAddress As Short, ByRef vER As phxStructVersion, _
                Optional ByRef phxStatus As phxCommErrors = phxCommErrors.NoError) As Boolean Implements IPhoenixComm.phxReportVersion
        Dim bRet As Boolean
        Dim Reply() As Byte
        Dim boxType As Boolean
        Dim NumOfModules As Integer
        Dim i As Integer
        Try
            ' Reply starts with three elements; the reads below from index 8 rely on SendMessage
            ' returning the full version reply.
            ReDim Reply(2)
            boxType = DeviceType(CAddress)
            bRet = ACore.SendMessage(CMcmdPHXData, CAddress, boxType, 1, Nothing, Reply, phxStatus, _
                True, ePHXcommands.phx_REPORT_VERSIONS_0AH)
            If bRet Then
                vER.FirmwareVersion = ACore.TwoBytesToInt(Reply, 8)
                vER.EngineeringRevision = Reply(10)
                ' Module records follow the firmware word (index 8 to 9) and engineering revision
                ' (index 10), four bytes each from index 11. For example, a 21-byte reply gives
                ' (21 - 13) \ 4 = 2 modules, at 11 to 14 and 15 to 18. A 14-to-16-byte reply gives
                ' an empty ModuleInfo, and a shorter reply leaves ModuleInfo unchanged.
                If Reply.Length >= 14 Then
                    NumOfModules = (Reply.Length - 13) \ 4
                    ReDim vER.ModuleInfo(NumOfModules - 1)
                    For i = 0 To vER.ModuleInfo.Length - 1
                        ' The first byte of each module record holds the module type in its high
                        ' four bits and the slot in its low four. For example, &H31 is type 3 in
                        ' slot 1. The version word and engineering revision follow.
                        vER.ModuleInfo(i).ModType = Reply(11 + i * 4) \ 16
                        vER.ModuleInfo(i).SlotNumber = Reply(11 + i * 4) And 15
                        vER.ModuleInfo(i).ModVersion = BytesToWord(Reply, 11 + i * 4 + 1)
                        vER.ModuleInfo(i).ModEngRev = Reply(11 + i * 4 + 3)
                    Next
                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex)
            Return False
        End Try
    End Function
#End Region
End Class
#End If
