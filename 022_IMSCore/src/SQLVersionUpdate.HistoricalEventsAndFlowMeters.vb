' Brings the database schema forward one version per function, recording versions 1.52 through
' 1.63 in this part of DBVersionUpdate. Each function opens the shared m_DBConn if it is closed
' and binds one SqlCommand to it. It then calls isColumnExist for any new columns and runs one or
' two SQL scripts from My.Resources, cut into batches at each "GO". An error in a single batch is
' swallowed, so the step still calls UpdatingDBVersion with its version string. Any other
' exception goes to ehl.HandleException and the step returns an empty string. None of the
' functions closes m_DBConn, so it stays open for the next one.
Imports DraraRen.BaseController

Imports DraraRen.LoginHelper
Imports System.Windows.Forms
Imports DraraRen.GlobalUtility
Imports L337Toolkit.Logging
Imports System.IO

Partial Public Module SQLVersionUpdate

    Partial Public Class DBVersionUpdate

        ''' <summary>
        ''' Returns what UpdatingDBVersion gives for "1.52", or an empty string when anything before
        ''' or inside that call throws. Batch failures inside the two script loops never reach the
        ''' outer Catch, so the version is recorded even when every batch of both scripts failed.
        ''' </summary>
        Private Function UpdatingDatabaseVersion152() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ' The caller gets this empty value if the outer Catch runs, because nothing else
            ' assigns ResultString before UpdatingDBVersion returns.
            ResultString = ""

            Try

                ' A Nothing m_DBConn throws here inside the Try, so the step ends in the
                ' handler with an empty result.
                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                ' Disposing the command at End Using leaves m_DBConn open for the next step.
                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    ' The timeout is in seconds and covers each ExecuteNonQuery below, because
                    ' this one command object runs every batch of both scripts.
                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    ' The table, column and SQL type go in as text, and any return value is not
                    ' read. Only an exception from this call changes the flow: it jumps to the
                    ' outer Catch and skips both scripts and the version record.
                    isColumnExist("EtRetrievalEvent", "IsValid", "BIT")
                    ' Only the Closed state triggers a reopen. A connection in any other state,
                    ' such as Broken, goes straight on to ExecuteNonQuery, and its batches then
                    ' fail into the inner Catch.
                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    sqlString = My.Resources.ModifyInsertETRetrievalEvent
                    ' Len of Nothing is 0 in Visual Basic, so a missing or empty resource skips
                    ' the whole block instead of throwing on Split.
                    If Len(sqlString) > 0 Then
                        ' GO is a client-side separator that the server does not accept, so the
                        ' script is cut into batches first. Split cuts at each exact,
                        ' case-sensitive occurrence of the text "GO" anywhere in the script. For
                        ' "CREATE ... GO GRANT ..." it yields two batches, and RemoveEmptyEntries
                        ' drops the zero-length piece that a final GO at the very end leaves.
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            ' Only CommandText changes from batch to batch, so Connection,
                            ' CommandTimeout and CommandType carry over unchanged.
                            sqlComm.CommandText = line

                            Try
                                ' Each batch has its own Try, so one failed batch does not stop
                                ' the ones after it. The catch variable named SqlException is
                                ' declared As Exception, so every error type is swallowed here,
                                ' not only SQL errors.
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                    ' The state check is repeated before each script, so a connection found Closed
                    ' at this point is opened again before the second script runs.
                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' This script runs only after every batch of ModifyInsertETRetrievalEvent has
                    ' been tried, whatever their results.
                    sqlString = My.Resources.ModifyspUpdate_ETRetrievalEvent
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Reached only when no exception escaped the block above, so the stored version
                ' moves to 1.52 whatever the individual batches did.
                ResultString = UpdatingDBVersion("1.52")

            Catch exc As Exception

                ' The True argument goes to ehl.HandleException. Afterwards the function still
                ' returns normally, with ResultString left empty.
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function
        ''' <summary>
        ''' Same flow as the 1.52 step: one column check on Controllers, then
        ''' ModifyInsertControllerProc6 and ModifyUpdateControllerProc6 run in that order. The
        ''' result is the value of UpdatingDBVersion("1.53"), or an empty string after an escaped
        ''' exception.
        ''' </summary>
        Private Function UpdatingDatabaseVersion153() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    ' Called before either script runs. If it throws, neither script runs and 1.53
                    ' is not recorded.
                    isColumnExist("Controllers", "DepletionPercentage", "INT")
                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    sqlString = My.Resources.ModifyInsertControllerProc6
                    If Len(sqlString) > 0 Then
                        ' "A GO B GO C GO D" yields four batches. RemoveEmptyEntries drops only
                        ' zero-length pieces, so whitespace or a line break after the last GO
                        ' becomes a batch of its own, and any error it raises is caught below.
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                ' A failure here is swallowed per batch, so a script that only
                                ' partly applies still lets the step reach its version record.
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    sqlString = My.Resources.ModifyUpdateControllerProc6
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Runs only after the loops of both scripts finish without an exception escaping
                ' the Using block.
                ResultString = UpdatingDBVersion("1.53")

            Catch exc As Exception
                ' Any exception from the open, the column check or UpdatingDBVersion lands here,
                ' and the step returns an empty string.
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function
        ''' <summary>
        ''' Two column checks on FlowMeters run before Alter_spInsert_FlowMeter1 and then
        ''' Alter_spUpdate_FlowMeter1. The version string recorded on success is "1.54".
        ''' </summary>
        Private Function UpdatingDatabaseVersion154() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    ' The type text decimal(8,2) means eight digits in total with two after the
                    ' point, so the largest value it holds is 999999.99. The same type is passed
                    ' for KFactor below.
                    isColumnExist("FlowMeters", "Offset", "decimal(8,2)")
                    ' A failure adding Offset ends the step before KFactor, and the version is
                    ' not recorded.
                    isColumnExist("FlowMeters", "KFactor", "decimal(8,2)")
                    ' After two column checks, the connection is checked again before the first
                    ' script.
                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    sqlString = My.Resources.Alter_spInsert_FlowMeter1
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                ' Each batch runs on its own, so a batch that the server rejects
                                ' does not stop the rest of Alter_spInsert_FlowMeter1.
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' This is the second script of the step and runs after the insert script's
                    ' loop ends.
                    sqlString = My.Resources.Alter_spUpdate_FlowMeter1
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Records 1.54 only when both column checks and the two script loops complete
                ' without an escaped exception.
                ResultString = UpdatingDBVersion("1.54")

            Catch exc As Exception
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function
        ''' <summary>
        ''' One column check on SSGs, then Alter_spInsert_SSG and Alter_spUpdate_SSG run in that
        ''' order. The result is the value of UpdatingDBVersion("1.55"), or an empty string after an
        ''' escaped exception.
        ''' </summary>
        Private Function UpdatingDatabaseVersion155() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    ' The type text here is lowercase "int", while other steps pass "INT". The
                    ' call receives it exactly as written.
                    isColumnExist("SSGs", "CycleSoakMode", "int")
                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    sqlString = My.Resources.Alter_spInsert_SSG
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' Runs after every batch of Alter_spInsert_SSG has been tried, on the same
                    ' command and connection.
                    sqlString = My.Resources.Alter_spUpdate_SSG
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Stores 1.55 even when batches of either SSG script failed, because those errors
                ' never leave the inner Catch blocks.
                ResultString = UpdatingDBVersion("1.55")

            Catch exc As Exception
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function
        ''' <summary>
        ''' This step has no column check. It runs Create_spInsert_HistoricalEvents and then
        ''' Create_spDelete_HistoricalEvent, and records 1.56.
        ''' </summary>
        Private Function UpdatingDatabaseVersion156() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' Any batch the server rejects, for example one that creates something already
                    ' present, is swallowed. That lets a repeated run of this step still record
                    ' 1.56.
                    sqlString = My.Resources.Create_spInsert_HistoricalEvents
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' Runs after the insert-procedure script, whatever that script's batches did.
                    sqlString = My.Resources.Create_spDelete_HistoricalEvent
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If
                End Using

                ' Reached even when both scripts failed batch by batch, because only exceptions
                ' outside the inner Try blocks skip this call.
                ResultString = UpdatingDBVersion("1.56")
            Catch exc As Exception
                ehl.HandleException(exc, True)
            End Try

            Return ResultString
        End Function

        ''' <summary>
        ''' Runs the same Create_spInsert_HistoricalEvents resource that the 1.56 step used. It
        ''' first drops the procedure by name, so a script that creates it does not meet the copy
        ''' already there. The result is UpdatingDBVersion("1.57"), or an empty string.
        ''' </summary>
        Private Function UpdatingDatabaseVersion157() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout


                    ' Drop spInsert_HistoricalEvents

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' The statement has no existence guard. When the procedure is absent the
                    ' server raises an error, and the Catch below swallows it so the recreate
                    ' still runs.
                    sqlString = "DROP PROCEDURE [dbo].[spInsert_HistoricalEvents]"
                    sqlComm.CommandText = sqlString
                    ' The command is reused, so this setting stays Text for the script batches
                    ' below. Text is also the SqlCommand default.
                    sqlComm.CommandType = CommandType.Text
                    Try
                        sqlComm.ExecuteNonQuery()
                    Catch SqlException As Exception
                        'Do not report exception because this operation may not be needed depending on upgrade path
                    End Try


                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' Read again here because this step does not reuse anything from the 1.56 step
                    ' except m_DBConn.
                    sqlString = My.Resources.Create_spInsert_HistoricalEvents
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Records 1.57 even if the drop and every batch of the script failed.
                ResultString = UpdatingDBVersion("1.57")

            Catch exc As Exception
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function
        ''' <summary>
        ''' One column check on Alarms, followed by a single script, Alter_spInsert_Alarm. Records
        ''' 1.58 when nothing escapes.
        ''' </summary>
        Private Function UpdatingDatabaseVersion158() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    ' If this call throws, Alter_spInsert_Alarm does not run and the step returns
                    ' an empty string.
                    isColumnExist("Alarms", "SSGNumber", "INT")
                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    sqlString = My.Resources.Alter_spInsert_Alarm
                    If Len(sqlString) > 0 Then
                        ' Splitting matches "GO" exactly and case-sensitively. For example, "X GO
                        ' Y" becomes the batches "X " and " Y".
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' This step has only one script, so the version is recorded as soon as that loop
                ' ends.
                ResultString = UpdatingDBVersion("1.58")

            Catch exc As Exception
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function
        ''' <summary>
        ''' One column check on StationLogItems, then the single script
        ''' Alter_spInsert_StationLogItems. Records 1.59 when nothing escapes.
        ''' </summary>
        Private Function UpdatingDatabaseVersion159() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    ' Runs before the script; an exception from it skips both the script and the
                    ' version record.
                    isColumnExist("StationLogItems", "SSGIndex", "INT")
                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    sqlString = My.Resources.Alter_spInsert_StationLogItems
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                ' One batch failing does not stop later batches, and the error is
                                ' not reported.
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Stores 1.59 whatever the individual batch results were.
                ResultString = UpdatingDBVersion("1.59")

            Catch exc As Exception
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function
        ''' <summary>
        ''' One column check on HistoricalEvents, then Alter_spInsert_HistoricalEvents. Records 1.60
        ''' when no exception escapes.
        ''' </summary>
        Private Function UpdatingDatabaseVersion160() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    ' The table named here is the one whose insert procedure the 1.56 and 1.57
                    ' steps worked on. This call runs before the script that follows.
                    isColumnExist("HistoricalEvents", "WaterDeficitReconciled", "INT")
                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    sqlString = My.Resources.Alter_spInsert_HistoricalEvents
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Reached only if the column check did not throw.
                ResultString = UpdatingDBVersion("1.60")

            Catch exc As Exception
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function

        ''' <summary>
        ''' This step has no column check. It runs the single script spUpdate_HistoricalEvents and
        ''' records 1.61.
        ''' </summary>
        Private Function UpdatingDatabaseVersion161() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' An empty or missing resource leaves this step with no SQL to run, yet it
                    ' still records 1.61.
                    sqlString = My.Resources.spUpdate_HistoricalEvents
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Runs once the script loop is over, even when every batch failed.
                ResultString = UpdatingDBVersion("1.61")

            Catch exc As Exception
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function

        ''' <summary>
        ''' This step has no column check. It runs Alter_spUpdate_FlowMeter2 before
        ''' Alter_spInsert_FlowMeter2, which is the reverse of the insert-then-update order in the
        ''' 1.54 step. Records 1.62.
        ''' </summary>
        Private Function UpdatingDatabaseVersion162() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' The update-procedure script comes first in this step.
                    sqlString = My.Resources.Alter_spUpdate_FlowMeter2
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' The insert-procedure script runs second, on the same command and connection,
                    ' after the update script's loop ends.
                    sqlString = My.Resources.Alter_spInsert_FlowMeter2
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Records 1.62 after both loops end, whatever their batch results.
                ResultString = UpdatingDBVersion("1.62")

            Catch exc As Exception
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function

        ''' <summary>
        ''' Runs the single script CreateTable_ETManualIrrigationDeficitRules and records 1.63.
        ''' There is no column check.
        ''' </summary>
        Private Function UpdatingDatabaseVersion163() As String

            Dim sqlString, ResultString As String
            Dim SqlStringArray() As String
            ResultString = ""

            Try

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If

                Using sqlComm As New SqlClient.SqlCommand

                    sqlComm.Connection = m_DBConn

                    sqlComm.CommandTimeout = IMMSCommandTimeout

                    If sqlComm.Connection.State = ConnectionState.Closed Then
                        sqlComm.Connection.Open()
                    End If
                    ' If this resource is missing or empty, Len returns 0 and nothing runs, but
                    ' 1.63 is still recorded.
                    sqlString = My.Resources.CreateTable_ETManualIrrigationDeficitRules
                    If Len(sqlString) > 0 Then
                        SqlStringArray = sqlString.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)

                        For Each line As String In SqlStringArray
                            sqlComm.CommandText = line

                            Try
                                ' A batch rejected by the server, such as one creating a table
                                ' that already exists, is swallowed. That lets the step still
                                ' record its version.
                                sqlComm.ExecuteNonQuery()
                            Catch SqlException As Exception
                                'Do not report exception because this operation may not be needed depending on upgrade path
                            End Try
                        Next
                    End If

                End Using

                ' Returns the value UpdatingDBVersion gives for "1.63". The outer Catch leaves an
                ' empty string instead.
                ResultString = UpdatingDBVersion("1.63")

            Catch exc As Exception
                ehl.HandleException(exc, True)

            End Try

            Return ResultString

        End Function
    End Class

End Module
