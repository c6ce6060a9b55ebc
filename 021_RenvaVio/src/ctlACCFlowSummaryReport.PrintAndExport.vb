' Prints and exports the ACC flow summary as Excel spreadsheets and a PDF report. A date-range
' export picks a flow-unit factor from the current controller's site and builds the PDF from the
' visible chart and a detail band. It then calls GetFlowTotals, which runs a pivot query giving
' one row per controller and one column per day, rebinds the grid and exports it. The SQL is
' assembled from the date lists of ConstructCommdateString and the controller filter of
' ConstructControllerstring. The result is kept in m_FlowTotalTable, which the PDF step and
' PopulateConvertedFlowData read. Most errors go to one shared handler rather than being rethrown.
Imports IMSCore.CoreFramework
Imports L337Toolkit.CGoalpostIntegration
Imports DraraRen
Imports System.IO
Imports System.Data.SqlClient
Imports SMControlsLib
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.mdlDeclarations
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports Infragistics.Excel
Imports Infragistics.Documents.Excel
Imports System.Drawing.Imaging
Imports ControllerEmulation
Imports GenericCommManager
Imports Infragistics.Documents.Report
Imports Infragistics.Documents.Report.Document
Imports Infragistics.Documents.Report.Section
Imports Infragistics.Documents.Report.Band
Imports Infragistics.Win.UltraWinGrid.DocumentExport
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports System.Globalization

Partial Public Class ctlACCFlowSummaryReport
    Inherits UserControl

    ''' <summary>
    ''' Every outer Catch in this file hands its exception here with True as the second argument.
    ''' Failures of Process.Start when opening a produced file are swallowed instead.
    ''' </summary>
    Private m_UnexpectedErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlACCFlowSummaryReport")

#Region "Events"

    ''' <summary>
    ''' In single-day mode the print is raised only as the PrintReport event, and only when the
    ''' source is the local database, so single-day mode with any other source does nothing.
    ''' Date-range mode opens the grid's print preview when the printer control says the grid can be
    ''' previewed.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            If optReportSingleDay.Checked = True Then
                If Me.m_reportMode = ACCReportSourceType.LocalDB Then
                    RaiseEvent PrintReport(Me)
                    Return
                End If
            Else
                If Me.CtlUltraReportPrinter1.CanShowPreview(Me.gridACCFlowTotals) Then
                    Me.CtlUltraReportPrinter1.UltraPrintPreviewDialog1.ShowDialog(Me)
                End If
            End If

        Catch ex As Exception

            m_UnexpectedErrorHandler.HandleException(ex, True)

        End Try

    End Sub
#End Region

#Region "ACC Flow Report in PDF format For Printing and Exporting"
    ''' <summary>
    ''' Replaced by a new Report on each RenderACCFlowReportPDF call, so nothing from an earlier PDF
    ''' carries over.
    ''' </summary>
    Private ACCFlowPdfReport As Infragistics.Documents.Report.Report

    'This is to hold the datasource of Detail report 
    Private ACCFlowDetailReportDataSource As DataTable
    'This is for retriving data from ACCFlowtotals from start date to end date, this is for Exporting 
    'to excel file, while the UI grid(gridAccFlowtotals) is storing for specifiec date
    Private m_FlowTotalTable As DataTable

    ''' <summary>
    ''' Controllers chosen for a multi-controller report. When the list is empty, the summary row
    ''' falls back to m_ReportCurrentController and ConstructControllerstring yields a filter that
    ''' matches no row.
    ''' </summary>
    Private m_ReportSingleController As New List(Of ControllerBase)

    ''' <summary>
    ''' Defaults to the local database, and btnPrint_Click reads it to decide whether a single-day
    ''' print is handed to the PrintReport event.
    ''' </summary>
    Private m_reportMode As ACCReportSourceType = ACCReportSourceType.LocalDB
#End Region




#Region "Properties"

    ''' <summary>
    ''' The controller currently selected in the ACC Flow Report screen
    ''' </summary>
    Private m_ReportCurrentController As ControllerBase

#End Region

#Region "Exporting data to CVS and PDF file"
    ''' <summary>
    ''' Exporting the Flow Totals (gridACCFlowTotals.Datasource  SINGLE DAY mode) to Excel file.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim filename As String = ""
        Try
            Me.Cursor = Cursors.WaitCursor

            ' A hidden grid skips straight to the PDF path in the outer Else below.
            If Me.gridACCFlowTotals.Visible Then
                If optReportSingleDay.Checked = True Then

                    ' A grid with no data source means nothing was loaded for the day, so the user
                    ' is told and no file is written.
                    If Me.gridACCFlowTotals.DataSource Is Nothing Then
                        MessageBox.Show("No Flow Totals for selected", "Export Flow Totals", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If

                    ' The timestamp, down to the second, keeps successive exports from overwriting
                    ' each other unless two land in the same second.
                    filename = ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Reports\" + "FlowTotals_SingleDay_" + Format(DateAndTime.Now, "yyyy.MM.dd H.mm.ss") + ".xls"

                    ' The grid must be previewable before it is exported, and the spreadsheet
                    ' mirrors the grid as it is displayed.
                    If Me.CtlUltraReportPrinter1.CanShowPreview(Me.gridACCFlowTotals) Then
                        If Not (Me.CtlUltraReportPrinter1 Is Nothing) Then

                            Me.CtlUltraReportPrinter1.UltraGridExcelExporter1.Export(Me.gridACCFlowTotals, filename)

                            Try
                                ' Opening the file with its associated program may fail. The error
                                ' is ignored because the spreadsheet is already saved.
                                System.Diagnostics.Process.Start(filename)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Else
                    ' The factor is 1 for gallons, so it converts gallon totals to the site's
                    ' unit: 100 gallons become 378.5 liters or about 0.3785 cubic meters. Any unit
                    ' not listed leaves the factor at 0.
                    Dim flowUnitsConversionFactor As Double
                    Select Case Me.m_ReportCurrentController.Site.System.WaterFlowUnit
                        Case FlowUnit_e.Gallons
                            flowUnitsConversionFactor = 1
                        Case FlowUnit_e.Liters
                            flowUnitsConversionFactor = 3.785
                        Case FlowUnit_e.CubicMeters
                            flowUnitsConversionFactor = 0.003785411784
                    End Select

                    ' Builds the PDF and then, through GetFlowTotals, reloads the range into the
                    ' grid and writes the spreadsheet. The DataSource check below therefore sees
                    ' the reloaded grid.
                    RenderACCFlowReportPDF(flowUnitsConversionFactor)

                    If Me.gridACCFlowTotals.DataSource Is Nothing Then
                        MessageBox.Show("No Flow Totals for selected", "Export Flow Totals", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If

                    filename = ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Reports\" + "FlowTotals_DateRange_" + Format(DateAndTime.Now, "yyyy.MM.dd H.mm.ss") + ".xls"
                End If
            Else
                ' Same unit mapping as the date-range branch above, applied when the grid is
                ' hidden.
                Dim flowUnitsConversionFactor As Double
                Select Case Me.m_ReportCurrentController.Site.System.WaterFlowUnit
                    Case FlowUnit_e.Gallons
                        flowUnitsConversionFactor = 1
                    Case FlowUnit_e.Liters
                        flowUnitsConversionFactor = 3.785
                    Case FlowUnit_e.CubicMeters
                        flowUnitsConversionFactor = 0.003785411784
                End Select

                RenderACCFlowReportPDF(flowUnitsConversionFactor)
            End If

        Catch ex As Exception

            m_UnexpectedErrorHandler.HandleException(ex, True)

        Finally
            ' Restored in Finally so the wait cursor clears even after an early Return or an
            ' error.
            Me.Cursor = Cursors.Default
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Builds a letter-size PDF with a repeating title header, the visible chart and, in date-range
    ''' mode, a detail band. It publishes and opens the PDF, then calls GetFlowTotals to reload the
    ''' grid and export the spreadsheet. It does nothing when m_FlowTotalTable is Nothing or empty,
    ''' so an export before any data is loaded produces neither file.
    ''' </summary>
    Private Sub RenderACCFlowReportPDF(ByVal flowUnitsConversionFactor As Double)
        Try

            If Me.m_FlowTotalTable Is Nothing Then Return
            If (Me.m_FlowTotalTable.Rows.Count = 0) Then Return

            Me.ACCFlowPdfReport = New Report()

            Me.ACCFlowPdfReport.Preferences.Printing.PaperSize = Infragistics.Documents.Report.Preferences.Printing.PaperSize.Letter
            Me.ACCFlowPdfReport.Preferences.Printing.PaperOrientation = Infragistics.Documents.Report.Preferences.Printing.PaperOrientation.Landscape

            Me.ACCFlowPdfReport.Preferences.Printing.FitToMargins = True

            ' Add a Section to the Report      
            Dim Section1 As ISection = Me.ACCFlowPdfReport.AddSection()
            Section1.PagePaddings.Left = 25
            Section1.PagePaddings.Right = 25
            Section1.PagePaddings.Top = 25
            Section1.PagePaddings.Bottom = 25

            Dim Section1Header As ISectionHeader = Section1.AddHeader()
            ' Repeat puts the title header on every page of the section, not just the first.
            Section1Header.Repeat = True
            Section1Header.Height = 60

            Dim Section1Text As Infragistics.Documents.Report.Text.IText = Section1Header.AddText(0, 25)
            Section1Text.Paddings.Top = 15
            Section1Text.Paddings.Left = 25
            Section1Text.Paddings.Bottom = 15

            Section1Text.Alignment = New Infragistics.Documents.Report.TextAlignment(Infragistics.Documents.Report.Alignment.Left, Infragistics.Documents.Report.Alignment.Middle)
            Section1Text.Height = New Infragistics.Documents.Report.RelativeHeight(50)
            Dim strTitle As String
            ' Both branches write the same title, so the source mode does not change the heading.
            If Me.m_reportMode = ACCReportSourceType.LocalDB Then 'Now the report data pulled from LOCAL DB
                Section1Text.AddContent("ACC Flow Report")
            Else
                Section1Text.AddContent("ACC Flow Report")
            End If

            Section1Text.AddLineBreak()
            ' The units label is read from SystemObject, separately from the site unit that chose
            ' the caller's conversion factor.
            Select Case Me.SystemObject.GetFlowUnits()
                Case FlowUnit_e.Gallons
                    strTitle = "Gallons"
                Case FlowUnit_e.CubicMeters
                    strTitle = "Cubic Meters"
                Case FlowUnit_e.Liters
                    strTitle = "Liters"
            End Select
            Section1Text.AddContent("Flow Units: " + strTitle)
            ' The path is fixed before the chart is drawn because ConstructPDFFriendlyChart
            ' receives it as well.
            Dim reportFileName As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Reports\" + "FlowReport_" + Format(DateAndTime.Now, "yyyy.MM.dd H.mm.ss") + ".pdf"

            ' The totals chart is used when both charts are visible. With neither visible, the PDF
            ' has no chart.
            If ultraChartFlowTotals.Visible Then

                Dim CanvasFlowDaily As ICanvas = Section1.AddCanvas()
                ConstructPDFFriendlyChart(ultraChartFlowTotals, Section1, CanvasFlowDaily, ACCFlowPdfReport, reportFileName)
            ElseIf (ultraChartDetailFlow.Visible) Then 'This is for Detail graph

                Dim CanvasFlowDetial As ICanvas = Section1.AddCanvas()
                ConstructPDFFriendlyChart(ultraChartDetailFlow, Section1, CanvasFlowDetial, ACCFlowPdfReport, reportFileName)
            End If

            ' Only a date-range report gets the detail band, which HandleCreateSections fills from
            ' ACCFlowDetailReportDataSource.
            If optReportSingleDay.Checked = False Then

                Dim Band As IBand = Section1.AddBand()

                HandleCreateSections(Band, ACCFlowDetailReportDataSource)
            End If

            ' Publish the report to disk      
            ACCFlowPdfReport.Publish(reportFileName, Infragistics.Documents.Report.FileFormat.PDF)
            ' Display the report to the user; as for the spreadsheet, a failure to open it is
            ' ignored and the file stays on disk.
            Try
                System.Diagnostics.Process.Start(reportFileName)
            Catch ex As Exception
            End Try

            ' Runs only after the PDF has been published. If publishing throws, the handler takes
            ' over and the grid is not reloaded.
            GetFlowTotals(flowUnitsConversionFactor)

        Catch ex As Exception

            m_UnexpectedErrorHandler.HandleException(ex, True)

        End Try



    End Sub


    ''' <summary>
    ''' Inserts one summary row at the top of flowTable, which must have Selected, ReportDate and
    ''' Flow columns. With a multi-controller list it joins each controller as site\name with
    ''' commas, so two controllers give "S1\A, S2\B", and it fills in the date text and total. With
    ''' an empty list it uses the current controller with --- placeholders, and it adds nothing when
    ''' there is no current controller.
    ''' </summary>
    Private Sub ConstructPDFFriendlyDataTable(ByVal flowTable As DataTable, ByVal reportDate As String, ByVal totalFlow As Single)

        Dim summaryRow As DataRow
        Dim controllerCounter As Integer
        Dim selectedControllers As String
        Dim selectedController As ControllerBase
        Try
            summaryRow = flowTable.NewRow
            controllerCounter = 0

            If Me.m_ReportSingleController.Count = 0 Then
                If Not (Me.m_ReportCurrentController Is Nothing) Then
                    selectedControllers = Me.m_ReportCurrentController.Site.FullName + "\" + Me.m_ReportCurrentController.FullName
                Else
                    Return
                End If

                summaryRow("Selected") = selectedControllers
                summaryRow("ReportDate") = " --- "
                summaryRow("Flow") = " --- "
                flowTable.Rows.InsertAt(summaryRow, 0)
                Return
            End If

            For Each selectedController In Me.m_ReportSingleController
                ' The last controller gets no separator, so the joined text has no trailing comma.
                If controllerCounter = Me.m_ReportSingleController.Count - 1 Then
                    selectedControllers = selectedControllers + selectedController.Site.FullName + "\" + selectedController.FullName
                Else
                    selectedControllers = selectedControllers + selectedController.Site.FullName + "\" + selectedController.FullName + ", "
                End If
                controllerCounter = controllerCounter + 1
            Next

            summaryRow("Selected") = selectedControllers
            summaryRow("ReportDate") = reportDate
            summaryRow("Flow") = totalFlow
            flowTable.Rows.InsertAt(summaryRow, 0)

        Catch ex As Exception

            m_UnexpectedErrorHandler.HandleException(ex, True)

        End Try
    End Sub


    ''' <summary>
    ''' Lists each day from startDate to EndDate inclusive as a bracketed yyyy-MM-dd column name for
    ''' the pivot query. StringASComma gives entries of the form [d] AS [d] for the select list, and
    ''' any other option gives the bare [d] list for the PIVOT IN clause. A three-day range yields
    ''' three entries, with a comma after all but the last. An EndDate earlier than startDate runs
    ''' no loop passes and returns an empty string, as does an error.
    ''' </summary>
    Private Function ConstructCommdateString(ByVal startDate As Date, ByVal EndDate As Date, ByVal c As StringFormatOption) As String
        Dim mStr As String
        Dim newStr As String = ""
        Dim iMeasureUnit As Integer
        Dim myCounter As Integer
        Dim mstrSingle As String
        Try

            If c = StringFormatOption.StringASComma Then

                If startDate <> EndDate Then

                    ' Inclusive day count, so dates one day apart give 2. Callers pass date-only
                    ' values, which keeps TotalDays whole.
                    iMeasureUnit = EndDate.Subtract(startDate).TotalDays + 1


                    For myCounter = 1 To iMeasureUnit
                        mstrSingle = ""
                        If myCounter = iMeasureUnit Then

                            ' The final entry ends in a space instead of a comma, since the SQL
                            ' text that follows starts a new clause.
                            mstrSingle = (Format(startDate.AddDays(myCounter - 1), "[yyyy-MM-dd]") + " AS [" + Format(startDate.AddDays(myCounter - 1), "yyyy-MM-dd") + "] ")

                        Else
                            mstrSingle = (Format(startDate.AddDays(myCounter - 1), "[yyyy-MM-dd]") + " AS [" + Format(startDate.AddDays(myCounter - 1), "yyyy-MM-dd") + "],")
                        End If


                        newStr = newStr + mstrSingle

                    Next

                Else
                    ' Equal dates give a single column.
                    newStr = Format(startDate, "[yyyy-MM-dd]") + " AS [" + Format(startDate, "yyyy-MM-dd") + "] "
                End If

            Else

                If startDate <> EndDate Then
                    iMeasureUnit = EndDate.Subtract(startDate).TotalDays + 1
                    For myCounter = 1 To iMeasureUnit
                        mstrSingle = ""
                        If myCounter = iMeasureUnit Then
                            mstrSingle = (Format(startDate.AddDays(myCounter - 1), "[yyyy-MM-dd]"))
                        Else
                            ' The comma sits inside the format pattern, where it is copied as
                            ' literal text.
                            mstrSingle = (Format(startDate.AddDays(myCounter - 1), "[yyyy-MM-dd],"))
                        End If
                        newStr = newStr + mstrSingle
                    Next
                Else
                    newStr = Format(startDate, "[yyyy-MM-dd]")
                End If
            End If


            mStr = newStr
            Return mStr

        Catch ex As Exception
            m_UnexpectedErrorHandler.HandleException(ex, True)

        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Produces "C.ControllerID = 3 or C.ControllerID = 8" for two controllers, with no trailing
    ''' "or". An empty list gives "1 = 0", which matches no controller.
    ''' </summary>
    Private Function ConstructControllerstring() As String
        Dim newStr As String = ""
        Dim myCounter As Integer
        Try
            For myCounter = 0 To Me.m_ReportSingleController.Count - 1
                Dim mControllerStr As String = ""
                If myCounter = Me.m_ReportSingleController.Count - 1 Then
                    newStr = newStr + ("C.ControllerID = " + CStr(Me.m_ReportSingleController(myCounter).ControllerID))
                Else
                    newStr = newStr + ("C.ControllerID = " + CStr(Me.m_ReportSingleController(myCounter).ControllerID) + " or ")
                End If

            Next
            If newStr = "" Then newStr = "1 = 0"
            Return newStr


        Catch ex As Exception

            ' On an error the function ends without a Return, so the caller receives Nothing.
            m_UnexpectedErrorHandler.HandleException(ex, True)

        End Try

    End Function


    ''' <summary>
    ''' Runs the pivot query for the given dates, stores the result in a fresh m_FlowTotalTable and
    ''' binds it to the grid. When toUpdateGridDataLoading is True and rows came back, it also
    ''' exports the grid to a timestamped spreadsheet and opens it.
    ''' </summary>
    Private Sub RenderWaterFlowSummaryPDFbtnGetFlowTotals_Click(ByVal flowUnitsConversionFactor As Double, ByVal dtm_dtpStart As Date, ByVal dtm_dtpEnd As Date, Optional ByVal toUpdateGridDataLoading As Boolean = True)
        Dim strFlowUnitsConversionRate As String
        Dim flowSummaryDataAdapter As SqlDataAdapter
        Dim strSelectFlowSummarySql As String

        Dim mculinfo As CultureInfo
        Dim Digits2format As String = "{0:0.000000}"
        Try

            ' Retrieve Flow Totals

            mculinfo = New CultureInfo("en-US")
            ' The factor is formatted with en-US so the SQL text always has a decimal point, never
            ' a comma. It is rounded to six places: 0.003785411784 becomes "0.003785".
            strFlowUnitsConversionRate = String.Format(mculinfo, Digits2format, flowUnitsConversionFactor)

            ' Each controller gives one row, and each day gives one column holding that day's
            ' summed, converted flow, or NULL when the controller has no total for the day. Names
            ' get a three-digit prefix: a localid of 7 gives 1007, whose last three characters
            ' make (007). Controllers with no ACCFlowTotals rows at all do not appear. The date
            ' list is built twice, once with aliases and once bare for PIVOT.
            strSelectFlowSummarySql = "SELECT l.locationid,'(' + RIGHT(POWER(10,3) + l.localid, 3) + ')' + ' ' + l.locationname as [locationname]," +
                "'(' + RIGHT(POWER(10,3) + c.controlleraddress, 3) + ')' + ' ' + c.controllername as [controllername],c.controllerid, " + Me.ConstructCommdateString(dtm_dtpStart, dtm_dtpEnd, StringFormatOption.StringASComma) + " FROM " + "(SELECT controllerID, CommDate, (TotalFlow * " + strFlowUnitsConversionRate + ") as TotalFlow FROM ACCFlowTotals) O " +
                " PIVOT (sum(TotalFlow)  FOR commdate IN (" + Me.ConstructCommdateString(dtm_dtpStart, dtm_dtpEnd, StringFormatOption.StringComma) + ")) P  " +
                " JOIN controllers C ON p.controllerID=c.controllerid JOIN locations l on c.locationid = l.locationid " +
                " WHERE(" + Me.ConstructControllerstring() + ") " + " ORDER BY l.locationid,c.controllerid "


            ' Fill opens and closes the connection, and the Using blocks dispose of it afterwards.
            Using sqlConnection As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                Using cmd As New SqlCommand(strSelectFlowSummarySql, sqlConnection)
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    flowSummaryDataAdapter = New SqlDataAdapter(cmd)

                    Using flowSummaryDataAdapter
                        ' A new table replaces the previous one, so every reader of
                        ' m_FlowTotalTable sees the latest query.
                        m_FlowTotalTable = New DataTable("ControllerFlows")
                        flowSummaryDataAdapter.Fill(m_FlowTotalTable)
                    End Using
                End Using
            End Using

            Me.gridACCFlowTotals.DataSource = m_FlowTotalTable
            Me.gridACCFlowTotals.DataBind()


            If toUpdateGridDataLoading = True Then


                ' An empty result leaves an empty grid bound and writes no file.
                If m_FlowTotalTable.Rows.Count > 0 Then

                    Dim filename As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Reports\" + "FlowTotals_" + Format(DateAndTime.Now, "yyyy.MM.dd H.mm.ss") + ".xls"


                    If Me.CtlUltraReportPrinter1.CanShowPreview(Me.gridACCFlowTotals) Then
                        If Not (Me.CtlUltraReportPrinter1 Is Nothing) Then

                            Me.CtlUltraReportPrinter1.UltraGridExcelExporter1.Export(Me.gridACCFlowTotals, filename)

                            Try
                                System.Diagnostics.Process.Start(filename)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            m_UnexpectedErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the range chosen in dtpStart and dtpEnd, with the times dropped so
    ''' ConstructCommdateString counts whole days, and always asks for the spreadsheet export.
    ''' </summary>
    Private Sub GetFlowTotals(ByVal flowUnitsConversionFactor As Double)
        Try
            Me.RenderWaterFlowSummaryPDFbtnGetFlowTotals_Click(flowUnitsConversionFactor, Me.dtpStart.Value.Date, Me.dtpEnd.Value.Date, True)
        Catch ex As Exception
            m_UnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Copies every column definition of m_FlowTotalTable into a new table with a leading Selected
    ''' column, but fills only ReportDate and Flow for each row. It then inserts the summary row
    ''' from ConstructPDFFriendlyDataTable, binds the result to the grid and exports it. The source
    ''' must have ReportDate and Flow columns, and nothing happens when no rows are loaded.
    ''' </summary>
    Private Sub PopulateConvertedFlowData()

        Dim ltPopulateFlowTotalTable As DataTable
        Dim ltPopulateFlowTotalRow As DataRow
        Dim ltPopulateFlowTotalColumn As DataColumn
        Dim CommdataColumn As DataColumn
        Dim dataSingleRow As DataRow
        Dim fSumofControllerFlow As Single = 0
        Dim strDateTitle As String
        Try

            ltPopulateFlowTotalTable = New DataTable("FlowTotals")

            If Me.m_FlowTotalTable IsNot Nothing AndAlso Me.m_FlowTotalTable.Rows.Count > 0 Then

                ltPopulateFlowTotalColumn = New DataColumn("Selected", Type.GetType("System.String"))
                ltPopulateFlowTotalTable.Columns.Add(ltPopulateFlowTotalColumn)

                ' Copies names and types only. Row values are filled in the loop below.
                For Each CommdataColumn In Me.m_FlowTotalTable.Columns

                    Dim tbFlowTotalExportColumn As New DataColumn(CommdataColumn.ColumnName, CommdataColumn.DataType)
                    ltPopulateFlowTotalTable.Columns.Add(tbFlowTotalExportColumn)

                Next

                For Each dataSingleRow In Me.m_FlowTotalTable.Rows

                    ltPopulateFlowTotalRow = ltPopulateFlowTotalTable.NewRow
                    ltPopulateFlowTotalRow("Selected") = ""
                    ltPopulateFlowTotalRow("ReportDate") = dataSingleRow("ReportDate")
                    ' A Flow value that throws when added is shown as 0 and left out of the total,
                    ' so rows of 10 and 20 plus one that fails give 30.
                    Try
                        fSumofControllerFlow = fSumofControllerFlow + dataSingleRow("Flow")
                        ltPopulateFlowTotalRow("Flow") = dataSingleRow("Flow")
                    Catch ex As Exception
                        ltPopulateFlowTotalRow("Flow") = 0
                    End Try
                    ltPopulateFlowTotalTable.Rows.Add(ltPopulateFlowTotalRow)

                Next


                ' The summary row's date text is the single day, or start to end for a range.
                If Me.optReportSingleDay.Checked = True Then

                    ConstructPDFFriendlyDataTable(ltPopulateFlowTotalTable, Format(Me.dtpSingleDay.Value.Date, "yyyy-MM-dd"), fSumofControllerFlow)

                Else

                    strDateTitle = Format(Me.dtpStart.Value.Date, "yyyy-MM-dd") + " to " + Format(Me.dtpEnd.Value.Date, "yyyy-MM-dd")

                    ConstructPDFFriendlyDataTable(ltPopulateFlowTotalTable, strDateTitle, fSumofControllerFlow)

                End If

                ' Marks every row unchanged, the inserted summary row included.
                ltPopulateFlowTotalTable.AcceptChanges()

                Me.gridACCFlowTotals.DataSource = ltPopulateFlowTotalTable
                Me.gridACCFlowTotals.DataBind()

                'data grid is disappear, 
                If Me.gridACCFlowTotals.DataSource Is Nothing Then Return

                ' Uses the same FlowTotals_ prefix as the export in
                ' RenderWaterFlowSummaryPDFbtnGetFlowTotals_Click, so only the timestamp tells the
                ' files apart.
                Dim filename As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Reports\" + "FlowTotals_" + Format(DateAndTime.Now, "yyyy.MM.dd H.mm.ss") + ".xls"


                If Me.CtlUltraReportPrinter1.CanShowPreview(Me.gridACCFlowTotals) Then
                    If Not (Me.CtlUltraReportPrinter1 Is Nothing) Then

                        Me.CtlUltraReportPrinter1.UltraGridExcelExporter1.Export(Me.gridACCFlowTotals, filename)

                        Try
                            System.Diagnostics.Process.Start(filename)
                        Catch ex As Exception

                        End Try
                    End If
                End If

            End If

        Catch ex As Exception

            m_UnexpectedErrorHandler.HandleException(ex, True)

        End Try
    End Sub

#Region "Render UltraChart to PDF in report "

    ''' <summary>
    ''' Sets this section to portrait and centres it horizontally, even though the report's print
    ''' preferences ask for landscape. It then computes a page-fitted size from the chart's own
    ''' width and height and draws the chart into the canvas graphics at that size.
    ''' </summary>
    Private Sub ConstructPDFFriendlyChart(uchartsource As Infragistics.Win.UltraWinChart.UltraChart, _section As Infragistics.Documents.Report.Section.ISection, _canvas As Infragistics.Documents.Report.ICanvas, _pdfreport As Infragistics.Documents.Report.Report, outputpath As String)

        ' For Chart
        Try
            _section.PageOrientation = Infragistics.Documents.Report.PageOrientation.Portrait
            _section.PageAlignment.Horizontal = Infragistics.Documents.Report.Alignment.Center

            Dim sizePDF As New SizeF() With {
.Width = _section.PageSize.Width(),
.Height = _section.PageSize.Height()
}
            Dim sourcewidth As Single = uchartsource.Width
            Dim sourceheight As Single = uchartsource.Height
            Dim targetwidth As Single
            Dim targetheight As Single
            ' Fits the chart to the page and keeps its aspect ratio. A wide chart takes the full
            ' page width, and a tall one is scaled to fit both page width and height. For example, an 800 x 400
            ' chart on a 600-wide page becomes 600 x 300.
            If (sourcewidth > sourceheight) Then
                targetwidth = sizePDF.Width()
                targetheight = sourceheight * (sizePDF.Width() / sourcewidth)
            Else
                Dim fitScale As Single = Math.Min(sizePDF.Width() / sourcewidth, sizePDF.Height() / sourceheight)
                targetwidth = sourcewidth * fitScale
                targetheight = sourceheight * fitScale
            End If

            'Render the chart to the drawing      
            Dim _canvasgraphics As System.Drawing.Graphics
            _canvasgraphics = _canvas.CreateGraphics()


            ' The 0.9 scale shrinks the drawing again after fitting, so a fitted 600 x 300 chart
            ' ends up 540 x 270 on the canvas.
            Dim scalefactor As Single = 0.9
            Dim transfactor = 1 - scalefactor
            _canvasgraphics.ScaleTransform(scalefactor, scalefactor, MatrixOrder.Append)

            ' Sizes are floored to whole units, so a fitted width of 600.7 is drawn as 600.
            uchartsource.RenderPdfFriendlyGraphics(_canvasgraphics, Math.Floor(targetwidth), Math.Floor(targetheight))


        Catch ex As Exception

            m_UnexpectedErrorHandler.HandleException(ex, True)

        End Try

    End Sub

#End Region



End Class
