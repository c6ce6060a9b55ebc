Option Explicit On
Option Strict On

Imports L337Toolkit
Imports System.Globalization
Imports DraraRen.GlobalUtility
Imports DraraRen.eGlobalCodes
Imports DraraRen.Constants
Imports AccServerCore.AccCoreFramework

Partial Public Class ACCCommServer
    Inherits CommServerBase

#Region " Members "
    Friend oExceptionHandler As UnexpectedExceptionHandler
#End Region

    ' Status message raised by the communication core

    ' Message raised when a message is received from any power unit

    ' Message raised for every message being sent to a power unit

    ' Fired when any incoming MSG is received

#Region " Constants "
#End Region


#Region " Public Methods - Get "
    ''' <summary>
    ''' Retrieves the station event log for the specified station
    ''' </summary>
    ''' <param name="CAddress">Clock Address of the unit to contact</param>
    ''' <param name="StationEL">[Out, Optional] Empty array is passed in, if successful, the array is filled with the event log.  
    ''' Does not need to be dimmed.. automatically dimmed by ACCComm</param>
    ''' <param name="AccStatus">[Out, Optional] Error status if any</param>
    ''' <returns>TRUE if successful, then the array will be filled with station event log data</returns>
    ''' <remarks></remarks>
    Function GetStationEventLog(ByVal CAddress As Short, ByRef StationEL() As structStationEventLog, _
        Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Dim intRecordsInModule As Integer
        Dim intNumOfEvents As Integer
        Dim EventID As Integer
        Dim blnEnabled As Boolean
        Dim bytBufferToSend(0) As Byte
        Dim bytBufferValuesReceived(1) As Byte
        Dim intRecordNum As Integer = 1
        Dim intPosition As Integer
        Dim strMarkFields As List(Of String)
        Dim InvalidLogFields As InvalidStationLogFields

        Try
            strMarkFields = New List(Of String)

GetMoreData:
            bytBufferToSend(0) = CByte(enumLogType.StationEventLog)
            blnEnabled = blnIsSpecificStation(CAddress)
            If Not ACore.SendMessage(eACCcommands.GET_STATION_EVENTLOG_74H, CAddress, blnEnabled, bytBufferToSend.Length + 1, bytBufferToSend, bytBufferValuesReceived, AccStatus) Then
                Return False
            End If
            ' Get number of records coming back
            intNumOfEvents = CInt(bytBufferValuesReceived(9))
            ' An empty batch ends the loop with True. If the very first request is empty,
            ' StationEL is left as passed in, which may be Nothing.
            If intNumOfEvents = 0 Then
                ' No data returned, no error returned.. a successful operation that returned no data
                Return True
            End If

            If StationEL Is Nothing Then
                ' Set the array to exactly the new number of data sent 
                ReDim StationEL(intNumOfEvents - 1)
            Else
                ' We will extend this array to include the new data
                ReDim Preserve StationEL(StationEL.Length + intNumOfEvents - 1)
            End If

            ' Byte 9 holds the record count, and records start at byte 10, 14 bytes apart. Record
            ' k starts at 10 + 14 * k, so the third record starts at 38.
            intPosition = 10    ' Start here
            strMarkFields.Clear()
            ' Store this new data in event log..each record is 14bytes in length
            For intRecordsInModule = 0 To intNumOfEvents - 1
                ' intRecordNum is not reset between batches, so each new batch is written after
                ' the records already in the array.
                Dim intRecordIndex As Integer = intRecordNum - 1
                ' If any field is not valid, this flag will be set to false
                StationEL(intRecordIndex).IsValid = True
                strMarkFields.Clear()

                Try
                    ' TranslateDateForLogs catches its own errors and returns 1 Jan 2001, plus the
                    ' seconds field when only the date text is bad. An unreadable date therefore
                    ' normally arrives here as that value rather than as an exception.
                    StationEL(intRecordIndex).EventDate = TranslateDateForLogs(bytBufferValuesReceived, CShort(intPosition))
                Catch ex As Exception
                    StationEL(intRecordIndex).IsValid = False
                    InvalidLogFields = InvalidLogFields Or InvalidStationLogFields.InvalidEventDate
                    strMarkFields.Add(CType(InvalidStationLogFields.InvalidEventDate, InvalidStationLogFields).ToString)
                End Try

                Try
                    ' CType to an enum does not check that the byte is a defined member, so an
                    ' undefined description is stored as it is. This catch only fires if reading
                    ' the byte itself fails.
                    StationEL(intRecordIndex).Description = CType(bytBufferValuesReceived(intPosition + 6), enumStationEventLog)
                Catch ex As Exception
                    StationEL(intRecordIndex).IsValid = False
                    InvalidLogFields = InvalidLogFields Or InvalidStationLogFields.InvalidDescription
                    strMarkFields.Add(CType(InvalidStationLogFields.InvalidDescription, InvalidStationLogFields).ToString)
                End Try

                Try
                    ' CByte throws OverflowException for a station number above 255, and the catch
                    ' below then marks the record invalid.
                    StationEL(intRecordIndex).Station = CByte(ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 8))
                Catch ex As Exception
                    StationEL(intRecordIndex).IsValid = False
                    InvalidLogFields = InvalidLogFields Or InvalidStationLogFields.InvalidStation
                    strMarkFields.Add(CType(InvalidStationLogFields.InvalidStation, InvalidStationLogFields).ToString)
                End Try

                Try
                    StationEL(intRecordIndex).RunTime = (ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 10))
                    ' 6 * 60 * 60 = 21600. A larger run time is kept in the record but marks it
                    ' invalid.
                    If StationEL(intRecordIndex).RunTime > 6 * 60 * 60 Then
                        StationEL(intRecordIndex).IsValid = False
                        InvalidLogFields = InvalidLogFields Or InvalidStationLogFields.InvalidRuntime
                        strMarkFields.Add(CType(InvalidStationLogFields.InvalidRuntime, InvalidStationLogFields).ToString)
                    End If
                Catch ex As Exception
                    StationEL(intRecordIndex).IsValid = False
                    InvalidLogFields = InvalidLogFields Or InvalidStationLogFields.InvalidRuntime
                    strMarkFields.Add(CType(InvalidStationLogFields.InvalidRuntime, InvalidStationLogFields).ToString)
                End Try

                Try
                    EventID = ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 12)
                Catch ex As Exception
                    StationEL(intRecordIndex).IsValid = False
                    InvalidLogFields = InvalidLogFields Or InvalidStationLogFields.InvalidEventID
                    strMarkFields.Add(CType(InvalidStationLogFields.InvalidEventID, InvalidStationLogFields).ToString)
                End Try

                Try
                    ' The low 5 bits give 0 to 31, shifted to programs 1 to 32. Example: EventID
                    ' &H0425 gives 5, so ProgramNo is 6.
                    StationEL(intRecordIndex).ProgramNo = CByte((EventID And &H1FS) + 1)
                Catch ex As Exception
                    StationEL(intRecordIndex).IsValid = False
                    InvalidLogFields = InvalidLogFields Or InvalidStationLogFields.InvalidProgram
                    strMarkFields.Add(CType(InvalidStationLogFields.InvalidProgram, InvalidStationLogFields).ToString)
                End Try

                Try
                    StationEL(intRecordIndex).ModeID = CType((EventID And &H3F0) \ 32, enumModeID)
                Catch ex As Exception
                    StationEL(intRecordIndex).IsValid = False
                    InvalidLogFields = InvalidLogFields Or InvalidStationLogFields.InvalidModeID
                    strMarkFields.Add(CType(InvalidStationLogFields.InvalidModeID, InvalidStationLogFields).ToString)
                End Try

                Try
                    If StationEL(intRecordIndex).Station <= 98 Then
                        ' Bits 10 to 14 give 0 to 31. The masked value is a multiple of 1024, so
                        ' the division is exact. Example: EventID &H1400 gives SSG 5. Stations
                        ' above 98 get no SSG.
                        StationEL(intRecordIndex).SSG = CInt((EventID And &H7C00S) / 1024)
                    Else
                        StationEL(intRecordIndex).SSG = -1
                    End If
                Catch ex As Exception
                    StationEL(intRecordIndex).IsValid = False
                    InvalidLogFields = InvalidLogFields Or InvalidStationLogFields.InvalidSSG
                    strMarkFields.Add(CType(InvalidStationLogFields.InvalidSSG, InvalidStationLogFields).ToString)
                End Try

                If StationEL(intRecordIndex).SSG = 0 Then  '  SSG range is 1 - 20
                    StationEL(intRecordIndex).SSG = -1
                End If
                ' The 5-bit field can reach 31. Values 21 to 31 are reported as -1, the same as 0.
                If StationEL(intRecordIndex).SSG > 20 Then
                    StationEL(intRecordIndex).SSG = -1
                End If

                Try
                    ' Logging runs in its own Try, so a logging failure loses only the log line,
                    ' not the record or the rest of the batch.
                    If Not StationEL(intRecordIndex).IsValid Then
                        WriteToLog("STATION EVENT LOG MARKER", False)
                        If strMarkFields.Count > 0 Then
                            Dim infoMSG As String = Join(strMarkFields.ToArray(), ",")
                            WriteToLog("MARKED FIELDS FOR RECORD (" & intRecordNum & ") = " & infoMSG, False)
                        End If
                    End If
                Catch ex As Exception
                    oExceptionHandler.HandleException(ex, True)
                End Try

                intRecordNum += 1               ' increment counter by 1
                intPosition += 14               ' increment array by 14 bytes, size of each record
            Next
            ' Delete those records from the controller's RAM
            If Not PurgeEventLog(CAddress, enumLogType.StationEventLog) Then
                Return False
            End If

            ' Repeats request, parse and purge until a request reports zero records, a send fails
            ' or a purge fails. Records from earlier passes stay in StationEL even when a later
            ' pass returns False.
            GoTo GetMoreData
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Retrieves the system event log for the specified station
    ''' </summary>
    ''' <param name="CAddress">Clock Address of the unit to contact</param>
    ''' <param name="SystemEL">[Out] Empty array is passed in, if successful, the array is filled with the event log.  Does not need to be dimmed</param>
    ''' <param name="AccStatus">[Out, Optional] Error status if any</param>
    ''' <returns>TRUE if successful, then the array will be filled with system event log data</returns>
    ''' <remarks></remarks>
    Function GetSystemEventLog(ByVal CAddress As Short, ByRef SystemEL() As structSystemEventLog, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim intRecordsInModule As Integer
        Dim intNumOfEvents As Integer
        Dim EventID As Integer
        Dim blnEnabled As Boolean
        Dim bytBufferToSend(0) As Byte
        Dim bytBufferValuesReceived(1) As Byte
        Dim intRecordNum As Integer = 1
        Dim intPosition As Integer
        Dim dteTimeChanged As DateTime

        Try
GetMoreData:
            bytBufferToSend(0) = CByte(enumLogType.SystemEventLog)
            blnEnabled = blnIsSpecificStation(CAddress)
            ' The same command fetches both logs. Only the log type byte in bytBufferToSend
            ' selects the system log.
            If Not ACore.SendMessage(eACCcommands.GET_STATION_EVENTLOG_74H, CAddress, blnEnabled, bytBufferToSend.Length + 1, bytBufferToSend, bytBufferValuesReceived, AccStatus) Then
                Return False
            End If
            ' Get number of records coming back
            intNumOfEvents = CInt(bytBufferValuesReceived(9))
            If intNumOfEvents = 0 Then
                ' No data returned, no error returned.. a successful operation that returned no data
                Return True
            End If

            If SystemEL Is Nothing Then
                ' Set the array to exactly the new number of data sent 
                ReDim SystemEL(intNumOfEvents - 1)
            Else
                ' We will extend this array to include the new data
                ReDim Preserve SystemEL(SystemEL.Length + intNumOfEvents - 1)
            End If

            intPosition = 10    ' Start here
            ' Store this new data in event log..each record is 14bytes in length
            For intRecordsInModule = 0 To intNumOfEvents - 1
                Dim intRecordIndex As Integer = intRecordNum - 1
                ' Unlike the station log, fields here have no per-field Try. Any exception ends
                ' the whole read with False, after earlier batches may already have been purged.
                SystemEL(intRecordIndex).EventDate = TranslateDateForLogs(bytBufferValuesReceived, CShort(intPosition))
                SystemEL(intRecordIndex).Description = CType(bytBufferValuesReceived(intPosition + 6), enumSystemEventLog)

                ' Descriptions not listed leave ProgramNo, MAMTime and ChangedTime at their
                ' defaults.
                Select Case SystemEL(intRecordIndex).Description
                    Case enumSystemEventLog.CustomManualProgramResetByCentral
                        EventID = ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 12)
                        ' The program number here is the raw low 5 bits, 0 to 31, without the +1
                        ' the station log applies.
                        SystemEL(intRecordIndex).ProgramNo = CInt(EventID And &H1FS)

                    Case enumSystemEventLog.FCPResetByCentral
                        EventID = ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 12)
                        SystemEL(intRecordIndex).ProgramNo = CInt(EventID And &H1FS)

                    Case enumSystemEventLog.TimeDateChangedByUser
                        EventID = ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 12)
                        ' The word at +10 is a day count where 1 is 1 Jan 2000. A count of 32
                        ' gives 1 Feb 2000, and 0 gives 31 Dec 1999.
                        Dim MAMTime As Integer = ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 10) - 1
                        dteTimeChanged = (New Date(2000, 1, 1)).AddDays(MAMTime)
                        SystemEL(intRecordIndex).ChangedTime = dteTimeChanged
                        ' MAMTime takes the raw word at +12, unmasked.
                        SystemEL(intRecordIndex).MAMTime = EventID

                    Case enumSystemEventLog.TimeDateChangedByCentral
                        EventID = ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 12)
                        Dim MAMTime As Integer = ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 10) - 1
                        Dim dteTimeChanged1 As Date = (New Date(2000, 1, 1)).AddDays(MAMTime)
                        SystemEL(intRecordIndex).ChangedTime = dteTimeChanged1
                        SystemEL(intRecordIndex).MAMTime = EventID

                    Case enumSystemEventLog.SolarSyncChangedSeasonalAdjustValue
                        ' Both words are stored raw, and no masking is applied for this event.
                        SystemEL(intRecordIndex).MAMTime = CInt(ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 10))
                        SystemEL(intRecordIndex).ProgramNo = ACore.TwoBytesToInt(bytBufferValuesReceived, intPosition + 12)

                End Select

                intRecordNum += 1
                intPosition += 14               ' increment array by 14 bytes, size of each record
            Next
            ' Delete those records from the controller's RAM
            If Not PurgeEventLog(CAddress, enumLogType.SystemEventLog) Then
                Return False
            End If

            GoTo GetMoreData
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Check the communication cable for two way communication by sending 
    ''' the Facepack MCU Rev letter.  Make sure you run the OpenPort fuction
    ''' before you call this function
    ''' </summary>
    ''' <param name="CAddress">Clock Address of the unit to contact</param>
    ''' <param name="stVer">Firmware Info byte Array</param>
    ''' <returns>True if successfull else false</returns>
    ''' <remarks>This function only sends the GET_FACE_REVISION_0AH command and waits for a reply.
    ''' If your going to use the Accufacepack's PIN number you will have to send it
    ''' into he GET_FACE_REVISION_0AH command as a byte Array.  Otherwise for backwards compatibility
    ''' older facepacks will not know what to do with the information.</remarks>
    Public Function FacepackCommTest(ByVal CAddress As Short, ByRef stVer As AccCoreFramework.structVersion) As Boolean
        Dim Err As AccCoreFramework.AccCore.CommErrors
        Dim buffer(1) As Byte
        Dim blnEnabled As Boolean

        Try
            blnEnabled = blnIsSpecificStation(CAddress)
            If ACore.SendMessage(eACCcommands.GET_VERSION_0AH, CAddress, blnEnabled, 1, Nothing, buffer, Err) Then
                ' If we made it to this point we know the FPB is on because we got a response from the FPB
                Try
                    ' The firmware version is little-endian across bytes 8 and 9: &H34, &H12 gives
                    ' &H1234 = 4660. A value of 32768 or more overflows CShort. The inner catch
                    ' swallows that, and FirmwareVersion is left unset.
                    stVer.FirmwareVersion = CShort(buffer(8) + buffer(9) * UNUSED_STATION)
                    stVer.EngineeringRevision = buffer(10)

                    If Err = AccCoreFramework.AccCore.CommErrors.NoError Then
                        Return True
                    End If
                Catch exIndex As System.IndexOutOfRangeException
                    ' ignore this cause the firmware we have doesn't include all the data we requested.
                    ' DO NOTHING
                Catch ex As Exception
                    ' Ignore this error to allow the operation to complete
                End Try

                ' Once SendMessage succeeds the result is True, even when Err is not NoError or
                ' the reply is too short, so stVer may be only partly filled.
                Return True
            End If
            Return False
        Catch exOver As System.OverflowException
            Return False
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Get current activity status
    ''' </summary>
    ''' <param name="CAddress">Clock Address of Satelite Controller</param>
    ''' <param name="CAS">Out parameter will contain current activity status</param>
    Function GetCurrentActivityStatus(ByVal CAddress As Short, ByRef CAS As AccCoreFramework.structCurrentActivityStatus) As Boolean
    End Function


    Function GetDecoderOutputStatus(ByVal CAddress As Short, ByRef DOS As AccCoreFramework.structDecoderOutputStatus) As Boolean
    End Function

    Function GetProgramSensorData(ByVal CAddress As Short, ByRef PSD As AccCoreFramework.structProgramSensorData) As Boolean

    End Function

    Function GetStationOverload(ByVal CAddress As Short, ByRef PSD As AccCoreFramework.structStationOverload) As Boolean

    End Function

    Friend Function IntToByte(ByVal i As Integer, ByVal blnHighByte As Boolean) As Byte
        Try
            ' Values of 65536 and above return 0 for both bytes. Negative values are not rejected:
            ' -1 gives 255 for each byte. Example: &H1234 gives high &H12 and low &H34.
            If i >= UNUSED_STATION * UNUSED_STATION Then
                Return 0
            End If
            If blnHighByte Then
                Return CByte((i >> 8) And (UNUSED_STATION - 1))
            Else
                Return CByte(i And (UNUSED_STATION - 1))
            End If
        Catch ex As Exception
            ' After a handled exception the function returns 0.
            oExceptionHandler.HandleException(ex, True)
        End Try
    End Function


    ' Helper function used to convert an Integer (4 byte) into 3 bytes
    Friend Function IntToByte(ByVal intnum As Integer, ByVal whichbyte As eBytePosition) As Byte
        Try
            Select Case whichbyte
                Case eBytePosition.High
                    ' Bits above 23 are dropped. Example: &H012345 gives High 1, Med &H23 and Low
                    ' &H45. An unlisted position returns 0.
                    Return CByte((intnum >> 16) And &HFFS)
                Case eBytePosition.Med
                    Return CByte((intnum >> 8) And &HFFS)
                Case eBytePosition.Low
                    Return CByte(intnum And &HFFS)
            End Select
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    'our own abstracted version of TwoBytesToint so we have it right here.. 
    Friend Function TwoBytesToInt(ByVal bufToConvert() As Byte, ByVal intIndex As Integer) As Integer
        Try
            ' The low byte comes first: {&H10, &H27} gives 10000. An index past the end is handled
            ' and 0 is returned.
            Return (CInt(bufToConvert(intIndex)) + CInt(bufToConvert(intIndex + 1)) * UNUSED_STATION)
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
        End Try
    End Function


#End Region

#Region " Methods - Open and Close Comm Port "


    Public Function OpenPort(ByVal Baudrate As Integer, ByVal CommPort As Integer, Optional ByVal useWriteDelay As Boolean = False, Optional ByVal use1StopBit As Boolean = False) As Boolean
        Return CBool(ACore.OpenPort(Baudrate, CommPort, useWriteDelay, use1StopBit))
    End Function

#End Region

    Public Sub Disconnect(Optional ByVal blnForceDisconn As Boolean = False)
        Try
            ' Errors are handled here and not passed on, so callers cannot learn that a disconnect
            ' failed.
            ACore.Disconnect(blnForceDisconn)
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Function ClosePort() As Boolean
        Return ACore.ClosePort()
    End Function

#Region "Event Wiring"
    Private Sub _oCentralCore_IncomingMsgReceived() Handles ACore.IncomingMsgReceived
        RaiseEvent IncomingMsgReceived()
    End Sub

    Private Sub _oCentralCore_TCPconnectionUnexpectedlyClosed() Handles ACore.TCPconnectionUnexpectedlyClosed
        RaiseEvent TCPconnectionUnexpectedlyClosed()
    End Sub

    Private Sub _oCentralCore_PostPortProblemMSG(ByVal enumComPort As Integer, ByVal blnOK As Boolean) Handles ACore.HeartbeatReceived
        RaiseEvent HeartbeatReceived(enumComPort, blnOK)
    End Sub

    Private Sub _oACCCommCore_Message(ByVal strMessage As String) Handles ACore.Message
        ' Subscribers run before the log write, so an exception in a handler skips the log line.
        RaiseEvent Message(strMessage)
        WriteToLog("STATUS: " & strMessage, False)
    End Sub

    ''' <summary>
    ''' The buffer is logged before subscribers run, so it is recorded even if a handler throws.
    ''' </summary>
    Private Sub _oCentralCore_MessageOutgoing(ByVal bytBuf() As Byte) Handles ACore.MessageOutgoing
        LogABuff(bytBuf, True, False)
        RaiseEvent MessageOutgoing(bytBuf)
    End Sub
    Private Sub _oCentralCore_MessageReceived(ByVal bytBuf() As Byte, ByVal blnEnabled As Boolean) Handles ACore.MessageReceived
        LogABuff(bytBuf, False, False)
        RaiseEvent MessageReceived(bytBuf, blnEnabled)
    End Sub
#End Region

    Public Function OpenPortModem(ByVal Baudrate As Integer, ByVal CommPort As Integer, _
        Optional ByVal PortType As Boolean = False, Optional ByVal ModemStr As String = "", _
        Optional ByVal blnLockOnModem As Boolean = False, _
        Optional ByVal iModLockTimeout As Integer = 295) As ACCCommServer.ModemResponses
        Return ACore.OpenPortModem(Baudrate, CommPort, PortType, ModemStr, blnLockOnModem, iModLockTimeout)
    End Function

    Public Function IsModemConnected(ByVal strModem As String) As Boolean
        Try
            If Not ACore.oCommport Is Nothing Then
                Return ACore.IsModemConnected(strModem)
            Else
                ' Returns False when no port object exists, and also after a handled exception.
                Return False
            End If
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
        End Try
    End Function

#Region "Accessors to ACCComm (Central Comm Functions) "
    Public Function GetACCSettings() As ACCSettings
        Try
            ' Returns Nothing after a handled exception.
            Return ACore.GetACCSettings
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "Date Manipulation Functions"
    ' Translate 7 bytes (time, then month, day and two-byte year) into time and date
    Friend Function TranslateTimeAndDateForLogs(ByRef bytbuf() As Byte, ByVal intpos As Short) As DateTime
        Try
            ' The seven bytes are hour, minute, second, month, day, year low and year high.
            ' Example: 13, 5, 9, 3, 14, &HDF, &H07 gives 03/14/2015 13:05:09.
            Dim strDate As String = Format(bytbuf(intpos + 3), "00") & "/" & Format(bytbuf(intpos + 4), "00") & "/" & _
                Format(bytbuf(intpos + 5) + bytbuf(intpos + 6) * UNUSED_STATION, "00") & " " & _
                Format(bytbuf(intpos), "00") & ":" & Format(bytbuf(intpos + 1), "00") & ":" & Format(bytbuf(intpos + 2), "00")
            Try
                ' The invariant long time pattern is HH:mm:ss, so the text must match MM/dd/yyyy
                ' HH:mm:ss exactly. A mismatch comes back as 1 Jan 2001.
                Return StringAsDate(strDate, "MM/dd/yyyy " & DateTimeFormatInfo.InvariantInfo.LongTimePattern)
            Catch ex As Exception
                ' Defaulting the date
                Return New DateTime(2001, 1, 1)
            End Try
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
            Return New DateTime(2001, 1, 1)
        End Try
    End Function

    ' Returns DataTime object from a string representing date
    Public Shared Function StringAsDate(ByVal strdate As String, ByVal formatString As String) As DateTime
        Try
            ' Invariant culture keeps parsing independent of the machine's regional settings. Bad
            ' input returns 1 Jan 2001 instead of throwing, so callers cannot tell it from a real
            ' date of that day.
            Return DateTime.ParseExact(strdate, formatString, CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return New DateTime(2001, 1, 1)
        End Try
    End Function

    ' Returns Date corresponds to the date stored in the buffer, followed by the seconds of the day
    Friend Function TranslateDateForLogs(ByRef bytbuf() As Byte, ByVal intpos As Short) As DateTime
        Try
            ' The bytes are month, day and years since 2000, then three bytes of seconds into the
            ' day. Example: 6, 30, 15 gives 06/30/2015 before the seconds are added.
            Dim strDate As String = Format(bytbuf(intpos), "00") & "/" & Format(bytbuf(intpos + 1), "00") & "/" & _
                                Format(bytbuf(intpos + 2) + 2000, "0000")
            Try
                Dim dte As DateTime = StringAsDate(strDate, "MM/dd/yyyy")
                ' Add the seconds
                Return DateAdd(DateInterval.Second, ACore.ThreeBytesToInt(bytbuf, intpos + 3), dte)
            Catch ex As Exception
                Return New DateTime(2001, 1, 1)
            End Try
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
            Return New DateTime(2001, 1, 1)
        End Try
    End Function
#End Region

    ' Function to Tranform Activity MODE ALARM status byte info to readable format
    Private Function DecodeModeAlarms(ByRef bytbuf() As Byte, ByVal position As Byte) As structModeAlarms
        Try
            Dim stAlarmDetails As New structModeAlarms

            ' Check if the buffer is of the size to hold a complete Station Activity message
            If bytbuf.Length - 1 > (position + 2) Then
                stAlarmDetails.StationSizeZero = ((bytbuf(CInt(position)) And 1) <> 0)
                stAlarmDetails.RainShutdown = ((bytbuf(CInt(position)) And 2) <> 0)
                stAlarmDetails.ColdMemoryReset = ((bytbuf(CInt(position)) And 4) <> 0)
                stAlarmDetails.PowerOutage = ((bytbuf(CInt(position)) And 8) <> 0)
                stAlarmDetails.FlowAlarm = ((bytbuf(CInt(position)) And 16) <> 0)
                stAlarmDetails.SensorAlarm = ((bytbuf(CInt(position)) And 32) <> 0)
                stAlarmDetails.DecoderOutputModuleOverload = ((bytbuf(CInt(position)) And 64) <> 0)
                stAlarmDetails.DecoderFailed = ((bytbuf(CInt(position)) And 128) <> 0)

                ' Mode 2
                stAlarmDetails.FCPChanged = ((bytbuf(CInt(position) + 1) And 1) <> 0)
                stAlarmDetails.SSGProgrammingChanged = ((bytbuf(CInt(position) + 1) And 2) <> 0)
                stAlarmDetails.ControllerIsIrrigating = ((bytbuf(CInt(position) + 1) And 4) <> 0)
                stAlarmDetails.PumpStationOverload = ((bytbuf(CInt(position) + 1) And 8) <> 0)
                stAlarmDetails.MuteActive = ((bytbuf(CInt(position) + 1) And 16) <> 0)
                stAlarmDetails.ControllerSuspendMode = ((bytbuf(CInt(position) + 1) And 32) <> 0)
                stAlarmDetails.ControllerPauseMode = ((bytbuf(CInt(position) + 1) And 64) <> 0)
                stAlarmDetails.ProgramSuspendMode = ((bytbuf(CInt(position) + 1) And 128) <> 0)

                ' Mode 3
                stAlarmDetails.ProgramPauseMode = ((bytbuf(CInt(position) + 2) And 1) <> 0)
                stAlarmDetails.SystemMode = ((bytbuf(CInt(position) + 2) And 2) <> 0)
                stAlarmDetails.StagingWaterQueueISFull = ((bytbuf(CInt(position) + 2) And 4) <> 0)
                stAlarmDetails.PinsReset = ((bytbuf(CInt(position) + 2) And 8) <> 0)
                stAlarmDetails.DialInOffPosition = ((bytbuf(CInt(position) + 2) And 16) <> 0)
                stAlarmDetails.StartTimeOptionChanged = ((bytbuf(CInt(position) + 2) And 32) <> 0)
                stAlarmDetails.StationSizeChanged = ((bytbuf(CInt(position) + 2) And 64) <> 0)
                stAlarmDetails.DateTimeUnitsChanged = ((bytbuf(CInt(position) + 2) And 128) <> 0)

                ' Mode3 Continued
                stAlarmDetails.CustomManualChanged = ((bytbuf(CInt(position) + 3) And 1) <> 0)
                stAlarmDetails.PumpSettingsChanged = ((bytbuf(CInt(position) + 3) And 2) <> 0)
                stAlarmDetails.CycleSoakChanged = ((bytbuf(CInt(position) + 3) And 4) <> 0)
                stAlarmDetails.FlowPropertyChanged = ((bytbuf(CInt(position) + 3) And 8) <> 0)
                stAlarmDetails.NamesChanged = ((bytbuf(CInt(position) + 3) And 16) <> 0)
                stAlarmDetails.HistoricalDataReset = ((bytbuf(CInt(position) + 3) And 32) <> 0)
                stAlarmDetails.SensorDecoderAlarmPollingStatusChanged = ((bytbuf(CInt(position) + 3) And 64) <> 0)
                stAlarmDetails.NotUsed = ((bytbuf(CInt(position) + 3) And 128) <> 0)

                ' Mode4
                Try
                    ' The fifth byte is optional and read in its own Try, so if it is missing or
                    ' fails, the flags already decoded are kept.
                    If CInt(position) + 4 <= bytbuf.Length - 1 Then
                        stAlarmDetails.ETSensorCommFault = ((bytbuf(CInt(position) + 4) And 1) <> 0)
                        stAlarmDetails.RTCFault = ((bytbuf(CInt(position) + 4) And 2) <> 0)
                    End If
                Catch ex As Exception
                    ' Log this error and allow the operation to complete
                    oExceptionHandler.HandleException(ex, True)
                End Try
            End If
            Return stAlarmDetails
        Catch ex As Exception
            oExceptionHandler.HandleException(ex, True)
        End Try
    End Function
End Class
