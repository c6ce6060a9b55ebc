' Reads flow-history totals, runtime rows and schedule fields from SQL tables into controller and
' program objects, and reconciles each program's runtime list with its controller's station list.
' GetRunTimes loads a program's RunTimes rows, keeps the first row per LocalID, caps durations by
' controller type, appends runtimes for stations that have none, and deletes duplicate rows from
' the database. ValidatePrograms pads runtime lists for programs already in memory, using
' CreateRuntime with an ID counter kept in the controller's Site.System table. GetRunTimesSSGs
' fills existing RuntimesSSGs entries by position and numbers the ones still at -1 from a separate
' counter. DecryptSchedule reads a row that the caller has already positioned. Each method routes
' exceptions to an UnexpectedExceptionHandler, and the readers and tables are released in Finally
' blocks.
Imports System.data
Imports IMSCore.CoreFramework
Imports DraraRen

Namespace IMMSSQLDBAccess
Partial Public Class IMMSSQL2005DBAccess

    ''' <summary>
    ''' Shared handler used by ValidatePrograms, which does not create its own handler per call the
    ''' way the other methods do.
    ''' </summary>
    Private Shared _flowHistoriesUeh As L337Toolkit.UnexpectedExceptionHandler

    ''' <summary>
    ''' Copies the eight flow totals of the matching ACCControllerLevelFlowHistories row into
    ''' FlowTotalsOtherDay slots 0 to 7, in the order today, yesterday, this week, last week, this
    ''' month, last month, this year, last year.
    ''' </summary>
    Public Shared Function GetACCControllerLevelFlowHistories(ByVal idb As IDbConnection, ByRef ctl As CoreFramework.ACCController, ByRef comDate As Date)

        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("GetACCControllerLevelFlowHistories")
        Dim sSQL As String
        Dim dt As DataTable
        Dim dr As DataRow

        Try

            ' The sortable pattern renders the date to the second in ISO form for every culture.
            ' The stored CommDate must therefore equal comDate exactly, including its time part,
            ' or no row matches.
            sSQL = "SELECT * FROM ACCControllerLevelFlowHistories WHERE (ControllerID = " & ctl.ControllerID & " AND CommDate = '" & Format(comDate, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "')"
            dt = GetDataTable(idb, sSQL)
            If dt.Rows.Count > 0 Then

                ' If several rows match, each one overwrites the same eight slots, so the values
                ' from the last row read are kept.
                For Each dr In dt.Rows

                    ctl.FlowTotalsOtherDay(0) = CType(dr("TodayFlow"), Single)
                    ctl.FlowTotalsOtherDay(1) = CType(dr("YesterdayFlow"), Single)
                    ctl.FlowTotalsOtherDay(2) = CType(dr("ThisWeekFlow"), Single)
                    ctl.FlowTotalsOtherDay(3) = CType(dr("LastWeekFlow"), Single)
                    ctl.FlowTotalsOtherDay(4) = CType(dr("ThisMonthFlow"), Single)
                    ctl.FlowTotalsOtherDay(5) = CType(dr("LastMonthFlow"), Single)
                    ctl.FlowTotalsOtherDay(6) = CType(dr("ThisYearFlow"), Single)
                    ctl.FlowTotalsOtherDay(7) = CType(dr("LastYearFlow"), Single)

                Next

                ' True only when at least one row matched. With zero rows FlowTotalsOtherDay is
                ' left untouched and the result is False.
                Return True

            Else

                Return False

            End If


        Catch ex As Exception
            ueh.HandleException(ex, True)
            Return False
        Finally
            ' If GetDataTable threw, dt is still Nothing and the disposal is skipped. A failure
            ' while disposing is reported but does not change the value already returned.
            Try
                If Not IsNothing(dt) Then dt.Dispose()
            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Try


    End Function

    ''' <summary>
    ''' Builds one FlowSummary from the matching ACCProgramLevelFlowHistories row and stores it on
    ''' the program. The flow columns are kept as strings, CommTime comes from the row, and CommDate
    ''' is the date that was passed in.
    ''' </summary>
    Public Shared Function GetACCProgramLevelFlowHistories(ByVal idb As IDbConnection, ByRef prog As CoreFramework.ProgramBase, ByRef comDate As Date) As Boolean

        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("GetACCProgramLevelFlowHistories")
        Dim sSQL As String
        Dim dt As DataTable
        Dim dr As DataRow
        Dim flowsum As New GenericCommManager.mdlDeclarations.FlowSummary
        Dim ctl As ACCController

        ' This cast runs before the Try, so an exception raised here reaches the caller rather
        ' than ueh.
        ctl = CType(prog.Controller, ACCController)

        Try

            sSQL = "SELECT * FROM ACCProgramLevelFlowHistories WHERE ProgramID = " & prog.ProgramID & " AND CommDate = '" & Format(comDate, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "'"
            dt = GetDataTable(idb, sSQL)
            If dt.Rows.Count > 0 Then

                ' flowsum is a single instance that each matching row overwrites, so the last row
                ' read decides the stored summary.
                For Each dr In dt.Rows

                    flowsum.CommDate = comDate
                    flowsum.CommTime = CType(dr("CommTime"), DateTime)
                    flowsum.Today = CType(dr("TodayFlow"), String)
                    flowsum.YesterDay = CType(dr("YesterdayFlow"), String)
                    flowsum.ThisWeek = CType(dr("ThisWeekFlow"), String)
                    flowsum.LastWeek = CType(dr("LastWeekFlow"), String)
                    flowsum.ThisMonth = CType(dr("ThisMonthFlow"), String)
                    flowsum.LastMonth = CType(dr("LastMonthFlow"), String)
                    flowsum.ThisYear = CType(dr("ThisYearFlow"), String)
                    flowsum.LastYear = CType(dr("LastYearFlow"), String)

                Next

                ' The summary is assigned only when a row matched. prog must be an ACCProgram
                ' here, or the cast goes to the Catch and the method returns False.
                CType(prog, ACCProgram).FlowSummary = flowsum


                Return True

            Else

                Return False

            End If


        Catch ex As Exception
            ueh.HandleException(ex, True)
            Return False
        Finally
            Try
                If Not IsNothing(dt) Then dt.Dispose()
            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Try


    End Function


    ''' <summary>
    ''' For each program, makes the runtime list cover every station of its controller and then adds
    ''' SSG runtimes for non-BProgram programs. The single Try encloses the whole loop, so an
    ''' exception in one program stops validation of all the programs after it.
    ''' </summary>
    Public Shared Function ValidatePrograms(ByVal dicProgs As Generic.Dictionary(Of Integer, ProgramBase))
        Try

            Dim bChanged As Boolean
            Dim ctl As ControllerBase
            Dim prog As ProgramBase
            Dim RTs As Integer
            Dim stnCnt, x As Integer
            Dim stn As ControllerEmulation.IStationDevice


            For Each prog In dicProgs.Values
                ctl = prog.Controller
                bChanged = False
                ' Walks the station indexes. A runtime is appended when the index is past the end
                ' of the list or when the LocalID at that index differs. For example, 2 runtimes
                ' and 3 stations with matching first two entries: index 2 > 1, so a runtime for
                ' the third station is appended. New entries are marked NewData and the program
                ' OldData.
                If prog.Runtimes.Count <> prog.Controller.StationList.Count Then
                    For RTs = 0 To prog.Controller.StationList.Count - 1
                        If RTs > (prog.Runtimes.Count - 1) Then
                            Dim rt As New RuntimeBase
                            Dim st As Station = ctl.StationList(RTs)
                            rt.StationDevice = st
                            rt.ProgramIndex = prog.ProgramIndex
                            rt.Program = prog
                            rt.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.NewData)
                            prog.Runtimes.Add(rt)
                            bChanged = True
                            prog.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.OldData)
                        ElseIf (prog.Runtimes.Item(RTs).StationDevice.LocalID <> prog.Controller.StationList.Item(RTs).LocalID) Then
                            Dim rt As New RuntimeBase
                            Dim st As Station = ctl.StationList(RTs)
                            rt.StationDevice = st
                            rt.ProgramIndex = prog.ProgramIndex
                            rt.Program = prog
                            rt.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.NewData)
                            prog.Runtimes.Add(rt)
                            bChanged = True
                            prog.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.OldData)

                        End If
                    Next RTs
                End If
                If bChanged Then
                    prog.Runtimes.Sort()
                End If

                ' Runs only if the counts still differ. Station indexes from the current runtime
                ' count upward get runtimes built by CreateRuntime, which draws IDs from the
                ' RunTimes counter.
                If prog.Runtimes.Count <> ctl.StationList.Count Then
                    RTs = prog.Runtimes.Count

                    For stnCnt = RTs To (ctl.StationList.Count - 1)

                        stn = ctl.StationList(stnCnt)
                        ' The counter is read on every iteration and written back only when
                        ' CreateRuntime returned a runtime. CreateRuntime increments x by
                        ' reference, so a counter of 40 gives a runtime ID of 40 and stores 41.
                        x = ctl.Site.System(IMMSEnums.TableType.RunTimes_tt_e)
                        Dim rtimetemp As RuntimeBase = Nothing

                        rtimetemp = CreateRuntime(x, stn, prog)
                        If Not rtimetemp Is Nothing Then
                            ctl.Site.System(IMMSEnums.TableType.RunTimes_tt_e) = x
                            prog.Runtimes.Add(rtimetemp)
                        End If

                    Next
                End If

                If TypeOf prog Is BProgram Then

                    If prog.Runtimes.Count <> ctl.StationDevices.Count Then
                    End If

                Else

                    ' Any program that is not a BProgram is assumed to be an ACCProgram on an
                    ' ACCController, and AddSSGRuntime is called once for each SSG in SSGList. A
                    ' failed cast ends up in the outer Catch.
                    For Each ssg As CoreFramework.SSG In CType(ctl, CoreFramework.ACCController).SSGList

                        CType(prog, ACCProgram).AddSSGRuntime(prog, ssg, False)

                    Next

                    If CType(prog, ACCProgram).Runtimes.Count + CType(prog, ACCProgram).RuntimesSSGs.Count <> ctl.StationDevices.Count Then
                    End If


                End If
            Next


        Catch ex As Exception
            _flowHistoriesUeh.HandleException(ex, True)
        End Try

    End Function
    ''' <summary>
    ''' Loads the program's runtimes from RunTimes, then appends runtimes for stations still
    ''' uncovered and deletes duplicate rows. Returns True on success and False after a logged
    ''' exception.
    ''' </summary>
    Public Shared Function GetRunTimes(ByVal idb As IDbConnection, ByRef prog As ProgramBase) As Boolean

        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("GetRunTimes")
        Dim hsDeleteMe As Dictionary(Of Integer, Integer)
        Dim hs As Dictionary(Of Integer, Integer)
        Dim DeleteCont As Boolean
        Dim rdr As SqlClient.SqlDataReader
        Dim sSQL As String
        Dim i As Integer

        Try
            ' Ordering by LocalID means the first row read for each LocalID is the one kept, and
            ' later rows with the same LocalID are treated as duplicates.
            sSQL = "SELECT * FROM RunTimes WHERE ProgramID = " & prog.ProgramID & " order by LocalID"

            rdr = GetDataReader(idb, sSQL)
            hs = New Dictionary(Of Integer, Integer)
            hsDeleteMe = New Dictionary(Of Integer, Integer)
            While rdr.Read()
                Dim RunTime As RuntimeBase = New RuntimeBase()
                Dim localID As Integer


                localID = GetReaderItem(rdr, "LocalID", True, 0)
                'get runtimes by stationid and not rt id because the sql db
                'table may have extra/duplicate runtimes that were never 
                'synched to the actual program duing validation
                If hs.ContainsKey(localID) = False Then
                    hs.Add(localID, localID)
                    ' Rows whose LocalID is above the station count, or whose station
                    ' StationFromLocalID cannot find, are skipped without being queued for
                    ' deletion.
                    If localID <= prog.Controller.StationList.Count Then
                        Dim stn As Station
                        stn = prog.Controller.StationList.StationFromLocalID(GetReaderItem(rdr, "LocalID", True, 0))
                        If Not stn Is Nothing Then
                            RunTime.ID = GetReaderItem(rdr, "RuntimeID", True, 0)
                            RunTime.StationDevice = stn
                            RunTime.ProgramIndex = prog.ProgramIndex
                            RunTime.Program = prog
                            Dim dur As Double = GetReaderItem(rdr, "RunTime", True, 0)
                            ' When the X10 column passes the IsDBN test and is True, the stored
                            ' value is tenths, so 125 becomes 12.5. Any error while reading the
                            ' column is ignored and the value stays unscaled.
                            Try
                                If IsDBN(rdr.Item("X10")) = False Then
                                    If GetReaderItem(rdr, "x10", False, False) = True Then
                                        dur = dur / 10
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                            ' Caps the duration. For an ICC_Controller, program index 4 is capped
                            ' at 720. No_Controller is never capped. Every other type is capped at
                            ' Rules.MaxRuntime * 60, so a MaxRuntime of 10 allows at most 600.
                            Select Case prog.Controller.ControllerType
                                Case IMMSEnums.ControllerType_e.ICC_Controller
                                    If prog.ProgramIndex = 4 Then
                                        If dur > 720 Then dur = 720
                                    End If
                                Case IMMSEnums.ControllerType_e.No_Controller

                                Case Else
                                    If dur > (prog.Controller.Rules.MaxRuntime * 60) Then
                                        dur = prog.Controller.Rules.MaxRuntime * 60
                                    End If
                            End Select
                            RunTime.Duration = dur

                            ' For ET programs the duration is forced to 0 when the station belongs
                            ' to no program (ProgramIndex 0) or to a different program.
                            If prog.IsETProgram Then
                                If stn Is Nothing = False Then
                                    If stn.ProgramIndex = 0 Then
                                        If RunTime.Duration <> 0 Then
                                            RunTime.Duration = 0
                                        End If
                                    ElseIf prog.ProgramIndex <> stn.ProgramIndex Then
                                        If RunTime.Duration <> 0 Then
                                            RunTime.Duration = 0
                                        End If

                                    End If
                                End If
                            End If

                            RunTime.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.InSync
                            ' Each controller type has a limit on the list size (9, 48, 15, 42 or
                            ' 99). Once the limit is reached, further rows are dropped and are not
                            ' deleted from the table.
                            Select Case prog.Controller.ControllerType
                                Case IMMSEnums.ControllerType_e.SRC_Controller
                                    If prog.Runtimes.Count < 9 Then prog.Runtimes.Add(RunTime)
                                Case IMMSEnums.ControllerType_e.ICC_Controller
                                    If prog.Runtimes.Count < 48 Then prog.Runtimes.Add(RunTime)
                                Case IMMSEnums.ControllerType_e.ACC_Controller
                                    If prog.Runtimes.Count < 15 Then prog.Runtimes.Add(RunTime)
                                Case IMMSEnums.ControllerType_e.ICC
                                    If prog.Runtimes.Count < 42 Then prog.Runtimes.Add(RunTime)
                                Case IMMSEnums.ControllerType_e.None
                                    If prog.Runtimes.Count < 99 Then prog.Runtimes.Add(RunTime)
                                Case Else
                                    prog.Runtimes.Add(RunTime)
                            End Select

                        End If
                    End If
                Else
                    Dim rtID As Integer
                    rtID = GetReaderItem(rdr, "RuntimeID", True, 0)
                    If hsDeleteMe.ContainsKey(rtID) = False Then
                        hsDeleteMe.Add(rtID, rtID)
                    End If
                End If

            End While
            ' Same padding as in ValidatePrograms. New entries have no ID set, are marked NewData,
            ' and flag the program OldData. DeleteCont records that the list needs sorting.
            If prog.Runtimes.Count <> prog.Controller.StationList.Count Then
                For i = 0 To prog.Controller.StationList.Count - 1
                    If i > (prog.Runtimes.Count - 1) Then
                        Dim rtBase As RuntimeBase = New RuntimeBase()
                        rtBase.StationDevice = prog.Controller.StationList(i)
                        rtBase.ProgramIndex = prog.ProgramIndex
                        rtBase.Program = prog
                        rtBase.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.NewData)
                        prog.Runtimes.Add(rtBase)
                        DeleteCont = True
                        prog.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.OldData)

                    ElseIf (prog.Runtimes.Item(i).StationDevice.LocalID <> prog.Controller.StationList.Item(i).LocalID) Then
                        Dim rtBase As RuntimeBase = New RuntimeBase()
                        rtBase.StationDevice = prog.Controller.StationList(i)
                        rtBase.ProgramIndex = prog.ProgramIndex
                        rtBase.Program = prog
                        rtBase.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.NewData)
                        prog.Runtimes.Add(rtBase)
                        DeleteCont = True
                        prog.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.OldData)
                    End If
                Next
            End If
            ' Each duplicate RuntimeID is deleted with its own statement, reusing one command
            ' object on the same connection through ZombieIslandSQL.DBExecuteSQL.
            If hsDeleteMe.Count > 0 Then
                Dim zs As New ZombieIslandSQL
                Dim cmd As New SqlClient.SqlCommand
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                cmd.Connection = CType(idb, SqlClient.SqlConnection)
                For Each lgkey As Integer In hsDeleteMe.Values
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = "delete from runtimes where runtimeid = " & lgkey
                    zs.DBExecuteSQL(idb, cmd, False)

                Next

            End If
            ' The list is sorted only when padding appended entries out of station order.
            If DeleteCont Then prog.Runtimes.Sort()

            Return True

        Catch ex As IndexOutOfRangeException
        Catch ex As Exception
            ueh.HandleException(ex, True)
            Return False
        Finally
            ' Errors from Close are ignored so that Dispose still runs. Other errors here are
            ' reported through ueh.
            Try
                If Not IsNothing(rdr) Then
                    Try
                        rdr.Close()
                    Catch ex As Exception
                    End Try

                    rdr.Dispose()
                End If
            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Fills existing entries of Prog.RuntimesSSGs from RunTimesSSGs rows. This method never adds
    ''' entries, so the list must already hold one at position localid - 1; for example, LocalID 1
    ''' fills the first entry.
    ''' </summary>
    Public Shared Function GetRunTimesSSGs(ByVal idb As IDbConnection, ByRef Prog As ACCProgram) As Boolean

        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("GetRunTimesSSGs")
        Dim rdr As SqlClient.SqlDataReader
        Dim sSQL As String
        Dim rt As RuntimeBase

        Try
            sSQL = "SELECT * FROM RunTimesSSGs WHERE ProgramID = " & Prog.ProgramID & " order by LocalID"

            rdr = GetDataReader(idb, sSQL)

            While rdr.Read()

                rt = Prog.RuntimesSSGs(GetReaderItem(rdr, "localid", True, 0) - 1)

                If Not rt Is Nothing Then

                    ' Unlike GetRunTimes, the duration is taken as stored, with no X10 scaling and
                    ' no cap.
                    rt.Duration = GetReaderItem(rdr, "RunTime", True, 0)
                    rt.ID = GetReaderItem(rdr, "RuntimeID", True, 0)

                    ' The SSG is found by SSGID first. If that fails, the SSG at the same position
                    ' in SSGList is used, and errors from that fallback are ignored, leaving
                    ' StationDevice Nothing.
                    rt.StationDevice = CType(Prog.Controller, CoreFramework.ACCController).GetSSGByID(GetReaderItem(rdr, "SSGID", True, 0))
                    If rt.StationDevice Is Nothing Then
                        Try
                            rt.StationDevice = CType(Prog.Controller, CoreFramework.ACCController).SSGList(GetReaderItem(rdr, "localid", True, 0) - 1)

                        Catch ex As Exception

                        End Try
                    End If

                    rt.Program = Prog

                    rt.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.InSync

                End If

            End While

            ' Entries whose ID is still -1 are numbered from the RunTimesSSGs counter, which is
            ' advanced each time. With a counter of 7 and two such entries, they get IDs 7 and 8
            ' and the counter ends at 9.
            For Each rt In Prog.RuntimesSSGs
                If rt.ID = -1 Then
                    rt.ID = Prog.Controller.Site.System(IMMSEnums.TableType.RunTimesSSGs_tt_e)
                    Prog.Controller.Site.System(IMMSEnums.TableType.RunTimesSSGs_tt_e) += 1
                End If
            Next

            Return True

        Catch ex As Exception
            ueh.HandleException(ex, True)
            Return False
        Finally
            Try
                If Not IsNothing(rdr) Then
                    Try
                        rdr.Close()
                    Catch ex As Exception
                    End Try

                    rdr.Dispose()
                End If
            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Builds a runtime for one station and program, taking its ID from iNextRTID and advancing the
    ''' caller's counter by one. If anything throws, the handler runs and the function returns
    ''' Nothing, and ValidatePrograms checks for that.
    ''' </summary>
    Public Shared Function CreateRuntime(ByRef iNextRTID As Integer, ByVal stat As ControllerEmulation.IStationDevice, ByVal prog As ProgramBase) As CoreFramework.RuntimeBase

        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("CreateRuntime")

        Dim rtBase As New RuntimeBase()
        Try

            rtBase.ID = iNextRTID
            rtBase.StationDevice = stat
            rtBase.ProgramIndex = prog.ProgramIndex
            rtBase.Program = prog
            iNextRTID += 1

            Return rtBase

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Reads the schedule columns from the current row of a reader the caller has already
    ''' positioned. The mode flags are tested in the order weekday, interval, odd, even, so the
    ''' first true one wins, and if none is set SchedMode keeps its previous value.
    ''' </summary>
    Public Shared Function DecryptSchedule(ByVal rdr As SqlClient.SqlDataReader, ByRef prog As ProgramBase) As Boolean

        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("DecryptSchedule")
        Try

            Dim weekday As Boolean = GetReaderItem(rdr, "Weekday", True, False)
            Dim interval As Boolean = GetReaderItem(rdr, "Interval", True, False)
            Dim odd As Boolean = GetReaderItem(rdr, "Odd", True, False)
            Dim even As Boolean = GetReaderItem(rdr, "Even", True, False)

            If weekday Then
                prog.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.weekday_sm
                ' Day slots run from 0 for Sunday to 6 for Saturday. A column whose value
                ' GetReaderItem cannot supply falls back to False.
                prog.ProgramSchedule.dayOfWeek(0) = GetReaderItem(rdr, "Sunday", True, False)
                prog.ProgramSchedule.dayOfWeek(1) = GetReaderItem(rdr, "Monday", True, False)
                prog.ProgramSchedule.dayOfWeek(2) = GetReaderItem(rdr, "Tuesday", True, False)
                prog.ProgramSchedule.dayOfWeek(3) = GetReaderItem(rdr, "Wednesday", True, False)
                prog.ProgramSchedule.dayOfWeek(4) = GetReaderItem(rdr, "Thursday", True, False)
                prog.ProgramSchedule.dayOfWeek(5) = GetReaderItem(rdr, "Friday", True, False)
                prog.ProgramSchedule.dayOfWeek(6) = GetReaderItem(rdr, "Saturday", True, False)

            ElseIf interval Then
                prog.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.interval_sm
                ' IntervalDays falls back to 0 when GetReaderItem cannot supply a value.
                prog.ProgramSchedule.IntervalLength = GetReaderItem(rdr, "IntervalDays", True, 0)

            ElseIf odd Then
                prog.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.odd_sm
            ElseIf even Then
                prog.ProgramSchedule.SchedMode = IMMSEnums.ScheduleMode.even_sm
            End If
            Dim onoff As String

            ' A null pattern becomes seven Ys. Otherwise the stored text goes through
            ' GetScrubbed7DayPattern.
            If IsDBN(rdr.Item("IntervalOnOffPattern")) = True Then
                onoff = "YYYYYYY"
            Else
                onoff = GetScrubbed7DayPattern(GetReaderItem(rdr, "IntervalOnOffPattern", True, ""))
            End If

            prog.ProgramSchedule.IntervalOnOffPattern = onoff

            If IsDBN(rdr.Item("OddEvenOnOffPattern")) = True Then
                onoff = "YYYYYYY"
            Else
                onoff = GetScrubbed7DayPattern(GetReaderItem(rdr, "OddEvenOnOffPattern", True, ""))
            End If


            prog.ProgramSchedule.OddEvenOnOffPattern = onoff

            ' A null exclusion is None. Otherwise the stored number is used.
            If IsDBN(rdr.Item("IntervalOddEvenExclusion")) = True Then
                prog.ProgramSchedule.IntervalOddEvenExclusion = IMMSEnums.OddEvenDayExclusion.None
            Else
                prog.ProgramSchedule.IntervalOddEvenExclusion = GetReaderItem(rdr, "IntervalOddEvenExclusion", True, 0)
            End If

            ' Points the schedule back at its owning program after all of its fields are set.
            prog.ProgramSchedule.Program = prog

            Return True

        Catch ex As Exception
            ueh.HandleException(ex, True)
            Return False
        End Try
    End Function

End Class
End Namespace
