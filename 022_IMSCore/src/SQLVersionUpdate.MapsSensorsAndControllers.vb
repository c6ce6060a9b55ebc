' Upgrades the database schema from 1.73 through 1.78, one method per version, all working over
' the shared m_DBConn connection. Each method calls isColumnExist for the columns its version
' adds, then reads T-SQL script text from the project resources, cuts it into batches at each GO
' and sends them one at a time through a single reused SqlCommand. It then calls UpdatingDBVersion
' with its version string and returns that result. A failing batch is logged through
' ehl.HandleException and the method carries on, so later batches and the version record still
' run. Only an exception outside those inner handlers skips UpdatingDBVersion and makes the method
' return Nothing; none of the methods closes m_DBConn.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports L337Toolkit

Partial Public Module SQLVersionUpdate

    Partial Public Class DBVersionUpdate

        ''' <summary>
        ''' Brings the schema to 1.73. It makes the isColumnExist calls first, then runs eight procedure
        ''' scripts batch by batch in a fixed order, then records the version. The Using block
        ''' disposes only the command, and m_DBConn is left open when the method returns.
        ''' </summary>
        Public Function Update173() As String
            ' Has no initial value, so it stays Nothing unless UpdatingDBVersion is reached; an
            ' exception caught by the outer handler makes the method return Nothing.
            Dim stSucceeded As String
            Try
                ' Opens the connection only when its state is Closed; a connection already open is
                ' used as it is.
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using sqcCommand As New SqlCommand
                    ' Set once and kept for every batch below, because this one command object is
                    ' reused for all eight scripts.
                    sqcCommand.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    sqcCommand.Connection = m_DBConn

                    'Modify Table fields
                    isColumnExist("Controllers", "SendContactInfo", "BIT")
                    ' Each call passes a table, a column and a SQL type string, and its return
                    ' value is not read. All seven calls run before any script is sent.
                    isColumnExist("Controllers", "SendPMVSettings", "BIT")
                    isColumnExist("Stations", "SendStationParameters", "BIT")
                    isColumnExist("SSGs", "SendSSGParameters", "BIT")
                    isColumnExist("Programs", "SendHeader", "BIT")
                    isColumnExist("Programs", "SendRuntimes", "BIT")
                    ' These calls cover Controllers, Stations, SSGs and Programs, and the scripts
                    ' below follow the same table order: controller pair, station pair, SSG pair,
                    ' program pair.
                    isColumnExist("Programs", "SendProgramName", "BIT")

                    'Update spInsert_Controller stored procedure
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' The state check just above reopens m_DBConn if it was closed during the
                    ' column calls. A resource with no text gives Len 0 (Len also returns 0 for
                    ' Nothing), so its block is skipped and nothing is sent.
                    Dim stCommand As String = My.Resources.ModifyInsertControllerProc8
                    If Len(stCommand) > 0 Then
                        ' Every occurrence of the exact, case-sensitive text GO ends a batch,
                        ' wherever it appears. RemoveEmptyEntries drops only zero-length pieces,
                        ' so "A" & vbCrLf & "GO" & vbCrLf & "B" gives two batches, "A" & vbCrLf
                        ' and vbCrLf & "B", while a piece of only whitespace is kept and sent.
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        ' Batches run in the order they appear in the resource, one
                        ' ExecuteNonQuery each, and none is wrapped in a transaction.
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                ' The affected-row count is ignored; only success or an exception
                                ' matters here.
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ' A failed batch is logged, and the loop moves on to the next
                                ' batch and then to the next script. Batches that already ran stay
                                ' applied, because no transaction is used.
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_Controller stored procedure
                    stCommand = My.Resources.ModifyUpdateControllerProc8
                    ' stCommand and the command object are reused; CommandText is overwritten per
                    ' batch, so only the connection and timeout carry over from the previous
                    ' script.
                    If Len(stCommand) > 0 Then
                        ' Each If block declares its own rt, so the arrays of different scripts
                        ' never share state.
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spInsert_Station stored procedure
                    stCommand = My.Resources.ModifyInsertStationProc3
                    ' The station pair follows the two controller scripts; a failure in either
                    ' controller script does not stop it.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_Station stored procedure
                    stCommand = My.Resources.ModifyUpdateStationProc3
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spInsert_SSG stored procedure
                    stCommand = My.Resources.ModifyInsertSSGProcedure2
                    ' The SSG pair runs after both station scripts, with the same batch-by-batch
                    ' handling.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_SSG stored procedure
                    stCommand = My.Resources.ModifyUpdateSSGProcedure2
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spInsert_Program stored procedure
                    stCommand = My.Resources.ModifyInsertProgramProcedure2
                    ' The program pair comes last, after the SSG scripts.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_Program stored procedure
                    stCommand = My.Resources.ModifyUpdateProgramProcedure2
                    ' Last of the eight scripts. When it finishes, the Using block ends and the
                    ' command is disposed before the version is recorded.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If
                End Using
                ' Reached even when some batches above failed, because each batch error was
                ' handled inside its loop. The string UpdatingDBVersion returns becomes this
                ' method's result.
                stSucceeded = UpdatingDBVersion("1.73")
            Catch ex As Exception
                ' Catches errors outside the batch loops, such as a failed Open or an exception
                ' from a column call; UpdatingDBVersion is then skipped.
                ehl.HandleException(ex, True)
            End Try
            ' Callers get UpdatingDBVersion's string on the normal path and Nothing after the
            ' outer handler has run.
            Return stSucceeded
        End Function

        ''' <summary>
        ''' Brings the schema to 1.74. It adds three BIT columns on FlowMeters, ACCSensors and
        ''' ACCSensorResponses, runs six scripts as insert/update pairs for those three tables, then
        ''' records the version. The flow and error handling match Update173, and m_DBConn is left
        ''' open.
        ''' </summary>
        Public Function Update174() As String
            Dim stSucceeded As String
            Try
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using sqcCommand As New SqlCommand
                    sqcCommand.Connection = m_DBConn
                    ' The order of these two assignments does not matter, as both are set before
                    ' the first ExecuteNonQuery.
                    sqcCommand.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout

                    'Modify Table fields
                    isColumnExist("FlowMeters", "SendFlowSensor", "BIT")
                    isColumnExist("ACCSensors", "SendSensor", "BIT")
                    ' The three column calls come before any script, so a connection closed by
                    ' them is caught by the state check that follows.
                    isColumnExist("ACCSensorResponses", "SendSensorOperation", "BIT")

                    'Update spInsert_FlowMeter stored procedure
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' Starts the FlowMeter insert/update pair; an empty resource skips the block
                    ' without error.
                    Dim stCommand As String = My.Resources.Alter_spInsert_FlowMeter3
                    If Len(stCommand) > 0 Then
                        ' A resource with no GO at all becomes a single batch holding the whole
                        ' text.
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ' Logged and skipped; the FlowMeter update script below still
                                ' runs.
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_FlowMeter stored procedure
                    stCommand = My.Resources.Alter_spUpdate_FlowMeter3
                    ' CommandText is replaced per batch, so nothing from the insert script is
                    ' resent.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spInsert_ACCSensor stored procedure
                    stCommand = My.Resources.Alter_spInsert_ACCSensor
                    ' The ACCSensor pair follows the FlowMeter pair, in the same order as the
                    ' column calls above.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_ACCSensor stored procedure
                    stCommand = My.Resources.Alter_spUpdate_ACCSensor
                    ' Second script of the ACCSensor pair, sent even if the first failed.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spInsert_ACCSensorResponse stored procedure
                    stCommand = My.Resources.Alter_spInsert_ACCSensorResponse
                    ' The ACCSensorResponse pair comes last, matching the last column call.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_ACCSensorResponse stored procedure
                    stCommand = My.Resources.Alter_spUpdate_ACCSensorResponse
                    ' Final script of this version. Its batch errors are logged like the rest and
                    ' do not stop the version record below.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                End Using
                ' Records 1.74 after the command is disposed; reached unless an exception escaped
                ' the inner handlers.
                stSucceeded = UpdatingDBVersion("1.74")
            Catch ex As Exception
                ' Skips the version record, so stSucceeded stays Nothing.
                ehl.HandleException(ex, True)
            End Try
            Return stSucceeded
        End Function

        ''' <summary>
        ''' Brings the schema to 1.75 with a single nvarchar(500) column on Systems and one
        ''' insert/update script pair, then records the version.
        ''' </summary>
        Public Function Update175() As String
            Dim stSucceeded As String
            Try
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using sqcCommand As New SqlCommand
                    sqcCommand.Connection = m_DBConn
                    sqcCommand.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout

                    'Modify Table fields
                    isColumnExist("Systems", "RootMapURI", "nvarchar(500)")

                    'Update spInsert_System stored procedure
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' The connection check just above covers a close during the column call. The
                    ' Systems insert script runs before the update script.
                    Dim stCommand As String = My.Resources.Alter_spInsert_Systems
                    If Len(stCommand) > 0 Then
                        ' Same GO splitting as everywhere in this file: pieces of zero length are
                        ' dropped, and whitespace-only pieces are still executed.
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_System stored procedure
                    stCommand = My.Resources.Alter_spUpdate_Systems
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                End Using
                ' Records 1.75 after both scripts, even if some of their batches failed.
                stSucceeded = UpdatingDBVersion("1.75")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
            ' Returns Nothing only when the outer handler ran.
            Return stSucceeded
        End Function

        ''' <summary>
        ''' Brings the schema to 1.76. It adds an INT MapID column on Locations, then runs six
        ''' scripts in order: the Maps table script, three map procedure scripts and two site
        ''' procedure scripts, then records the version.
        ''' </summary>
        Public Function Update176() As String
            Dim stSucceeded As String
            Try
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using sqcCommand As New SqlCommand
                    sqcCommand.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    sqcCommand.Connection = m_DBConn

                    'Modify Table fields
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' m_DBConn is checked for Closed three times before this call. Each check
                    ' opens only a closed connection, so the repeats do nothing when it is already
                    ' open.
                    isColumnExist("Locations", "MapID", "INT")

                    'Create Maps table
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' The table script runs before the three map procedure scripts, so within this
                    ' method it is always sent first. Update177 works on the same Maps table and
                    ' map procedures, so it expects this method to have run.
                    Dim stCommand As String = My.Resources.CreateTable_Maps
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Create spInsert_Map stored procedure
                    stCommand = My.Resources.Create_spInsert_Map
                    ' Sent after the Maps table script; a failure there is only logged, so this
                    ' script still runs.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_Map stored procedure
                    stCommand = My.Resources.spUpdate_Map
                    ' Read from the spUpdate_Map resource and handled exactly like the other
                    ' scripts.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spDelete_Map stored procedure
                    stCommand = My.Resources.spDelete_Map
                    ' Third map procedure script, run after the insert and update ones.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spInsert_Site stored procedure
                    stCommand = My.Resources.Alter_spInsert_Site2
                    ' The site pair comes after all map scripts.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_Site stored procedure
                    stCommand = My.Resources.Alter_spUpdate_Site2
                    ' Last script of this version; errors in its batches are logged and do not
                    ' stop the version record.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                End Using
                ' Reached unless an exception escaped the inner handlers; the empty Finally below
                ' does nothing, so m_DBConn stays open.
                stSucceeded = UpdatingDBVersion("1.76")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            Finally

            End Try
            Return stSucceeded
        End Function

        ''' <summary>
        ''' Brings the schema to 1.77. It adds a BIT column IsRootMap on Maps and replaces the map
        ''' insert and update procedures, then records the version.
        ''' </summary>
        Public Function Update177() As String
            Dim stSucceeded As String
            Try
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using sqcCommand As New SqlCommand
                    sqcCommand.Connection = m_DBConn
                    sqcCommand.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout

                    ' One of two back-to-back Closed checks before the column call; both only open
                    ' a closed connection.
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' Modify Table fields
                    isColumnExist("Maps", "IsRootMap", "BIT")

                    ' Update spInsert_Map stored procedure
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' The map insert script runs after the column call, and the map update script
                    ' follows it.
                    Dim stCommand As String = My.Resources.Alter_spInsert_Map
                    If Len(stCommand) > 0 Then
                        ' Splits at each GO; with a resource holding two GO separators between
                        ' three statements, rt holds three batches, run in order.
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    ' Update spUpdate_Map stored procedure
                    stCommand = My.Resources.Alter_spUpdate_Map
                    ' Sent even when the insert script's batches failed.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                End Using
                ' Records 1.77 after the command is disposed.
                stSucceeded = UpdatingDBVersion("1.77")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            Finally

            End Try
            ' Nothing here means the outer handler ran and the version was not recorded by this
            ' method.
            Return stSucceeded
        End Function

        ''' <summary>
        ''' Brings the schema to 1.78. It adds an INT MapID column on Controllers, then replaces the
        ''' controller insert and update procedures with the Proc9 scripts, after the Proc8 scripts
        ''' Update173 sent, and records the version.
        ''' </summary>
        Public Function Update178() As String
            Dim stSucceeded As String

            Try
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using sqcCommand As New SqlCommand
                    sqcCommand.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    sqcCommand.Connection = m_DBConn

                    ' Modify Table fields
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' Checked for Closed just before this call, and again before the first script.
                    isColumnExist("Controllers", "MapID", "INT")

                    'Update spInsert_Controller stored procedure
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' Controller insert script first, then the update script, each split at GO and
                    ' sent batch by batch.
                    Dim stCommand As String = My.Resources.ModifyInsertControllerProc9
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                    'Update spUpdate_Controller stored procedure
                    stCommand = My.Resources.ModifyUpdateControllerProc9
                    ' Runs regardless of the insert script's outcome.
                    If Len(stCommand) > 0 Then
                        Dim rt() As String = stCommand.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each strExecute As String In rt
                            sqcCommand.CommandText = strExecute
                            Try
                                sqcCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next
                    End If

                End Using
                ' Records 1.78 once both scripts have been sent, even if batches inside them
                ' failed.
                stSucceeded = UpdatingDBVersion("1.78")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            Finally

            End Try
            ' Returns UpdatingDBVersion's string, or Nothing if an exception escaped to the outer
            ' handler.
            Return stSucceeded
        End Function


    End Class

End Module
