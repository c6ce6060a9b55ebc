' Reads and writes irrigation controller data over the ACC command link, covering program
' settings, manual starts, live status, and flow and alarm history. Each method builds a small
' payload and calls ACore.SendMessage with a command code, the controller address, a CRC flag from
' blnIsSpecificStation, and a length equal to the payload size plus one (or 1 with no payload). It
' then unpacks fixed byte offsets of the reply into a ByRef struct or array. The Boolean result
' signals success, and any caught exception goes to eh.HandleException and yields False. The
' flow-totals, flow-detail and alarm-log reads loop page by page, growing their arrays until the
' controller reports an empty page.
Option Strict On

Partial Public Class ACCCommServer
    Inherits CommServerBase


    ''' <summary>
    ''' Sentinel compared against the season-adjust field of a program header. A match sets
    ''' UseSolarSyncSeasonalAdjust, while the raw value still stays in SeasonAdjust.
    ''' </summary>
    Public Const SOLARSYNC_SEASONAL_ADJUST As Int32 = 998

#Region "'Program Settings'"

    ''' <summary>
    ''' Sends the zero-based program number and unpacks a fixed-layout header. Ten two-byte start
    ''' times sit at offsets 10 to 28, and one byte each for interval length, next water and
    ''' no-water days at 30 to 32. Two-byte season adjust, no-water window start and end, and
    ''' station advance delay sit at 33, 35, 37 and 39. The caller must set PH.ProgramNo first; a
    ''' value of 0 makes CByte(-1) overflow, which the Catch turns into False.
    ''' </summary>
    Public Function GetProgramHeader(ByVal CAddress As Int16, ByRef PH As AccServerCore.AccCoreFramework.structProgramHeader, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim pHeader() As Byte = New Byte(0) {}
        ' Sized to one byte here, but the parse reads up to offset 40, so it relies on SendMessage
        ' handing back the full reply. A short reply throws into the Catch.
        Dim ReceivedBuffer() As Byte = New Byte(0) {}

        Try
            pHeader(0) = CByte(PH.ProgramNo - 1)

            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_PROG_HDR_3EH, CAddress, CRC, pHeader.Length + 1, pHeader, ReceivedBuffer, AccStatus) = True Then
                PH.ProgramNo = ReceivedBuffer(8)
                PH.Mode = CType(ReceivedBuffer(9), AccCoreFramework.enumProgramMode)
                PH.StartTime1 = ACCGetUint(ReceivedBuffer, 10)
                PH.StartTime2 = ACCGetUint(ReceivedBuffer, 12)
                PH.StartTime3 = ACCGetUint(ReceivedBuffer, 14)
                PH.StartTime4 = ACCGetUint(ReceivedBuffer, 16)
                PH.StartTime5 = ACCGetUint(ReceivedBuffer, 18)
                PH.StartTime6 = ACCGetUint(ReceivedBuffer, 20)
                PH.StartTime7 = ACCGetUint(ReceivedBuffer, 22)
                PH.StartTime8 = ACCGetUint(ReceivedBuffer, 24)
                PH.StartTime9 = ACCGetUint(ReceivedBuffer, 26)
                PH.StartTime10 = ACCGetUint(ReceivedBuffer, 28)
                PH.IntervalLength = ReceivedBuffer(30)
                PH.IntervalNextWater = ReceivedBuffer(31)
                PH.NoWaterDays = ReceivedBuffer(32)
                PH.SeasonAdjust = ACCGetUint(ReceivedBuffer, 33)
                If PH.SeasonAdjust = SOLARSYNC_SEASONAL_ADJUST Then
                    PH.UseSolarSyncSeasonalAdjust = True
                Else
                    PH.UseSolarSyncSeasonalAdjust = False
                End If
                PH.NoWaterWindowStart = ACCGetUint(ReceivedBuffer, 35)
                PH.NoWaterWindowEnd = ACCGetUint(ReceivedBuffer, 37)
                PH.StationAdvanceDelay = ACCGetUint(ReceivedBuffer, 39)
                Return True
            Else
                Return False
            End If
        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gets runtime for each station in program number if program is a "Line Run" time program
    ''' </summary>
    ''' <param name="CAddress">Address of controller</param>
    ''' <param name="ProgNo">Program to Query (1-10)</param>
    ''' <param name="StartStaID">Start Station ID OR Start SSG ID</param>
    ''' <param name="PRT">Struct array of program runtime</param>
    ''' <param name="AccStatus">[Optional] Status of communication attempt</param>
    ''' <returns>Whether operation was successful or not</returns>
    ''' <remarks>Runtimes for line run programs can contain up to 100 stations.
    ''' </remarks>
    Public Function GetProgramRuntimes(ByVal CAddress As Int16, ByVal ProgNo As Int32, ByVal StartStaID As Int32, ByRef PRT() As AccServerCore.AccCoreFramework.structProgramRuntime, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalQuery(2) As Byte
        Dim LocalResponse(0) As Byte
        ' With the fixed 7 + StartPos + 1 below, record i has its station at offset 10 + 4i and
        ' its runtime at 12 + 4i. For example, the third record (i = 2) reads the station at 18
        ' and the runtime at 20.
        Dim StartPos As Byte = 2

        Try

            LocalQuery(0) = CByte(ProgNo - 1)
            ' The three-byte query is the zero-based program, then StartStaID minus one split into
            ' two bytes by the two ACCGetByte calls.
            LocalQuery(1) = ACCGetByte(StartStaID - 1)
            LocalQuery(2) = ACCGetByte(StartStaID - 1, True)

            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_STA_RUNTIME_3FH, CAddress, CRC, LocalQuery.Length + 1, LocalQuery, LocalResponse, AccStatus) = True Then

                Dim LoopCounter As Integer
                Dim TempNoStations As Integer
                Dim TempProgNo As Integer

                ' The byte at 8 is the number of records in this reply, and the byte at 9 is the
                ' program they belong to, copied into every entry.
                TempNoStations = LocalResponse(8)
                TempProgNo = LocalResponse(9)

                ' The array is resized to the reported count on every call. A count of 0 gives
                ' PRT(-1), an empty array, and the method still returns True.
                ReDim Preserve PRT(TempNoStations - 1)

                For LoopCounter = 0 To TempNoStations - 1

                    PRT(LoopCounter).ProgramNo = CByte(TempProgNo)
                    ' Station or SSG numbers come back zero-based and are shifted up by one,
                    ' matching the minus one applied to StartStaID in the query.
                    PRT(LoopCounter).StationOrSSGNumber = ACCGetInt16(LocalResponse, 7 + StartPos + LoopCounter * 4 + 1) + 1
                    PRT(LoopCounter).StationRuntime = ACCGetInt16(LocalResponse, 7 + StartPos + LoopCounter * 4 + 3)

                Next

                Return True
            Else
                Return False
            End If


        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function

    Public Function GetCustomManual(ByVal CAddress As Int16, ByRef CM As AccServerCore.AccCoreFramework.structCustomManual, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalQuery(0) As Byte
        Dim LocalResponse(0) As Byte

        Try

            LocalQuery(0) = CByte(CM.ProgramNo - 1)

            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_CUST_MAN_PROG_4AH, CAddress, CRC, LocalQuery.Length + 1, LocalQuery, LocalResponse, AccStatus) = True Then

                ' EventData is always rebuilt at 50 entries, discarding whatever the caller passed
                ' in. If the reply is too short, the loop throws part-way and the Catch returns
                ' False with CM partly filled.
                ReDim CM.EventData(49)
                ' The name is read from offset 9. The cycle-soak byte at 21 counts as on only when
                ' it is exactly 1.
                CM.Name = ACore.StringFromByteArr(LocalResponse, 9, 12)
                CM.UseCycleSoak = CType(IIf(LocalResponse(21) = 1, True, False), Boolean)

                For i As Integer = 0 To 49
                    ' Event records are four bytes each, starting at offset 22. Event 0 reads its
                    ' station at 22 and runtime at 24; event 49 reads at 218 and 220.
                    Dim StartPos As Integer = 8 + i * 4 + 14
                    Dim StationNo As Integer

                    StationNo = ACCGetInt16(LocalResponse, StartPos)
                    ' Raw &HFF is kept as 255 rather than shifted, while every other value goes
                    ' from zero-based to one-based, so raw 0 becomes 1. The delay marker 245
                    ' therefore comes from raw 244, and SSG entries are those at 512 or more after
                    ' the shift.
                    StationNo = CType(IIf(StationNo = &HFF, 255, StationNo + 1), Integer)

                    CM.EventData(i).IsSSG = CType(IIf(StationNo >= 512, True, False), Boolean)
                    CM.EventData(i).IsDelay = CType(IIf(StationNo = 245, True, False), Boolean)
                    CM.EventData(i).StationNo = StationNo
                    CM.EventData(i).RunTime = ACCGetInt16(LocalResponse, StartPos + 2)
                    ' LocalID is the one-based slot position, 1 to 50, independent of the station
                    ' number.
                    CM.EventData(i).LocalID = i + 1
                Next

                Return True

            Else
                Return False
            End If


        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function



#End Region

    Public Function ManualOneStationStart(ByVal CAddress As Int16, ByVal Device As Int16, ByVal RunTime As Int16, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalCommand(3) As Byte

        Try


            ' The payload is Device minus one, then RunTime, two bytes each from
            ' ConvertValueToHiLoByte, copied to offsets 0 and 2. If a conversion yields more than
            ' two bytes, CopyTo throws and the Catch returns False.
            ACore.ConvertValueToHiLoByte(Device - 1).CopyTo(LocalCommand, 0)
            ACore.ConvertValueToHiLoByte(RunTime).CopyTo(LocalCommand, 2)

            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            ' No reply buffer is passed, so success rests solely on what SendMessage returns.
            If ACore.SendMessage(ACCCommServer.eACCcommands.START_MAN_SINGLE_STA_5CH, CAddress, CRC, LocalCommand.Length + 1, LocalCommand, Nothing, AccStatus) = True Then
                Return True
            Else
                Return False
            End If

        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try

    End Function

    Public Function ManualProgramStart(ByVal CAddress As Int16, ByVal Program As Byte, ByVal Station As Int16, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalCommand(2) As Byte

        Try

            ' The payload is the Program byte followed by Station in two bytes. Unlike the other
            ' commands in this class, neither value has one subtracted before sending.
            LocalCommand(0) = Program
            ACore.ConvertValueToHiLoByte(Station).CopyTo(LocalCommand, 1)

            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.START_MAN_ALL_56H, CAddress, CRC, LocalCommand.Length + 1, LocalCommand, Nothing, AccStatus) = True Then
                Return True
            Else
                Return False
            End If

        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try

    End Function

    Public Function GetActiveStations(ByVal CAddress As Int16, ByRef ASTA As AccServerCore.AccCoreFramework.structActiveStations, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim Response(0) As Byte
        ' Local tally of running stations found. It is distinct from ASTA.StationCount, which
        ' holds the controller's station count read from the reply.
        Dim StationCount As Byte = 0

        Try
            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_STA_ON_72H, CAddress, CRC, 1, Nothing, Response, AccStatus) = True Then
                Dim i As Byte
                Dim k As Byte


                ' Status frame layout: a three-byte timestamp at 8, the mode/alarm byte at 11,
                ' total flow at 19, pump flags in byte 22, the station count at 23, and a
                ' running-station bitmap from byte 25.
                ASTA.TimeStamp = ACore.ThreeBytesToInt(Response, 8)
                ASTA.ModeAlarm = ACCGetByte(Response, 11)
                ' Flow arrives in tenths. CInt rounds halves to even, so raw 125 gives 12 and raw
                ' 135 gives 14.
                ASTA.CurrentTotalFlow = CInt(ACore.ThreeBytesToInt(Response, 19) / 10)
                ' Bits 0 to 3 of byte 22 map to pumps 1 to 4.
                ASTA.Pump1InUse = (Response(22) And 1) = 1
                ASTA.Pump2InUse = (Response(22) And 2) = 2
                ASTA.Pump3InUse = (Response(22) And 4) = 4
                ASTA.Pump4InUse = (Response(22) And 8) = 8

                ' CType to Byte throws if the two-byte count exceeds 255, which ends in the Catch
                ' with False.
                ASTA.StationCount = CType(ACore.TwoBytesToInt(Response, 23), Byte)

                ' Room for 12 hits while scanning; the array is trimmed to the real count
                ' afterwards.
                ReDim ASTA.ActiveStations(11)

                ' Thirteen bitmap bytes cover stations 1 to 104: bit i of byte 25 + k is station k
                ' * 8 + i + 1. So byte 26 holding 5 (bits 0 and 2) marks stations 9 and 11. Bits
                ' beyond ASTA.StationCount are ignored, and matches are taken in ascending station
                ' order, at most 12 of them.
                For k = 0 To 12 'Determine which stations are running
                    For i = 0 To 7
                        If k * 8 + i + 1 <= ASTA.StationCount Then
                            If (Response(k + 8 + 17) And CLng(2 ^ i)) = 2 ^ i Then
                                If StationCount <= 11 Then
                                    Try
                                        ASTA.ActiveStations(StationCount) = k * 8 + i + 1
                                        StationCount += CByte(1)
                                    Catch E As Exception
                                        'Too big error
                                    End Try
                                End If
                            End If
                        End If
                    Next
                Next

                'Size to actual number of active stations
                If StationCount > 6 Then StationCount = 6
                ' After the cap at six, the array holds at most the six lowest-numbered running
                ' stations. With none running, StationCount is 0, and ReDim Preserve to -1 leaves
                ' an empty array.
                ReDim Preserve ASTA.ActiveStations(StationCount - 1)

                Return True
            Else
                Return False
            End If


        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function

    Public Sub ActiveStationsACK(ByVal CAddress As Int16)

        ' Sends GET_STA_ON_72H with no payload, no CRC flag and no reply buffer. The result and
        ' status are discarded, and any exception from SendMessage reaches the caller.
        ACore.SendMessage(ACCCommServer.eACCcommands.GET_STA_ON_72H, CAddress, False, 1, Nothing, Nothing, AccCoreFramework.AccCore.CommErrors.NoError)

    End Sub

    Public Sub HeartbeatACK(ByVal CAddress As Int16)

        ' Same pattern with ACK_05H: no payload, no CRC flag, no reply buffer, and the outcome is
        ' discarded.
        ACore.SendMessage(ACCCommServer.eACCcommands.ACK_05H, CAddress, False, 1, Nothing, Nothing, AccCoreFramework.AccCore.CommErrors.NoError)

    End Sub

    Public Function GetModeAlarms(ByVal CAddress As Int16, ByRef MA As AccServerCore.AccCoreFramework.structModeAlarms, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalResponse(0) As Byte

        Try
            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_MODE_ALARMS_73H, CAddress, CRC, 1, Nothing, LocalResponse, AccStatus) = True Then
                ' The single byte at offset 8 of the reply becomes the whole MA value.
                MA = ACCGetByte(LocalResponse, 8)
                Return True
            Else
                Return False
            End If

        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function

    Public Function GetControllerStartTimeOptions(ByVal CAddress As Int16, ByRef CSTO As AccServerCore.AccCoreFramework.structControllerStartTimeOptions, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalResponse(0) As Byte

        Try
            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_CNTL_STARTTIME_OPTIONS_37H, CAddress, CRC, 1, Nothing, LocalResponse, AccStatus) = True Then
                ' Three consecutive bytes from offset 8 hold stack mode, stack threshold and SSG
                ' threshold.
                CSTO.StackMode = CType(LocalResponse(8), AccCoreFramework.enumControllerMode)
                CSTO.StackThreshold = LocalResponse(9)
                CSTO.SSGThreshold = LocalResponse(10)
                Return True
            Else
                Return False
            End If

        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function

    Public Function SetControllerStartTimeOptions(ByVal CAddress As Int16, ByRef CSTO As AccServerCore.AccCoreFramework.structControllerStartTimeOptions, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalCommand(2) As Byte

        Try

            ' Writes the same three fields in the order GetControllerStartTimeOptions reads them.
            ' CSTO is only read here, although it is passed ByRef.
            LocalCommand(0) = CByte(CSTO.StackMode)
            LocalCommand(1) = CSTO.StackThreshold
            LocalCommand(2) = CSTO.SSGThreshold

            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.SET_CNTL_STARTTIME_OPTIONS_17H, CAddress, CRC, LocalCommand.Length + 1, LocalCommand, Nothing, AccStatus) = True Then
                Return True
            Else
                Return False
            End If

        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try

    End Function

    Public Function GetCurrentFlow(ByVal CAddress As Int16, ByRef CurrentFlow As Single, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalReponse(0) As Byte

        Try
            Dim CRC As Boolean = blnIsSpecificStation(CAddress)

            If ACore.SendMessage(ACCCommServer.eACCcommands.GET_CURRENT_FLOW_75H, CAddress, CRC, 1, Nothing, LocalReponse, AccStatus) = True Then

                ' A three-byte reading in tenths, so raw 1234 gives 123.4.
                CurrentFlow = CSng(ACore.ThreeBytesToInt(LocalReponse, 8) / 10)
                Return True

            Else
                Return False
            End If

        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function

    Public Function GetFlowTotals(ByVal CAddress As Int16, ByRef FT As AccServerCore.AccCoreFramework.structFlowTotals, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalQuery(2) As Byte
        Dim LocalResponse(0) As Byte
        ' BP is both the write index into FT.Flow and, minus one, the next record index requested.
        ' A first page of 10 records moves BP from 1 to 11, so the next query asks from index 10.
        Dim BP As Integer = 1

        Try
            LocalQuery(0) = CType(FT.Category, Byte)

            Do

                ' The query is the category byte followed by the two-byte start index at offset 1.
                ACore.ConvertValueToHiLoByte(BP - 1).CopyTo(LocalQuery, 1)

                Dim CRC As Boolean = blnIsSpecificStation(CAddress)

                If ACore.SendMessage(ACCCommServer.eACCcommands.GET_FLOW_TOTALS_7AH, CAddress, CRC, LocalQuery.Length + 1, LocalQuery, LocalResponse, AccStatus) = True Then
                    ' SendMessage can return True while still reporting a status, and any status
                    ' other than NoError stops the read.
                    If AccStatus <> AccCoreFramework.AccCore.CommErrors.NoError Then
                        Return False
                    End If

                    Dim TempStationCount As Integer = CType(LocalResponse(11), Integer)

                    ' An empty page ends paging successfully, and FT.Flow keeps whatever earlier
                    ' pages added.
                    If TempStationCount = 0 Then
                        Return True
                    End If

                    If FT.Flow Is Nothing Then
                        ReDim FT.Flow(TempStationCount - 1)
                    Else
                        ReDim Preserve FT.Flow(FT.Flow.Length + TempStationCount - 1)
                    End If

                    For i As Integer = 0 To TempStationCount - 1
                        ' Records are 28 bytes from offset 12, with three-byte day and week fields
                        ' and four-byte month and year fields. Only Today and Yesterday are scaled
                        ' from tenths; the week, month and year totals are stored as received.
                        FT.Flow(BP - 1).Today = CSng(ACore.ThreeBytesToInt(LocalResponse, 12 + i * 28) / 10)
                        FT.Flow(BP - 1).Yesterday = CSng(ACore.ThreeBytesToInt(LocalResponse, 12 + 3 + i * 28) / 10)
                        FT.Flow(BP - 1).ThisWeek = ACore.ThreeBytesToInt(LocalResponse, 12 + 6 + i * 28)
                        FT.Flow(BP - 1).LastWeek = ACore.ThreeBytesToInt(LocalResponse, 12 + 9 + i * 28)
                        FT.Flow(BP - 1).ThisMonth = ACore.FourBytesToInt(LocalResponse, 12 + 12 + i * 28)
                        FT.Flow(BP - 1).LastMonth = ACore.FourBytesToInt(LocalResponse, 12 + 16 + i * 28)
                        FT.Flow(BP - 1).ThisYear = ACore.FourBytesToInt(LocalResponse, 12 + 20 + i * 28)
                        FT.Flow(BP - 1).LastYear = ACore.FourBytesToInt(LocalResponse, 12 + 24 + i * 28)

                        BP += 1

                    Next

                    ' For FieldController, the loop returns after the first page whatever its
                    ' size. Other categories keep requesting until an empty page.
                    If FT.Category = AccCoreFramework.enumFlowCategory.FieldController Then
                        Return True
                    End If
                Else
                    Return False
                End If
            Loop

        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Gets all the flow points that were recorded for the specified day
    ''' </summary>
    ''' <param name="CAddress">Address of the controller</param>
    ''' <param name="FDP">Struct containing a Date property for the date of flow points to look for.</param>
    ''' <param name="AccStatus">Returns the status of the communication attempt</param>
    ''' <returns>Whether or not operation was successful</returns>
    Public Function GetFlowDataPoints(ByVal CAddress As Int16, ByRef FDP As AccServerCore.AccCoreFramework.structFlowDataPoints, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalResponse(1) As Byte
        Dim LocalQuery(5) As Byte
        Dim BP As Integer = 1
        Dim LoopCount As Integer
        Dim TempStationCount As Integer


        Try
            ' The date goes out as day, then month, then the year split into a low byte (Mod 256)
            ' and a high byte (\ 256). The two-byte start index follows at offset 4.
            LocalQuery(0) = CByte(DateAndTime.Day(FDP.FlowDate))
            LocalQuery(1) = CByte(DateAndTime.Month(FDP.FlowDate))
            LocalQuery(2) = CByte(DateAndTime.Year(FDP.FlowDate) Mod 256)
            LocalQuery(3) = CByte(DateAndTime.Year(FDP.FlowDate) \ 256)

            Do

                ' Cancellation is checked before each request and again after it, so a long day's
                ' read can be abandoned between pages.
                If ACore.CommCancelled = True Then
                    Return False
                End If

                ACore.ConvertValueToHiLoByte(BP - 1).CopyTo(LocalQuery, 4)

                ' Hard stop at 60 * 24 = 1440. Once BP reaches it, the points gathered so far are
                ' returned as success without another request.
                If BP >= 60 * 24 Then
                    Return True
                End If

                Dim CRC As Boolean = blnIsSpecificStation(CAddress)

                If ACore.SendMessage(ACCCommServer.eACCcommands.GET_FLOW_DETAIL_7BH, CAddress, CRC, LocalQuery.Length + 1, LocalQuery, LocalResponse, AccStatus) = True Then
                    ' A cancel during the send discards that reply and returns False. Points
                    ' already stored stay in FDP.
                    If ACore.CommCancelled = True Then
                        Return False
                    End If

                    ' Parsing failures here return False directly, without going through eh.
                    Try
                        TempStationCount = CType(LocalResponse(14), Integer)
                        If TempStationCount = 0 Then
                            Return True
                        End If

                        If FDP.FlowPoints Is Nothing Then
                            ReDim FDP.FlowPoints(TempStationCount - 1)
                        Else
                            ReDim Preserve FDP.FlowPoints(FDP.FlowPoints.Length + TempStationCount - 1)
                        End If

                        For LoopCount = 0 To TempStationCount - 1
                            ' Point n of a page sits at 15 + 2n, after the count byte at 14. A
                            ' page of 30 points reads offsets 15 to 74 and advances BP by 30.
                            FDP.FlowPoints(BP - 1) = ACCGetInt16(LocalResponse, 15 + LoopCount * 2)
                            BP += 1
                        Next
                    Catch ex As Exception
                        Return False
                    End Try
                Else
                    Return False
                End If
            Loop

        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function


    Public Function GetAlarmEventLog(ByVal CAddress As Int16, ByRef AlarmEL() As AccServerCore.AccCoreFramework.structAlarmEventLog, Optional ByRef AccStatus As AccCoreFramework.AccCore.CommErrors = AccCoreFramework.AccCore.CommErrors.NoError) As Boolean
        Dim LocalResponse(1) As Byte
        Dim LocalQuery(0) As Byte
        Dim BP As Integer = 1
        Dim ArrayPos As Integer

        Try
            ' Each pass sends the same one-byte query, appends the reported records to AlarmEL,
            ' then calls PurgeEventLog. Because the query never changes, progress between passes
            ' depends on that purge. The loop ends only on an empty page, a failed send or a
            ' failed purge.
            Do
                LocalQuery(0) = CByte(3)

                Dim CRC As Boolean = blnIsSpecificStation(CAddress)

                If ACore.SendMessage(ACCCommServer.eACCcommands.GET_STATION_EVENTLOG_74H, CAddress, CRC, LocalQuery.Length + 1, LocalQuery, LocalResponse, AccStatus) = True Then
                    Dim TempStationCount As Integer = CType(LocalResponse(9), Integer)
                    If TempStationCount = 0 Then
                        Return True 'Exit if its zero, we are finished
                    End If
                    If AlarmEL Is Nothing Then
                        ReDim AlarmEL(TempStationCount - 1)
                    Else
                        ReDim Preserve AlarmEL(AlarmEL.Length + TempStationCount - 1)
                    End If

                    ' Records are 14 bytes each, starting after the count byte at 9.
                    Dim StartPos As Integer = 10

                    For i As Integer = 0 To TempStationCount - 1

                        ArrayPos = BP - 1

                        ' An undersized buffer logs a debug note and leaves that slot at its
                        ' default values. BP and StartPos still advance, so later records keep
                        ' their places.
                        If (LocalResponse.Length > StartPos + 11) Then
                            ' From StartPos: date fields are decoded by TranslateDateForLogs, the
                            ' event type is at +6, the reason at +7, the station at +8 (two bytes)
                            ' and the mode word at +12.
                            AlarmEL(ArrayPos).EventDate = TranslateDateForLogs(LocalResponse, CType(StartPos, Short))
                            AlarmEL(ArrayPos).Description = CType(LocalResponse(StartPos + 6), AccCoreFramework.enumAlarmEventLog)
                            AlarmEL(ArrayPos).Reason = CType(LocalResponse(StartPos + 7), AccCoreFramework.enumAlarmReason)
                            AlarmEL(ArrayPos).StationNo = ACore.TwoBytesToInt(LocalResponse, StartPos + 8)

                            Dim TempModeID As Int32 = ACore.TwoBytesToInt(LocalResponse, StartPos + 12)
                            ' The low five bits of the mode word give the program. For a
                            ' SensorDecoderFault, this is replaced below.
                            AlarmEL(ArrayPos).ProgramNo = CType(TempModeID And 31, Byte)
                            ' Bits 10 to 14 of the mode word hold the SSG number, read only
                            ' for these three event types when StationNo is 98 or less.
                            ' Example: a mode word of 3077 (&H0C05) gives SSG 3 and program 5.
                            ' The mode sits in bits 5 to 9, above the program's five bits.
                            AlarmEL(ArrayPos).ModeID = CType((TempModeID And 1008) \ 32, AccCoreFramework.enumModeID)  'A*32

                            ' -1 stands for no SSG, and only the three station event types can set
                            ' a real number.
                            AlarmEL(ArrayPos).SSGNo = -1

                            Select Case AlarmEL(ArrayPos).Description
                                Case AccCoreFramework.enumAlarmEventLog.MissedIrrigation, AccCoreFramework.enumAlarmEventLog.StationFault, AccCoreFramework.enumAlarmEventLog.StationDecoderFailure
                                    If AlarmEL(ArrayPos).StationNo <= 98 Then
                                        'Mask it off and then shift 10 bits
                                        AlarmEL(ArrayPos).SSGNo = CType((TempModeID And 31744) / 1024, Int32)
                                    Else
                                        AlarmEL(ArrayPos).SSGNo = -1
                                    End If
                                Case AccCoreFramework.enumAlarmEventLog.SensorStateChanged
                                    ' For sensor changes, the whole mode word is the sensor type,
                                    ' accepted only when it is 5 or less; otherwise SensorType
                                    ' keeps its default.
                                    If TempModeID <= 5 Then
                                        AlarmEL(ArrayPos).SensorType = CType(TempModeID, AccCoreFramework.enumSensorTypes)
                                    End If
                                Case AccCoreFramework.enumAlarmEventLog.SensorDecoderFault
                                    ' CByte throws if the mode word exceeds 255. The outer Catch
                                    ' then returns False for the whole log read, leaving AlarmEL
                                    ' partly filled.
                                    AlarmEL(ArrayPos).ProgramNo = CByte(TempModeID) 'sensor number/decoder
                            End Select

                            ' SSG numbers outside 1 to 20 are treated as none. The five SSG bits
                            ' allow up to 31, so 21 to 31 are dropped here.
                            If AlarmEL(ArrayPos).SSGNo = 0 Then AlarmEL(ArrayPos).SSGNo = -1
                            If AlarmEL(ArrayPos).SSGNo > 20 Then AlarmEL(ArrayPos).SSGNo = -1

                        Else
                            Dim ex As New L337Toolkit.UnexpectedExceptionHandler("ACCComServer")
                            ex.WriteToDebugFile("Byte array size too small!")
                        End If

                        BP += 1
                        StartPos += 14
                    Next


                    ' A failed purge stops the read with False even though this page's records are
                    ' already in AlarmEL.
                    If PurgeEventLog(CAddress, AccCoreFramework.enumLogType.AlarmEventLog) = False Then
                        Return False
                    End If
                Else
                    Return False
                End If

            Loop


        Catch e As Exception
            eh.HandleException(e)
            Return False
        End Try
    End Function


End Class
