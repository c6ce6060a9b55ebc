' Brings a SQL Server database forward from whatever version its SystemValues table records to the
' version this class targets. UpdateLoop first runs a bundled script of tables and procedures,
' then calls DoUpdate repeatedly. Each DoUpdate call picks one step method from the current
' version string and stores the step's result back into that string, so the loop advances one
' version per pass. Each step changes the schema through the shared m_DBConn connection and then
' records its new version through UpdatingDBVersion. The connection must be assigned, through
' UpdateLoop or DBConn, before any step runs.
Imports System.Data.SqlClient

Imports L337Toolkit
Imports DraraRen

Partial Public Module SQLVersionUpdate
    Partial Public Class DBVersionUpdate
        ''' <summary>
        ''' Set by the parameterised constructor; none of the update logic shown here reads it.
        ''' </summary>
        Public FileName As String
        ''' <summary>
        ''' Connection used by every instance step, by UpdatingDBVersion and by the schema helpers;
        ''' UpdateLoop overwrites it with the connection it is given.
        ''' </summary>
        Private m_DBConn As SqlConnection
        ''' <summary>
        ''' Shared error handler for the instance methods; the catch blocks pass each caught
        ''' exception to it with the flag set to True.
        ''' </summary>
        Dim ehl As New L337Toolkit.UnexpectedExceptionHandler("DBVersionUpdate")
        ''' <summary>
        ''' Only stores the file name; the connection still has to be supplied separately before
        ''' updating.
        ''' </summary>
        Public Sub New(ByVal fileName As String)
            Me.FileName = fileName
        End Sub

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Lets callers supply the connection without going through UpdateLoop, for example before
        ''' calling DoUpdate or UpdatingDBVersion directly.
        ''' </summary>
        Public Property DBConn() As SqlConnection
            Get
                Return m_DBConn
            End Get
            Set(ByVal value As SqlConnection)
                m_DBConn = value
            End Set
        End Property
        ''' <summary>
        ''' Runs exactly one upgrade step chosen by the incoming version and replaces ptrVer with
        ''' the version the step returns, so the caller's variable tracks progress. It returns True
        ''' when a step was chosen, even if that step failed and left ptrVer as Nothing, and returns
        ''' False for an unrecognised version. A Nothing version matches no case, so the next call
        ''' returns False and stops UpdateLoop.
        ''' </summary>
        Public Function DoUpdate(ByRef ptrVer As String) As Boolean
            ' "0", "1" and "1.0" all count as the baseline; Update1 only records "1.1", and the
            ' Return stops the second Select from running in the same call.
            Select Case ptrVer
                Case "0", "1", "1.0"
                    ptrVer = Update1()
                    Return True
            End Select

            Select Case ptrVer
                ' "1.1" and "1.2" share a path. For a database at "1.2", Update1_1_1_2 adds
                ' HistoricalEvents.SSGID only if it is absent and writes "1.2". Update1_3 then
                ' adds its four columns and writes "1.3", so one call moves the database from
                ' "1.2" to "1.3".
                Case "1.1", "1.2"
                    ptrVer = Update1_1_1_2()
                    ' Update1_3 is skipped when the first step returned Nothing, so a failed step
                    ' does not record "1.3".
                    If ptrVer IsNot Nothing Then ptrVer = Update1_3()
                    Return True
                Case "1.3"
                    ptrVer = Update1_4()
                    Return True
                Case "1.4"
                    ptrVer = Update1_5()
                    Return True
                Case "1.5"
                    ptrVer = Update1_6()
                    Return True
                Case "1.6"
                    ptrVer = CreateVWSRCStationsView()
                    Return True
                Case "1.7"
                    ptrVer = CreateVWOverview()
                    Return True
                Case "1.8"
                    ptrVer = CreateACCStationAndSSGDataTables()
                    Return True
                Case "1.9"
                    ptrVer = UpdateAlarmsTable()
                    Return True
                Case "1.10"
                    ptrVer = UpdateAlarmsLogAndStoredProcs()
                    Return True
                Case "1.11"
                    ptrVer = UpdateAlarmModifySproc()
                    Return True
                Case "1.12"
                    ptrVer = CreatePlantsTable()
                    Return True
                Case "1.13"
                    ptrVer = UpdateDeletePlantsSproc()
                    Return True
                Case "1.14"
                    ptrVer = InsertPlantSproc()
                    Return True
                Case "1.15"
                    ptrVer = DeleteSpecificPlantSproc()
                    Return True
                Case "1.16"
                    ptrVer = UpdateStationsTable()
                    Return True
                Case "1.17"
                    ptrVer = UpdateUpdateStationSproc()
                    Return True
                Case "1.18"
                    ptrVer = UpdateInsertStationSproc()
                    Return True
                Case "1.19"
                    ptrVer = UpdatingProgramsTable()
                    Return True
                Case "1.20"
                    ptrVer = UpdateModifyUpdateProgramProcedure()
                    Return True
                Case "1.21"
                    ptrVer = UpdateModifyInsertProgramProcedure()
                    Return True
                Case "1.22"
                    ptrVer = UpdatingStationsWithEfficiency()
                    Return True
                Case "1.23"
                    ptrVer = UpdateMakeRouteChangesSystemWide()
                    Return True
                Case "1.24"
                    ptrVer = UpdateAddSiteName()
                    Return True
                Case "1.25"
                    ptrVer = UpdateSupportForETSourceSerialNumber()
                    Return True
                Case "1.26"
                    ptrVer = UpdateSupportForkWatt()
                    Return True
                Case "1.27"
                    ptrVer = UpdateSupportForkWatt2()
                    Return True
                Case "1.28"
                    ptrVer = UpdateSupportForFlowAlarms()
                    Return True
                Case "1.29"
                    ptrVer = UpdateProceduresForFlowAlarms()
                    Return True
                Case "1.30"
                    ptrVer = UpdateBackupSystemSettingsChanges()
                    Return True
                Case "1.31"
                    ptrVer = UpdateSupportForPulsePerUnit()
                    Return True
                Case "1.32"
                    ptrVer = UpdateModifyUpdateSSGProcedure()
                    Return True
                Case "1.33"
                    ptrVer = UpdateModifyInsertSSGProcedure()
                    Return True
                Case "1.34"
                    ptrVer = UpdateSupportForReadRainWindTemp()
                    Return True
                Case "1.35"
                    ptrVer = UpdateModifyUpdateControllerProc2()
                    Return True
                Case "1.36"
                    ptrVer = UpdateModifyInsertControllerProc2()
                    Return True
                Case "1.37"
                    ptrVer = UpdateETDetailDataPointsTable()
                    Return True
                Case "1.38"
                    ptrVer = UpdateTo39()
                    Return True
                Case "1.39"
                    ptrVer = UpdateTo40()
                    Return True
                Case "1.40"
                    ptrVer = UpdateTo41()
                    Return True
                Case "1.41"
                    ptrVer = UpdateTo42()
                    Return True
                Case "1.42"
                    ptrVer = UpdateTo43()
                    Return True
                Case "1.43"
                    ptrVer = UpdateTo44()
                    Return True
                Case "1.44"
                    ptrVer = UpdateTo45()
                    Return True
                Case "1.45"
                    ptrVer = UpdateTo46()
                    Return True
                Case "1.46"
                    ptrVer = UpdateTo47()
                    Return True
                Case "1.47"
                    ptrVer = UpdateTo48()
                    Return True
                Case "1.48"
                    ptrVer = UpdateTo49()
                    Return True
                Case "1.49"
                    ptrVer = UpdateTo50()
                    Return True
                Case "1.50"
                    ptrVer = UpdateTo51()
                    Return True
                Case "1.51"
                    ptrVer = UpdatingDatabaseVersion152()
                    Return True
                Case "1.52"
                    ptrVer = UpdatingDatabaseVersion153()
                    Return True
                Case "1.53"
                    ptrVer = UpdatingDatabaseVersion154()
                    Return True
                Case "1.54"
                    ptrVer = UpdatingDatabaseVersion155()
                    Return True
                Case "1.55"
                    ptrVer = UpdatingDatabaseVersion156()
                    Return True
                Case "1.56"
                    ptrVer = UpdatingDatabaseVersion157()
                    Return True
                Case "1.57"
                    ptrVer = UpdatingDatabaseVersion158()
                    Return True
                Case "1.58"
                    ptrVer = UpdatingDatabaseVersion159()
                    Return True
                Case "1.59"
                    ptrVer = UpdatingDatabaseVersion160()
                    Return True
                Case "1.60"
                    ptrVer = UpdatingDatabaseVersion161()
                    Return True
                Case "1.61"
                    ptrVer = UpdatingDatabaseVersion162()
                    Return True
                Case "1.62"
                    ptrVer = UpdatingDatabaseVersion163()
                    Return True
                Case "1.63"
                    ptrVer = MigrateETManualIrrigationDeficitRuleData()
                    Return True
                Case "1.64"
                    ptrVer = AlterPlantTable()
                    Return True
                Case "1.65"
                    ptrVer = AlterETColumns_4DecimalPlaces()
                    Return True
                Case "1.66"
                    ptrVer = AlterET_spRetrieval()
                    Return True
                Case "1.67"
                    ptrVer = AlterControllerForETSettingsOnIWS()
                    Return True
                Case "1.68"
                    ptrVer = ModifySpInsertACCFlowDetailData()
                    Return True
                Case "1.69"
                    ptrVer = AddColumnWriteDelayToSiteTable()
                    Return True
                Case "1.70"
                    ptrVer = Update171()
                    Return True
                Case "1.71"
                    ptrVer = Update172()
                    Return True
                Case "1.72"
                    ptrVer = Update173()
                    Return True
                Case "1.73"
                    ptrVer = Update174()
                    Return True
                Case "1.74"
                    ptrVer = Update175()
                    Return True
                Case "1.75"
                    ptrVer = Update176()
                    Return True
                Case "1.76"
                    ptrVer = Update177()
                    Return True
                Case "1.77"
                    ptrVer = Update178()
                    Return True
                Case "1.78"
                    ptrVer = Update179()
                    Return True
                Case "1.79"
                    ptrVer = Update180()
                    Return True
                Case "1.80"
                    ptrVer = Update181()
                    Return True
                Case "1.81"
                    ptrVer = Update182()
                    Return True
                Case "1.82"
                    ptrVer = Update183()
                    Return True
                Case "1.83"
                    ptrVer = Update184()
                    Return True
                Case "1.84"
                    ptrVer = Update185()
                    Return True
                Case "1.85"
                    ptrVer = Update186()
                    Return True
            End Select
            ' Reached for any version with no step, including one already beyond "1.85".
            Return False
        End Function


        ''' <summary>
        ''' Writes strver as the DBVERSION value in SystemValues and returns it, so every step can
        ''' end with "Return UpdatingDBVersion(next)".
        ''' </summary>
        Public Function UpdatingDBVersion(ByVal strver As String) As String
            Try
                ' Steps that call isColumnExist leave the connection closed, so it is reopened
                ' here before the write.
                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If
                ' The version goes in as a parameter rather than being concatenated into the SQL.
                ' The affected row count is not checked, so strver is returned even when no
                ' DBVERSION row exists.
                Dim sqlstring As String = "Update SystemValues set ItemValue = @ItemValue where ItemKey = 'DBVERSION'"
                Dim cmd As New SqlCommand(sqlstring, m_DBConn)
                ' A Nothing version is stored as an empty string instead of being sent as Nothing.
                cmd.Parameters.AddWithValue("@ItemValue", If(strver, String.Empty))
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                cmd.ExecuteNonQuery()
                cmd.Dispose()

                Return strver
            Catch ex As Exception
                ' On failure the exception is handled and the function ends with no Return, so the
                ' caller receives Nothing rather than this cleared value.
                strver = ""
                ehl.HandleException(ex, True)
            End Try
        End Function
        
#Region " Public Shared Methods "

        ''' <summary>
        ''' Runs the CreateTablesProcedures resource script one batch at a time on the given
        ''' connection.
        ''' </summary>
        Private Shared Function CreateTablesAndProcedures(ByVal conn As System.Data.SqlClient.SqlConnection) As Boolean
            Try
                If conn.State = ConnectionState.Closed Then
                    conn.Open()
                End If
                Dim cmd As New SqlCommand
                cmd.Connection = conn
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                ' Text batches are split on "GO" because SqlCommand cannot execute a script that
                ' still contains batch separators.
                Dim sSql As String = My.Resources.CreateTablesProcedures

                Dim sSqlStatments As String() = sSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                Dim index As Integer
                For Each s As String In sSqlStatments
                    s = Trim(s)
                    cmd.CommandText = s
                    ' A failing batch is reported and the loop moves on to the next one, so one
                    ' bad statement does not stop the rest of the script.
                    Try
                        cmd.ExecuteNonQuery()
                    Catch ex1 As Exception
                        Dim ehl2 As New UnexpectedExceptionHandler("SQLVersionUpdate")
                        ehl2.HandleException(ex1, True)
                    End Try
                    index = index + 1
                Next
                cmd.Dispose()
                cmd = Nothing
                ' True means every batch was attempted, not that every batch succeeded.
                Return True
            Catch exc As Exception
                Dim ehl3 As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
                ehl3.HandleException(exc, True)
                ' False is returned only when setup fails outside the per-batch handler, such as
                ' opening the connection or reading the resource.
                Return False
            End Try
        End Function


#End Region
        ''' <summary>
        ''' Sets up the connection, applies the base script, then steps strVer toward
        ''' Me.CURRENT_VERSION one DoUpdate call at a time. The result is True unless DoUpdate
        ''' reports an unknown or Nothing version. Because strVer is ByVal, the caller's own
        ''' variable is not advanced.
        ''' </summary>
        Public Function UpdateLoop(ByVal strVer As String, ByVal conn As SqlConnection) As Boolean
            Try
                ' The result defaults to True, so a database already at the current version
                ' returns True without running any step.
                UpdateLoop = True
                m_DBConn = conn
                'updating the table and stored procedures
                Try
                    ' Errors from the base script are ignored here, so the version steps run
                    ' regardless.
                    CreateTablesAndProcedures(conn)
                Catch ex As Exception

                End Try


                ' DoUpdate changes strVer by reference, so each pass tests the version produced by
                ' the previous step.
                While strVer <> Me.CURRENT_VERSION
                    ' An unrecognised or Nothing version ends the loop with False; without this
                    ' exit, a version that never reaches CURRENT_VERSION would loop forever.
                    If Not DoUpdate(strVer) Then
                        UpdateLoop = False
                        Exit While
                    End If
                End While
            Catch exp As Exception
            End Try
        End Function

#Region " DB Version Handle "

        ''' <summary>
        ''' Reads the version stored under DBVERSION through the given connection; UpdateLoop can
        ''' then start from it.
        ''' </summary>
        Public Function GetCurrentVersionInDB(ByVal idb As IDbConnection) As String
            Try
                Dim strsql As String = "select * from systemvalues where ITEMKEY = 'DBVERSION'"
                Dim dt As DataTable = IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetDataTable(idb, strsql)

                ' An empty or Nothing table yields "0", which DoUpdate treats as the baseline and
                ' sends through Update1.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return CType(dt.Rows(0)("itemvalue"), String)
                Else
                    Return "0"
                End If
            Catch ex As Exception
                ' After the handler runs, the function ends without a Return and yields Nothing.
                ehl.HandleException(ex, True)
            End Try
        End Function

#End Region


#Region " SmoObject Methods "

        ''' <summary>
        ''' Checks for the table through SQLMOTools, using the connection's DataSource as the server
        ''' name and its Database as the database to search.
        ''' </summary>
        Private Function TableExists(ByVal strTableName As String) As Boolean
            Try
                Dim serverName As String = Me.m_DBConn.DataSource
                Dim objSMO As New SQLMOTools.SQLSMOFramework(serverName)
                If objSMO.TableExists(m_DBConn.Database, strTableName) Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function


#End Region
#Region "DataAccess Methods"
        ''' <summary>
        ''' Opens m_DBConn only when it is Closed, so an already open connection is reused and
        ''' connection state is kept consistent across steps.
        ''' </summary>
        Private Function OpenSQLConnection() As Boolean
            Try
                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Adds the column with the given SQL type only when the table lacks it, so steps that call
        ''' it can run again safely. It returns True only when it added the column. The column list
        ''' is read from a full SELECT on the table, not from the catalog.
        ''' </summary>
        Private Function isColumnExist(ByVal strTableName As String, ByVal strColName As String, ByVal strColDefinition As String) As Boolean
            Try
                OpenSQLConnection()
                Dim tblAdr As New DataTable("Table")
                Dim cmd As IDbCommand = Nothing
                Dim da As IDbDataAdapter = Nothing
                ' The table and column names are concatenated into SQL, so callers must pass
                ' literal identifiers.
                Dim strsql As String = "select * from " & strTableName
                CreateCommand(cmd, strsql, CommandType.Text)
                CreateAdapter(cmd, da)
                FillDataTable(da, tblAdr)
                ' Contains on DataColumnCollection ignores case, so a column that differs only in
                ' case counts as present and is not added.
                If Not tblAdr.Columns.Contains(strColName) Then
                    strsql = "Alter table " & strTableName & " add " & strColName & " " & strColDefinition
                    CreateCommand(cmd, strsql, CommandType.Text)
                    cmd.ExecuteNonQuery()
                    isColumnExist = True
                End If
                ' The command and adapter are disposed here, and the connection is closed;
                ' UpdatingDBVersion and OpenSQLConnection reopen it when the next step runs.
                DisposeCommandAdapter(cmd, da)
                Me.m_DBConn.Close()
            Catch ex As Exception
                ehl.HandleException(ex, True)
                ' After reporting, the exception is rethrown, so the calling step skips its
                ' version write and returns Nothing from its own catch.
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Fills the table through the concrete adapter type because IDataAdapter.Fill takes a
        ''' DataSet, not a DataTable. Any other adapter type leaves the table empty.
        ''' </summary>
        Private Function FillDataTable(ByVal a As IDataAdapter, ByRef b As DataTable)
            If TypeOf a Is SqlClient.SqlDataAdapter Then
                CType(a, SqlClient.SqlDataAdapter).Fill(b)
            ElseIf TypeOf a Is System.Data.OleDb.OleDbDataAdapter Then
                CType(a, System.Data.OleDb.OleDbDataAdapter).Fill(b)
            End If
        End Function
        ''' <summary>
        ''' Releases the command and the adapter by their concrete types; a Nothing argument is
        ''' skipped.
        ''' </summary>
        Private Sub DisposeCommandAdapter(ByRef cmd As IDbCommand, ByRef da As IDataAdapter)
            Try
                If cmd IsNot Nothing Then
                    cmd.Dispose()
                End If
                If da IsNot Nothing Then
                    If TypeOf da Is SqlClient.SqlDataAdapter Then
                        CType(da, SqlClient.SqlDataAdapter).Dispose()
                    ElseIf TypeOf da Is System.Data.OleDb.OleDbDataAdapter Then
                        CType(da, System.Data.OleDb.OleDbDataAdapter).Dispose()
                    End If
                End If
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Sub
        ''' <summary>
        ''' Wraps the command in a SqlDataAdapter so that Fill runs the command's SELECT.
        ''' </summary>
        Private Function CreateAdapter(ByVal cmd As IDbCommand, ByRef da As SqlClient.SqlDataAdapter)
            Try
                da = New SqlClient.SqlDataAdapter(CType(cmd, SqlClient.SqlCommand))
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Builds a SqlCommand bound to m_DBConn. The cmdType argument is not applied, so the
        ''' command keeps the default Text type.
        ''' </summary>
        Private Function CreateCommand(ByRef cmd As SqlClient.SqlCommand, ByVal sCmd As String, ByVal cmdType As CommandType) As Object
            Try
                cmd = New SqlClient.SqlCommand(sCmd, Me.m_DBConn)
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function
#End Region

#Region "DBUpdates"
        ''' <summary>
        ''' The baseline step makes no schema change; it only records "1.1".
        ''' </summary>
        Private Function Update1() As String
            Try
                Dim s As String = UpdatingDBVersion("1.1")
                Return s
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function


        ''' <summary>
        ''' Adds HistoricalEvents.SSGID as INT if missing, then records "1.2".
        ''' </summary>
        Private Function Update1_1_1_2() As String
            Try
                isColumnExist("HistoricalEvents", "SSGID", "INT")
                Dim s As String = UpdatingDBVersion("1.2")
                Return s
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function
        Private Function Update1_3() As String
            Try
                ' Adds four VARCHAR(150) name columns to HistoricalEvents. If any addition throws,
                ' the remaining columns and the "1.3" write are skipped.
                isColumnExist("HistoricalEvents", "SiteName", "VARCHAR(150)")
                isColumnExist("HistoricalEvents", "ControllerName", "VARCHAR(150)")
                isColumnExist("HistoricalEvents", "StationName", "VARCHAR(150)")
                isColumnExist("HistoricalEvents", "ProgramName", "VARCHAR(150)")
                ' The version is recorded only after all four columns are in place.
                Dim s As String = UpdatingDBVersion("1.3")
                Return s
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Creates the StationEvents view over Stations with display aliases; TOP (100) PERCENT is
        ''' what lets SQL Server accept ORDER BY inside a view.
        ''' </summary>
        Private Function Update1_4() As String
            Dim cmd As New SqlCommand
            Try
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                Dim sCmd As String

                OpenSQLConnection()
                sCmd = "CREATE VIEW dbo.StationEvents AS " & _
                "SELECT     TOP (100) PERCENT StationName, MasterValve AS MV1, MV2, CycleTime AS Cycle, " & _
                "SoakTime AS Soak, WaterFlow AS Flow, FlowDesignation AS [ Flow Designation], " & _
                "WaterFlowUnits AS [Flow Units], Limit AS [Flow Limit %], Delay AS [Alarm Delay], " & _
                "LocalID, ControllerID " & _
                "FROM         dbo.Stations " & _
                "ORDER BY LocalID"

                cmd.CommandText = sCmd
                cmd.CommandType = CommandType.Text
                cmd.Connection = Me.m_DBConn

                ' Errors from CREATE VIEW, such as the view already existing, are ignored so that
                ' the version still moves to "1.4".
                Try
                    cmd.ExecuteNonQuery()
                Catch ex2 As Exception

                End Try
                Dim s As String = UpdatingDBVersion("1.4")
                Return s
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Creates vw_ICCStations, a view over Stations with aliased columns, then records "1.5".
        ''' </summary>
        Private Function Update1_5() As String
            Dim cmd As New SqlCommand
            Try
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                Dim sCmd As String
                OpenSQLConnection()
                sCmd = "CREATE VIEW dbo.vw_ICCStations AS " & _
                    "SELECT     StationName, MasterValve, CycleTime AS Cycle, " & _
                    "SoakTime AS Soak, WaterFlow AS Flow, WaterFlowUnits AS [Flow Units], ControllerID " & _
                    "FROM         dbo.Stations"

                cmd.CommandText = sCmd
                cmd.CommandType = CommandType.Text
                cmd.Connection = Me.m_DBConn

                ' As in Update1_4, a failed CREATE VIEW is ignored and the version is still
                ' recorded.
                Try
                    cmd.ExecuteNonQuery()
                Catch ex1 As Exception

                End Try
                Dim s As String = UpdatingDBVersion("1.5")
                Return s
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function


        ''' <summary>
        ''' Creates vw_ProCStations over Stations, exposing the station name, master valve, flow,
        ''' flow units and controller ID, then records "1.6".
        ''' </summary>
        Private Function Update1_6() As String
            Dim cmd As New SqlCommand
            Try
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                OpenSQLConnection()


                Dim sCmd As String
                sCmd = "CREATE VIEW dbo.vw_ProCStations AS " & _
                    "SELECT     StationName, MasterValve AS MV1, WaterFlow AS Flow, WaterFlowUnits AS [Flow Units], " & _
                    "ControllerID " & _
                    "FROM         dbo.Stations"
                cmd.CommandText = sCmd
                cmd.CommandType = CommandType.Text
                cmd.Connection = Me.m_DBConn

                ' A failure here, for example when the view already exists, does not block the
                ' "1.6" write.
                Try
                    cmd.ExecuteNonQuery()
                Catch ex2 As Exception

                End Try
                Dim s As String = UpdatingDBVersion("1.6")
                Return s
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function


#End Region
    End Class
End Module
