' Extends ACCCommServer with three things: a decoder that turns controller status bytes into a
' structure of Boolean alarm flags, pass-through accessors for ACore's last communication error
' and timeout counter, and a set of weather-based irrigation commands. Each command method builds
' an optional payload and calls ACore.SendMessage with the command code, the controller address,
' the result of blnIsSpecificStation and a length equal to the payload size plus one. Any reply
' fields are then decoded from offset 8 onward. Results go back through ByRef parameters, the
' Boolean return reports whether the exchange succeeded, and AccStatus carries the communication
' error code. ET, rainfall and the rain alarm point travel as integers in hundredths and are
' divided or multiplied by 100 here.
Imports System.IO.File
Imports System.Net.Mail



Partial Public Class ACCCommServer
    Inherits CommServerBase

    ''' <summary>
    ''' Every Catch in these methods calls HandleException on this field without a null check, so it
    ''' must be assigned before any of them fails; if it is Nothing, the Catch itself throws
    ''' NullReferenceException.
    ''' </summary>
    Friend ExceptionHandler As L337Toolkit.UnexpectedExceptionHandler

    ' FLAGS

    Friend Function Get_AlarmsSensorsPhenomenaStruct(ByRef AlarmArray() As Byte, ByVal Position As Byte) As AccCoreFramework.phxStructModeAlarms
        'Copies SensorDecoderAlarmPollStatus byte to a byteified SensorDecoderAlarms
        Dim phxAlarms As AccCoreFramework.phxStructModeAlarms
        ' Flags are taken bit by bit from the bytes starting at Position. The lowest bit of each
        ' byte maps to the first flag of its group.
        Try

            ' Bytes Position through Position+3 must all exist. With length 10 and Position 5, 9 >
            ' 7 holds and bytes 5 to 8 are decoded. With Position 7, 9 > 9 fails and every flag
            ' stays False.
            If AlarmArray.Length - 1 > Position + 2 Then
                ' CBool of the masked value is True for any nonzero result, so mask 128 yields
                ' True exactly when bit 7 is set.
                phxAlarms.StationSizeIsZero = CBool(AlarmArray(Position) And 1)
                phxAlarms.ProgrammableOffActive = CBool(AlarmArray(Position) And 2)
                phxAlarms.AllDataReset = CBool(AlarmArray(Position) And 4)
                phxAlarms.PowerOutage = CBool(AlarmArray(Position) And 8)
                phxAlarms.FlowAlarm = CBool(AlarmArray(Position) And 16)
                phxAlarms.SensorAlarm = CBool(AlarmArray(Position) And 32)
                phxAlarms.ADMOverload = CBool(AlarmArray(Position) And 64)
                phxAlarms.DecoderFailed = CBool(AlarmArray(Position) And 128)
                phxAlarms.FCPChanged = CBool(AlarmArray(Position + 1) And 1)
                phxAlarms.BlockProgrammingChanged = CBool(AlarmArray(Position + 1) And 2)
                phxAlarms.ControllerIsIrrigating = CBool(AlarmArray(Position + 1) And 4)
                phxAlarms.PumpStationOverload = CBool(AlarmArray(Position + 1) And 8)
                phxAlarms.MuteActive = CBool(AlarmArray(Position + 1) And 16)
                phxAlarms.ControllerSuspendModeActive = CBool(AlarmArray(Position + 1) And 32)
                phxAlarms.ControllerPauseModeActive = CBool(AlarmArray(Position + 1) And 64)
                phxAlarms.ProgramSuspended = CBool(AlarmArray(Position + 1) And 128)
                phxAlarms.ProgramPaused = CBool(AlarmArray(Position + 2) And 1)
                phxAlarms.SystemModeActive = CBool(AlarmArray(Position + 2) And 2)
                phxAlarms.StagingWaterQueueISFull = CBool(AlarmArray(Position + 2) And 4)
                phxAlarms.PinsReset = CBool(AlarmArray(Position + 2) And 8)
                phxAlarms.DialInOffPosition = CBool(AlarmArray(Position + 2) And 16)
                phxAlarms.ControllerProgramOverlapOptionChanged = CBool(AlarmArray(Position + 2) And 32)
                phxAlarms.StationSizeChanged = CBool(AlarmArray(Position + 2) And 64)
                phxAlarms.DateTimePropertiesChanged = CBool(AlarmArray(Position + 2) And 128)
                phxAlarms.CustomManualProgramsChanged = CBool(AlarmArray(Position + 3) And 1)
                phxAlarms.PumpSettingsChanged = CBool(AlarmArray(Position + 3) And 2)
                phxAlarms.CycleSoakChanged = CBool(AlarmArray(Position + 3) And 4)
                phxAlarms.FlowPropertiesChanged = CBool(AlarmArray(Position + 3) And 8)
                phxAlarms.NamesChanged = CBool(AlarmArray(Position + 3) And 16)
                phxAlarms.HistoricalDataReset = CBool(AlarmArray(Position + 3) And 32)
                phxAlarms.SensorDecoderAlarmPollingStatusChanged = CBool(AlarmArray(Position + 3) And 64)
                phxAlarms.NotUsed = CBool(AlarmArray(Position + 3) And 128)

                'Check for next byte of alarms present.
                Try
                    ' The fifth byte is optional. With length 10 and Position 5, index 9 exists,
                    ' so ETSensorCommFault and RTCFault are read from its two low bits; otherwise
                    ' both stay False.
                    If Position + 4 <= AlarmArray.Length - 1 Then
                        phxAlarms.ETSensorCommFault = CBool(AlarmArray(Position + 4) And 1)
                        phxAlarms.RTCFault = CBool(AlarmArray(Position + 4) And 2)
                    End If
                Catch ex As Exception
                    ' A failure here is logged, but the flags already decoded from the first four
                    ' bytes are kept and returned.
                    ExceptionHandler.HandleException(ex, True)
                End Try
            End If

            Return phxAlarms
        Catch ex As Exception
            ' After logging, control leaves the Try and the function ends with no Return, so the
            ' caller receives the structure's default value with every flag False.
            ExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    Public ReadOnly Property LastCommError() As AccCoreFramework.AccCore.CommErrors
        Get
            ' Read straight from ACore; nothing is cached in this class.
            Return ACore.LastCommError
        End Get
    End Property

    ''' <summary>
    ''' Both accessors go to ACore.TimeoutCounter, so a value set here is exactly what ACore reports
    ''' back.
    ''' </summary>
    Public Property TimeOutCounter() As Integer
        Get
            Return ACore.TimeoutCounter
        End Get
        Set(ByVal Value As Integer)
            ACore.TimeoutCounter = Value
        End Set
    End Property
#Region "Weather Based Irrigation"

    Public Function GetETSensorReadings(ByVal CAddress As Short, ByRef ETSR As AccCoreFramework.structETSensorReadings, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        ' The reads below reach offset 20, so they succeed only when the array held in Buffer
        ' after SendMessage has at least 21 bytes; a shorter one raises IndexOutOfRangeException
        ' in the inner Try.
        Dim Buffer(1) As Byte
        Dim bIs64x As Boolean
        Dim tmpRev As Byte

        Try

            bIs64x = blnIsSpecificStation(CAddress)
            ' A length argument of 1 means the request carries no payload; the reply goes into
            ' Buffer and the error code into AccStatus.
            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_ETSENSOR_READINGS_A1H, CAddress, bIs64x, 1, Nothing, Buffer, AccStatus) Then

                Try
                    ETSR.Revision = Buffer(8)
                    tmpRev = ETSR.Revision
                    ' Revision 255 selects a different decode: ET24Hour becomes 255 itself instead
                    ' of a value from offset 9, and rainfall uses ThreeBytesToInt instead of
                    ' GetRainAccumFrom3Bytes. The other fields use the same offsets in both
                    ' branches.
                    If tmpRev = 255 Then
                        ETSR.ET24Hour = tmpRev
                        ' Offset 10 is a minute count subtracted from the current local time, so
                        ' 15 gives a LastUpdate fifteen minutes before the call. Offset 11 is not
                        ' read.
                        ETSR.LastUpdate = DateAdd(DateInterval.Minute, -Buffer(10), Now)
                        ETSR.Temperature = Buffer(12)
                        ETSR.Humidity = Buffer(13)
                        ' Solar radiation spans offsets 14 and 15, temperature is at 12, humidity
                        ' at 13, and wind hour and minute are at 19 and 20.
                        ETSR.SolarRadiation = ACore.TwoBytesToInt(Buffer, 14)
                        ETSR.Rainfall = ACore.ThreeBytesToInt(Buffer, 16) / 100
                        ETSR.WindHour = Buffer(19)
                        ETSR.WindMinute = Buffer(20)
                    Else
                        ' ET comes in hundredths in a single byte, so 37 becomes 0.37 and the
                        ' largest value is 2.55.
                        ETSR.ET24Hour = Buffer(9) / 100
                        ETSR.LastUpdate = DateAdd(DateInterval.Minute, -Buffer(10), Now)
                        ETSR.Temperature = Buffer(12)
                        ETSR.Humidity = Buffer(13)
                        ETSR.SolarRadiation = ACore.TwoBytesToInt(Buffer, 14)
                        ' Rainfall is three bytes in hundredths starting at offset 16; a decoded
                        ' 250 becomes 2.5.
                        ETSR.Rainfall = ACore.GetRainAccumFrom3Bytes(Buffer, 16) / 100
                        ETSR.WindHour = Buffer(19)
                        ETSR.WindMinute = Buffer(20)
                    End If
                Catch ex As IndexOutOfRangeException
                    'Only HCM POC units will not support this feature. This exception will handle these controllers.
                    'Tell the user that there was an error getting the rainfall amount
                Catch ex As Exception

                End Try

                ' Returns True even when decoding failed inside the inner Try. True therefore
                ' means only that the exchange succeeded, and ETSR keeps whatever fields were
                ' assigned before the failing read.
                Return True
            Else
                Return False
            End If

        Catch ex As OverflowException
            ' Overflow ends the call with False without reaching ExceptionHandler; every other
            ' exception type is logged first.
            Return False
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function GetSolarSyncSensorReadings(ByVal CAddress As Short, ByRef SSSR As AccCoreFramework.structSolarSyncSensorReadings, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim Buffer(1) As Byte
        Dim bIs64x As Boolean


        Try

            bIs64x = blnIsSpecificStation(CAddress)
            ' Sends the same command code as GetETSensorReadings; only the reply layout used for
            ' decoding differs.
            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_ETSENSOR_READINGS_A1H, CAddress, bIs64x, 1, Nothing, Buffer, AccStatus) Then

                Try
                    SSSR.Revision = Buffer(8)

                    ' Two-byte fields start at offsets 9, 11, 18, 21 and 24, and single bytes sit
                    ' at 13 to 17, 20 and 23. A full decode therefore needs the reply to reach
                    ' index 25.
                    SSSR.Temp1HrRaw = ACore.TwoBytesToInt(Buffer, 9)
                    SSSR.Solar1HrRaw = ACore.TwoBytesToInt(Buffer, 11)
                    SSSR.Temp75MinRaw = Buffer(13)
                    SSSR.Solar75minRaw = Buffer(14)
                    SSSR.TempLastRaw = Buffer(15)
                    SSSR.SolarLastRaw = Buffer(16)
                    SSSR.Temp1HrCalc = Buffer(17)
                    SSSR.Solar1HrCalc = ACore.TwoBytesToInt(Buffer, 18)
                    SSSR.Temp75MinCalc = Buffer(20)
                    SSSR.Solar75MinCalc = ACore.TwoBytesToInt(Buffer, 21)
                    SSSR.TempLastCalc = Buffer(23)
                    SSSR.SolarLastCalc = ACore.TwoBytesToInt(Buffer, 24)
                    ' Lists every decoded field on its own CRLF-separated line. The event fires
                    ' only when all reads succeeded, because any exception above jumps past it.
                    RaiseEvent Message("Revision = " & CStr(SSSR.Revision) & _
                                       vbCr & vbLf & "Temp 1Hr Raw = " & CStr(SSSR.Temp1HrRaw) & _
                                       vbCr & vbLf & "Solar 1Hr Raw = " & CStr(SSSR.Solar1HrRaw) & _
                                       vbCr & vbLf & "Temp 7.5 min Raw = " & CStr(SSSR.Temp75MinRaw) & _
                                       vbCr & vbLf & "Solar 7.5 min Raw = " & CStr(SSSR.Solar75minRaw) & _
                                       vbCr & vbLf & "Temp Last Raw = " & CStr(SSSR.TempLastRaw) & _
                                       vbCr & vbLf & "Solar Last Raw = " & CStr(SSSR.SolarLastRaw) & _
                                       vbCr & vbLf & "Temp 1Hr Calc = " & CStr(SSSR.Temp1HrCalc) & _
                                       vbCr & vbLf & "Solar 1Hr Calc = " & CStr(SSSR.Solar1HrCalc) & _
                                       vbCr & vbLf & "Temp 7.5 min Calc = " & CStr(SSSR.Temp75MinCalc) & _
                                       vbCr & vbLf & "Solar 7.5 min Calc = " & CStr(SSSR.Solar75MinCalc) & _
                                       vbCr & vbLf & "Temp Last Calc = " & CStr(SSSR.TempLastCalc) & _
                                       vbCr & vbLf & "Solar Last Calc = " & CStr(SSSR.SolarLastCalc))

                Catch ex As IndexOutOfRangeException
                    'Only HCM POC units will not support this feature. This exception will handle these controllers.
                    'Tell the user that there was an error getting the rainfall amount
                Catch ex As Exception

                End Try

                ' As in GetETSensorReadings, True reports a successful exchange even if decoding
                ' stopped part way.
                Return True
            Else
                Return False
            End If

        Catch ex As OverflowException
            Return False
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function GetETandRainfallAccumulation(ByVal CAddress As Short, ByRef Rainfall As Single, ByRef ET As Single, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim Buffer(1) As Byte
        Dim SendBuffer(0) As Byte

        Try
            ' The payload is a single zero byte, so the length argument becomes 2.
            SendBuffer(0) = 0

            If ACore.SendMessage(eACCcommands.GET_ET_RAIN_ACCUM_A2H, CAddress, blnIsSpecificStation(CAddress), SendBuffer.Length + 1, SendBuffer, Buffer, AccStatus) Then

                Dim tmpTotalET As Integer

                tmpTotalET = ACore.TwoBytesToInt(Buffer, 8)

                ' If the two-byte total at offsets 8 and 9 equals SET_OFF, both outputs are set to
                ' 255 as flag values rather than scaled readings.
                If tmpTotalET = SET_OFF Then
                    'Set both values to 255 since both values are associated with it.
                    ET = 255
                    Rainfall = 255
                Else
                    ' Both values are hundredths: an ET word of 512 gives 5.12, and rainfall is
                    ' decoded from the three bytes at offsets 10 to 12.
                    ET = ACore.TwoBytesToInt(Buffer, 8) / 100
                    Rainfall = ACore.GetRainAccumFrom3Bytes(Buffer, 10) / 100
                End If

                Return True

            Else
                Return False
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try

    End Function

    Public Function GetETDetailData(ByVal CAddress As Short, ByRef StartTimestamp As Date, _
                                    ByRef ETDD() As AccCoreFramework.structETDetailData, _
                                    Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Dim PointArx As Integer    'points to the next empty array space
        Dim Buffer(1) As Byte
        Dim SendBuffer(5) As Byte
        Dim i, Counter As Integer
        ' PointArx is a one-based position, which is why every array access below subtracts one.
        PointArx = 1

        Try

            'First get the Date/Time 
            'Convert current timestamp to Hex and load into the buffer

            SendBuffer(0) = DateAndTime.Day(StartTimestamp)
            ' The payload is day, month, year low byte, year high byte and hour. The sixth byte
            ' stays 0, and the length argument is 7.
            SendBuffer(1) = Month(StartTimestamp)
            ' The year is split low byte first: a value of 600 is sent as 88 and 2, since 88 + 2 *
            ' 256 = 600.
            SendBuffer(2) = (Year(StartTimestamp)) Mod 256
            SendBuffer(3) = (Year(StartTimestamp)) \ 256
            SendBuffer(4) = Hour(StartTimestamp)

            ' Cancellation is checked both before sending and after the reply. Either check
            ' returns False and leaves ETDD unchanged.
            If ACore.CommCancelled Then Return False

            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_ET_DETAILDATA_A3H, CAddress, blnIsSpecificStation(CAddress), SendBuffer.Length + 1, SendBuffer, Buffer, AccStatus) Then
                'Return the array with the info in it
                'The call from the range object will have to determine the new starttimestamp.

                If ACore.CommCancelled Then Return False

                ' Counter is the number of hours of historical data
                Try
                    ' The record count sits at offset 14 and the records follow, 9 bytes each,
                    ' from offset 15.
                    Counter = Buffer(14)
                    If Counter = 0 Then Return True 'If the E8 returns 0 hours of eto detail data then exit.
                    ' A Nothing array is created with Counter slots. An existing array is extended
                    ' with ReDim Preserve so earlier records survive and repeated calls
                    ' accumulate: with 3 existing and 4 new, PointArx starts at 4 and the new
                    ' records fill indexes 3 to 6.
                    If ETDD Is Nothing Then
                        ReDim ETDD(Counter - 1)
                    Else
                        PointArx = ETDD.Length + 1
                        ReDim Preserve ETDD(ETDD.Length + Counter - 1)
                    End If

                    For i = 0 To Counter - 1

                        ' Every record in one reply gets the same StartTimestamp; the method never
                        ' advances or returns a new timestamp.
                        ETDD(PointArx - 1).TimeStamp = StartTimestamp
                        ' For record i, ET is at 15+9i, solar at 16 and 17, temperature at 18,
                        ' humidity at 19, rain at 20 to 22 and wind at 23, all plus 9i. For i = 1
                        ' these are 24, 25, 27, 28, 29 and 32.
                        ETDD(PointArx - 1).ETAccumulation = Buffer(15 + (i * 9)) / 100
                        ETDD(PointArx - 1).SolarRadiation = TwoBytesToInt(Buffer, 16 + (i * 9))
                        ETDD(PointArx - 1).Temperature = Buffer(18 + (i * 9))
                        ETDD(PointArx - 1).Humidity = Buffer(19 + (i * 9))
                        ETDD(PointArx - 1).Rainfall = ACore.ThreeBytesToInt(Buffer, 20 + (i * 9)) / 100
                        ETDD(PointArx - 1).WindSpeedAvg = Buffer(23 + (i * 9))
                        PointArx = PointArx + 1    'bump pointer to next available array location
                    Next
                Catch ex As Exception
                    ' A parsing failure returns False without logging, and ETDD may already have
                    ' been enlarged and partly filled.
                    Return False
                End Try
            Else
                Return False
            End If

            Return True

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function ConfigureETUsageSettings(ByVal CAddress As Short, _
                                             ByVal UseSensor As Boolean, _
                                             Optional ByVal ACCMode As Boolean = False, _
                                             Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim SendBuffer(1) As Byte

        Try
            ' Each flag is sent as 1 or 0, giving a length argument of 3. No reply buffer is
            ' passed, so only success or failure comes back.
            SendBuffer(0) = IIf(UseSensor, 1, 0)
            SendBuffer(1) = IIf(ACCMode, 1, 0)

            Return ACore.SendMessage(ACCCommServer.eACCcommands.CONFIGURE_ET_USAGESETTINGS_A4H, CAddress, blnIsSpecificStation(CAddress), SendBuffer.Length + 1, SendBuffer, Nothing, AccStatus)

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function ConfigureETUsageSettingsV5(ByVal CAddress As Short, _
                                             ByVal UseSensor As Boolean, _
                                             ByVal ETMode As AccCoreFramework.enumETMode, _
                                             Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim SendBuffer(1) As Byte

        Try
            SendBuffer(0) = IIf(UseSensor, 1, 0)
            ' The second byte carries the numeric value of the ETMode enum instead of a 1/0 flag.
            SendBuffer(1) = ETMode

            Return ACore.SendMessage(ACCCommServer.eACCcommands.CONFIGURE_ET_USAGESETTINGS_A4H, CAddress, blnIsSpecificStation(CAddress), SendBuffer.Length + 1, SendBuffer, Nothing, AccStatus)

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function


    Public Function GetETUsageSettings(ByVal CAddress As Short, _
                                       ByRef UseSensor As Boolean, _
                                       Optional ByRef ACCMode As Boolean = False, _
                                       Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim Buffer(0) As Byte

        Try

            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_ET_USAGESETTINGS_A5H, CAddress, blnIsSpecificStation(CAddress), 1, Nothing, Buffer, AccStatus) Then
                'Since this call falls into the HCM group the UseSensor should not be true
                UseSensor = (Buffer(8) = 1)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function GetETUsageSettingsV5(ByVal CAddress As Short, _
                                         ByRef UseSensor As Boolean, _
                                         ByRef ETMode As AccCoreFramework.enumETMode, _
                                         Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim Buffer(0) As Byte

        Try
            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_ET_USAGESETTINGS_A5H, CAddress, blnIsSpecificStation(CAddress), 1, Nothing, Buffer, AccStatus) Then
                UseSensor = (Buffer(8) = 1)
                ' Offset 9 is converted to enumETMode without a range check, so a value not
                ' defined in the enum passes through as a bare number.
                ETMode = Buffer(9)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function ConfigureETSensorAlarms(ByVal CAddress As Short, _
                                            ByVal RainAlarmPoint As Single, _
                                            ByVal TempAlarmPoint As Byte, _
                                            ByVal WindAlarmPoint As Byte, _
                                            Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim SendBuffer(3) As Byte

        Try
            ' The rain point is sent in hundredths, and CInt rounds halves to even: 1.25 becomes
            ' 125, while 0.125 becomes 12.5 and then 12. Temperature and wind follow at offsets 2
            ' and 3, giving a length argument of 5.
            ACore.ConvertValueToHiLoByte(CInt(RainAlarmPoint * 100)).CopyTo(SendBuffer, 0)
            SendBuffer(2) = TempAlarmPoint
            SendBuffer(3) = WindAlarmPoint

            Return ACore.SendMessage(ACCCommServer.eACCcommands.CONFIGURE_ET_SENSORALARMS_A6H, CAddress, blnIsSpecificStation(CAddress), SendBuffer.Length + 1, SendBuffer, Nothing, AccStatus)
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function GetETSensorAlarms(ByVal CAddress As Short, _
                                      ByRef RainAlarmPoint As Single, _
                                      ByRef TempAlarmPoint As Byte, _
                                      ByRef WindAlarmPoint As Byte, _
                                      Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim Buffer(1) As Byte

        Try
            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_ET_SENSORALARMS_A7H, CAddress, blnIsSpecificStation(CAddress), 1, Nothing, Buffer, AccStatus) Then
                ' Mirrors ConfigureETSensorAlarms: the two bytes at offsets 8 and 9 divided by 100
                ' turn 125 back into 1.25, followed by temperature at 10 and wind at 11.
                RainAlarmPoint = ACore.TwoBytesToInt(Buffer, 8) / 100
                TempAlarmPoint = Buffer(10)
                WindAlarmPoint = Buffer(11)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function ResetETData(ByVal CAddress As Short, _
                                ByVal ResetDetailData As Boolean, _
                                ByVal ResetCurrentETValues As Boolean, _
                                ByVal ResetETRainAccumulations As Boolean, _
                                Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Try
            ' Sends only the command code, with length 1, no payload and no reply buffer.
            Return ACore.SendMessage(ACCCommServer.eACCcommands.RESET_ALL_ET_DATA_A8H, CAddress, blnIsSpecificStation(CAddress), 1, Nothing, Nothing, AccStatus)
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function ConfigureSolarSyncSettings(ByVal CAddress As Short, _
                                               ByVal Region As AccCoreFramework.enumSolarSyncRegions, _
                                               ByVal AdjValue As AccCoreFramework.enumSolarSyncAdjustSettings, _
                                               Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim SendBuffer(1) As Byte

        Try
            ' The enum values go out as bytes 0 and 1, giving a length argument of 3.
            SendBuffer(0) = Region
            SendBuffer(1) = AdjValue

            Return ACore.SendMessage(eACCcommands.CONFIG_SOLARSYNC_SETTINGS_A9H, CAddress, blnIsSpecificStation(CAddress), SendBuffer.Length + 1, SendBuffer, Nothing, AccStatus)

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    Public Function ReportSolarSyncSettings(ByVal CAddress As Short, _
                                           ByRef Region As AccCoreFramework.enumSolarSyncRegions, _
                                           ByRef AdjValue As AccCoreFramework.enumSolarSyncAdjustSettings, _
                                           Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim buffer(0) As Byte

        Try

            If ACore.SendMessage(eACCcommands.REPORT_SOLARSYNC_SETTINGS_AAH, CAddress, blnIsSpecificStation(CAddress), 1, Nothing, buffer, AccStatus) Then
                ' Reply bytes 8 and 9 are cast to the enums without validation.
                Region = CType(buffer(8), AccCoreFramework.enumSolarSyncRegions)
                AdjValue = CType(buffer(9), AccCoreFramework.enumSolarSyncAdjustSettings)
                ' ToString yields the enum member name, or the bare number when the byte matches
                ' no defined member.
                RaiseEvent Message("Region = " & Region.ToString() & " ;  Adjust = " & AdjValue.ToString())
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

#End Region


End Class
