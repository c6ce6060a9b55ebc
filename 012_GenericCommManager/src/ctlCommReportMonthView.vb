' Shows a month calendar whose day cells are drawn from database rows for one controller or a set
' of controllers. Initialize stores the table name, date column and controller ID or IDs, queries
' the visible month window, and wraps the result in a DayDrawFilter assigned to the month view.
' Scrolling, changes of the active day and SelectDay run the same query again and replace the draw
' filter. The calendar's handlers cancel appointment edits, note edits, owner changes and the
' appointment dialog. PostActiveDay reports active-day changes to the host, and every failure is
' passed to _ex.
Imports System.Data.SqlClient

Public Class ctlCommReportMonthView

#Region " Declares "

    ''' <summary>
    ''' Holds the last query result: a CommTransmissionReports list for CommReports, a DataTable for
    ''' the three flow tables, or Nothing when a query returns no rows, the table name matches no
    ''' branch, or the query fails. It starts as a plain Object until the first load.
    ''' </summary>
    Private _dataSource As Object = New Object
    Private _ex As New L337Toolkit.UnexpectedExceptionHandler("ctlCommReportMonthView")

    ''' <summary>
    ''' Raised with the day's date when the calendar's active day changes, and by SelectDay when
    ''' raiseEve is True.
    ''' </summary>
    Public Event PostActiveDay(ByVal sender As Object, ByVal dtVal As Date)

    ''' <summary>
    ''' Gives derived classes read and write access to the same value the load routines replace.
    ''' Nothing here resets it between loads.
    ''' </summary>
    Protected Property DataSource() As Object
        Get
            Return _dataSource
        End Get
        Set(ByVal value As Object)
            _dataSource = value
        End Set
    End Property
#End Region 'Declares

#Region " Subs & Functions "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Keeping the CalendarInfo in the WithEvents field _calInfo is what connects the
            ' _calInfo_ handlers below. If this fails, those handlers never run.
            _calInfo = UltraMonthViewSingle1.CalendarInfo
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub UltraMonthViewSingle1_AfterScroll(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinSchedule.AfterScrollEventArgs) Handles UltraMonthViewSingle1.AfterScroll
        Try
            'Fill datasource for index for month
            If _ctlrIDs Is Nothing Then
                ' The window runs from the first visible day to the same day one month later. For
                ' example, day 27 of one month runs to day 27 of the next. DateAdd moves a day
                ' that does not exist in the target month back to that month's last day, so the
                ' 31st followed by a 30-day month ends on the 30th.
                _dataSource = GetDataSourceForDateRange(UltraMonthViewSingle1.FirstVisibleDay.Date, DateAdd(DateInterval.Month, 1, UltraMonthViewSingle1.FirstVisibleDay.Date), _controllerID)
            Else
                _dataSource = GetDataSourceForDateRange(UltraMonthViewSingle1.FirstVisibleDay.Date, DateAdd(DateInterval.Month, 1, UltraMonthViewSingle1.FirstVisibleDay.Date), _ctlrIDs)
            End If

            Dim DayDrawFilter As Infragistics.Win.IUIElementDrawFilter
            ' The view reads the loaded data only through its draw filter, so each reload needs a
            ' new DayDrawFilter built from the new _dataSource.
            DayDrawFilter = New DayDrawFilter(_dataSource)
            UltraMonthViewSingle1.DrawFilter = DayDrawFilter
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

    Private WithEvents _calInfo As Infragistics.Win.UltraWinSchedule.UltraCalendarInfo

    Private Sub UltraMonthViewSingle1_BeforeActiveOwnerChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinSchedule.BeforeActiveOwnerChangedEventArgs) Handles UltraMonthViewSingle1.BeforeActiveOwnerChanged
        ' Cancelling every owner change keeps the view on its current owner.
        e.Cancel = True
    End Sub

    Private Sub UltraMonthViewSingle1_BeforeAppointmentEdit(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinSchedule.BeforeAppointmentEditEventArgs) Handles UltraMonthViewSingle1.BeforeAppointmentEdit
        Try
            ' Cancelling here stops any in-place appointment edit from starting.
            e.Cancel = True
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub UltraMonthViewSingle1_BeforeNoteEdit(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinSchedule.BeforeNoteEditEventArgs) Handles UltraMonthViewSingle1.BeforeNoteEdit
        Try
            ' Notes are blocked for the same reason as appointment edits.
            e.Cancel = True
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the host move the selection to a day, reload the month window and optionally notify
    ''' listeners.
    ''' </summary>
    Public Sub SelectDay(ByVal dtIn As Date, ByVal raiseEve As Boolean)
        Try
            ' The selection is cleared first, so afterwards only dtIn is selected.
            UltraMonthViewSingle1.CalendarInfo.SelectedDateRanges.Clear()
            UltraMonthViewSingle1.CalendarInfo.GetDay(dtIn, True).Selected = True
            ' Setting ActiveDay goes through the same CalendarInfo that _calInfo watches. If the
            ' control raises AfterActiveDayChanged for this change, that handler also raises
            ' PostActiveDay and reloads, whatever raiseEve is.
            UltraMonthViewSingle1.CalendarInfo.ActiveDay = UltraMonthViewSingle1.CalendarInfo.GetDay(dtIn, True)

            'Get data source for entire month
            If _ctlrIDs Is Nothing Then
                _dataSource = GetDataSourceForDateRange(UltraMonthViewSingle1.FirstVisibleDay.Date, DateAdd(DateInterval.Month, 1, UltraMonthViewSingle1.FirstVisibleDay.Date), _controllerID)
            Else
                _dataSource = GetDataSourceForDateRange(UltraMonthViewSingle1.FirstVisibleDay.Date, DateAdd(DateInterval.Month, 1, UltraMonthViewSingle1.FirstVisibleDay.Date), _ctlrIDs)
            End If

            Dim DayDrawFilter As Infragistics.Win.IUIElementDrawFilter
            DayDrawFilter = New DayDrawFilter(_dataSource)
            UltraMonthViewSingle1.DrawFilter = DayDrawFilter
            ' Refresh repaints at once so the new filter's day drawing shows without waiting for
            ' another paint.
            UltraMonthViewSingle1.Refresh()

            ' raiseEve lets a caller that is itself handling PostActiveDay select a day without
            ' raising the event again.
            If raiseEve Then
                RaiseEvent PostActiveDay(Me, dtIn)
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Sub ScrollDayIntoView(ByVal dtIn As Date)
        Try
            ' Passes the call to the month view. Any scroll that results goes through the
            ' AfterScroll handler above.
            UltraMonthViewSingle1.ScrollDayIntoView(dtIn, True)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub UltraMonthViewSingle1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraMonthViewSingle1.Click
        Try
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses which query branch GetDataSourceForDateRange runs. Only the four exact table names
    ''' in that method return data.
    ''' </summary>
    Private _tableName As String
    ''' <summary>
    ''' The column name is concatenated directly into the WHERE clause text, so it must be a valid
    ''' column of _tableName.
    ''' </summary>
    Private _dateField As String
    ''' <summary>
    ''' Used for reloads only while _ctlrIDs is Nothing.
    ''' </summary>
    Private _controllerID As Integer

    ''' <summary>
    ''' Single-controller setup. Clearing _ctlrIDs switches later reloads to this mode. The query
    ''' window comes from the view's current first visible day, not from dtVal.
    ''' </summary>
    Public Sub Initialize(ByVal dtVal As Date, ByVal tblName As String, ByVal dateField As String, ByVal ctlrID As Integer)
        Try
            _tableName = tblName
            _dateField = dateField
            _controllerID = ctlrID
            _ctlrIDs = Nothing

            _dataSource = GetDataSourceForDateRange(UltraMonthViewSingle1.FirstVisibleDay.Date, DateAdd(DateInterval.Month, 1, UltraMonthViewSingle1.FirstVisibleDay.Date), ctlrID)

            Dim DayDrawFilter As Infragistics.Win.IUIElementDrawFilter
            DayDrawFilter = New DayDrawFilter(_dataSource)
            UltraMonthViewSingle1.DrawFilter = DayDrawFilter

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing means single-controller mode. It is set by the array overload of
    ''' GetDataSourceForDateRange, not by Initialize.
    ''' </summary>
    Private _ctlrIDs() As Integer

    ''' <summary>
    ''' Multi-controller setup. _controllerID keeps any earlier value, and _ctlrIDs is assigned
    ''' inside the array query before the database is opened.
    ''' </summary>
    Public Sub Initialize(ByVal dtVal As Date, ByVal tblName As String, ByVal dateField As String, ByVal ctlrIDs() As Integer)
        Try
            _tableName = tblName
            _dateField = dateField

            _dataSource = GetDataSourceForDateRange(UltraMonthViewSingle1.FirstVisibleDay.Date, DateAdd(DateInterval.Month, 1, UltraMonthViewSingle1.FirstVisibleDay.Date), ctlrIDs)

            Dim DayDrawFilter As Infragistics.Win.IUIElementDrawFilter
            DayDrawFilter = New DayDrawFilter(_dataSource)
            UltraMonthViewSingle1.DrawFilter = DayDrawFilter

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one controller's data for the window. CommReports returns every report in range as
    ''' CommTransmissionReports with no controller filter. The other three tables return a DataTable
    ''' of distinct date and controller pairs. Any other table name, an empty result or a handled
    ''' exception ends in Exit Function or falls off the end, which returns Nothing.
    ''' </summary>
    Private Function GetDataSourceForDateRange(ByVal dtStart As Date, ByVal dtEnd As Date, ByVal ctlrID As Integer) As Object

        Dim SQL As SqlCommand
        Dim trans As New mdlDeclarations.CommTransmissionReports
        Dim dtSource As New DataTable

        ' Both bounds are cut to midnight with .Date and sent as text in the current UI culture's
        ' sortable pattern. The end bound therefore stands for the start of its day, not the end.
        Dim startDate As String = Format(dtStart.Date, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
        Dim endDate As String = Format(dtEnd.Date, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)

        Try
            Using cn As New SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                Using cmd As New SqlCommand
                    If cn.State = ConnectionState.Closed Then cn.Open()
                    If _tableName = "CommReports" Then
                        ' The table and column names are concatenated into the text, while the
                        ' dates and IDs are sent as parameters.
                        SQL = New SqlCommand("Select * from " & _tableName & " where " & _dateField & " >= @startDate and  " & _dateField & " <= @endDate")
                        SQL.Parameters.AddWithValue("@startDate", startDate)
                        SQL.Parameters.AddWithValue("@endDate", endDate)
                        SQL.Connection = cn
                        SQL.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        Dim da As New SqlDataAdapter(SQL)
                        Using da
                            da.Fill(dtSource)
                        End Using

                        If dtSource IsNot Nothing AndAlso dtSource.Rows.Count > 0 Then
                            For Each r As DataRow In dtSource.Rows
                                Dim rpt As New mdlDeclarations.CommTransmissionReport
                                ' Each column is assigned straight from the row. A column that is
                                ' missing or cannot convert throws, the exception goes to the
                                ' Catch, and the function returns Nothing.
                                rpt.ID = r("ID")
                                rpt.ReportDate = r("ReportDate")
                                rpt.ReportTime = r("ReportTime")
                                rpt.Description = r("Description")
                                rpt.TransmissionType = r("TransmissionType")
                                trans.Add(rpt)
                            Next
                            Return trans
                        End If
                    ElseIf _tableName = "ACCFlowDetailPoints" Then
                        ' DISTINCT returns one row per report date and controller, which is all
                        ' the day drawing needs here.
                        SQL = New SqlCommand("Select distinct ReportDate,Controllerid from " & _tableName & " where " & _dateField & " >= @startDate and  " & _dateField & " <= @endDate and ControllerID = @ctlrID")
                        SQL.Parameters.AddWithValue("@startDate", startDate)
                        SQL.Parameters.AddWithValue("@endDate", endDate)
                        SQL.Parameters.AddWithValue("@ctlrID", ctlrID)
                        SQL.Connection = cn
                        SQL.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        Dim da As New SqlDataAdapter(SQL)
                        Using da
                            da.Fill(dtSource)
                        End Using
                        ' Setting TableName labels the result with the table it came from.
                        dtSource.TableName = "ACCFlowDetailPoints"

                        If dtSource IsNot Nothing AndAlso dtSource.Rows.Count > 0 Then
                            Return dtSource
                        End If
                    ElseIf _tableName = "ACCControllerLevelFlowHistories" Then
                        SQL = New SqlCommand("Select distinct CommDate,Controllerid from " & _tableName & " where " & _dateField & " >= @startDate and  " & _dateField & " <= @endDate and ControllerID = @ctlrID")
                        SQL.Parameters.AddWithValue("@startDate", startDate)
                        SQL.Parameters.AddWithValue("@endDate", endDate)
                        SQL.Parameters.AddWithValue("@ctlrID", ctlrID)
                        SQL.Connection = cn
                        SQL.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        Dim da As New SqlDataAdapter(SQL)
                        Using da
                            da.Fill(dtSource)
                        End Using
                        dtSource.TableName = "ACCFlowDetailPoints"

                        If dtSource IsNot Nothing AndAlso dtSource.Rows.Count > 0 Then
                            Return dtSource
                        End If
                    ElseIf _tableName = "ACCFlowTotals" Then
                        SQL = New SqlCommand("Select distinct CommDate,Controllerid from " & _tableName & " where " & _dateField & " >= @startDate and  " & _dateField & " <= @endDate and ControllerID = @ctlrID")
                        SQL.Parameters.AddWithValue("@startDate", startDate)
                        SQL.Parameters.AddWithValue("@endDate", endDate)
                        SQL.Parameters.AddWithValue("@ctlrID", ctlrID)
                        SQL.Connection = cn
                        SQL.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        Dim da As New SqlDataAdapter(SQL)
                        Using da
                            da.Fill(dtSource)
                        End Using
                        dtSource.TableName = "ACCFlowTotals"

                        If dtSource IsNot Nothing AndAlso dtSource.Rows.Count > 0 Then
                            Return dtSource
                        End If
                    End If
                    ' This is reached when no table name matched or the query returned no rows,
                    ' and it returns Nothing.
                    Exit Function
                End Using
            End Using
        Catch ex As Exception
            ' If HandleException returns, execution leaves through Finally and the function
            ' returns Nothing.
            _ex.HandleException(ex, True)
        Finally
            ' SQL stays Nothing when no branch ran or a failure happened before a command was
            ' created, so it is checked before Dispose.
            Try
                If SQL IsNot Nothing Then
                    SQL.Dispose()
                End If
            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Multi-controller version of the query above. Each ID becomes an OR term in a bracketed
    ''' filter.
    ''' </summary>
    Private Function GetDataSourceForDateRange(ByVal dtStart As Date, ByVal dtEnd As Date, ByVal ctlrIDs() As Integer) As Object

        Dim SQL As SqlCommand
        Dim trans As New mdlDeclarations.CommTransmissionReports
        Dim dtSource As New DataTable

        Dim startDate As String = Format(dtStart.Date, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
        Dim endDate As String = Format(dtEnd.Date, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
        Dim ctlrFilter As String
        Dim strAry As New List(Of String)

        Try
            ' For IDs {5, 9} this builds " and (ControllerID = @ctlr0 or ControllerID = @ctlr1) ",
            ' and AddControllerParameters later binds 5 and 9 to those names. An empty array gives
            ' " and () ", so the three flow queries throw and end in the Catch. A Nothing array
            ' throws here, before _ctlrIDs is assigned.
            For i As Integer = 0 To ctlrIDs.Length - 1
                strAry.Add("ControllerID = @ctlr" & i.ToString)
            Next
            ctlrFilter = " and (" & Join(strAry.ToArray, " or ")
            ctlrFilter = ctlrFilter & ") "
            ' Storing the array here is what makes later reloads choose this overload.
            _ctlrIDs = ctlrIDs

            Using cn As New SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                Using cmd As New SqlCommand
                    If cn.State = ConnectionState.Closed Then cn.Open()
                    ' As in the single-ID version, CommReports ignores the controller filter.
                    If _tableName = "CommReports" Then
                        SQL = New SqlCommand("Select * from " & _tableName & " where " & _dateField & " >= @startDate and  " & _dateField & " <= @endDate")
                        SQL.Parameters.AddWithValue("@startDate", startDate)
                        SQL.Parameters.AddWithValue("@endDate", endDate)
                        SQL.Connection = cn
                        SQL.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        Dim da As New SqlDataAdapter(SQL)
                        Using da
                            da.Fill(dtSource)
                        End Using

                        If dtSource IsNot Nothing AndAlso dtSource.Rows.Count > 0 Then
                            For Each r As DataRow In dtSource.Rows
                                Dim rpt As New mdlDeclarations.CommTransmissionReport
                                rpt.ID = r("ID")
                                rpt.ReportDate = r("ReportDate")
                                rpt.ReportTime = r("ReportTime")
                                rpt.Description = r("Description")
                                rpt.TransmissionType = r("TransmissionType")
                                trans.Add(rpt)
                            Next
                            Return trans
                        End If
                    ElseIf _tableName = "ACCFlowDetailPoints" Then
                        SQL = New SqlCommand("Select distinct ReportDate,Controllerid from " & _tableName & " where " & _dateField & " >= @startDate and  " & _dateField & " <= @endDate " & ctlrFilter)
                        SQL.Parameters.AddWithValue("@startDate", startDate)
                        SQL.Parameters.AddWithValue("@endDate", endDate)
                        ' The parameter names must match the @ctlrN names built in the loop above.
                        ' Both use index i from 0 to Length - 1.
                        AddControllerParameters(SQL, ctlrIDs)
                        SQL.Connection = cn
                        SQL.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        Dim da As New SqlDataAdapter(SQL)
                        Using da
                            da.Fill(dtSource)
                        End Using
                        dtSource.TableName = "ACCFlowDetailPoints"
                        If dtSource IsNot Nothing AndAlso dtSource.Rows.Count > 0 Then
                            Return dtSource
                        End If
                    ElseIf _tableName = "ACCControllerLevelFlowHistories" Then
                        SQL = New SqlCommand("Select distinct CommDate, Controllerid from " & _tableName & " where " & _dateField & " >= @startDate and  " & _dateField & " <= @endDate " & ctlrFilter)
                        SQL.Parameters.AddWithValue("@startDate", startDate)
                        SQL.Parameters.AddWithValue("@endDate", endDate)
                        AddControllerParameters(SQL, ctlrIDs)
                        SQL.Connection = cn
                        SQL.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        Dim da As New SqlDataAdapter(SQL)
                        Using da
                            da.Fill(dtSource)
                        End Using
                        dtSource.TableName = "ACCControllerLevelFlowHistories"
                        If dtSource IsNot Nothing AndAlso dtSource.Rows.Count > 0 Then
                            Return dtSource
                        End If
                    ElseIf _tableName = "ACCFlowTotals" Then
                        SQL = New SqlCommand("Select distinct CommDate, Controllerid from " & _tableName & " where " & _dateField & " >= @startDate and  " & _dateField & " <= @endDate " & ctlrFilter)
                        SQL.Parameters.AddWithValue("@startDate", startDate)
                        SQL.Parameters.AddWithValue("@endDate", endDate)
                        AddControllerParameters(SQL, ctlrIDs)
                        SQL.Connection = cn
                        SQL.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        Dim da As New SqlDataAdapter(SQL)
                        Using da
                            da.Fill(dtSource)
                        End Using

                        dtSource.TableName = "ACCFlowTotals"
                        If dtSource IsNot Nothing AndAlso dtSource.Rows.Count > 0 Then
                            Return dtSource
                        End If
                    End If
                    Exit Function
                End Using
            End Using
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try
                If SQL IsNot Nothing Then
                    SQL.Dispose()
                End If
            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try
        End Try

    End Function

    Private Sub AddControllerParameters(ByVal cmd As SqlCommand, ByVal ctlrIDs() As Integer)
        For i As Integer = 0 To ctlrIDs.Length - 1
            cmd.Parameters.AddWithValue("@ctlr" & i.ToString, ctlrIDs(i))
        Next
    End Sub

    Private Sub _calInfo_AfterActiveDayChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinSchedule.AfterActiveDayChangedEventArgs) Handles _calInfo.AfterActiveDayChanged
        Try
            ' The event is raised before the reload, so listeners get the new date even when the
            ' reload fails.
            RaiseEvent PostActiveDay(Me, e.Day.Date)

            'Get data source for entire month
            If _ctlrIDs Is Nothing Then
                ' As in the other handlers, the Catch below passes a failure here to _ex.
                _dataSource = GetDataSourceForDateRange(UltraMonthViewSingle1.FirstVisibleDay.Date, DateAdd(DateInterval.Month, 1, UltraMonthViewSingle1.FirstVisibleDay.Date), _controllerID)
            Else
                ' The window is taken from the first visible day, not from e.Day, so a new active
                ' day within the same view reloads the same range.
                _dataSource = GetDataSourceForDateRange(UltraMonthViewSingle1.FirstVisibleDay.Date, DateAdd(DateInterval.Month, 1, UltraMonthViewSingle1.FirstVisibleDay.Date), _ctlrIDs)
            End If

            Dim DayDrawFilter As Infragistics.Win.IUIElementDrawFilter
            DayDrawFilter = New DayDrawFilter(_dataSource)
            UltraMonthViewSingle1.DrawFilter = DayDrawFilter
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

    Private Sub _calInfo_BeforeDisplayAppointmentDialog(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinSchedule.DisplayAppointmentDialogEventArgs) Handles _calInfo.BeforeDisplayAppointmentDialog
        Try
            ' The appointment is locked and the dialog is cancelled, so no appointment dialog
            ' opens from this view.
            e.Appointment.Locked = True
            e.Cancel = True
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

#End Region 'Subs & Functions

End Class
