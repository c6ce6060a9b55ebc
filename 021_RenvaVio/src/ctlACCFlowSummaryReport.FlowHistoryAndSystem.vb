' Builds and refreshes a flow summary report for the ACC controllers chosen in a tree of one
' system's sites and controllers. Setting SystemObject runs ChangeSystem, which rebuilds the tree,
' shows the system's flow unit through UpdateFlowUnitLabel and refreshes the report. The
' PostActiveDay handler calls GetMarkedController, then either loads each marked controller's flow
' histories for one day or runs a date-range query over ACCFlowTotals and draws the result with
' SetupFlowTotalsChart. The handler leaves the first marked controller, the joined controller
' names and whether data was found in fields that ChangeSystem and the rest of the class read
' later.
Imports IMSCore.IMMSSQLDBAccess

Partial Public Class ctlACCFlowSummaryReport
    Inherits UserControl

    ''' <summary>
    ''' Set True when a controller's history loads or the range query returns rows. Only the range
    ''' path sets it back to False, and the single-day path never clears it.
    ''' </summary>
    Private _flowDataFound As Boolean
    ''' <summary>
    ''' Both tables are filled from the same range query. The chart table feeds
    ''' SetupFlowTotalsChart, and the grid table becomes the export and detail data source.
    ''' </summary>
    Private _rangeChartTable As DataTable
    Private _rangeGridTable As DataTable
    ''' <summary>
    ''' The month view is initialized with this date on both report paths, not with the day that was
    ''' passed in.
    ''' </summary>
    Private _reportDate As Date
    ''' <summary>
    ''' ChangeSystem compares this with AtControllersView, and on a match it also ticks the node of
    ''' the reselected first controller.
    ''' </summary>
    Private _openedFromSourceType As GenericCommManager.mdlDeclarations.ACCReportSourceType
    ''' <summary>
    ''' While this is False, ChangeSystem ticks the root and selects yesterday in the month view
    ''' instead of calling RefreshReport.
    ''' </summary>
    Private _systemInitialized As Boolean
    Private _controllerNames As String
    ''' <summary>
    ''' GetMarkedController replaces this list with its result each time it runs.
    ''' </summary>
    Private _markedControllers As New List(Of IMSCore.CoreFramework.ControllerBase)
    Private _firstMarkedController As IMSCore.CoreFramework.ControllerBase

    ''' <summary>
    ''' Handles a day chosen in the month view. One connection serves the whole handler, and
    ''' optReportSingleDay picks the path: per-controller histories for the day xDa, or one grouped
    ''' sum over the range from dtpStart to dtpEnd.
    ''' </summary>
    Private Sub CtlCommReportMonthView1_PostActiveDay(ByVal sender As Object, ByVal xDa As Date) Handles CtlCommReportMonthView1.PostActiveDay
        Try
            Dim currentController As IMSCore.CoreFramework.ACCController
            Dim currentProgram As IMSCore.CoreFramework.ProgramBase

            ' The connection is opened once and shared by every history load and by the range
            ' command. The Using block closes it on every exit, including the Exit Sub further
            ' down.
            Using conn As SqlClient.SqlConnection = New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                ' A newly created connection is Closed, so this always opens it.
                If conn.State = ConnectionState.Closed Then
                    conn.Open()
                End If

                Dim accControllers As List(Of IMSCore.CoreFramework.ControllerBase)
                Dim ctlrIDList As List(Of Integer)

                ' This call also sets MarkedForFlowSummary True or False on every controller in
                ' the tree.
                accControllers = GetMarkedController()

                ctlrIDList = New List(Of Integer)

                ' The IDs keep the order of the marked list, which is site by site in tree order,
                ' and the @ctlr parameters are numbered in this order.
                For Each objControllerBase As IMSCore.CoreFramework.ControllerBase In accControllers
                    ctlrIDList.Add(objControllerBase.ControllerID)
                Next

                If accControllers.Count > 0 Then
                    ' The first marked controller is kept in _firstMarkedController. Its system supplies the flow unit
                    ' for range reports, and ChangeSystem reselects it.
                    _firstMarkedController = accControllers.Item(0)
                    m_ReportCurrentController = _firstMarkedController
                    m_ReportSingleController = accControllers

                    Try
                        _controllerNames = ""
                        ' Names are joined with ", " and no trailing separator. An exception part
                        ' way through leaves _controllerNames with the names joined so far.
                        For i As Integer = 0 To accControllers.Count - 1
                            ' For three controllers named A, B and C, the first two get a trailing
                            ' ", " and the last does not, which gives "A, B, C".
                            If i < accControllers.Count - 1 Then
                                _controllerNames &= accControllers.Item(i).FullName & ", "
                            Else
                                _controllerNames &= accControllers.Item(i).FullName

                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Else
                    ' Clearing the names here means an empty selection does not keep the previous
                    ' list of names.
                    _controllerNames = ""
                End If


                If Me.optReportSingleDay.Checked Then
                    ' When no controller is marked, -1 is passed in place of an ID array.
                    If ctlrIDList.Count = 0 Then
                        Me.CtlCommReportMonthView1.Initialize(_reportDate, "ACCControllerLevelFlowHistories", "CommDate", -1)
                    Else
                        Me.CtlCommReportMonthView1.Initialize(_reportDate, "ACCControllerLevelFlowHistories", "CommDate", ctlrIDList.ToArray)
                    End If
                    ' The list holds ControllerBase items and each one is converted to
                    ' ACCController as it is assigned to the loop variable.
                    For Each currentController In accControllers
                        ' On success the program, station and group histories load on the same
                        ' open connection, and _flowDataFound records that data exists.
                        If IMMSSQL2005DBAccess.GetACCControllerLevelFlowHistories(conn, currentController, xDa) Then
                            _flowDataFound = True

                            For Each currentProgram In currentController.ProgramsList

                                ' The program-level result is ignored, so every program in
                                ' ProgramsList is loaded whatever each call returns.
                                If IMMSSQL2005DBAccess.GetACCProgramLevelFlowHistories(conn, currentProgram, xDa) Then

                                End If

                            Next
                            '' 2013.03.20 - flow history
                            IMMSSQL2005DBAccess.GetACCStationLevelFlowHistories(conn, currentController, xDa)
                            ' The station-level and group-level histories load after all programs,
                            ' once per controller.
                            IMMSSQL2005DBAccess.GetACCSSGLevelFlowHistories(conn, currentController, xDa)
                        Else
                            ' When the controller-level load fails, all eight entries of
                            ' FlowTotalsOtherDay (indexes 0 to 7) are zeroed, so the controller
                            ' carries no totals from an earlier day.
                            currentController.FlowTotalsOtherDay(0) = 0.0F
                            currentController.FlowTotalsOtherDay(1) = 0.0F
                            currentController.FlowTotalsOtherDay(2) = 0.0F
                            currentController.FlowTotalsOtherDay(3) = 0.0F
                            currentController.FlowTotalsOtherDay(4) = 0.0F
                            currentController.FlowTotalsOtherDay(5) = 0.0F
                            currentController.FlowTotalsOtherDay(6) = 0.0F
                            currentController.FlowTotalsOtherDay(7) = 0.0F

                        End If
                    Next

                Else

                    ' The range path initializes the month view against ACCFlowTotals instead of
                    ' the controller-level history table.
                    If ctlrIDList.Count = 0 Then
                        Me.CtlCommReportMonthView1.Initialize(_reportDate, "ACCFlowTotals", "CommDate", -1)
                    Else
                        Me.CtlCommReportMonthView1.Initialize(_reportDate, "ACCFlowTotals", "CommDate", ctlrIDList.ToArray)
                    End If


                    Dim ctlrIDStringList As List(Of String)
                    ctlrIDStringList = New List(Of String)

                    ' With no controller marked the sub leaves here. The Using blocks still close
                    ' the connection, and the chart and _flowDataFound keep their previous state.
                    If ctlrIDList.Count = 0 Then
                        Exit Sub
                    Else

                        Dim sa() As Integer
                        sa = ctlrIDList.ToArray()
                        ' Each controller gets a numbered placeholder, not its ID in the text. The
                        ' IDs are bound as parameters further down with the same numbers.
                        For count As Integer = 0 To sa.Length() - 1
                            Dim strCount As String = count.ToString()
                            ctlrIDStringList.Add("ControllerID = @ctlr" & strCount)
                        Next

                    End If

                    ' For two controllers the clause is " and (ControllerID = @ctlr0 or
                    ' ControllerID = @ctlr1) ".
                    Dim whereClause As String = " and (" & Join(ctlrIDStringList.ToArray(), " or ")
                    whereClause &= ")" & " "

                    Dim flowRate As Double

                    Dim cmdText As String
                    Dim flowUnitType As ControllerEmulation.FlowUnit_e
                    Dim flowUnit As String

                    ' _firstMarkedController is always set at this point, because an empty controller list has already
                    ' left above. Its system's unit chooses both the factor and the unit name.
                    flowUnitType = _firstMarkedController.Site.System.WaterFlowUnit
                    ' There is no Case Else. Any other unit leaves flowRate at 0, and then every
                    ' summed Flow comes out as 0.
                    Select Case flowUnitType
                        Case ControllerEmulation.FlowUnit_e.GPM
                            flowRate = 1.0
                            flowUnit = "Gallons"
                        Case ControllerEmulation.FlowUnit_e.LPM
                            ' The LPM factor is liters per gallon, so a TotalFlow of 1000 gallons
                            ' charts as 3785.
                            flowRate = 3.785
                            flowUnit = "Liters"
                        Case ControllerEmulation.FlowUnit_e.CubicMeters
                            flowRate = 0.003785411784
                            flowUnit = "Cubic Meters"
                    End Select

                    ' Formatting with en-US keeps "." as the decimal separator in the SQL text. A
                    ' comma-decimal UI culture would otherwise write the GPM factor as "1,000000",
                    ' which is not valid SQL.
                    Dim culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
                    ' TotalFlow is in gallons, so the M3 factor is the size of one gallon in cubic
                    ' metres. Six decimals reach the SQL: it becomes 0.003785, so a TotalFlow of
                    ' 1000 charts as 3.785.
                    Dim flowString As String = String.Format(culture, "{0:0.000000}", flowRate)

                    ' Only the unit factor is written into the SQL text. The dates and controller
                    ' IDs are parameters. Flow is summed per commdate across all listed
                    ' controllers, giving one row per day in date order.
                    cmdText = "select commdate as ReportDate, sum(TotalFlow * " & flowString & ") as Flow from ACCFlowTotals where " _
                        & "commdate >= @startDate and " _
                        & "commdate <= @endDate " _
                        & whereClause _
                        & " group by commdate order by ReportDate"

                    Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText, conn)
                        ' The command uses the application-wide timeout instead of the SqlCommand
                        ' default.
                        cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        ' The range path uses the two pickers' dates, not xDa; both ends are
                        ' inclusive, the end day up to 23:59:59.
                        cmd.Parameters.AddWithValue("@startDate", dtpStart.Value.Date)
                        cmd.Parameters.AddWithValue("@endDate", dtpEnd.Value.Date.AddSeconds(86399))
                        ' Parameter @ctlrN gets ctlrIDList(N), which matches the placeholder
                        ' numbering in whereClause.
                        For count As Integer = 0 To ctlrIDList.Count - 1
                            cmd.Parameters.AddWithValue("@ctlr" & count.ToString(), ctlrIDList(count))
                        Next
                        Using Da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmd)
                            Me._rangeChartTable = New DataTable("ACCFlowTotals")
                            Me._rangeGridTable = New DataTable("ACCFlowTotals")

                            ' Each Fill runs the command again, so the chart and the grid get
                            ' separate tables with the same rows.
                            Da.Fill(_rangeChartTable)
                            Da.Fill(_rangeGridTable)
                            ' The range's rows are what the export renders and writes, and what its
                            ' PDF lists.
                            m_FlowTotalTable = _rangeGridTable
                            ACCFlowDetailReportDataSource = _rangeGridTable

                            If _rangeChartTable.Rows.Count > 0 Then
                                _flowDataFound = True

                                ' The chart title and labels use the picker dates, not xDa.
                                SetupFlowTotalsChart(ultraChartFlowTotals, _rangeChartTable, dtpStart.Value.Date, dtpEnd.Value.Date)

                                SetupForACCFlowSummary(flowRate, dtpStart.Value.Date, dtpEnd.Value.Date, False)

                            Else
                                _flowDataFound = False

                                ' With no rows the chart's data source is removed, so the previous
                                ' range does not stay on screen.
                                Me.ultraChartFlowTotals.DataSource = Nothing
                            End If

                        End Using
                    End Using

                End If

            End Using
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Draws one Flow column per row of table, where column 0 holds the date and a column named
    ''' Flow holds the values. The chart type, fonts, Y range and X labels depend on the row count
    ''' and on the largest Flow.
    ''' </summary>
    Private Sub SetupFlowTotalsChart(ByVal chart As Infragistics.Win.UltraWinChart.UltraChart, ByVal table As DataTable, ByVal startDate As Date, ByVal endDate As Date)
        Try
            Dim rowIndex As Integer
            Dim dr As DataRow
            ' With rows and columns swapped, each table row becomes one column of the chart.
            chart.Data.SwapRowsAndColumns = True

            ' Two or more rows give a 3D column chart and one row gives a flat column chart. With
            ' zero rows the chart type is left as it was.
            If table.Rows.Count >= 2 Then
                chart.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ColumnChart3D
                chart.Axis.Y.Extent = 16
                ' With 30 or more rows the X labels drop to 7 point so the dates fit. Fewer rows
                ' use 8 point.
                If table.Rows.Count >= 30 Then
                    chart.Axis.X.Labels.Font = New Drawing.Font(chart.Axis.X.Labels.Font.FontFamily, 7, FontStyle.Regular)

                Else
                    chart.Axis.X.Labels.Font = New Drawing.Font(chart.Axis.X.Labels.Font.FontFamily, 8, FontStyle.Regular)
                End If
                chart.ColumnChart3D.ColumnSpacing = 13
                chart.Transform3D.XRotation = 120
                chart.Transform3D.YRotation = 0.94

            ElseIf table.Rows.Count = 1 Then
                chart.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ColumnChart
                chart.Axis.X.Margin.Far.MarginType = Infragistics.UltraChart.Shared.Styles.LocationType.Value
                chart.Axis.X.Margin.Far.Value = 10
                chart.Axis.Y.Extent = 32
                chart.Axis.X.Labels.Font = New Drawing.Font(chart.Axis.X.Labels.Font.FontFamily, 8, FontStyle.Regular)

            End If

            ' Column 0 holds the dates, so it is left out of the plotted values. The dates appear
            ' as row labels instead.
            chart.Data.IncludeColumn(0, False)
            chart.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
            chart.Legend.Visible = False

            ' The start date uses the application's yyyyMMdd format and the end date uses the UI
            ' culture's short date pattern.
            chart.TitleBottom.Text = "Report Date: " & Format(startDate.Date, GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.Get_yyyyMMdd_FormatString()) _
                & " ---> " & Format(endDate.Date, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern)
            chart.TitleBottom.HorizontalAlign = StringAlignment.Near
            chart.TitleBottom.Font = New Drawing.Font(Me.Font.FontFamily, 9.5, FontStyle.Bold)

            chart.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
            chart.Axis.Y.RangeMin = 0

            Dim maxFlow As Double

            ' The largest Flow sets the top of the Y axis. For example, a maximum of 2345.6 gives
            ' a RangeMax of 3000 from GetChartRangeMax.
            maxFlow = table.Compute("MAX(Flow)", "")
            chart.Axis.Y.RangeMax = GetChartRangeMax(maxFlow)

            chart.Axis.X.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Automatic
            chart.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.DataInterval

            Dim ratio As Integer
            Dim dateFormat As String

            ' Math.Round rounds halves to the even number. 90 rows give a ratio of 3 and 75 rows
            ' give 2.5, which rounds to 2. The ratio is only used above 30 rows, so it is always
            ' at least 1 there.
            ratio = Math.Round(table.Rows.Count / 30)
            dateFormat = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.Get_yyyyMMdd_FormatString()

            Dim rl() As String

            ' The label array has one slot per row, so the label indexes match the row indexes.
            ReDim rl(table.Rows.Count - 1)
            If table.Rows.Count > 30 Then
                For Each dr In table.Rows
                    ' Only every ratio-th row gets a date, and the others get a blank. With 90
                    ' rows, rows 0, 3, 6 and so on are labelled.
                    If (rowIndex Mod ratio) = 0 Then
                        rl(rowIndex) = Format(dr.Item(0), dateFormat)
                    Else
                        rl(rowIndex) = " "
                    End If
                    rowIndex += 1
                Next

                chart.DataSource = table
                chart.Data.SetRowLabels(rl)
            Else
                For Each dr In table.Rows
                    rl(rowIndex) = Format(dr.Item(0), dateFormat)
                    rowIndex += 1
                Next

                chart.DataSource = table
                chart.Data.SetRowLabels(rl)
            End If

            chart.DataBind()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Rounds value up to the next multiple of its magnitude band. 10000 and up go to a multiple of
    ''' 10000, 1000 and up to a multiple of 1000, and so on down to 10, and anything below 10,
    ''' including 0 and negatives, gives 10.
    ''' </summary>
    Private Function GetChartRangeMax(ByVal value As Double) As Integer
        Try
            If value >= 10000 Then
                ' The value is rounded first and then divided with integer division, so an exact
                ' multiple still steps up: 30000 gives 40000.
                Return (Math.Round(value) \ 10000 + 1) * 10000
            ElseIf value >= 1000 Then
                ' 2345.6 rounds to 2346, 2346 \ 1000 is 2, and (2 + 1) * 1000 gives 3000. A value
                ' of 9999.6 rounds to 10000 and gives 11000.
                Return (Math.Round(value) \ 1000 + 1) * 1000
            ElseIf value >= 100 Then
                Return (Math.Round(value) \ 100 + 1) * 100
            ElseIf value >= 10 Then
                Return (Math.Round(value) \ 10 + 1) * 10
            End If

            Return 10
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            RefreshReport()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Walks the two levels below the tree's root, sites and then controllers. It collects checked
    ''' nodes when the tree shows checkboxes and the selected node otherwise, and records the result
    ''' in _markedControllers. If an exception is handled, the function returns Nothing.
    ''' </summary>
    Private Function GetMarkedController() As List(Of IMSCore.CoreFramework.ControllerBase)
        Try
            ' The previous list is emptied in place before Me._markedControllers is replaced, so anything still
            ' holding it sees no controllers.
            Me._markedControllers.Clear()

            ' With an empty tree the function returns Nothing and _markedControllers stays as the
            ' list that was just cleared.
            If Me.tvwSystem.Nodes.Count = 0 Then Return Nothing

            Dim systemCTN As IMSCore.CoreFramework.CommanderTreenode
            Dim siteCTN As IMSCore.CoreFramework.CommanderTreenode
            Dim ctlrCTN As IMSCore.CoreFramework.CommanderTreenode
            Dim controllers As List(Of IMSCore.CoreFramework.ControllerBase)
            Dim currentController As IMSCore.CoreFramework.ACCController
            Dim siteNodes As System.Windows.Forms.TreeNodeCollection

            systemCTN = Me.tvwSystem.Nodes(0)

            siteNodes = systemCTN.Nodes
            controllers = New List(Of IMSCore.CoreFramework.ControllerBase)

            If tvwSystem.CheckBoxes = True Then
                For Each siteCTN In siteNodes
                    For Each ctlrCTN In siteCTN.Nodes
                        If ctlrCTN.Checked = True Then
                            ' The Contains check keeps a controller that appears under more than
                            ' one node from being added twice.
                            If controllers.Contains(ctlrCTN.IMMSItem) = False Then
                                currentController = ctlrCTN.IMMSItem
                                currentController.MarkedForFlowSummary = True
                                controllers.Add(ctlrCTN.IMMSItem)
                            End If
                        Else
                            ' Controllers on unchecked nodes have their flag cleared, so the flags
                            ' match the tree after every call.
                            currentController = ctlrCTN.IMMSItem
                            currentController.MarkedForFlowSummary = False
                        End If
                    Next
                Next
            Else

                For Each siteCTN In siteNodes
                    For Each ctlrCTN In siteCTN.Nodes
                        ' A tree has at most one selected node, so this branch yields at most one
                        ' controller.
                        If ctlrCTN.IsSelected = True Then
                            If controllers.Contains(ctlrCTN.IMMSItem) = False Then
                                currentController = ctlrCTN.IMMSItem
                                currentController.MarkedForFlowSummary = True
                                controllers.Add(ctlrCTN.IMMSItem)
                            End If
                        Else
                            currentController = ctlrCTN.IMMSItem
                            currentController.MarkedForFlowSummary = False
                        End If
                    Next
                Next

            End If

            Me._markedControllers = controllers

            Return controllers
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' The setter runs in a fixed order. It stores the system, takes its ComMGR only when the
    ''' system is not Nothing, rebuilds the tree through ChangeSystem and then relabels the
    ''' controls.
    ''' </summary>
    Public Property SystemObject() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return _system
        End Get
        Set(ByVal value As IMSCore.CoreFramework.IMMSSystem)
            _system = value
            ' Setting Nothing keeps the previous _comMGR. ChangeSystem then clears the tree and
            ' stops there.
            If Not value Is Nothing Then
                _comMGR = value.ComMGR
            End If

            ChangeSystem()
            ApplyCultureInfo()
        End Set
    End Property

    Private Sub ApplyCultureInfo()
        Try
            ' Each control's text comes from a lookup key. The two flow-detail buttons share one
            ' key, as do the two single-day options.
            With New GenericCommManager.I18n
                btnExport.Text = .GetString("CTLL_EXPORT_268")
                btnHideAll.Text = .GetString("CTLA_HIDEALL_1207")
                btnViewAll.Text = .GetString("CTLA_VIEWALL_1208")
                btnUpdate.Text = .GetString("CTLA_UPDATE_1209")
                btnPrint.Text = .GetString("CTLL_PRINT_264")
                lblFlowUnits.Text = .GetString("CTLA_CURRENT_1211")
                btnRetrieveFlow.Text = .GetString("CTLA_RETRIEV_1212")

                chkSSG.Text = .GetString("FRMP_SSG_1018")
                chkStation.Text = .GetString("FRMA_STATION_871")
                chkProgram.Text = .GetString("CTLA_PROGRAM_1213")
                chkController.Text = .GetString("CTLL_CONTROL_272")

                lblStart.Text = .GetString("FRMP_STARTDA_369")
                lblEnd.Text = .GetString("FRMP_ENDDATE_370")

                lblViewType.Text = .GetString("CTLR_VIEW_1607")
                lblReportType.Text = .GetString("FRMV_REPORTT_1067")

                CtlNoDataToDisplay1.Text = .GetString("CTLN_NODATAT_137")

                btnDetailFlowPoints.Text = .GetString("MDLD_GETFLOW_409")
                optReportSingleDay.Text = .GetString("FRMD_SINGLED_336")
                optReportRange.Text = .GetString("FRMP_DATERAN_374")
                btnRetrieveFlowDetailData.Text = .GetString("MDLD_GETFLOW_409")
                optDetailFlowNumDays.Text = .GetString("FRMD_NUMDAYS_337")
                optDetailFlowRetrieveSingleDay.Text = .GetString("FRMD_SINGLED_336")
            End With

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try
    End Sub
    ''' <summary>
    ''' Print is enabled only when the totals grid is visible and has a data source. Every other
    ''' case disables it.
    ''' </summary>
    Public Sub UpdatePrintButtonStatus()
        Try
            If gridACCFlowTotals.Visible Then
                If Not gridACCFlowTotals.DataSource Is Nothing Then
                    btnPrint.Enabled = True
                Else
                    btnPrint.Enabled = False
                End If
            Else
                btnPrint.Enabled = False
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub InitializeForFlowDetail(ByVal ctlr As IMSCore.CoreFramework.ACCController)
        Try
            ' The report type is set before the tree mode and the rebuild below.
            Me.cboReportType.SelectedIndex = 1
            ' The tree takes the controller view's mode, as choosing the type does, so selecting the
            ' node below makes ctlr the current controller.
            SetTreeSelectionMode()
            ' The tree is rebuilt first so the node for ctlr exists when it is selected. RefreshReport() runs
            ' last, so it reports yesterday as a single day.
            RefreshControllerTreeview()

            SelectNodeBasedOnObject(ctlr)

            ' The single day is yesterday, counted from midnight of today's date.
            Me.dtpSingleDay.Value = Now.Date.AddDays(-1)
            Me.optReportSingleDay.Checked = True
            RefreshReport()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Selects the tree node whose item is the same object as item. A site is looked up among the
    ''' root's children, and a controller is looked up under its site's node. Other types change
    ''' nothing, and the Finally block scrolls whatever node is selected into view.
    ''' </summary>
    Private Sub SelectNodeBasedOnObject(ByVal item As Object)
        Try
            '' supports passing in a site object as well as a controller
            If TypeOf (item) Is ControllerEmulation.IETSite Then
                Dim node As IMSCore.CoreFramework.CommanderTreenode
                For Each node In tvwSystem.Nodes(0).Nodes
                    ' Matching is by reference with Is, so an equal but different object finds no
                    ' node.
                    If node.IMMSItem Is item Then
                        tvwSystem.SelectedNode = node
                    End If
                Next

            ElseIf TypeOf (item) Is ControllerEmulation.IETController Then
                Dim node As IMSCore.CoreFramework.CommanderTreenode
                Dim matchedIndex As Integer
                For Each node In tvwSystem.Nodes(0).Nodes
                    ' item is declared as Object, so item.Site is resolved at run time.
                    If node.IMMSItem Is item.Site Then
                        matchedIndex = node.Index
                        Dim cnode As IMSCore.CoreFramework.CommanderTreenode

                        For Each cnode In tvwSystem.Nodes(0).Nodes(matchedIndex).Nodes
                            If cnode.IMMSItem Is item Then
                                tvwSystem.SelectedNode = cnode
                                ' Leaving here still runs the Finally block, so the matched node
                                ' is scrolled into view.
                                Exit Sub
                            End If
                        Next

                    End If

                Next

            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            Try
                If Not Me.tvwSystem.SelectedNode Is Nothing Then
                    Me.tvwSystem.SelectedNode.EnsureVisible()
                End If
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Marshals itself onto the control's thread when needed, shows the system's flow unit and then
    ''' refreshes the report.
    ''' </summary>
    Private Sub UpdateFlowUnitLabel()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateFlowUnitLabelCallback(AddressOf UpdateFlowUnitLabel))
                Return
            Else
                Dim flowUnitText As String

                ' The label shows "GPM" and "LPM", while the range query names its units "Gallons"
                ' and "Liters". Any other unit leaves flowUnitText as Nothing.
                Select Case _system.WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        flowUnitText = "Cubic Meters"
                    Case ControllerEmulation.FlowUnit_e.GPM
                        flowUnitText = "GPM"
                    Case ControllerEmulation.FlowUnit_e.LPM
                        flowUnitText = "LPM"
                End Select

                lblFlowUnitsValue.Text = flowUnitText

                RefreshReport()
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the tree for _system on the control's thread, with the system as root and only its
    ''' ACC sites beneath it. It then refreshes the report and reselects the first controller marked
    ''' on an earlier run.
    ''' </summary>
    Private Sub ChangeSystem()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ChangeSystemCallback(AddressOf ChangeSystem))
            Else
                ' The tree is cleared before the null check, so setting no system leaves an empty
                ' tree.
                Me.tvwSystem.Nodes.Clear()

                If Me._system Is Nothing Then Return


                Dim sysNode As IMSCore.CoreFramework.CommanderTreenode
                Dim siteItem As IMSCore.CoreFramework.SiteBase

                sysNode = New IMSCore.CoreFramework.CommanderTreenode(_system)

                Me.tvwSystem.Nodes.Add(sysNode)
                sysNode.IMMSItem = _system

                For Each siteItem In _system.SystemSites
                    If TypeOf (siteItem) Is IMSCore.CoreFramework.SiteACC Then
                        AddSiteToTree(siteItem, sysNode)
                    End If

                Next

                ' The unit label is updated after the tree is built, because it calls
                ' RefreshReport, which reads the tree.
                UpdateFlowUnitLabel()

                ' When _systemInitialized is False, the root is ticked, the month view scrolls to a week back and
                ' yesterday is selected. Otherwise RefreshReport() runs, in addition to the call already made
                ' inside UpdateFlowUnitLabel.
                If Me._systemInitialized = False Then
                    If Me.tvwSystem.Nodes.Count > 0 Then
                        Me.tvwSystem.Nodes(0).Checked = True
                    End If
                    Me.CtlCommReportMonthView1.ScrollDayIntoView(Now.Date.AddDays(-7))
                    Me.CtlCommReportMonthView1.SelectDay(Now.Date.AddDays(-1), True)
                Else
                    RefreshReport()
                End If

                ' _firstMarkedController comes from an earlier PostActiveDay run. Because matching
                ' is by reference, it is only reselected if that same object is in the new tree.
                If Not Me._firstMarkedController Is Nothing Then
                    SelectNodeBasedOnObject(Me._firstMarkedController)
                    If Me._openedFromSourceType = GenericCommManager.mdlDeclarations.ACCReportSourceType.ACCReportSourceType_AtControllersView Then

                        If Not Me.tvwSystem.SelectedNode Is Nothing Then
                            Me.tvwSystem.SelectedNode.Checked = True
                        End If

                    End If

                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


End Class
