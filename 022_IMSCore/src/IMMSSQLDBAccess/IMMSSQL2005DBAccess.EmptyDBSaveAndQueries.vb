' Writes an in-memory irrigation system model into a newly created SQL Server database, and
' supplies the data-access helpers used around that save: running non-query SQL, returning readers
' and tables with retries on transport-level errors, listing the files in a backup, and reading
' the flow-unit setting from the registry. SaveDataToEmptySQLDB drives the save. It walks the
' system object from the top down (system record, default plant, historical events, notes, sites,
' then each controller's contents) and passes each object with the same connection to an Add
' method. Most methods catch their own exceptions, report them to UnexpectedExceptionHandler, and
' then return False or Nothing instead of throwing, so callers must test the result. ExecuteSQL
' and GetDataReader open the connection they are given if it is not already open, and leave it
' open.
Imports L337Toolkit.WindowsRegistryAccess
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Threading
Imports GenericCommManager
Imports System.Runtime.InteropServices
Imports L337Toolkit
Imports ControllerEmulation
Imports DraraRen
Imports DraraRen.GlobalUtility
Imports IMSCore.CoreFramework

Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess

#Region "Save to Empty DB"

        ''' <summary>
        ''' Inserts each row of historicalEventsTBL by calling the stored procedure
        ''' spInsert_HistoricalEvents once per row. Every row must carry all fourteen named columns.
        ''' A missing column or a failed insert throws, the error is reported, and the function
        ''' returns False. Rows run one at a time with no transaction, so rows before the failure
        ''' stay inserted. An empty table inserts nothing and returns True.
        ''' </summary>
        Private Shared Function InsertHistoricalIrrigationEvents(
                    ByVal historicalEventsTBL As DataTable,
                        ByVal SQLConn As SqlConnection) As Boolean
            Dim oUEH As New L337Toolkit.UnexpectedExceptionHandler("IMMSSQL2005DBAccess")
            Dim NewIDparam As SqlParameter
            Dim histEventRow As DataRow
            Dim RC As Boolean

            Try
                ' The inserts run on a connection opened here from
                ' ApplicationFeaturesManager.CurrentConnectionString, and the Using block disposes
                ' it when the loop ends or an insert fails.
                Using Conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    If Conn.State = ConnectionState.Closed Then
                        Conn.Open()
                    End If
                    Using oCmd As New SqlCommand
                        oCmd.Connection = Conn
                        oCmd.CommandType = CommandType.StoredProcedure
                        oCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                        ' This single output parameter object is created before the loop and added
                        ' again for every row, so all executions share it.
                        NewIDparam = New SqlParameter("@NewID", SqlDbType.Int)
                        NewIDparam.Direction = ParameterDirection.Output

                        For Each histEventRow In historicalEventsTBL.Rows
                            ' Clearing is needed because the same command runs for every row.
                            ' Without it parameters would pile up, and adding the shared
                            ' NewIDparam again while it is still in the collection would throw.
                            oCmd.Parameters.Clear()
                            With oCmd.Parameters
                                ' Row values are passed unchanged, so a DBNull in a column reaches
                                ' the procedure as a database NULL.
                                .Add(New SqlParameter("@LocalID", histEventRow("LocalID")))
                                .Add(New SqlParameter("@StationID", histEventRow("StationID")))
                                .Add(New SqlParameter("@ProgramLocalID", histEventRow("ProgramLocalID")))
                                .Add(New SqlParameter("@StartTime", histEventRow("StartTime")))
                                .Add(New SqlParameter("@Duration", histEventRow("Duration")))
                                .Add(New SqlParameter("@WaterFlow", histEventRow("WaterFlow")))
                                .Add(New SqlParameter("@EventDate", histEventRow("EventDate")))
                                .Add(New SqlParameter("@WaterFlowSetting", histEventRow("WaterFlowSetting")))

                                .Add(New SqlParameter("@SSGID", histEventRow("SSGID")))
                                .Add(New SqlParameter("@SiteName", histEventRow("SiteName")))
                                .Add(New SqlParameter("@ControllerName", histEventRow("ControllerName")))
                                .Add(New SqlParameter("@StationName", histEventRow("StationName")))
                                .Add(New SqlParameter("@ProgramName", histEventRow("ProgramName")))
                                .Add(New SqlParameter("@WaterDeficitReconciled", histEventRow("WaterDeficitReconciled")))
                                .Add(NewIDparam)
                            End With

                            oCmd.CommandText = "spInsert_HistoricalEvents"
                            oCmd.CommandType = CommandType.StoredProcedure
                            oCmd.ExecuteNonQuery()
                        Next
                    End Using
                End Using
                ' Reached only after every row has executed. Any exception skips this line and
                ' leaves RC at its default False.
                RC = True

            Catch ex As Exception
                oUEH.HandleException(ex, True)
            End Try

            Return RC
        End Function

        ''' <summary>
        ''' Saves the whole system object into an empty database in parent-before-child order,
        ''' opening conn if it is closed. A Nothing priam writes nothing and still returns True. An
        ''' exception stops the save at that point and is reported. The function then ends without
        ''' reaching Return True, so it gives False, and the objects already added stay in the
        ''' database.
        ''' </summary>
        Public Shared Function SaveDataToEmptySQLDB(ByVal conn As IDbConnection,
                                                    ByRef priam As CoreFramework.IMMSSystem) As Boolean
            Dim oUEH As New L337Toolkit.UnexpectedExceptionHandler("SaveDataToEmptyDB")
            Dim oCmd As New SqlCommand

            Try
                If priam Is Nothing = False Then
                    ' Open connection to the database
                    If conn.State = ConnectionState.Closed Then
                        conn.Open()
                    End If
                    oCmd.Connection = conn
                    oCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    ' The system record is written before any of the objects held under it.
                    SaveIMMSObj(conn, priam)

                    'If the system has no plants, add one
                    If priam.PlantsObj.Count = 0 Then
                        Dim IMMSPlant As New CoreFramework.Plant
                        ' The default plant is linked to priam through SystemObj before AddPlant
                        ' stores it, and joins PlantsObj only after the database write.
                        IMMSPlant.SystemObj = priam
                        IMMSPlant.Name = GenericCommManager.I18n.GetString("TEST_FESCUE_210")
                        IMMSPlant.Type = ETCalc.ETCalc.ePlantType.GRASS
                        IMMSPlant.Variety = ETCalc.ETCalc.eVariety.GRASS_FESCUE
                        AddPlant(conn, IMMSPlant)
                        priam.PlantsObj.Add(IMMSPlant)
                    End If

                    'Insert any historical irrigation events
                    If priam.HistoricalEventsConverted.Count > 0 Then
                        ' Skipped when there are no converted events, so an empty list does no
                        ' database work.
                        InsertHistoricalIrrigationEvents(conn, priam)
                    End If

                    ' Add all of the NWW to the database
                    For Each nww As CoreFramework.NonWaterWindow In priam.NonWaterWindows
                        AddNonWaterWindow(conn, nww, True)
                    Next

                    ' Add all of the notes to the database
                    For Each note As CoreFramework.Note In priam.NotesList
                        AddNote(conn, note, True)
                    Next

                    ' Add all of the sites to the database and set their IDs
                    For Each Site As CoreFramework.SiteBase In priam.SystemSites
                        ' Each site is added before its non-water windows and controllers. Each
                        ' controller is added before its stations, programs, windows, ACC items
                        ' and alarms. Reordering these calls would write a child before the parent
                        ' that holds it in the model.
                        AddSite(conn, Site, True)
                        ' Add the NWW associated with this site
                        For Each nww As CoreFramework.NonWaterWindow In Site.SiteNonWaterWindows
                            AddNonWaterWindow(conn, nww, True)
                        Next
                        ' Add all of the controllers in this site as conditions assume they have a parent site
                        For Each controller As CoreFramework.ControllerBase In Site.SiteControllers
                            AddController(conn, controller, True)

                            ' Add all of the stations associated with this controller
                            For Each station As CoreFramework.Station In controller.StationList
                                ' Stations are written before the programs of the same controller,
                                ' so they are already stored when runtimes whose StationDevice is
                                ' one of these stations are added.
                                AddStation(conn, station, True)
                            Next

                            ' Add all of the programs for this controller
                            For Each program As CoreFramework.ProgramBase In controller.ProgramsList
                                AddProgram(conn, program, True)
                                ' Add all of the start times for this program
                                For Each StTime As ControllerEmulation.StartTime In program.ProgramStartTimes
                                    AddStartTime(conn, StTime, True)
                                Next

                                ' add all of the runtimes associated with this program
                                For Each runtime As CoreFramework.RuntimeBase In program.Runtimes
                                    ' The runtime's StationDevice chooses the insert: a Station
                                    ' goes to AddNewRunTime and an SSG goes to AddRunTimeSSG. Any
                                    ' other device, or Nothing, is not saved, because TypeOf is
                                    ' False for both tests.
                                    If TypeOf runtime.StationDevice Is CoreFramework.Station Then
                                        AddNewRunTime(conn, runtime, True)
                                    ElseIf TypeOf runtime.StationDevice Is CoreFramework.SSG Then
                                        AddRunTimeSSG(conn, runtime, True)
                                    End If
                                Next
                                ' add any ssg runtimes for an acc program
                                If TypeOf program Is CoreFramework.ACCProgram Then
                                    ' ACC programs hold a second runtime list, RuntimesSSGs. Only
                                    ' its SSG-bound entries are saved, and they are written after
                                    ' the program's regular runtimes.
                                    For Each runtime As CoreFramework.RuntimeBase In CType(program, CoreFramework.ACCProgram).RuntimesSSGs
                                        If TypeOf runtime.StationDevice Is CoreFramework.SSG Then
                                            AddRunTimeSSG(conn, runtime, True)
                                        End If
                                    Next
                                End If
                            Next

                            ' Add any non-water windows assigned to this controller
                            For Each nww As CoreFramework.NonWaterWindow In controller.ControllerNonWaterWindows
                                AddNonWaterWindow(conn, nww, True)
                            Next

                            ' Add the ACC non-water window
                            If TypeOf controller Is CoreFramework.ACCController Then
                                ' For ACC controllers, each program's ACC non-water window is
                                ' saved when one is set; programs without one are skipped.
                                For Each prog As CoreFramework.ACCProgram In controller.ProgramsList
                                    If (prog.NonWaterWindowACC Is Nothing = False) Then
                                        AddACCNonWaterWindow(conn, prog.NonWaterWindowACC, True)
                                    End If
                                Next
                            End If

                            ' Add the list of sensors
                            If TypeOf controller Is CoreFramework.ACCController Then
                                ' Add the list of sensors
                                For Each sensor As CoreFramework.SensorACC In controller.Sensors
                                    AddACCSensor(conn, sensor, True)
                                    For Each SensorResp As CoreFramework.ACCSensorResponse In sensor.SensorResponses
                                        AddACCSensorResponse(conn, SensorResp, True)
                                    Next
                                Next
                                ' The flow meter is saved once per ACC controller, after all
                                ' sensors and their responses.
                                AddACCFlowSensor(conn, controller.FlowMeter, True)

                                ' Add the list of SSG's
                                For Each ssg As CoreFramework.SSG In CType(controller, CoreFramework.ACCController).SSGList
                                    ' Each SSG is added before its member stations, and both come
                                    ' after this controller's stations were added above.
                                    AddSSG(conn, ssg, True)
                                    'Add the SSG Members
                                    For Each SSGMember As CoreFramework.StationACC In ssg
                                        AddSSGMember(conn, ssg, SSGMember, True)
                                    Next
                                Next

                                For Each customManual As CoreFramework.CustomManual In CType(controller, CoreFramework.ACCController).CustomManualList
                                    ' Each custom manual is saved before its own events.
                                    AddCustomManual(conn, customManual, True)
                                    'Add the Cust. Manual Event
                                    For Each cme As CoreFramework.CustomManualEvent In customManual.CustomManualEvents
                                        AddCustomManualEvent(conn, cme, True)
                                    Next
                                Next

                            End If

                            ' Now add all of the alarms assigned to the controller
                            For Each al As CoreFramework.Alarm In controller.AlarmList
                                ' Alarms are the last items saved for a controller. They are the
                                ' only calls here that pass False as the final argument; every
                                ' other Add call passes True.
                                AddAlarm(conn, al, False)
                            Next

                        Next
                    Next

                End If
                ' Also reached when priam is Nothing, because the save block is skipped rather
                ' than returned from.
                Return True
            Catch ex As Exception
                oUEH.HandleException(ex, True)
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Checks that Conn can be opened. A closed connection is opened and left open; any other
        ''' state returns True without a call. If Open throws, the error is not reported: Err.Number
        ''' for the caught exception goes into errNum and the result is False.
        ''' </summary>
        Public Shared Function TestConnection(ByVal Conn As SqlConnection, Optional ByRef errNum As Integer = 0) As Boolean
            Try
                If Conn.State = ConnectionState.Closed Then
                    Conn.Open()
                End If
                Return True

            Catch ex As Exception
                errNum = Err.Number
                Return False
            End Try
        End Function

#Region "Query execution"

        ''' <summary>
        ''' This is a little helper function that takes a regular SQL statement which 
        ''' does not return data and executes it.  This is used for DDL but can be used to 
        ''' execute a regular INSERT or UPDATE.
        ''' </summary>
        ''' <param name="idb">IDbConnection.  The connection to the database.</param>
        ''' <param name="icmd">IDbCommand.  ByRef so that we can re-use it if need be.</param>
        ''' <param name="sql">String. SQL statement to execute.</param>
        ''' <returns>Boolean.</returns>
        ''' <remarks>The command object here needs to be passed in from the calling
        ''' procedure scope because some of the creation attributes can be data specific.
        ''' This implements a polymorphism within the call to execute over multiple database
        ''' types.  E.g. we can do MSSQLServer 2005 and MS Access.</remarks>
        Public Shared Function ExecuteSQL(ByVal idb As IDbConnection, _
                                  ByRef icmd As IDbCommand, _
                                  ByRef sql As String) As Boolean

            ' For a SqlConnection the statement runs here and the function returns True. For any
            ' other connection an OleDbCommand is built and handed back through icmd without being
            ' run, and the function ends with False. An error while opening, building or running
            ' is reported and also gives False.
            Try


                ' Open connection to the database
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If

                ' This is a bit of a hack; we're having to check for the type of the 
                ' database object in order to create the command object with the proper
                ' type and compatible syntax.
                If TypeOf (idb) Is SqlConnection Then
                    ' The timeout is set only on the SqlCommand; the OleDbCommand keeps its
                    ' default.
                    icmd = New SqlCommand
                    icmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                Else
                    icmd = New OleDbCommand
                End If
                icmd.Connection = idb
                icmd.CommandText = sql
                icmd.CommandType = CommandType.Text
                If TypeOf (idb) Is SqlConnection Then
                    icmd.ExecuteNonQuery()
                    Return True
                End If

            Catch ex As Exception
                Dim oUEH As New L337Toolkit.UnexpectedExceptionHandler("ExecuteSQL")
                oUEH.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Runs sql on cn and returns the open SqlDataReader. The command is disposed on return,
        ''' but the reader and the connection stay open for the caller to close. cn has to be a
        ''' SqlConnection, because it is converted to one for the SqlCommand constructor. Any
        ''' failure that ends the loop gives Nothing.
        ''' </summary>
        Public Shared Function GetDataReader(ByVal cn As IDbConnection, ByVal sql As String) As SqlDataReader
            Dim oUEH As New L337Toolkit.UnexpectedExceptionHandler("GetDataTable")
            Dim nErrRetry As Integer
            Dim sqlDR As SqlDataReader

            Do

                Try
                    If cn.State <> ConnectionState.Open Then
                        cn.Open()
                    End If
                    Using sqlCmd As New SqlCommand(sql, cn)
                        sqlCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                        sqlDR = sqlCmd.ExecuteReader
                        Return sqlDR
                    End Using

                Catch ex As Exception
                    ' Every error is reported before the retry test, so a transport error that is
                    ' retried still reaches the handler each time.
                    oUEH.HandleException(ex, True)
                    ' A transport-level error matching this wildcard pattern clears every
                    ' SqlClient pool and tries again. The first and second such errors retry; the
                    ' third sets nErrRetry to 3 and stops, so there are at most three attempts.
                    If ex.Message Like "A transport-level error has occurred " & _
                        "when sending the request to the server*" Then
                        SqlConnection.ClearAllPools()
                        nErrRetry += 1
                        If nErrRetry < 3 Then Continue Do
                    End If
                    ' Any other error, or the third transport error, ends the loop, and the
                    ' function returns Nothing.
                    Exit Do

                Finally

                End Try
            Loop
        End Function

        ''' <summary>
        ''' Fills a DataTable with the result of sql. Transport-level errors are retried as in
        ''' GetDataTable's inner handler, but only the error that ends the attempts is reported. A
        ''' query with no rows still returns a table with its columns and no rows; a failure returns
        ''' Nothing.
        ''' </summary>
        Public Shared Function GetDataTable( _
            ByVal idb As IDbConnection, _
            ByVal sql As String) As DataTable

            Dim dt As New DataTable
            Dim oUEH As New L337Toolkit.UnexpectedExceptionHandler("GetDataTable")
            Dim nErrRetry As Integer

            Do

                Try
                    ' The adapter is given a connection string, so it makes its own connection,
                    ' opens it for Fill and closes it afterwards. After ClearAllPools, a retry
                    ' therefore starts from a cleared pool.
                    Using da As New SqlDataAdapter(sql, ApplicationFeaturesManager.CurrentConnectionString)
                        Try
                            da.Fill(dt)
                        Catch ex As Exception
                            If ex.Message Like "A transport-level error has occurred " & _
                                "when sending the request to the server*" Then
                                SqlConnection.ClearAllPools()
                                nErrRetry += 1
                                ' After the third transport error, and on any other Fill error,
                                ' the inner Catch passes the error on to the outer Catch, which
                                ' reports it and returns Nothing.
                                If nErrRetry < 3 Then Continue Do
                            End If
                            Throw
                        End Try
                    End Using

                    Return dt


                Catch ex As Exception
                    ' This Catch reports the error, whether from Fill or outside it, and the
                    ' function returns Nothing.
                    oUEH.HandleException(ex, True)
                    Exit Do

                Finally

                End Try
            Loop
        End Function

#End Region



#Region "Backup and Restore"
        ''' <summary>
        ''' Lists the data and log files recorded in the backup fileName by running RESTORE
        ''' FILELISTONLY against the master database on serverName with Windows integrated security.
        ''' fileName goes in as a parameter and must be a path the SQL Server instance can read.
        ''' Returns one row per file, or Nothing after a reported error.
        ''' </summary>
        Public Shared Function RestoreFileList(ByVal fileName As String, ByVal serverName As String) As DataTable
            Dim tblRestoreList As DataTable
            Dim daRestoreList As SqlDataAdapter

            Try
                Dim cn As New SqlClient.SqlConnection(ApplicationFeaturesManager.ConvertConnString("Data Source=" & serverName & "; Integrated Security=SSPI; Pooling='true'; Initial Catalog=master"))
                Dim sqlQry As String = " RESTORE FILELISTONLY FROM DISK = @FileName"

                daRestoreList = New SqlDataAdapter(sqlQry, cn)
                daRestoreList.SelectCommand.Parameters.AddWithValue("@FileName", fileName)

                tblRestoreList = New DataTable
                ' Fill opens the still-closed connection for the query and closes it again
                ' afterwards.
                daRestoreList.Fill(tblRestoreList)

                cn.Close()
                cn.Dispose()
                daRestoreList.Dispose()

                Return tblRestoreList

            Catch ex As Exception
                Dim Utility As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
                Utility.HandleException(ex, True)
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Returns the value named strName under regkey. It returns Nothing when strName is Nothing
        ''' or empty (Len gives 0 for both) or when the value is absent. If regkey is Nothing the
        ''' call fails, the error is reported, and Nothing is returned; the callers below get this
        ''' result when the Settings subkey is missing.
        ''' </summary>
        Public Shared Function GetRegisKeyValue(ByVal regkey As Microsoft.Win32.RegistryKey, ByVal strName As String) As Object
            Dim oReturnVal As Object
            Dim oUEH As New L337Toolkit.UnexpectedExceptionHandler("GetRegisKeyValue")

            Try
                If Len(strName) = 0 Then
                    oReturnVal = Nothing
                    Exit Function
                End If

                oReturnVal = regkey.GetValue(strName)

            Catch ex As Exception
                oUEH.HandleException(ex, True)
            End Try

            Return oReturnVal

        End Function

        ''' <summary>
        ''' Reads WaterFlowSetting from the Settings subkey of the application's key under
        ''' HKEY_LOCAL_MACHINE, opened read-only, and returns it as FlowUnit_e. The result is 0 when
        ''' the key, subkey or value is missing, or when CInt cannot convert the value. For example,
        ''' a stored string "3" returns 3 and a non-numeric string returns 0.
        ''' </summary>
        Public Shared Function GetWaterFlowSettingsReadonly() As FlowUnit_e
            Dim regkey As Microsoft.Win32.RegistryKey
            Dim oUEH As New L337Toolkit.UnexpectedExceptionHandler("GetWaterFlowSettings")
            Dim curWaterFlowSetting As FlowUnit_e
            Dim regValue As Object

            Try
                regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\GarviNia\IMMS", False)
                GetWaterFlowSettingsReadonly = 0
                If regkey IsNot Nothing Then

                    ' The parent handle is closed once the Settings subkey has been opened from
                    ' it. The subkey handle remains usable on its own and is closed further down.
                    Dim parentKey As Microsoft.Win32.RegistryKey = regkey
                    regkey = regkey.OpenSubKey("Settings")
                    parentKey.Close()

                    curWaterFlowSetting = 0
                    regValue = GetRegisKeyValue(regkey, "WaterFlowSetting")
                    If Not regValue Is Nothing Then
                        Try
                            ' A conversion error is swallowed without being reported, and Finally
                            ' still stores curWaterFlowSetting, which stays 0 in that case.
                            curWaterFlowSetting = CInt(regValue)
                        Catch ex As Exception

                        Finally
                            GetWaterFlowSettingsReadonly = curWaterFlowSetting
                        End Try
                    End If
                    If regkey IsNot Nothing Then regkey.Close()

                End If

            Catch ex As Exception
                oUEH.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Reads WaterFlowSetting from the same key and subkey as GetWaterFlowSettingsReadonly,
        ''' with the same CInt conversion and the same swallowing of conversion errors.
        ''' </summary>
        Public Shared Sub ReadRegisValuesReadonly(ByVal priam As CoreFramework.IMMSSystem)
            Dim regkey As Microsoft.Win32.RegistryKey
            Dim oUEH As New L337Toolkit.UnexpectedExceptionHandler("ReadRegisValues")
            Dim curWaterFlowSetting As FlowUnit_e
            Dim regValue As Object

            Try
                regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\GarviNia\IMMS", False)
                If regkey IsNot Nothing Then

                    Dim parentKey As Microsoft.Win32.RegistryKey = regkey
                    regkey = regkey.OpenSubKey("Settings")
                    parentKey.Close()

                    curWaterFlowSetting = 0
                    regValue = GetRegisKeyValue(regkey, "WaterFlowSetting")
                    If Not regValue Is Nothing Then
                        Try
                            curWaterFlowSetting = CInt(regValue)
                        Catch ex As Exception

                        Finally

                        End Try
                    End If


                    ' Clean up.

                    regkey.Close()
                End If

            Catch ex As Exception
                oUEH.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the HistoricalEvents rows whose localid equals ctlr.ControllerID, whose
        ''' WaterDeficitReconciled is 2, and whose eventDate is at or before yesterday at midnight.
        ''' If eventDate holds a time of day, an event at noon yesterday falls after the cutoff and
        ''' is left out. Errors give Nothing, whether raised while building the query here or inside
        ''' GetDataTable.
        ''' </summary>
        Public Shared Function GetETHistoricalEventsByController(ByVal idb As IDbConnection, _
                                                                 ByVal ctlr As CoreFramework.ControllerBase) As DataTable

            Try

                ' SortableDateTimePattern is the fixed yyyy-MM-ddTHH:mm:ss form in every culture,
                ' so the cutoff text does not depend on the UI language.
                Dim sql As String = "Select * from HistoricalEvents where localid = " & _
                                  ctlr.ControllerID & _
                                  " and WaterDeficitReconciled = 2 and eventDate <= '" & _
                                  Format(Now.Date.AddDays(-1), Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "'"

                Return GetDataTable(idb, sql)

            Catch ex As Exception
                Dim oUEH As New L337Toolkit.UnexpectedExceptionHandler("IMMSSQLDBAccess")
                oUEH.HandleException(ex, True)
            End Try
        End Function

    End Class
End Namespace
