' Solar Sync and ET/rain commands for a controller are built here and sent through
' ACore.SendMessage, and ET detail replies are decoded into a structure. The file also writes raw
' traffic and comm statistics to a size-capped log file and relays ACore events as this class's
' own events. Each command method works out from CAddress whether it targets one station
' (blnIsSpecificStation) and returns True only when the send succeeds. Any exception goes to
' MyExceptionHandler, and the Boolean function then falls through to its default of False.
' WriteToLog holds a shared lock for each write and checks the file size after every write.
Option Explicit On

Imports System.IO
Imports System.Text

Partial Public Class ACCCommServer
    Inherits CommServerBase

#Region "Solar Sync "
    'ReportSolarSyncETData
    Public Function ReportSolarSyncETData(ByVal CAddress As Int16, ByRef ssETData As AccCoreFramework.structSolarSyncETData, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        ' The reply buffer starts with one element, yet offsets 8 through 47 are read after the
        ' call, so the reply must reach at least 48 bytes; a shorter one throws
        ' IndexOutOfRangeException, which is handled below and yields False.
        Dim iLoop As Byte
        Dim bArrAccETdata(0) As Byte

        Try
            If ACore.SendMessage(eACCcommands.GET_ET_DETAILDATA_A3H, CAddress, blnIsSpecificStation(CAddress), 1, Nothing, bArrAccETdata, AccStatus, False, ePHXcommands.NONE, False) = True Then

                ' Bytes 8-9 form the season adjust, and bytes 10-11 form the three-day average in
                ' hundredths; for example, a raw value of 250 becomes 2.5.
                ssETData.SSSeasonAdjust = ACore.TwoBytesToInt(bArrAccETdata, 8)
                ssETData.ETAvg3Day = CDec(ACore.TwoBytesToInt(bArrAccETdata, 10) / 100)
                ssETData.ETValidDays = bArrAccETdata(12)
                ' Each daily ET is a single byte in hundredths, so a byte of 17 gives 0.17; VB's
                ' "/" divides as Double before CDec converts.
                ssETData.ETDay1 = CDec(bArrAccETdata(13) / 100)
                ssETData.ETDay2 = CDec(bArrAccETdata(14) / 100)
                ssETData.ETDay3 = CDec(bArrAccETdata(15) / 100)
                ' CType converts the raw byte to the enum without checking it, so a byte outside
                ' the defined members is kept as an undefined enum value.
                ssETData.Region = CType(bArrAccETdata(16), AccCoreFramework.enumSolarSyncRegions)
                ssETData.WaterAdjust = CType(bArrAccETdata(17), AccCoreFramework.enumSolarSyncAdjustSettings)
                ssETData.State = bArrAccETdata(18)
                ssETData.ET1Hr = bArrAccETdata(19)
                ssETData.ETCurrent = bArrAccETdata(20)

                ' The valid-hours bitmap takes bytes 21-23, which is why the hourly block starts
                ' at offset 24.
                ssETData.ETValidHoursBitmap = ACore.ThreeBytesToInt(bArrAccETdata, 21)

                ' ReDim Preserve makes sure there are exactly 24 slots (0 to 23) before the loop
                ' fills them, and it creates the array when ETHourly is Nothing.
                ReDim Preserve ssETData.ETHourly(23)

                For iLoop = 0 To 23
                    ssETData.ETHourly(iLoop) = bArrAccETdata(24 + iLoop)
                Next

                ' The decoded values are published to listeners as one multi-line text, with three
                ' hourly values per line.
                RaiseEvent Message("Season Adjust = " & ssETData.SSSeasonAdjust &
                                    vbCrLf & "ET Avg 3 Day = " & ssETData.ETAvg3Day &
                                    vbCrLf & "ET Valid Days = " & ssETData.ETValidDays &
                                    vbCrLf & "ET Day 1 = " & ssETData.ETDay1 &
                                    vbCrLf & "ET Day 2 = " & ssETData.ETDay2 &
                                    vbCrLf & "ET Day 3 = " & ssETData.ETDay3 &
                                    vbCrLf & "Region = " & ssETData.Region &
                                    vbCrLf & "Water Adjust = " & ssETData.WaterAdjust &
                                    vbCrLf & "State = " & ssETData.State &
                                    vbCrLf & "ET 1 hr = " & ssETData.ET1Hr &
                                    vbCrLf & "ET Current = " & ssETData.ETCurrent &
                                    vbCrLf & "ET Valid Hours Bitmap = " & ssETData.ETValidHoursBitmap &
                                    vbCrLf & "Hourly ET 0 = " & ssETData.ETHourly(0) & " ; Hourly ET 1 = " & ssETData.ETHourly(1) & " ; Hourly ET 2 = " & ssETData.ETHourly(2) &
                                    vbCrLf & "Hourly ET 3 = " & ssETData.ETHourly(3) & " ; Hourly ET 4 = " & ssETData.ETHourly(4) & " ; Hourly ET 5 = " & ssETData.ETHourly(5) &
                                    vbCrLf & "Hourly ET 6 = " & ssETData.ETHourly(6) & " ; Hourly ET 7 = " & ssETData.ETHourly(7) & " ; Hourly ET 8 = " & ssETData.ETHourly(8) &
                                    vbCrLf & "Hourly ET 9 = " & ssETData.ETHourly(9) & " ; Hourly ET 10 = " & ssETData.ETHourly(10) & " ; Hourly ET 11 = " & ssETData.ETHourly(11) &
                                    vbCrLf & "Hourly ET 12 = " & ssETData.ETHourly(12) & " ; Hourly ET 13 = " & ssETData.ETHourly(13) & " ; Hourly ET 14 = " & ssETData.ETHourly(14) &
                                    vbCrLf & "Hourly ET 15 = " & ssETData.ETHourly(15) & " ; Hourly ET 16 = " & ssETData.ETHourly(16) & " ; Hourly ET 17 = " & ssETData.ETHourly(17) &
                                    vbCrLf & "Hourly ET 18 = " & ssETData.ETHourly(18) & " ; Hourly ET 19 = " & ssETData.ETHourly(19) & " ; Hourly ET 20 = " & ssETData.ETHourly(20) &
                                    vbCrLf & "Hourly ET 21 = " & ssETData.ETHourly(21) & " ; Hourly ET 22 = " & ssETData.ETHourly(22) & " ; Hourly ET 23 = " & ssETData.ETHourly(23))

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Nothing is returned after handling, so the caller receives False.
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ' send solar sync test function
    Public Function SendSolarSyncTestFunction(ByVal CAddress As Int16, ByVal ssTest As AccCoreFramework.structSolarSyncTest, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        ' CmdData's size depends on the sub-function; any SubFuncNumber other than 0 to 4 leaves
        ' it Nothing, so CmdData.Length raises an exception that goes to the handler and the
        ' function returns False.
        Dim CmdData As Byte()
        Try
            Select Case ssTest.SubFuncNumber
                Case 0, 3, 4
                    ReDim CmdData(3)
                    ' Every F1H payload in this class starts with C3 3C. The third byte
                    ' differs per call (0E here, 01 for ET detail, 02 for accumulation).
                    CmdData(0) = &HC3 'C3
                    CmdData(1) = &H3C
                    CmdData(2) = &HE
                    CmdData(3) = ssTest.SubFuncNumber
                Case 1
                    ' Sub-function 1 uses 31 bytes: a 4-byte header, the 3-byte bitmap at offsets
                    ' 4-6, then 24 hourly values at offsets 7-30, so HourlyET needs at least 24
                    ' elements.
                    ReDim CmdData(30)
                    CmdData(0) = &HC3 'C3
                    CmdData(1) = &H3C
                    CmdData(2) = &HE
                    CmdData(3) = ssTest.SubFuncNumber
                    Dim bytTemp As Byte()
                    bytTemp = ACore.IntToThreeBytes(ssTest.ValidETBitmap24)
                    CmdData(4) = bytTemp(0)
                    CmdData(5) = bytTemp(1)
                    CmdData(6) = bytTemp(2)
                    For i As Int32 = 0 To 23
                        CmdData(i + 7) = ssTest.HourlyET(i)
                    Next
                Case 2
                    ' Sub-function 2 appends three daily ET bytes after the 4-byte header, for 7
                    ' bytes in total.
                    ReDim CmdData(6)
                    CmdData(0) = &HC3 'C3
                    CmdData(1) = &H3C
                    CmdData(2) = &HE
                    CmdData(3) = ssTest.SubFuncNumber
                    CmdData(4) = ssTest.ETday1
                    CmdData(5) = ssTest.ETday2
                    CmdData(6) = ssTest.ETday3
            End Select

            ' The count passed is the payload length plus one, the same pattern as the 1 passed by
            ' calls with no payload; for sub-function 2 that gives 8.
            If ACore.SendMessage(eACCcommands.CONFIG_SOLARSYNC_TEST_F1H, CAddress, blnIsSpecificStation(CAddress), CmdData.Length + 1, CmdData, Nothing, AccStatus, False, ePHXcommands.NONE, False) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    'ReportICORESolarSyncETData
    Public Function ReportICORESolarSyncETData(ByVal CAddress As Int16, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Try
            Dim bArrAccETdata(0) As Byte

            ' The reply buffer is never read after the call, so callers learn only whether the A4H
            ' exchange succeeded.
            If ACore.SendMessage(eACCcommands.CONFIGURE_ET_USAGESETTINGS_A4H, CAddress, blnIsSpecificStation(CAddress), 1, Nothing, bArrAccETdata, AccStatus, False, ePHXcommands.NONE, False) = True Then

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region "ET Moisture State Machine"
    ''' <summary>
    ''' Sends the date whose ET detail should be loaded; each of month, date and year is one byte,
    ''' so every value must fit in 0-255.
    ''' </summary>
    Public Function LoadETDetailData(ByVal CAddress As Int16, ByVal mth As Byte, ByVal dte As Byte, ByVal yr As Byte, ByVal incre As Boolean, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Try
            Dim dataBuff(6) As Byte

            ' The payload is 7 bytes: header C3 3C 01, then month, date, year, and a final byte of
            ' 1 when incre is True and 0 otherwise.
            dataBuff(0) = &HC3
            dataBuff(1) = &H3C
            dataBuff(2) = &H1
            dataBuff(3) = mth
            dataBuff(4) = dte
            dataBuff(5) = yr

            If incre = True Then
                dataBuff(6) = 1
            Else
                dataBuff(6) = 0
            End If

            If ACore.SendMessage(eACCcommands.LOAD_ET_DETAIL_DATA_F1H, CAddress, blnIsSpecificStation(CAddress), dataBuff.Length + 1, dataBuff, Nothing, AccStatus, False, ePHXcommands.NONE, False) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    Public Function LoadETRainAccumulationData(ByVal CAddress As Int16, ByVal etAccum As Int32, ByVal rainAccum As Int32, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Try
            ' The 8-byte payload is header C3 3C 02 followed by the ET value at offset 3 and the
            ' rain value at offset 5.
            Dim dataBuff(7) As Byte

            dataBuff(0) = &HC3
            dataBuff(1) = &H3C
            dataBuff(2) = &H2
            ' With two-byte results, offsets 3-4 and 5-6 are filled and byte 7 stays zero; a
            ' result too long to fit from its offset makes CopyTo throw, which is handled and
            ' returns False.
            ACore.ConvertValueToHiLoByte(etAccum).CopyTo(dataBuff, 3)
            ACore.ConvertValueToHiLoByte(rainAccum).CopyTo(dataBuff, 5)

            If ACore.SendMessage(eACCcommands.LOAD_ET_RAIN_ACCUM_DATA_F1H, CAddress, blnIsSpecificStation(CAddress), dataBuff.Length + 1, dataBuff, Nothing, AccStatus, False, ePHXcommands.NONE, False) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    Public Function ResetETandRainfallAccumulation(ByVal CAddress As Int16, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim bArrResponse(1) As Byte
        Dim CmdData(0) As Byte
        Try
            ' A single data byte of 1 goes with the A2H command, for a length argument of 2, and
            ' the two-byte response buffer is not examined afterward.
            CmdData(0) = 1
            If ACore.SendMessage(eACCcommands.GET_ET_RAIN_ACCUM_A2H, CAddress, blnIsSpecificStation(CAddress), CmdData.Length + 1, CmdData, bArrResponse, AccStatus, False, ePHXcommands.NONE, False) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' This port name is part of the file name given to a log that has been rolled over.
    ''' </summary>
    Private mStrPort As String
    ''' <summary>
    ''' When this flag is False, LogMessage returns at once and no traffic is written.
    ''' </summary>
    Private mLoggingReceivedMessages As Boolean
    ''' <summary>
    ''' Kept alongside ACore's own setting by the CommDemoMode property.
    ''' </summary>
    Private mCommDemoMode As Boolean

    'Used for complete exception handling
    Friend MyExceptionHandler As L337Toolkit.UnexpectedExceptionHandler
    ' The listening thread logs replies while the sending thread logs requests: one writer at a time.
    Private Shared ReadOnly LogLock As New Object


#Region "Logging Methods"

    ''' <summary>
    ''' Each byte is formatted as two hex digits plus a space and written with a direction prefix; a
    ''' raw message is tagged "IN (RAW)" whatever Outgoing says.
    ''' </summary>
    Private Sub LogMessage(ByVal Msg As Byte(), ByVal Outgoing As Boolean, Optional ByVal RawMsgHandling As Boolean = False)
        Dim i As Int32
        Dim str As String
        Try
            If mLoggingReceivedMessages = False Then
                Exit Sub
            End If


            ' str starts as Nothing, which &= treats as an empty string; for example, byte 10
            ' gives Hex "A" and is padded to "0A ".
            For i = 0 To Msg.Length - 1
                'for values of less than 10 insert an extra 0 in the output
                If Hex(Msg(i)).ToString.Length = 1 Then
                    str &= "0" & Hex(Msg(i)) & " "
                Else
                    str &= Hex(Msg(i)) & " "
                End If
            Next i
            If RawMsgHandling = True Then
                WriteToLog("IN (RAW): " & str)
            Else
                If Outgoing = True Then
                    WriteToLog("OUT: " & str)
                Else
                    ' Incoming lines end with an extra line break, so each reply is followed by a
                    ' blank line in the log.
                    WriteToLog("IN:  " & str & vbCrLf)
                End If
            End If
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' The file is opened in append mode on every call (and created if absent), and writing happens
    ''' under LogLock so that log lines from different threads do not interleave.
    ''' </summary>
    Public Overrides Sub WriteToLog(ByVal parStr As String, Optional ByVal blnIsBlankLine As Boolean = False)
        SyncLock LogLock
        Try
            Using StreamToWrite As StreamWriter = New StreamWriter(_logAccServer, True)

                StreamToWrite.AutoFlush = True
                If blnIsBlankLine Then
                    ' A blank-line request writes only line breaks, with no timestamp.
                    StreamToWrite.WriteLine(vbCrLf)
                Else
                    StreamToWrite.WriteLine(Format(DateTime.Now, "MM-dd-yyyy HH:mm:ss.ffff") & " ** " & parStr)
                End If
                StreamToWrite.Close()
            End Using

        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        Finally
            ' The size check runs even after a failed write and stays inside the lock, so no other
            ' writer can append while the file is being renamed.
            MaintainLogFileSize(_logAccServer)
        End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' A log larger than 5,000,000 bytes is renamed to a timestamped name; sFn itself is not
    ''' changed even though it is passed ByRef.
    ''' </summary>
    Private Sub MaintainLogFileSize(ByRef sFn As String)
        Dim fInfo As System.IO.FileInfo

        Try
            If Not File.Exists(sFn) Then
                Exit Sub
            End If

            fInfo = New System.IO.FileInfo(sFn)

            ' The check happens only after a write, so a file can grow past the limit by the
            ' length of one entry before it is renamed.
            If fInfo.Length > 5000000 Then
                'move the file
                Try
                    ' The rename frees the configured name, so the next WriteToLog starts a new
                    ' file there. _commFolder is concatenated directly and must end with a path
                    ' separator. Renamed files are not deleted here.
                    fInfo.MoveTo(_commFolder & COMMSERVERLOGNAME & mStrPort & "_A_" & Format(DateTime.Now, "MM.dd.yyyy_HH.mm.ss.fff") & COMMSERVEREXT)
                Catch ex As Exception
                    MyExceptionHandler.HandleException(ex, True)
                End Try
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


#End Region

#Region "Modem Actions"
    ''' <summary>
    ''' The message is raised after HangUpModem returns; an exception from it reaches the caller,
    ''' because this method has no handler.
    ''' </summary>
    Public Sub HangUp()
        ACore.HangUpModem()
        RaiseEvent Message("Hang Up Modem Successful")
    End Sub

#End Region

    ''' <summary>
    ''' This handler subscribes to ACore's transmission counter event and does nothing with it.
    ''' </summary>
    Private Sub TransmissionCounter_Incremented() Handles ACore.IncrementTransmissionCounter
    End Sub

    ''' <summary>
    ''' A blank line comes first, then each statistic as its own timestamped line; the counts are
    ''' the running totals kept by ACore.
    ''' </summary>
    Public Sub WriteStatsToLog(ByVal cmdName As String)

        Try
            WriteToLog("", True)
            WriteToLog("<COMM STATS>")
            WriteToLog("COMMAND ------------> " & cmdName)
            WriteToLog("Packets Sent -------> " & ACore.STATS_TotalPacketsSent)
            WriteToLog("Bytes Sent ---------> " & ACore.STATS_TotalBytesSent)
            WriteToLog("Bytes Received -----> " & ACore.STATS_TotalBytesReceived)
            WriteToLog("Messages Received --> " & ACore.STATS_TotalMessagesReceived)
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Passes ACore's receive and transmit LED states straight through to this class's listeners.
    ''' </summary>
    Private Sub OnBoardLED_Changed(ByVal Rec As Boolean, ByVal Xmit As Boolean) Handles ACore.ACCLEDchange
        RaiseEvent ACCLEDchange(Rec, Xmit)
    End Sub


    'Gets the module version from the ACCII
    Public Function GetComModuleVersion(ByVal CAddress As Int16, ByRef VersionNo As AccCoreFramework.structVersion) As Boolean
        ' This method has no outer Try, so an exception from SendMessage, from reading bytes 8-10,
        ' or from an overflow in CShort reaches the caller.
        Dim CommError As AccCoreFramework.AccCore.CommErrors
        Dim blnSuccess As Boolean
        Dim b(2) As Byte 'used for version information
        Dim blnIssueSpecificStationCall As Boolean = blnIsSpecificStation(CAddress)
        blnSuccess = ACore.SendMessage(eACCcommands.GET_COM_MODULE_VERSION_9AH, CAddress, blnIssueSpecificStationCall, 1, Nothing, b, CommError, False, ePHXcommands.NONE, False)
        If blnSuccess Then
            If CommError = AccCoreFramework.AccCore.CommErrors.NoError Then
                ' The firmware version combines byte 9 with byte 8 multiplied by UNUSED_STATION;
                ' the reply must therefore reach at least byte 10.
                VersionNo.FirmwareVersion = CShort(b(9) + b(8) * UNUSED_STATION)
                VersionNo.EngineeringRevision = b(10)

                'Get Hardware Info if present
                Try
                    VersionNo.Model = b(11)
                    VersionNo.HVerH = b(12)
                    VersionNo.HVerL = b(13)
                    VersionNo.HEng = b(14)
                Catch ex As Exception
                    'don't report a problem if there's no hardware version
                End Try


                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Setting the property also pushes the value to ACore, so both layers agree after each
    ''' assignment.
    ''' </summary>
    Public Property CommDemoMode() As Boolean
        Get
            Return mCommDemoMode
        End Get
        Set(ByVal value As Boolean)
            mCommDemoMode = value
            ACore.CommDemoMode = value
        End Set
    End Property

    Public Sub RemoveDataReceivedHandler()
        Try
            ' The guard lets this run before ACore has been created without raising an exception.
            If ACore IsNot Nothing Then
                ACore.RemoveDataReceivedHandler()
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only the ALL_CALL_HEX address counts as a broadcast; every other address value returns True,
    ''' and CAddress is not modified despite ByRef.
    ''' </summary>
    Friend Function blnIsSpecificStation(ByRef CAddress As Int16) As Boolean
        If CAddress = ALL_CALL_HEX Then
            Return False
        End If
        Return True
    End Function

    Public Delegate Sub ACCLEDchangeEventHandler(ByVal Rec As Boolean, ByVal Xmit As Boolean)

    Public Delegate Sub ForcedDisconnectEventHandler(ByVal sender As Object)

    Public Delegate Sub HeartbeatReceivedEventHandler(ByVal cAddress As Int32, ByVal IsAckRequired As Boolean)

    Public Delegate Sub IncomingMsgReceivedEventHandler()

    Public Delegate Sub MessageEventHandler(ByVal Msg As String)

    Public Delegate Sub MessageOutgoingEventHandler(ByVal OutMsg As Byte())

    Public Delegate Sub MessageReceivedEventHandler(ByVal InMsg As Byte(), ByVal NotExpected As Boolean)

    ''' <summary>
    ''' The explicit values 0 through 7 fix the number for each modem result, so any integer that is
    ''' stored or compared depends on them staying the same.
    ''' </summary>
    Public Enum ModemResponses As Integer
        OK = 0
        BUSY = 1
        NODIALTONE = 2
        NOCARRIER = 3
        CONNECT = 4
        ERR = 5
        TIMEOUT = 6
        CANCELLED = 7
    End Enum

    Public Delegate Sub PostModemCMDEventHandler(ByVal sender As Object, ByVal strMSG As String)

    Public Delegate Sub PostModemDialCMDEventHandler(ByVal sender As Object, ByVal strMSG As String)

    Public Delegate Sub PostPortProblemMSGEventHandler(ByVal sender As Object, ByVal comE As Object)

    Public Delegate Sub ReportStationsEventHandler(ByVal aSta As AccCoreFramework.structActiveStations, ByVal cAddress As Int32, ByVal IsAckRequired As Boolean)

    Public Delegate Sub StopContinuousEventHandler()

    Public Delegate Sub TCPRetryEventHandler()

    Public Delegate Sub TCPRetrySuccessfulEventHandler()

    Public Delegate Sub TCPconnectionUnexpectedlyClosedEventHandler()

    Public Delegate Sub TCPparseErrorDetectedEventHandler()

    Public Delegate Sub TCPtimeoutEvEventHandler()

    Public Delegate Sub WaitingEventHandler()


    ''' <summary>
    ''' The TCP relays below forward ACore's events unchanged and without a Try, so an exception in
    ''' a listener reaches ACore's raise site.
    ''' </summary>
    Private Sub Parse_ParseErrorDetected() Handles ACore.TCPparseErrorDetected
        RaiseEvent TCPparseErrorDetected()
    End Sub
    Private Sub TCPPort_RetryEvent() Handles ACore.TCPRetry
        RaiseEvent TCPRetry()
    End Sub
    Private Sub TcpPort_RetrySuccessful() Handles ACore.TCPRetrySuccessful
        RaiseEvent TCPRetrySuccessful()
    End Sub
    Private Sub TcpPort_TimeoutEv() Handles ACore.TCPtimeoutEv
        RaiseEvent TCPtimeoutEv()
    End Sub
    ''' <summary>
    ''' ACore's sender is replaced with Me, so listeners see this server as the source.
    ''' </summary>
    Private Sub PostModemCMD_Changed(ByVal sender As Object, ByVal strMSG As String) Handles ACore.PostModemCmd
        Try
            RaiseEvent PostModemCMD(Me, strMSG)
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub PostModemDialCMD_Changed(ByVal sender As Object, ByVal strMSG As String) Handles ACore.PostModemDialCmd
        Try
            RaiseEvent PostModemDialCMD(Me, strMSG)
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A disconnect is only logged; no event is raised to listeners, and strMSG is ignored.
    ''' </summary>
    Private Sub PostDisconnect_Changed(ByVal sender As Object, ByVal strMSG As String) Handles ACore.PostDisconnect
        Try
            WriteToLog("<<ACCCommServer Disconnected>>")
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' ACore port problems are raised as PostPortProblemMSG, with this server as the sender.
    ''' </summary>
    Private Sub PostPortProblemMSG_Changed(ByVal sender As Object, ByVal comE As Object) Handles ACore.PostPortProblemMSG
        Try
            RaiseEvent PostPortProblemMSG(Me, comE)
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ForcedDisconnect_Changed(ByVal sender As Object) Handles ACore.ForcedDisconnect
        ' As with the other relays, the sender becomes Me, but there is no Try here, so an
        ' exception in a listener reaches ACore.
        RaiseEvent ForcedDisconnect(Me)
    End Sub

    ''' <summary>
    ''' The sender from ACore is dropped because the Waiting event carries no arguments.
    ''' </summary>
    Private Sub Waiting_Changed(ByVal sender As Object) Handles ACore.Waiting
        Try
            RaiseEvent Waiting()
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' ACore's blank-line request becomes an untimestamped blank entry in this server's log.
    ''' </summary>
    Private Sub MsgBlankLine_Changed() Handles ACore.MessageBlankLine
        Try
            WriteToLog("", True)
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The text is encoded as ASCII and decoded back; Encoding.ASCII replaces each non-ASCII
    ''' character with "?", so "é" comes back as "?" and the comparison fails. An empty string
    ''' returns True, and Nothing makes GetBytes throw ArgumentNullException.
    ''' </summary>
    Public Shared Function IsASCII(ByVal strText As String) As Boolean

        Dim OrgASCIIbytes() As Byte = Encoding.ASCII.GetBytes(strText)
        Dim ConvertedIntoASCII As String = Encoding.ASCII.GetString(OrgASCIIbytes)
        If ConvertedIntoASCII = strText Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' SafeName is returned as given and is not itself checked for ASCII.
    ''' </summary>
    Public Shared Function GetHardwareSafeName(ByVal Original As String, ByVal SafeName As String) As String
        If IsASCII(Original) Then
            Return Original
        Else
            Return SafeName
        End If
    End Function

#Region "Overloads for the commclass"

    ''' <summary>
    ''' This handler is attached to this class's own HeartbeatReceived event and does nothing with
    ''' it.
    ''' </summary>
    Private Sub Heartbeat_Changed(ByVal cAddress As Int32, ByVal IsAckRequired As Boolean) Handles Me.HeartbeatReceived
    End Sub

    ''' <summary>
    ''' Active station reports from ACore are passed on with their address and ack flag unchanged.
    ''' </summary>
    Private Sub ReportStationsCommand(ByVal aSta As AccCoreFramework.structActiveStations, ByVal cAddress As Int32, ByVal IsAckRequired As Boolean) Handles ACore.ReportStations
        RaiseEvent ReportStations(aSta, cAddress, IsAckRequired)
    End Sub

#End Region


End Class
