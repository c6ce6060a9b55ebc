' Lets the user purge old rows from groups of tables in the active SQL Server database. Age mode
' deletes rows dated on or before a cutoff set a chosen number of months back, and all mode
' empties each table with TRUNCATE TABLE. On load, RefreshLabels measures each group's size with
' the dba_Spaceused procedure, shows the megabytes and pre-checks every group above 20 MB. The
' archive button starts an elapsed-time timer and then either starts the BackgroundWorker directly
' or first shows a backup form, whose successful completion starts the worker. The worker hands
' the whole run to ResetReOptimizeDatabase, which purges each checked group in a fixed order while
' updating status pictures and the progress bar; when it completes, the sizes are measured again.
' ApplicationFeaturesManager.ArchivingDB is True while the form is open, and the run sets the
' public Reload and DoFinalBackup flags.
Imports System.Data.SqlClient
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures
Imports DraraRen

''' <summary>
''' HandleProgress is the member of IDBArchiveWindow implemented here, and the worker's
''' ProgressChanged handler also routes through it to drive ProgressBar1.
''' </summary>
Public Class frmDataBaseArchival
    Implements GenericCommManager.mdlDeclarations.IDBArchiveWindow

#Region "Enums"
    ''' <summary>
    ''' Selects which status picture SetInProgressLabel updates. FinalBackupShrink only shows
    ''' lblBackup, and None hides every picture and lblBackup again.
    ''' </summary>
    Private Enum DataSection
        PreArchive          'Backup
        Alarms              'Alarms
        FlowDetail          'ACCFlowDetailPipeLengthDataPoints
        CommReports         'Comm Reports
        HistoricalEvents    'Historical Events
        FlowHistories       'Flow Histories
        StationLogs         'Station Logs
        ETHistories         'ET Data
        FinalBackupShrink
        None                'default value
    End Enum
#End Region

#Region "Delegates"
    ''' <summary>
    ''' Each delegate matches the signature of the method it wraps, so that method can re-invoke
    ''' itself on the UI thread through Me.Invoke when it is called from another thread.
    ''' </summary>
    Private Delegate Sub setSectionInProgressCallback(ByVal eDataSection As DataSection)
    Private Delegate Sub resetReOptimizeCallBack()
    Private Delegate Sub handleProgressCallBack(ByVal dblPerc As Double)
    Private Delegate Sub SetDefaultCursorCallback(ByVal cur As System.Windows.Forms.Cursor)
    Private Delegate Sub setLabelsCallBack()
    Private Delegate Sub setElapsedTimeCallBack()
#End Region

#Region "Properties"
    ''' <summary>
    ''' Holds the system object passed to the constructor; within this class it is only forwarded to
    ''' the backup form's Init.
    ''' </summary>
    Private WithEvents _sys As CoreFramework.IMMSSystem
#End Region

#Region "Declarations"
    ''' <summary>
    ''' Exception reporter for the form's handlers; GetDataTable declares a local one of its own
    ''' instead.
    ''' </summary>
    Private ueh As New L337Toolkit.UnexpectedExceptionHandler("frmDatabaseArchival")
    ''' <summary>
    ''' Drives a run through its events: DoWork calls ResetReOptimizeDatabase, ProgressChanged
    ''' forwards percentages to HandleProgress, and RunWorkerCompleted restores the form. The
    ''' constructor sets WorkerReportsProgress, which ReportProgress requires; without it,
    ''' ReportProgress throws InvalidOperationException.
    ''' </summary>
    Private WithEvents _worker As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Load resets it to False, and every purge sets it to True as it reaches its delete or
    ''' TRUNCATE step, even if that statement then fails. It is public and is not read inside this
    ''' class.
    ''' </summary>
    Public Reload As Boolean = False
    ''' <summary>
    ''' ResetReOptimizeDatabase sets it to True when a run reaches its final step; nothing in this
    ''' class clears or reads it.
    ''' </summary>
    Public DoFinalBackup As Boolean

    'sizes (MB) of the table groups
    Private GlobalArchiveDBSize As Single
    ''' <summary>
    ''' RefreshLabels fills it from the Alarms row only; it drives mbAlarms and chkAlarms.
    ''' </summary>
    Private GlobalFDDBSize As Single
    ''' <summary>
    ''' Filled from the ACCFlowDetailPoints row; it drives mbFlowDetail and
    ''' chkACCFlowDetailDataPoints.
    ''' </summary>
    Private GlobalETDBSize As Single
    ''' <summary>
    ''' Sum of the CommReports, CommListenerItems, CommFailureItems and CommSimpleSummaries rows; it
    ''' drives mbCommReport and chkCommReports.
    ''' </summary>
    Private GlobalCRDBSize As Single
    ''' <summary>
    ''' Filled from the HistoricalEvents row; it drives mbHistEves and chkHistoricalEvents.
    ''' </summary>
    Private GlobalFHDBSize As Single
    ''' <summary>
    ''' Filled from the StationLogItems row; it drives mbStationLog and chkStationLog.
    ''' </summary>
    Private GlobalHisDBSize As Single
    ''' <summary>
    ''' Sum of the ETDetailDataPoints and ETRetrievalEvent rows; it drives mbETHistories and
    ''' chkETData.
    ''' </summary>
    Private GlobalSLDBSize As Single

    'ACCProgramLevelFlowHistories
    'ACCControllerLevelFlowHistories
    'ACCStationLevelFlowHistories
    'ACCSSGLevelFlowHistories

    'Alarms
    'ACCFlowDetailPoints

    'CommReports
    'CommListenerItems
    'CommFailureItems
    'CommSimpleSummaries

    'HistoricalEvents
    'StationLogItems

    'ETDetailDataPoints
    'ETRetrievalEvent
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Sets up the age list and worker settings before the form is shown. The system object is kept
    ''' for the pre-archive backup.
    ''' </summary>
    Sub New(ByVal sys As CoreFramework.IMMSSystem)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try

            _sys = sys

            ' Ages are in months, from half a month up to two years; DateString uses them as a
            ' count of months back from today.
            cboAge.Items.Add(0.5)
            cboAge.Items.Add(1)
            cboAge.Items.Add(2)
            cboAge.Items.Add(3)
            cboAge.Items.Add(6)
            cboAge.Items.Add(12)
            cboAge.Items.Add(18)
            cboAge.Items.Add(24)
            ' DateString reads cboAge.Text through Val, so the text shown in the box, not the
            ' selected index, decides the cutoff; 12 is the starting value.
            cboAge.Text = "12"

            _worker.WorkerReportsProgress = True
            ' Matches the 0 to 100 percentages that ResetReOptimizeDatabase reports.
            ProgressBar1.Maximum = 100

            ' Captions are translated first, and resetLabels then hides every group's status
            ' picture until a run shows it.
            TranslateGUI()
            resetLabels()

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "New Functions"
    Private Sub SetOptionDefaults()
        Try

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets captions from I18n resource keys. Controls not listed here, such as chkETData and
    ''' chkStationLog, keep their designer text.
    ''' </summary>
    Private Sub TranslateGUI()
        Try
            grpBoxOptions.Text = I18n.GetString("FRMD_DATA_2189")
            btnExit.Text = I18n.GetString("FRMD_EXIT_160")
            chkAlarms.Text = I18n.GetString("TOOL_ALARMS_1125")
            chkACCFlowDetailDataPoints.Text = I18n.GetString("FRMD_ACCFLOW_161")
            chkCommReports.Text = I18n.GetString("FRMC_COMMUNI_300")
            chkHistoricalEvents.Text = I18n.GetString("FRMD_IRRRECS_2184")
            radAll.Text = I18n.GetString("ALAR_ALL_839")
            radAge.Text = I18n.GetString("FRMD_RADAGE_2182")
            lblMonths.Text = I18n.GetString("FRMD_MONTHS_2183")
            btnArchive.Text = I18n.GetString("FRMD_CLEANUP_2188")
            Me.Text = I18n.GetString("FRMD_DBCLEAN_2186")
            grpOptions.Text = I18n.GetString("FRMG_OTHEROP_911")
            chkFlowHistories.Text = I18n.GetString("FRMG_FLOWHIS_2035")
            lblSize.Text = I18n.GetString("FRMD_DATA_2332")
            lblBackup.Text = I18n.GetString("FRMB_CREATEB_1907")
            lblElapsedTime.Text = I18n.GetString("FRMD_DATA_2333")
            chkBackupFirst.Text = I18n.GetString("FRMG_CREATEB_910")
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A Windows Forms timer that refreshes lblTime once a second during a run. It stops when the
    ''' worker completes or when the pre-archive backup does not succeed.
    ''' </summary>
    Private WithEvents _tmr As New Timer
    ''' <summary>
    ''' Start of the current run, captured when the archive button is pressed, so the elapsed time
    ''' also covers any pre-archive backup.
    ''' </summary>
    Private dtStart As DateTime

    ''' <summary>
    ''' Starts a run. With chkBackupFirst checked, only the backup form is shown here, and the purge
    ''' waits for its WorkCompleted event; otherwise the worker starts at once. The wait cursor set
    ''' here is restored by RunWorkerCompleted or by a backup that does not succeed.
    ''' </summary>
    Private Sub btnArchive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnArchive.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Clears the status pictures left from a previous run before new ones are shown.
            resetLabels()
            'reset the timer
            _tmr.Interval = 1000
            dtStart = Now()
            _tmr.Start()
            lblElapsedTime.Visible = True
            ' lblTime shows 00:00:00-style text only after the first tick, about a second later.
            lblTime.Visible = True

            If chkBackupFirst.Checked Then
                BackUpPreOptimize()
            Else
                ' RunWorkerAsync throws InvalidOperationException while the worker is still busy;
                ' that is caught below and reported.
                _worker.RunWorkerAsync()
            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that the backup form's WorkCompleted event reaches
    ''' _frmBackup_WorkCompleted; each pre-archive backup assigns a new instance.
    ''' </summary>
    Private WithEvents _frmBackup As frmBackupDB

    ''' <summary>
    ''' Builds a timestamped .bak path and shows the backup form on top without blocking, so this
    ''' method returns before the backup finishes and the purge is left to the WorkCompleted
    ''' handler.
    ''' </summary>
    Private Sub BackUpPreOptimize()
        Dim strBackupFilePath As String
        ' The time part uses dots instead of colons, because a colon is not allowed in a Windows
        ' file name.
        Const _strDateFormatAlarmFiles As String = "yyyy-MM-dd HH.mm.ss" 'format with HH.mm.ss for the hours minutes and seconds
        Try
            If Me.InvokeRequired Then
            End If

            _frmBackup = New frmBackupDB

            Dim strDateFormat = _strDateFormatAlarmFiles
            ' The file name is the active database name, the literal _ArchivalSnapshot_ and the
            ' current time down to the second, all under Data\Bak in the common application data
            ' folder, so snapshots taken in different seconds get different names.
            strBackupFilePath = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak\" & _
                ApplicationFeaturesManager.ActiveDatabase & "_ArchivalSnapshot_" & _
                Format(Now, strDateFormat) & ".bak"

            _frmBackup.Init(_sys, strBackupFilePath, ApplicationFeaturesManager.ActiveDatabase, CoreFramework.enumBackupType.BackupPreArchive, False, True)
            _frmBackup.StartPosition = FormStartPosition.CenterScreen
            _frmBackup.TopMost = True
            _frmBackup.Show()

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the purge cutoff as a date-time literal at midnight. It returns an empty string when
    ''' radAll is checked or when the age text is zero, blank or not numeric, and every age-mode
    ''' purge then exits without deleting anything.
    ''' </summary>
    Private Function DateString() As String
        Try
            If radAll.Checked Then
                Return ("")
            End If

            Dim nDays As Integer
            ' Val reads the leading number of the text and gives 0 when the text does not start
            ' with one; Abs turns a typed -6 into 6.
            Dim nAge As Single = System.Math.Abs(Val(cboAge.Text))
            If nAge > 0 Then
                nDays = -1
                ' Ages above two years are capped, so a typed 36 purges from 24 months back.
                If nAge > 24 Then nAge = 24
                ' Ages below one month cannot go through AddMonths, which takes a whole number of
                ' months and would turn 0.5 into 0. For 0.5 the code instead subtracts that share of
                ' the current month's days, e.g. 16 days back from today's midnight in a 31-day month.
                If nAge < 1 Then nDays = CInt(Date.DaysInMonth(Now.Year, Now.Month) * nAge)
                If nDays <> -1 Then
                    Return (Format(Now.Date.AddDays(-nDays), "yyyy-MM-dd HH:mm:ss"))
                End If
                ' AddMonths takes an Integer, so the Single age is converted with rounding: a
                ' typed 1.5 becomes 2 months. Because the date starts from Now.Date, the literal
                ' always ends in 00:00:00, and a 12-month age gives midnight on the same day one
                ' year earlier.
                Return (Format(Now.Date.AddMonths(-nAge), "yyyy-MM-dd HH:mm:ss"))


            Else
                ' An age of 0 means no cutoff, so age-mode purges do nothing instead of deleting
                ' everything.
                Return ("")
            End If
        Catch ex As Exception
            ' If an exception occurs, the function returns Nothing. Len treats Nothing as length
            ' 0, so callers exit without deleting.
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' In age mode, reads the CommReports rows dated on or before the cutoff first.
    ''' PurgeCommReportItems deletes those reports before it removes their commsimplesummaries rows,
    ''' so these ids are the only record of which summaries to remove. In all mode, empties three
    ''' item tables and then CommReports with TRUNCATE TABLE.
    ''' </summary>
    Private Sub PurgeCommReportsAndAssociatedItems()
        Try

            Dim dsCommReports As New DataSet("CommReports")
            Dim dtCommReports As New DataTable("CommReport")

            Dim strDateTime As String = DateString()

            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                ' A new SqlConnection starts closed, so this check always opens it; each purge
                ' method uses its own connection, which the Using block closes on every exit path.
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If

                Dim strCommReportOverview As String
                'get all reports
                If radAge.Checked Then
                    ' An empty cutoff ends the method before any query runs; Exit Sub inside Using
                    ' still disposes the connection.
                    If Len(strDateTime) = 0 Then Exit Sub
                    strCommReportOverview = "Select * from CommReports where reportDate <= '" & strDateTime & "'"

                    Using cmdSelect As SqlCommand = New System.Data.SqlClient.SqlCommand(strCommReportOverview, conn)
                        GlobalUtility.SetCommandTimeout(cmdSelect, GlobalUtility.IMMSCommandTimeout)
                        Using daCommReportNames As SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(cmdSelect)
                            ' dtCommReports gets one row per report to purge, and its id column is
                            ' read later; the dataset fill is not passed on.
                            daCommReportNames.Fill(dtCommReports)
                            daCommReportNames.Fill(dsCommReports, "CommReport")
                        End Using
                    End Using

                    Dim opt As New GenericCommManager.mdlDeclarations.PurgeCommReportsOptions
                    If radAge.Checked Then
                        opt.StartDate = "1/1/1998"
                        opt.EndDate = strDateTime
                        opt.SavePurgedRecords = True
                    Else
                        opt = Nothing
                    End If

                    PurgeCommReportItems(opt, dtCommReports)
                Else

                    Using cmd As New SqlCommand()
                        GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                        cmd.Connection = conn
                        'ELM 1021 too many reports, truncate everything
                        Dim strSQL As String
                        ' The item tables are emptied before CommReports itself. TRUNCATE removes
                        ' every row with no date filter.
                        strSQL = "TRUNCATE TABLE commlisteneritems"
                        cmd.CommandText = strSQL
                        cmd.ExecuteNonQuery()

                        strSQL = "TRUNCATE TABLE commfailureitems"
                        cmd.CommandText = strSQL
                        cmd.ExecuteNonQuery()

                        strSQL = "TRUNCATE TABLE commsimplesummaries"
                        cmd.CommandText = strSQL
                        cmd.ExecuteNonQuery()

                        strSQL = "TRUNCATE TABLE CommReports"
                        cmd.CommandText = strSQL
                        cmd.ExecuteNonQuery()

                    End Using

                End If
            End Using

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes listener and failure items by ItemTime and reports by ReportDate, each on or before
    ''' the cutoff. It then deletes commsimplesummaries rows report by report, using the ids in dt
    ''' that were captured before the reports were deleted. It works out the cutoff itself through
    ''' DateString and does nothing when that is empty.
    ''' </summary>
    Private Sub PurgeCommReportItems(ByVal Options As GenericCommManager.mdlDeclarations.PurgeCommReportsOptions, ByVal dt As DataTable)
        Try
            Dim strSQL As String
            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                'delete reports
                Dim strDateTime As String = DateString()
                ' DateString is called again for each statement; every call reads the same
                ' controls and today's date, so the cutoffs match unless the date changes during
                ' the run.
                If Len(strDateTime) = 0 Then Exit Sub
                Using cmd As New SqlCommand
                    GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                    strSQL = "Delete from commlisteneritems where ItemTime <= '" & DateString() & "'"
                    cmd.Connection = conn
                    cmd.CommandText = strSQL
                    cmd.ExecuteNonQuery()

                    strSQL = "Delete from commfailureitems where ItemTime <= '" & DateString() & "'"
                    cmd.CommandText = strSQL
                    cmd.ExecuteNonQuery()

                    strSQL = "Delete from CommReports where ReportDate <= '" & DateString() & "'"
                    cmd.CommandText = strSQL
                    cmd.ExecuteNonQuery()
                End Using

                ' One DELETE runs per report row; when dt is empty, no summaries are deleted.
                For Each dr As DataRow In dt.Rows
                    ' Lets pending window messages, such as timer ticks and repaints, be processed
                    ' between deletes, because this loop can run once for each of many reports.
                    Application.DoEvents()
                    Dim nReportID As Integer = CType(dr("id"), Integer)
                    Using cmd As New SqlCommand()
                        GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                        cmd.Connection = conn

                        strSQL = "Delete from commsimplesummaries where commreportid = " & nReportID

                        cmd.CommandText = strSQL
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the single-table pattern: in age mode it deletes historicalevents rows whose
    ''' starttime is on or before the cutoff, and otherwise it truncates the table. Reload is set
    ''' before the statement runs.
    ''' </summary>
    Private Sub PurgeHistoricEvents()
        Try

            Dim dsHistoricalEvents As New DataSet("HistoricalEvents")
            Dim dtHistoricalEvents As New DataTable("HistoricalEvent")

            Dim strDateTime As String = DateString()

            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If

                'delete historic events
                Dim strHistoricalEvents As String
                If radAge.Checked Then
                    If Len(strDateTime) = 0 Then Exit Sub
                    strHistoricalEvents = "delete from historicalevents where starttime <= '" & strDateTime & "'"
                    ' Errors from this delete are reported through ueh, as in the flow detail and
                    ' flow history purges.
                    Try
                        Reload = True

                        Using cmd As New SqlCommand(strHistoricalEvents, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using

                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                Else
                    strHistoricalEvents = "TRUNCATE TABLE historicalevents"
                    Reload = True

                    Try
                        Using cmd As New SqlCommand(strHistoricalEvents, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                End If


            End Using

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes alarms by starttime in age mode or truncates the table otherwise. An error from the
    ''' statement is reported through ueh, and the method returns normally, so the run goes on to
    ''' the next group.
    ''' </summary>
    Private Sub PurgeAlarms()
        Try

            Dim dsAlarms As New DataSet("Alarms")
            Dim dtAlarms As New DataTable("Alarm")

            Dim strDateTime As String = DateString()

            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                Dim strAlarms As String
                'delete ALARMS
                If radAge.Checked Then
                    If Len(strDateTime) = 0 Then Exit Sub
                    ' Comparing with <= against a midnight cutoff keeps rows from later on the
                    ' cutoff day: with a 12-month age, an alarm starting at 10:00 on that day
                    ' survives.
                    strAlarms = "delete from alarms where starttime <= '" & strDateTime & "'"
                    ' Reload is set before the delete, so it is True even if the statement then
                    ' fails.
                    Reload = True

                    Try

                        Using cmd As New SqlCommand(strAlarms, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                Else
                    strAlarms = "TRUNCATE TABLE alarms"
                    Reload = True

                    Try
                        Using cmd As New SqlCommand(strAlarms, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                End If

            End Using

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Function DatabaseName() As String
        Try
            Return (ApplicationFeaturesManager.ActiveDatabase)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' The only purge for the flow-detail group: it filters ACCFlowDetailPoints on ReportDate in
    ''' age mode and truncates the table otherwise.
    ''' </summary>
    Private Sub PurgeACCFlowDetailPipeLengthDataPoints()
        Try

            Dim dsACCFlowDetailPointsItems As New DataSet("ACCFlowDetailPoints")
            Dim dtACCFlowDetailPointsItems As New DataTable("ACCFlowDetailPoint")

            Dim strDateTime As String = DateString()

            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                Dim sql As String
                If radAge.Checked Then
                    If Len(strDateTime) = 0 Then Exit Sub
                    sql = "delete from ACCFlowDetailPoints where ReportDate <= '" & strDateTime & "'"

                    Try
                        Reload = True

                        Using cmd As New SqlCommand(sql, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                Else
                    sql = "TRUNCATE TABLE ACCFlowDetailPoints"
                    Try
                        Reload = True

                        Using cmd As New SqlCommand(sql, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using

                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                End If


            End Using

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Purges the one table whose name is passed in, by CommDate in age mode and with TRUNCATE
    ''' otherwise. Age mode filters on a CommDate column, so any table passed here needs one.
    ''' </summary>
    Private Sub PurgeFlowHistories(ByVal strTable As String)
        Try

            Dim dsFH As New DataSet(strTable)
            Dim dtFH As New DataTable(strTable)

            ' The cutoff is worked out again for each table, so the four flow-history calls can
            ' differ only if the date changes between them.
            Dim strDateTime As String = DateString()

            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                Dim sql As String

                If radAge.Checked Then
                    If Len(strDateTime) = 0 Then Exit Sub
                    sql = "Delete from " & strTable & "  where CommDate <= '" & strDateTime & "'"
                    Try
                        Reload = True

                        Using cmd As New SqlCommand(sql, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                Else
                    sql = "TRUNCATE TABLE " & strTable
                    Try
                        Reload = True
                        Using cmd As New SqlCommand(sql, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                End If

            End Using

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Purges the four flow-history tables one after another. Each call opens its own connection
    ''' and catches its own errors, so a failure on one table does not stop the others.
    ''' </summary>
    Private Sub PurgeHistorieS()
        Try
            PurgeFlowHistories("ACCProgramLevelFlowHistories")
            PurgeFlowHistories("ACCControllerLevelFlowHistories")
            PurgeFlowHistories("ACCStationLevelFlowHistories")
            PurgeFlowHistories("ACCSSGLevelFlowHistories")
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Purges ETDetailDataPoints first and then ETRetrievalEvent, the two tables that RefreshLabels
    ''' sums into the ET group's size.
    ''' </summary>
    Private Sub PurgeETData()
        Try
            PurgeEtLogs()
            PurgeETRetrievalEvents()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Filters ETRetrievalEvent on RetrievalTime in age mode and truncates it otherwise.
    ''' </summary>
    Private Sub PurgeETRetrievalEvents()
        Try

            Dim dsETRetrievalEvents As New DataSet("ETRetrievalEvents")
            Dim dtETRetrievalEvents As New DataTable("ETRetrievalEvent")

            Dim strDateTime As String = DateString()

            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                Dim strETData As String
                If radAge.Checked Then

                    If Len(strDateTime) = 0 Then Exit Sub
                    strETData = "delete from ETRetrievalEvent where RetrievalTime <= '" & strDateTime & "'"

                    Reload = True
                    Try

                        Using cmd As New SqlCommand(strETData, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                Else
                    strETData = "TRUNCATE TABLE ETRetrievalEvent"
                    Reload = True
                    Try
                        Using cmd As New SqlCommand(strETData, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                End If


            End Using

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Filters ETDetailDataPoints on DateMarker in age mode and truncates it otherwise.
    ''' </summary>
    Private Sub PurgeEtLogs()
        Try

            Dim dsETLogs As New DataSet("ETDetailDataPoints")
            Dim dtETLogs As New DataTable("ETDetailDataPoints")

            Dim strDateTime As String = DateString()

            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                Dim strETStations As String
                If radAge.Checked Then

                    If Len(strDateTime) = 0 Then Exit Sub
                    strETStations = "delete from ETDetailDataPoints where DateMarker <= '" & strDateTime & "'"

                    Reload = True
                    Try

                        Using cmd As New SqlCommand(strETStations, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                Else
                    'ELM 1021 or all
                    strETStations = "TRUNCATE TABLE ETDetailDataPoints"
                    Reload = True
                    Try
                        Using cmd As New SqlCommand(strETStations, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                End If


            End Using


        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Filters StationLogItems on StartTime in age mode and truncates it otherwise.
    ''' </summary>
    Private Sub PurgeStationLogs()
        Try

            Dim dsStationLogs As New DataSet("StationLogItems")
            Dim dtStationLogs As New DataTable("StationLogItems")

            Dim strDateTime As String = DateString()

            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                Dim sql As String
                If radAge.Checked Then

                    If Len(strDateTime) = 0 Then Exit Sub
                    sql = "delete from StationLogItems where StartTime <= '" & strDateTime & "'"
                    Reload = True
                    Try

                        Using cmd As New SqlCommand(sql, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                Else
                    'ELM 1021 or all
                    sql = "TRUNCATE TABLE StationLogItems"
                    Reload = True
                    Try

                        Using cmd As New SqlCommand(sql, conn)
                            GlobalUtility.SetCommandTimeout(cmd, GlobalUtility.IMMSCommandTimeout)
                            cmd.ExecuteNonQuery()
                        End Using

                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                End If


            End Using

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Function ShouldArchive() As Object
        Try
            If chkACCFlowDetailDataPoints.Checked Or _
             chkAlarms.Checked Or _
             chkCommReports.Checked Or _
             chkETData.Checked Or _
             chkFlowHistories.Checked Or _
             chkHistoricalEvents.Checked Or _
             chkStationLog.Checked Then
                Return True
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Hides each group's status picture and sets it back to the in-progress image, so the next
    ''' SetInProgressLabel call only has to show it; pbxBackup is left as it is.
    ''' </summary>
    Private Sub resetLabels()
        Try
            pbxAl.Hide()
            pbxAl.Image = My.Resources.Checked_InProgress
            pbxCR.Hide()
            pbxCR.Image = My.Resources.Checked_InProgress
            pbxET.Hide()
            pbxET.Image = My.Resources.Checked_InProgress
            pbxFDD.Hide()
            pbxFDD.Image = My.Resources.Checked_InProgress
            pbxFH.Hide()
            pbxFH.Image = My.Resources.Checked_InProgress
            pbxHist.Hide()
            pbxHist.Image = My.Resources.Checked_InProgress
            pbxSL.Hide()
            pbxSL.Image = My.Resources.Checked_InProgress
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows one group's status picture, with the in-progress image or, when blnComplete is True,
    ''' the finished image. ResetReOptimizeDatabase calls it once before and once after each checked
    ''' purge.
    ''' </summary>
    Private Sub SetInProgressLabel(ByVal eDatasection As DataSection, Optional ByVal blnComplete As Boolean = False)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New setSectionInProgressCallback(AddressOf SetInProgressLabel), eDatasection)
                Exit Try
            End If

            Select Case eDatasection
                Case DataSection.Alarms
                    pbxAl.Show()
                    If blnComplete Then
                        pbxAl.Image = My.Resources.Checked
                    Else
                        pbxAl.Image = My.Resources.Checked_InProgress
                    End If
                Case DataSection.FlowDetail
                    pbxFDD.Show()
                    If blnComplete Then
                        pbxFDD.Image = My.Resources.Checked
                    Else
                        pbxFDD.Image = My.Resources.Checked_InProgress
                    End If
                Case DataSection.CommReports
                    pbxCR.Show()
                    If blnComplete Then
                        pbxCR.Image = My.Resources.Checked
                    Else
                        pbxCR.Image = My.Resources.Checked_InProgress
                    End If
                Case DataSection.HistoricalEvents
                    pbxHist.Show()
                    If blnComplete Then
                        pbxHist.Image = My.Resources.Checked
                    Else
                        pbxHist.Image = My.Resources.Checked_InProgress
                    End If
                Case DataSection.FlowHistories
                    pbxFH.Show()
                    If blnComplete Then
                        pbxFH.Image = My.Resources.Checked
                    Else
                        pbxFH.Image = My.Resources.Checked_InProgress
                    End If
                Case DataSection.StationLogs
                    pbxSL.Show()
                    If blnComplete Then
                        pbxSL.Image = My.Resources.Checked
                    Else
                        pbxSL.Image = My.Resources.Checked_InProgress
                    End If
                Case DataSection.ETHistories
                    pbxET.Show()
                    If blnComplete Then
                        pbxET.Image = My.Resources.Checked
                    Else
                        pbxET.Image = My.Resources.Checked_InProgress
                    End If
                Case DataSection.PreArchive
                    pbxET.Show()
                    If blnComplete Then
                        pbxBackup.Image = My.Resources.Checked
                    Else
                        pbxBackup.Image = My.Resources.Checked_InProgress
                    End If
                ' FinalBackupShrink only shows lblBackup, and None then hides it again together
                ' with every group picture.
                Case DataSection.FinalBackupShrink
                    lblBackup.Show()

                Case DataSection.None
                    resetLabels()
                    lblBackup.Visible = False
            End Select
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub BackupDatabase(ByVal bSnapshot As Boolean, ByVal bSQL As Boolean)
        Dim strDateFormat As String
        Dim strBackupFilePath As String
        Try
            strDateFormat = "yyyy-MM-dd"
            strBackupFilePath = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak\" & _
                ApplicationFeaturesManager.ActiveDatabase & "_PostArchival_" & _
                Format(Now, strDateFormat) & ".bak"

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' DoWork calls this on the worker thread, and it re-invokes itself on the UI thread, so the
    ''' purges run on the UI thread while the worker thread waits in Invoke. Checked groups run in a
    ''' fixed order: alarms, flow detail, comm reports, historical events, flow histories, station
    ''' logs and ET data.
    ''' </summary>
    Private Sub ResetReOptimizeDatabase()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New resetReOptimizeCallBack(AddressOf ResetReOptimizeDatabase))
                Exit Sub
            End If


            Dim strDBSize As Single

            ' Applies the configured culture to this thread unless the setting is usewindows,
            ' compared without regard to case. Each assignment has its own handler, so a bad
            ' culture name is reported without stopping the run.
            If String.Compare(ApplicationFeaturesManager.Culture, "usewindows", True) <> 0 Then
                Try
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
                Try
                    System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)
                Catch ex As Exception
                    ueh.HandleException(ex, True)
                End Try
            End If

            strDBSize = GlobalArchiveDBSize + GlobalFDDBSize + GlobalETDBSize + GlobalCRDBSize + GlobalFHDBSize + GlobalHisDBSize + GlobalSLDBSize

            ' Progress steps are fixed, and each one is reported whether or not its group is
            ' checked: 15, 30, 50, 60, 70, 80, 90, 95 and 100.
            _worker.ReportProgress(15)

            If chkAlarms.Checked Then
                SetInProgressLabel(DataSection.Alarms)
                ' Each checked group pauses through GlobalUtility.delay_ms after its picture
                ' appears and before its purge starts.
                GlobalUtility.delay_ms(1000)
                PurgeAlarms()
                SetInProgressLabel(DataSection.Alarms, True)
            End If

            _worker.ReportProgress(30)

            If chkACCFlowDetailDataPoints.Checked Then
                SetInProgressLabel(DataSection.FlowDetail)
                GlobalUtility.delay_ms(1000)
                PurgeACCFlowDetailPipeLengthDataPoints()
                SetInProgressLabel(DataSection.FlowDetail, True)
            End If

            _worker.ReportProgress(50)
            If chkCommReports.Checked Then
                SetInProgressLabel(DataSection.CommReports)
                GlobalUtility.delay_ms(1000)
                PurgeCommReportsAndAssociatedItems()
                SetInProgressLabel(DataSection.CommReports, True)
            End If

            _worker.ReportProgress(60)
            If chkHistoricalEvents.Checked Then
                SetInProgressLabel(DataSection.HistoricalEvents)
                GlobalUtility.delay_ms(1000)
                PurgeHistoricEvents()
                SetInProgressLabel(DataSection.HistoricalEvents, True)
            End If

            _worker.ReportProgress(70)
            If chkFlowHistories.Checked Then
                SetInProgressLabel(DataSection.FlowHistories)
                GlobalUtility.delay_ms(1000)
                PurgeHistorieS()
                SetInProgressLabel(DataSection.FlowHistories, True)
            End If
            _worker.ReportProgress(80)
            If chkStationLog.Checked Then
                SetInProgressLabel(DataSection.StationLogs)
                GlobalUtility.delay_ms(1000)
                PurgeStationLogs()
                SetInProgressLabel(DataSection.StationLogs, True)
            End If

            _worker.ReportProgress(90)
            If chkETData.Checked Then
                SetInProgressLabel(DataSection.ETHistories)

                GlobalUtility.delay_ms(1000)
                PurgeETData()


                SetInProgressLabel(DataSection.ETHistories, True)
            End If

            _worker.ReportProgress(95)

            SetInProgressLabel(DataSection.FinalBackupShrink)
            ' Set once the purges are done, whatever their outcome; each purge catches its own
            ' errors.
            DoFinalBackup = True

            ' Sending None straight after FinalBackupShrink hides the finished ticks and lblBackup
            ' again as the run ends.
            SetInProgressLabel(DataSection.None)

            ' RunWorkerCompleted sets the bar back to 0 right after this step.
            _worker.ReportProgress(100)

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread; all the work is passed to ResetReOptimizeDatabase, which
    ''' marshals itself to the UI thread.
    ''' </summary>
    Private Sub DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _worker.DoWork
        Try
            ResetReOptimizeDatabase()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the bar from a percentage, going through Invoke when called off the UI thread. CInt
    ''' rounds, so 49.5 becomes 50. A value outside 0 to 100 makes ProgressBar.Value throw, and that
    ''' is caught and reported.
    ''' </summary>
    Public Sub HandleProgress(ByVal dblPerc As Double) Implements GenericCommManager.mdlDeclarations.IDBArchiveWindow.HandleProgress
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New handleProgressCallBack(AddressOf HandleProgress), dblPerc)
            Else
                ProgressBar1.Value = CInt(dblPerc)
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The worker raises this through the context that called RunWorkerAsync, which here is the UI
    ''' thread.
    ''' </summary>
    Private Sub ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _worker.ProgressChanged
        Try
            HandleProgress(e.ProgressPercentage)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the form to the default cursor after a run or a backup that does not succeed, going
    ''' through Invoke when called off the UI thread.
    ''' </summary>
    Private Sub SetDefaultCursor(ByVal cur As System.Windows.Forms.Cursor)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetDefaultCursorCallback(AddressOf SetDefaultCursor), cur)
            Else
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Ends a run: clears the bar, restores the cursor, and measures the sizes again so the
    ''' displayed megabytes and check boxes reflect what was removed. It then stops the timer,
    ''' leaving the final elapsed time on screen.
    ''' </summary>
    Private Sub RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _worker.RunWorkerCompleted
        Try
            HandleProgress(0)
            SetDefaultCursor(Cursors.Default)
            RefreshLabels()
            _tmr.Stop()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each table group and updates its size box and check box. First it runs the
    ''' dba_spaceused script resource, then it executes dba_Spaceused for the active database and
    ''' reads the DataMB value of each row matched by TabName.
    ''' </summary>
    Private Sub RefreshLabels()
        Dim strDBSpaceUsed As String
        Dim DT As DataTable
        Dim strSQLBlank As String

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New setLabelsCallBack(AddressOf RefreshLabels))
                Exit Sub
            End If

            strDBSpaceUsed = My.Resources.dba_spaceused

            ' Sizes are zeroed first, so a table missing from the result counts as 0 MB instead of
            ' keeping an older value.
            GlobalArchiveDBSize = 0
            GlobalFDDBSize = 0
            GlobalETDBSize = 0
            GlobalCRDBSize = 0
            GlobalFHDBSize = 0
            GlobalHisDBSize = 0
            GlobalSLDBSize = 0


            Using conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If

                ' strSQLBlank is never assigned, so the command starts with no text; each script
                ' batch is set as CommandText before it runs.
                Using cmdBlank As New SqlCommand(strSQLBlank, conn)
                    GlobalUtility.SetCommandTimeout(cmdBlank, GlobalUtility.IMMSCommandTimeout)

                    If Len(strDBSpaceUsed) > 0 Then
                        ' GO is a batch separator for client tools and not a T-SQL statement, so
                        ' the script is split on it and each batch runs on its own. Any batch that
                        ' fails is ignored.
                        Dim liSQLSystemBackup() As String = strDBSpaceUsed.Split(New String() {"GO"}, System.StringSplitOptions.RemoveEmptyEntries)
                        For Each sql As String In liSQLSystemBackup
                            cmdBlank.CommandText = sql
                            Try
                                cmdBlank.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End Using


                ' GetDataTable retries transport-level failures up to three attempts before
                ' returning what it has.
                DT = GetDataTable(ApplicationFeaturesManager.CurrentConnectionString, "exec dba_Spaceused " & _
                    ApplicationFeaturesManager.ActiveDatabase)

                ' With no rows, the size boxes and check boxes keep their previous values,
                ' although the size fields have already been reset to 0.
                If DT.Rows.Count > 0 Then
                    Dim dr() As DataRow
                    ' The four flow-history tables sum into GlobalArchiveDBSize, which feeds
                    ' mbFlowHistories and chkFlowHistories.
                    dr = DT.Select("TabName='ACCControllerLevelFlowHistories'")
                    If dr.Length > 0 Then
                        GlobalArchiveDBSize = CType(dr(0)("DataMB"), Single)
                    End If

                    dr = DT.Select("TabName='ACCProgramLevelFlowHistories'")
                    If dr.Length > 0 Then
                        GlobalArchiveDBSize += dr(0)("DataMB")
                    End If

                    dr = DT.Select("TabName='ACCSSGLevelFlowHistories'")
                    If dr.Length > 0 Then
                        GlobalArchiveDBSize += dr(0)("DataMB")
                    End If

                    dr = DT.Select("TabName='ACCStationLevelFlowHistories'")
                    If dr.Length > 0 Then
                        GlobalArchiveDBSize += dr(0)("DataMB")
                    End If

                    dr = DT.Select("TabName='Alarms'")
                    If dr.Length > 0 Then
                        GlobalFDDBSize = CType(dr(0)("DataMB"), Single)
                    End If

                    dr = DT.Select("TabName='ACCFlowDetailPoints'")
                    If dr.Length > 0 Then
                        GlobalETDBSize = CType(dr(0)("DataMB"), Single)
                    End If

                    ' The four comm tables sum into GlobalCRDBSize; these are the same tables that
                    ' the comm-report purge works on.
                    dr = DT.Select("TabName='CommReports'")
                    If dr.Length > 0 Then
                        GlobalCRDBSize = CType(dr(0)("DataMB"), Single)
                    End If

                    dr = DT.Select("TabName='CommListenerItems'")
                    If dr.Length > 0 Then
                        GlobalCRDBSize += dr(0)("DataMB")
                    End If

                    dr = DT.Select("TabName='CommFailureItems'")
                    If dr.Length > 0 Then
                        GlobalCRDBSize += dr(0)("DataMB")
                    End If

                    dr = DT.Select("TabName='CommSimpleSummaries'")
                    If dr.Length > 0 Then
                        GlobalCRDBSize += dr(0)("DataMB")
                    End If

                    dr = DT.Select("TabName='HistoricalEvents'")
                    If dr.Length > 0 Then
                        GlobalFHDBSize = CType(dr(0)("DataMB"), Single)
                    End If

                    dr = DT.Select("TabName='StationLogItems'")
                    If dr.Length > 0 Then
                        GlobalHisDBSize = CType(dr(0)("DataMB"), Single)
                    End If

                    'etretrievalevent and ET detail data points
                    dr = DT.Select("TabName='ETDetailDataPoints'")
                    If dr.Length > 0 Then
                        GlobalSLDBSize = CType(dr(0)("DataMB"), Single)
                    End If

                    dr = DT.Select("TabName='ETRetrievalEvent'")
                    If dr.Length > 0 Then
                        GlobalSLDBSize += dr(0)("DataMB")
                    End If

                    ' Every refresh, including the one after a run, replaces the user's check box
                    ' choices with size-based defaults.
                    mbFlowHistories.Text = Math.Round(GlobalArchiveDBSize, 1)
                    ' The threshold is strictly above 20 MB: flow histories of 12.3 and 8.0 MB
                    ' give 20.3, so the box is checked and shaded salmon, while exactly 20.0 stays
                    ' unchecked. The text is rounded to one decimal, so 20.04 shows as 20 but is
                    ' still checked.
                    If GlobalArchiveDBSize > 20 Then
                        chkFlowHistories.Checked = True
                        mbFlowHistories.BackColor = Color.Salmon
                    Else
                        chkFlowHistories.Checked = False
                        mbFlowHistories.BackColor = System.Drawing.SystemColors.Control
                    End If


                    mbAlarms.Text = Math.Round(GlobalFDDBSize, 1)
                    If GlobalFDDBSize > 20 Then
                        chkAlarms.Checked = True
                        mbAlarms.BackColor = Color.Salmon
                    Else
                        chkAlarms.Checked = False
                        mbAlarms.BackColor = System.Drawing.SystemColors.Control
                    End If

                    mbCommReport.Text = Math.Round(GlobalCRDBSize, 1)
                    If GlobalCRDBSize > 20 Then
                        chkCommReports.Checked = True
                        mbCommReport.BackColor = Color.Salmon
                    Else
                        chkCommReports.Checked = False
                        mbCommReport.BackColor = System.Drawing.SystemColors.Control
                    End If

                    mbFlowDetail.Text = Math.Round(GlobalETDBSize, 1)
                    If GlobalETDBSize > 20 Then
                        chkACCFlowDetailDataPoints.Checked = True
                        mbFlowDetail.BackColor = Color.Salmon
                    Else
                        chkACCFlowDetailDataPoints.Checked = False
                        mbFlowDetail.BackColor = System.Drawing.SystemColors.Control
                    End If

                    mbHistEves.Text = Math.Round(GlobalFHDBSize, 1)
                    If GlobalFHDBSize > 20 Then
                        chkHistoricalEvents.Checked = True
                        mbHistEves.BackColor = Color.Salmon
                    Else
                        chkHistoricalEvents.Checked = False
                        mbHistEves.BackColor = System.Drawing.SystemColors.Control
                    End If

                    mbStationLog.Text = Math.Round(GlobalHisDBSize, 1)
                    If GlobalHisDBSize > 20 Then
                        chkStationLog.Checked = True
                        mbStationLog.BackColor = Color.Salmon
                    Else
                        chkStationLog.Checked = False
                        mbStationLog.BackColor = System.Drawing.SystemColors.Control
                    End If

                    mbETHistories.Text = Math.Round(GlobalSLDBSize, 1)
                    If GlobalSLDBSize > 20 Then
                        chkETData.Checked = True
                        mbETHistories.BackColor = Color.Salmon
                    Else
                        chkETData.Checked = False
                        mbETHistories.BackColor = System.Drawing.SystemColors.Control
                    End If

                End If

            End Using

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fills a table from strSQL and retries transport-level failures. Errors are reported under
    ''' its own handler name, which shadows the form's ueh.
    ''' </summary>
    Private Function GetDataTable(ByVal ConnName As String, ByVal strSQL As String) As DataTable
        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("GetDataTable")
        Dim DT As New DataTable
        Const cintRetryMax As Integer = 3
        Dim nRetryCount As Integer

        ' Each pass builds a new adapter from the connection string, and Fill opens and closes
        ' that connection by itself.
        Do
            Try
                Using da As New SqlDataAdapter(strSQL, ConnName)
                    Try
                        da.Fill(DT)

                    Catch ex As Exception
                        If ex.Message Like "A transport-level error has occurred when sending the request to the server*" Then
                            ' Clearing the pools drops pooled connections, so the next attempt
                            ' opens a fresh one instead of reusing a broken link.
                            SqlConnection.ClearAllPools()
                            nRetryCount += 1
                            ' Three attempts in all: counts 1 and 2 retry, and the third failure
                            ' falls through to return the table as filled so far. Any other fill
                            ' error is reported, and the table is returned as it stands.
                            If nRetryCount < cintRetryMax Then
                                Continue Do
                            End If
                        Else
                            ueh.HandleException(ex, True)
                        End If

                    End Try

                End Using

                Return (DT)

            Catch ex As Exception
                ' Errors outside the inner handler, such as one raised while creating the adapter,
                ' end the loop, and the function then returns Nothing.
                ueh.HandleException(ex, True)
                Exit Do

            Finally

            End Try
        Loop
    End Function
#End Region

#Region "Old Functions"

    ''' <summary>
    ''' Clears the application-wide ArchivingDB flag that Load sets.
    ''' </summary>
    Private Sub frmDatabaseArchival_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ApplicationFeaturesManager.ArchivingDB = False
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Marks archiving as active application-wide, clears Reload, measures table sizes and selects
    ''' age mode, so the pre-checked boxes are in place before the user acts.
    ''' </summary>
    Private Sub frmDatabaseArchival_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ApplicationFeaturesManager.ArchivingDB = True
            Reload = False

            RefreshLabels()
            radAge.Checked = True
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            Me.Close()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' cboAge is enabled only in age mode, because DateString ignores it when radAll is checked.
    ''' </summary>
    Private Sub radAge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAge.CheckedChanged
        Try
            If radAge.Checked Then
                cboAge.Enabled = True
            Else
                cboAge.Enabled = False
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub radAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAll.CheckedChanged
        Try
            If radAll.Checked Then
                cboAge.Enabled = False
            Else
                cboAge.Enabled = True
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Formats the time since dtStart as hours, minutes and seconds: 3725 seconds shows as
    ''' 01:02:05. TimeSpan.Hours excludes whole days, so a run longer than 24 hours wraps back to
    ''' 00.
    ''' </summary>
    Private Sub SetElapsedTime()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New setElapsedTimeCallBack(AddressOf SetElapsedTime))
                Exit Sub
            End If

            Dim dtEnd As DateTime
            Dim tsElapsed As TimeSpan
            dtEnd = Now
            tsElapsed = dtEnd.Subtract(dtStart)
            lblTime.Text = Format(tsElapsed.Hours, "00") & ":" & Format(tsElapsed.Minutes, "00") & ":" & Format(tsElapsed.Seconds, "00")
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Fires once a second while _tmr runs, using the interval set in btnArchive_Click.
    ''' </summary>
    Private Sub _tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tmr.Tick
        Try
            SetElapsedTime()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Continues a run started with chkBackupFirst. When the backup form's ArchiveDB is True, that
    ''' form is passed to CommunicationManager.KillForm and the purge starts. Otherwise nothing is
    ''' purged: the timer stops and the cursor is restored, and the status pictures and bar stay as
    ''' they were.
    ''' </summary>
    Private Sub _frmBackup_WorkCompleted(ByVal sender As Object) Handles _frmBackup.WorkCompleted
        Try
            If _frmBackup.ArchiveDB Then
                'it worked
                CommunicationManager.KillForm(_frmBackup)
                _worker.RunWorkerAsync()
            Else
                _tmr.Stop()
                SetDefaultCursor(Cursors.Default)
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecking asks for confirmation. Answering No checks the box again, which raises this
    ''' handler once more with Checked True, so no second prompt appears.
    ''' </summary>
    Private Sub chkBackupFirst_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBackupFirst.CheckedChanged
        Try
            If chkBackupFirst.Checked = False Then
                Dim res As DialogResult
                res = MessageBox.Show("Database will not be backed up prior to purge.  Are you sure you want to continue with this change?", "Database Cleanup", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If res = Windows.Forms.DialogResult.No Then
                    chkBackupFirst.Checked = True
                End If
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

#End Region

End Class
