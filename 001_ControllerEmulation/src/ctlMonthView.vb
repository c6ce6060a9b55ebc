' A month calendar control that shows six weeks of day cells, moves between months, and marks the
' days that have flow data from a controller. DateChange is the central path: it shifts
' ControlDate, which is capped at MaxDate, and finds the Sunday on or before the first of the
' month. It stores that Sunday and the month in shared ctlSingleDay settings, refreshes the cells
' through day1, then flags each cell whose date matches a returned data point. The Prior and Next
' buttons, the today label, GotoToday and GotoSpecificDate all reach DateChange, and cell clicks
' are raised again as DayCellClicked.
#Region "Using statements"
Option Explicit On 
Imports L337Toolkit
Imports System.ComponentModel
Imports SharedLib.ACCFlowDataPoints
Imports System.Windows.Forms
Imports System.Drawing
Imports SharedLib
#End Region

Public Class ctlMonthView
    Inherits System.Windows.Forms.UserControl


#Region "Variable Declarations"
    'array of day(single day) controls
    Private _days(41) As ctlSingleDay

    ''' <summary>
    ''' The default limit is one month after the control is created; the ControlDate setter caps
    ''' every assignment at this value.
    ''' </summary>
    Private _maxCalendarDate As Date = Now.AddMonths(1)
#End Region

    Public Event DateChanged(ByVal sender As Object, ByVal newDate As Date)
    Public Event DayCellClicked(ByVal sender As Object)

    Private _unexpectedExceptionHandler As New UnexpectedExceptionHandler("ctlMonthView")

    Public Sub New()
        InitializeComponent()

        Try

            'array of day(single day) controls
            _days(0) = day1
            _days(1) = day2
            _days(2) = day3
            _days(3) = day4
            _days(4) = day5
            _days(5) = day6
            _days(6) = day7
            _days(7) = day8
            _days(8) = day9
            _days(9) = day10
            _days(10) = day11
            _days(11) = day12
            _days(12) = day13
            _days(13) = day14
            _days(14) = day15
            _days(15) = day16
            _days(16) = day17
            _days(17) = day18
            _days(18) = day19
            _days(19) = day20
            _days(20) = day21
            _days(21) = day22
            _days(22) = day23
            _days(23) = day24
            _days(24) = day25
            _days(25) = day26
            _days(26) = day27
            _days(27) = day28
            _days(28) = day29
            _days(29) = day30
            _days(30) = day31
            _days(31) = day32
            _days(32) = day33
            _days(33) = day34
            _days(34) = day35
            _days(35) = day36
            _days(36) = day37
            _days(37) = day38
            _days(38) = day39
            _days(39) = day40
            _days(40) = day41
            _days(41) = day42

        Dim dt As Date = DateValue(Now)
        Me.lblYesterday.Text = dt.ToLongDateString

            For Each d As ctlSingleDay In _days
                AddHandler d.CellClicked, AddressOf CellClicked
            Next

            'setup default properties for the single day controls
            ctlSingleDay.ParentMonthView = Me

            'set controls double-buffered
            EnableDoubleBuffering()

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try
    End Sub

    'set double-buffering to reduce flicker
    Public Sub EnableDoubleBuffering()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        UpdateStyles()
    End Sub

    Private Sub CellClicked(ByVal s As Object)
        Try

            RaiseEvent DayCellClicked(s)

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Returns the internal array itself, not a copy, so a caller that replaces an entry changes
    ''' what this control loops over.
    ''' </summary>
    Public ReadOnly Property Days() As ctlSingleDay()
        Get
            Return _days
        End Get
    End Property

    Private _controller As IController
    Public Property Controller() As IController
        Get
            Return _controller
        End Get
        Set(ByVal Value As IController)
            _controller = Value
        End Set
    End Property

    ''' <summary>
    ''' Compares whole Date values, time included, so a dateVal that carries a time of day matches
    ''' no cell, unlike DateChange, which strips times with DateValue.
    ''' </summary>
    Public Sub FlagDayForData(ByVal dateVal As Date)
        Try

            For Each day As ctlSingleDay In _days
                If day.DisplayDate = dateVal Then
                    day.HasData = True
                End If
            Next

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try
    End Sub

    Public Sub GotoSpecificDate(ByVal dtVal As Date)

        Try

            Dim dt As Date = DateValue(dtVal)
            Me.ControlDate = dt
            ' An amount of zero rebuilds the grid for the new ControlDate without moving months.
            ' If dtVal is later than MaxDate, the grid shows MaxDate's month instead.
            Me.DateChange(0)
            'this conditional coded to catch a bug that was killing the
            'app when users hit the browser BACK button
            For Each day As ctlSingleDay In _days
                If DateValue(day.DisplayDate) = DateValue(dt) Then
                    day.SimumlateClick()
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    Public Sub GotoToday()

        Try

            Dim dt As Date = DateValue(Now)
            Me.ControlDate = dt
            Me.DateChange(0)
            'this conditional coded to catch a bug that was killing the
            'app when users hit the browser BACK button
            For Each day As ctlSingleDay In _days
                If DateValue(day.DisplayDate) = DateValue(dt) Then
                    day.SimumlateClick()
                End If
            Next

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try

    End Sub

    Public Sub ResetHasData()
        Try

            ' Acts through the first cell only, the same way DateChange resets the cells.
            day1.ClearHasDataFlag()

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try
    End Sub

    Public Sub UpdateAll()
        Try

            day1.UpdateAll()

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try
    End Sub

    Public Property MaxDate() As Date
        Get
            Return Me._maxCalendarDate
        End Get
        Set(ByVal Value As Date)
            Me._maxCalendarDate = Value
        End Set
    End Property

    ''' <summary>
    ''' amount is a number of months and may be negative.
    ''' </summary>
    Public Sub DateChange(ByVal amount As Integer)

        Dim dtFirstDayOfMonthWEEK As Date
        Dim alFlowData As ArrayList

        Try

            ' AddMonths keeps the day where it can, so the 31st moved into a 30-day month becomes
            ' the 30th. The setter then caps the result, so pressing Next past MaxDate stays in
            ' MaxDate's month.
            ControlDate = ControlDate.AddMonths(amount)
            Me.lblSelectedDay.Text = MonthName(Me.ControlDate.Month) & " " & Me.ControlDate.Year.ToString
            ' For example, if ControlDate is the 17th, subtracting 16 days gives the 1st. If the
            ' 1st is a Wednesday (DayOfWeek 3), the next line subtracts 3 more days and lands on
            ' the Sunday that becomes cell 0.
            dtFirstDayOfMonthWEEK = Me.ControlDate.AddDays(-1 * (Me.ControlDate.Day() - 1))
            dtFirstDayOfMonthWEEK = dtFirstDayOfMonthWEEK.AddDays(-1 * dtFirstDayOfMonthWEEK.DayOfWeek)

            If Not Me.Controller Is Nothing Then
                ' With no controller, alFlowData stays Nothing and the flagging loop below is
                ' skipped.
                alFlowData = CType(Me.Controller.GetFlowDetailsForMonth(Me.ControlDate), ArrayList)
            End If

            ' The shared start date and month are set before the cells are reset and updated, and
            ' both happen before the loop that reads each cell's DisplayDate.
            ctlSingleDay.ZeroDate = dtFirstDayOfMonthWEEK
            ctlSingleDay.ControlDate = Me.ControlDate
            Me.day1.ClearHasDataFlag()
            Me.day1.UpdateAll()

            If Not IsNothing(alFlowData) Then
                For Each s As SharedLib.ACCFlowDataPoints In alFlowData
                    For Each day As ctlSingleDay In Me._days
                        ' Every data point is checked against all 42 cells. If two points share a
                        ' date, the later one in the list becomes that cell's DataObject.
                        If DateValue(day.DisplayDate) = DateValue(s.RetrievalDate) Then
                            day.HasData = True
                            day.DataObject = s
                        End If
                    Next
                Next
            End If

            Me.Refresh()

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try
    End Sub

    Private _controlDate As Date
    Public Property ControlDate() As Date
        Get
            Return _controlDate
        End Get
        Set(ByVal Value As Date)
            ' Any date later than MaxDate is replaced by MaxDate itself.
            If Value > MaxDate Then
                _controlDate = MaxDate
            Else
                _controlDate = Value
            End If
        End Set
    End Property
#End Region

    Private Sub btnPrior_Click(ByVal s As System.Object, ByVal x As System.EventArgs) Handles btnPrior.Click
        Try

            Me.DateChange(-1)

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try
    End Sub


    Private Sub btnNext_Click(ByVal s As System.Object, ByVal x As System.EventArgs) Handles btnNext.Click
        Try

            Me.DateChange(1)

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try
    End Sub

    ''' <summary>
    ''' The label shows today's long date, set in the constructor, and a mouse press on it jumps the
    ''' calendar to today and selects that cell.
    ''' </summary>
    Private Sub lblYesterday_MouseDown(ByVal s As Object, ByVal x As System.Windows.Forms.MouseEventArgs) Handles lblYesterday.MouseDown
        Try

            Me.GotoToday()

        Catch ex As Exception

            _unexpectedExceptionHandler.HandleException(ex, False)

        End Try
    End Sub

End Class
