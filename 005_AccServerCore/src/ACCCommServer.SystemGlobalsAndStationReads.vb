' Builds controller commands for system globals, program resets, seasonal adjust, station
' stop/delete, log purge, custom manual programs and event queries, and reads back globals,
' station, SSG, pump/master valve and flow sensor settings. Each method packs a byte payload and
' picks long addressing with blnIsSpecificStation. It then passes the payload to
' ACore.SendMessage, and read methods decode fields from fixed indexes of the reply, starting at
' index 8. Hand-split 16-bit values go low byte first, using UNUSED_STATION as the base.
' Unexpected exceptions go to the shared UnexpectedException handler, and the method then returns
' False.
Option Strict Off
Option Explicit On

Imports L337Toolkit
Imports AccServerCore.AccCoreFramework

Partial Public Class ACCCommServer
    Inherits CommServerBase

    'declare a event to notify whoever wants to listen.

    Friend UnexpectedException As UnexpectedExceptionHandler

#Region "Get/Set System Globals"

    ''' <summary>
    ''' Packs the globals into a fixed 19-byte payload. Indexes 0–6 hold the time and date, 7–8 the
    ''' day-change hours, 9 a flag byte, 10–13 the ETAP and response fields, 14–15 the seasonal
    ''' adjust, and 16–18 the stack and SSG settings. The reply is not read, so success means only
    ''' that SendMessage reported success.
    ''' </summary>
    Public Function SetSystemGlobals(ByVal CAddress As Short, ByVal SG As structEventModeGlobals, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        ' 16 bytes + 3 = 19
        Dim TData(18) As Byte
        Dim LongAddress As Boolean

        Try
            TData(0) = CByte(DateAndTime.Hour(SG.CurrentDate))
            TData(1) = CByte(DateAndTime.Minute(SG.CurrentDate))
            TData(2) = CByte(DateAndTime.Second(SG.CurrentDate))
            TData(3) = CByte(Month(SG.CurrentDate))
            TData(4) = CByte(Microsoft.VisualBasic.DateAndTime.Day(SG.CurrentDate))
            ' The year is split into a low part at index 5 and a high part at index 6, using the
            ' same base that GetSystemGlobals uses to rebuild 16-bit values.
            TData(5) = CByte(Year(SG.CurrentDate) Mod UNUSED_STATION)
            TData(6) = CByte(Year(SG.CurrentDate) \ UNUSED_STATION)
            TData(7) = SG.DayChangeHour
            TData(8) = SG.FCPDayChangeHour
            ' Flag bits are bit 0 for 24-hour mode, bit 1 for daylight saving, bit 2 for metric
            ' and bit 3 for event mode; 24-hour plus metric gives 1 + 4 = 5. GetSystemGlobals
            ' decodes byte 22 of its reply with the same masks.
            TData(9) = CByte(IIf(SG.TwentyFourHourMode, 1, 0) * &H1 + IIf(SG.UseDaylightSaving, 1, 0) * &H2 + IIf(SG.UseMetric, 1, 0) * &H4 + IIf(SG.UseEventMode, 1, 0) * &H8)
            TData(10) = SG.CurrentETAPDay
            TData(11) = SG.MaxETAPDay
            TData(12) = CByte(SG.ResponseMode)
            TData(13) = SG.ReportInterval
            ' The seasonal adjust fills indexes 14 and 15, so it must stay a value that
            ' ConvertValueToHiLoByte turns into exactly two bytes.
            ACore.ConvertValueToHiLoByte(SG.GlobalSeasonalAdjust).CopyTo(TData, 14)
            TData(16) = CByte(SG.StackMode)
            TData(17) = SG.StackThreshold
            TData(18) = SG.SSGThreshold

            LongAddress = blnIsSpecificStation(CAddress)

            ' The length argument is the payload length plus one (20 here); read commands with no
            ' payload pass 1.
            If ACore.SendMessage(eACCcommands.SET_GLOBALS_01H, CAddress, LongAddress, TData.Length + 1, TData, , AccStatus) = True Then
                SetSystemGlobals = True
            Else
                SetSystemGlobals = False
            End If
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            SetSystemGlobals = False
        End Try
    End Function

    ''' <summary>
    ''' On success every field of the globals structure is overwritten from the reply. A reply too
    ''' short for index 34 lands in the IndexOutOfRangeException handler, which returns False with
    ''' the structure partly filled. Overflow from a conversion returns False without going to the
    ''' exception handler.
    ''' </summary>
    Public Function GetSystemGlobals(ByVal CAddress As Short, ByRef SG As structEventModeGlobals, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim RData(1) As Byte  ' store contents global data from ACC controller
        Dim LongAddress As Boolean

        Try
            LongAddress = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(eACCcommands.GET_GLOBALS_02H, CAddress, LongAddress, 1, , RData, AccStatus) = True Then
                Try
                    ' Firmware version (8–9), station count (11–12) and, below, seasonal adjust
                    ' (29–30) are rebuilt low byte first, as low + high × UNUSED_STATION.
                    SG.FirmwareVersion = CInt(RData(8)) + CInt(RData(9)) * UNUSED_STATION
                    SG.EngineeringRevision = CInt(RData(10))
                    SG.NumberOfStations = CInt(RData(11)) + CInt(RData(12)) * UNUSED_STATION

                    ' pull the datetime out of the message and add it to the SG object
                    Dim cDateTime As Date = TranslateTimeAndDateForLogs(RData, 13)
                    ' TranslateTimeAndDateForLogs reads the date and time from index 13 onward,
                    ' and the scalar fields resume at index 20.
                    SG.CurrentDate = cDateTime

                    RaiseEvent Message("Get Sys Globals: CONTROLLER TIME = " & cDateTime.ToLongTimeString)
                    ' DoEvents lets UI handlers for the Message event run before decoding
                    ' continues on this thread.
                    Application.DoEvents()

                    SG.DayChangeHour = CByte(RData(20))
                    SG.FCPDayChangeHour = CByte(RData(21))
                    SG.TwentyFourHourMode = CBool(RData(22) And 1)
                    SG.UseDaylightSaving = CBool(RData(22) And 2)
                    SG.UseMetric = CBool(RData(22) And 4)
                    SG.UseEventMode = CBool(RData(22) And 8)
                    SG.CurrentETAPDay = CByte(RData(23))
                    SG.MaxETAPDay = CByte(RData(24))
                    SG.ResponseMode = CType(RData(25), enumResponseMode)
                    SG.ReportInterval = CByte(RData(26))
                    SG.SuspendMode = CBool(RData(27) And 1)
                    SG.PauseMode = CBool(RData(27) And 2)
                    ' Masking with 4 without shifting stores 0 or 4, not 0 or 1.
                    SG.SensorDecAlarmsOn = CByte(RData(27) And 4)
                    ' Byte 28 holds the shutdown day count in its low five bits (0–31) and the
                    ' active flag in bit 5 (value 32).
                    SG.ProgrammedShutdownDays = CByte(RData(28) And 31)
                    SG.ProgrammedShutdownActive = CBool(RData(28) And 32)
                    SG.GlobalSeasonalAdjust = CInt(RData(29)) + CInt(RData(30)) * UNUSED_STATION
                    SG.StackMode = CType(RData(31), enumControllerMode)
                    SG.StackThreshold = CByte(RData(32))
                    SG.SSGThreshold = CByte(RData(33))
                    ' Dial byte value 15 sets ControllerDialOff, and the same byte is also cast to
                    ' the dial position enum.
                    SG.ControllerDialOff = (RData(34) = 15)
                    SG.DialPosition = CType(RData(34), enumDialPosition)
                    GetSystemGlobals = True
                Catch ex As System.IndexOutOfRangeException
                    GetSystemGlobals = False
                Catch ex As Exception
                    GetSystemGlobals = False
                End Try
            Else
                GetSystemGlobals = False
            End If

        Catch ex As OverflowException
            GetSystemGlobals = False
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            GetSystemGlobals = False
        End Try
    End Function

    ''' <summary>
    ''' Sends the program byte as given, without the minus-one adjustment that SetCustomManual
    ''' applies to its program number, and returns SendMessage's result directly.
    ''' </summary>
    Public Function ResetProgramDefaults(ByVal CAddress As Short, ByVal Program As Byte, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim TD(0) As Byte
        Dim LongAddress As Boolean

        Try
            TD(0) = Program
            LongAddress = blnIsSpecificStation(CAddress)

            ResetProgramDefaults = ACore.SendMessage(eACCcommands.SET_RESET_PROG_22H, CAddress, LongAddress, TD.Length + 1, TD, , AccStatus)
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            ResetProgramDefaults = False
        End Try
    End Function

    ''' <summary>
    ''' Splits the adjust into low byte then high byte. A negative value gives a negative remainder,
    ''' and CByte then throws; the handler catches it and the method returns False without sending.
    ''' </summary>
    Public Function SetGlobalSeasonalAdjust(ByVal CAddress As Short, ByVal SA As Short, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim TD(1) As Byte
        Dim LongAddress As Boolean

        Try
            TD(0) = CByte(SA Mod UNUSED_STATION)
            TD(1) = CByte(SA \ UNUSED_STATION)
            LongAddress = blnIsSpecificStation(CAddress)

            SetGlobalSeasonalAdjust = ACore.SendMessage(eACCcommands.SET_SEAS_ADJ_23H, CAddress, LongAddress, TD.Length + 1, TD, , AccStatus)

        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            SetGlobalSeasonalAdjust = False
        End Try
    End Function

    ''' <summary>
    ''' The payload is a count byte followed by one 3-byte record per station: a mode byte, then the
    ''' zero-based station number as two bytes. For two stations the array is 7 bytes, with the
    ''' second record at indexes 4–6.
    ''' </summary>
    Public Function StopandDeleteStations(ByVal CAddress As Short, ByVal SDS As structStopandDeleteStations, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim TData() As Byte
        Dim I As Integer
        Dim LongAddress As Boolean

        Try
            If SDS.StationInfo.Length > 0 Then
                ' ReDim with an upper bound of count × 3 gives count × 3 + 1 bytes, leaving index
                ' 0 free for the count written after the loop.
                ReDim TData(SDS.StationInfo.Length * 3)
                For I = 1 To SDS.StationInfo.Length
                    TData((I - 1) * 3 + 1) = CByte(SDS.StationInfo(I - 1).Mode)
                    ' Station numbers are stored one-based in the structure and sent zero-based,
                    ' so station 1 goes out as 0.
                    ACore.ConvertValueToHiLoByte(SDS.StationInfo(I - 1).StationNo - 1).CopyTo(TData, (I - 1) * 3 + 2)
                Next
                TData(0) = CByte(SDS.StationInfo.Length)
            End If
            ' If StationInfo is empty, TData is never allocated, so TData.Length below throws; the
            ' general handler reports it and the method returns False.
            LongAddress = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(eACCcommands.SET_STOP_DELETE_STA_24H, CAddress, LongAddress, TData.Length + 1, TData, , AccStatus) = True Then
                StopandDeleteStations = True
            Else
                StopandDeleteStations = False
            End If
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            StopandDeleteStations = False
        End Try
    End Function

    ''' <summary>
    ''' Makes up to two send attempts, waiting 500 ms after each failed one, including the second.
    ''' It returns True on the first success, otherwise the last result.
    ''' </summary>
    Public Function PurgeEventLog(ByVal CAddress As Short, ByVal LogType As enumLogType, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim DataBuff() As Byte
        Dim Retries As Integer
        Dim SuccessfulComm, LongAddress As Boolean
        Try
            LongAddress = blnIsSpecificStation(CAddress)
            For Retries = 0 To 1
                ' The one-byte buffer is rebuilt on every attempt, so each send gets a fresh
                ' payload holding the log type.
                ReDim DataBuff(0)
                DataBuff(0) = CByte(LogType)
                SuccessfulComm = ACore.SendMessage(eACCcommands.PURGE_EVENT_LOG_28H, CAddress, LongAddress, DataBuff.Length + 1, DataBuff, , AccStatus)
                If SuccessfulComm Then
                    PurgeEventLog = True
                    Exit Function
                Else
                    AccCore.delay_ms(500, True)
                End If
            Next
            PurgeEventLog = SuccessfulComm
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            PurgeEventLog = False
        End Try
    End Function

    ''' <summary>
    ''' The payload is a 15-byte header plus one 4-byte record per event. The header holds the
    ''' program number minus one, a 12-byte name, a cycle-soak flag and the event count. Each record
    ''' is a station word followed by a run-time word, so event 2 uses indexes 23–26.
    ''' </summary>
    Public Function SetCustomManual(ByVal CAddress As Short, ByVal CM As structCustomManual, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim I As Integer
        Dim TData() As Byte
        Dim LongAddress As Boolean
        Dim NameBytes() As Byte

        Try
            ReDim TData(CM.EventData.Length * 4 + 14)
            TData(0) = CByte(CM.ProgramNo - 1)
            NameBytes = ACore.ConvertStringToBytes(GetHardwareSafeName(CM.Name, CM.SafeName), 12)
            ' The name is made hardware-safe with GetHardwareSafeName and padded or cut to 12
            ' bytes, filling indexes 1–12.
            ACore.ConvertStringToBytes(GetHardwareSafeName(CM.Name, CM.SafeName), 12).CopyTo(TData, 1)
            TData(13) = CByte(IIf(CM.UseCycleSoak, 1, 0))
            TData(14) = CByte(CM.EventData.Length)
            For I = 0 To CM.EventData.Length - 1
                ' For SSG events, 512 is added to the station number (SSG 3 becomes 515), which
                ' marks the entry as a group. The value 255 is sent unchanged.
                If CM.EventData(I).IsSSG Then
                    If CM.EventData(I).StationNo = 255 Then
                        ACore.ConvertValueToHiLoByte(CM.EventData(I).StationNo).CopyTo(TData, 15 + I * 4)
                    Else
                        ACore.ConvertValueToHiLoByte(CM.EventData(I).StationNo + 512).CopyTo(TData, 15 + I * 4)
                    End If
                Else
                    ' Plain station numbers are sent as stored, without the minus-one adjustment
                    ' used by StopandDeleteStations.
                    ACore.ConvertValueToHiLoByte(CM.EventData(I).StationNo).CopyTo(TData, 15 + I * 4)
                End If
                ACore.ConvertValueToHiLoByte(CM.EventData(I).RunTime).CopyTo(TData, 17 + I * 4)
            Next
            LongAddress = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(eACCcommands.SET_CUST_MAN_PROG_2AH, CAddress, LongAddress, TData.Length + 1, TData, , AccStatus) = True Then
                SetCustomManual = True
            Else
                SetCustomManual = False
            End If
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            SetCustomManual = False
        End Try
    End Function

    ''' <summary>
    ''' Builds a 4-byte request: the day, the start event split by IntToByte into its two bytes, and
    ''' a maximum of 40 events per reply. The result is only whether SendMessage reported success.
    ''' </summary>
    Public Function GetSystemEvents(ByVal Day As Byte, ByVal StartEv As Byte, ByVal CAddress As Short, ByRef SE As structSystemEvents, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim TData() As Byte
        Dim MaxEvents As Byte
        Dim LongAddress As Boolean

        Try
            MaxEvents = 40
            ReDim Preserve TData(3)
            TData(0) = Day
            TData(1) = IntToByte(CInt(StartEv), False)
            TData(2) = IntToByte(CInt(StartEv), True)
            TData(3) = MaxEvents
            LongAddress = blnIsSpecificStation(CAddress)

            GetSystemEvents = ACore.SendMessage(eACCcommands.GET_SYS_EVENTS_47H, CAddress, LongAddress, TData.Length + 1, TData, , AccStatus)
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            GetSystemEvents = False
        End Try
    End Function

#End Region

#Region "Controller Status"
    ''' <summary>
    ''' Reads station parameters in pages. Each request asks for the next unfilled station, and
    ''' every record in the reply fills the next slot in order. The loop stops once SParms.Count
    ''' stations are stored. A Count of 0 allocates an empty array and returns True without sending
    ''' anything.
    ''' </summary>
    Public Function GetStationParameters(ByVal CAddress As Short, ByRef SParms As structStationParameters, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim RData(1) As Byte
        Dim TData(1) As Byte
        Dim Offset As Integer
        Dim StaCount As Integer = SParms.Count
        Dim StaNum As Integer = 1
        Dim CommError As AccCore.CommErrors
        Dim LongAddress As Boolean
        Dim J, StaInPacket As Integer
        Dim Idx As Integer

        Try
            ' Station is reallocated to exactly Count entries, so any earlier contents are
            ' discarded.
            ReDim SParms.Station(StaCount - 1)
            While StaNum <= StaCount
                ACore.ConvertValueToHiLoByte(StaNum - 1).CopyTo(TData, 0)
                ' A local error variable is reset before each request and checked after it, so a
                ' page that arrives with a comm error stops the read. The caller's AccStatus is
                ' not used here.
                CommError = AccCore.CommErrors.NoError
                LongAddress = blnIsSpecificStation(CAddress)
                If ACore.SendMessage(eACCcommands.GET_STA_PARAMETERS_33H, CAddress, LongAddress, TData.Length + 1, TData, RData, CommError) = True Then
                    If CommError = AccCore.CommErrors.NoError Then
                        ' Byte 8 is the number of station records in this reply, and records start
                        ' at index 9, 27 bytes each; the second record begins at 36.
                        StaInPacket = RData(8)
                        Offset = 9
                        For J = 0 To StaInPacket - 1
                            Idx = StaNum - 1
                            ' Slots are filled by position (StaNum), not by the number in the
                            ' record; the record number is zero-based and stored plus one.
                            SParms.Station(Idx).Number = CShort(ACore.TwoBytesToInt(RData, Offset) + 1)
                            SParms.Station(Idx).Name = ACore.StringFromByteArr(RData, Offset + 2, 12)
                            SParms.Station(Idx).UsePump1 = CBool(RData(Offset + 14) And 1)
                            SParms.Station(Idx).UsePump2 = CBool(RData(Offset + 14) And 2)
                            SParms.Station(Idx).CycleTime = CShort(RData(Offset + 15) + RData(Offset + 16) * UNUSED_STATION)
                            SParms.Station(Idx).SoakTime = CShort(RData(Offset + 17) + RData(Offset + 18) * UNUSED_STATION)
                            SParms.Station(Idx).LearnedFlow = RData(Offset + 19) + RData(Offset + 20) * UNUSED_STATION
                            ' Three special flow values (65520, SET_OFF and 65519) each mean no
                            ' learned flow. Each maps to its own UseLearnedFlow state and resets
                            ' LearnedFlow to 10; any other value counts as learned.
                            If SParms.Station(Idx).LearnedFlow = 65520 Then
                                SParms.Station(Idx).IsFlowLearned = False
                                SParms.Station(Idx).UseLearnedFlow = enumLearnedFlow.FlowNotMonitored
                                SParms.Station(Idx).LearnedFlow = 10
                            ElseIf SParms.Station(Idx).LearnedFlow = SET_OFF Then
                                SParms.Station(Idx).IsFlowLearned = False
                                SParms.Station(Idx).LearnedFlow = 10
                                SParms.Station(Idx).UseLearnedFlow = enumLearnedFlow.FlowNotLearned
                            ElseIf SParms.Station(Idx).LearnedFlow = 65519 Then
                                SParms.Station(Idx).IsFlowLearned = False
                                SParms.Station(Idx).LearnedFlow = 10
                                SParms.Station(Idx).UseLearnedFlow = enumLearnedFlow.IgnoreFlowData
                            Else
                                SParms.Station(Idx).IsFlowLearned = True
                            End If
                            SParms.Station(Idx).MaxOverflowPercentage = CShort(RData(Offset + 21) + RData(Offset + 22) * UNUSED_STATION)
                            SParms.Station(Idx).FlowDelay = CShort(RData(Offset + 23) + RData(Offset + 24) * UNUSED_STATION)
                            StaNum = StaNum + 1
                            ' Bytes 25–26 of each record are not decoded; the offset still skips
                            ' the full 27 bytes.
                            Offset = Offset + 27
                            ' Returns as soon as the last wanted station is filled, even if the
                            ' reply holds more records.
                            If StaNum > StaCount Then
                                GetStationParameters = True
                                Exit Function
                            End If
                        Next
                    Else
                        WriteToLog("SendMessage returned a comm error in GetStationParameters. Current StationCount = " & CStr(StaNum) & ", AccCommError = " & CommError.ToString, False)
                        GetStationParameters = False
                        Exit Function
                    End If
                Else
                    WriteToLog("GetStationParameters failed on ACore.SendMessage(eACCcommands.GET_STA_PARAMETERS_33H...", False)
                    GetStationParameters = False
                    Exit Function
                End If
            End While
            GetStationParameters = True
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            GetStationParameters = False
        End Try
    End Function

    ''' <summary>
    ''' Reads SSG parameters in pages, like GetStationParameters. Each request is one byte, the
    ''' zero-based index of the next SSG to fill. Each reply record is 33 bytes, starting at index 9
    ''' after the count in byte 8.
    ''' </summary>
    Public Function GetSSGParameters(ByVal CAddress As Short, ByRef SSGParms As structSSGParameters, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim RData(1) As Byte
        Dim TData(0) As Byte
        Dim Offset As Integer
        Dim SSGCount As Integer = SSGParms.Count
        Dim SSGNum As Integer = 1
        Dim LongAddress As Boolean
        Dim I, SSGInPacket As Integer
        Dim Idx As Integer

        Try
            ReDim SSGParms.SSG(SSGCount - 1)
            While SSGNum <= SSGCount
                TData(0) = CByte(SSGNum - 1)
                LongAddress = blnIsSpecificStation(CAddress)
                If ACore.SendMessage(eACCcommands.GET_SSG_PARAMETERS_34H, CAddress, LongAddress, TData.Length + 1, TData, RData, AccStatus) = True Then
                    SSGInPacket = RData(8)
                    Offset = 9
                    ' A reply with zero records ends the read with True, leaving the remaining SSG
                    ' slots at their default values.
                    If SSGInPacket > 0 Then
                        For I = 0 To SSGInPacket - 1
                            Idx = SSGNum - 1
                            SSGParms.SSG(Idx).Number = CByte(RData(Offset) + 1)
                            SSGParms.SSG(Idx).Name = ACore.StringFromByteArr(RData, Offset + 1, 12)
                            ' Each of the four station members is a zero-based two-byte value
                            ' stored plus one. Bytes 21–28 of the record are skipped, and
                            ' Station5–Station8 are always set to 255.
                            SSGParms.SSG(Idx).Station1 = RData(Offset + 13) + RData(Offset + 14) * UNUSED_STATION + 1
                            SSGParms.SSG(Idx).Station2 = RData(Offset + 15) + RData(Offset + 16) * UNUSED_STATION + 1
                            SSGParms.SSG(Idx).Station3 = RData(Offset + 17) + RData(Offset + 18) * UNUSED_STATION + 1
                            SSGParms.SSG(Idx).Station4 = RData(Offset + 19) + RData(Offset + 20) * UNUSED_STATION + 1
                            SSGParms.SSG(Idx).Station5 = 255
                            SSGParms.SSG(Idx).Station6 = 255
                            SSGParms.SSG(Idx).Station7 = 255
                            SSGParms.SSG(Idx).Station8 = 255
                            SSGParms.SSG(Idx).CycleTime = RData(Offset + 29) + RData(Offset + 30) * UNUSED_STATION
                            SSGParms.SSG(Idx).SoakTime = RData(Offset + 31) + RData(Offset + 32) * UNUSED_STATION
                            SSGNum = SSGNum + 1
                            Offset = Offset + 33
                            If SSGNum > SSGCount Then
                                GetSSGParameters = True
                                Exit Function
                            End If
                        Next
                    Else
                        GetSSGParameters = True
                        Exit Function
                    End If
                Else
                    GetSSGParameters = False
                    Exit Function
                End If
            End While
            GetSSGParameters = True
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            GetSSGParameters = False
        End Try
    End Function

    ''' <summary>
    ''' The reply holds four 4-byte groups starting at index 8, in the order module number,
    ''' location, address and state; unit n starts at 8 + 4 × (n − 1). If the send fails, nothing is
    ''' assigned and the function returns its default, False.
    ''' </summary>
    Public Function GetPumpMasterValve(ByVal CAddress As Short, ByRef PMV As structPMVOperation, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim RData(1) As Byte
        Dim LongAddress As Boolean

        Try
            LongAddress = blnIsSpecificStation(CAddress)
            ' ACC Command, BYTE Command, BYTE CRC-16-L, BYTE CRC-16-H
            If ACore.SendMessage(eACCcommands.GET_PMV_OP_36H, CAddress, LongAddress, 1, , RData, AccStatus) = True Then
                PMV.PMV1ModuleNumber = CInt(RData(8))
                PMV.PMV1Location = CType(RData(9), enumPMVLocation)
                PMV.PMV1Address = CByte(RData(10))
                PMV.PMV1State = CType(RData(11), enumPMVState)
                PMV.PMV2ModuleNumber = CInt(RData(12))
                PMV.PMV2Location = CType(RData(13), enumPMVLocation)
                PMV.PMV2Address = CByte(RData(14))
                PMV.PMV2State = CType(RData(15), enumPMVState)
                PMV.PMV3ModuleNumber = CInt(RData(16))
                PMV.PMV3Location = CType(RData(17), enumPMVLocation)
                PMV.PMV3Address = CByte(RData(18))
                PMV.PMV3State = CType(RData(19), enumPMVState)
                PMV.PMV4ModuleNumber = CInt(RData(20))
                PMV.PMV4Location = CType(RData(21), enumPMVLocation)
                PMV.PMV4Address = CByte(RData(22))
                PMV.PMV4State = CType(RData(23), enumPMVState)
                GetPumpMasterValve = True
            End If
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            GetPumpMasterValve = False
        End Try
    End Function


    ''' <summary>
    ''' Decodes the flow sensor from reply bytes 8–15. Byte 16, which carries the DOM ID and port
    ''' bits, is read only when the reply reaches that index. Errors there are swallowed, so the
    ''' basic fields alone still give True.
    ''' </summary>
    Public Function GetControllerFlowSensor(ByVal CAddress As Short, ByRef CFS As structControllerFlowSensor, Optional ByRef AccStatus As AccCore.CommErrors = AccCore.CommErrors.NoError) As Boolean
        Dim RData(0) As Byte
        Dim LongAddress As Boolean
        Dim PortInfo As Integer
        Try
            LongAddress = blnIsSpecificStation(CAddress)
            If ACore.SendMessage(eACCcommands.GET_FLOW_SENSOR_3BH, CAddress, LongAddress, 1, , RData, AccStatus) = True Then
                CFS.OnDecoder = CBool(RData(8) = 1)
                CFS.Address = CInt(RData(9))
                CFS.Type = CType(RData(10), enumSensorType)
                ' The K factor is a 3-byte little-endian value in hundredths; bytes 10 27 00 give
                ' 10000, which becomes 100.00. The offset below uses two bytes in the same scale.
                CFS.KFactor = CSng((CInt(RData(11)) + CInt(RData(12)) * 256 + CInt(RData(13)) * 65536) / 100)
                CFS.Offset = CSng((CInt(RData(14)) + CInt(RData(15)) * 256) / 100)
                Try
                    CFS.IsPortB = False
                    If 16 <= RData.GetUpperBound(0) Then
                        ' DOM_ID keeps the top two bits in place, so it holds 0, 64, 128 or 192.
                        CFS.DOM_ID = CByte(RData(16) And &HC0)
                        ' The low two bits are read only for decoder sensors. A value of 0 or 1
                        ' clears PortNotSet and 3 sets it; 2 leaves it unchanged. IsPortB is
                        ' always left False.
                        PortInfo = RData(16) And 3
                        If CFS.OnDecoder Then
                            If PortInfo = 0 Then
                                CFS.PortNotSet = False
                            ElseIf PortInfo = 1 Then
                                CFS.PortNotSet = False
                            ElseIf PortInfo = 3 Then
                                CFS.PortNotSet = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
                GetControllerFlowSensor = True
            Else
                GetControllerFlowSensor = False
            End If
        Catch ex As Exception
            UnexpectedException.HandleException(ex, True)
            GetControllerFlowSensor = False
        End Try
    End Function

#End Region

End Class
