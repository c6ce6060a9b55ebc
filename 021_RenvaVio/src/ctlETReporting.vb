' Shows ET and weather sensor data for a date range as a grid, a chart and a summary panel, using
' the ACCController held in Controller as the source of every query. Populate fills the
' report-type and sensor combo boxes and runs RefreshReport. RefreshReport clears the cached
' totals and temperature tables, lets GenerateGridDataSource fill the grid and those tables, lets
' GenerateChartDataSource query and scale the chart series, and then derives the summary handed to
' CtlETSummaryReport1. The combo boxes only change _reportType and _sensorValue, so data is
' queried again only by the Update button and the previous/next day buttons. Units follow the
' site's water flow unit: Gallons keeps inches, mph and Fahrenheit, and any other unit converts
' them. Option Compare Text makes String comparisons in this file case-insensitive, including the
' Select Case name lookups.
Option Compare Text

Imports System.ComponentModel
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSTools
Imports AccServerCore
Imports L337Toolkit
Imports GenericCommManager
Imports Infragistics.UltraChart.Shared.Styles
Imports GenericCommManager.mdlApplicationFeatures

Public Class ctlETReporting
#Region "Private Variables"
    ''' <summary>
    ''' Source of all queries; every data method exits at once while it is Nothing, so nothing is
    ''' shown until Controller is assigned.
    ''' </summary>
    Private _controller As ACCController                                     'A reference to an ACCController object
    Private _exceptionHandler As New UnexpectedExceptionHandler("ctlETReporting")
    ''' <summary>
    ''' Set while RefreshReport runs so that a second call made during a refresh returns at once;
    ''' cleared in its Finally block.
    ''' </summary>
    Private _updating As Boolean
    ''' <summary>
    ''' Used to decide whether a unit conversion factor differs from 1, which is how the chart
    ''' scaling tells that converted units are active.
    ''' </summary>
    Private Const ConversionTolerance As Double = 0.0001
    ''' <summary>
    ''' Longest span in days allowed between start and end date for hourly reports, applied by
    ''' ValidateDateRange.
    ''' </summary>
    Private Const MaxHourlyDays As Integer = 31
    ''' <summary>
    ''' Sensor plotted by the hourly chart; it starts at ETAccumulation and is forced back to it
    ''' whenever another report type is chosen.
    ''' </summary>
    Private _sensorValue As AccCoreFramework.enumETSensorValues = AccCoreFramework.enumETSensorValues.ETAccumulation
    ''' <summary>
    ''' Report chosen in cboReportType; it selects the queries, the chart scaling and the grid
    ''' layout throughout the control.
    ''' </summary>
    Private _reportType As AccCoreFramework.ETReportType = AccCoreFramework.ETReportType.HourlyDetailData
    ''' <summary>
    ''' Both bounds are copied from the two pickers at the start of each grid and chart pass.
    ''' </summary>
    Private _reportStart As Date
    Private _reportEnd As Date
    ''' <summary>
    ''' Totals for the period, filled by GenerateGridDataSource and read by RefreshReport; it must
    ''' hold exactly one row for a summary to be produced.
    ''' </summary>
    Private _totalsTable As DataTable
    ''' <summary>
    ''' Temperature highs and lows for the period; only the hourly and retrieval reports fill it, so
    ''' the daily report leaves it Nothing after RefreshReport clears it.
    ''' </summary>
    Private _tempTable As DataTable
    ''' <summary>
    ''' Summary last computed by RefreshReport and published on the controller's ETSummary; Nothing
    ''' when no single-row total with a positive sample count was found.
    ''' </summary>
    Private _summaryData As AccCoreFramework.ETSummaryData
    Private _syncLock As New Object
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Must be set before Populate; the summary control receives this same instance on each
    ''' refresh.
    ''' </summary>
    Public Property Controller() As ACCController
        Get
            Return _controller
        End Get
        Set(value As ACCController)
            _controller = value
        End Set
    End Property
#End Region

    '==============================================================================================
    '===  Private Methods
    'Populate the chart and grid controls based upon the workbench menu selection
    Public Sub Populate()
        ' Fills both combo boxes, sets both pickers to yesterday, then loads the report once.
        ' Items are added without clearing the lists first.
        Try
            'Populate combo boxes and build display
            Dim itemList As String()                                    'List of report types or sensor values
            Dim elem As AccCoreFramework.enumETSensorValues
            Dim elemName As Object
            Dim rptElem As AccCoreFramework.ETReportType
            Dim rptElemName As Object

            'Populate the sensor values combo box
            itemList = System.Enum.GetNames(GetType(AccCoreFramework.enumETSensorValues))
            ' One entry per enum value, in the order GetValues returns them (ascending by value);
            ' the display text is the localized name, which GetSensorValue maps back to the enum.
            For Each elem In [Enum].GetValues(GetType(AccCoreFramework.enumETSensorValues))
                elemName = GetSensorValueName(elem)
                cboValueFilter.Items.Add(elemName)
            Next
            ' The filter stays enabled because the default report type is HourlyDetailData, the
            ' only one that uses it.
            cboValueFilter.SelectedIndex = 0
            cboValueFilter.Enabled = True

            'First set reportview date ranges to default values (yesterday)
            DateTimePicker1.Value = Now.Date.AddDays(-1)
            DateTimePicker2.Value = DateTimePicker1.Value
            'Populate the select a report combo box
            itemList = System.Enum.GetNames(GetType(AccCoreFramework.ETReportType))
            For Each rptElem In [Enum].GetValues(GetType(AccCoreFramework.ETReportType))
                rptElemName = GetReportTypeName(rptElem)
                cboReportType.Items.Add(rptElemName)
            Next
            cboReportType.SelectedIndex = 0
            ' The report is loaded before the captions are set, so UpdateScreenText sets the
            ' chart's empty text to the no-data string and replaces the one
            ' GenerateChartDataSource just set.
            RefreshReport()
            UpdateScreenText()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Method to return the link table for the report control
    Public Sub GenerateGridDataSource()
        ' Without a controller nothing can be queried, and the grid keeps whatever it showed
        ' before.
        If _controller Is Nothing Then Exit Sub
        Try
            Dim dt As DataTable
            _reportStart = DateTimePicker1.Value
            ' An end date earlier than the start is pulled up to the start, and the picker itself
            ' is changed so the screen shows the range actually queried.
            If DateTimePicker2.Value.Date < _reportStart Then DateTimePicker2.Value = _reportStart                'Only allow valid date pairs
            _reportEnd = DateTimePicker2.Value
            ' Each report type pairs its grid query with a totals query, and "*" asks for all
            ' detail columns. The daily case requests totals with the HourlyDetailData type and
            ' fetches no temperature table, so _tempTable stays as RefreshReport left it.
            Select Case _reportType
                Case AccCoreFramework.ETReportType.HourlyDetailData
                    dt = ACCController.GetETDetailData(_controller, _reportStart, _reportEnd, "*")
                    _totalsTable = ACCController.GetETAndRainTotalsForPeriod(_controller, _reportStart, _reportEnd, AccCoreFramework.ETReportType.HourlyDetailData)
                    _tempTable = ACCController.GetTempHighsAndLowsForPeriod(_controller, _reportStart, _reportEnd, AccCoreFramework.ETReportType.HourlyDetailData)
                Case AccCoreFramework.ETReportType.DailySummaryData                                                       'See if Summary Report selected
                    dt = ACCController.GetETDetailData(_controller, _reportStart, _reportEnd, "ETSummary")
                    _totalsTable = ACCController.GetETAndRainTotalsForPeriod(_controller, _reportStart, _reportEnd, AccCoreFramework.ETReportType.HourlyDetailData)
                Case AccCoreFramework.ETReportType.RetrievalTimes
                    dt = ACCController.GetETRetrievalEvents(_controller, _reportStart, _reportEnd, "*")
                    _totalsTable = ACCController.GetETAndRainTotalsForPeriod(_controller, _reportStart, _reportEnd, AccCoreFramework.ETReportType.RetrievalTimes)
                    _tempTable = ACCController.GetTempHighsAndLowsForPeriod(_controller, _reportStart, _reportEnd, AccCoreFramework.ETReportType.RetrievalTimes)
            End Select
            ' If _reportType matched no case, dt is still Nothing and the grid is cleared.
            grdData.DataSource = dt

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Method to return the link table for the report control
    Public Sub GenerateChartDataSource()
        If _controller Is Nothing Then Exit Sub
        Try
            Dim selectedData As String = ""
            Dim dateString As String
            Dim dt As DataTable
            _reportStart = DateTimePicker1.Value
            ' The date clamp is repeated here, so this method reads a valid range even when called
            ' on its own.
            If DateTimePicker2.Value.Date < _reportStart Then
                DateTimePicker2.Value = _reportStart
            End If
            _reportEnd = DateTimePicker2.Value
            ' Factors of 1 leave values unchanged. They are replaced only for converted units, and
            ' the tolerance checks further down compare them with 1 to tell which case is active.
            Dim etConversionFactor As Single = 1
            Dim windSpeedConversionFactor As Single = 1
            Dim windUnitRate As String = I18n.GetString("CTLE_MPH_1440")
            ' Every flow unit other than Gallons switches ET, rain and wind to the converted
            ' units and the kph caption.
            If _controller.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons Then
                etConversionFactor = ControllerBase.InchesToMillimeters(1)
                windSpeedConversionFactor = ControllerBase.MphToKph(1)
                windUnitRate = I18n.GetString("CTLE_KPH_1441")
            End If
            ' en-US fixes the decimal separator as a period, because the factors are spliced into
            ' a query expression; a factor of 1 becomes "1.000".
            Dim cp As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
            Dim etMultiplier As String = String.Format(cp, "{0:0.000}", etConversionFactor)
            Dim windMultiplier As String = String.Format(cp, "{0:0.000}", windSpeedConversionFactor)
            ' Builds the column expression passed to the detail query. The aliases given here
            ' ([ET], [Rain Accum], [Wind ...]) are the column names that the scaling code and the
            ' grid layout look up later.
            Select Case _reportType
                Case AccCoreFramework.ETReportType.HourlyDetailData                         'See if hourly detail report selected
                    Select Case _sensorValue
                        Case AccCoreFramework.enumETSensorValues.ETAccumulation                'ET Values selected
                            selectedData = "(ET * " & etMultiplier & ") as [ET]"
                        Case AccCoreFramework.enumETSensorValues.AirTemp                'Temperature values selected
                            If _controller.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons Then
                                ' Converts Fahrenheit to Celsius: 5F/9 - 17.7777 equals 5(F -
                                ' 32)/9, so 212 gives 100 and 32 gives about 0.
                                selectedData = "(((5 * Temp)/9)-17.7777) as Temp"
                            Else
                                selectedData = "Temp"
                            End If
                        Case AccCoreFramework.enumETSensorValues.Humidity
                            selectedData = "Humidity"
                        Case AccCoreFramework.enumETSensorValues.Rain
                            selectedData = "(Rain * " & etMultiplier & ") as [Rain Accum]"
                        Case AccCoreFramework.enumETSensorValues.Solar
                            selectedData = "Solar"
                        Case AccCoreFramework.enumETSensorValues.Wind
                            ' The alias embeds the localized unit caption, so the column name
                            ' depends on the I18n text. The wind scaling below looks up "Wind
                            ' (kph)" or "Wind (mph)", so that text must produce one of these
                            ' names.
                            selectedData = "(Wind * " & windMultiplier & ") as [Wind " & windUnitRate & "]"
                    End Select
                    dt = ACCController.GetETDetailData(_controller, _reportStart, _reportEnd, selectedData)
                Case AccCoreFramework.ETReportType.DailySummaryData                                                           'See if Summary Report selected
                    ' The daily report ignores the sensor filter and always requests the ETSummary
                    ' selection.
                    selectedData = "ETSummary"
                    dt = ACCController.GetETDetailData(_controller, _reportStart, _reportEnd, selectedData)
                Case AccCoreFramework.ETReportType.RetrievalTimes
                    ' Retrieval events plot their ETAccumulation column, scaled and renamed to
                    ' [ET] so the scaling code can take its maximum.
                    selectedData = "(ETAccumulation * " & etMultiplier & ") as [ET]"
                    dt = ACCController.GetETRetrievalEvents(_controller, _reportStart, _reportEnd, selectedData)
            End Select
            ' Shown when the table is empty or missing; it is set before binding so that it
            ' applies to this pass.
            UltraChart1.EmptyChartText = I18n.GetString("FRMD_NOREPOR_340")
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ' With rows and columns swapped, each data row becomes a point along the X
                    ' axis, which is why exactly one label is built per row below.
                    UltraChart1.Data.SwapRowsAndColumns = True
                    If _reportType = AccCoreFramework.ETReportType.HourlyDetailData Then
                        ' For hourly data the first column of the table is left out of the plotted
                        ' series.
                        UltraChart1.Data.IncludeColumn(0, False)
                    End If
                    ' Labels are filled in row order and attached with SetRowLabels once the data
                    ' source is set.
                    Dim labels() As String = New String(dt.Rows.Count - 1) {}
                    Dim idx As Integer = 0
                    Dim labelCntr As Integer = 1
                    ' labellim is the spacing between shown hour labels: 3 by default, 6 above 168
                    ' rows and 12 above 336 rows. Thinning applies only to hourly reports with
                    ' more than 48 rows.
                    Dim labellim As Integer = 3
                    Dim recordCount As Integer
                    Dim includeLabel As Boolean = False
                    ' Example: with 200 hourly rows, includeLabel is True and labellim is 6. The
                    ' row at position 12 keeps its hour label (12 Mod 6 = 0), while the row at
                    ' position 7 gets an empty one.
                    If dt.Rows.Count > 48 Then
                        If _reportType = AccCoreFramework.ETReportType.HourlyDetailData Then
                            includeLabel = True
                            If dt.Rows.Count > 336 Then
                                labellim = 12
                            ElseIf dt.Rows.Count > 168 Then
                                labellim = 6
                            End If
                        End If
                    End If
                    For Each dataRow As DataRow In dt.Rows
                        If _reportType = AccCoreFramework.ETReportType.HourlyDetailData Then
                            ' A HourMarker of 0 opens a day, and that row is labelled with the
                            ' short date instead of an hour. If DetailDate does not parse,
                            ' dateString keeps the text from the previous row.
                            If dataRow.Item("HourMarker") = 0 Then          'Show dates for each 24 hour data point
                                Dim detailDate As String = CStr(dataRow.Item("DetailDate"))
                                Try
                                    Dim tDate As Date = CDate(detailDate)
                                    dateString = tDate.ToShortDateString
                                Catch
                                End Try
                            Else
                                If Is24HourFormat() Then
                                    dateString = dataRow.Item("HourMarker")                     'military time
                                Else
                                    ' 12-hour labels carry AM/PM only on multiples of 3: 9 gives
                                    ' "9 AM", 12 gives "12 PM", 15 gives "3 PM" and 14 gives a
                                    ' bare "2".
                                    Dim hr As Integer = dataRow.Item("HourMarker")
                                    If hr <= 11 Then
                                        If hr Mod 3 = 0 Then
                                            dateString = hr & " AM"        'ante meridien
                                        Else
                                            dateString = hr
                                        End If
                                    Else
                                        If hr Mod 3 = 0 Then
                                            If hr = 12 Then
                                                dateString = hr & " PM"        'post meridiem
                                            Else
                                                dateString = hr - 12 & " PM"
                                            End If
                                        Else
                                            dateString = hr - 12
                                        End If
                                    End If
                                End If
                                ' Thinning counts rows by recordCount, the position from the top
                                ' of the table including the date rows, so date rows still show
                                ' their date even when they fall between kept positions.
                                If includeLabel Then
                                    If recordCount Mod labellim <> 0 Then
                                        dateString = ""
                                    End If
                                End If
                            End If
                        Else
                            ' Daily and retrieval rows always get a short date label, and no
                            ' thinning applies to them.
                            If _reportType = AccCoreFramework.ETReportType.DailySummaryData Then
                                dateString = Format(dataRow.Item("DetailDate"), "Short Date")
                            Else
                                dateString = Format(CDate(dataRow.Item("RetrievalTime")), "Short Date")
                            End If
                        End If
                        labels(idx) = dateString
                        recordCount += 1
                        idx += 1
                    Next
                    'Check if number of rows = 1    'need to change chart type
                    If dt.Rows.Count < 2 Then
                        UltraChart1.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ColumnChart
                    Else
                        UltraChart1.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart
                    End If
                    ' Hourly and daily labels lie horizontal; retrieval labels, one date per
                    ' event, are set to face left.
                    If _reportType = AccCoreFramework.ETReportType.HourlyDetailData Or _reportType = AccCoreFramework.ETReportType.DailySummaryData Then
                        UltraChart1.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
                    Else
                        UltraChart1.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
                    End If
                    Select Case _reportType
                        Case AccCoreFramework.ETReportType.HourlyDetailData
                            Select Case _sensorValue
                                Case AccCoreFramework.enumETSensorValues.ETAccumulation
                                    ' Takes the largest value in the [ET] alias column. Below 0.1
                                    ' the axis is fixed at 0 to 0.15; otherwise it gets 50%
                                    ' headroom, so a maximum of 0.4 gives a top of 0.6. If the
                                    ' column holds no values, converting the result to Double
                                    ' throws and the outer handler reports it.
                                    Dim maxValue As Double = dt.Compute("MAX([ET])", "")       'Making sure we change the orientation based upon the actual data
                                    UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
                                    UltraChart1.Axis.Y.RangeMin = 0
                                    UltraChart1.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
                                    If maxValue < 0.1 Then
                                        UltraChart1.Axis.Y.RangeMax = 0.15
                                    Else
                                        UltraChart1.Axis.Y.RangeMax = maxValue + (0.5 * maxValue)
                                    End If
                                Case AccCoreFramework.enumETSensorValues.AirTemp
                                    UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
                                    ' The range is -30 to 120 when the unit is Gallons and
                                    ' temperatures stay Fahrenheit. Otherwise it is -40 to 60 for
                                    ' Celsius.
                                    UltraChart1.Axis.Y.RangeMin = IIf(_controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons, -30, -40)
                                    UltraChart1.Axis.Y.RangeMax = IIf(_controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons, 120, 60)
                                    ' Tick marks fall every 10 degrees across whichever of the two
                                    ' ranges was chosen.
                                    UltraChart1.Axis.Y.TickmarkInterval = 10
                                Case AccCoreFramework.enumETSensorValues.Humidity
                                    UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
                                    UltraChart1.Axis.Y.RangeMin = 0
                                    UltraChart1.Axis.Y.RangeMax = 100
                                Case AccCoreFramework.enumETSensorValues.Rain
                                    ' Rain uses an automatic range, so the chart fits the axis to
                                    ' the data.
                                    UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Automatic
                                Case AccCoreFramework.enumETSensorValues.Solar
                                    UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
                                    UltraChart1.Axis.Y.RangeMin = 0
                                    UltraChart1.Axis.Y.RangeMax = 1200
                                Case AccCoreFramework.enumETSensorValues.Wind
                                    ' The converted case is detected by the wind factor differing
                                    ' from 1. The maximum is converted to Integer, and the axis
                                    ' top is the next multiple of 10 above it: 23 gives 30, and an
                                    ' exact 30 gives 40.
                                    Dim maxWind As Integer            'Compute maximum value for wind
                                    If Math.Abs(windSpeedConversionFactor - 1) > ConversionTolerance Then
                                        maxWind = dt.Compute("MAX([Wind (kph)])", "")
                                    Else
                                        maxWind = dt.Compute("MAX([Wind (mph)])", "")
                                    End If
                                    UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
                                    UltraChart1.Axis.Y.RangeMin = 0
                                    UltraChart1.Axis.Y.RangeMax = ((maxWind \ 10) + 1) * 10
                            End Select

                        Case AccCoreFramework.ETReportType.RetrievalTimes
                            ' Uses the same headroom rule as hourly ET with one extra band: a
                            ' maximum of at least 0.1 but below 1 gets a fixed top of 1.5, and a
                            ' maximum of 2 gives 3.
                            Dim maxValue As Double = dt.Compute("MAX([ET])", "")       'Making sure we change the orientation based upon the actual data
                            UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
                            UltraChart1.Axis.Y.RangeMin = 0
                            UltraChart1.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
                            If maxValue < 0.1 Then
                                UltraChart1.Axis.Y.RangeMax = 0.15
                            ElseIf maxValue < 1 Then
                                UltraChart1.Axis.Y.RangeMax = 1.5
                            Else
                                UltraChart1.Axis.Y.RangeMax = maxValue + (0.5 * maxValue)
                            End If
                        Case AccCoreFramework.ETReportType.DailySummaryData
                            ' The daily axis uses a fixed range from 0 to half an inch, or its
                            ' millimeter equivalent when ET is converted, whatever the data holds.
                            UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
                            If Math.Abs(etConversionFactor - 1) > 0.0001 Then
                                UltraChart1.Axis.Y.RangeMin = 0
                                UltraChart1.Axis.Y.RangeMax = ControllerBase.InchesToMillimeters(1 / 2)
                            Else
                                UltraChart1.Axis.Y.RangeMin = 0
                                UltraChart1.Axis.Y.RangeMax = 1 / 2
                            End If
                        ' Reached only if _reportType holds a value outside the three named cases;
                        ' it applies the same fixed range as the daily report.
                        Case Else
                            UltraChart1.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom
                            If Math.Abs(etConversionFactor - 1) > 0.0001 Then
                                UltraChart1.Axis.Y.RangeMin = 0
                                UltraChart1.Axis.Y.RangeMax = ControllerBase.InchesToMillimeters(1 / 2)
                            Else
                                UltraChart1.Axis.Y.RangeMin = 0
                                UltraChart1.Axis.Y.RangeMax = 1 / 2
                            End If

                    End Select
                    ' Labels are applied after the data source is set. The chart is bound once at
                    ' the end whichever branch ran, so an empty or missing table clears the chart
                    ' and shows the empty-chart text.
                    UltraChart1.DataSource = dt
                    UltraChart1.Data.SetRowLabels(labels)
                Else
                    UltraChart1.DataSource = Nothing
                End If                                                  'End rowcount check
            Else
                UltraChart1.DataSource = Nothing                        'End dt check
            End If
            UltraChart1.DataBind()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Method to update screen text
    Private Sub UpdateScreenText()
        Try
            ' Sets captions again from I18n. The constructor sets the same label and button keys,
            ' and this method also sets the grid text and the chart's no-data text.
            btnUpdate.Text = I18n.GetString("CTLE_UPDATER_1435")
            Label1.Text = I18n.GetString("CTLE_FILTER_1436")
            lblReportType.Text = I18n.GetString("CTLE_REPORTT_1437")
            lblReportStart.Text = I18n.GetString("CTLE_REPORTS_1438")
            lblReportEnd.Text = I18n.GetString("CTLE_REPORTE_1439")
            UltraChart1.EmptyChartText = I18n.GetString("FRMD_NODATAF_331")
            grdData.Text = I18n.GetString("FRMS_ULTRAGR_2077")
            btnExport.Text = I18n.GetString("CTLL_EXPORT_268")
            btnPrint.Text = I18n.GetString("CTLL_PRINT_264")
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Called after initializing the menu filters to update the displayed information on the grid and chart
    Private Sub RefreshReport()
        ' Without a controller the refresh does nothing, and the summary control is left as it
        ' was.
        If _controller Is Nothing Then Exit Sub
        Try
            If _updating Then Exit Sub                                          'Kick out if an update is already running
            ' The flag is raised before any query, so a refresh requested while one is running
            ' returns at once.
            _updating = True
            Me.Cursor = Cursors.WaitCursor
            Dim dt As DataTable
            ' Both tables are cleared first so that values from an earlier report type cannot feed
            ' this summary; report types that do not fill _tempTable leave it Nothing.
            _totalsTable = Nothing                                              'Set totals etc to nothing
            _tempTable = Nothing
            ' The grid pass must run first, because it fills _totalsTable, _tempTable and the grid
            ' data source that this method reads next.
            GenerateGridDataSource()                                            'Generate the data to be displayed in the grid and the total and create the grid data 
            GenerateChartDataSource()                                           'and totals table then grid pointer. 
            ' The grid's data source is read back to decide whether any data exists at all.
            dt = grdData.DataSource
            If Not dt Is Nothing Then
                'Check to see if we can populate the summary report.  Essentially this must be a single days data.
                If Not _totalsTable Is Nothing Then
                    ' A summary is built only when the totals query returns exactly one row; any
                    ' other count sets _summaryData to Nothing.
                    If _totalsTable.Rows.Count = 1 Then
                        _summaryData = New AccCoreFramework.ETSummaryData(_reportType)
                        'Check to select we have a valid sample
                        If Math.Round(_totalsTable.Rows(0).Item("DaysSampled"), 0) > 0 Then
                            _summaryData.TotalET = _totalsTable.Rows(0).Item("TotalET")
                            _summaryData.AverageETRate = _summaryData.TotalET / Math.Round(_totalsTable.Rows(0).Item("DaysSampled"), 0)
                            _summaryData.TotalRain = _totalsTable.Rows(0).Item("TotalRain")
                            _summaryData.AverageRainRate = _summaryData.TotalRain / Math.Round(_totalsTable.Rows(0).Item("DaysSampled"), 0)
                            ' Temperatures are optional. They are copied only when exactly one
                            ' high/low row exists, and any failure reading them is ignored so that
                            ' the ET and rain figures are kept.
                            Try
                                If Not _tempTable Is Nothing Then
                                    If _tempTable.Rows.Count = 1 Then
                                        _summaryData.HighTemp = _tempTable.Rows(0).Item("MaxTemp")
                                        _summaryData.LowTemp = _tempTable.Rows(0).Item("MinTemp")
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Else
                            _summaryData = Nothing
                        End If
                    Else
                        _summaryData = Nothing
                    End If
                Else
                    _summaryData = Nothing
                End If
                ' The summary is published on the controller, which the summary control reads when
                ' its Populate runs.
                _controller.ETSummary = _summaryData
                'Populate the summary screen
                CtlETSummaryReport1.Controller = _controller
                CtlETSummaryReport1.Populate()
            Else
                ' With no grid data, the summary is cleared through the controller that the
                ' summary control already holds from an earlier refresh.
                CtlETSummaryReport1.Controller.ETSummary = Nothing
                CtlETSummaryReport1.Populate()
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            ' Runs on every path, including exceptions, so the cursor and the re-entry flag are
            ' restored.
            Me.Cursor = Cursors.Default
            _updating = False
        End Try
    End Sub

    'Event procedures - UI controls ------------------------------------------------------
    'Save current request data then execute report update
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            ' Re-runs the refresh with the current pickers and combo selections; the change
            ' handlers have already recorded those selections.
            RefreshReport()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Event processing when user changes the report type 
    Private Sub cboReportType_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReportType.SelectionChangeCommitted
        'Update the screen and variables
        If _controller Is Nothing Then Exit Sub
        Try
            ' The localized display text is mapped back to the enum, so this lookup and
            ' GetReportTypeName must use the same I18n keys.
            Dim selectedReportName As String = cboReportType.Text
            _reportType = GetReportType(selectedReportName)
            'Set the default values for time and elements
            If _reportType = AccCoreFramework.ETReportType.HourlyDetailData Then
                cboValueFilter.Enabled = True
            Else
                cboValueFilter.SelectedIndex = 0                'Set to ET
                _sensorValue = AccCoreFramework.enumETSensorValues.ETAccumulation
                cboValueFilter.Enabled = False
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Event processing when user changes the value filter 
    Private Sub cboValueFilter_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboValueFilter.SelectionChangeCommitted
        'Update the screen and variables
        If _controller Is Nothing Then Exit Sub
        Try
            ' Records the sensor only; the chart changes on the next refresh.
            Dim selectedValueFilter As String = cboValueFilter.Text
            _sensorValue = GetSensorValue(selectedValueFilter)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Event procedures - grid ------------------------------------------------------------
    Private Sub grdData_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdData.InitializeLayout
        Try
            ' Runs whenever the grid gets a new layout. Each column is handled only if it exists,
            ' because the set of returned columns depends on the report type.
            If grdData.DataSource IsNot Nothing Then
                Dim metric As Boolean
                ' Here metric is True only for Gallons. That case takes the first caption key
                ' of each pair below.
                If _controller.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons Then
                    metric = False
                Else
                    metric = True
                End If
                ' Each block sets a localized caption, a display position and a numeric format.
                ' Most position changes have their own Try so that a failure there does not stop
                ' the remaining columns.
                Select Case _reportType
                    Case AccCoreFramework.ETReportType.HourlyDetailData
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("DetailDate") Then
                            grdData.DisplayLayout.Bands(0).Columns("DetailDate").Header.Caption = I18n.GetString("CTLA_DATE_1266")
                            Try : grdData.DisplayLayout.Bands(0).Columns("DetailDate").Header.VisiblePosition = 1 : Catch ex As Exception : End Try
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("HourMarker") Then
                            grdData.DisplayLayout.Bands(0).Columns("HourMarker").Header.Caption = I18n.GetString("CTLE_HOUR_1443")
                            Try : grdData.DisplayLayout.Bands(0).Columns("HourMarker").Header.VisiblePosition = 2 : Catch ex As Exception : End Try
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("ET") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("ET").Header.Caption = I18n.GetString("CTLE_ETIN_1444")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("ET").Header.Caption = I18n.GetString("CTLE_ETMM_1445")
                            End If
                            Try : grdData.DisplayLayout.Bands(0).Columns("ET").Header.VisiblePosition = 3 : Catch ex As Exception : End Try
                            ' N4 shows four decimal places; temperatures use N2 and wind N1 in the
                            ' same way.
                            grdData.DisplayLayout.Bands(0).Columns("ET").Format = "N4"
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Rain") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("Rain").Header.Caption = I18n.GetString("CTLE_RAININ_2221")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("Rain").Header.Caption = I18n.GetString("CTLE_RAINMM_2220")
                            End If
                            Try : grdData.DisplayLayout.Bands(0).Columns("Rain").Header.VisiblePosition = 4 : Catch ex As Exception : End Try
                            grdData.DisplayLayout.Bands(0).Columns("Rain").Format = "N4"
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Temp") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("Temp").Header.Caption = I18n.GetString("CTLE_TEMPF_1446")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("Temp").Header.Caption = I18n.GetString("CTLE_TEMPC_1447")
                            End If
                            Try : grdData.DisplayLayout.Bands(0).Columns("Temp").Header.VisiblePosition = 5 : Catch ex As Exception : End Try
                            grdData.DisplayLayout.Bands(0).Columns("Temp").Format = "N2"
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Humidity") Then
                            Try
                                grdData.DisplayLayout.Bands(0).Columns("Humidity").Header.VisiblePosition = 6
                                grdData.DisplayLayout.Bands(0).Columns("Humidity").Header.Caption = I18n.GetString("CTLE_HUMIDIT_2223")
                            Catch ex As Exception
                            End Try
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Solar") Then
                            grdData.DisplayLayout.Bands(0).Columns("Solar").Header.Caption = I18n.GetString("CTLE_SOLARWA_2222")
                            Try : grdData.DisplayLayout.Bands(0).Columns("Solar").Header.VisiblePosition = 7 : Catch ex As Exception : End Try
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Wind") Then
                            grdData.DisplayLayout.Bands(0).Columns("Wind").Format = "N1"
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("Wind").Header.Caption = I18n.GetString("CTLE_WINDMPH_1448")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("Wind").Header.Caption = I18n.GetString("CTLE_WINDKPH_1449")
                            End If
                            Try : grdData.DisplayLayout.Bands(0).Columns("Wind").Header.VisiblePosition = 8 : Catch ex As Exception : End Try
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Rain Accum") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("Rain Accum").Header.Caption = I18n.GetString("CTLE_RAININ_2221")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("Rain Accum").Header.Caption = I18n.GetString("CTLE_RAINMM_2220")
                            End If
                            Try : grdData.DisplayLayout.Bands(0).Columns("Rain Accum").Header.VisiblePosition = 4 : Catch ex As Exception : End Try
                            grdData.DisplayLayout.Bands(0).Columns("Rain Accum").Format = "N2"
                        End If
                    Case AccCoreFramework.ETReportType.DailySummaryData
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("DetailDate") Then
                            grdData.DisplayLayout.Bands(0).Columns("DetailDate").Header.Caption = I18n.GetString("CTLA_DATE_1266")
                            Try : grdData.DisplayLayout.Bands(0).Columns("DetailDate").Header.VisiblePosition = 1 : Catch ex As Exception : End Try
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("ET") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("ET").Header.Caption = I18n.GetString("CTLE_ETIN_1444")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("ET").Header.Caption = I18n.GetString("CTLE_ETMM_1445")
                            End If
                            Try : grdData.DisplayLayout.Bands(0).Columns("ET").Header.VisiblePosition = 3 : Catch ex As Exception : End Try
                            grdData.DisplayLayout.Bands(0).Columns("ET").Format = "N4"
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Rain") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("Rain").Header.Caption = I18n.GetString("CTLE_RAININ_2221")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("Rain").Header.Caption = I18n.GetString("CTLE_RAINMM_2220")
                            End If
                            Try : grdData.DisplayLayout.Bands(0).Columns("Rain").Header.VisiblePosition = 4 : Catch ex As Exception : End Try
                            grdData.DisplayLayout.Bands(0).Columns("Rain").Format = "N4"
                        End If

                    Case AccCoreFramework.ETReportType.RetrievalTimes
                        ' RetrievalTime uses the general format G, which shows date and time, and
                        ' a wider column to fit both.
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("RetrievalTime") Then
                            grdData.DisplayLayout.Bands(0).Columns("RetrievalTime").Header.Caption = I18n.GetString("CTLE_RETRIEV_1450")
                            Try
                                grdData.DisplayLayout.Bands(0).Columns("RetrievalTime").Format = "G"
                                grdData.DisplayLayout.Bands(0).Columns("RetrievalTime").Width = 175
                                grdData.DisplayLayout.Bands(0).Columns("RetrievalTime").Header.VisiblePosition = 1
                            Catch ex As Exception
                            End Try
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("ETAccumulation") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("ETAccumulation").Header.Caption = I18n.GetString("CTLE_ETIN_1444")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("ETAccumulation").Header.Caption = I18n.GetString("CTLE_ETMM_1445")
                            End If
                            ' These position settings are not wrapped, so a failure here reaches
                            ' the outer handler and skips the rest of the layout.
                            grdData.DisplayLayout.Bands(0).Columns("ETAccumulation").Header.VisiblePosition = 2
                            grdData.DisplayLayout.Bands(0).Columns("ETAccumulation").Format = "N4"
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("RainAccumulation") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("RainAccumulation").Header.Caption = I18n.GetString("CTLE_RAININ_2221")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("RainAccumulation").Header.Caption = I18n.GetString("CTLE_RAINMM_2220")
                            End If
                            grdData.DisplayLayout.Bands(0).Columns("RainAccumulation").Format = "N4"
                            Try : grdData.DisplayLayout.Bands(0).Columns("RainAccumulation").Header.VisiblePosition = 3 : Catch ex As Exception : End Try
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Temp") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("Temp").Header.Caption = I18n.GetString("CTLE_TEMPF_1446")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("Temp").Header.Caption = I18n.GetString("CTLE_TEMPC_1447")
                            End If
                            grdData.DisplayLayout.Bands(0).Columns("Temp").Header.VisiblePosition = 4
                            grdData.DisplayLayout.Bands(0).Columns("Temp").Format = "N2"
                        End If
                        ' Wind captions come in pairs of keys chosen by the metric flag, in the
                        ' same way as ET and rain.
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("WindHour") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("WindHour").Header.Caption = I18n.GetString("CTLE_WINDHOU_1452")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("WindHour").Header.Caption = I18n.GetString("CTLE_WINDHOU_1453")
                            End If
                            Try : grdData.DisplayLayout.Bands(0).Columns("WindHour").Header.VisiblePosition = 5 : Catch ex As Exception : End Try
                            grdData.DisplayLayout.Bands(0).Columns("WindHour").Format = "N1"
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("WindMinute") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("WindMinute").Header.Caption = I18n.GetString("CTLE_WINDMIN_1454")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("WindMinute").Header.Caption = I18n.GetString("CTLE_WINDMIN_1455")
                            End If
                            Try : grdData.DisplayLayout.Bands(0).Columns("WindMinute").Header.VisiblePosition = 6 : Catch ex As Exception : End Try
                            grdData.DisplayLayout.Bands(0).Columns("WindMinute").Format = "N1"
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Rain Accum") Then
                            If metric Then
                                grdData.DisplayLayout.Bands(0).Columns("Rain Accum").Header.Caption = I18n.GetString("CTLE_RAININ_2221")
                            Else
                                grdData.DisplayLayout.Bands(0).Columns("Rain Accum").Header.Caption = I18n.GetString("CTLE_RAINMM_2220")
                            End If
                            grdData.DisplayLayout.Bands(0).Columns("Rain Accum").Format = "N4"
                        End If
                        If grdData.DisplayLayout.Bands(0).Columns.Exists("Solar") Then
                            grdData.DisplayLayout.Bands(0).Columns("Solar").Header.Caption = I18n.GetString("CTLE_SOLARWA_2222")
                            Try : grdData.DisplayLayout.Bands(0).Columns("Solar").Header.VisiblePosition = 7 : Catch ex As Exception : End Try
                        End If
                End Select
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '==============================================================================================
    '===  Constructor and Destructor
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            ' InitializeComponent must run before any control is touched. Panel1 is fixed
            ' afterwards so that resizing the screen leaves its size alone.
            SplitContainerBottom.FixedPanel = FixedPanel.Panel1     'Ensure no splitter adjustment when screens are resized

            'Add any initialization after the InitializeComponent() call.
            lblReportType.Text = I18n.GetString("CTLE_REPORTT_1437")
            Label1.Text = I18n.GetString("CTLE_FILTER_1436")
            lblReportStart.Text = I18n.GetString("CTLE_REPORTS_1438")
            lblReportEnd.Text = I18n.GetString("CTLE_REPORTE_1439")
            btnUpdate.Text = I18n.GetString("CTLE_UPDATER_1435")
            btnExport.Text = I18n.GetString("CTLL_EXPORT_268")
            btnPrint.Text = I18n.GetString("CTLL_PRINT_264")

            'Setting the Date Time picker formats
            Me.DateTimePicker1.CustomFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern
            DateTimePicker1.Format = DateTimePickerFormat.Custom
            Me.DateTimePicker2.CustomFormat = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern
            DateTimePicker2.Format = DateTimePickerFormat.Custom

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Event update date range if user changes date range and is using hourly detail
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        ' Only hourly reports keep the end date in step with the start. For other types,
        ' GenerateGridDataSource pulls an earlier end date up when the data is queried.
        If _reportType = AccCoreFramework.ETReportType.HourlyDetailData Then
            'Set end date as necessary
            If DateTimePicker1.Value > DateTimePicker2.Value Then
                DateTimePicker2.Value = DateTimePicker1.Value
            End If
            ' After the end date is moved forward, the range is capped at MaxHourlyDays.
            ValidateDateRange()
        End If
    End Sub

    'Event to validate data ranges and update the date range controls if hourly report selected
    Private Sub ValidateDateRange()
        Try
            If _reportType = AccCoreFramework.ETReportType.HourlyDetailData Then             'Make sure end date is within range of start date of user selected report type
                ' Example: an end date 40 days after the start exceeds 31, so the end becomes the
                ' start plus 31 days. A span of exactly 31 days is kept.
                If (DateTimePicker2.Value - DateTimePicker1.Value).Days > 31 Then
                    DateTimePicker2.Value = DateTimePicker1.Value.AddDays(MaxHourlyDays)
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Events to handle click events
    Private Sub PrevDayButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevDayButton.Click
        Try
            ' Moves only the start date. For hourly reports, the ValueChanged handler then moves
            ' the end date if needed before the refresh runs.
            DateTimePicker1.Value = DateAdd(DateInterval.Day, -1, DateTimePicker1.Value)
            RefreshReport()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub NextDayButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextDayButton.Click
        Try
            ' Stepping the start past the end date moves the end with it for hourly reports; for
            ' other types the data pass pulls the end up.
            DateTimePicker1.Value = DateAdd(DateInterval.Day, 1, DateTimePicker1.Value)
            RefreshReport()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Return the current date stamp used in export file names
    Private Function GetDateStamp() As String
        Try
            ' If the stamp cannot be produced, the handler runs and the function falls off its
            ' end, returning Nothing, which joins the file name as an empty string.
            Return ApplicationFeaturesManager.GetDateAs_yyyMMdd()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function

    'Event handlers to print and export report data
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ' The printer control takes the grid itself and a default width of 768, and the
            ' preview opens modally over this control only if CanShowPreview accepts the grid.
            CtlUltraReportPrinter1.GridPointer = grdData
            CtlUltraReportPrinter1.ReportWidth = 768                                'Default report width
            If CtlUltraReportPrinter1.CanShowPreview(grdData) Then
                CtlUltraReportPrinter1.UltraPrintPreviewDialog1.ShowDialog(Me)
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'Export button clicked.  Export table data to excel spreadsheet
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' Created outside the Try so that the Finally can dispose of it on every path.
        Dim saveFileDialog1 As SaveFileDialog = New SaveFileDialog()
        Try
            Dim rptType As String = cboReportType.Text                                                      'Define report type for export
            ' Suggested name: the Reports subfolder of the common application data folder, then
            ' ET_, the report's display name, the date stamp and .xls.
            Dim fileName As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports\ET_" & rptType & "_" & GetDateStamp() & ".xls"
            ' Nothing is exported when the grid has no source, and an empty DataTable produces a
            ' message instead of an empty file.
            If grdData.DataSource Is Nothing Then Exit Sub
            If TypeOf (grdData.DataSource) Is DataTable Then
                If CType(grdData.DataSource, DataTable).Rows.Count = 0 Then         'If no data, show message
                    MessageBox.Show(I18n.GetString("CTLE_NODATAT_1456"), I18n.GetString("CTLE_EXPORTE_1457"), MessageBoxButtons.OK)
                    Exit Sub
                End If
            End If
            If CtlUltraReportPrinter1.CanShowPreview(grdData) Then
                saveFileDialog1.OverwritePrompt = True
                saveFileDialog1.FileName = fileName
                saveFileDialog1.DefaultExt = "xls"
                saveFileDialog1.Filter = "Excel files (*.xls)|*.xls"
                saveFileDialog1.InitialDirectory = fileName
                ' Exports only when the dialog is confirmed, and the chosen path replaces the
                ' suggested one.
                If saveFileDialog1.ShowDialog() = DialogResult.OK Then
                    fileName = saveFileDialog1.FileName
                    If Not (CtlUltraReportPrinter1) Is Nothing Then
                        'export the grid
                        CtlUltraReportPrinter1.UltraGridExcelExporter1.Export(grdData, fileName)
                        Try
                            ' Opens the exported file with the program associated with .xls; a
                            ' failure here does not undo the export.
                            System.Diagnostics.Process.Start(fileName)
                        Catch ex As Exception
                            'Description: Ignore if we cannot open the 
                            'exported file                  
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            ' Errors raised while disposing the dialog are reported rather than propagated.
            Try : If Not (saveFileDialog1 Is Nothing) Then saveFileDialog1.Dispose()
            Catch ex As Exception : _exceptionHandler.HandleException(ex, True) : End Try
        End Try
    End Sub

    '==============================================================================================
    '===  Utility Methods
    'Method to return the report name assciated with a report type enum
    Private Function GetReportTypeName(ByVal reportType As AccCoreFramework.ETReportType) As String
        ' Returns Nothing for a value outside the three cases. The keys must match those in
        ' GetReportType for the display-name round trip to work.
        Select Case reportType
            Case AccCoreFramework.ETReportType.HourlyDetailData
                Return I18n.GetString("CTLE_HOURLYD_2224")
            Case AccCoreFramework.ETReportType.DailySummaryData
                Return I18n.GetString("CTLE_DAILYSU_2225")
            Case AccCoreFramework.ETReportType.RetrievalTimes
                Return I18n.GetString("CTLE_RETRIEV_2226")
        End Select
    End Function

    'Method to return the enum value associated with a string
    Private Function GetReportType(ByVal reportName As String) As AccCoreFramework.ETReportType
        ' Reverse of GetReportTypeName, comparing against the same localized strings. Option
        ' Compare Text makes the match case-insensitive, and an unmatched name returns the enum's
        ' zero value.
        Select Case reportName
            Case I18n.GetString("CTLE_HOURLYD_2224")
                Return AccCoreFramework.ETReportType.HourlyDetailData
            Case I18n.GetString("CTLE_DAILYSU_2225")
                Return AccCoreFramework.ETReportType.DailySummaryData
            Case I18n.GetString("CTLE_RETRIEV_2226")
                Return AccCoreFramework.ETReportType.RetrievalTimes
        End Select
    End Function

    'Method to return strings used to identify sensor values or data types
    Private Function GetSensorValueName(ByVal sensorValue As AccCoreFramework.enumETSensorValues) As String
        ' Gives the display names for the sensor combo box, using the same keys that
        ' GetSensorValue matches; a value outside these cases returns Nothing.
        Select Case sensorValue
            Case AccCoreFramework.enumETSensorValues.ETAccumulation
                Return I18n.GetString("CTLE_ETACCUM_2227")
            Case AccCoreFramework.enumETSensorValues.Solar
                Return I18n.GetString("CTLE_SOLAR_2228")
            Case AccCoreFramework.enumETSensorValues.AirTemp
                Return I18n.GetString("CTLE_AIRTEMP_2229")
            Case AccCoreFramework.enumETSensorValues.Humidity
                Return I18n.GetString("CTLE_HUMIDIT_2223")
            Case AccCoreFramework.enumETSensorValues.Wind
                Return I18n.GetString("CTLE_WIND_2230")
            Case AccCoreFramework.enumETSensorValues.Rain
                Return I18n.GetString("CTLE_RAIN_2231")
        End Select
    End Function

    'Method to return the enum value associated with a string
    Private Function GetSensorValue(ByVal sensorName As String) As AccCoreFramework.enumETSensorValues
        ' Reverse of GetSensorValueName. The comparison is case-insensitive, and an unmatched name
        ' returns the enum's zero value.
        Select Case sensorName
            Case I18n.GetString("CTLE_ETACCUM_2227")
                Return AccCoreFramework.enumETSensorValues.ETAccumulation
            Case I18n.GetString("CTLE_SOLAR_2228")
                Return AccCoreFramework.enumETSensorValues.Solar
            Case I18n.GetString("CTLE_AIRTEMP_2229")
                Return AccCoreFramework.enumETSensorValues.AirTemp
            Case I18n.GetString("CTLE_HUMIDIT_2223")
                Return AccCoreFramework.enumETSensorValues.Humidity
            Case I18n.GetString("CTLE_WIND_2230")
                Return AccCoreFramework.enumETSensorValues.Wind
            Case I18n.GetString("CTLE_RAIN_2231")
                Return AccCoreFramework.enumETSensorValues.Rain
        End Select
    End Function

    'No data has been returned.  
    Private Sub UltraChart1_InvalidDataReceived(ByVal sender As System.Object, ByVal e As Infragistics.UltraChart.Shared.Events.ChartDataInvalidEventArgs) Handles UltraChart1.InvalidDataReceived
        Try
            ' Replaces the chart's invalid-data message with the localized no-report text in a
            ' centred, blue, bold 14-point font; FontSizeBestFit is turned off so that the fixed
            ' size is kept.
            e.Text = I18n.GetString("FRMD_NOREPOR_340")
            e.LabelStyle.FontColor = Color.Blue
            e.LabelStyle.Font = New Font(I18n.GetString("FNT_FAMILY_ARIAL_3"), 14, I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Point)
            e.LabelStyle.HorizontalAlign = System.Drawing.StringAlignment.Center
            e.LabelStyle.VerticalAlign = StringAlignment.Center
            e.LabelStyle.FontSizeBestFit = False
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
