' Upgrades a SQL Server database schema one version step at a time, from 1.24 through 1.38, by
' adding columns and tables and by creating or altering stored procedures for controllers,
' stations, SSGs, flow histories and system settings. Each version function makes its schema
' changes and then returns the result of UpdatingDBVersion for its own TARGET_VERSION constant. If
' an exception escapes a step, ehl.HandleException receives it and the function returns Nothing.
' Script-based steps split an embedded resource on GO and run each piece through one reused
' SqlCommand on the shared m_DBConn; other steps build their DDL inline. Most steps swallow errors
' from individual statements so that a rerun still records the version, but the two steps guarded
' by ColumnExists rethrow instead.
Imports L337Toolkit
Imports System.Data.SqlClient
Imports System.Data
Imports DraraRen.GlobalUtility
Imports DraraRen
Imports System.Exception
Imports IMSCore.SQLUtility
Partial Public Module SQLVersionUpdate

#Region "Version Update"


    Partial Public Class DBVersionUpdate


#Region "Modify Stored Procedures"


        ''' <summary>
        ''' Version 1.24 step: runs the ModifyUpdateStationProcedure resource script batch by batch,
        ''' then records the version.
        ''' </summary>
        Private Function UpdateMakeRouteChangesSystemWide() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.24"

            Try


                spcmd.CommandTimeout = IMMSCommandTimeout

                OpenSQLConnection()

                spcmd.Connection = m_DBConn

                ' The script text comes from an embedded resource and is not built here. In VB,
                ' Len of Nothing is 0, so a missing resource skips straight to the version update.
                UpdateSystemSQL = My.Resources.Resources.ModifyUpdateStationProcedure

                If Len(UpdateSystemSQL) > 0 Then
                    ' The split is ordinal and case-sensitive, so every uppercase GO in the text
                    ' ends a piece, not only the batch separators. A script "ALTER A … GO ALTER B
                    ' … GO" gives two commands, because RemoveEmptyEntries drops the empty piece
                    ' after the last GO. A piece that holds only line breaks is still sent.
                    Dim Commands() As String = UpdateSystemSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Str As String In Commands
                        spcmd.CommandText = Str
                        ' Each batch fails on its own. A batch that errors does not stop the later
                        ' ones, and the version is recorded regardless.
                        Try
                            spcmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Probably just already at this version level
                        End Try
                    Next
                End If

                ' Reached whether or not any batch succeeded, so the recorded version does not by
                ' itself show that the script applied.
                UpdateMakeRouteChangesSystemWide = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception

                ' The second argument is passed through to the handler. Because the return value
                ' is never assigned on this path, the caller gets Nothing.
                ehl.HandleException(ex, True)

            End Try

        End Function

        ''' <summary>
        ''' Version 1.25 step: the same split-and-run pattern applied to the
        ''' ModifyInsertStationProcedure resource.
        ''' </summary>
        Private Function UpdateAddSiteName() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.25"

            Try
                OpenSQLConnection()

                ' no need to add sitename we got ssg next


                spcmd.CommandTimeout = IMMSCommandTimeout

                spcmd.Connection = m_DBConn

                ' Only the resource name differs from the 1.24 step. The command's connection and
                ' timeout are set once before the loop and reused for every batch.
                UpdateSystemSQL = My.Resources.Resources.ModifyInsertStationProcedure

                If Len(UpdateSystemSQL) > 0 Then
                    Dim Commands() As String = UpdateSystemSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Str As String In Commands
                        spcmd.CommandText = Str
                        Try
                            spcmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Probably just already at this version level
                        End Try
                    Next
                End If

                UpdateAddSiteName = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function
        ''' <summary>
        ''' Version 1.26 step: adds the ETSourceID and IsETConnected columns to Controllers with one
        ''' inline ALTER TABLE.
        ''' </summary>
        Private Function UpdateSupportForETSourceSerialNumber() As String


            Dim spcmd As New SqlClient.SqlCommand
            Dim sql As String
            Const TARGET_VERSION As String = "1.26"

            Try
                OpenSQLConnection()

                spcmd.CommandTimeout = IMMSCommandTimeout

                ' A single ALTER TABLE statement adds both columns or neither. If either column
                ' already exists, the whole statement fails and the other column is not added
                ' either.
                sql = "Alter Table Controllers ADD [ETSourceID] [int] NULL, [IsETConnected] [bit] NULL"

                spcmd.CommandText = sql
                spcmd.CommandType = CommandType.Text
                spcmd.Connection = m_DBConn

                ' A failure here is swallowed and the step goes on to record version 1.26 anyway.
                Try
                    spcmd.ExecuteNonQuery()
                Catch ex As Exception
                    'Probably existed already, set the version number
                End Try

                UpdateSupportForETSourceSerialNumber = UpdatingDBVersion(TARGET_VERSION)


            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function
        
        ''' <summary>
        ''' Version 1.27 step: runs the ModifyUpdateControllerProc resource script batch by batch.
        ''' </summary>
        Private Function UpdateSupportForkWatt() As String
            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.27"

            Try
                OpenSQLConnection()

                ' no need to add sitename we got ssg next


                spcmd.CommandTimeout = IMMSCommandTimeout

                spcmd.Connection = m_DBConn

                ' Same GO splitting and per-batch error swallowing as the 1.24 step.
                UpdateSystemSQL = My.Resources.Resources.ModifyUpdateControllerProc

                If Len(UpdateSystemSQL) > 0 Then
                    Dim Commands() As String = UpdateSystemSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Str As String In Commands
                        spcmd.CommandText = Str
                        Try
                            spcmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Probably just already at this version level
                        End Try
                    Next
                End If

                UpdateSupportForkWatt = UpdatingDBVersion(TARGET_VERSION)


            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function
        ''' <summary>
        ''' Version 1.28 step: runs the ModifyInsertControllerProc resource script, the insert
        ''' counterpart of the 1.27 step.
        ''' </summary>
        Private Function UpdateSupportForkWatt2() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.28"

            Try
                OpenSQLConnection()

                ' no need to add sitename we got ssg next


                spcmd.CommandTimeout = IMMSCommandTimeout

                spcmd.Connection = m_DBConn

                ' Each batch runs with the same command object; only CommandText changes on each
                ' pass.
                UpdateSystemSQL = My.Resources.Resources.ModifyInsertControllerProc

                If Len(UpdateSystemSQL) > 0 Then
                    Dim Commands() As String = UpdateSystemSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Str As String In Commands
                        spcmd.CommandText = Str
                        Try
                            spcmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Probably just already at this version level
                        End Try
                    Next
                End If

                UpdateSupportForkWatt2 = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function

        ''' <summary>
        ''' Version 1.29 step: asks isColumnExist about a ControllerID column of type INTEGER in
        ''' both flow-history tables. It opens no connection of its own.
        ''' </summary>
        Private Function UpdateSupportForFlowAlarms() As String

            Const TARGET_VERSION As String = "1.29"

            Try

                ' The 1.30 step's procedures insert into and filter on ControllerID in these two
                ' tables, so this step has to run before that one.
                isColumnExist("ACCStationLevelFlowHistories", "ControllerID", "INTEGER")
                isColumnExist("ACCSSGLevelFlowHistories", "ControllerID", "INTEGER")

                ' Unlike the other steps, no local Try wraps the isColumnExist calls. An exception
                ' from either call skips the version update and goes to the handler below.
                UpdateSupportForFlowAlarms = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function

        ''' <summary>
        ''' Version 1.30 step: creates the insert and delete procedures for station-level and
        ''' SSG-level flow histories, four CREATE PROCEDURE statements in all.
        ''' </summary>
        Private Function UpdateProceduresForFlowAlarms() As String

            Const TARGET_VERSION As String = "1.30"

            Try

                OpenSQLConnection()

                Dim spcmd As SqlCommand
                Dim spstring As String

                ' The column list and the VALUES list must stay aligned by position. Here
                ' ControllerID comes last in both lists, even though it is the third parameter.
                spstring = "CREATE PROCEDURE [dbo].[spInsert_ACCStationLevelFlowHistories] " & _
                                        "(@CommDate datetime, @CommTime datetime, @ControllerID int, @StationID int, @StationNumber int, @TodayFlow float, @YesterdayFlow float, @ThisWeekFlow float, @LastWeekFlow float," & _
                                        "@ThisMonthFlow float,@LastMonthFlow float,@ThisYearFlow float," & _
                                        "@LastYearFlow float) " & _
                                        "AS " & _
                                        "INSERT INTO [ACCStationLevelFlowHistories]" & _
                                        "([CommDate],[CommTime],[StationID],[StationNumber],[TodayFlow],[YesterdayFlow],[ThisWeekFlow]," & _
                                        "[LastWeekFlow],[ThisMonthFlow],[LastMonthFlow],[ThisYearFlow],[LastYearFlow],[ControllerID])" & _
                                        " VALUES " & _
                                        "(@CommDate,@CommTime,@StationID,@StationNumber,@TodayFlow,@YesterdayFlow,@ThisWeekFlow,@LastWeekFlow,@ThisMonthFlow,@LastMonthFlow," & _
                                        "@ThisYearFlow,@LastYearFlow,@ControllerID)"

                ' A fresh SqlCommand is built for each statement, each with the same timeout and
                ' connection.
                spcmd = New SqlCommand
                spcmd.CommandTimeout = IMMSCommandTimeout
                spcmd.CommandText = spstring
                spcmd.CommandType = CommandType.Text
                spcmd.Connection = m_DBConn

                ' CREATE PROCEDURE fails when the procedure already exists. The error is
                ' swallowed, so a rerun leaves an existing procedure's body unchanged instead of
                ' replacing it.
                Try
                    spcmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                ' In the SSG table, ControllerID sits third in both the column and value lists, in
                ' the same order as the parameters.
                spstring = "CREATE PROCEDURE [dbo].[spInsert_ACCSSGLevelFlowHistories] " & _
                           "(@CommDate datetime, @CommTime datetime, @ControllerID int, @SSGID int, @SSGNumber int, @TodayFlow float, @YesterdayFlow float, @ThisWeekFlow float, @LastWeekFlow float," & _
                           "@ThisMonthFlow float,@LastMonthFlow float,@ThisYearFlow float," & _
                           "@LastYearFlow float) " & _
                           "AS " & _
                           "INSERT INTO [ACCSSGLevelFlowHistories] " & _
                           "([CommDate],[CommTime],[ControllerID],[SSGID],[SSGNumber],[TodayFlow],[YesterdayFlow],[ThisWeekFlow]," & _
                           "[LastWeekFlow],[ThisMonthFlow],[LastMonthFlow],[ThisYearFlow],[LastYearFlow]) " & _
                           "VALUES " & _
                           "(@CommDate, " & _
                            " @CommTime,@ControllerID,@SSGID,@SSGNumber,@TodayFlow,@YesterdayFlow,@ThisWeekFlow,@LastWeekFlow,@ThisMonthFlow,@LastMonthFlow," & _
                           "@ThisYearFlow,@LastYearFlow) "


                spcmd = New SqlCommand
                spcmd.CommandTimeout = IMMSCommandTimeout
                spcmd.CommandText = spstring
                spcmd.CommandType = CommandType.Text
                spcmd.Connection = m_DBConn

                Try
                    spcmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                ' Deletes the station flow rows for one controller and one CommDate; both
                ' conditions must match. CommDate is compared with equality on a datetime, so its
                ' time portion must match exactly. The procedure name has no schema prefix, so it
                ' is created in the connection's default schema.
                spstring = "CREATE PROCEDURE [spDelete_ACCStationLevelFlowHistories] " & vbCrLf & _
                                         "(" & vbCrLf & _
                                         "@CommDate datetime, " & vbCrLf & _
                                         "@ControllerID int " & vbCrLf & _
                                         ") " & vbCrLf & _
                                         "AS " & vbCrLf & _
                                         "SET NOCOUNT ON " & vbCrLf & _
                                         "begin " & vbCrLf & _
                                         "DELETE FROM ACCStationLevelFlowHistories " & vbCrLf & _
                                         "WHERE (ControllerID = @ControllerID and CommDate = @CommDate ) " & vbCrLf & _
                                         "end"

                spcmd = New SqlCommand
                spcmd.CommandTimeout = IMMSCommandTimeout
                spcmd.CommandText = spstring
                spcmd.CommandType = CommandType.Text
                spcmd.Connection = m_DBConn

                Try
                    spcmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                ' The SSG-level counterpart of the station delete procedure, with the same two
                ' filter conditions.
                spstring = "CREATE PROCEDURE [spDelete_ACCSSGLevelFlowHistories] " & vbCrLf & _
                                         "(" & vbCrLf & _
                                         "@CommDate datetime, " & vbCrLf & _
                                         "@ControllerID int " & vbCrLf & _
                                         ") " & vbCrLf & _
                                         "AS " & vbCrLf & _
                                         "SET NOCOUNT ON " & vbCrLf & _
                                         "begin " & vbCrLf & _
                                         "DELETE FROM ACCSSGLevelFlowHistories " & vbCrLf & _
                                         "WHERE (ControllerID = @ControllerID and CommDate = @CommDate) " & vbCrLf & _
                                         "end"

                spcmd = New SqlCommand
                spcmd.CommandTimeout = IMMSCommandTimeout
                spcmd.CommandText = spstring
                spcmd.CommandType = CommandType.Text
                spcmd.Connection = m_DBConn

                Try
                    spcmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                ' Recorded even if all four CREATE statements failed, because every one of their
                ' errors is swallowed.
                UpdateProceduresForFlowAlarms = UpdatingDBVersion(TARGET_VERSION)


            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function

        ''' <summary>
        ''' Version 1.31 step: makes sure Systems has GetFlowTotalsAtAlarmSync and alters
        ''' spInsert_System and spUpdate_System to carry the new bit parameter.
        ''' </summary>
        Private Function UpdateBackupSystemSettingsChanges() As String

            Const TARGET_VERSION As String = "1.31"

            Try
                ' The altered procedures below read and write this column, so the column is
                ' handled first.
                isColumnExist("Systems", "GetFlowTotalsAtAlarmSync", "BIT")


                Dim spcmd As SqlCommand
                Dim stcmd As String

                Try
                    ' This step opens the connection itself instead of calling OpenSQLConnection, and
                    ' it ignores any error from Open.
                    If m_DBConn.State <> ConnectionState.Open Then
                        m_DBConn.Open()
                    End If
                Catch ex As Exception
                End Try

                ' ALTER PROCEDURE needs spInsert_System to exist already; if it does not, the
                ' error is swallowed below. The 22 parameters map by position onto the 22 columns
                ' of the INSERT, ending with GetFlowTotalsAtAlarmSync. SET IDENTITY_INSERT ON lets
                ' the caller supply an explicit SystemID for the identity column, and that setting
                ' reverts when the procedure returns.
                stcmd = "ALTER PROCEDURE [dbo].[spInsert_System] " & _
                                         "(@SystemID	int," & _
                                         "@SystemName	varchar(50)," & _
                                         "@BaseUnitPort	int," & _
                                         "@ModemPort	int," & _
                                         "@SyncPeriod	int," & _
                                         "@SyncStartTime	datetime," & _
                                         "@LastSyncDate	datetime," & _
                                         "@LastSyncTime	datetime," & _
                                         "@SpecialistName	varchar(100)," & _
                                         "@SpecialistAccount	varchar(100)," & _
                                         "@SpecialistAddress	varchar(100)," & _
                                         "@SpecialistPhone	varchar(30)," & _
                                         "@SpecialistFax	varchar(30)," & _
                                         "@SpecialistEMail	varchar(100)," & _
                                         "@ACCHardwirePort	int," & _
                                         "@AlarmSyncPeriod	int," & _
                                         "@AlarmSyncStartTime	datetime," & _
                                         "@LastAlarmSyncDate	datetime," & _
                                         "@LastAlarmSyncTime	datetime," & _
                                         "@WaterFlowUnit	int," & _
                                         "@BackupTime	Datetime," & _
                                         "@GetFlowTotalsAtAlarmSync bit) AS " & _
                                         "SET IDENTITY_INSERT [dbo].[SYSTEMS] ON " & _
                                         "INSERT INTO Systems " & _
                                         "(SystemID,	SystemName, " & _
                                         "BaseUnitPort,	ModemPort,	" & _
                                         "SyncPeriod, " & _
                                         "SyncStartTime, " & _
                                         "LastSyncDate,		LastSyncTime, " & _
                                         "SpecialistName,	SpecialistAccount,	SpecialistAddress,	SpecialistPhone, " & _
                                         "SpecialistFax,	SpecialistEMail, " & _
                                         "ACCHardwirePort, " & _
                                         "AlarmSyncPeriod, " & _
                                         "AlarmSyncStartTime,LastAlarmSyncDate,	LastAlarmSyncTime,	WaterFlowUnit,	BackupTime, GetFlowTotalsAtAlarmSync) " & _
                                         "VALUES	(@SystemID,	@SystemName, @BaseUnitPort,	@ModemPort,	@SyncPeriod, @SyncStartTime, @LastSyncDate,		@LastSyncTime, @SpecialistName,	@SpecialistAccount,	@SpecialistAddress,	@SpecialistPhone,@SpecialistFax,	@SpecialistEMail,  @ACCHardwirePort, @AlarmSyncPeriod, @AlarmSyncStartTime,@LastAlarmSyncDate,	@LastAlarmSyncTime,	@WaterFlowUnit,	@BackupTime,@GetFlowTotalsAtAlarmSync)"

                ' This command gets the same timeout and connection as the ones built elsewhere in
                ' the file.
                spcmd = New SqlCommand
                spcmd.CommandTimeout = IMMSCommandTimeout

                spcmd.Connection = m_DBConn
                spcmd.CommandType = CommandType.Text
                spcmd.CommandText = stcmd

                Try
                    spcmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try


                ' Repeats the open check before the second ALTER, with any open error ignored in
                ' the same way.
                Try
                    If m_DBConn.State <> ConnectionState.Open Then
                        m_DBConn.Open()
                    End If
                Catch ex As Exception
                End Try

                ' Updates every column except SystemID, which is the key in the WHERE clause. A
                ' SystemID with no matching row changes nothing and raises no error.
                stcmd = "ALTER PROCEDURE [dbo].[spUpdate_System] " & _
                         " ( @SystemID	int, " & _
                         "@SystemName	varchar(50), " & _
                         "@BaseUnitPort	int, " & _
                         "@ModemPort	int, " & _
                         "@SyncPeriod	int, " & _
                         "@SyncStartTime	datetime, " & _
                         "@LastSyncDate	datetime, " & _
                         "@LastSyncTime	datetime, " & _
                         "@SpecialistName	varchar(100), " & _
                         "@SpecialistAccount	varchar(100), " & _
                         "@SpecialistAddress	varchar(100), " & _
                         "@SpecialistPhone	varchar(30), " & _
                         "@SpecialistFax	varchar(30), " & _
                         "@SpecialistEMail	varchar(100), " & _
                         "@ACCHardwirePort	int, " & _
                         "@AlarmSyncPeriod	int, " & _
                         "@AlarmSyncStartTime	datetime, " & _
                         "@LastAlarmSyncDate	datetime, " & _
                         "@LastAlarmSyncTime	datetime, " & _
                         "@WaterFlowUnit	int, " & _
                         "@BackupTime	Datetime, " & _
                         "@GetFlowTotalsAtAlarmSync bit )  " & _
                         "AS " & _
                         " " & _
                         "UPDATE Systems " & _
                         " SET	 SystemName = @SystemName, " & _
                         "BaseUnitPort = @BaseUnitPort, " & _
                         "ModemPort = @ModemPort, " & _
                         "SyncPeriod = @SyncPeriod, " & _
                         "SyncStartTime = @SyncStartTime, " & _
                         "LastSyncDate = @LastSyncDate, " & _
                         "LastSyncTime = @LastSyncTime, " & _
                         "SpecialistName = @SpecialistName, " & _
                         "SpecialistAccount = @SpecialistAccount, " & _
                         "SpecialistAddress = @SpecialistAddress, " & _
                         "SpecialistPhone = @SpecialistPhone, " & _
                         "SpecialistFax = @SpecialistFax, " & _
                         "SpecialistEmail = @SpecialistEMail, " & _
                         "AccHardwirePort = @ACCHardwirePort, " & _
                         "AlarmSyncPeriod = @AlarmSyncPeriod, " & _
                         "AlarmSyncStartTime = @AlarmSyncStartTime, " & _
                         "LastAlarmSyncDate = @LastAlarmSyncDate, " & _
                         "LastAlarmSyncTime = @LastAlarmSyncTime, " & _
                         "WaterFlowUnit = @WaterFlowUnit, " & _
                         "BackupTime = @BackupTime, " & _
                         "GetFlowTotalsAtAlarmSync = @GetFlowTotalsAtAlarmSync " & _
                         "WHERE SystemID = @SystemID"

                spcmd = New SqlCommand
                spcmd.CommandTimeout = IMMSCommandTimeout

                spcmd.Connection = m_DBConn
                spcmd.CommandType = CommandType.Text
                spcmd.CommandText = stcmd

                Try
                    spcmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                ' Version 1.31 is recorded even when one or both ALTERs failed.
                UpdateBackupSystemSettingsChanges = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Reports whether ColumnName is a column of TableName by filling a DataTable from "select
        ''' * from" that table and checking the table's column collection. It returns True only when
        ''' the column is found. If the query throws, for example because the table is missing, the
        ''' handler runs and the function returns the Boolean default, False.
        ''' </summary>
        Private Function ColumnExists(ByVal TableName As String, ByVal ColumnName As String) As Boolean

            Dim spcmd As SqlCommand
            Dim da As SqlDataAdapter
            Dim dt As New DataTable("Table")

            Try
                OpenSQLConnection()

                ' TableName is concatenated straight into the SQL text, so it must be a literal
                ' table name like the ones the callers pass.
                Dim sql As String = "select * from " & TableName
                spcmd = New SqlCommand(sql, m_DBConn)
                spcmd.CommandTimeout = IMMSCommandTimeout
                da = New SqlDataAdapter(spcmd)
                ' The query reads every row of the table, so the cost grows with the row count
                ' even though only the column set is used.
                da.Fill(dt)
                FillDataTable(da, dt)

                ' For example, ColumnExists("SSGs", "PlantID") returns False until the 1.32 ALTER
                ' has added PlantID.
                If Not dt.Columns.Contains(ColumnName) Then
                    Return False
                End If

                ColumnExists = True

            Catch ex As Exception

                ' After the handler, the return value is still False, so a caller treats a lookup
                ' error the same as a missing column.
                ehl.HandleException(ex, True)

            End Try

        End Function

        ''' <summary>
        ''' Version 1.32 step: adds eleven landscape and irrigation columns to SSGs in one ALTER,
        ''' but only if PlantID is missing.
        ''' </summary>
        Private Function UpdateSupportForPulsePerUnit() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.32"

            Try
                spcmd.CommandTimeout = IMMSCommandTimeout

                OpenSQLConnection()

                ' Only PlantID is checked. If PlantID exists, the whole ALTER is skipped even when
                ' other columns in the list are absent. If ColumnExists hits an error, it returns
                ' False and the ALTER is attempted.
                If Not ColumnExists("SSGs", "PlantID") Then

                    ' The decimal(8, 2) columns hold up to six digits before the point and two
                    ' after, so values up to 999999.99. The columns are added all or none in one
                    ' statement.
                    UpdateSystemSQL = "Alter Table SSGs ADD [PlantID] [int] NULL, [Maturity] [int] NULL, [Slope] [int] NULL, [SunExposure] [int] NULL, " & _
                                   "[SoilType] [int] NULL, [SprinklerType] [int] NULL, [PrecipRate] [decimal](8, 2) NULL, " & _
                                   "[Deficit] [decimal](8, 2) NULL, [programIndex] [int] NULL, [ETAdjustPct] [int] NULL, [Efficiency] [decimal](8, 2) NULL"

                    spcmd.CommandText = UpdateSystemSQL
                    spcmd.CommandType = CommandType.Text
                    spcmd.Connection = m_DBConn


                    Try
                        spcmd.ExecuteNonQuery()
                    Catch ex As Exception
                        ' The columns were checked missing above: a failed ALTER ends the step
                        ' in the handler below before the version is recorded.
                        Throw
                    End Try

                End If

                ' Reached only when PlantID already existed or the ALTER succeeded, because a
                ' failed ALTER is rethrown.
                UpdateSupportForPulsePerUnit = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function


        ''' <summary>
        ''' Version 1.33 step: runs the ModifyUpdateSSGProcedure resource script, presumably so the
        ''' procedure covers the columns added in 1.32.
        ''' </summary>
        Private Function UpdateModifyUpdateSSGProcedure() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.33"

            Try
                OpenSQLConnection()

                spcmd.Connection = m_DBConn

                spcmd.CommandTimeout = IMMSCommandTimeout

                ' Same GO splitting and per-batch error swallowing as the other resource-based
                ' steps.
                UpdateSystemSQL = My.Resources.Resources.ModifyUpdateSSGProcedure

                If Len(UpdateSystemSQL) > 0 Then
                    Dim Commands() As String = UpdateSystemSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Str As String In Commands
                        spcmd.CommandText = Str
                        Try
                            spcmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Probably just already at this version level
                        End Try
                    Next
                End If

                UpdateModifyUpdateSSGProcedure = UpdatingDBVersion(TARGET_VERSION)


            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function
        ''' <summary>
        ''' Version 1.34 step: runs the ModifyInsertSSGProcedure resource script, the insert
        ''' counterpart of the 1.33 step.
        ''' </summary>
        Private Function UpdateModifyInsertSSGProcedure() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.34"

            Try
                OpenSQLConnection()

                spcmd.Connection = m_DBConn
                spcmd.CommandTimeout = IMMSCommandTimeout

                ' An empty or missing resource skips the loop and still records 1.34.
                UpdateSystemSQL = My.Resources.Resources.ModifyInsertSSGProcedure

                If Len(UpdateSystemSQL) > 0 Then
                    Dim Commands() As String = UpdateSystemSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Str As String In Commands
                        spcmd.CommandText = Str
                        Try
                            spcmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Probably just already at this version level
                        End Try
                    Next
                End If

                UpdateModifyInsertSSGProcedure = UpdatingDBVersion(TARGET_VERSION)


            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function

        ''' <summary>
        ''' Version 1.35 step: adds the rain, wind and temperature threshold columns to Controllers,
        ''' guarded by a check on RainShreshold.
        ''' </summary>
        Private Function UpdateSupportForReadRainWindTemp() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.35"

            Try
                OpenSQLConnection()

                spcmd.CommandTimeout = IMMSCommandTimeout

                ' Only RainShreshold is checked. If it exists, WindShreshold and TempShreshold are
                ' assumed present and the ALTER is skipped.
                If Not ColumnExists("Controllers", "RainShreshold") Then

                    ' All three columns are decimal(8, 2), so each holds values up to 999999.99.
                    UpdateSystemSQL = "Alter Table Controllers ADD [RainShreshold] [decimal](8, 2) NULL, [WindShreshold] [decimal](8, 2) NULL, " & _
                                   "[TempShreshold] [decimal](8, 2) NULL"

                    spcmd.CommandText = UpdateSystemSQL
                    spcmd.CommandType = CommandType.Text
                    spcmd.Connection = m_DBConn


                    Try
                        spcmd.ExecuteNonQuery()
                    Catch ex As Exception
                        ' The columns were checked missing above: a failed ALTER ends the step
                        ' in the handler below before the version is recorded.
                        Throw
                    End Try

                End If

                UpdateSupportForReadRainWindTemp = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function

        ''' <summary>
        ''' Version 1.36 step: runs the ModifyUpdateControllerProc2 resource script, presumably so
        ''' the update procedure covers the 1.35 threshold columns.
        ''' </summary>
        Private Function UpdateModifyUpdateControllerProc2() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.36"

            Try
                OpenSQLConnection()

                spcmd.CommandTimeout = IMMSCommandTimeout

                spcmd.Connection = m_DBConn

                ' Any batch errors are swallowed, and 1.36 is recorded regardless.
                UpdateSystemSQL = My.Resources.Resources.ModifyUpdateControllerProc2

                If Len(UpdateSystemSQL) > 0 Then
                    Dim Commands() As String = UpdateSystemSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Str As String In Commands
                        spcmd.CommandText = Str
                        Try
                            spcmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Probably just already at this version level
                        End Try
                    Next
                End If

                UpdateModifyUpdateControllerProc2 = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function

        ''' <summary>
        ''' Version 1.37 step: runs the ModifyInsertControllerProc2 resource script, the insert
        ''' counterpart of the 1.36 step.
        ''' </summary>
        Private Function UpdateModifyInsertControllerProc2() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.37"

            Try
                OpenSQLConnection()

                spcmd.CommandTimeout = IMMSCommandTimeout

                spcmd.Connection = m_DBConn

                ' Same splitting and error handling as the 1.36 step; only the resource differs.
                UpdateSystemSQL = My.Resources.Resources.ModifyInsertControllerProc2

                If Len(UpdateSystemSQL) > 0 Then
                    Dim Commands() As String = UpdateSystemSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Str As String In Commands
                        spcmd.CommandText = Str
                        Try
                            spcmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Probably just already at this version level
                        End Try
                    Next
                End If

                UpdateModifyInsertControllerProc2 = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function


        ''' <summary>
        ''' Version 1.38 step: creates the ETDetailDataPoints table when TableExists reports it
        ''' missing.
        ''' </summary>
        Private Function UpdateETDetailDataPointsTable() As String

            Dim spcmd As New SqlClient.SqlCommand
            Dim UpdateSystemSQL As String
            Const TARGET_VERSION As String = "1.38"

            Try
                OpenSQLConnection()

                spcmd.CommandTimeout = IMMSCommandTimeout

                ' When the table exists, no DDL runs and the step goes straight to recording the
                ' version.
                If Not TableExists("ETDetailDataPoints") Then

                    ' ID is an identity starting at 1 and stepping by 1, and it is the clustered
                    ' primary key. ControllerName uses a case-insensitive collation no matter what
                    ' the database default is. Every data column allows NULL.
                    UpdateSystemSQL = "CREATE TABLE [dbo].[ETDetailDataPoints]( " & vbCrLf & _
                                "[ID] [int] IDENTITY(1,1) NOT NULL, " & vbCrLf & _
                                "[ControllerID] [int]  NULL, " & vbCrLf & _
                                "[ControllerName] [nvarchar](60) COLLATE SQL_Latin1_General_CP1_CI_AS NULL, " & vbCrLf & _
                                "[DateMarker] [datetime]  NULL, " & vbCrLf & _
                                "[HourMarker] [int]  NULL, " & vbCrLf & _
                                "[ET] [float]  NULL, " & vbCrLf & _
                                "[Solar] [float]  NULL, " & vbCrLf & _
                                "[Temp] [float]  NULL, " & vbCrLf & _
                                "[Humidity] [float]  NULL, " & vbCrLf & _
                                "[Rain] [float]  NULL, " & vbCrLf & _
                                "[Wind] [float]  NULL, " & vbCrLf & _
                                "CONSTRAINT [PK_ETDetailDataPoints] PRIMARY KEY CLUSTERED " & vbCrLf & _
                                "( " & vbCrLf & _
                                "[ID] ASC " & vbCrLf & _
                                ")WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY] " & vbCrLf & _
                                ") ON [PRIMARY]"

                    spcmd.CommandText = UpdateSystemSQL
                    spcmd.CommandType = CommandType.Text
                    spcmd.Connection = m_DBConn


                    Try
                        ' Unlike the guarded ALTERs in 1.32 and 1.35, a failed CREATE here is
                        ' swallowed rather than rethrown.
                        spcmd.ExecuteNonQuery()
                    Catch ex As Exception
                        'Probably existed already, set the version number
                    End Try

                End If

                ' Recorded even if the CREATE failed, so a later step cannot rely on this version
                ' alone to mean the table exists.
                UpdateETDetailDataPointsTable = UpdatingDBVersion(TARGET_VERSION)

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

        End Function

#End Region

    End Class

#End Region

End Module
