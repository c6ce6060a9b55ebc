' Each private function applies one step of a database schema upgrade and then returns the version
' string that UpdatingDBVersion gives for that step, covering 1.7 through 1.23. Steps run plain
' SQL text on the shared connection m_DBConn: some build SQL inline, some check for existing
' tables first, and some read multi-batch scripts from project resources. Most functions catch and
' discard errors from their individual statements, so a step reached a second time still returns
' its version. An exception that escapes to the outer handler skips the version call, and the
' function then returns Nothing.
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports DraraRen

Partial Public Module SQLVersionUpdate

    Partial Public Class DBVersionUpdate



#Region "Update Methods"

        ''' Title: CreateVWSRCStationsView
        ''' Function CreateVWSRCStationsView - Creates a view of the stations for the Create Special Report Page.
        Private Function CreateVWSRCStationsView() As String
            ' A new command is built on each call, so no command state carries over between steps;
            ' only m_DBConn is shared.
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                ' The shared timeout applies to every statement later run through this command.
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                ' The connection must be open before it is attached to the command below; the
                ' statement would fail on a closed connection.
                OpenSQLConnection()
                ' The view renames WaterFlow to Flow and WaterFlowUnits to [Flow Units]; the
                ' brackets are required because that alias contains a space.
                strSQL = "CREATE VIEW dbo.vw_SRCStations AS SELECT     StationName, WaterFlow AS Flow, WaterFlowUnits AS [Flow Units], ControllerID FROM         dbo.Stations"
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn
                ' CREATE VIEW raises an error when the view already exists; that error is caught
                ' and discarded here, so a repeated run still goes on to record version 1.7.
                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                ' This line is reached whether or not the view was actually created, because only
                ' errors outside the inner Try stop it.
                strNewDBVersion = UpdatingDBVersion("1.7")
            Catch ex As Exception
                ' When this handler runs, strNewDBVersion has not been assigned, so the function
                ' returns Nothing instead of a version string.
                ehl.HandleException(ex, True)
            End Try
            Return strNewDBVersion

        End Function

        ''' Title: CreateVWOverview
        ''' Function CreateVWOverview - Creates a view of the overview report for use when exporting the report to excel.
        Private Function CreateVWOverview() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()
                ' The view exposes eleven named columns of OverviewReport unchanged, with no
                ' aliases or filters.
                strSQL = "CREATE VIEW dbo.vw_Overview AS SELECT     EventType, SiteName, ControllerName, StationName, StartDate, StartTime, EndTime, RunTime, Description, Mode, EstimatedFlow FROM         dbo.OverviewReport"
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn
                ' As with the stations view, an existing view makes CREATE VIEW fail silently and
                ' the step still records version 1.8.
                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                strNewDBVersion = UpdatingDBVersion("1.8")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
            Return strNewDBVersion

        End Function

        ''' <summary>
        ''' Creates the two flow-history tables, one keyed by station and one keyed by SSG, each
        ''' only when it does not already exist, then records version 1.9.
        ''' </summary>
        Private Function CreateACCStationAndSSGDataTables() As String
            Dim strNewDBVersion As String
            Try
                ' Statements in this step go through DBExecuteSQL on this helper instead of a
                ' local SqlCommand call.
                Dim dbAccess As New IMSCore.IMMSSQLDBAccess.ZombieIslandSQL
                OpenSQLConnection()

                Dim sqlCmd As System.Data.IDbCommand
                Dim cmd As SqlCommand
                Dim strSql As String
                ' The TableExists guard makes the step repeatable: on a second run both CREATE
                ' TABLE statements are skipped and only the version call remains.
                If TableExists("ACCStationLevelFlowHistories") = False Then
                    ' Each row holds a communication date and time plus today, yesterday, this and
                    ' last week, month and year flow totals; ID is an identity column starting at
                    ' 1 and stepping by 1, and it is also the clustered primary key. The tabs
                    ' between column definitions are only whitespace to SQL.
                    strSql = "CREATE TABLE [dbo].[ACCStationLevelFlowHistories](" & vbTab & "[ID] [int] IDENTITY(1,1) NOT NULL," &
                        vbTab & "[CommDate] [datetime] NULL," & vbTab & "[CommTime] [datetime] NULL," &
                        vbTab & "[StationID] [int] NULL," & vbTab & "[StationNumber] [int] NULL," &
                        vbTab & "[TodayFlow] [float] NULL," & vbTab & "[YesterdayFlow] [float] NULL," &
                        vbTab & "[ThisWeekFlow] [float] NULL," & vbTab & "[LastWeekFlow] [float] NULL," &
                        vbTab & "[ThisMonthFlow] [float] NULL," & vbTab & "[LastMonthFlow] [float] NULL," &
                        vbTab & "[ThisYearFlow] [float] NULL," & vbTab & "[LastYearFlow] [float] NULL," &
                        "CONSTRAINT [PK_ACCStationLevelFlowHistories] PRIMARY KEY CLUSTERED ([ID] ASC)) "
                    cmd = New SqlCommand(strSql, m_DBConn)
                    ' DBExecuteSQL takes the interface type, so the SqlCommand is passed through
                    ' an IDbCommand variable.
                    sqlCmd = cmd
                    dbAccess.DBExecuteSQL(m_DBConn, sqlCmd, False)
                    ' Assigning the interface back to the SqlCommand variable relies on an
                    ' implicit narrowing conversion, which compiles only with Option Strict off.
                    cmd = sqlCmd
                End If

                ' Same layout as the station table, with SSGID and SSGNumber in place of StationID
                ' and StationNumber.
                If TableExists("ACCSSGLevelFlowHistories") = False Then
                    strSql = "CREATE TABLE [dbo].[ACCSSGLevelFlowHistories](" & vbTab & "[ID] [int] IDENTITY(1,1) NOT NULL," &
                        vbTab & "[CommDate] [datetime] NULL," & vbTab & "[CommTime] [datetime] NULL," &
                        vbTab & "[SSGID] [int] NULL," & vbTab & "[SSGNumber] [int] NULL," &
                        vbTab & "[TodayFlow] [float] NULL," & vbTab & "[YesterdayFlow] [float] NULL," &
                        vbTab & "[ThisWeekFlow] [float] NULL," & vbTab & "[LastWeekFlow] [float] NULL," &
                        vbTab & "[ThisMonthFlow] [float] NULL," & vbTab & "[LastMonthFlow] [float] NULL," &
                        vbTab & "[ThisYearFlow] [float] NULL," & vbTab & "[LastYearFlow] [float] NULL," &
                        "CONSTRAINT [PK_ACCSSGLevelFlowHistories] PRIMARY KEY CLUSTERED ([ID] ASC)) "
                    cmd = New SqlCommand(strSql, m_DBConn)
                    sqlCmd = cmd
                    dbAccess.DBExecuteSQL(m_DBConn, sqlCmd, False)
                    cmd = sqlCmd
                End If

                ' There is no inner Try here, so any exception that DBExecuteSQL lets out jumps to
                ' the outer handler and version 1.9 is not recorded.
                strNewDBVersion = UpdatingDBVersion("1.9")

            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Makes four isColumnExist calls against the Alarms table, each giving a column name and
        ''' SQL type, and then records version 1.10; this step opens no connection itself.
        ''' </summary>
        Private Function UpdateAlarmsTable() As String
            Dim strNewDBVersion As String
            Try
                ' The return value of each isColumnExist call is ignored, so the version call
                ' follows whatever these calls return.
                isColumnExist("Alarms", "LogType", "[int]")

                isColumnExist("Alarms", "Address", "[int]")


                isColumnExist("Alarms", "AddressType", "[int]")

                isColumnExist("Alarms", "ProgramIndex", "[int]")

                ' Reached only if none of the four calls threw an exception.
                strNewDBVersion = UpdatingDBVersion("1.10")

            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
            Return strNewDBVersion
        End Function

        Private Function UpdateAlarmsLogAndStoredProcs() As String
            Dim strNewDBVersion As String
            Try
                ' Only a Closed connection is reopened here; OpenSQLConnection is not used in this
                ' step.
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Dim cmd As New SqlCommand
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                cmd.Connection = m_DBConn

                ' The script comes from a project resource string, not from inline SQL.
                Dim strQueries As String = My.Resources.UpdateAlarmsTableAndSprocs

                ' An empty resource skips straight to the version update, so version 1.11 is
                ' recorded even when nothing ran.
                If Len(strQueries) > 0 Then
                    ' GO is a batch separator for client tools and not T-SQL, so the script is cut
                    ' at each literal "GO" and every piece runs as its own batch. For example
                    ' "CREATE PROCEDURE a ... GO ALTER TABLE b ..." becomes two commands, and
                    ' RemoveEmptyEntries drops empty pieces such as one after a trailing GO.
                    Dim strIndivQueries As String() = strQueries.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each strSQL As String In strIndivQueries ' Make sure strings are executed on different lines.
                        cmd.CommandText = strSQL
                        ' Each batch succeeds or fails on its own; a failed batch is discarded and
                        ' the loop moves to the next one.
                        Try
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                        End Try
                    Next strSQL
                End If

                strNewDBVersion = UpdatingDBVersion("1.11")

            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Same pattern as the alarms-log step, running the UpdateAlarmModifySproc resource script
        ''' batch by batch and recording version 1.12.
        ''' </summary>
        Private Function UpdateAlarmModifySproc() As String
            Dim strNewDBVersion As String
            Try
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Dim cmd As New SqlCommand
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                cmd.Connection = m_DBConn

                Dim strQueries As String = My.Resources.UpdateAlarmModifySproc

                If Len(strQueries) > 0 Then
                    ' Splitting is needed because a CREATE or ALTER PROCEDURE statement must be
                    ' the first statement in its batch.
                    Dim strIndivQueries As String() = strQueries.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each strSQL As String In strIndivQueries ' Make sure strings are executed on different lines.
                        cmd.CommandText = strSQL
                        Try
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                        End Try
                    Next strSQL
                End If


                strNewDBVersion = UpdatingDBVersion("1.12")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Creates the Plants table only when it is missing, then records version 1.13.
        ''' </summary>
        Private Function CreatePlantsTable() As String
            Dim objCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                objCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()

                ' When the table already exists, no SQL runs and the step only records the
                ' version.
                If TableExists("Plants") = False Then
                    strSQL = "CREATE TABLE [dbo].[Plants]( " & vbCrLf
                    strSQL = strSQL & "[PlantID] [int] IDENTITY(1,1) NOT NULL, " & vbCrLf
                    ' Name is the only required column besides the identity key, and it uses an
                    ' explicit case-insensitive collation instead of the database default.
                    strSQL = strSQL & "[Name] [varchar](50) COLLATE SQL_Latin1_General_CP1_CI_AS NOT NULL, " & vbCrLf
                    strSQL = strSQL & "[Type] [int] NULL, " & vbCrLf
                    strSQL = strSQL & "[Variety] [int] NULL, " & vbCrLf
                    strSQL = strSQL & "[CropCoefficient] [decimal](18, 2) NULL, " & vbCrLf
                    strSQL = strSQL & "[RootDepth] [decimal](18, 2) NULL, " & vbCrLf
                    strSQL = strSQL & "[IsInUse] [bit] NULL, " & vbCrLf
                    ' PlantID, an identity starting at 1, is both the key and the clustered index.
                    strSQL = strSQL & "CONSTRAINT [PK_Plants] PRIMARY KEY CLUSTERED " & vbCrLf

                    strSQL = strSQL & "( [PlantID] ASC ) " & vbCrLf
                    ' The index options are written out explicitly; the table and its primary key
                    ' are both placed on the PRIMARY filegroup.
                    strSQL = strSQL & "WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY] " & vbCrLf
                    strSQL = strSQL & ") ON [PRIMARY]"

                    objCmd.CommandText = strSQL
                    objCmd.CommandType = CommandType.Text
                    objCmd.Connection = m_DBConn
                    Try
                        objCmd.ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                End If
                strNewDBVersion = UpdatingDBVersion("1.13")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Replaces spUpdate_Plant by dropping it and creating it again, then records version 1.14.
        ''' </summary>
        Private Function UpdateDeletePlantsSproc() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()
                theCmd.Connection = m_DBConn

                'Stored procedure for updating plant data in the Plants table.
                strSQL = "DROP PROCEDURE [dbo].[spUpdate_Plant]"
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn
                ' DROP fails when the procedure does not exist; that error is discarded so the
                ' CREATE below is still attempted.
                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                'Create the new procedure.


                strSQL = "CREATE PROCEDURE [dbo].[spUpdate_Plant] (@PlantID int, @Name nvarchar(50), @Type int, "
                strSQL = strSQL & "@Variety int, @CropCoefficient decimal(18,2), @RootDepth decimal(18,2), @IsInUse bit ) "
                strSQL = strSQL & "AS UPDATE Plants SET [Name]= @Name, [Type] = @Type, [Variety] = @Variety, "
                strSQL = strSQL & "[CropCoefficient]= @CropCoefficient, [RootDepth]=@RootDepth, [IsInUse] = @IsInUse "
                strSQL = strSQL & "WHERE PlantID = @PlantID"

                ' The new procedure overwrites every editable column of the row whose PlantID
                ' matches; a PlantID with no row changes nothing and raises no error.
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text

                ' The same command object is reused, so its connection and timeout from the DROP
                ' still apply.
                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try


                strNewDBVersion = UpdatingDBVersion("1.14")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Creates spInsert_Plant without dropping it first, then records version 1.15.
        ''' </summary>
        Private Function InsertPlantSproc() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()

                ' If spInsert_Plant already exists, CREATE fails, the error is discarded below,
                ' and the existing definition stays in place.
                strSQL = "CREATE PROCEDURE [dbo].[spInsert_Plant] (@Name nvarchar(50), @Type int, "
                strSQL = strSQL & "@Variety int, @CropCoefficient decimal(18,2), @RootDepth decimal(18,2), @IsInUse bit, @NewID int OUT ) "
                strSQL = strSQL & "AS INSERT INTO [Plants] ([Name],[Type] ,[Variety],"
                strSQL = strSQL & "[CropCoefficient],[RootDepth], [IsInUse]) VALUES (@Name, "
                strSQL = strSQL & " @Type, @Variety, @CropCoefficient,@RootDepth, @IsInUse)"
                ' SCOPE_IDENTITY returns the identity value made by this INSERT in this scope, so
                ' if the table's last PlantID was 7, the new row gets 8 and @NewID is 8.
                strSQL = strSQL & " SET" & vbTab & "@NewID = SCOPE_IDENTITY() "
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn

                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try


                strNewDBVersion = UpdatingDBVersion("1.15")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Creates spDelete_Plant without dropping it first, so an existing definition is left as
        ''' it is; then records version 1.16.
        ''' </summary>
        Private Function DeleteSpecificPlantSproc() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()

                strSQL = "CREATE PROCEDURE [dbo].[spDelete_Plant] " & vbCrLf
                strSQL = strSQL & "(" & vbCrLf
                strSQL = strSQL & "@PlantID int " & vbCrLf
                strSQL = strSQL & ") " & vbCrLf
                strSQL = strSQL & "AS " & vbCrLf
                ' NOCOUNT suppresses the rows-affected message for the DELETE inside the
                ' procedure.
                strSQL = strSQL & "SET NOCOUNT ON " & vbCrLf
                strSQL = strSQL & "begin " & vbCrLf
                ' Removes at most the one row whose PlantID matches, since PlantID is the primary
                ' key.
                strSQL = strSQL & "DELETE FROM Plants " & vbCrLf
                strSQL = strSQL & "WHERE PlantID = @PlantID " & vbCrLf
                strSQL = strSQL & "end"
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn

                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try


                strNewDBVersion = UpdatingDBVersion("1.16")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function



        ''' <summary>
        ''' Adds eleven nullable columns to Stations in one ALTER statement, then records version
        ''' 1.17.
        ''' </summary>
        Private Function UpdateStationsTable() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()

                ' Because all columns are added in one statement, if any of them already exists
                ' the whole statement fails and none are added; that error is discarded below.
                strSQL = "Alter Table Stations ADD [PlantID] [int] NULL, [Maturity] [int] NULL, [Slope] [int] NULL, [SunExposure] [int] NULL, [SoilType] [int] NULL, [SprinklerType] [int] NULL, [PrecipRate] [decimal](18, 2) NULL, [Deficit] [decimal](18, 2) NULL, [program] [int] NULL, [ETAdjustPct] [int] NULL, [ETAmount] [decimal](18, 2) NULL"
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn

                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try


                strNewDBVersion = UpdatingDBVersion("1.17")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Drops the existing spUpdate_Station procedure and creates it again.
        ''' </summary>
        Private Function UpdateUpdateStationSproc() As String
            ' Uses the same drop-then-create pattern as the plant update procedure, recording
            ' version 1.18.
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()

                strSQL = "DROP PROCEDURE [dbo].[spUpdate_Station]"
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn
                Try
                    ' A missing procedure makes DROP fail; the error is discarded so the CREATE
                    ' still runs.
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                ' StationID is used only in the WHERE clause; two parameters map to differently
                ' named columns: @Precip sets PrecipRate and @Pct sets ETAdjustPct.
                strSQL = "CREATE PROCEDURE [dbo].[spUpdate_Station] " & vbCrLf
                strSQL = strSQL & "( " & vbCrLf
                strSQL = strSQL & "@StationID" & vbTab & "int, @LocalID" & vbTab & "int, @ControllerID" & vbTab & "int, @StationName" & vbTab & "varchar(50), " & vbCrLf
                strSQL = strSQL & "@WaterFlow" & vbTab & "real, @WaterFlowUnits" & vbTab & "int, @MasterValve" & vbTab & "bit, @CycleTime" & vbTab & "int, " & vbCrLf
                strSQL = strSQL & "@SoakTime" & vbTab & "int, @ActiveFlag" & vbTab & "bit, @ModifiedFlag" & vbTab & "bit, @Delay" & vbTab & "int, " & vbCrLf
                strSQL = strSQL & "@Limit" & vbTab & "int, @MV2" & vbTab & "bit, @DecPF" & vbTab & "int, @FlowDesignation int, @PlantID int, " & vbCrLf
                strSQL = strSQL & "@Maturity int, @Slope int, @SunExposure int, @SoilType int, " & vbCrLf
                strSQL = strSQL & "@SprinklerType int, @Precip decimal(18,  2), @Deficit decimal(18, 2), " & vbCrLf
                strSQL = strSQL & "@Program int, @Pct int, @ETAmount decimal(18, 2)" & vbCrLf
                strSQL = strSQL & ") " & vbCrLf
                strSQL = strSQL & "AS " & vbCrLf
                strSQL = strSQL & "Update Stations " & vbCrLf
                strSQL = strSQL & "SET " & vbCrLf
                strSQL = strSQL & "LocalID =@LocalID, ControllerID =@ControllerID, StationName =@StationName, " & vbCrLf
                strSQL = strSQL & "WaterFlow =@WaterFlow, WaterFlowUnits =@WaterFlowUnits, " & vbCrLf
                strSQL = strSQL & "MasterValve =@MasterValve, CycleTime =@CycleTime, SoakTime =@SoakTime, " & vbCrLf
                strSQL = strSQL & "ActiveFlag =@ActiveFlag, ModifiedFlag =@ModifiedFlag, Delay =@Delay, " & vbCrLf
                strSQL = strSQL & "Limit =@Limit, MV2 =@MV2, DecPF =@DecPF, FlowDesignation =@FlowDesignation, " & vbCrLf
                strSQL = strSQL & "PlantID=@PlantID, Maturity=@Maturity, Slope=@Slope, SunExposure=@SunExposure, " & vbCrLf
                strSQL = strSQL & "SoilType=@SoilType, SprinklerType=@SprinklerType, PrecipRate=@Precip, " & vbCrLf
                strSQL = strSQL & "Deficit=@Deficit, Program=@Program, ETAdjustPct=@Pct, " & vbCrLf
                strSQL = strSQL & "ETAmount=@ETAmount " & vbCrLf
                strSQL = strSQL & "WHERE  StationID =@StationID"
                ' Callers must pass every parameter, including the columns added in version 1.17,
                ' because none of them has a default value.
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn

                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try


                strNewDBVersion = UpdatingDBVersion("1.18")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Replaces spInsert_Station with a version that can either keep a given StationID or let
        ''' the table assign one, then records version 1.19.
        ''' </summary>
        Private Function UpdateInsertStationSproc() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()

                strSQL = "DROP PROCEDURE [dbo].[spInsert_Station]"
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn

                Try
                    ' DROP errors are discarded so that a missing procedure does not stop the
                    ' CREATE below.
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                ' Replace with new stored procedure.
                strSQL = "CREATE PROCEDURE [dbo].[spInsert_Station] " & vbCrLf
                ' @Transferring chooses between the two insert paths below; @NewID is an output
                ' parameter.
                strSQL = strSQL & "( @Transferring bit, " & vbCrLf
                strSQL = strSQL & "@StationID" & vbTab & "int, @LocalID int, @ControllerID int, @StationName" & vbTab & "varchar(50), " & vbCrLf
                strSQL = strSQL & "@WaterFlow" & vbTab & "real, @WaterFlowUnits" & vbTab & "int, @MasterValve" & vbTab & "bit, @CycleTime" & vbTab & "int, " & vbCrLf
                strSQL = strSQL & "@SoakTime" & vbTab & "int, @ActiveFlag" & vbTab & "bit, @ModifiedFlag" & vbTab & "bit, @Delay" & vbTab & "int, " & vbCrLf
                strSQL = strSQL & "@Limit" & vbTab & "int, @MV2" & vbTab & "bit, @DecPF" & vbTab & "int, @FlowDesignation int, @PlantID int, " & vbCrLf
                strSQL = strSQL & "@Maturity int, @Slope int, @SunExposure int, @SoilType int, " & vbCrLf
                strSQL = strSQL & "@SprinklerType int, @Precip decimal(18,  2), @Deficit decimal(18, 2), " & vbCrLf
                strSQL = strSQL & "@Program int, @Pct int, @ETAmount decimal(18, 2), " & vbCrLf
                strSQL = strSQL & "@NewID" & vbTab & "int OUT) " & vbCrLf
                strSQL = strSQL & "AS " & vbCrLf
                strSQL = strSQL & "BEGIN " & vbCrLf
                strSQL = strSQL & "set nocount on " & vbCrLf
                ' Because the two branches use separate IF tests instead of IF...ELSE, a NULL
                ' @Transferring matches neither test and no row is inserted.
                strSQL = strSQL & "if (@Transferring = 1) " & vbCrLf
                strSQL = strSQL & "BEGIN " & vbCrLf
                ' IDENTITY_INSERT lets this branch write the caller's @StationID into the identity
                ' column, keeping the same ID for a station that is being transferred.
                strSQL = strSQL & "SET IDENTITY_INSERT Stations ON " & vbCrLf
                strSQL = strSQL & "INSERT INTO Stations " & vbCrLf
                strSQL = strSQL & "(StationID, LocalID, ControllerID, StationName, WaterFlow, WaterFlowUnits, " & vbCrLf
                strSQL = strSQL & "MasterValve, CycleTime, SoakTime, ActiveFlag, ModifiedFlag, Delay, Limit, " & vbCrLf
                strSQL = strSQL & "MV2, DecPF, FlowDesignation, PlantID, Maturity, Slope, SunExposure, SoilType, " & vbCrLf
                strSQL = strSQL & "SprinklerType, PrecipRate, Deficit, Program, ETAdjustPct, ETAmount) " & vbCrLf
                strSQL = strSQL & "VALUES " & vbCrLf
                strSQL = strSQL & "(@StationID, @LocalID, @ControllerID, @StationName, @WaterFlow, @WaterFlowUnits, " & vbCrLf
                strSQL = strSQL & "@MasterValve, @CycleTime, @SoakTime, @ActiveFlag, @ModifiedFlag, @Delay, " & vbCrLf
                strSQL = strSQL & "@Limit, @MV2, @DecPF, @FlowDesignation, @PlantID, @Maturity, @Slope, @SunExposure, " & vbCrLf
                strSQL = strSQL & "@SoilType, @SprinklerType, @Precip, @Deficit, @Program, @Pct, " & vbCrLf
                strSQL = strSQL & "@ETAmount) " & vbCrLf
                ' In the transfer branch @NewID is never assigned, so callers get back NULL and
                ' must use the StationID they passed in.
                strSQL = strSQL & "END " & vbCrLf
                ' In this branch StationID is left out of the column list, so the table generates
                ' it.
                strSQL = strSQL & "if (@Transferring = 0) " & vbCrLf
                strSQL = strSQL & "BEGIN " & vbCrLf
                strSQL = strSQL & "INSERT INTO Stations " & vbCrLf
                strSQL = strSQL & "(LocalID, ControllerID, StationName, WaterFlow, WaterFlowUnits, " & vbCrLf
                strSQL = strSQL & "MasterValve, CycleTime, SoakTime, ActiveFlag, ModifiedFlag, Delay, Limit, " & vbCrLf
                strSQL = strSQL & "MV2, DecPF, FlowDesignation, PlantID, Maturity, Slope, SunExposure, SoilType, " & vbCrLf
                strSQL = strSQL & "SprinklerType, PrecipRate, Deficit, Program, ETAdjustPct, ETAmount) " & vbCrLf
                strSQL = strSQL & "VALUES " & vbCrLf
                strSQL = strSQL & "(@LocalID, @ControllerID, @StationName, @WaterFlow, @WaterFlowUnits, " & vbCrLf
                strSQL = strSQL & "@MasterValve, @CycleTime, @SoakTime, @ActiveFlag, @ModifiedFlag, @Delay, " & vbCrLf
                strSQL = strSQL & "@Limit, @MV2, @DecPF, @FlowDesignation, @PlantID, @Maturity, @Slope, @SunExposure, " & vbCrLf
                strSQL = strSQL & "@SoilType, @SprinklerType, @Precip, @Deficit, @Program, @Pct, " & vbCrLf
                strSQL = strSQL & "@ETAmount) " & vbCrLf
                ' The generated StationID is returned through @NewID; for example, if the highest
                ' existing ID is 41, the new row and @NewID both get 42.
                strSQL = strSQL & "SET" & vbTab & "@NewID = SCOPE_IDENTITY() " & vbCrLf
                strSQL = strSQL & "END " & vbCrLf
                strSQL = strSQL & "END"

                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn

                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try


                strNewDBVersion = UpdatingDBVersion("1.19")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Adds the nullable IsETProgram bit column to Programs, then records version 1.20.
        ''' </summary>
        Private Function UpdatingProgramsTable() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()

                strSQL = "Alter Table Programs ADD [IsETProgram] [bit] NULL"
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn

                ' When the column already exists, ALTER fails, the error is discarded, and the
                ' version is still recorded.
                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try


                strNewDBVersion = UpdatingDBVersion("1.20")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Runs the ModifyUpdateProgramProcedure resource script batch by batch after splitting it
        ''' on GO, then records version 1.21.
        ''' </summary>
        Private Function UpdateModifyUpdateProgramProcedure() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()
                theCmd.Connection = m_DBConn

                ' The same variable first holds the whole script and is then split into the
                ' queries run by the loop.
                strSQL = My.Resources.ModifyUpdateProgramProcedure


                If Len(strSQL) > 0 Then
                    Dim strIndivQueries As String() = strSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each strQuery As String In strIndivQueries ' Make sure strings are executed on different lines.
                        theCmd.CommandText = strQuery
                        ' A failing batch is skipped and the rest still run; only errors outside
                        ' this Try stop the version update.
                        Try
                            theCmd.ExecuteNonQuery()
                        Catch ex As Exception
                        End Try
                    Next strQuery
                End If

                strNewDBVersion = UpdatingDBVersion("1.21")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion

        End Function

        ''' <summary>
        ''' Same resource-script pattern as the step above, running ModifyInsertProgramProcedure and
        ''' recording version 1.22.
        ''' </summary>
        Private Function UpdateModifyInsertProgramProcedure() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                OpenSQLConnection()
                theCmd.Connection = m_DBConn

                strSQL = My.Resources.ModifyInsertProgramProcedure

                ' An empty script still leads to version 1.22 being recorded.
                If Len(strSQL) > 0 Then
                    Dim strIndivQueries As String() = strSQL.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each strQuery As String In strIndivQueries ' Make sure strings are executed on different lines.
                        theCmd.CommandText = strQuery
                        Try
                            theCmd.ExecuteNonQuery()
                        Catch ex As Exception
                        End Try
                    Next strQuery
                End If

                strNewDBVersion = UpdatingDBVersion("1.22")
            Catch ex As Exception
                ehl.HandleException(ex, True)

            End Try
            Return strNewDBVersion
        End Function

        ''' <summary>
        ''' Adds a nullable Efficiency decimal column to Stations, then records version 1.23.
        ''' </summary>
        Private Function UpdatingStationsWithEfficiency() As String
            Dim theCmd As New SqlCommand
            Dim strSQL As String
            Dim strNewDBVersion As String
            Try
                OpenSQLConnection()
                ' The timeout is set after opening the connection; the order does not matter
                ' because the command runs only below.
                theCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                strSQL = "Alter Table Stations ADD [Efficiency] [decimal](18, 2) NULL"
                theCmd.CommandText = strSQL
                theCmd.CommandType = CommandType.Text
                theCmd.Connection = m_DBConn

                ' When Efficiency already exists, ALTER fails, the error is discarded, and the
                ' step still records version 1.23.
                Try
                    theCmd.ExecuteNonQuery()
                Catch ex As Exception
                End Try


                strNewDBVersion = UpdatingDBVersion("1.23")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
            Return strNewDBVersion
        End Function

#End Region

    End Class

End Module
