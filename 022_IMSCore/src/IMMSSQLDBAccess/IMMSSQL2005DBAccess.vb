' Provides shared SQL Server routines that keep an IMMSSystem object tree and the IMMS database in
' step: seeding default SystemValues keys, pushing every object in the tree to its table, and
' writing irrigation history rows. UpdateData walks the tree from the system down to alarms and
' passes each object to a Modify, Add or Delete routine on one caller-supplied connection.
' SaveContTodaysEvents runs DeleteEvents for each eligible controller, builds new HistoricalEvents
' rows from the controller emulator, and inserts them on a fresh connection. Registry key paths
' are kept as constants, and a shared exception handler is created once for the class.
Imports System.Data.SqlClient
Imports IMSCore.CoreFramework
Imports ControllerEmulation
Imports L337Toolkit
Imports DraraRen
Imports AccServerCore
Imports AccServerCore.AccCoreFramework
Imports GenericCommManager

Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess
        Private Const RegKeySoftware As String = "Software"
        Private Const RegKeyGarviNia As String = "Software\GarviNia\IMMS"
        Private Const RegKeyGarviNiaDevelopment As String = "Software\GarviNia\IMS Development"

        Private Const RegKeyIMMS As String = "Software\GarviNia\IMMS"
        ''' <summary>
        ''' Settings and Security are subkeys under the IMMS key path held by RegKeyIMMS.
        ''' </summary>
        Private Const RegKeySettings As String = "Software\GarviNia\IMMS\Settings"
        Private Const RegKeySecurity As String = "Software\GarviNia\IMMS\Security"

        ''' <summary>
        ''' Created once per type load and tagged with the class name; the methods below also create
        ''' their own local handlers.
        ''' </summary>
        Private Shared _ueh As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")

        ''' <summary>
        ''' Makes sure four SystemValues keys exist, inserting a default for each one missing, so
        ''' calling it again on a seeded database inserts nothing. Each key is checked with its own
        ''' SELECT and only a zero row count triggers the INSERT.
        ''' </summary>
        Shared Function AddSystemValuesDefaults(ByVal conn As SqlConnection)
            Try
                ' A connection that is already open is used as it is, and the method never closes
                ' it, so the caller keeps ownership of the connection.
                If conn.State = ConnectionState.Closed Then conn.Open()
                ' One command reads and a separate command inserts, so changing the insert text
                ' never disturbs the pending query text.
                Dim cmdInsert As New SqlCommand
                Dim cmd As New SqlCommand
                Dim dr As SqlDataAdapter
                Dim dt As DataTable

                cmdInsert.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                cmdInsert.Connection = conn

                cmd.Connection = conn
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                Dim stSt As String

                ' Worked case: on an empty table this SELECT fills no rows, Rows.Count is 0, and
                ' DBVERSION is inserted with the value '0'.
                stSt = "Select * from systemvalues where [ItemKey] = 'DBVERSION'"
                cmd.CommandText = stSt
                dt = New DataTable
                dr = New SqlDataAdapter(cmd)
                dr.Fill(dt)
                If dt.Rows.Count = 0 Then
                    stSt = "Insert into systemvalues ([ItemKey],[ItemValue]) values ('DBVERSION','0')"
                    cmdInsert.CommandText = stSt
                    cmdInsert.ExecuteNonQuery()
                End If

                ' A fresh DataTable is needed for each key; reusing the previous one would keep
                ' its rows after Fill, so Rows.Count would be nonzero and the missing key would be
                ' skipped.
                dt = New DataTable
                stSt = "Select * from systemvalues where [ItemKey] = 'WaterCost'"
                cmd.CommandText = stSt
                dr = New SqlDataAdapter(cmd)
                dr.Fill(dt)
                If dt.Rows.Count = 0 Then
                    stSt = "Insert into systemvalues ([ItemKey],[ItemValue]) values ('WaterCost','1.00')"
                    cmdInsert.CommandText = stSt
                    cmdInsert.ExecuteNonQuery()
                End If

                dt = New DataTable
                stSt = "Select * from systemvalues where [ItemKey] = 'WaterCostUnits'"
                cmd.CommandText = stSt
                dr = New SqlDataAdapter(cmd)
                dr.Fill(dt)
                If dt.Rows.Count = 0 Then
                    stSt = "Insert into systemvalues ([ItemKey],[ItemValue]) values ('WaterCostUnits','1.00')"
                    cmdInsert.CommandText = stSt
                    cmdInsert.ExecuteNonQuery()
                End If

                dt = New DataTable
                stSt = "Select * from systemvalues where [ItemKey] = 'ACCRuntimeResolution'"
                cmd.CommandText = stSt
                dr = New SqlDataAdapter(cmd)
                dr.Fill(dt)
                If dt.Rows.Count = 0 Then
                    ' The value is concatenated from CStr(1), giving the literal 1 unquoted, while
                    ' the other three defaults are written as quoted strings.
                    stSt = "INSERT into [SystemValues] (ItemKey,ItemValue)  VALUES ('ACCRuntimeResolution'," & CStr(1) & ")"
                    cmdInsert.CommandText = stSt
                    cmdInsert.ExecuteNonQuery()
                End If

                ' Disposal sits in its own Try with an empty Catch, so a failure while disposing
                ' never reaches the outer handler.
                Try
                    cmdInsert.Dispose()
                    cmd.Dispose()
                    dr.Dispose()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Any failure, including the open, ends the method here, so keys after the failing
                ' one are neither checked nor inserted.
                Dim ueh As New UnexpectedExceptionHandler("AddSystemValues")
                ueh.HandleException(ex, True)
            End Try
        End Function

        Shared Function DeleteDatabase(ByVal conn As SqlConnection) As Boolean
            Try

            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Writes the whole in-memory system to the database in parent-before-child order on one
        ''' connection. Each collection is walked in full and each item is passed to its routine,
        ''' which decides what to write.
        ''' </summary>
        Shared Function UpdateData(ByVal conn As SqlConnection, ByRef priam As IMMSSystem) As Boolean
            Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("UpdateDB")

            Try
                ' Update objects that are not owned by the system:
                ' NonWaterWindows

                ModifySystem(priam)

                ' System-level non-water windows are written before notes, maps and sites, as the
                ' inline comment requires.
                For Each nwx As NonWaterWindow In priam.NonWaterWindows  'need to keep first
                    ModifyNonWaterWindow(conn, nwx)
                Next

                For Each doc As Note In priam.NotesList
                    ModifyNote(conn, doc)
                Next

                'UPDATE prLMaps BEFORE updating systemsites, as the new maps won't exist with sites until they are added
                For Each m As SMMapReference In priam.Maps
                    ' Only the Added, Deleted and Modified states reach the database; a map in any
                    ' other state is passed over.
                    Select Case m.DataStatus
                        Case SharedLib.DataStatus_e.Added
                            AddMap(conn, m)
                        Case SharedLib.DataStatus_e.Deleted
                            DeleteMap(conn, m)
                        Case SharedLib.DataStatus_e.Modified
                            ModifyMap(conn, m)
                    End Select
                Next

                ' For each site: the site row, then its non-water windows, then each controller
                ' with its stations, programs and the children of each program.
                For Each bs As SiteBase In priam.SystemSites
                    ModifySite(conn, bs)
                    For Each nwx As NonWaterWindow In bs.SiteNonWaterWindows  'need to keep first
                        ModifyNonWaterWindow(conn, nwx)
                    Next
                    For Each wc As ControllerBase In bs.SiteControllers
                        ModifyController(conn, wc)
                        '----------------------------------------------------------------------
                        For Each st As Station In wc.StationList
                            ModifyStation(conn, st)
                        Next
                        '----------------------------------------------------------------------
                        For Each pg As ProgramBase In wc.ProgramsList
                            ModifyProgram(conn, pg)
                            ' Start times and runtimes are written right after their owning
                            ' program row.
                            For Each stt As ControllerEmulation.StartTime In pg.ProgramStartTimes
                                ModifyStartTime(conn, stt)
                            Next
                            For Each rt As RuntimeBase In pg.Runtimes
                                ModifyRunTime(conn, rt)
                            Next
                            '----------------------------------------------------------------------
                            For Each nwx As NonWaterWindow In wc.ControllerNonWaterWindows
                                ModifyNonWaterWindow(conn, nwx)
                            Next

                            ' ACC programs carry two extra lists: runtimes whose station device is
                            ' an SSG go to ModifyRunTimeSSG, and the ACC non-water window is
                            ' written only when one is set.
                            If TypeOf pg Is ACCProgram Then
                                For Each rt As RuntimeBase In CType(pg, ACCProgram).RuntimesSSGs
                                    If TypeOf rt.StationDevice Is SSG Then
                                        ModifyRunTimeSSG(conn, rt)
                                    End If
                                Next
                                If Not CType(pg, ACCProgram).NonWaterWindowACC Is Nothing Then
                                    ModifyACCNonWaterWindow(conn, CType(pg, ACCProgram).NonWaterWindowACC)
                                End If

                            End If
                        Next
                        '----------------------------------------------------------------------
                        If TypeOf wc Is ACCController Then
                            For Each accs As SensorACC In wc.Sensors
                                ModifyACCSensor(conn, accs)
                                For Each accsr As ACCSensorResponse In accs.SensorResponses
                                    ModifyACCSensorResponse(conn, accsr)
                                Next
                            Next

                            ' The flow meter goes through AddACCFlowSensor with False on every
                            ' update rather than through a Modify routine.
                            AddACCFlowSensor(conn, wc.FlowMeter, False)
                            For Each s As SSG In CType(wc, ACCController).SSGList
                                ModifySSG(conn, s)
                                ' The SSG itself is enumerated as a collection of StationACC, and
                                ' each member is written together with the SSG that holds it.
                                For Each st As StationACC In s
                                    ModifySSGMember(conn, s, st)
                                Next
                            Next
                            For Each cm As CustomManual In CType(wc, ACCController).CustomManualList
                                ModifyCustomManual(conn, cm)
                                For Each cme As CustomManualEvent In cm.CustomManualEvents
                                    ModifyCustomManualEvent(conn, cme)
                                Next
                            Next
                        End If

                        ' Alarms are written for every controller type, after the ACC-only data.
                        For Each a As Alarm In wc.AlarmList
                            ModifyAlarm(conn, a)
                        Next
                    Next
                Next
            Catch ex As Exception
                ' One exception ends the whole walk; no transaction is used here, so objects
                ' written before the failure stay written.
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Inserts each converted historical event as one HistoricalEvents row through a single
        ''' reused parameterised command. The connection is assigned to a SqlCommand, so it must be
        ''' a SqlConnection, and it is not opened here, so the caller has to open it first.
        ''' </summary>
        Shared Function InsertHistoricalIrrigationEvents(ByVal conn As IDbConnection, ByRef priam As IMMSSystem) As Boolean
            Dim cmd As SqlCommand
            Dim query As String
            Dim hist As ControllerEmulation.HistoricalIrrigationEvent

            Try
                cmd = New SqlCommand
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                cmd.Connection = conn
                cmd.CommandType = CommandType.Text

                For Each hist In priam.HistoricalEventsConverted

                    'Make Insert query
                    query = "INSERT INTO [HistoricalEvents] ([LocalID] ,[StationID] ,[ProgramLocalID] ,[StartTime] ,[Duration] ,[WaterFlow] ,[EventDate] ,[WaterFlowSetting], [SSGID])  VALUES (" & _
                    "@LocalID, @StationID, @ProgramLocalID, @StartTime, @Duration, @WaterFlow, @EventDate, @WaterFlowSetting, @SSGID)"

                    cmd.CommandText = query
                    ' Parameters are cleared for every row so each event's values replace the
                    ' previous ones instead of adding duplicate names.
                    cmd.Parameters.Clear()
                    ' The controller ID is stored in the LocalID column.
                    cmd.Parameters.AddWithValue("@LocalID", hist.ControllerID)
                    cmd.Parameters.AddWithValue("@StationID", hist.StationID)
                    cmd.Parameters.AddWithValue("@ProgramLocalID", hist.ProgramLocalID)
                    cmd.Parameters.AddWithValue("@StartTime", hist.StartTime)
                    cmd.Parameters.AddWithValue("@Duration", hist.Duration)
                    cmd.Parameters.AddWithValue("@WaterFlow", hist.WaterFlow)
                    cmd.Parameters.AddWithValue("@EventDate", hist.EventDate)
                    ' The water-flow setting is stored as its integer value.
                    cmd.Parameters.AddWithValue("@WaterFlowSetting", CInt(hist.WaterFlowSettings))
                    cmd.Parameters.AddWithValue("@SSGID", hist.SSGID)
                    cmd.ExecuteNonQuery()

                Next

            Catch ex As Exception
                ' The first failing insert stops the loop; rows inserted before it stay in the
                ' table.
                Dim ueh As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Removes today's HistoricalEvents rows for one controller on its own connection, so
        ''' rebuilding the day's events does not double them.
        ''' </summary>
        Private Shared Sub DeleteEvents(ByVal pc As ControllerBase)
            Dim ueh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
            Try
                ' Only controllers of a real type, with communication enabled and a successful
                ' download, are touched; the caller applies the same test.
                If pc.ControllerType <> IMMSEnums.ControllerType_e.No_Controller AndAlso pc.CommEnabled AndAlso pc.DownloadSucceeded Then
                    Dim cmd As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
                    Try
                        Dim st As String = "Delete from HistoricalEvents where eventdate = @EventDate and LocalID = @LocalID"
                        Try
                            ' The Using blocks close the connection and dispose the command even
                            ' when the delete throws.
                            Using conn As New SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                                Using cmdDel As New SqlClient.SqlCommand
                                    cmdDel.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                                    cmdDel.Connection = conn
                                    If cmdDel.Connection.State = ConnectionState.Closed Then
                                        cmdDel.Connection.Open()
                                    End If
                                    cmdDel.CommandText = st
                                    cmdDel.CommandType = CommandType.Text
                                    ' DateValue(Now) is today's date with a midnight time,
                                    ' matching the Now.Date written into EventDate by
                                    ' SaveContTodaysEvents.
                                    cmdDel.Parameters.AddWithValue("@EventDate", DateValue(Now))
                                    cmdDel.Parameters.AddWithValue("@LocalID", pc.ControllerID)
                                    cmdDel.ExecuteNonQuery()
                                End Using
                            End Using
                        Catch ex As Exception
                            ' Delete errors are handled here, so they stay inside this method and
                            ' do not reach the outer handler.
                            ueh.HandleException(ex, True)
                        End Try


                    Finally
                        If cmd IsNot Nothing Then cmd.Dispose()
                    End Try
                End If
            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds today's stored events from the emulator. For each eligible controller it
        ''' deletes today's rows, turns every sub-event of the first band collection into a new row,
        ''' and inserts all new rows at once when at least one row was built.
        ''' </summary>
        Shared Function SaveContTodaysEvents(ByVal priam As IMMSSystem) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
            Try
                Dim stEvents As New StartTimeProgramBands
                Dim da As New DataTable("HistoricalEvents")
                Dim flSaveEvents As Boolean = False
                Using conn As New SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    ' The table gives the new rows their HistoricalEvents columns; the filter uses
                    ' the day after today, formatted with the current UI culture's sortable
                    ' date-time pattern.
                    da = GetDataTable(conn, "select * from historicalevents where eventdate = '" & Format(Now.Date.AddDays(1).Date, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "'")

                    For Each bs As SiteBase In priam.SystemSites
                        For Each pc As ControllerBase In bs.SiteControllers

                            If pc.ControllerType <> IMMSEnums.ControllerType_e.No_Controller AndAlso pc.CommEnabled AndAlso pc.DownloadSucceeded Then
                                ' The delete runs right away on its own connection, before any new
                                ' row for this controller is inserted.
                                DeleteEvents(pc)

                                ' Rows built from band collection 0 are all stored with today's
                                ' date.
                                stEvents = pc.Emulator.BandCollectionsByDay(0)

                                For Each stt As StartTimeProgramBand In stEvents

                                    ' Sort(Nothing) uses the sub-events' default comparer, so the
                                    ' elements must be comparable; their sorted order sets the
                                    ' order in which rows are added.
                                    stt.SubEvents.Sort(Nothing)
                                    For Each sub1 As EMUSubEvent In stt.SubEvents
                                        Dim nr As DataRow = da.NewRow

                                        ' The flag turns on with the first row, so a run that
                                        ' builds no rows skips the insert step entirely.
                                        flSaveEvents = True
                                        nr.Item("LocalID") = pc.ControllerID
                                        nr.Item("StationID") = sub1.StationID
                                        nr.Item("ProgramLocalID") = sub1.ProgramID
                                        ' Each name lookup has its own Try, so a missing site,
                                        ' runtime, station or program leaves a blank name instead
                                        ' of dropping the row.
                                        Try
                                            nr.Item("SiteName") = pc.Site.FullName
                                        Catch ex As Exception
                                            nr.Item("SiteName") = ""
                                        End Try

                                        Try
                                            nr.Item("ControllerName") = pc.FullName
                                        Catch ex As Exception
                                            nr.Item("ControllerName") = ""
                                        End Try

                                        Try
                                            nr.Item("StationName") = sub1.ParentRuntTime.StationDevice.Name
                                        Catch ex As Exception
                                            nr.Item("StationName") = ""
                                        End Try

                                        Try
                                            nr.Item("ProgramName") = sub1.ParentRuntTime.Program.ProgramName
                                        Catch ex As Exception
                                            nr.Item("ProgramName") = ""
                                        End Try

                                        nr.Item("StartTime") = sub1.StartTimeEmulated
                                        nr.Item("Duration") = sub1.Duration
                                        nr.Item("WaterFlow") = sub1.WaterFlow
                                        nr.Item("EventDate") = Now.Date
                                        ' Emulated rows always get a WaterFlowSetting of 0.
                                        nr.Item("WaterFlowSetting") = 0
                                        nr.Item("SSGID") = sub1.SSGID

                                        ' For a positive SSG ID on an ACC controller, the SSG's
                                        ' full name replaces the station name when the SSG is
                                        ' found; an ID of 0 or a non-ACC controller keeps the
                                        ' station name.
                                        If sub1.SSGID > 0 AndAlso TypeOf pc Is ACCController Then
                                            Dim ssg As SSG = CType(pc, ACCController).GetSSGByID(sub1.SSGID)
                                            If ssg IsNot Nothing Then nr.Item("StationName") = ssg.FullName
                                        End If


                                        ' Yes is chosen only when the controller has an ET source
                                        ' and the program implements IETProgram with
                                        ' IsEnabledForET set; any other combination, such as an ET
                                        ' source with an IETProgram that is not enabled, gives
                                        ' NotApplicable.
                                        Dim iStWDR As StationWaterDeficitReconciled
                                        If Not pc.ETSource Is Nothing Then
                                            If TypeOf stt.ParentStartTime.ParentProgram Is IETProgram Then
                                                If CType(stt.ParentStartTime.ParentProgram, IETProgram).IsEnabledForET Then
                                                    iStWDR = StationWaterDeficitReconciled.Yes
                                                Else
                                                    iStWDR = StationWaterDeficitReconciled.NotApplicable
                                                End If
                                            Else
                                                iStWDR = StationWaterDeficitReconciled.NotApplicable
                                            End If
                                        Else
                                            iStWDR = StationWaterDeficitReconciled.NotApplicable
                                        End If
                                        nr.Item("WaterDeficitReconciled") = iStWDR
                                        da.Rows.Add(nr)
                                    Next
                                Next
                            End If
                        Next
                    Next
                    If flSaveEvents Then
                        Try
                            ' GetChanges returns only rows in the Added state, and returns Nothing
                            ' when there are none, so both cases are checked before inserting.
                            Dim db As DataTable = da.GetChanges(DataRowState.Added)
                            If Not db Is Nothing AndAlso db.Rows.Count > 0 Then
                                ' The insert runs on its own connection, separate from the one
                                ' used to read the schema.
                                Using dc As New SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                                    InsertHistoricalEvents(db, dc)
                                    Try
                                        ' Both tables are disposed after the insert inside their
                                        ' own Try, so a disposal error is reported without ending
                                        ' the surrounding block.
                                        da.Dispose()
                                        If db IsNot Nothing Then db.Dispose()
                                    Catch ex As Exception
                                        ueh.HandleException(ex, True)
                                    End Try
                                End Using
                            End If
                        Catch ex As Exception
                            ueh.HandleException(ex, True)
                        End Try
                    End If

                End Using
            Catch ex As Exception
                ' Any failure while building rows ends the method, and no rows are inserted for
                ' that run.
                ueh.HandleException(ex, True)
            Finally

            End Try
        End Function

    End Class
End Namespace
