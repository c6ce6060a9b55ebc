' Database schema migration steps, each bringing the database up to one version from 1.64 through
' 1.72. Each step opens the shared connection m_DBConn if it is closed, runs one or more SQL
' scripts through a single SqlCommand, and then returns the result of UpdatingDBVersion with its
' version string. Most scripts come from embedded resources and are cut into batches at the text
' GO. Update171 instead reads script files from disk, and Update172 runs inline statements. Errors
' go to the shared handler ehl, and in most steps a failing batch is silently skipped.
Imports System.IO
Imports System.Reflection
Imports System.Data.SqlClient
Imports L337Toolkit.Utils
Imports L337Toolkit.IO
Imports L337Toolkit
Imports DraraRen

Partial Public Module SQLVersionUpdate
    Partial Public Class DBVersionUpdate

        ''' <summary>
        ''' Installs the insert, update and delete stored procedures for the ET manual irrigation
        ''' deficit rules, in that order, and then records version 1.64. A batch that fails is
        ''' ignored, so the version is recorded even if some procedure did not install. If an
        ''' exception escapes to the outer Catch, the function ends without a Return and the caller
        ''' receives Nothing instead of a version result.
        ''' </summary>
        Private Function MigrateETManualIrrigationDeficitRuleData() As String
            Try
                Dim strSql As String
                Dim SQLCmdString() As String

                ' m_DBConn is shared by every step in this class, so it is opened only when closed
                ' and is never closed here.
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using Cmd As New SqlClient.SqlCommand

                    Cmd.Connection = m_DBConn
                    ' Uses the program-wide command timeout so that long schema changes follow the
                    ' same limit as the other updates.
                    Cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()

                    ' The script text comes from an embedded resource, so changing the procedure
                    ' means editing the resource rather than this code.
                    strSql = My.Resources.Create_spInsertETManualIrrigationDeficitRules

                    ' Len returns 0 for both an empty string and Nothing, so a missing resource
                    ' skips the block without raising an error.
                    If Len(strSql) > 0 Then
                        ' Split cuts at every occurrence of the exact uppercase text GO, not only
                        ' on separator lines, and drops empty pieces. For example, "A GO B" gives
                        ' the two batches "A " and " B". This is needed because SqlCommand cannot
                        ' run a script that contains GO separators.
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                ' Each batch has its own Try, so one failed batch does not stop
                                ' the ones that follow.
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                    ' The connection state is checked again before each script so that the next
                    ' ExecuteNonQuery never runs on a closed connection.
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()

                    strSql = My.Resources.spUpdate_ETManualIrrigationDeficitRules

                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()

                    strSql = My.Resources.spDelete_ETManualIrrigationDeficitRules

                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                End Using
                ' Reached only after all three scripts have been attempted, whether or not they
                ' succeeded.
                Return UpdatingDBVersion("1.64")
            Catch ex As Exception
                ' The second argument is passed as True here and at every other call to
                ' HandleException in this class.
                Me.ehl.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Checks the Plants table for an IsFullET column of type BIT, then replaces the plant
        ''' insert and update procedures, and records version 1.65.
        ''' </summary>
        Private Function AlterPlantTable() As String
            Try
                Dim strSql As String
                Dim SQLCmdString() As String

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using Cmd As New SqlClient.SqlCommand

                    Cmd.Connection = m_DBConn
                    Cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    ' Runs before the procedure scripts, so the column check is finished before
                    ' any procedure that may refer to the column is created.
                    isColumnExist("Plants", "IsFullET", "BIT")
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    ' The insert-procedure script runs before the update-procedure script, with
                    ' each one split into GO batches.
                    strSql = My.Resources.Alter_spInsert_Plant

                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    strSql = My.Resources.ModifyUpdatePlant

                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                End Using
                ' As in the other steps, batch errors are ignored, so this version is recorded no
                ' matter how the scripts turned out.
                Return UpdatingDBVersion("1.65")
            Catch ex As Exception
                Me.ehl.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Runs a single resource script that changes the ET columns, then records version 1.66.
        ''' </summary>
        Private Function AlterETColumns_4DecimalPlaces() As String
            Try
                Dim strSql As String
                Dim SQLCmdString() As String

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using Cmd As New SqlClient.SqlCommand

                    Cmd.Connection = m_DBConn
                    Cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    strSql = My.Resources.AlterETColumns_4DecimalPlaces

                    If Len(strSql) > 0 Then
                        ' The same GO splitting applies, so a multi-statement ALTER script runs
                        ' one batch at a time.
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                End Using
                ' If the resource is empty, no SQL runs at all, yet the version still advances to
                ' 1.66.
                Return UpdatingDBVersion("1.66")
            Catch ex As Exception
                Me.ehl.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Replaces the insert and update procedures for ET retrieval events, then records version
        ''' 1.67.
        ''' </summary>
        Private Function AlterET_spRetrieval() As String
            Try
                Dim strSql As String
                Dim SQLCmdString() As String

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using Cmd As New SqlClient.SqlCommand

                    Cmd.Connection = m_DBConn
                    Cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    strSql = My.Resources.Alter_spInsert_ETRetrievalEvent

                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ' Unlike most steps, a failed batch here is passed to the handler
                                ' instead of being ignored, and the loop then moves on to the next
                                ' batch if the handler returns.
                                Me.ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If
                    ' Checked again after the first script so that the update-procedure script
                    ' starts on an open connection.
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    strSql = My.Resources.Alter_spUpdate_ETRetrievalEvent

                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                Me.ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If


                End Using
                ' This step records version 1.67.
                Return UpdatingDBVersion("1.67")
            Catch ex As Exception
                Me.ehl.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Checks three Controllers columns: ETRateMinMaxEnforced as BIT, and ETRateMin and
        ''' ETRateMax as decimal(8,2). It then replaces the controller insert and update procedures
        ''' and records version 1.68.
        ''' </summary>
        Private Function AlterControllerForETSettingsOnIWS() As String
            Try
                Dim strSql As String
                Dim SQLCmdString() As String

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using Cmd As New SqlClient.SqlCommand

                    Cmd.Connection = m_DBConn
                    Cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    ' The three column checks run one after another, with a state check between
                    ' them, and all of them finish before any procedure script runs.
                    isColumnExist("Controllers", "ETRateMinMaxEnforced", "BIT")
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    isColumnExist("Controllers", "ETRateMin", "decimal(8,2)")
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    isColumnExist("Controllers", "ETRateMax", "decimal(8,2)")
                    ' The resource is loaded before the connection is checked; the order does not
                    ' matter because loading the resource does not touch the database.
                    strSql = My.Resources.Alter_spInsert_Controller
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()

                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()

                    strSql = My.Resources.Alter_spUpdate_Controller

                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                End Using

                ' This step records version 1.68.
                Return UpdatingDBVersion("1.68")
            Catch ex As Exception
                Me.ehl.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Drops the old spInsert_ACCFlowDetailPoint procedure, creates the ACC flow detail data
        ''' insert procedure from a resource, and records version 1.69.
        ''' </summary>
        Private Function ModifySpInsertACCFlowDetailData() As String
            Try

                Dim strSql As String
                Dim SQLCmdString() As String

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using Cmd As New SqlClient.SqlCommand
                    Cmd.Connection = m_DBConn
                    Cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    ' The EXISTS guard with types P and PC covers both T-SQL and CLR procedures,
                    ' so the DROP runs only when the old procedure is present. On a database that
                    ' never had the procedure, nothing happens.
                    Cmd.CommandText = "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[spInsert_ACCFlowDetailPoint]') AND type in (N'P', N'PC'))  DROP PROCEDURE [dbo].[spInsert_ACCFlowDetailPoint]"
                    Try
                        ' Any error from the drop is ignored, so the creation below is always
                        ' attempted.
                        Cmd.ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                    ' Runs after the drop, so the old procedure is removed before the new one is
                    ' created.
                    strSql = My.Resources.Create_spInsert_ACCFlowDetailData

                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                End Using

                ' This step records version 1.69.
                Return UpdatingDBVersion("1.69")
            Catch ex As Exception
                Me.ehl.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Checks the Locations table for a UseWriteDelay column of type BIT, then replaces the
        ''' site update and insert procedures, and records version 1.70.
        ''' </summary>
        Private Function AddColumnWriteDelayToSiteTable() As String
            Try
                Dim strSql As String
                Dim SQLCmdString() As String

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using Cmd As New SqlClient.SqlCommand
                    Cmd.Connection = m_DBConn
                    Cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()

                    ' The column check runs before both procedure scripts. Note that the update
                    ' procedure is installed before the insert procedure here, which is the
                    ' reverse of the other steps.
                    isColumnExist("Locations", "UseWriteDelay", "BIT")
                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    strSql = My.Resources.Alter_spUpdate_Site
                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                    If Cmd.Connection.State = ConnectionState.Closed Then Cmd.Connection.Open()
                    strSql = My.Resources.Alter_spInsert_Site
                    If Len(strSql) > 0 Then
                        SQLCmdString = strSql.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End Using
                ' This step records version 1.70.
                Return UpdatingDBVersion("1.70")
            Catch ex As Exception
                Me.ehl.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Runs a fixed, ordered list of script files from the sql folder under the application
        ''' directory, then records version 1.71. Files run in list order, so dropStoredProcs.sql
        ''' runs first and the resource table is created before anything that uses it.
        ''' </summary>
        Public Function Update171() As String
            Try
                Dim strSqlStatements As String()
                ' Each entry is a path relative to the application directory, and its leading .\
                ' is appended directly to DirectoryPath.
                strSqlStatements = {".\sql\dropStoredProcs.sql", ".\sql\createResourceTable.sql", ".\sql\insertResources.sql", ".\sql\insertOverrideLocaleSystemData.sql", _
                ".\sql\alterColumnSizeAndType.sql", ".\sql\addSafeNameColumns.sql", ".\sql\refreshViews.sql", ".\sql\spGet_Resources.sql", ".\sql\spInsert_Note.sql", _
                ".\sql\spUpdate_CustomManual.sql", ".\sql\spInsert_ACCNWW.sql", ".\sql\spInsert_System.sql", ".\sql\spInsert_HistoricalEvents.sql", _
                ".\sql\spInsert_Controller.sql", ".\sql\spInsert_CommFailureItems.sql", ".\sql\spUpdate_System.sql", ".\sql\spUpdate_Plant.sql", _
                ".\sql\spUpdate_ETDataPoint.sql", ".\sql\spInsert_CommSimpleSummaries.sql", ".\sql\spUpdate_Controller.sql", ".\sql\spUpdate_ACCNWW.sql", _
                ".\sql\spInsert_Site.sql", ".\sql\spInsert_Program.sql", ".\sql\spInsert_CustomManual.sql", ".\sql\AddCommReports.sql", _
                ".\sql\spInsert_FlowMeter.sql", ".\sql\spUpdate_Note.sql", ".\sql\spInsert_Plant.sql", ".\sql\spUpdate_Site.sql", _
                ".\sql\spInsert_ETDataPoint.sql", ".\sql\spInsert_NWW.sql", ".\sql\spDelete_Station.sql", ".\sql\spUpdate_Program.sql", _
                ".\sql\spDelete_Controller.sql", ".\sql\spInsert_SSG.sql", ".\sql\spUpdate_NWW.sql", ".\sql\spInsert_CommReports.sql", _
                ".\sql\spInsert_CommListenerItems.sql", ".\sql\spUpdate_Station.sql", ".\sql\spUpdate_SSG.sql", ".\sql\spUpdate_FlowMeter.sql", _
                ".\sql\spInsert_Station.sql", ".\sql\spGet_CustomManualsCount.sql", ".\sql\spGet_ProgramsCount.sql", ".\sql\spGet_SSGsCount.sql", ".\sql\spGet_StationsCount.sql"}
                For i As Integer = 0 To strSqlStatements.Length - 1
                    ' The file name is written to the console before it is read, so the console
                    ' log shows which file was being handled when an error occurs.
                    Console.Out.WriteLine(strSqlStatements(i))
                    ' A missing or unreadable file throws outside the inner Try. That exception
                    ' reaches the outer Catch, so the remaining files and the version update are
                    ' skipped.
                    Dim sr As New StreamReader(My.Application.Info.DirectoryPath & strSqlStatements(i))
                    Dim strSql As String = sr.ReadToEnd()
                    sr.Close()
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    Using Cmd As New SqlClient.SqlCommand
                        Cmd.Connection = m_DBConn
                        Cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        ' String.Compare is case-sensitive and matches only the exact list entry,
                        ' so only insertResources.sql is read but never executed.
                        If String.Compare(strSqlStatements(i), ".\sql\insertResources.sql") = 0 Then
                            ' skip this, because no english strings are being added and any strings that were already translated would now be overwritten.
                        Else
                            ' Each file is sent whole as one command, without GO splitting, so
                            ' these files must be valid as a single batch.
                            Cmd.CommandText = strSql
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                Console.Out.WriteLine("Error: " & ex.ToString)
                                ' Errors are written to the console and passed to the handler for
                                ' each file, and the loop then continues with the next file.
                                ehl.HandleException(ex, True)
                            End Try
                        End If
                    End Using
                Next
                ' This step records version 1.71 once every file has been attempted.
                Return UpdatingDBVersion("1.71")
            Catch ex As Exception
                Console.Out.WriteLine("Error: " & ex.ToString)
                ehl.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Turns the Controllers columns lastetretrievetime and retrievedtime into datetime, then
        ''' reinstalls the controller insert and update procedures, and records version 1.72.
        ''' </summary>
        Public Function Update172() As String
            Try
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using Cmd As New SqlClient.SqlCommand
                    'update null values with 1900-01-01 00:00:00.000
                    Cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    ' In SQL Server, isdate returns 0 for NULL and for any text that cannot be
                    ' read as a date. Such values, including NULLs, are replaced with 1900-01-01
                    ' so that the ALTER COLUMN below does not fail on them. A value like
                    ' '2020-01-05' is kept, while 'n/a' becomes 1900-01-01.
                    Dim strSql1 As String = "update controllers set lastetretrievetime = '1900-01-01 00:00:00.000' where isdate(lastetretrievetime) <> 1"
                    Cmd.Connection = m_DBConn
                    Cmd.CommandText = strSql1
                    Try
                        Cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        ehl.HandleException(ex, True)
                    End Try

                    ' This applies the same cleanup to retrievedtime, and it must run before
                    ' strSql4.
                    Dim strSql2 As String = "update controllers set retrievedtime = '1900-01-01 00:00:00.000' where isdate(retrievedtime) <> 1"
                    Cmd.CommandText = strSql2
                    Try
                        Cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        ehl.HandleException(ex, True)
                    End Try

                    'Change column data types
                    Dim strSql3 As String = "ALTER TABLE controllers ALTER COLUMN Lastetretrievetime datetime "
                    ' This runs only after both cleanups, so every remaining value in the column
                    ' can be converted to datetime.
                    Cmd.CommandText = strSql3
                    Try
                        Cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        ehl.HandleException(ex, True)
                    End Try

                    ' If this conversion fails, the handler is called and the procedure scripts
                    ' below still run.
                    Dim strSql4 As String = "ALTER TABLE controllers ALTER COLUMN retrievedtime datetime "
                    Cmd.CommandText = strSql4
                    Try
                        Cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        ehl.HandleException(ex, True)
                    End Try

                    ' The procedure scripts run after the column type changes, so they are created
                    ' against the new datetime columns. As elsewhere, a failed batch is ignored.
                    Dim strSql5 As String = My.Resources.ModifyInsertControllerProc7
                    Dim SQLCmdString2() As String
                    If Len(strSql5) > 0 Then
                        SQLCmdString2 = strSql5.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString2
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception

                            End Try
                        Next
                    End If

                    ' The update procedure is installed after the insert procedure and uses the
                    ' same open command.
                    Dim strSql6 As String = My.Resources.ModifyUpdateControllerProc7
                    Dim SQLCmdString3() As String
                    If Len(strSql6) > 0 Then
                        SQLCmdString3 = strSql6.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strCmd As String
                        For Each strCmd In SQLCmdString3
                            Cmd.CommandText = strCmd
                            Try
                                Cmd.ExecuteNonQuery()
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End Using

                ' This step records version 1.72 after every statement has been attempted.
                Return UpdatingDBVersion("1.72")
            Catch ex As Exception
                ' This catch is reached only by errors outside the per-statement Try blocks, for
                ' example when the connection fails to open. The function then returns Nothing.
                ehl.HandleException(ex, True)
            End Try
        End Function

    End Class

End Module
