' Charts one controller's minute-by-minute flow for a chosen day from the ACCFlowDetailPoints
' table and asks the communication manager to fetch more flow detail from the controller.
' ShowDialog is the entry point: it stores the system and controller, selects the controller in
' the tree and lets Init set the date limits and month view. _selectedDate is the shared state
' that decides which day GenerateChartDataSource reads; the date picker, the month view, the tree
' selection and Load all set it. A retrieval runs from btnRetrieve_Click to GetFlowPoints, which
' queues a command on the manager. When the manager raises CommFinished,
' UpdateUIAfterGetFlowPoints moves to the UI thread, rebuilds the month view and redraws the
' chart.
Imports System.Threading
Imports ControllerEmulation


Public Class frmDisplayedFlowPoints

    ''' <summary>
    ''' Most handlers in the form report caught exceptions through this one shared handler.
    ''' AddACCFlowDetailPoint uses its own local handler instead.
    ''' </summary>
    Private _ex As New L337Toolkit.UnexpectedExceptionHandler("frmDisplayedFlowPoints")

    ''' <summary>
    ''' The controller is late-bound, so members such as controllerid and site are resolved at run
    ''' time. It stays Nothing until SetProperties or a tree selection sets it, and Init and
    ''' GenerateChartDataSource exit early while it is Nothing.
    ''' </summary>
    Private _controller As Object
    Private _systemObject As Object
    ''' <summary>
    ''' This is the day GenerateChartDataSource queries. Only its date part reaches the SQL
    ''' parameter, so a time carried in from the picker has no effect.
    ''' </summary>
    Private _selectedDate As DateTime
    Private _datasource As Object
    ''' <summary>
    ''' Holds the last day chosen through the month view, the tree or Load.
    ''' DateTimePicker2_ValueChanged copies it back into _selectedDate.
    ''' </summary>
    Private _currentDate As Date = DateAndTime.Now.Date
    ''' <summary>
    ''' The field is declared WithEvents so that _comMGR_CommFinished is wired to whichever manager
    ''' the ComMGR setter assigns.
    ''' </summary>
    Private WithEvents _comMGR As CommunicationManager
    ''' <summary>
    ''' Holds the arguments of the latest retrieval. CommFinished refreshes the UI only while this
    ''' is non-Nothing.
    ''' </summary>
    Private _args As SharedLib.ACCDetailFlowArguments
    ''' <summary>
    ''' CommFinished uses this lock with TryEnter, so a finish notification that overlaps a running
    ''' refresh is skipped rather than queued.
    ''' </summary>
    Private _lock As Object = New Object()

    Public Event ExecuteGetFlowPoints( _
                ByVal sender As Object, _
                ByVal obj As Object, _
                ByVal args As SharedLib.ACCDetailFlowArguments, _
                ByVal priam As Object, _
                ByVal refDel As RefreshFlowDetailForm)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Try
            ' This stops future dates from being picked even if Init later exits early because no
            ' controller is set.
            DateTimePicker1.MaxDate = Now.Date
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The setter casts to CommunicationManager, so assigning any other ICommServer implementation
    ''' throws InvalidCastException.
    ''' </summary>
    Public Property ComMGR() As ICommServer
        Get
            Return _comMGR
        End Get
        Set(ByVal value As ICommServer)
            _comMGR = CType(value, CommunicationManager)
        End Set
    End Property

    Protected Property Controller() As Object
        Get
            Return _controller
        End Get
        Set(ByVal value As Object)
            _controller = value
        End Set
    End Property

    Protected Property SystemObject() As Object
        Get
            Return _systemObject
        End Get
        Set(ByVal value As Object)
            _systemObject = value
        End Set
    End Property

    Private Sub Init()
        Try
            If _controller Is Nothing Then Exit Sub

            ' The picker range runs from today back 29 days, which is 30 days counting today. This
            ' matches udDays.Maximum of 30 below.
            DateTimePicker1.MaxDate = DateValue(Now)
            DateTimePicker1.MinDate = DateValue(Now.AddDays(-29))

            _selectedDate = DateValue(Now)

            CtlCommReportMonthView1.UltraMonthViewSingle1.CalendarInfo.MaxDate = DateTime.Now

            ' The month view gets the flow-detail table, its date column and this controller's ID.
            ' The same call is repeated when the controller changes and after a retrieval
            ' finishes.
            CtlCommReportMonthView1.Initialize(Now.Date, "ACCFlowDetailPoints", "ReportDate", _controller.controllerid)
            CtlCommReportMonthView1.ScrollDayIntoView(Now.Date)
            udDays.DecimalPlaces = 0
            udDays.Increment = 1
            udDays.Maximum = 30


        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The form is shown only when sys implements ISystemDevice; otherwise the call returns without
    ''' showing anything. SetProperties runs before MyBase.ShowDialog, so _controller is already set
    ''' when Load draws the first chart.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal sys As Object, ByVal ctlr As IController)
        If TypeOf sys Is mdlDeclarations.ISystemDevice Then
            Me.SetProperties(sys, ctlr)
            Me.ComMGR = sys.ComMGR
            MyBase.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' The controller must be stored before Init runs, because Init exits when _controller is
    ''' Nothing.
    ''' </summary>
    Private Sub SetProperties(ByVal sys As ISystem, ByVal ctlr As IController)
        Try
            Controller = ctlr
            Me.SystemObject = sys

            CtlSystemTreeView1.System_IMMS = sys
            CtlSystemTreeView1.SelectNode(ctlr)
            Init()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only controller selections are handled. Both dates reset to today, the chart is redrawn, and
    ''' then the picker and month view are re-pointed at the new controller. The inner Try keeps a
    ''' failure there from reaching the outer handler.
    ''' </summary>
    Private Sub CtlSystemTreeView1_SelectedTypeChanged(ByVal sender As Object, _
                                                              ByVal newSelect As SharedLib.IMMSCommandType_e) _
                                                              Handles CtlSystemTreeView1.SelectedTypeChanged
        Try
            If newSelect = SharedLib.IMMSCommandType_e.Controller_e Then
                Controller = CType(sender, ControllerEmulation.ctlSystemTreeView).SelectedController
                Dim dt As Date = DateAndTime.Now.Date
                _currentDate = dt
                _selectedDate = dt

                Call GenerateChartDataSource()
                Try
                    DateTimePicker1.Value = dt.Date
                    CtlCommReportMonthView1.Initialize(Now.Date, "ACCFlowDetailPoints", "ReportDate", _controller.ControllerID)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Property DataSource() As Object
        Get
            Return _datasource
        End Get
        Set(ByVal value As Object)
            _datasource = value
        End Set
    End Property

    ''' <summary>
    ''' Reads up to 1440 per-minute rows for _selectedDate and the current controller, scales them
    ''' to the system's flow unit and binds them to the chart. The Y axis runs from 0 up to a
    ''' rounded maximum. Any failure, such as a database error, goes to the shared handler.
    ''' </summary>
    Public Sub GenerateChartDataSource()
        If _controller Is Nothing Then Exit Sub
        Try
            Dim dt As DataTable
            Dim factor As Single = 1.0F

            Using _sqlConn As New System.Data.SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

                UltraChart1.EmptyChartText = I18n.GetString("FRMD_NOREPOR_340")

                ' Stored flow is treated as gallons per minute, because Gallons uses a factor of
                ' 1. For example, 10 is shown as 37.85 for Liters and about 2.27 for CubicMeters,
                ' which is per hour: 3.785 / 1000 * 60. Any other unit value keeps the factor at 1
                ' and leaves the label unchanged.
                Select Case CType(_controller.site.system.waterflowunit, FlowUnit_e)
                    Case FlowUnit_e.Gallons
                        factor = 1.0F
                        Me.lblUnitsVal.Text = UNITS_GPM
                    Case FlowUnit_e.Liters
                        factor = 3.785F
                        Me.lblUnitsVal.Text = UNITS_LPM
                    Case FlowUnit_e.CubicMeters
                        factor = 0.2271247F
                        Me.lblUnitsVal.Text = UNITS_M3PH
                End Select

                Dim sql As String
                ' Time is ReportDate plus MinuteVal minutes, so MinuteVal 90 on a given day plots
                ' at 01:30. TOP 1440 caps the rows returned for one day.
                sql = "Select TOP 1440 DATEADD(mi,minuteval,[ReportDate]) as [Time], (" & _
                                            "Flow * @Factor) as Flow " & _
                                            "from ACCFlowDetailPoints where controllerid = @ControllerID and reportdate = @ReportDate order by minuteval"

                Using _sqlCmd As New SqlClient.SqlCommand(sql, _sqlConn)
                    _sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    _sqlCmd.Parameters.AddWithValue("@Factor", factor)
                    _sqlCmd.Parameters.AddWithValue("@ControllerID", _controller.controllerid)
                    _sqlCmd.Parameters.AddWithValue("@ReportDate", _selectedDate.Date)
                    Using _sqlAdapt As New SqlClient.SqlDataAdapter(_sqlCmd)

                        dt = New DataTable("ACCFlowDetailPoints")
                        _sqlAdapt.Fill(dt)
                    End Using
                End Using

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then

                        ' Despite its name, this is the largest scaled Flow for the day, and it
                        ' sets the top of the Y axis. If every Flow is null, the conversion throws
                        ' and the catch below handles it.
                        Dim MaxMinutes As Double = dt.Compute("MAX(Flow)", "")

                        UltraChart1.Data.SwapRowsAndColumns = True
                        UltraChart1.Data.IncludeColumn(0, False)

                        Dim s(dt.Rows.Count - 1) As String

                        ' A line needs at least two points, so a single row is drawn as a point
                        ' chart.
                        If dt.Rows.Count < 2 Then
                            UltraChart1.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.PointChart
                        Else
                            UltraChart1.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart
                            UltraChart1.LineChart.TreatDateTimeAsString = False
                            UltraChart1.AreaChart.TreatDateTimeAsString = False
                        End If

                        'Set X-Axis Numbering style           
                        UltraChart1.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
                        UltraChart1.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart

                        UltraChart1.DataSource = dt
                        ' X labels use the current culture's short time pattern, so MinuteVal 90
                        ' shows as that culture's form of 01:30.
                        Dim shorttimepat = New System.Globalization.CultureInfo(Thread.CurrentThread.CurrentCulture.Name).DateTimeFormat.ShortTimePattern
                        UltraChart1.Axis.X.Labels.ItemFormatString = "<DATA_VALUE:" & shorttimepat & ">"
                        ' A custom range fixes the Y axis at 0 to GetMaxRange of the day's peak
                        ' rather than letting the chart pick its own bounds.
                        UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom

                        UltraChart1.Axis.Y.RangeMin = 0.0
                        UltraChart1.Axis.Y.RangeMax = GetMaxRange(MaxMinutes)
                    Else
                        ' Unbinding the chart when there are no rows keeps the previously shown
                        ' day from staying on screen.
                        UltraChart1.DataSource = Nothing
                    End If
                Else
                    UltraChart1.DataSource = Nothing
                End If
            End Using

            ' DataBind runs after the connection is released, and it runs for both the filled and
            ' the empty case.
            UltraChart1.DataBind()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rounds the peak up to the next multiple of 10, 100, 1000 or 10000, choosing the step by
    ''' magnitude; anything below 10 gives 10. The cast to Long rounds rather than truncates: 347.2
    ''' becomes 347, so the result is 400, and 999.6 becomes 1000 in the hundreds branch, giving
    ''' 1100. An exact 300 also gives 400. If the product does not fit an Integer, the handler is
    ''' called and the function returns 0.
    ''' </summary>
    Private Function GetMaxRange(ByVal DataMax As Double) As Integer
        Try
            If DataMax >= 10000 Then
                Return ((CType(DataMax, Long) \ 10000) + 1) * 10000
            ElseIf DataMax >= 1000 Then
                Return ((CType(DataMax, Long) \ 1000) + 1) * 1000
            ElseIf DataMax >= 100 Then
                Return ((CType(DataMax, Long) \ 100) + 1) * 100
            ElseIf DataMax >= 10 Then
                Return ((CType(DataMax, Long) \ 10) + 1) * 10
            End If
            Return 10
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns True, boxed as an Object, when it completes. It returns False after reporting an
    ''' exception through its own local handler.
    ''' </summary>
    Public Function AddACCFlowDetailPoint(ByRef conn As SqlClient.SqlConnection, ByRef ctl As Object, ByRef fp As ControllerEmulation.SharedLib.FlowPoint, Optional ByVal isTransferring As Boolean = False) As Object
        Dim ex As New L337Toolkit.UnexpectedExceptionHandler("AddACCFlowDetailPoint")
        Dim _sqlCmd As New SqlClient.SqlCommand

        Try
            Dim prams As DictionaryEntry
            If (Not prams.Value Is Nothing) Then
                Dim flowdatapoints As SharedLib.ACCFlowDataPoints = DirectCast(prams.Value, SharedLib.ACCFlowDataPoints)

                _sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                _sqlCmd.Connection = conn
                With _sqlCmd.Parameters
                    .Add(New SqlClient.SqlParameter("@Transferring", isTransferring))
                    .Add(New SqlClient.SqlParameter("@SiteID", ctl.Site.SiteID))
                    .Add(New SqlClient.SqlParameter("@ControllerID", ctl.ControllerID))

                    .Add(New SqlClient.SqlParameter("@Flow", fp.Flow))
                    .Add(New SqlClient.SqlParameter("@MinuteVal", fp.MinuteVal))
                    .Add(New SqlClient.SqlParameter("@ReportDate", flowdatapoints.RetrievalDate))
                End With

                _sqlCmd.CommandText = "spInsert_ACCFlowDetailPoint"
                _sqlCmd.CommandType = CommandType.StoredProcedure

                _sqlCmd.ExecuteNonQuery()

                ctl.DataStatus = SharedLib.DataStatus_e.SetAndForget
            End If
            _sqlCmd.Dispose()
            Return True
        Catch ex2 As Exception
            ex.HandleException(ex2, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces stored data for each retrieved day: first it deletes the controller's rows for
    ''' every day in the returned list, then it inserts each flow point. It acts only while the
    ''' manager's active command is a flow-detail retrieval. If no controller is set, the controller
    ''' and site IDs stay 0.
    ''' </summary>
    Private Sub WriteFlowDataPointsToDB(ByVal filename As String, ByVal args As SharedLib.ACCDetailFlowArguments)
        Try
            Dim controllerid As Integer
            Dim siteid As Integer
            Dim s As String
            Dim fp As New SharedLib.FlowPoint
            Dim dt As Date
            Dim dtnext As Date

            If Not _controller Is Nothing Then
                controllerid = _controller.controllerid
                siteid = _controller.site.SiteID
            End If

            If _comMGR.ActiveCommand Is Nothing OrElse _
                _comMGR.ActiveCommand.Action <> mdlDeclarations.CommActionType_e.ControllerGetFlowDetailData Then

                Exit Sub
            End If

            If Not _comMGR.ActiveCommand Is Nothing Then
                If _comMGR.ActiveCommand.Action = mdlDeclarations.CommActionType_e.ControllerGetFlowDetailData Then
                    Dim reclist As List(Of SharedLib.ACCFlowDataPoints)

                    reclist = _comMGR.ActiveCommand.ReturnData

                    If reclist.Count > 0 Then
                        For i As Integer = 0 To reclist.Count - 1
                            Using _sqlConn As New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                                Dim sql As String

                                If _sqlConn.State = ConnectionState.Closed Then
                                    _sqlConn.Open()
                                End If

                                dt = reclist(i).RetrievalDate.Date
                                ' The half-open range from midnight to the next midnight removes
                                ' every row on that day, whatever its time. A retrieval stamped
                                ' 14:05 deletes from 00:00 that day up to 00:00 the next day.
                                dtnext = DateAndTime.DateAdd(DateInterval.Day, 1.0, dt)
                                'need to delete all of these records for this day

                                sql = "DELETE FROM ACCFlowDetailPoints WHERE ReportDate >= @StartDate and ReportDate < @EndDate and ControllerID = @ControllerID"

                                Using _sqlComm As New SqlClient.SqlCommand(sql)
                                    _sqlComm.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                                    _sqlComm.Connection = _sqlConn
                                    _sqlComm.Parameters.AddWithValue("@StartDate", dt)
                                    _sqlComm.Parameters.AddWithValue("@EndDate", dtnext)
                                    _sqlComm.Parameters.AddWithValue("@ControllerID", controllerid)

                                    _sqlComm.CommandText = sql
                                    _sqlComm.ExecuteNonQuery()

                                End Using
                            End Using

                        Next
                    End If
                    If Not reclist Is Nothing AndAlso reclist.Count > 0 Then
                        ' Inserts use a single connection built from the system object's
                        ' connection string. The deletes above open one connection per day from
                        ' the application connection string.
                        Using _sqlConn As New SqlClient.SqlConnection(SystemObject.connectionstring)
                            If _sqlConn.State = ConnectionState.Closed Then
                                _sqlConn.Open()
                            End If
                            If reclist.Count > 0 Then
                                For i As Integer = 0 To reclist.Count - 1
                                    Dim flowpointcollection As SharedLib.ACCFlowDataPoints = reclist(i)
                                    Dim ctr As Integer = 0
                                    For Each val As SharedLib.FlowPoint In flowpointcollection
                                        fp = val
                                        s = "INSERT INTO ACCFlowDetailPoints (SiteID, ControllerID, Flow, MinuteVal, ReportDate) VALUES (" & _
                                            "@SiteID, @ControllerID, @Flow, @MinuteVal, @ReportDate)"

                                        Using sqlCmd As New SqlClient.SqlCommand(s)
                                            sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                                            sqlCmd.Connection = _sqlConn
                                            sqlCmd.Parameters.AddWithValue("@SiteID", siteid)
                                            sqlCmd.Parameters.AddWithValue("@ControllerID", controllerid)
                                            sqlCmd.Parameters.AddWithValue("@Flow", fp.Flow)
                                            sqlCmd.Parameters.AddWithValue("@MinuteVal", fp.MinuteVal)
                                            sqlCmd.Parameters.AddWithValue("@ReportDate", flowpointcollection.RetrievalDate)
                                            sqlCmd.ExecuteNonQuery()

                                            ctr += 1
                                            ' The loop ends once more than 1440 rows have been
                                            ' inserted for one collection; 1440 is the number of
                                            ' minutes in a day and the same cap the chart query
                                            ' uses.
                                            If ctr > 1440 Then Exit For 'something went very wrong here
                                        End Using
                                    Next
                                Next

                            End If
                        End Using
                    End If
                End If
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Range mode takes the day count from udDays with no single date, and single-day mode takes
    ''' one day from the picker. If neither option is checked, the arguments keep their defaults.
    ''' _args is set before the command starts, so CommFinished can see it.
    ''' </summary>
    Private Sub btnRetrieve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetrieve.Click
        Try
            _args = Nothing
            Dim args As New SharedLib.ACCDetailFlowArguments
            If opt31Days.Checked Then
                args.NumberOfDays = CInt(udDays.Value)
                args.SingleDate = Nothing
            ElseIf optDay.Checked Then
                args.NumberOfDays = 1
                args.SingleDate = DateTimePicker1.Value
            End If

            If chkOverwrite.Checked Then
                args.OverwriteExistingDays = True
            Else
                args.OverwriteExistingDays = False
            End If

            _args = args

            Call GetFlowPoints(args)

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Delegate Sub UIUpdater(ByVal args As SharedLib.ACCDetailFlowArguments)
    ''' <summary>
    ''' May be called from the manager's thread. It returns if the form is hidden or disposed;
    ''' otherwise it re-invokes itself on the UI thread, where Invoke blocks the caller until the
    ''' refresh is done. A cancelled communication leaves the view unchanged.
    ''' </summary>
    Private Sub UpdateUIAfterGetFlowPoints(ByVal args As SharedLib.ACCDetailFlowArguments)
        Try
            Try
                If Not Me.Visible Then Exit Sub
                If Me.IsDisposed Then Exit Sub
            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try
            If Me.InvokeRequired Then
                Me.Invoke(New UIUpdater(AddressOf UpdateUIAfterGetFlowPoints), New Object() {args})
                Exit Sub
            End If

            If Not _comMGR.ComCancelled Then
                If _controller Is Nothing Then Exit Sub
                CtlCommReportMonthView1.Initialize(Now.Date, "ACCFlowDetailPoints", "ReportDate", _controller.controllerid)
                CtlCommReportMonthView1.ScrollDayIntoView(DateTimePicker1.Value)
                Call GenerateChartDataSource()

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The command has to be assigned to ActiveCommand before ExecuteCommCommand runs, because the
    ''' manager and WriteFlowDataPointsToDB both read it from there.
    ''' </summary>
    Private Sub GetFlowPoints(ByVal args As SharedLib.ACCDetailFlowArguments)
        Try
            Dim comact As New mdlDeclarations.CommAction
            comact = New mdlDeclarations.CommAction
            comact.DevType = mdlDeclarations.DeviceType_e.ACCControllerType
            comact.Action = mdlDeclarations.CommActionType_e.ControllerGetFlowDetailData
            comact.DevRef = Controller
            comact.CmdData = args
            Me.ComMGR.ActiveCommand = comact
            Me.ComMGR.ExecuteCommCommand()

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            Me.Close()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only the units label is refreshed, based on the system object's flow unit; the chart is not
    ''' redrawn. Unit values outside the three cases leave the label unchanged.
    ''' </summary>
    Private Sub udPointInterval_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udPointInterval.ValueChanged
        Try
            If SystemObject Is Nothing Then Exit Sub
            Select Case CType(SystemObject.waterflowunit, FlowUnit_e)
                Case FlowUnit_e.Gallons
                    Me.lblUnitsVal.Text = UNITS_GPM
                Case FlowUnit_e.CubicMeters
                    Me.lblUnitsVal.Text = UNITS_M3PH
                Case FlowUnit_e.Liters
                    Me.lblUnitsVal.Text = UNITS_LPM
            End Select

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The chosen colour is stored with alpha 185 out of 255, about 73% opaque, to match the
    ''' default set in Load.
    ''' </summary>
    Private Sub btnPickFlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickFlowColor.Click
        Try
            If Me.ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                btnPickFlowColor.BackColor = Color.FromArgb(185, Me.ColorDialog1.Color)
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the whole clip area with a translucent copy of the button's colour, and disposes the
    ''' brush after each paint.
    ''' </summary>
    Private Sub btnPickFlowColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles btnPickFlowColor.Paint
        Try
            Dim sb As SolidBrush
            sb = New SolidBrush(Color.FromArgb(185, btnPickFlowColor.BackColor))
            e.Graphics.FillRectangle(sb, e.ClipRectangle)
            sb.Dispose()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Draws today's chart as soon as the form loads; SetProperties has already set the controller
    ''' by this point. Setting the picker can raise its ValueChanged, which selects the single-day
    ''' option.
    ''' </summary>
    Private Sub frmDisplayedFlowPoints_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            btnPickFlowColor.BackColor = Color.FromArgb(185, Color.Cyan)

            Dim dt As Date = DateAndTime.Now.Date
            _currentDate = dt
            _selectedDate = dt

            Call GenerateChartDataSource()
            Try
                DateTimePicker1.Value = dt.Date
            Catch ex As Exception

            End Try
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Entering the day count selects range mode, while changing the picker selects single-day
    ''' mode, so the retrieve mode follows the control last used.
    ''' </summary>
    Private Sub udDays_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles udDays.Enter
        Try
            opt31Days.Checked = True
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only records the day; the chart is redrawn from the month view or a tree selection, not from
    ''' here.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        Try
            optDay.Checked = True
            _selectedDate = DateTimePicker1.Value

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Can be raised off the UI thread. TryEnter drops this notification if a previous refresh
    ''' still holds the lock, and the lock stays held while the UI thread runs the refresh.
    ''' </summary>
    Private Sub _comMGR_CommFinished(ByVal sender As Object) Handles _comMGR.CommFinished
        Try
            If Not _args Is Nothing Then
                Dim lockTaken As Boolean = False
                Try
                    lockTaken = Monitor.TryEnter(_lock)
                    If lockTaken Then
                        UpdateUIAfterGetFlowPoints(_args)
                    End If
                Catch ex As Exception
                    _ex.HandleException(ex, True)
                Finally
                    If lockTaken Then Monitor.Exit(_lock)
                End Try
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing until the DataSource property has been set. It then puts _selectedDate back to
    ''' _currentDate and scrolls the month view to that day.
    ''' </summary>
    Private Sub DateTimePicker2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If _datasource Is Nothing Then Exit Sub
            _selectedDate = _currentDate
            CtlCommReportMonthView1.ScrollDayIntoView(_currentDate)

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the chart for the activated day first, then moves the picker to it. The inner Try
    ''' swallows the error raised when the day falls outside the picker's 30-day range, so the chart
    ''' still shows.
    ''' </summary>
    Private Sub CtlCommReportMonthView1_PostActiveDay(ByVal sender As Object, ByVal dtVal As Date) Handles CtlCommReportMonthView1.PostActiveDay
        Try
            _currentDate = dtVal
            _selectedDate = dtVal
            Call GenerateChartDataSource()
            Try
                DateTimePicker1.Value = dtVal.Date
            Catch ex As Exception

            End Try
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Scrolls today into view before making it the active day in the month view.
    ''' </summary>
    Private Sub btnToday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToday.Click
        Try
            CtlCommReportMonthView1.ScrollDayIntoView(DateAndTime.Now.Date)
            CtlCommReportMonthView1.UltraMonthViewSingle1.CalendarInfo.ActiveDay = CtlCommReportMonthView1.UltraMonthViewSingle1.CalendarInfo.GetDay(DateAndTime.Now.Date, True)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the chart's invalid-data message with the same localized no-report text, in blue,
    ''' centred, at a fixed 14-point size because best-fit sizing is switched off.
    ''' </summary>
    Private Sub UltraChart1_InvalidDataReceived(sender As Object, e As Infragistics.UltraChart.Shared.Events.ChartDataInvalidEventArgs) Handles UltraChart1.InvalidDataReceived

        Try

            e.Text = I18n.GetString("FRMD_NOREPOR_340")
            e.LabelStyle.FontColor = Color.Blue
            e.LabelStyle.Font = New Font(I18n.GetString("FNT_FAMILY_ARIAL_3"), 14, I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Point)

            e.LabelStyle.HorizontalAlign = StringAlignment.Center
            e.LabelStyle.VerticalAlign = StringAlignment.Center

            e.LabelStyle.FontSizeBestFit = False

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub
End Class
