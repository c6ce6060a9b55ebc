' Builds the data behind the ACC flow summary report and shows it in a grid, a totals chart or a
' per-minute detail chart. GenerateDataSources is the entry point: it clears the controls, then
' either builds the grid data for a Piccolo source or reads the marked controllers and calls
' GenerateChartDataSource, which queries SQL Server and configures the chosen chart. Both paths
' report through the shared _matchingDataExists flag, which drives the calendar marking and is
' reset at the start of every run. FinalizeReportGeneration runs when communication finishes and
' regenerates the report on the UI thread. The date pickers keep start no later than end and
' regenerate range reports as either date changes.
Option Compare Text

Imports GenericCommManager.mdlDeclarations
Imports DraraRen.GlobalUtility
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinChart
Imports System.Data.SqlClient
Imports IMSCore.CoreFramework

'####################################################################################################
Partial Public Class ctlACCFlowSummaryReport
    Inherits System.Windows.Forms.UserControl


    '##################################################################################################
    'Private variables


    Private _blnDataSourcesGenerated As Boolean
    Private _unexpEx_Handler As New L337Toolkit.UnexpectedExceptionHandler("ctlACCFlowSummaryReport")
    ''' <summary>
    ''' Cleared at the start of GenerateDataSources and set True only when the chart query returns
    ''' rows; it decides whether the month view is marked for data or for no data.
    ''' </summary>
    Private _matchingDataExists As Boolean
    ''' <summary>
    ''' Read by FinalizeReportGeneration to decide whether a finished communication should
    ''' regenerate the report; that method clears it after use.
    ''' </summary>
    Private _blnReportGenerationEnabled As Boolean
    ''' <summary>
    ''' Replaced by a new table on every chart query; it holds the rows bound to the chart in both
    ''' single-day and range modes.
    ''' </summary>
    Private _dtACCFlowDetail As DataTable
    ''' <summary>
    ''' Created once and then only has its rows cleared, so its columns are kept from one call to
    ''' the next.
    ''' </summary>
    Private _dtACCFlowTotals As DataTable
    ''' <summary>
    ''' Report day used by the Piccolo grid, the single-day chart query and the calendar
    ''' initialization.
    ''' </summary>
    Private _dtmReportDate As Date
    Private _reportSource As ACCReportSourceType
    Private _reportView As ACCReportViewType
    ''' <summary>
    ''' Comma-separated FullName of each marked controller, built in GenerateDataSources.
    ''' </summary>
    Private _locations As String
    ''' <summary>
    ''' Controller whose ID and site settings drive the chart queries; when Nothing,
    ''' GenerateChartDataSource returns at once and the calendar is not initialized.
    ''' </summary>
    Private _daCtrl As ControllerBase


    '##################################################################################################
    'Private methods



    '************************************************************************************************



    Private Sub ClearDatasources()

        ' Detaches grid and chart data so the next report starts empty, and sets both charts to
        ' take row labels from column 0, the first query column (Time or ReportDate).
        Try


            'first clear out any data associated with the grid and graph
            gridACCFlowTotals.DataSource = Nothing

            ' Label hashes are emptied before reset so labels from the previous report do not
            ' carry over.
            ultraChartDetailFlow.LabelHash.Clear()
            ultraChartFlowTotals.LabelHash.Clear()

            ' Data is reset before the data source, and the row-label settings below are applied
            ' after both resets so they are not lost.
            ultraChartFlowTotals.ResetData()
            ultraChartDetailFlow.ResetData()

            ultraChartFlowTotals.ResetDataSource()
            ultraChartDetailFlow.ResetDataSource()

            ultraChartFlowTotals.Data.UseRowLabelsColumn = True
            ultraChartDetailFlow.Data.UseRowLabelsColumn = True

            ultraChartFlowTotals.Data.RowLabelsColumn = 0
            ultraChartDetailFlow.Data.RowLabelsColumn = 0

            ultraChartFlowTotals.DataSource = Nothing
            ultraChartDetailFlow.DataSource = Nothing

        Catch ex As Exception
            _unexpEx_Handler.HandleException(ex, True)
        End Try

    End Sub



    '********************************************************************************************
    Private Sub GenerateDataSources()

        ' Builds the report for the current source and mode, then sets which of the grid and the
        ' two charts is visible and whether printing is allowed.
        Try

            ' Starts False and is set only through the ByRef parameter of GenerateChartDataSource;
            ' if that method returns early it stays False and the totals layout is chosen below.
            Dim blnSingleDayReport As Boolean


            ' Reset before any query so a result from the previous report cannot leave the
            ' calendar marked for data.
            _matchingDataExists = False
            CtlNoDataToDisplay1.Visible = False

            ' Set before the work starts, so it is True even when a later step throws.
            _blnDataSourcesGenerated = True
            ClearDatasources()

            ' A Piccolo source always takes its data from GenerateGridDataSource; only the other
            ' sources query for chart data here.
            If _reportSource = ACCReportSourceType.Piccolo Then


                If optReportSingleDay.Checked Then

                    ' A single-day Piccolo report uses the grid alone, so both charts are hidden.
                    ultraChartFlowTotals.Visible = False
                    ultraChartDetailFlow.Visible = False


                    'get matching data from the database and form the grid datasource

                    GenerateGridDataSource(_dtmReportDate)

                    gridACCFlowTotals.Visible = True


                    ' The grid is formatted only when _matchingDataExists is True after
                    ' GenerateGridDataSource returns; otherwise its data source is cleared.
                    If _matchingDataExists Then
                        FormatGrid()

                        ConfigureGridLayout()
                    Else

                        gridACCFlowTotals.DataSource = Nothing
                    End If

                Else


                    'get matching data from the database and form the datasource
                    GenerateGridDataSource(_dtmReportDate)


                    ' For a Piccolo range report the view setting chooses between the totals chart
                    ' and the grid.
                    If _reportView = ACCReportViewType.Chart Then
                        ultraChartFlowTotals.Visible = True
                        ultraChartDetailFlow.Visible = False
                        gridACCFlowTotals.Visible = False

                    Else
                        ultraChartFlowTotals.Visible = False
                        ultraChartDetailFlow.Visible = False
                        gridACCFlowTotals.Visible = True


                    End If
                End If
            Else


                Dim lstControllers As List(Of ControllerBase)

                ' The IDs gathered below from the marked controllers are collected but not passed
                ' on by this method.
                lstControllers = GetMarkedController()

                Dim arlIDs As New List(Of Integer)
                For Each ctrl As ControllerBase In lstControllers
                    arlIDs.Add(ctrl.ControllerID)
                Next

                If lstControllers.Count > 0 Then

                    Try
                        _locations = ""
                        ' The last name gets no trailing separator, so controllers A, B and C give
                        ' "A, B, C".
                        For i As Integer = 0 To lstControllers.Count - 1
                            If i < lstControllers.Count - 1 Then
                                _locations &= lstControllers(i).FullName & ", "
                            Else
                                _locations &= lstControllers(i).FullName
                            End If

                        Next
                    Catch ex As Exception
                        'just skip, if we can't get the locations, no sweat
                    End Try
                Else
                    _locations = ""
                End If


                If Not _daCtrl Is Nothing Then


                    ' The calendar is pointed at the table and date column that match the mode:
                    ' detail points by ReportDate for a single day, totals by CommDate for a
                    ' range.
                    If optReportSingleDay.Checked Then
                        CtlCommReportMonthView1.Initialize(_dtmReportDate, "ACCFlowDetailPoints", "ReportDate", _daCtrl.ControllerID)
                    Else
                        CtlCommReportMonthView1.Initialize(_dtmReportDate, "ACCFlowTotals", "CommDate", _daCtrl.ControllerID)
                    End If

                End If

                ' Single-day reports and ranges whose start and end fall on the same date both use
                ' the detail chart; only a range of two or more days uses the totals chart.
                If optReportSingleDay.Checked Then
                    GenerateChartDataSource(ultraChartDetailFlow, blnSingleDayReport)
                Else
                    ' Only the date parts are compared, so 08:00 and 17:00 on the same day count
                    ' as one day.
                    If dtpStart.Value.Date = dtpEnd.Value.Date Then
                        GenerateChartDataSource(ultraChartDetailFlow, blnSingleDayReport)
                    Else
                        GenerateChartDataSource(ultraChartFlowTotals, blnSingleDayReport)
                    End If

                End If


                'show grid, graph or neither based on the value of blnSingleDayReport

                If blnSingleDayReport = True Then
                    'Datasource is the detail flow table (ACCFlowdetailpoints table)

                    ultraChartDetailFlow.Visible = True
                    ultraChartFlowTotals.Visible = False
                    gridACCFlowTotals.Visible = False


                Else

                    'Datasource is the total flow table (ACCFlowTotals table)

                    If _reportView = ACCReportViewType.Chart Then
                        ultraChartFlowTotals.Visible = True
                        ultraChartDetailFlow.Visible = False
                        gridACCFlowTotals.Visible = False

                    Else
                        ultraChartFlowTotals.Visible = False
                        ultraChartDetailFlow.Visible = False
                        gridACCFlowTotals.Visible = True

                    End If
                End If

            End If


            'draw boxes on the calendar view where we have data or tagline

            If _matchingDataExists Then
                ' GenerateChartDataSource also marks the month view itself, so on the chart path
                ' this repeats that marking with the final flag value.
                MarkMonthViewForDataExists()
            Else
                MarkMonthViewForNoData()
            End If

            ' Printing is enabled only when the grid is the visible view and has a data source;
            ' chart views never enable it.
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
            _unexpEx_Handler.HandleException(ex, True)
        End Try

    End Sub


    '***************************************************************************************************

    Private Sub SetupCardView()

        ' Lays out band 0 of the grid as cards with merged labels and fixed caption and label
        ' sizes.
        Try

            With gridACCFlowTotals.DisplayLayout.Bands(0)

                .CardSettings.Style = CardStyle.MergedLabels

                .CardSettings.ShowCaption = True
                .CardSettings.LabelWidth = 90

                .CardSettings.AllowLabelSizing = False


                .CardSettings.Width = 100

                .CardSettings.AllowSizing = True
                .CardSettings.AutoFit = False

                .CardSettings.CaptionLines = 1 'this value should be automatically set
                'when ShowCaption = True, but I have to hard-code a value.

                .CardSettings.MaxCardAreaCols = 4
                ' The card area shows at most four columns and two rows of cards.
                .CardSettings.MaxCardAreaRows = 2

                .Override.CardSpacing = 10
                .Override.BorderStyleCardArea = CType(15, UIElementBorderStyle)

                .Override.CardAreaAppearance.BackColor = Color.LightGray

                .Override.SelectedCardCaptionAppearance.BackColor = Color.LightSteelBlue
                .Override.SelectedCardCaptionAppearance.ForeColor = Color.White

                .Override.ActiveCardCaptionAppearance.BackColor = Color.LightSlateGray
                .Override.ActiveCardCaptionAppearance.ForeColor = Color.LightYellow
            End With

        Catch ex As Exception
            _unexpEx_Handler.HandleException(ex, True)
        End Try

    End Sub

    '#############################################################################################

    Public Sub GenerateChartDataSource(ByVal chartObj As UltraChart, ByRef blnSingleDayReport As Boolean)

        ' Without a controller there is nothing to query, so the chart and blnSingleDayReport are
        ' left as they are.
        If _daCtrl Is Nothing Then
            Exit Sub
        End If


        Try

            Dim strFlowUnit As String
            ' Stays 1 unless the site's water flow unit matches one of the cases below.
            Dim sngConversionFactor As Single = 1

            Using DBConn As New SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

                chartObj.EmptyChartText = "No Report Data"

                Select Case _daCtrl.Site.System.WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.Gallons
                        sngConversionFactor = 1
                        strFlowUnit = "Gallons"
                    Case ControllerEmulation.FlowUnit_e.Liters
                        sngConversionFactor = 3.785
                        strFlowUnit = "Liters"
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        sngConversionFactor = 0.2271247
                        strFlowUnit = "Cubic Meters"
                End Select

                Dim myCI As New System.Globalization.CultureInfo("en-US")
                ' Formatting with en-US gives a dot as the decimal separator for the SQL text
                ' whatever the UI culture is; liters give "3.785" and cubic meters "0.227".
                Dim convertFactor As String = String.Format(myCI, "{0:0.000}", sngConversionFactor)
                ' Totals add up gallons, so in cubic metres they take the size of one gallon,
                ' not the gpm to m3/h rate of the chart's points.
                Dim totalFactor As String = convertFactor
                ' The cubic-meter total factor is formatted to six places, giving "0.003785"; for
                ' gallons and liters the total factor equals the point factor.
                If _daCtrl.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.CubicMeters Then totalFactor = String.Format(myCI, "{0:0.000000}", 0.003785411784)


                Dim mySQL As String
                Dim dtmQueryStart As Date
                Dim dtmQueryEnd As Date


                ' Three modes: the single-day option uses _dtmReportDate, a range whose dates are
                ' equal uses dtpStart's date, and any other range queries daily totals between the
                ' two dates.
                If optReportSingleDay.Checked Then


                    blnSingleDayReport = True

                    dtmQueryStart = _dtmReportDate.Date
                    dtmQueryEnd = dtmQueryStart

                    ' DATEADD puts each minute offset onto the report day, so minuteval 90 gives
                    ' 01:30 on that date. At most 1440 rows are returned.
                    mySQL = "Select TOP 1440 DATEADD(mi,minuteval,[ReportDate]) as [Time], (Flow * " & convertFactor & ") as Flow from ACCFlowDetailPoints where controllerid = @ControllerID and reportdate = @StartDate order by minuteval"

                    ' This first query only produces the day's total flow for the chart's bottom
                    ' title; the chart rows come from mySQL further down.
                    Dim dbcTot As New SqlCommand

                    Try

                        dbcTot.CommandTimeout = IMMSCommandTimeout

                        If DBConn.State <> ConnectionState.Open Then
                            DBConn.Open()
                        End If

                        Dim strTotalSQL As String = "Select sum(Flow * " & totalFactor & ") as Flow from ACCFlowDetailPoints where controllerid = @ControllerID and reportdate = @StartDate "

                        dbcTot.Connection = DBConn
                        dbcTot.CommandText = strTotalSQL
                        dbcTot.CommandType = CommandType.Text
                        dbcTot.Parameters.AddWithValue("@ControllerID", _daCtrl.ControllerID)
                        dbcTot.Parameters.AddWithValue("@StartDate", dtmQueryStart)

                        ' SUM returns a single row holding NULL when no rows match, so a day
                        ' without data arrives here as DBNull.
                        Dim objResult As Object = dbcTot.ExecuteScalar

                        Try

                            If Not TypeOf objResult Is DBNull Then

                                ' Nothing leaves this inner Try without a title and continues to
                                ' the main query.
                                If objResult Is Nothing Then Exit Try

                                Dim intTotalFlow As Double = Convert.ToDouble(objResult)


                                ' Format "N0" rounds the total to whole units with group
                                ' separators, so 12345.6 shows as "12,346" in an en-US culture.
                                chartObj.TitleBottom.Text = "Controller: " & _daCtrl.Site.FullName & "\" & _daCtrl.FullName & "     Total Flow: " & Format(intTotalFlow, "N0") & " " & strFlowUnit & "     Report Date: " & Format(_dtmReportDate.Date, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern)


                                chartObj.TitleBottom.HorizontalAlign = StringAlignment.Near
                                chartObj.TitleBottom.Font = New System.Drawing.Font(Me.Font.FontFamily, 9.5, System.Drawing.FontStyle.Bold)

                            Else

                                ' No total means no data for the day: the method exits here,
                                ' before the main query and the final DataBind, and the Using
                                ' block still disposes the connection.
                                _matchingDataExists = False
                                chartObj.DataSource = Nothing

                                Exit Sub

                            End If


                        Catch ex As Exception
                            _unexpEx_Handler.HandleException(ex, True)
                        End Try


                    Finally


                        If Not dbcTot Is Nothing Then
                            dbcTot.Dispose()
                        End If

                    End Try


                ElseIf dtpStart.Value.Date = dtpEnd.Value.Date Then

                    ' Mirrors the single-day branch, but the day comes from dtpStart instead of
                    ' _dtmReportDate.
                    blnSingleDayReport = True

                    dtmQueryStart = dtpStart.Value.Date
                    dtmQueryEnd = dtmQueryStart

                    mySQL = "Select TOP 1440 DATEADD(mi,minuteval,[ReportDate]) as [Time], (Flow * " & convertFactor & ") as Flow from ACCFlowDetailPoints where controllerid = @ControllerID and reportdate = @StartDate order by minuteval"

                    Dim dbcTot As New SqlCommand
                    Try


                        dbcTot.CommandTimeout = IMMSCommandTimeout

                        If DBConn.State <> ConnectionState.Open Then
                            DBConn.Open()
                        End If

                        Dim strTotalSQL As String = "Select sum(Flow * " & totalFactor & ") as Flow from ACCFlowDetailPoints where controllerid = @ControllerID and reportdate = @StartDate "

                        dbcTot.Connection = DBConn
                        dbcTot.CommandText = strTotalSQL
                        dbcTot.CommandType = CommandType.Text
                        dbcTot.Parameters.AddWithValue("@ControllerID", _daCtrl.ControllerID)
                        dbcTot.Parameters.AddWithValue("@StartDate", dtmQueryStart)

                        Dim objResult As Object = dbcTot.ExecuteScalar

                        Try

                            If Not TypeOf objResult Is DBNull Then

                                If objResult Is Nothing Then Exit Try

                                Dim intTotalFlow As Double = Convert.ToDouble(objResult)


                                ' The title date is dtmQueryStart, the start picker's date, not
                                ' _dtmReportDate.
                                chartObj.TitleBottom.Text = "Controller: " & _daCtrl.Site.FullName & "\" & _daCtrl.FullName & "     Total Flow: " & Format(intTotalFlow, "N0") & " " & strFlowUnit & "     Report Date: " & Format(dtmQueryStart, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern)


                                chartObj.TitleBottom.HorizontalAlign = StringAlignment.Near
                                chartObj.TitleBottom.Font = New System.Drawing.Font(Me.Font.FontFamily, 9.5, System.Drawing.FontStyle.Bold)

                            Else

                                _matchingDataExists = False
                                chartObj.DataSource = Nothing

                                Exit Sub

                            End If


                        Catch ex As Exception
                            _unexpEx_Handler.HandleException(ex, True)
                        End Try


                    Finally
                        If Not dbcTot Is Nothing Then
                            dbcTot.Dispose()
                        End If

                    End Try

                Else

                    ' The multi-day range leaves blnSingleDayReport False, which makes the caller
                    ' show the totals chart or the grid.
                    blnSingleDayReport = False


                    chartObj.TitleBottom.Text = ""

                    dtmQueryStart = dtpStart.Value.Date
                    dtmQueryEnd = dtpEnd.Value.Date

                    ' Each CommDate becomes one row of summed totals, so a range of 1 to 10 March
                    ' yields at most ten rows in date order.
                    mySQL = "Select CommDate as [ReportDate], sum(TotalFlow * " & totalFactor & ") as Flow from ACCFlowTotals where controllerid = @ControllerID and CommDate >= @StartDate and CommDate <= @EndDate group by CommDate order by CommDate "


                    ' The title shows both dates and no total, since no separate total query runs
                    ' for a range.
                    chartObj.TitleBottom.Text = "Controller: " & _daCtrl.Site.FullName & "\" & _daCtrl.FullName & "     Report Date: " & Format(dtpStart.Value.Date, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern) & " ---> " & Format(dtpEnd.Value.Date, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.ShortDatePattern)

                    chartObj.TitleBottom.HorizontalAlign = StringAlignment.Near
                    chartObj.TitleBottom.Font = New System.Drawing.Font(Me.Font.FontFamily, 9.5, System.Drawing.FontStyle.Bold)

                End If


                Dim command As New SqlCommand(mySQL, DBConn)

                Try

                    command.CommandTimeout = IMMSCommandTimeout


                    ' The adapter builds its own SelectCommand from the same SQL and connection
                    ' string, and Fill opens and closes that connection itself, so parameters must
                    ' be added to the adapter's command.
                    Dim adapter As SqlDataAdapter = New SqlDataAdapter( _
                    mySQL, _
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

                    Try

                        adapter.SelectCommand.Parameters.AddWithValue("@ControllerID", _daCtrl.ControllerID)
                        adapter.SelectCommand.Parameters.AddWithValue("@StartDate", dtmQueryStart)
                        ' @EndDate is added in every mode but is referenced only by the range
                        ' query.
                        adapter.SelectCommand.Parameters.AddWithValue("@EndDate", dtmQueryEnd)

                        _dtACCFlowDetail = New DataTable("ACCFlowDetailPoints")

                        ' Only the rows are cleared here, so the columns added by earlier fills
                        ' stay in the table.
                        If _dtACCFlowTotals Is Nothing Then
                            _dtACCFlowTotals = New DataTable("ACCFlowTotals")
                        Else
                            _dtACCFlowTotals.Rows.Clear()
                        End If

                        Try

                            ' Both tables receive the same query result; the chart below reads
                            ' only _dtACCFlowDetail.
                            adapter.Fill(_dtACCFlowDetail)
                            adapter.Fill(_dtACCFlowTotals)

                        Catch ex As Exception
                            _unexpEx_Handler.HandleException(ex, True)
                        End Try

                    Finally

                        If Not adapter Is Nothing Then adapter.Dispose()

                    End Try

                Finally

                    If Not command Is Nothing Then command.Dispose()

                End Try

                If Not _dtACCFlowDetail Is Nothing Then

                    ' With rows present the calendar is marked at once, before the chart is
                    ' configured.
                    If _dtACCFlowDetail.Rows.Count > 0 Then

                        _matchingDataExists = True
                        MarkMonthViewForDataExists()

                        ' The largest Flow value becomes the top of the Y axis, so the tallest
                        ' point touches the chart top.
                        Dim dblMaxFlow As Double = CDbl(_dtACCFlowDetail.Compute("MAX(Flow)", ""))

                        Dim mystr(0 To _dtACCFlowDetail.Rows.Count - 1) As String
                        chartObj.Axis.Y.Extent = 16

                        ' The single-day layout plots one value per minute with time labels; the
                        ' range layout plots 3D columns with date labels.
                        If blnSingleDayReport = True Then

                            chartObj.Data.SwapRowsAndColumns = True
                            ' Column 0 holds the times, which serve as labels and are kept out of
                            ' the plotted values.
                            chartObj.Data.IncludeColumn(0, False)

                            ' Fewer than two points cannot form a line, so a single row gets a
                            ' different chart type.
                            If _dtACCFlowDetail.Rows.Count < 2 Then
                                chartObj.ChartType = CType(0, ChartType)
                            Else
                                chartObj.ChartType = CType(2, ChartType)
                                chartObj.LineChart.TreatDateTimeAsString = False
                                chartObj.AreaChart.TreatDateTimeAsString = False

                            End If

                            chartObj.Axis.X.Labels.Orientation = TextOrientation.VerticalLeftFacing
                            chartObj.Axis.X.TickmarkStyle = AxisTickStyle.Smart

                            'sets datasource
                            chartObj.DataSource = _dtACCFlowDetail
                            chartObj.Legend.Visible = False
                            ' The X labels use the current culture's short time pattern, so 13:30
                            ' shows as "1:30 PM" in en-US.
                            Dim strMyDateFormat As String = New System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name).DateTimeFormat.ShortTimePattern
                            chartObj.Axis.X.Labels.ItemFormatString = "<DATA_VALUE:" & strMyDateFormat & ">"
                            chartObj.Axis.Y.RangeType = AxisRangeType.Custom
                            chartObj.Axis.Y.RangeMin = 0
                            chartObj.Axis.Y.RangeMax = CSng(dblMaxFlow)


                        Else

                            chartObj.Data.SwapRowsAndColumns = True
                            chartObj.Data.RowLabelsColumn = 0
                            chartObj.ChartType = CType(9, ChartType)
                            chartObj.Axis.Y.Extent = 16

                            ' Thirty or more days use a smaller label font so the vertical date
                            ' labels fit.
                            If _dtACCFlowDetail.Rows.Count >= 30 Then


                                chartObj.Axis.X.Labels.Font = New System.Drawing.Font(chartObj.Axis.X.Labels.Font.FontFamily, 7, System.Drawing.FontStyle.Regular)
                            Else

                                chartObj.Axis.X.Labels.Font = New System.Drawing.Font(chartObj.Axis.X.Labels.Font.FontFamily, 8, System.Drawing.FontStyle.Regular)
                            End If

                            chartObj.ColumnChart3D.ColumnSpacing = 13

                            chartObj.Transform3D.XRotation = 120.0F
                            chartObj.Transform3D.YRotation = 0.94F
                            chartObj.Axis.X.Labels.Orientation = TextOrientation.VerticalLeftFacing
                            chartObj.Axis.X.TickmarkStyle = AxisTickStyle.Smart
                            chartObj.Legend.Visible = False
                            chartObj.Axis.X.Labels.ItemFormat = CType(0, AxisItemLabelFormat)
                            chartObj.Axis.Y.RangeType = AxisRangeType.Custom
                            chartObj.Axis.Y.RangeMin = 0
                            chartObj.Axis.Y.RangeMax = CSng(dblMaxFlow)

                            chartObj.Axis.X.RangeType = AxisRangeType.Automatic
                            ' Math.Round rounds halves to even: 90 rows give 3, 45 rows give 2, 75
                            ' rows give 2 and 31 rows give 1.
                            Dim intVal As Integer = CInt(Math.Round((_dtACCFlowDetail.Rows.Count / 30)))
                            Dim dateformat As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.Get_yyyyMMdd_FormatString

                            ' Reallocated to hold exactly one label per row before the loops fill
                            ' it.
                            mystr = New String(0 To _dtACCFlowDetail.Rows.Count - 1) {}
                            Dim index As Integer
                            Dim dr As DataRow

                            ' Above 30 rows only every intVal-th row keeps its date label; with 90
                            ' rows, rows 0, 3, 6 and so on are labeled and the others get a single
                            ' space.
                            If _dtACCFlowDetail.Rows.Count > 30 Then

                                For Each dr In _dtACCFlowDetail.Rows

                                    ' index starts at 0, so the first row is always labeled.
                                    If index Mod intVal = 0 Then
                                        mystr(index) = Format(dr(0), dateformat)
                                    Else
                                        mystr(index) = " "
                                    End If

                                    index = index + 1

                                Next


                                chartObj.DataSource = _dtACCFlowDetail
                                chartObj.Data.SetRowLabels(mystr)


                            Else

                                ' With 30 rows or fewer every row keeps its date label.
                                For Each dr In _dtACCFlowDetail.Rows

                                    mystr(index) = Format(dr(0), dateformat)
                                    index = index + 1

                                Next


                                chartObj.DataSource = _dtACCFlowDetail
                                chartObj.Data.SetRowLabels(mystr)


                            End If

                            ' The grid formatter is called with the unconverted factor and the
                            ' picker dates, and only in the range layout.
                            chartObj.DataBind()
                            FormatACGFlowDetailGrid(sngConversionFactor, dtpStart.Value.Date, dtpEnd.Value.Date, False)

                        End If


                    Else

                        ' With no rows only the control for the current view is cleared, and the
                        ' calendar is marked for no data.
                        If _reportView = ACCReportViewType.Chart Then

                            chartObj.DataSource = Nothing

                        Else

                            gridACCFlowTotals.DataSource = Nothing

                        End If

                        MarkMonthViewForNoData()
                    End If

                Else
                    ' This branch runs only if the table is Nothing, and it clears the chart
                    ' whatever the view setting.
                    chartObj.DataSource = Nothing

                    If _reportView = ACCReportViewType.Chart Then

                        chartObj.DataSource = Nothing
                        chartObj.DataBind()

                    Else

                        gridACCFlowTotals.DataSource = Nothing

                    End If

                    MarkMonthViewForNoData()

                End If
            End Using

            ' Binds whatever data source the steps above left on the chart; the early Exit Sub on
            ' a day with no total skips it.
            chartObj.DataBind()


        Catch ex As Exception
            _unexpEx_Handler.HandleException(ex, True)
        End Try

    End Sub


    '********************************************************************************************
    Private Sub _comMGR_CommFinished(ByVal sender As Object) Handles _comMGR.CommFinished

        ' Runs when the communication manager finishes and hands the work to
        ' FinalizeReportGeneration.
        Try

            FinalizeReportGeneration()


        Catch ex As Exception
            _unexpEx_Handler.HandleException(ex, True)
        End Try

    End Sub


    '********************************************************************************************
    Private Sub FinalizeReportGeneration()

        Try

            ' The event can arrive off the UI thread, so the method calls itself again through
            ' Invoke so the controls are touched only on the UI thread.
            If Me.InvokeRequired Then
                Me.Invoke(New ParameterlessDelegate(AddressOf FinalizeReportGeneration))
            Else

                If _blnReportGenerationEnabled Then

                    ' A cancelled communication returns here before the flag below is cleared, so
                    ' the flag stays set.
                    If _comMGR.ComCancelled Then
                        Exit Sub
                    End If

                    GenerateButtonClick()

                    'scroll an appropriate date into view in the month view
                    'Don't want to be netiher too close or too far away from the data
                    'so try to display the req. date - 7 days(arbitrary). 
                    If _reportSource = ACCReportSourceType.Piccolo Then
                        ' Piccolo reports scroll to a week before today instead of the report
                        ' date.
                        Dim dtmNow As Date = Now.Date
                        CtlCommReportMonthView1.ScrollDayIntoView(dtmNow.AddDays(-7))
                    Else
                        If optReportSingleDay.Checked Then
                            Dim dtmStart As Date = dtpSingleDay.Value.Date
                            CtlCommReportMonthView1.ScrollDayIntoView(dtmStart.AddDays(-7))
                        Else
                            ' For a range, the view scrolls to a week before the start date.
                            Dim dtmEnd As Date = dtpStart.Value.Date
                            CtlCommReportMonthView1.ScrollDayIntoView(dtmEnd.AddDays(-7))
                        End If

                    End If

                End If

                ' Cleared after one regeneration, so later communications do not rebuild the
                ' report until the flag is set again.
                _blnReportGenerationEnabled = False

            End If

        Catch ex As Exception
            _unexpEx_Handler.HandleException(ex, True)
        End Try

    End Sub


    '********************************************************************************************
    Private Sub dtpStart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpStart.ValueChanged

        Try

            ' Start is pulled back to end when it passes it: start 12 May with end 10 May becomes
            ' 10 May.
            If dtpStart.Value > dtpEnd.Value Then

                dtpStart.Value = dtpEnd.Value

            End If


            ' Only range reports depend on the start picker, so single-day reports are not
            ' regenerated here.
            If optReportRange.Checked Then
                GenerateButtonClick()
            End If


        Catch ex As Exception
            _unexpEx_Handler.HandleException(ex, True)
        End Try

    End Sub


    '********************************************************************************************
    Private Sub dtpEnd_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpEnd.ValueChanged

        Try

            If dtpStart.Value > dtpEnd.Value Then

                ' Assigning dtpStart.Value raises dtpStart_ValueChanged, which regenerates a range
                ' report by itself before this handler continues.
                dtpStart.Value = dtpEnd.Value

            End If

            ' Range reports are regenerated whenever the end date changes, including when start
            ' was just pulled back above.
            If optReportRange.Checked Then
                GenerateButtonClick()
            End If


        Catch ex As Exception
            _unexpEx_Handler.HandleException(ex, True)
        End Try

    End Sub


End Class
