' Measures how much data space groups of tables use in the active SQL Server database and raises
' an event saying whether archival is due. CheckStatus has the shape of a timer callback and calls
' DoArchivalCheck, which skips the check while loading is in progress and then enters DoStats
' under a lock. DoStats first runs the dba_spaceused resource script, then calls GetDataTable to
' execute dba_Spaceused for the active database. It sums each group's DataMB into the tot fields
' and raises PerformArchival if any group exceeds 10, otherwise ClearAlert. The tot fields are
' shared state that is reset on every run and written only inside the lock.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DraraRen
Public Class DatabaseArchivalMGR
    Dim m_exHandler As New L337Toolkit.UnexpectedExceptionHandler("DatabaseArchivalMGR")
    ''' <summary>
    ''' Lock object that keeps two checks from running DoStats at the same time and overwriting each
    ''' other's totals.
    ''' </summary>
    Private _obj As New Object
    ''' <summary>
    ''' 86400 divided by 120 gives 720.
    ''' </summary>
    Const MIN_INTERVAL As Integer = 720 '86400 / 120

    ''' <summary>
    ''' Raised from DoStats while the lock is held, so handlers run on the checking thread before
    ''' the lock is released.
    ''' </summary>
    Public Event PerformArchival(ByVal sender As Object)
    Public Event ClearAlert(ByVal sender As Object)

    ''' <summary>
    ''' Totals in megabytes taken from the DataMB column; several of them add up more than one
    ''' table.
    ''' </summary>
    Private totFlowHistories As Single
    Private totAlarms As Single
    Private totFlowDetail As Single
    Private totCommReports As Single
    Private totHistEves As Single
    Private totStationLog As Single
    Private totETHistory As Single

    Private Delegate Sub DoStatsDelegate()

    Public Sub CheckStatus(ByVal state As Object)
        Try
            DoArchivalCheck()
        Catch ex As Exception
            ' The exception is handled here and not rethrown, so a failed check does not reach the
            ' caller.
            m_exHandler.HandleException(ex, True)
        End Try
    End Sub


    Public Sub New()
        Try
        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try
    End Sub


    Public Sub DoArchivalCheck()
        Try
            ' While loading, nothing is measured and no event is raised; the next call tries
            ' again.
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = True Then Return

            SyncLock _obj
                DoStats()
            End SyncLock
        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Function GetDataTable(ByVal sql As String) As DataTable
        ' This local handler hides the class field, so errors here are reported under the name
        ' GetDataTable.
        Dim m_exHandler As New L337Toolkit.UnexpectedExceptionHandler("GetDataTable")
        Dim returnTable As New DataTable

        Dim retryCount As Integer
        Try
1:
            ' The retry label jumps back to this line, so each attempt builds a new adapter.
            Using adp As New SqlDataAdapter(sql, mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                Try
                    adp.Fill(returnTable)
                    Exit Try
                Catch ex As Exception
                    ' Only transport errors are retried, and the pools are cleared first so the
                    ' next attempt gets a new connection. retryCount goes 0→1 and 1→2 with a retry
                    ' each time; the third failure makes it 3 and is rethrown, so there are at
                    ' most three attempts.
                    If ex.Message Like "A transport-level error has occurred when sending the request to the server*" = True Then
                        SqlConnection.ClearAllPools()
                        retryCount += 1
                        If retryCount < 3 Then GoTo 1
                    End If
                    Throw
                End Try
            End Using
            Return returnTable
        Catch ex As Exception
            ' After the exception is handled, the function returns Nothing, and DoStats checks for
            ' that.
            m_exHandler.HandleException(ex, True)
        Finally
        End Try

    End Function

    Private Sub DoStats()
        Try
            Dim sql As String = My.Resources.dba_spaceused
            ' Resetting every total means a table missing from the result counts as zero.
            totFlowHistories = 0
            totAlarms = 0
            totFlowDetail = 0
            totCommReports = 0
            totHistEves = 0
            totStationLog = 0
            totETHistory = 0

            Dim proceedWithArchive As Boolean

            ' Without a connection string, neither event is raised.
            If Len(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString) = 0 Then Exit Sub

            Using cn As New SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                If cn.State <> ConnectionState.Open Then cn.Open()

                Dim sql2 As String
                Using tran1 As SqlCommand = New SqlCommand(sql2, cn)
                    If Len(sql) > 0 Then
                        Dim delimiters As String() = New String(0) {}
                        delimiters(0) = "GO"

                        ' The script is cut at each occurrence of GO, empty pieces are dropped,
                        ' and each piece runs as its own command.
                        Dim parts() As String = sql.Split(delimiters, StringSplitOptions.RemoveEmptyEntries)

                        For Each statement As String In parts
                            tran1.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                            tran1.CommandText = statement
                            Try
                                ' A failure in one statement is ignored, so the remaining
                                ' statements and the size query still run.
                                tran1.ExecuteNonQuery()

                            Catch ex As Exception

                            End Try
                        Next
                    End If

                End Using

                ' With no active database name set, the size query is skipped and no event is
                ' raised.
                If Len(mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase) > 0 Then
                    ' Single quotes in the name are doubled so it stays one string literal, for
                    ' example a'b becomes a''b.
                    Dim table As DataTable = GetDataTable("exec dba_Spaceused '" & Replace(mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase, "'", "''") & "'")
                    If table Is Nothing Then Exit Sub
                    If table.Rows.Count > 0 Then
                        ' For each table, only the first matching row's DataMB is used; flow
                        ' histories add up four tables.
                        Dim rows() As DataRow = table.Select("TabName='ACCControllerLevelFlowHistories'")
                        If rows.Length > 0 Then
                            totFlowHistories = rows(0)("DataMB")
                        End If
                        rows = table.Select("TabName='ACCProgramLevelFlowHistories'")
                        If rows.Length > 0 Then
                            totFlowHistories += rows(0)("DataMB")
                        End If
                        rows = table.Select("TabName='ACCSSGLevelFlowHistories'")
                        If rows.Length > 0 Then
                            totFlowHistories += rows(0)("DataMB")
                        End If
                        rows = table.Select("TabName='ACCStationLevelFlowHistories'")
                        If rows.Length > 0 Then
                            totFlowHistories += rows(0)("DataMB")
                        End If
                        rows = table.Select("TabName='Alarms'")
                        If rows.Length > 0 Then
                            totAlarms = rows(0)("DataMB")
                        End If
                        rows = table.Select("TabName='ACCFlowDetailPoints'")
                        If rows.Length > 0 Then
                            totFlowDetail = rows(0)("DataMB")
                        End If
                        ' Comm reports add up four tables: CommReports, CommListenerItems,
                        ' CommFailureItems and CommSimpleSummaries.
                        rows = table.Select("TabName='CommReports'")
                        If rows.Length > 0 Then
                            totCommReports = rows(0)("DataMB")
                        End If
                        rows = table.Select("TabName='CommListenerItems'")
                        If rows.Length > 0 Then
                            totCommReports += rows(0)("DataMB")
                        End If
                        rows = table.Select("TabName='CommFailureItems'")
                        If rows.Length > 0 Then
                            totCommReports += rows(0)("DataMB")
                        End If
                        rows = table.Select("TabName='CommSimpleSummaries'")
                        If rows.Length > 0 Then
                            totCommReports += rows(0)("DataMB")
                        End If

                        rows = table.Select("TabName='HistoricalEvents'")
                        If rows.Length > 0 Then
                            totHistEves = rows(0)("DataMB")
                        End If

                        rows = table.Select("TabName='StationLogItems'")
                        If rows.Length > 0 Then
                            totStationLog = rows(0)("DataMB")
                        End If
                        ' ET history adds up ETDetailDataPoints and ETRetrievalEvent.
                        rows = table.Select("TabName='ETDetailDataPoints'")
                        If rows.Length > 0 Then
                            totETHistory = rows(0)("DataMB")
                        End If

                        rows = table.Select("TabName='ETRetrievalEvent'")
                        If rows.Length > 0 Then
                            totETHistory += rows(0)("DataMB")
                        End If

                        ' A single group over 10 is enough to archive; for example, totAlarms at
                        ' 12.5 triggers archival even when every other group is 0.
                        If totFlowHistories > 10 Then
                            proceedWithArchive = True
                        End If
                        If totAlarms > 10 Then
                            proceedWithArchive = True
                        End If
                        If totCommReports > 10 Then
                            proceedWithArchive = True
                        End If
                        If totFlowDetail > 10 Then
                            proceedWithArchive = True
                        End If
                        If totHistEves > 10 Then proceedWithArchive = True
                        If totStationLog > 10 Then proceedWithArchive = True
                        If totETHistory > 10 Then proceedWithArchive = True

                    End If

                    ' If the result has no rows, proceedWithArchive stays False and ClearAlert is
                    ' raised.
                    If proceedWithArchive = True Then
                        RaiseEvent PerformArchival(Me)
                    Else
                        RaiseEvent ClearAlert(Me)
                    End If
                End If
            End Using

        Catch ex As Exception
            ' An exception before the branch above means neither event is raised for this run.
            m_exHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
