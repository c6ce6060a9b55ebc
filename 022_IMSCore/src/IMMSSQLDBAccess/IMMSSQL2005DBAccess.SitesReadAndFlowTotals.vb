' Reads schedule and site rows from the database into program, site and controller objects, and
' builds a flow-totals table the first time it is missing. GetSites reads every location of one
' system, builds a conventional or ACC site per row, loads its controllers and non-water windows,
' then links each controller to its ET source and renumbers LocalIDs when duplicates were seen.
' DecryptSchedule copies one schedule row onto a program's schedule and uses
' GetScrubbed7DayPattern to force each on/off pattern to seven characters. HandleFlowTotals acts
' only when TableExists reports ACCFlowTotals absent: it creates the table, then fills it per
' controller from detail points first and controller-level history second. Most errors are logged
' through UnexpectedExceptionHandler and turned into a False result.
#Region "Imports"
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Data

Imports L337Toolkit
Imports GenericCommManager.mdlApplicationFeatures

Imports GenericCommManager.mdlDeclarations
Imports DraraRen
Imports DraraRen.GlobalUtility
Imports IMSCore.CoreFramework
Imports BellaNia
Imports System.Threading
Imports IMMSTools
Imports IMMSEnums
Imports SMLinkManager.LinkManager
Imports System.Data.Common

#End Region
Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess

#Region "Other Methods"

        ''' <summary>
        ''' Copies the mode flags, weekday mask, interval length, on/off patterns and odd/even
        ''' exclusion of one schedule row onto prog.ProgramSchedule. It returns True on success. Any
        ''' exception, such as a missing column or a DBNull in a flag column, is logged and gives
        ''' False, and prog may then be left partly updated.
        ''' </summary>
        Public Shared Function DecryptSchedule(ByVal rowitem As DataRow, _
                                               ByRef prog As ProgramBase) As Boolean
            Dim _methodName As String = "DecryptSchedule"
            Dim _exHandler As New UnexpectedExceptionHandler(_methodName)
            Try
                '-------------------------------
                'set or reset to default values
                '-------------------------------
                If CBool(rowitem("Weekday")) = True Then
                    ' The flags are tested in a fixed order: Weekday, then Interval, then Odd,
                    ' then Even. A row with both Weekday and Interval set therefore becomes
                    ' weekday mode. If no flag is set, SchedMode keeps whatever value it already
                    ' had.
                    prog.ProgramSchedule.SchedMode = ScheduleMode.weekday_sm
                    ' dayOfWeek is indexed from Sunday at 0 to Saturday at 6.
                    prog.ProgramSchedule.dayOfWeek(0) = CBool(rowitem("Sunday"))
                    prog.ProgramSchedule.dayOfWeek(1) = CBool(rowitem("Monday"))
                    prog.ProgramSchedule.dayOfWeek(2) = CBool(rowitem("Tuesday"))
                    prog.ProgramSchedule.dayOfWeek(3) = CBool(rowitem("Wednesday"))
                    prog.ProgramSchedule.dayOfWeek(4) = CBool(rowitem("Thursday"))
                    prog.ProgramSchedule.dayOfWeek(5) = CBool(rowitem("Friday"))
                    prog.ProgramSchedule.dayOfWeek(6) = CBool(rowitem("Saturday"))
                ElseIf CBool(rowitem("Interval")) = True Then
                    prog.ProgramSchedule.SchedMode = ScheduleMode.interval_sm
                    ' IntervalDays is read only in interval mode, so in the other modes
                    ' IntervalLength is left unchanged.
                    prog.ProgramSchedule.IntervalLength = CInt(rowitem("IntervalDays"))
                ElseIf CBool(rowitem("Odd")) = True Then
                    prog.ProgramSchedule.SchedMode = ScheduleMode.odd_sm
                ElseIf CBool(rowitem("Even")) = True Then
                    prog.ProgramSchedule.SchedMode = ScheduleMode.even_sm
                End If
                '--------------------------------------------------
                'Other values from the schedule.
                '--------------------------------------------------
                If Not rowitem.IsNull("FirstDate") Then
                    Try
                    Catch ex As Exception
                    End Try
                End If
                Dim stxt As String
                ' A NULL pattern means every day is on. A non-null pattern is padded or cut to
                ' exactly seven characters.
                If rowitem.IsNull("IntervalOnOffPattern") Then
                    stxt = "YYYYYYY"
                Else
                    stxt = GetScrubbed7DayPattern(CStr(rowitem("IntervalOnOffPattern")))
                End If

                prog.ProgramSchedule.IntervalOnOffPattern = stxt
                If rowitem.IsNull("OddEvenOnOffPattern") Then
                    stxt = "YYYYYYY"
                Else
                    stxt = GetScrubbed7DayPattern(CStr(rowitem("OddEvenOnOffPattern")))
                End If
                ' The stored value is cast straight to OddEvenDayExclusion, so it is expected to
                ' be one of that enum's integer values. NULL maps to None.
                If rowitem.IsNull("IntervalOddEvenExclusion") Then
                    prog.ProgramSchedule.IntervalOddEvenExclusion = OddEvenDayExclusion.None
                Else
                    prog.ProgramSchedule.IntervalOddEvenExclusion = CType(rowitem("IntervalOddEvenExclusion"), OddEvenDayExclusion)
                End If

                ' stxt still holds the odd/even pattern computed above. The exclusion step in
                ' between does not change it.
                prog.ProgramSchedule.OddEvenOnOffPattern = stxt
                ' Sets the back-reference from the schedule to its owning program.
                prog.ProgramSchedule.Program = prog
                Return True
            Catch ex As Exception
                _exHandler.HandleException(ex, True)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Normalises an on/off pattern to exactly seven characters. Empty or blank input gives all
        ''' "Y", short input is padded with "Y", and longer input is cut to its first seven
        ''' characters. For example, " YN " trims to "YN" and pads to "YNYYYYY", while "YNYNYNYNY"
        ''' becomes "YNYNYNY". The characters themselves are not checked.
        ''' </summary>
        Public Shared Function GetScrubbed7DayPattern(ByVal strIn As String) As String
            Dim _methodName As String = "GetScrubbed7DayPattern"
            Dim _exHandler As New UnexpectedExceptionHandler(_methodName)
            Try
                ' Trim comes from the VB runtime, which returns an empty string for Nothing, so a
                ' null input also reaches the all-"Y" branch.
                Dim sTemp As String = Trim(strIn)
                If Len(sTemp) = 0 Then
                    Return "YYYYYYY"
                End If
                Do While sTemp.Length < 7
                    sTemp = sTemp & "Y"
                Loop
                If sTemp.Length > 7 Then sTemp = Left(sTemp, 7)
                Return sTemp
            Catch ex As Exception
                _exHandler.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Loads every location row of priam's system as a site, appends it to priam.SystemSites
        ''' and fills in its controllers. withHammer is only passed on to GetControllers. A null
        ''' priam raises NullReferenceException to the caller. Other failures are logged and return
        ''' False, and any sites added before the failure stay in the list.
        ''' </summary>
        Public Overloads Shared Function GetSites(ByRef idb As IDbConnection, ByVal priam As IMMSSystem, Optional ByVal withHammer As Boolean = False) As Boolean
            Dim _methodName As String = "GetSites"
            Dim _exHandler As New UnexpectedExceptionHandler(_methodName)
            Dim strSQL As String
            Dim dta As SqlDataReader
            Dim SiteSaved As Boolean = False
            Dim hash As New Hashtable

            Try
                If priam Is Nothing Then
                    Throw New NullReferenceException
                End If


                ' The sort by localid then locationid sets the order of SystemSites, and the
                ' renumbering at the end follows that order.
                strSQL = "Select * from locations where systemid = " & priam.SystemID & " order by systemid, localid, locationid asc"
                dta = GetDataReader(idb, strSQL)

                Dim siteType As Integer


                Dim newSite As SiteBase
                While dta.Read()
                    ' SiteType 0, or a missing value, gives a conventional site. Any other value
                    ' gives an ACC site.
                    siteType = GetReaderItem(dta, "SiteType", True, 0)
                    If siteType = 0 Then
                        newSite = New SiteConventional()
                    Else
                        newSite = New SiteACC()
                    End If

                    newSite.CommEnabled = GetReaderItem(dta, "CommEnabled", True, True)
                    With newSite
                        .SiteID = GetReaderItem(dta, "LocationID", True, 0)
                        Try
                            ' Names longer than 35 characters are cut to 35. A failure reading the
                            ' name is ignored and leaves SiteName at its default.
                            Dim st2 As String = GetReaderItem(dta, "LocationName", True, "")
                            If Len(st2) > 35 Then st2 = Left(st2, 35)
                            .SiteName = st2

                        Catch ex As Exception
                        End Try
                        .System = priam
                        .CommType = GetReaderItem(dta, "Commtype", True, 0)
                        .RFID = GetReaderItem(dta, "RFID", True, 0)
                        .PhoneNumber = GetReaderItem(dta, "PhoneNumber", True, "")
                        .LocalID = GetReaderItem(dta, "LocalID", True, 0)
                        ' A LocalID of 0 is treated as 1, so a row stored with 0 and a row stored
                        ' with 1 count as duplicates.
                        If .LocalID = 0 Then .LocalID = 1
                        ' hash is only used to notice duplicate LocalIDs. Every site is still
                        ' added to the system, and a duplicate just sets SiteSaved so that all
                        ' sites are renumbered later.
                        If Not hash.ContainsKey(.LocalID) Then
                            hash.Add(.LocalID, newSite)
                        Else
                            SiteSaved = True
                        End If

                        .WaterFlowUnits = GetReaderItem(dta, "WaterFlowUnits", True, 0)
                        'BHS-76 flow units conversion 
                        Select Case priam.WaterFlowUnit
                            Case FlowUnit_e.GPM
                                If Not (.WaterFlowUnits = WaterFlowSetting_e.GPH Or _
                                    .WaterFlowUnits = WaterFlowSetting_e.GPM) Then
                                    .WaterFlowUnits = WaterFlowSetting_e.GPM
                                End If
                            Case FlowUnit_e.CubicMeters

                                If Not .WaterFlowUnits = WaterFlowSetting_e.M3PH Then
                                    .WaterFlowUnits = WaterFlowSetting_e.M3PH
                                End If
                            Case FlowUnit_e.Liters
                                If Not .WaterFlowUnits = WaterFlowSetting_e.LPM Then
                                    .WaterFlowUnits = WaterFlowSetting_e.LPM
                                End If
                        End Select

                        .MaxWaterFlow = GetReaderItem(dta, "WaterFlow", True)
                        .DamagedDate = GetReaderItem(dta, "DamagedDate", True, Nothing)
                        .DamagedTime = GetReaderItem(dta, "DamagedTime", True, Nothing)

                        .Description = GetReaderItem(dta, "Description", True, "")
                        .RepairFlag = GetReaderItem(dta, "RepairFlag", True, False)
                        .MapIDForStartup = GetReaderItem(dta, "MapID", True, 0)
                        .IPAddress = GetReaderItem(dta, "IPAddress", True, "")
                        .IPPort = GetReaderItem(dta, "IPPort", True, 0)
                        .ComPort = CType(GetReaderItem(dta, "ComPort", True, 0), Short)


                        Try
                            If TypeOf newSite Is SiteACC Then
                                ' UseWriteDelay exists only on SiteACC. A read failure here is
                                ' ignored, and the site keeps its default.
                                Dim temp As Boolean = GetReaderItem(dta, "UseWriteDelay", True, False)
                                CType(newSite, SiteACC).UseWriteDelay = temp
                            End If
                        Catch ex As Exception

                        End Try

                    End With
                    If Not newSite Is Nothing Then
                        ' Controllers must be loaded before the ET linking loop below, which walks
                        ' every site's SiteControllers.
                        GetControllers(idb, newSite, withHammer)
                        If TypeOf newSite Is SiteConventional Then
                            ' Conventional and ACC sites load their non-water windows under
                            ' different DeviceType_e values.
                            newSite.SiteNonWaterWindows = GetNonWaterWindows(idb, newSite, DeviceType_e.ControlMatic)
                        Else
                            newSite.SiteNonWaterWindows = GetNonWaterWindows(idb, newSite, DeviceType_e.Calsense)

                        End If
                        ' The site is added only after its controllers and windows are attached.
                        priam.SystemSites.Add(newSite)
                    End If
                    newSite.DataStatus = DataStatus_e.InSynch
                End While
                If Not dta Is Nothing Then
                    Try
                        dta.Close()
                        dta.Dispose()
                    Catch ex As Exception
                    End Try
                End If

                ' Second pass, run after all sites are read, so priam.GetETSource can find an ET
                ' source on any site. An ETSourceIDLoaded equal to the controller's own ID makes
                ' it its own source. A positive ID is looked up, and if the lookup fails the
                ' current ETSource is left unchanged. Zero or a negative ID clears it.
                For Each st As SiteBase In priam.SystemSites
                    For Each cn As ControllerBase In st.SiteControllers


                        If cn.ControllerID = cn.ETSourceIDLoaded Then

                            cn.ETSource = cn
                        ElseIf cn.ETSourceIDLoaded > 0 Then
                            Dim etm As IETController = priam.GetETSource(cn.ETSourceIDLoaded)
                            If Not etm Is Nothing Then cn.ETSource = etm
                        Else
                            cn.ETSource = Nothing
                        End If
                        If TypeOf cn Is BController Then
                            cn.IsETConnected = False
                        End If
                        ' For every controller, IsETConnected ends up equal to IsETSource.
                        If cn.IsETSource Then
                            cn.IsETConnected = True
                        Else
                            cn.IsETConnected = False
                        End If
                    Next
                Next

                ' When any LocalID was duplicated, every site is renumbered 1, 2, 3 and so on in
                ' list order. For example, stored LocalIDs 0, 1 and 3 become 1, 1 and 3 after the
                ' zero rule, which flags a duplicate, and the sites end up as 1, 2 and 3.
                If SiteSaved Then
                    Dim cnt As Integer = 1
                    For Each sb As SiteBase In priam.SystemSites
                        sb.LocalID = cnt
                        cnt += 1
                    Next
                End If
                Return True
            Catch ex As NullReferenceException
                ' A null system is passed back to the caller instead of being logged like other
                ' errors.
                Throw ex
            Catch ex As Exception
                _exHandler.HandleException(ex, True)
                Return False
            Finally
                Try
                    ' The reader may already have been closed after the loop, and it is closed
                    ' again here on every exit path, including after an exception.
                    If Not dta Is Nothing Then dta.Close()
                Catch ex As Exception
                    _exHandler.HandleException(ex, True)
                End Try
            End Try
        End Function
        ''' <summary>
        ''' Reads the schema version stored in the database into the shared _currentDBVersion, then
        ''' asks DBVersionUpdate to apply updates starting from that version.
        ''' </summary>
        Private Shared Function UpdateDBVersion(ByVal sqlConn As SqlClient.SqlConnection) As Boolean

            Try
                Dim [AutoVerUpdate] As New SQLVersionUpdate.DBVersionUpdate
                [AutoVerUpdate].DBConn = sqlConn

                Dim version As String = [AutoVerUpdate].GetCurrentVersionInDB(sqlConn)
                ' A database with no version recorded is treated as version "0", so the update
                ' loop starts from the beginning.
                If version Is Nothing Then version = "0"
                _currentDBVersion = version
                ' Returns True only when UpdateLoop succeeds. Otherwise, including after a logged
                ' exception, the Boolean result defaults to False.
                If [AutoVerUpdate].UpdateLoop(version, sqlConn) Then
                    Return True


                End If


            Catch ex As Exception
                Dim h As New UnexpectedExceptionHandler("UpdateDBVersion")
                h.HandleException(ex, True)
            End Try


        End Function
        ''' <summary>
        ''' Checks whether a user table exists, using OBJECT_ID with type 'U' on its own connection.
        ''' The query returns the string 'true' or 'false', which Convert.ToBoolean turns into the
        ''' result. A null name is sent as an empty string. Any exception is logged, and the
        ''' function then returns its default False.
        ''' </summary>
        Public Shared Function TableExists(tableNameAndSchema As String, connString As String) As Boolean
            Try
                Using conn As New SqlConnection(connString)
                    ' table name and schema in [dbo.Tablename] format
                    Dim cmd As New SqlCommand("IF OBJECT_ID(@tableName, 'U') IS NOT NULL SELECT 'true' ELSE SELECT 'false'", conn)
                    cmd.Parameters.AddWithValue("@tableName", If(tableNameAndSchema, String.Empty))
                    cmd.CommandType = CommandType.Text
                    conn.Open()
                    TableExists = Convert.ToBoolean(cmd.ExecuteScalar())
                End Using
            Catch ex As Exception
                Dim h = New UnexpectedExceptionHandler("IMMSSQLDBAccess", True)
                h.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' One-time backfill: it runs only when ACCFlowTotals does not yet exist. It creates the
        ''' table, then for each controller of type 4 or 6 inserts one row per report date. A
        ''' failure while creating the table, or at any later step, is logged by the inner handler.
        ''' That stops all remaining work, leaving the table in place with whatever rows were
        ''' already inserted.
        ''' </summary>
        Public Shared Sub HandleFlowTotals()
            Try
                If Not TableExists("dbo.ACCFlowTotals", ApplicationFeaturesManager.CurrentConnectionString) Then
                    Dim command As String
                    command = ""
                    ' The new table has an identity key, and every other column allows NULL.
                    command = "CREATE TABLE [dbo].[ACCFlowTotals]([ID] [int] IDENTITY(1,1) NOT NULL,[ControllerID] [int] NULL,[TotalFlow] [float] NULL,[CommDate] [datetime] NULL,[ReportType] [int] NULL,[IsComplete] [bit] NULL, CONSTRAINT [PK_ACCFlowTotals] PRIMARY KEY CLUSTERED  ( [ID] Asc ) WITH (IGNORE_DUP_KEY = OFF) ON [PRIMARY] ) ON [PRIMARY]"

                    Try
                        Using cn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                            ' Only the command is disposed here. The connection cn stays in use
                            ' for the queries and inserts below.
                            Using cm As New SqlCommand(command, cn)
                                cm.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                                If cm.Connection.State <> ConnectionState.Open Then
                                    cm.Connection.Open()
                                End If
                                cm.ExecuteNonQuery()
                            End Using
                            Dim dta As DataTable = GetDataTable(cn, "select controllerID from controllers where [type] = 4 or [type] = 6 order by controllerid asc")
                            ' The short date pattern of the current UI culture is used only to
                            ' build per-day dictionary keys, so two rows on the same calendar day
                            ' produce the same key.
                            Dim shortDatePattern As String = Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern
                            If Not dta Is Nothing AndAlso dta.Rows.Count > 0 Then


                                For Each row As DataRow In dta.Rows
                                    Dim sSQL As String = ""
                                    Dim controller As Integer = CInt(row("ControllerID"))
                                    ' dates is recreated for each controller and collects the days
                                    ' already written, so each controller gets at most one row per
                                    ' day.
                                    Dim dates As New Dictionary(Of String, Date)
                                    dates.Clear()
                                    ' First source: detail points summed per report date, along
                                    ' with the number of points for that day.
                                    sSQL = "select controllerid, reportdate, sum(flow) as totalflow, count(controllerid) as TotalCount from accflowdetailpoints where controllerid = " & controller & " group by controllerid, reportdate order by reportdate"
                                    Dim moredta As DataTable = Nothing
                                    Dim ecdta As DataTable = Nothing
                                    moredta = GetDataTable(cn, sSQL)
                                    If Not moredta Is Nothing Then
                                        For Each cmhRow As DataRow In moredta.Rows
                                            Dim reportDate As Date = CDate(cmhRow("ReportDate"))
                                            ' The key is the controller ID, a dash, and the
                                            ' culture's short date, so for controller 12 it is
                                            ' "12-" followed by that date.
                                            Dim key As String = controller & "-" & Format(reportDate.Date, shortDatePattern)
                                            If Not dates.ContainsKey(key) Then
                                                dates.Add(key, reportDate)

                                                ' CInt rounds the summed float to an integer using
                                                ' banker's rounding, so 2.5 becomes 2 and 3.5
                                                ' becomes 4. The stored total is therefore always a
                                                ' whole number.
                                                Dim total As Integer = CInt(cmhRow("TotalFlow"))
                                                Dim dtFT As Date = CDate(cmhRow("ReportDate"))
                                                ' The date is passed as a string in the culture's
                                                ' sortable pattern, year first with a 'T' before the
                                                ' time, and SQL Server converts it to datetime.
                                                Dim sDate As String = Format(dtFT, Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
                                                Dim bIsComplete As Boolean = False
                                                ' A day with at least 1440 detail points is marked
                                                ' complete. Fewer points store IsComplete as 0.
                                                ' ReportType is 0 in both cases.
                                                If cmhRow("TotalCount") >= 1440 Then bIsComplete = True


                                                Dim scommand As String = ""

                                                If bIsComplete = True Then
                                                    scommand = "Insert into ACCFlowTotals (ControllerID,TotalFlow,CommDate,ReportType,IsComplete) VALUES   (@ControllerID, @TotalFlow, @CommDate," & 0 & "," & 1 & ") "
                                                Else
                                                    scommand = "Insert into ACCFlowTotals (ControllerID,TotalFlow,CommDate,ReportType,IsComplete) VALUES   (@ControllerID, @TotalFlow, @CommDate," & 0 & "," & 0 & ") "
                                                End If


                                                Using cmdHandle As New SqlCommand(scommand, cn)
                                                    cmdHandle.Parameters.AddWithValue("@ControllerID", controller)
                                                    cmdHandle.Parameters.AddWithValue("@TotalFlow", total)
                                                    cmdHandle.Parameters.AddWithValue("@CommDate", sDate)
                                                    cmdHandle.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                                                    If cmdHandle.Connection.State <> ConnectionState.Open Then
                                                        cmdHandle.Connection.Open()
                                                    End If

                                                    cmdHandle.ExecuteNonQuery()
                                                End Using
                                            End If
                                        Next
                                    End If


                                    ' Second source: controller-level history. Each row's commdate
                                    ' is shifted back one day, so the yesterdayflow recorded on a
                                    ' given date is filed under the previous day.
                                    sSQL = "select controllerid,  dateadd(day,-1,commdate) as reportDate, yesterdayflow as totalflow  from ACCControllerLevelFlowHistories where(controllerid = " & controller & ") order by reportdate asc"

                                    ecdta = GetDataTable(cn, sSQL)

                                    If Not ecdta Is Nothing Then
                                        For Each flowRow As DataRow In ecdta.Rows
                                            Dim reportDate As Date = CDate(flowRow("ReportDate"))
                                            Dim key As String = controller & "-" & Format(reportDate.Date, shortDatePattern)
                                            ' History fills only the days the detail points did
                                            ' not cover, so detail-point totals take precedence
                                            ' for any day present in both sources.
                                            If Not dates.ContainsKey(key) Then
                                                dates.Add(key, reportDate)

                                                Dim total As Integer = CInt(flowRow("TotalFlow"))
                                                Dim dtFT As Date = CDate(flowRow("ReportDate"))
                                                Dim sDate As String = Format(dtFT, Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
                                                Dim bIsComplete As Boolean
                                                ' History totals are always stored as complete.
                                                bIsComplete = True


                                                Dim scommand As String = ""


                                                scommand = "Insert into ACCFlowTotals (ControllerID,TotalFlow,CommDate, ReportType, IsComplete) VALUES " & vbTab & "(@ControllerID, @TotalFlow, @CommDate," & 0 & "," & 1 & ")"


                                                ' This command is disposed in the Finally block, so
                                                ' it is released even when the insert throws.
                                                Dim cmdHandle As New SqlClient.SqlCommand(scommand, cn)
                                                Try
                                                    cmdHandle.Parameters.AddWithValue("@ControllerID", controller)
                                                    cmdHandle.Parameters.AddWithValue("@TotalFlow", total)
                                                    cmdHandle.Parameters.AddWithValue("@CommDate", sDate)
                                                    cmdHandle.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                                                    If cmdHandle.Connection.State <> ConnectionState.Open Then
                                                        cmdHandle.Connection.Open()
                                                    End If
                                                    cmdHandle.ExecuteNonQuery()
                                                Finally
                                                    If Not cmdHandle Is Nothing Then
                                                        cmdHandle.Dispose()
                                                    End If
                                                End Try
                                            End If 'If not dates(key)
                                        Next




                                    End If
                                    'convert ACCControllerLevelFlowHistories to ACCFlowTotals FlowPoints
                                Next

                            End If
                        End Using
                    Catch ex As Exception
                        Dim h As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
                        h.HandleException(ex, True)
                    End Try
                End If

            Catch ex As Exception
                Dim h As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
                h.HandleException(ex, True)
            End Try
        End Sub
#End Region

    End Class

End Namespace
