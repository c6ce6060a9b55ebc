Imports System.Data.SqlClient
Imports L337Toolkit
Imports DraraRen.AgUtil
Imports DraraRen.SharedModule
Imports DraraRen.GlobalUtility


Partial Public Module SQLVersionUpdate
 
    Partial Public Class DBVersionUpdate


#Region "Global Private Class Fields"


#End Region

#Region "Active Tables"

        ''' <summary>
        ''' Transfer the ET from the controllers to the table
        ''' </summary>
        ''' <returns>String (db version)</returns>
        ''' <remarks>Retrieving the ET from the Controllers
        ''' ET needs to be viewable by the user in IMMS.</remarks>
        Private Function UpdateTo39() As String
            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand

            Dim sSplit() As String
            Dim spString, sNewDBVersion, sSP As String

            Try
                OpenSQLConnection()
                ' Must set the timeout
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout

                ' Working with stored procedures
                sqlCmd.Connection = m_DBConn

                'New Stored Procedure spInsert_ETDataPoint  
                spString = My.Resources.spInsert_ETDataPoint

                ' Len returns 0 for Nothing as well as for an empty string. A missing or empty
                ' resource therefore skips the script, and only the version is recorded.
                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    ' The split matches the exact uppercase text GO anywhere in the script, not
                    ' only on a line of its own, so a resource script must not contain GO inside a
                    ' word or name. For "A GO B GO" the pieces are "A ", " B " and an empty tail.
                    ' RemoveEmptyEntries drops the tail, leaving two batches.
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            ' Every batch error is swallowed here, so the next batch still runs.
                            ' The version below is recorded even when one or more batches failed.
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                ' The version is written only after every batch has run. If anything above throws
                ' first, this line is skipped and the function returns Nothing.
                sNewDBVersion = UpdatingDBVersion("1.39")

            Catch ex As Exception

                ' On this path the version write is skipped, so sNewDBVersion stays Nothing.
                ehl.HandleException(ex, True)

            End Try

            ' This is Nothing when the step threw before UpdatingDBVersion; otherwise it is that
            ' call's result.
            Return sNewDBVersion

        End Function


        ''' <summary>
        ''' This installs spUpdate_ETDataPoint and records 1.40, with the same batch handling as
        ''' UpdateTo39.
        ''' </summary>
        Private Function UpdateTo40() As String
            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand

            Dim sSplit() As String
            Dim spString, sNewDBVersion, sSP As String

            Try
                OpenSQLConnection()
                ' Working with stored procedures
                sqlCmd.Connection = m_DBConn
                ' Must set the timeout
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout

                'New Stored Procedure spUpdate_ETDataPoint  
                spString = My.Resources.spUpdate_ETDataPoint

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                sNewDBVersion = UpdatingDBVersion("1.40")

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function


        ''' <summary>
        ''' This installs spDelete_ETDataPoint and records 1.41, with the same batch handling as
        ''' UpdateTo39.
        ''' </summary>
        Private Function UpdateTo41() As String
            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand

            Dim sSplit() As String
            Dim spString, sNewDBVersion, sSP As String

            Try
                OpenSQLConnection()
                ' Must set the timeout
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                ' Working with stored procedures
                sqlCmd.Connection = m_DBConn


                'New Stored Procedure spDelete_ETDataPoint  
                spString = My.Resources.spDelete_ETDataPoint

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                sNewDBVersion = UpdatingDBVersion("1.41")

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function


        ''' <summary>
        ''' This adds eight ET and rain columns to Controllers and reinstalls the update and insert
        ''' controller procedures. It then records 1.42 and closes the connection.
        ''' </summary>
        Private Function UpdateTo42() As String
            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand

            Dim sSplit() As String
            Dim spString, sNewDBVersion, sSP As String

            Try
                OpenSQLConnection()
                ' Must set the timeout
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                ' Working with stored procedures
                sqlCmd.Connection = m_DBConn

                ' The columns are added before either procedure script runs, and the version is
                ' written only after both scripts.
                isColumnExist("Controllers", "LastETRetrieveTime", "varchar(255)")
                isColumnExist("Controllers", "ETMode", "INT")
                isColumnExist("Controllers", "ETCoast", "decimal(8,2)")
                isColumnExist("Controllers", "ETManual", "decimal(8,2)")
                isColumnExist("Controllers", "LastETAccumulation", "decimal(8,2)")
                isColumnExist("Controllers", "LastRainAccumulation", "decimal(8,2)")
                isColumnExist("Controllers", "ETAccumulationSinceLastETSync", "decimal(8,2)")
                isColumnExist("Controllers", "RainAccumulationSinceLastETSync", "decimal(8,2)")

                'New Stored Procedure ModifyUpdateControllerProc3
                spString = My.Resources.ModifyUpdateControllerProc3
                ' An open failure is ignored here. The batches below would then fail on a closed
                ' connection, and those errors are swallowed as well.
                If sqlCmd.Connection.State <> ConnectionState.Open Then
                    Try
                        sqlCmd.Connection.Open()
                    Catch ex As Exception
                        ' shouldnt be necessary.
                    End Try
                End If

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                'New Stored Procedure ModifyInsertControllerProc3
                spString = My.Resources.ModifyInsertControllerProc3

                ' Unlike the check above, an open failure here goes to the handler, and execution
                ' still continues to the batches.
                If sqlCmd.Connection.State <> ConnectionState.Open Then
                    Try
                        sqlCmd.Connection.Open()
                    Catch ex As Exception
                        ehl.HandleException(ex, True)

                    End Try
                End If

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                sNewDBVersion = UpdatingDBVersion("1.42")

                Try
                    ' The connection is closed only after the version is recorded. A close failure
                    ' is reported but does not change the returned version.
                    m_DBConn.Close()
                Catch ex As Exception
                    ehl.HandleException(ex, True)
                End Try

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function


        ''' <summary>
        ''' ETRetrievalEvent is created only when absent, so running this step again leaves an
        ''' existing table untouched. Version 1.43 is recorded either way.
        ''' </summary>
        Private Function UpdateTo43() As String
            'Create ETRetrievalEvent table
            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand

            Dim sSplit() As String
            Dim spString, sNewDBVersion, sSP As String

            Try
                OpenSQLConnection()
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                ' Working with stored procedures
                sqlCmd.Connection = m_DBConn

                If Not TableExists("ETRetrievalEvent") Then

                    spString = My.Resources.CreateETRetrievalEvent

                    If Len(spString) > 0 Then
                        ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                        ' It signifies a new batch, so I have to run it in a loop.
                        sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each sSP In sSplit
                            'Assign our string to the Command
                            sqlCmd.CommandText = sSP

                            ' Run it
                            Try
                                sqlCmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                            End Try
                        Next
                    End If

                End If

                sNewDBVersion = UpdatingDBVersion("1.43")

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function

        ''' <summary>
        ''' This installs spDelete_ETRetrievalEvent and records 1.44. It opens m_DBConn directly
        ''' instead of calling OpenSQLConnection.
        ''' </summary>
        Private Function UpdateTo44() As String
            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand
            Dim spString, sNewDBVersion, sSP As String
            Dim sSplit() As String

            Try

                ' Open errors are ignored here. Every command below then fails inside its own Try,
                ' and the version write is still reached.
                If m_DBConn.State <> ConnectionState.Open Then
                    Try
                        m_DBConn.Open()
                    Catch ex As Exception

                    End Try
                End If
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                ' Working with stored procedures
                sqlCmd.Connection = m_DBConn

                spString = My.Resources.spDelete_ETRetrievalEvent

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If


                sNewDBVersion = UpdatingDBVersion("1.44")

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function

        ''' <summary>
        ''' This adds weather columns to ETRetrievalEvent, then installs its insert and update
        ''' procedures and records 1.45. The table comes from UpdateTo43, so that step must have run
        ''' first.
        ''' </summary>
        Private Function UpdateTo45() As String

            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand
            Dim spString, sNewDBVersion, sSP As String
            Dim sSplit() As String

            Try
                ' The timeout can be set before the connection opens because it applies only when
                ' the command executes.
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                If m_DBConn.State <> ConnectionState.Open Then
                    Try
                        m_DBConn.Open()
                    Catch ex As Exception

                    End Try
                End If
                ' Working with stored procedures
                sqlCmd.Connection = m_DBConn

                ' The columns are added before the procedure scripts run, matching the order used
                ' in UpdateTo42.
                isColumnExist("ETRetrievalEvent", "Temp", "decimal(8,2)")
                isColumnExist("ETRetrievalEvent", "Humidity", "decimal(8,2)")
                isColumnExist("ETRetrievalEvent", "Solar", "decimal(8,2)")
                isColumnExist("ETRetrievalEvent", "WindHour", "int")
                isColumnExist("ETRetrievalEvent", "WindMinute", "int")
                isColumnExist("ETRetrievalEvent", "Revision", "varchar(20)")


                spString = My.Resources.spInsert_ETRetrievalEvent

                ' As with the other checks in this step, an open failure is ignored, and the
                ' batches that follow fail inside their own Try blocks.
                If sqlCmd.Connection.State <> ConnectionState.Open Then
                    Try
                        sqlCmd.Connection.Open()
                    Catch ex As Exception

                    End Try
                End If


                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                If sqlCmd.Connection.State <> ConnectionState.Open Then
                    Try
                        sqlCmd.Connection.Open()
                    Catch ex As Exception

                    End Try
                End If

                spString = My.Resources.spUpdate_ETRetrievalEvent

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                sNewDBVersion = UpdatingDBVersion("1.45")

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function

        ''' <summary>
        ''' This adds SlopePct and CycleSoadMode to Stations as nullable int columns and records
        ''' 1.46.
        ''' </summary>
        Private Function UpdateTo46() As String

            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand
            Dim spString, sNewDBVersion As String


            Try
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                ' Only a Closed connection is opened. If Open throws, the outer handler runs and
                ' no version is recorded.
                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If
                ' Working with stored procedures

                sqlCmd.Connection = m_DBConn

                ' Only SlopePct is checked, and both columns go in one ALTER, so they are added
                ' together or not at all. If SlopePct already exists, CycleSoadMode is not added
                ' here even when it is absent.
                If Not ColumnExists("Stations", "SlopePct") Then
                    spString = "Alter Table Stations " + _
                    "ADD [SlopePct] [int] NULL, " + _
                    "[CycleSoadMode] [int] NULL"

                    sqlCmd.CommandText = spString
                    sqlCmd.CommandType = CommandType.Text
                    ' Run it
                    Try
                        ' An ALTER failure ends the step in the handler below before 1.46 is
                        ' recorded, so the step runs again at the next load.
                        sqlCmd.ExecuteNonQuery()
                    Catch ex As Exception
                        Throw
                    End Try
                End If

                sNewDBVersion = UpdatingDBVersion("1.46")


            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function


        ''' <summary>
        ''' This reinstalls the insert and update station procedures and records 1.47. The
        ''' connection handling matches UpdateTo46, so an open failure skips the version.
        ''' </summary>
        Private Function UpdateTo47() As String

            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand

            Dim sSplit() As String
            Dim spString, sNewDBVersion, sSP As String

            Try
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If
                ' Working with stored procedures

                sqlCmd.Connection = m_DBConn

                'New Stored Procedure ModifyInsertStationProc2
                spString = My.Resources.ModifyInsertStationProc2

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                spString = My.Resources.ModifyUpdateStationProc2

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                sNewDBVersion = UpdatingDBVersion("1.47")

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function

        ''' <summary>
        ''' This adds the LockWithETSource bit column to Controllers, reinstalls the insert and
        ''' update controller procedures and records 1.48.
        ''' </summary>
        Private Function UpdateTo48() As String

            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand

            Dim sSplit() As String
            Dim spString, sNewDBVersion, sSP As String

            Try
                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                ' Working with stored procedures

                sqlCmd.Connection = m_DBConn


                ' The column is added before the procedure scripts run, and the version is written
                ' only after both scripts.
                isColumnExist("Controllers", "LockWithETSource", "BIT")

                spString = My.Resources.ModifyInsertControllerProc4
                If sqlCmd.Connection.State <> ConnectionState.Open Then
                    Try
                        sqlCmd.Connection.Open()
                    Catch ex As Exception
                        ' shouldnt be necessary.
                    End Try
                End If
                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If
                If sqlCmd.Connection.State <> ConnectionState.Open Then
                    Try
                        sqlCmd.Connection.Open()
                    Catch ex As Exception
                        ' shouldnt be necessary.
                    End Try
                End If
                spString = My.Resources.ModifyUpdateControllerProc4

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                sNewDBVersion = UpdatingDBVersion("1.48")

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function

        ''' <summary>
        ''' This creates the StationLogItems table and then its insert procedure, and records 1.49.
        ''' The table script runs first.
        ''' </summary>
        Private Function UpdateTo49() As String

            ' Create our SQL Command
            Dim sqlCmd As New SqlCommand

            Dim sSplit() As String
            Dim spString, sNewDBVersion, sSP As String

            Try
                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                ' Working with stored procedures

                sqlCmd.Connection = m_DBConn


                ' Unlike UpdateTo43, no TableExists check guards this script, so it runs every
                ' time this step runs.
                spString = My.Resources.CreateStationLogItemsTable

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If


                ' An Open failure here is not caught locally. It reaches the outer handler and
                ' skips the version write.
                If sqlCmd.Connection.State = ConnectionState.Closed Then
                    sqlCmd.Connection.Open()
                End If
                'New Stored Procedure spInsert_StationLogItems  
                spString = My.Resources.spInsert_StationLogItems

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                sNewDBVersion = UpdatingDBVersion("1.49")

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function

        ''' <summary>
        ''' This adds facepack version columns to Alarms and StationLogItems, reinstalls
        ''' ModifyInsertAlarm and ModifyInsertStationLogItems, and records 1.50.
        ''' </summary>
        Private Function UpdateTo50() As String

            Dim sqlCmd As New SqlCommand
            Dim sSplit() As String
            Dim spString, sNewDBVersion, sSP As String

            Try
                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If
                sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                ' Working with stored procedures

                sqlCmd.Connection = m_DBConn


                isColumnExist("Alarms", "FacepackFirmwareVersion", "INT")
                isColumnExist("Alarms", "FacepackEngineeringVersion", "INT")
                ' StationLogItems is created in UpdateTo49, so these two calls depend on that step
                ' having run first.
                isColumnExist("StationLogItems", "FacepackFirmwareVersion", "INT")
                isColumnExist("StationLogItems", "FacepackEngineeringVersion", "INT")


                'New Stored Procedure ModifyInsertAlarm
                spString = My.Resources.ModifyInsertAlarm

                If m_DBConn.State = ConnectionState.Closed Then
                    m_DBConn.Open()
                End If
                sqlCmd.Connection = m_DBConn

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                ' An Open failure here is not caught locally, so it skips the remaining script and
                ' the version write.
                If sqlCmd.Connection.State = ConnectionState.Closed Then
                    sqlCmd.Connection.Open()
                End If
                'New Stored Procedure ModifyInsertStationLogItems
                spString = My.Resources.ModifyInsertStationLogItems

                If Len(spString) > 0 Then
                    ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                    ' It signifies a new batch, so I have to run it in a loop.
                    sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each sSP In sSplit
                        'Assign our string to the Command
                        sqlCmd.CommandText = sSP

                        ' Run it
                        Try
                            sqlCmd.ExecuteNonQuery()
                        Catch ex As Exception
                            ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                        End Try
                    Next
                End If

                sNewDBVersion = UpdatingDBVersion("1.50")

            Catch ex As Exception

                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function


        ''' <summary>
        ''' This adds FirmwareVersion and EngineeringVersion to Controllers, reinstalls the insert
        ''' and update controller procedures, records 1.51 and closes the connection.
        ''' </summary>
        Private Function UpdateTo51() As String

            Dim sNewDBVersion As String
            Dim spString As String
            Dim sSP As String
            Dim sSplit() As String

            Try

                ' The Using block disposes the command on every exit, including an exception.
                ' Disposing the command does not close m_DBConn.
                Using sqlCmd As New SqlCommand
                    sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    sqlCmd.CommandType = CommandType.Text
                    ' Working with stored procedures
                    sqlCmd.Connection = m_DBConn
                    ' An Open failure here is not caught inside the block. It leaves the Using
                    ' block, disposes the command and reaches the outer handler, so no version is
                    ' recorded.
                    If sqlCmd.Connection.State = ConnectionState.Closed Then
                        sqlCmd.Connection.Open()
                    End If
                    ' The columns are added before the procedure scripts run, and the version is
                    ' written only after both scripts.
                    isColumnExist("Controllers", "FirmwareVersion", "INT")
                    isColumnExist("Controllers", "EngineeringVersion", "INT")

                    If sqlCmd.Connection.State = ConnectionState.Closed Then
                        sqlCmd.Connection.Open()
                    End If
                    'New Stored Procedure ModifyInsertControllerProc5
                    spString = My.Resources.ModifyInsertControllerProc5

                    If Len(spString) > 0 Then
                        ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                        ' It signifies a new batch, so I have to run it in a loop.
                        sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each sSP In sSplit
                            'Assign our string to the Command
                            sqlCmd.CommandText = sSP

                            ' Run it
                            Try
                                sqlCmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                            End Try
                        Next
                    End If

                    spString = My.Resources.ModifyUpdateControllerProc5
                    If sqlCmd.Connection.State = ConnectionState.Closed Then
                        sqlCmd.Connection.Open()
                    End If
                    If Len(spString) > 0 Then
                        ' GO is an MS SQL Server Keyword, not a regular SQL thing.
                        ' It signifies a new batch, so I have to run it in a loop.
                        sSplit = spString.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        For Each sSP In sSplit
                            'Assign our string to the Command
                            sqlCmd.CommandText = sSP

                            ' Run it
                            Try
                                sqlCmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ' Statistics stuff throws stupid warnings.  No sense doing anything in here for now.
                            End Try
                        Next
                    End If

                    sNewDBVersion = UpdatingDBVersion("1.51")

                End Using

                ' The close runs only after the Using block, so the connection stays open across
                ' both scripts and the version write. If an exception is thrown, this close is
                ' skipped and the connection keeps whatever state it had.
                If m_DBConn.State = ConnectionState.Open Then
                    m_DBConn.Close()
                End If

            Catch ex As Exception

                ' On this path sNewDBVersion stays Nothing unless the exception came after the
                ' version write, for example from Close.
                ehl.HandleException(ex, True)

            End Try

            Return sNewDBVersion

        End Function

#End Region 'Active Tables

    End Class

End Module
