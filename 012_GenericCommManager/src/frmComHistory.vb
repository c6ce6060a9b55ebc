' Shows one day's communication transmission reports from a SQL Server database and lets the user
' inspect, print, export to Excel and delete them, one by one or across a date range. Picking a
' day in the month view or picker sets _currentDate and starts _loadWorker; its DoWork marshals
' LoadScreen onto the UI thread to read that day's CommReports rows into _rpts. On completion,
' InitializeFromDB fills lvwHistory and HandleLoadCompleted adds failure counts and selects the
' last entry. Selecting an entry assigns SelectedCommReport, whose setter reloads the report's
' listener items, failures and summary and fills the grid and both list views. Print, export and
' delete all start from GetSelectedReports, which merges the selected entries into one spanning
' report.
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.ControllerEmulation
Imports L337Toolkit
Imports System.Globalization
Imports System.Threading
Imports GenericCommManager.CommunicationManager
Imports DraraRen
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Data
Imports System.ComponentModel
Imports System.IO


''' <summary>
''' Implements the Infragistics draw filter interface and the IFormThreadSafety check. Each database
''' method in this form opens and disposes its own SqlConnection from
''' ApplicationFeaturesManager.CurrentConnectionString instead of sharing one.
''' </summary>
Public Class frmComHistory
    Implements Infragistics.Win.IUIElementDrawFilter, GlobalUtility.IFormThreadSafety

    Public Event CancelButtonPushed(ByVal sender As Object, ByVal args As EventArgs)
    ''' <summary>
    ''' These delegates let methods re-run themselves on the UI thread through Invoke when
    ''' InvokeRequired is true; CloseFormDelegate is queued with BeginInvoke from the OK button.
    ''' </summary>
    Private Delegate Sub CloseFormDelegate()
    Private Delegate Sub RefreshUIDelegate(ByVal loadMSG As String)
    Private Delegate Sub LoadScreenDelegate()
    Private Delegate Sub HandleLoadCompletedDelegate()
    Private Delegate Sub GetCommFailureCountDelegate(ByVal dtVal As Date)
    ''' <summary>
    ''' Loading overlay created in the constructor, centred over pnlMiddle in Shown and hidden in
    ''' the Finally of HandleLoadCompleted.
    ''' </summary>
    Friend WithEvents ctLoading As ctlLoading
    ''' <summary>
    ''' Report whose details fill the grid and the two detail lists; it is assigned only through the
    ''' SelectedCommReport setter, so every change repopulates the panes.
    ''' </summary>
    Private _selectedCommReport As CommTransmissionReport
    ''' <summary>
    ''' Every exception this form reports goes through this handler, always with True as the second
    ''' argument.
    ''' </summary>
    Private _ex As New UnexpectedExceptionHandler("frmComStatusWindow")
    ''' <summary>
    ''' Reports for _currentDate, filled by LoadScreen and consumed by HandleCompletion and
    ''' HandleLoadCompleted; it holds Nothing after GetCommReportsForDate has reported an exception.
    ''' </summary>
    Private _rpts As CommTransmissionReports
    ''' <summary>
    ''' Smallest lvwHistory index among the selected items, recorded by GetSelectedReports so that
    ''' the Delete key handler can reselect the row that moves into that slot.
    ''' </summary>
    Private _lowestIndex As Integer
    ''' <summary>
    ''' Column layout for the Excel export, emptied by ExportReport and rebuilt by GetDataSource
    ''' from the grid's current widths.
    ''' </summary>
    Private _colMappings As ColInfoCollection
    ''' <summary>
    ''' Print item list built by GetDataSource for the most recent export.
    ''' </summary>
    Private _datasrc As IList
    ''' <summary>
    ''' Set from outside through CommServer; btnPrint_Click hands printing to it.
    ''' </summary>
    Private _comMGR As CommunicationManager
    Private _lockObj As New Object()
    Friend WithEvents _ctlUltraReportPrinter As ctlUltraReportPrinter
    Public HideOkayButton As Boolean
    ''' <summary>
    ''' Re-entry guard for PopulateAllAfterHistorySelect while it is filling the panes.
    ''' </summary>
    Private _populating As Boolean
    Private _lockLoad As New Object()
    ''' <summary>
    ''' Re-entry guard for LoadScreen, cleared in its Finally.
    ''' </summary>
    Private _loadingScreen As Boolean


    ''' <summary>
    ''' Runs the day load; Shown and PostActiveDay start it, and RunWorkerAsync throws if it is
    ''' started again while still busy, which those handlers catch and report.
    ''' </summary>
    Private WithEvents _loadWorker As New BackgroundWorker

    ''' <summary>
    ''' Builds the hidden report printer used by ExportReport, enables progress and cancellation on
    ''' the worker, and places the loading overlay in pnlMiddle before LocalizeUI sets fonts and
    ''' captions. No data is read until Shown.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            Me.pnlLoading.Visible = True
            _ctlUltraReportPrinter = New ctlUltraReportPrinter
            _ctlUltraReportPrinter.Visible = False
            Me._loadWorker.WorkerReportsProgress = True

            Me._loadWorker.WorkerSupportsCancellation = True

            Me.DoubleBuffered = True
            ' Starting size only; the Load handler maximizes the window afterwards.
            Me.Size = New Size(1024, 768)
            Me.ctLoading = New ctlLoading()
            Me.ctLoading.Message = I18n.GetString("ALAR_LOADING_841")
            Me.ctLoading.Visible = True
            Me.ctLoading.Anchor = AnchorStyles.None
            Me.pnlMiddle.Controls.Add(Me.ctLoading)
            LocalizeUI()

            Me.IsOnMainThread()

        Catch loadexception As Exception
            _ex.HandleException(loadexception, True)
        End Try

    End Sub


#Region " Startup Stuff "


    ''' <summary>
    ''' Reloads the selected report from the database and fills the grid, summary and failure list,
    ''' or shows the empty state with the grid hidden when no report is selected.
    ''' </summary>
    Private Sub PopulateAllAfterHistorySelect()
        Try
            ' A nested call returns at once; the flag is cleared in Finally, so an exception
            ' cannot leave it set and block later selections.
            If _populating Then
                Exit Sub

            End If


            _populating = True

            If SelectedCommReport IsNot Nothing Then


                ' Must run first: reports read by GetCommReportsForDate carry no listener items,
                ' failures or summary until PopulateRPT loads them.
                PopulateRPT(SelectedCommReport)

                ' Order matters here: LoadUpListener clears lvwCommSummary, so LoadSimpleSummary
                ' has to run after it or the summary lines would be wiped.
                LoadUpListener(SelectedCommReport)
                LoadSimpleSummary(SelectedCommReport)
                LoadComErrors(SelectedCommReport)

                lblNoTransmissions.Visible = False
                Me.UltraGrid1.Show()

            Else
                'no reports
                Me.UltraGrid1.Hide()
                ' The grid keeps its data source and is only hidden; both lists are emptied.
                Me.lvwCommSummary.Items.Clear()
                Me.lvwFailures.Items.Clear()

                lblNoTransmissions.Visible = True


            End If


        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally

            _populating = False

        End Try
    End Sub


    ''' <summary>
    ''' Writes a fixed block into lvwCommSummary: a blank line, the transmission type (auto or
    ''' manual sync), a command heading, the main command after an arrow, a dashed separator and the
    ''' failure count. A report with no SimpleSummary leaves the list empty.
    ''' </summary>
    Private Sub LoadSimpleSummary(ByVal comRPT As CommTransmissionReport)
        Try
            Me.lvwCommSummary.Items.Clear()

            If comRPT IsNot Nothing Then
                If comRPT.SimpleSummary IsNot Nothing Then
                    Dim MainCommand As String
                    Dim intErrors As Integer

                    With comRPT.SimpleSummary
                        MainCommand = .MainCommand
                        intErrors = .TotalFailures
                    End With
                    'load up main command
                    Dim sb As ListViewItem
                    sb = New ListViewItem(vbLf)
                    Me.lvwCommSummary.Items.Add(sb)

                    ' IIf evaluates both I18n lookups and returns the caption that matches
                    ' IsAutoSync.
                    sb = New ListViewItem("" & I18n.GetString("FRMC_TYPE_301") & CStr(IIf(comRPT.SimpleSummary.IsAutoSync = True, I18n.GetString("FRMC_AUTOSYN_2217"), I18n.GetString("FRMC_MANUALS_2218"))))

                    sb.ForeColor = Color.Black
                    sb.Font = New Font(Me.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                    Me.lvwCommSummary.Items.Add(sb)


                    ' The empty first argument fills the heading's placeholder with nothing,
                    ' leaving only its fixed text.
                    sb = New ListViewItem(String.Format(I18n.GetString("FRMC_0COMMAN_302"), ""))
                    sb.ForeColor = Color.Black
                    sb.Font = New Font(Me.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                    Me.lvwCommSummary.Items.Add(sb)


                    sb = New ListViewItem(" --> " & MainCommand)
                    sb.ForeColor = Color.Black
                    sb.Font = New Font(Me.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                    Me.lvwCommSummary.Items.Add(sb)


                    sb = New ListViewItem("- - - - - - - - - - - - - - - - - - - - - - - - - - - - -")
                    Me.lvwCommSummary.Items.Add(sb)
                    ' The count is the second format argument; for example, TotalFailures 0 gives
                    ' a DarkSlateBlue line, and 3 gives a red one.
                    sb = New ListViewItem(String.Format(I18n.GetString("FRMC_0WARNIN_303"), "", intErrors))
                    sb.ForeColor = IIf(intErrors = 0, Color.DarkSlateBlue, Color.Red)
                    sb.ForeColor = IIf(intErrors = 0, Color.DarkSlateBlue, Color.Red)
                    sb.Font = New Font(Me.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))

                    Me.lvwCommSummary.Items.Add(sb)


                End If

            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row per failure with time, site, controller, command and message, in the column
    ''' order that LocalizeUI gives ColumnHeader2 through ColumnHeader6. A Nothing report or one
    ''' without failures leaves the list cleared.
    ''' </summary>
    Private Sub LoadComErrors(ByVal comRPT As CommTransmissionReport)
        Try
            Dim sb As ListViewItem

            Me.lvwFailures.Items.Clear()

            If comRPT Is Nothing Then Exit Sub
            If comRPT.CommFailures.Count = 0 Then Exit Sub

            Dim comfailure As CommFailureItem
            Dim strComand, strControllerName, strSiteName As String


            Dim astr() As String
            For Each comfailure In comRPT.CommFailures
                strComand = comfailure.Command
                strControllerName = comfailure.ControllerName
                strSiteName = comfailure.SiteName


                astr = New String() {CStr(comfailure.Time), strSiteName, strControllerName, strComand, comfailure.Message}
                sb = New ListViewItem(astr)
                Me.lvwFailures.Items.Add(sb)

            Next


        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the report's own listener list directly to UltraGrid1; UltraGrid1_InitializeRow
    ''' depends on this, because it looks up each row's item by index in the bound
    ''' CommListenerItems.
    ''' </summary>
    Private Sub LoadUpListener(ByVal comRPT As CommTransmissionReport)
        Try

            Me.lvwCommSummary.Items.Clear()
            If comRPT Is Nothing Then

                Exit Sub
            End If

            ' An empty report unbinds the grid so that the previous report's rows do not stay
            ' visible.
            If comRPT.ListenerItems.Count = 0 Then
                Me.UltraGrid1.DataSource = Nothing
                Me.UltraGrid1.DataBind()
                Exit Sub
            End If
            Me.UltraGrid1.DataSource = comRPT.ListenerItems
            Me.UltraGrid1.DataBind()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally

        End Try
    End Sub


#End Region

#Region " properties and Methods "
    ''' <summary>
    ''' Assigning this property, even the same report again or Nothing, reloads every pane through
    ''' PopulateAllAfterHistorySelect.
    ''' </summary>
    Private Property SelectedCommReport() As CommTransmissionReport
        Get
            Return _selectedCommReport
        End Get
        Set(ByVal Value As CommTransmissionReport)
            _selectedCommReport = Value
            PopulateAllAfterHistorySelect()

        End Set

    End Property

    Public Property CommServer() As CommunicationManager
        Get
            Return _comMGR
        End Get
        Set(ByVal Value As CommunicationManager)
            _comMGR = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the flat row list exported to Excel, together with the matching four-column mapping
    ''' in _colMappings. Listener rows come first; if the report has failures, a heading row, a
    ''' blank row and one row per failure follow. Returns Nothing when an exception is reported.
    ''' </summary>
    Public Function GetDataSource(ByVal rpt As CommTransmissionReport) As Object
        Try
            'get column mappings
            Me._colMappings = New ColInfoCollection
            Dim i As Byte
            ' Keys must match CommListenerPrintItem property names. Widths are copied from the
            ' grid only when it currently has that column; otherwise ColumnWidth keeps its
            ' default. VisiblePosition runs from 1 to 4 in key order.
            For i = 0 To 3
                Dim colInfo As New ColInfoForPrinting
                Select Case i
                    Case 0
                        colInfo.ColumnKey = "DisplayedTime"
                        colInfo.Caption = I18n.GetString("CTLL_TIME_262")
                        If Me.UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("DisplayedTime") Then
                            colInfo.ColumnWidth = Me.UltraGrid1.DisplayLayout.Bands(0).Columns("DisplayedTime").Width
                        End If
                    Case 1
                        colInfo.ColumnKey = "Message"
                        colInfo.Caption = I18n.GetString("CTLL_MESSAGE_270")
                        If Me.UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("Message") Then
                            colInfo.ColumnWidth = Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Message").Width
                        End If
                    Case 2
                        colInfo.ColumnKey = "SiteName"
                        colInfo.Caption = I18n.GetString("CTLL_SITE_271")
                        If Me.UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("SiteName") Then
                            colInfo.ColumnWidth = Me.UltraGrid1.DisplayLayout.Bands(0).Columns("SiteName").Width
                        End If
                    Case 3
                        colInfo.ColumnKey = "ControllerName"
                        colInfo.Caption = I18n.GetString("CTLL_CONTROL_272")
                        If Me.UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("ControllerName") Then
                            colInfo.ColumnWidth = Me.UltraGrid1.DisplayLayout.Bands(0).Columns("ControllerName").Width
                        End If
                End Select
                colInfo.VisiblePosition = i + 1
                Me._colMappings.Add(colInfo)
            Next

            Dim liItems As CommListenerPrintItems = New CommListenerPrintItems()
            Dim listeneritem As CommListenerItem
            For Each listeneritem In rpt.ListenerItems
                Dim prntitem As New CommListenerPrintItem
                prntitem.DisplayedTime = listeneritem.Time.ToLongTimeString
                ' Indentation becomes leading spaces; for example, the message "Done" with Indent
                ' 2 becomes "  Done", which has length 6.
                prntitem.Message = listeneritem.Message.PadLeft(listeneritem.Message.Length + listeneritem.Indent, " "c)
                prntitem.SiteName = listeneritem.SiteName
                prntitem.ControllerName = listeneritem.ControllerName
                Dim strDTKey As String = listeneritem.Time.ToShortDateString
                liItems.Add(prntitem)

            Next


            ' Two marker rows separate the failures from the listener rows: a translated heading,
            ' then an empty row.
            If rpt.CommFailures.Count > 0 Then
                Dim prntitem As New CommListenerPrintItem
                prntitem.DisplayedTime = ""
                prntitem.Message = I18n.GetString("CTLL_COMMFAI_274")
                prntitem.SiteName = ""
                prntitem.ControllerName = ""
                liItems.Add(prntitem)
                prntitem = New CommListenerPrintItem
                prntitem.DisplayedTime = ""
                prntitem.Message = ""
                prntitem.SiteName = ""
                prntitem.ControllerName = ""
                liItems.Add(prntitem)
                Dim failureitem As CommFailureItem
                For Each failureitem In rpt.CommFailures

                    Dim prntitem0 As New CommListenerPrintItem
                    prntitem0.DisplayedTime = failureitem.Time.ToLongTimeString()
                    ' Failure rows show the command through the FRMC_COMMAND_304 format; the
                    ' failure's own Message text is not part of the export.
                    prntitem0.Message = String.Format(I18n.GetString("FRMC_COMMAND_304"), failureitem.Command)
                    prntitem0.SiteName = failureitem.SiteName
                    prntitem0.ControllerName = failureitem.ControllerName
                    liItems.Add(prntitem0)
                Next
            End If

            Return liItems
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Asks for an .xls path, builds the rows with GetDataSource and checks CanShowPreview on the
    ''' hidden printer. If that check passes, it exports the printer's GridPointer grid with its
    ''' Excel exporter and opens the file through its shell association. It does nothing for a
    ''' Nothing report, a cancelled dialog or an empty file name.
    ''' </summary>
    Private Sub ExportReport(ByVal rpt As CommTransmissionReport)
        If rpt Is Nothing Then Exit Sub
        Dim saveFileDialog1 As New SaveFileDialog()
        Try

            ' The default location is the Reports folder under the common application data path;
            ' the suggested name is CommReport_ followed by the report date from
            ' GetDateAs_yyyMMdd.
            Dim strFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports"
            Dim rptDate As Date = rpt.ReportDate
            Dim strRPTDate As String = String.Empty

            strRPTDate = ApplicationFeaturesManager.GetDateAs_yyyMMdd(rptDate)
            ' Emptied here and rebuilt by GetDataSource once the user confirms a file.
            _colMappings = New ColInfoCollection
            ' Set file dialog filter and default extension.
            Dim defaultFileName0 As String = "\CommReport_" + strRPTDate
            saveFileDialog1.DefaultExt = "xls"
            saveFileDialog1.InitialDirectory = strFile
            saveFileDialog1.Filter = "Excel files (*.xls)|*.xls"
            saveFileDialog1.OverwritePrompt = True
            strFile &= defaultFileName0
            saveFileDialog1.FileName = strFile
            ' Display the dialog and set the filename to the returned value if not canceled.
            Select Case saveFileDialog1.ShowDialog(Me)
                Case DialogResult.Yes, DialogResult.OK
                    'DialogResult.Yes is return value for OK because the user must provide
                    'a filename and possibly grant consent to overwrite a file in order to 
                    'continue.  Simply clicking OK would both provide a filename and grant
                    'consent to overrite.  Therefore, the .yes value is interpreted as .OK
                    If saveFileDialog1.FileName.Length > 0 Then
                        'Do not set filename if cancelled or nothing is selected.
                        strFile = saveFileDialog1.FileName
                        Me._datasrc = Me.GetDataSource(rpt)
                        If Me._datasrc Is Nothing OrElse Me._colMappings Is Nothing Then
                            Exit Sub
                        End If

                        ' When CanShowPreview returns False for this data and mapping, nothing is
                        ' written.
                        If Me._ctlUltraReportPrinter.CanShowPreview(Me._datasrc, Me._colMappings) = False Then
                            Exit Sub
                        End If
                        Me._ctlUltraReportPrinter.UltraGridExcelExporter1.Export(Me._ctlUltraReportPrinter.GridPointer, strFile)
                        Try
                            ' Opening the file has its own Try, so a failure to open it is
                            ' reported on its own; the file has already been written at this
                            ' point.
                            System.Diagnostics.Process.Start(strFile)
                        Catch ex As Exception
                            Me._ex.HandleException(ex, True)
                        End Try

                    End If
                ' Any dialog result other than OK or Yes leaves without exporting.
                Case DialogResult.Cancel, DialogResult.No, DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore
                    Exit Sub
            End Select


            Exit Sub


        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try
                ' Finally also runs on the Exit Sub paths above, so the dialog is disposed however
                ' the method ends.
                If saveFileDialog1 IsNot Nothing Then

                    saveFileDialog1.Dispose()
                End If
            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Creates a synthetic listener row with only Message and Time set; GetSelectedReports uses it
    ''' for its marker and spacer rows.
    ''' </summary>
    Private Function GetListenerItem(ByVal strMSG As String, ByVal liTime As DateTime) As CommListenerItem
        Try
            Dim litemsummary As New CommListenerItem

            litemsummary.Message = strMSG
            litemsummary.Time = liTime

            Return litemsummary
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Merges every selected history row into one CommTransmissionReportSpanning for print,
    ''' export and delete. For each report it adds the ID, a BEGIN COMMAND marker timed at the
    ''' report time, the report's listener items and failures, and a blank row timed at its last
    ''' listener item. When there are no items, index -1 throws, the empty Catch keeps the
    ''' earlier time, and the blank row gets the report time. Each report is loaded through
    ''' PopulateRPT first, as a clicked one is, because GetCommReportsForDate does not fill
    ''' its listener items, failures and summary.
    ''' </summary>
    Private Function GetSelectedReports() As CommTransmissionReport
        Try

            Dim pTime As DateTime
            Dim pITem As CommListenerItem
            Dim selectedlistviewitem As ListViewItem
            Dim comRPTSpanning As New CommTransmissionReportSpanning
            Dim reports As New ArrayList
            ' Starts at 10000 and falls to the smallest selected index; with nothing selected it
            ' stays at 10000.
            _lowestIndex = 10000
            For i As Integer = 0 To lvwHistory.SelectedItems.Count - 1
                selectedlistviewitem = lvwHistory.SelectedItems(i)
                If selectedlistviewitem.Index < _lowestIndex Then
                    _lowestIndex = selectedlistviewitem.Index
                End If
                ' An item whose Tag is not a CommTransmissionReport still counts toward
                ' _lowestIndex but adds nothing to the merge.
                If selectedlistviewitem.Tag IsNot Nothing AndAlso TypeOf (selectedlistviewitem.Tag) Is CommTransmissionReport Then

                    Dim rpt As CommTransmissionReport = CType(selectedlistviewitem.Tag, CommTransmissionReport)
                    ' The reload replaces the lists on the same report object that the item's Tag
                    ' holds.
                    PopulateRPT(rpt)
                    comRPTSpanning.ReportIDs.Add(rpt.ID)
                    pTime = rpt.ReportTime
                    ' Reading MainCommand relies on SimpleSummary, which PopulateRPT assigns
                    ' before it queries the database.
                    Dim strRES As String = "<<< BEGIN COMMAND : (" & Trim(rpt.SimpleSummary.MainCommand) & ") >>>"
                    pITem = GetListenerItem(strRES, pTime)
                    comRPTSpanning.ListenerItems.Add(pITem)
                    comRPTSpanning.ListenerItems.AddRange(rpt.ListenerItems)
                    comRPTSpanning.CommFailures.AddRange(rpt.CommFailures)
                    Try
                        pTime = rpt.ListenerItems(rpt.ListenerItems.Count - 1).Time
                    Catch ex As Exception

                    End Try
                    pITem = GetListenerItem("", pTime)
                    comRPTSpanning.ListenerItems.Add(pITem)


                    ' Report times are collected separately so that after sorting they give the
                    ' earliest and latest values for ReportTime, FirstDate and LastDate, whatever
                    ' order the items were selected in.
                    reports.Add(rpt.ReportTime)
                End If
            Next
            reports.Sort()
            Dim comRPTSimpleSummary As New CommSimpleSummary
            comRPTSimpleSummary.MainCommand = I18n.GetString("FRMC_MULTIPL_305")
            comRPTSimpleSummary.TotalFailures = comRPTSpanning.CommFailures.Count
            comRPTSpanning.SimpleSummary = comRPTSimpleSummary
            ' With nothing selected, reports(0) throws; the Catch reports it and the function
            ' returns Nothing, which the print, export and delete paths check before going on.
            comRPTSpanning.ReportTime = reports(0)
            comRPTSpanning.ReportDate = comRPTSpanning.ReportTime.Date
            comRPTSpanning.FirstDate = reports(0)
            comRPTSpanning.LastDate = reports(reports.Count - 1)
            ' The header names the day shown in DateTimePicker1, not the dates of the merged
            ' reports.
            Dim strRES0 As String = String.Format(I18n.GetString("FRMC_COMMUNI_306"), DateTimePicker1.Value.ToShortDateString)
            Try
                If comRPTSpanning.ListenerItems.Count > 0 Then
                    pTime = comRPTSpanning.ListenerItems(0).Time
                Else
                    pTime = comRPTSpanning.ReportTime
                End If
            Catch ex As Exception

            End Try


            pITem = GetListenerItem(strRES0, pTime)
            ' Example: selecting report A with three listener items and report B with none yields
            ' the header row, A's BEGIN row, A's three items, a blank row at the time of A's last
            ' item, B's BEGIN row and a blank row at B's report time, eight rows in all.
            comRPTSpanning.ListenerItems.Insert(0, pITem)

            Return comRPTSpanning
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Try
            Dim rpt As CommTransmissionReportSpanning = GetSelectedReports()
            ' ExportReport returns at once when the merge produced Nothing.
            ExportReport(rpt)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds lvwHistory from the loaded reports after sorting them, and clears both detail
    ''' lists. Each item shows the report time, the error count held on the report and its
    ''' description, and keeps the report object in Tag for selection, printing and deletion.
    ''' </summary>
    Private Sub InitializeFromDB(ByVal commRPTs As CommTransmissionReports)
        Try

            Dim strDescr As String
            Dim liImageIndex As Integer
            Dim liError As Integer
            Dim lvi As ListViewItem
            Dim strText As String


            Me.lvwHistory.Items.Clear()


            Me.lvwFailures.Items.Clear()

            Me.lvwCommSummary.Items.Clear()
            commRPTs.Sort()
            ' With no reports, the list stays empty and the no-transmissions label is shown.
            If commRPTs.Count = 0 Then
                lblNoTransmissions.Visible = True


                Exit Sub

            End If

            Dim commrpt As CommTransmissionReport
            For Each commrpt In commRPTs
                strDescr = Trim(commrpt.Description)
                strText = commrpt.ReportTime.ToLongTimeString
                lvi = New ListViewItem(strText)

                lvi.Tag = commrpt

                ' Or-ing the same italic style twice gives plain italic.
                lvi.Font = New Font(Me.Font, I18n.GetFontStyle("FNT_STYLE_ITALIC") Or I18n.GetFontStyle("FNT_STYLE_ITALIC"))
                liError = commrpt.ErrorCount
                lvi.SubItems.Add(CStr(liError))
                ' Reports that already carry errors are drawn red and bold; GetCommFailureCount
                ' later applies the same styling using counts read from CommFailureItems.
                If liError > 0 Then
                    lvi.ForeColor = Color.Red
                    lvi.Font = New Font(Me.lvwHistory.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                End If
                ' A blank or all-space description is shown as the literal NOT_SPECIFIED.
                If Len(strDescr) = 0 Then strDescr = "NOT_SPECIFIED"
                lvi.SubItems.Add(strDescr)
                lvi.ImageIndex = liImageIndex


                Me.lvwHistory.Items.Add(lvi)

            Next


        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub


#End Region
    ''' <summary>
    ''' Runs one grouped query that counts CommFailureItems per report for the day. For each history
    ''' item, it filters the result by the item's report ID; on a match it writes the count into the
    ''' second column and marks the item red and bold. Items without failures keep the value
    ''' InitializeFromDB gave them. It marshals itself to the UI thread because it changes
    ''' lvwHistory.
    ''' </summary>
    Private Sub GetCommFailureCount(ByVal dtVal As Date)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New GetCommFailureCountDelegate(AddressOf GetCommFailureCount), New Object() {dtVal})
                Exit Sub

            End If
            ' The join limits counting to reports dated @ReportDate, and grouping gives one row
            ' for each report that has failures and none for the others.
            Dim strSQLUpd As String = "select commreportid, count(*) as ErrorCount from commfailureitems join commreports on commfailureitems.commreportid = commreports.id where ReportDate = @ReportDate group by commreportid order by commreportid asc"

            Dim dt As DataTable
            Dim sqlconn As SqlConnection
            Dim sqlcomm As SqlCommand
            Dim sqldata As SqlDataAdapter
            dt = New DataTable
            sqlconn = New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)

            Try
                If sqlconn.State = ConnectionState.Closed Then
                    sqlconn.Open()
                End If
                sqlcomm = New SqlCommand(strSQLUpd)
                Try
                    sqlcomm.Connection = sqlconn
                    sqlcomm.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    sqlcomm.Parameters.AddWithValue("@ReportDate", dtVal)

                    sqldata = New SqlDataAdapter(sqlcomm)
                    Try
                        sqldata.Fill(dt)

                        If dt.Rows.Count > 0 Then
                            Dim lvitem As ListViewItem
                            Dim intID As Integer
                            Dim drs As DataView
                            For Each lvitem In lvwHistory.Items
                                If lvitem.Tag IsNot Nothing Then
                                    ' The cast assumes every non-empty Tag is a
                                    ' CommTransmissionReport, which is the only kind
                                    ' InitializeFromDB stores.
                                    intID = CType(lvitem.Tag, CommTransmissionReport).ID
                                    drs = dt.DefaultView
                                    ' The ID is concatenated into a DataView filter; for example,
                                    ' ID 42 gives the filter commreportid = 42.
                                    drs.RowFilter = "commreportid = " & intID

                                    If drs.Count > 0 Then
                                        lvitem.SubItems(1).Text = CStr(drs(0)("errorcount"))
                                        lvitem.ForeColor = Color.Red
                                        lvitem.Font = New Font(Me.lvwHistory.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))

                                    End If
                                End If
                            Next
                        End If
                    Finally
                        ' Adapter, command and connection are disposed in nested Finally blocks,
                        ' innermost first, so each is released even if Fill throws.
                        If (Not sqldata Is Nothing) Then

                            DirectCast(sqldata, IDisposable).Dispose()

                        End If

                    End Try
                Finally
                    If (Not sqlcomm Is Nothing) Then
                        DirectCast(sqlcomm, IDisposable).Dispose()
                    End If
                End Try
            Finally
                If (Not sqlconn Is Nothing) Then
                    DirectCast(sqlconn, IDisposable).Dispose()
                End If
            End Try

        Catch ex As Exception

            _ex.HandleException(ex, True)

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Reads the day's reports into _rpts. When called from the worker it re-enters itself through
    ''' Invoke, so the query runs on the UI thread while the worker waits. It leaves the list
    ''' untouched: HandleCompletion builds lvwHistory from _rpts after the worker finishes.
    ''' </summary>
    Private Sub LoadScreen()
        'Handle Load Screen
        Try

            If Me.InvokeRequired Then
                Me.Invoke(New LoadScreenDelegate(AddressOf LoadScreen))
                Exit Sub
            End If
            ' A second call while one is running returns immediately.
            If _loadingScreen Then Exit Sub
            _loadingScreen = True
            Me._rpts = Me.GetCommReportsForDate(_currentDate)

        Catch ex As Exception

            _ex.HandleException(ex, True)
        Finally
            _loadingScreen = False
        End Try
    End Sub

    ''' <summary>
    ''' Fonts are built from I18n family and style names at 8.25 or 9 points, so translations can
    ''' change typefaces as well as captions and tooltips.
    ''' </summary>
    Private Sub LocalizeUI()
        Try

            Me.lblNoFailures.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Point, CType(0, Byte))
            lblNoFailures.Text = I18n.GetString("FRMC_NOFAILU_287")
            Me.lvwFailures.Font = New Font(I18n.GetString("FNT_FAMILY_COURIER_NEW_1"), 9.0!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Point, CType(0, Byte))
            ColumnHeader2.Text = I18n.GetString("CTLL_TIME_262")
            ColumnHeader3.Text = I18n.GetString("CTLL_SITE_271")
            ColumnHeader4.Text = I18n.GetString("CTLL_CONTROL_272")
            ColumnHeader5.Text = I18n.GetString("CTLL_COMMAND_275")
            ColumnHeader6.Text = I18n.GetString("CTLL_MESSAGE_270")
            Me.lblFailureSummary.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Point, CType(0, Byte))
            Me.lblFailureSummary.Text = I18n.GetString("FRMC_COMMUNI_289")
            Me.lvwCommSummary.Font = New Font(I18n.GetString("FNT_FAMILY_COURIER_NEW_1"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Point, CType(0, Byte))
            ColumnHeader1.Text = I18n.GetString("FRMC_SUMMARY_290")
            Me.lblTransmissionSummary.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Point, CType(0, Byte))
            Me.lblTransmissionSummary.Text = I18n.GetString("FRMC_REPORTC_291")
            Me.lblNoTransmissions.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Point, CType(0, Byte))
            Me.lblNoTransmissions.Text = I18n.GetString("FRMC_NOCOMMT_292")
            Me.lvwHistory.Font = New Font(I18n.GetString("FNT_FAMILY_COURIER_NEW_1"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Point, CType(0, Byte))
            ColumnHeader7.Text = I18n.GetString("CTLL_TIME_262")
            colHeadCount.Text = I18n.GetString("FRMC_ERRORS_293")
            ColumnHeader8.Text = I18n.GetString("FRMC_NAME_294")
            lblSummary.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Point, CType(0, Byte))
            lblSummary.Text = I18n.GetString("FRMC_TRANSMI_295")
            ' Both log buttons share the same tooltip text.
            btnSiCiCommLog.Text = I18n.GetString("FRMC_SICILOG_2060")
            ToolTip1.SetToolTip(btnSiCiCommLog, I18n.GetString("FRMC_VIEWCOM_296"))

            btnViewAccCommLog.Text = I18n.GetString("CTLL_ACCLOG_266")
            ToolTip1.SetToolTip(btnViewAccCommLog, I18n.GetString("FRMC_VIEWCOM_296"))

            btnPurgeRange.Text = I18n.GetString("FRMC_PURGERE_297")
            btnExport.Text = I18n.GetString("CTLL_EXPORT_268")
            btnPrint.Text = I18n.GetString("CTLL_PRINT_264")
            ToolTip1.SetToolTip(btnPrint, I18n.GetString("FRMC_PRINTCO_298"))
            Me.lblReportDate.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Point, CType(0, Byte))
            Me.lblReportDate.Text = I18n.GetString("FRMC_REPORTD_299")
            btnOkay.Text = I18n.GetString("FRMA_OK_150")
            Me.Font = New Font(I18n.GetString("FNT_FAMILY_COURIER_NEW_1"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Point, CType(0, Byte))

            Me.Text = I18n.GetString("FRMC_COMMUNI_300")
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

#Region " btnOkay"
    ''' <summary>
    ''' Close is queued with BeginInvoke, so the form closes only after this click handler has
    ''' returned.
    ''' </summary>
    Private Sub btnOkay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkay.Click
        Try

            Me.BeginInvoke(New CloseFormDelegate(AddressOf Me.Close))
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region " History List View "
    ''' <summary>
    ''' The Delete key removes the selected reports without any confirmation prompt, then reselects
    ''' the row now at the old lowest selected index. Example: with five rows and rows 3 and 4
    ''' selected, three rows remain, index 3 is out of range, and the Catch selects row 2 instead.
    ''' </summary>
    Private Sub lvwHistory_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwHistory.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                If lvwHistory.SelectedItems.Count > 0 Then
                    DeleteSelectedReports()

                    If lvwHistory.Items.Count > 0 Then
                        Try
                            lvwHistory.Items(_lowestIndex).Selected = True
                        Catch ex As Exception
                            lvwHistory.Items(_lowestIndex - 1).Selected = True

                        End Try

                    End If
                End If
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only the first selected item, the lowest in list order, drives the detail panes; a multiple
    ''' selection matters only for print, export and delete.
    ''' </summary>
    Private Sub lvwHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwHistory.SelectedIndexChanged

        Try
            'See if it has errors
            If lvwHistory.Items.Count > 0 AndAlso lvwHistory.SelectedItems.Count > 0 AndAlso lvwHistory.SelectedItems(0).Tag IsNot Nothing AndAlso TypeOf (lvwHistory.SelectedItems(0).Tag) Is CommTransmissionReport Then

                SelectedCommReport = CType(lvwHistory.SelectedItems(0).Tag, CommTransmissionReport)

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

#End Region
#Region " Object Oriented Load Method "

    ''' <summary>
    ''' Reads the day's CommReports rows into report objects that hold only the ID, date, time,
    ''' description and transmission type; PopulateRPT loads the rest when a report is selected. On
    ''' an exception it reports it and returns Nothing.
    ''' </summary>
    Private Function GetCommReportsForDate(ByVal dtVal As Date) As CommTransmissionReports
        Dim comrpts As New CommTransmissionReports
        'now go get it from the db....
        Dim dt As New DataTable
        Try
            Using sqlconn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)

                If sqlconn.State = ConnectionState.Closed Then
                    sqlconn.Open()
                End If
                Using sqlcomm As New SqlCommand("Select * from CommReports where ReportDate = @ReportDate")
                    sqlcomm.Connection = sqlconn
                    sqlcomm.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    ' Only the date part is bound, so the query matches rows whose ReportDate
                    ' equals that day at midnight.
                    sqlcomm.Parameters.AddWithValue("@ReportDate", dtVal.Date)

                    Using sqldata As New SqlDataAdapter(sqlcomm)
                        sqlcomm.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                        sqldata.Fill(dt)

                        Dim drw() As DataRow
                        ' Filters the fetched rows again in memory, comparing ReportDate with the
                        ' day written in the culture-invariant sortable pattern, shaped like
                        ' yyyy-MM-ddTHH:mm:ss.
                        drw = dt.Select("ReportDate = '" & Format(dtVal.Date, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "'")
                        If drw.Length > 0 Then
                            Dim drv As DataRow
                            Dim commrep As CommTransmissionReport
                            For Each drv In drw
                                commrep = New CommTransmissionReport
                                ' A row whose ID does not convert to Long or whose Description is
                                ' DBNull throws here, and the outer Catch then abandons the whole
                                ' load.
                                commrep.ID = CType(drv("ID"), Long)
                                commrep.ReportDate = CDate(drv("ReportDate"))
                                commrep.ReportTime = CType(drv("ReportTime"), Date)
                                commrep.Description = CStr(drv("Description"))

                                commrep.TransmissionType = CType(drv("TransmissionType"), CommServerActivityType_e)
                                comrpts.Add(commrep)
                            Next
                        End If
                    End Using
                End Using
            End Using
            Return comrpts
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            If (Not dt Is Nothing) Then

                DirectCast(dt, IDisposable).Dispose()

            End If
        End Try


    End Function
    ''' <summary>
    ''' Counts CommFailureItems rows for rpt.ID and writes the count into rpt.ErrorCount, calling
    ''' SetHasErrorsFlag(True) when the count query returns a row. The connection is closed
    ''' explicitly, with errors ignored, before Using disposes it.
    ''' </summary>
    Private Function DoHasErrorsCheck(ByRef rpt As CommTransmissionReport) As Boolean
        Try
            Dim strSQLUpd As String = "Select count(*) as ErrorCount from CommFailureItems WHERE (CommFailureItems.CommReportID)=@CommReportID"

            Using sqlconn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If sqlconn.State <> ConnectionState.Open Then

                    sqlconn.Open()
                End If
                Using sqlcomm As New SqlCommand(strSQLUpd, sqlconn)
                    sqlcomm.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    sqlcomm.Parameters.AddWithValue("@CommReportID", rpt.ID)

                    Using sqldata As New SqlDataAdapter(sqlcomm)
                        Using dt As New DataTable


                            sqldata.Fill(dt)

                            If dt.Rows.Count > 0 Then
                                rpt.ErrorCount = CType(dt.Rows(0)("ErrorCount"), Integer)
                                If rpt.ErrorCount > 0 Then
                                End If

                                rpt.SetHasErrorsFlag(True)

                            End If


                        End Using
                    End Using
                    Try
                        sqlconn.Close()
                    Catch ex As Exception
                        'README: purposely shut up
                    End Try
                End Using
            End Using

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Replaces rpt's listener items, failures and summary with fresh copies from
    ''' CommListenerItems, CommFailureItems and CommSimpleSummaries; the first two are ordered by
    ''' LocalID. One connection serves all three queries and is disposed in Finally. Rows that fail
    ''' to convert are skipped without a report, so a report can show fewer items than the tables
    ''' hold.
    ''' </summary>
    Private Sub PopulateRPT(ByVal rpt As CommTransmissionReport)
        Try


            ' Clearing first means that an exception partway through leaves a partly filled report
            ' rather than old rows mixed with new ones.
            rpt.CommFailures.Clear()
            rpt.ListenerItems.Clear()
            rpt.SimpleSummary = New CommSimpleSummary
            Dim strSQLUpd As String = "SELECT * FROM CommListenerItems WHERE (((CommListenerItems.CommReportID)=@CommReportID)) ORDER BY CommListenerItems.LocalID;"
            Dim sqlcomm As SqlCommand
            Dim sqldata As SqlDataAdapter
            Dim dt As DataTable
            Dim sqlconn As SqlConnection

            Try
                sqlconn = New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                If sqlconn.State <> ConnectionState.Open Then

                    sqlconn.Open()
                End If
                sqlcomm = New SqlCommand(strSQLUpd, sqlconn)
                sqlcomm.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                sqlcomm.Parameters.AddWithValue("@CommReportID", rpt.ID)

                dt = New DataTable

                sqldata = New SqlDataAdapter(sqlcomm)
                sqldata.Fill(dt)

                If dt.Rows.Count > 0 Then
                    Dim drv As DataRow
                    Dim lystnritem As CommListenerItem
                    For Each drv In dt.Rows
                        lystnritem = New CommListenerItem
                        Try

                            lystnritem.ID = CType(drv("ID"), Integer)
                            lystnritem.LocalID = CType(drv("LocalID"), Integer)
                            lystnritem.SiteID = CType(drv("SiteID"), Integer)
                            lystnritem.ControllerID = CType(drv("ControllerID"), Integer)
                            lystnritem.SiteName = CStr(drv("SiteName"))
                            lystnritem.ControllerName = Trim(CStr(drv("ControllerName")))
                            lystnritem.Message = CStr(drv("ItemText"))
                            lystnritem.Indent = CType(drv("Indentation"), Integer)
                            lystnritem.Time = CDate(drv("ItemTime"))
                            lystnritem.CommMSGType = CType(drv("CommMSGType"), CommMSGType_e)
                            Select Case lystnritem.CommMSGType
                                Case CommMSGType_e.Failure
                                Case CommMSGType_e.Success
                                Case CommMSGType_e.Connected
                                Case CommMSGType_e.FinishedFailure
                                Case CommMSGType_e.FinishedOkay
                                Case CommMSGType_e.LineFeed
                                Case CommMSGType_e.ComCancelled
                                Case CommMSGType_e.ComDisabled
                                Case CommMSGType_e.Warning

                            End Select


                            rpt.ListenerItems.Add(lystnritem)


                        Catch ex As Exception

                        End Try


                    Next

                End If
                'get command failures
                strSQLUpd = "SELECT *  FROM CommFailureItems  WHERE(((CommFailureItems.CommReportID) =@CommReportID))  ORDER BY CommFailureItems.LocalID;"
                If Not sqlconn Is Nothing Then

                    sqlcomm = New SqlCommand(strSQLUpd, sqlconn)
                    sqlcomm.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    sqlcomm.Parameters.AddWithValue("@CommReportID", rpt.ID)

                    dt = New DataTable
                    sqldata = New SqlDataAdapter(sqlcomm)
                    sqldata.Fill(dt)
                End If
                If dt.Rows.Count > 0 Then
                    Dim drs As DataRow
                    Dim lystnrFailITEMS As CommFailureItem
                    For Each drs In dt.Rows
                        lystnrFailITEMS = New CommFailureItem
                        Try

                            lystnrFailITEMS.ID = CType(drs("ID"), Integer)
                            lystnrFailITEMS.LocalID = CType(drs("LocalID"), Integer)
                            lystnrFailITEMS.SiteID = CType(drs("SiteID"), Integer)
                            lystnrFailITEMS.ControllerID = CType(drs("ControllerID"), Integer)
                            lystnrFailITEMS.SiteName = CStr(drs("SiteName"))
                            lystnrFailITEMS.ControllerName = CStr(drs("ControllerName"))
                            lystnrFailITEMS.Command = CStr(drs("Command"))
                            ' The failure's Message is read from the RootCommand column; Command
                            ' holds the command itself.
                            lystnrFailITEMS.Message = CStr(drs("RootCommand"))
                            lystnrFailITEMS.Time = CDate(drs("ItemTime"))
                            rpt.CommFailures.Add(lystnrFailITEMS)
                        Catch ex As Exception

                        End Try


                    Next

                End If
                'Now get summary
                strSQLUpd = "SELECT *  FROM CommSimpleSummaries WHERE (((CommSimpleSummaries.CommReportID)=@CommReportID));"

                sqlcomm = New SqlCommand(strSQLUpd, sqlconn)
                sqlcomm.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                sqlcomm.Parameters.AddWithValue("@CommReportID", rpt.ID)

                dt = New DataTable
                sqldata = New SqlDataAdapter(sqlcomm)
                sqldata.Fill(dt)
                ' If there are several summary rows, the last one wins; TotalFailures in both
                ' branches comes from the loaded failure count, not from the table.
                If dt.Rows.Count > 0 Then
                    Dim drs As DataRow
                    Dim smnrySmmry As CommSimpleSummary
                    For Each drs In dt.Rows
                        smnrySmmry = New CommSimpleSummary

                        Try


                            smnrySmmry.IsAutoSync = CType(drs("IsAutoSync"), Boolean)
                            smnrySmmry.MainCommand = CStr(drs("MainCommand"))
                            smnrySmmry.TotalFailures = CType(rpt.CommFailures.Count, Short)
                            rpt.SimpleSummary = smnrySmmry
                        Catch ex As Exception

                        End Try


                    Next

                Else
                    ' With no summary row, a placeholder with MainCommand set to <N/A> and the
                    ' report's own IsAutoSync is used.
                    Dim newsmmry As New CommSimpleSummary

                    Try

                        newsmmry.IsAutoSync = rpt.IsAutoSync

                        newsmmry.TotalFailures = CType(rpt.CommFailures.Count, Short)

                        newsmmry.MainCommand = "<N/A>"
                        rpt.SimpleSummary = newsmmry
                    Catch ex As Exception

                    End Try

                End If

            Finally
                If (Not sqlconn Is Nothing) Then

                    DirectCast(sqlconn, IDisposable).Dispose()

                End If

            End Try
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally

        End Try

    End Sub

#End Region

#Region " DateTimePicker1 "

    ''' <summary>
    ''' Only a change of day counts; a time-of-day change in the picker is ignored. _currentDate
    ''' is left to the month view's PostActiveDay, which SelectDay raises for the new day, so that
    ''' handler finds the change and loads the day.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged

        Try

            ' Comparing dates only also ends the round trip when PostActiveDay writes the picker
            ' back after it has already updated _currentDate.
            If DateTimePicker1.Value.Date <> Me._currentDate.Date Then


                Dim lastDayOfPrevMonth As Date = DateTimePicker1.Value.Date
                ' Scrolls to the day seven days before the chosen one, without making it the
                ' active day; for example, the 10th scrolls to the 3rd.
                Me.CtlCommReportMonthView1.UltraMonthViewSingle1.ScrollDayIntoView(lastDayOfPrevMonth.AddDays(-7), False)
                Me.CtlCommReportMonthView1.SelectDay(DateTimePicker1.Value.Date, False)


            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every selected report from CommReports and its three child tables, then removes the
    ''' items from lvwHistory and clears the panes. GetSelectedReports is called here for the IDs,
    ''' and it also sets _lowestIndex for the Delete key handler. Each DELETE runs on its own
    ''' without a transaction, so an exception midway keeps the earlier deletes and leaves the list
    ''' unchanged.
    ''' </summary>
    Private Sub DeleteSelectedReports()
        Try
            Dim strSQLUpd As String
            Using sqlconn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                Dim sqlcommupd As SqlCommand
                Dim commreps As CommTransmissionReportSpanning = GetSelectedReports()


                If commreps IsNot Nothing Then

                    If sqlconn.State = ConnectionState.Closed Then
                        sqlconn.Open()

                    End If
                    sqlcommupd = New SqlCommand
                    Try
                        sqlcommupd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                        Dim liID As Integer

                        Dim iter As IEnumerator
                        iter = commreps.ReportIDs.GetEnumerator
                        Do While (iter.MoveNext())
                            liID = CInt(iter.Current)
                            ' One command is reused for every ID: its parameters are cleared and
                            ' @ID is added again before the four statements run.
                            sqlcommupd.Parameters.Clear()
                            sqlcommupd.Parameters.AddWithValue("@ID", liID)

                            strSQLUpd = "DELETE FROM CommReports WHERE ID = @ID"
                            sqlcommupd.Connection = sqlconn
                            sqlcommupd.CommandText = strSQLUpd
                            sqlcommupd.ExecuteNonQuery()

                            strSQLUpd = "DELETE FROM CommListenerItems WHERE CommReportID = @ID"
                            sqlcommupd.Connection = sqlconn
                            sqlcommupd.CommandText = strSQLUpd
                            sqlcommupd.ExecuteNonQuery()
                            strSQLUpd = "DELETE FROM CommFailureItems WHERE CommReportID = @ID"
                            sqlcommupd.Connection = sqlconn
                            sqlcommupd.CommandText = strSQLUpd
                            sqlcommupd.ExecuteNonQuery()
                            strSQLUpd = "DELETE FROM CommSimpleSummaries WHERE CommReportID = @ID"
                            sqlcommupd.Connection = sqlconn
                            sqlcommupd.CommandText = strSQLUpd
                            sqlcommupd.ExecuteNonQuery()



                        Loop

                    Finally
                        If (Not sqlcommupd Is Nothing) Then

                            DirectCast(sqlcommupd, IDisposable).Dispose()

                        End If

                    End Try

                    ' Selected items are removed from last to first so that the remaining
                    ' SelectedItems indices stay valid while the collection shrinks.
                    For i As Integer = Me.lvwHistory.SelectedItems.Count - 1 To 0 Step -1
                        lvwHistory.Items.Remove(lvwHistory.SelectedItems(i))
                    Next

                    lvwHistory.Refresh()
                    ' Assigning Nothing runs the setter, which shows the empty state.
                    Me.SelectedCommReport = Nothing


                End If
            End Using


        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        Finally


        End Try

    End Sub
    ''' <summary>
    ''' Asks twice: first to confirm the purge, then whether to export the selection beforehand. A
    ''' No to the first question ends here; a No to the second deletes without exporting. The
    ''' deletes match DeleteSelectedReports, except that a failed Open is swallowed, so the error
    ''' appears at the first ExecuteNonQuery instead.
    ''' </summary>
    Private Sub btnPurge_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            If Me.lvwHistory.SelectedItems.Count > 0 Then

                Dim dlgres0 As DialogResult = MessageBox.Show(I18n.GetString("FRMC_AREYOUS_307"), I18n.GetString("FRMC_PURGECO_308"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Select Case dlgres0
                    Case DialogResult.Yes, DialogResult.OK


                        Dim dlgres As DialogResult = MessageBox.Show(I18n.GetString("FRMC_DOYOUWA_309"), I18n.GetString("FRMC_PURGECO_308"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        ' The selection is merged once, after the second prompt, so the export and
                        ' the delete cover the same reports.
                        Dim commreps As CommTransmissionReportSpanning = GetSelectedReports()


                        Select Case dlgres

                            Case DialogResult.Yes, DialogResult.OK
                                ExportReport(commreps)

                        End Select

                        If commreps IsNot Nothing Then

                            Dim strSQLUpd As String
                            Using sqlconn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                                Dim sqlcommupd As SqlCommand

                                If sqlconn.State <> ConnectionState.Open Then
                                    Try
                                        sqlconn.Open()
                                    Catch ex As Exception

                                    End Try

                                End If
                                sqlcommupd = New SqlCommand
                                Try
                                    sqlcommupd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                                    Dim liID As Integer

                                    Dim iter As IEnumerator
                                    iter = commreps.ReportIDs.GetEnumerator
                                    Do While (iter.MoveNext())
                                        liID = CInt(iter.Current)
                                        sqlcommupd.Parameters.Clear()
                                        sqlcommupd.Parameters.AddWithValue("@ID", liID)

                                        strSQLUpd = "DELETE FROM CommReports WHERE ID = @ID"
                                        sqlcommupd.Connection = sqlconn
                                        sqlcommupd.CommandText = strSQLUpd
                                        sqlcommupd.ExecuteNonQuery()

                                        strSQLUpd = "DELETE FROM CommListenerItems WHERE CommReportID = @ID"
                                        sqlcommupd.Connection = sqlconn
                                        sqlcommupd.CommandText = strSQLUpd
                                        sqlcommupd.ExecuteNonQuery()
                                        strSQLUpd = "DELETE FROM CommFailureItems WHERE CommReportID = @ID"
                                        sqlcommupd.Connection = sqlconn
                                        sqlcommupd.CommandText = strSQLUpd
                                        sqlcommupd.ExecuteNonQuery()
                                        strSQLUpd = "DELETE FROM CommSimpleSummaries WHERE CommReportID = @ID"
                                        sqlcommupd.Connection = sqlconn
                                        sqlcommupd.CommandText = strSQLUpd
                                        sqlcommupd.ExecuteNonQuery()



                                    Loop

                                Finally
                                    If (Not sqlcommupd Is Nothing) Then

                                        DirectCast(sqlcommupd, IDisposable).Dispose()

                                    End If

                                End Try
                            End Using

                            For i As Integer = Me.lvwHistory.SelectedItems.Count - 1 To 0 Step -1
                                lvwHistory.Items.Remove(lvwHistory.SelectedItems(i))
                            Next

                            lvwHistory.Refresh()
                            Me.SelectedCommReport = Nothing


                        End If

                End Select
            End If
        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        Finally


        End Try


    End Sub

    ''' <summary>
    ''' Builds the four-column print mapping from the grid's current widths, including any resizing
    ''' by the user, and gives the time column the culture's long time pattern. Unlike
    ''' GetDataSource, it does not check whether a column exists, so a missing column throws and the
    ''' function returns Nothing after reporting.
    ''' </summary>
    Private Function GetColMapping() As ColInfoCollection
        Try
            Dim colMappings As ColInfoCollection
            Dim myCI As New Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            Dim strdtfrmt As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
            colMappings = New ColInfoCollection
            Dim i As Byte
            For i = 0 To 3
                Dim colInfo As New ColInfoForPrinting
                Select Case i
                    Case 0
                        colInfo.ColumnKey = "DisplayedTime"
                        colInfo.Caption = I18n.GetString("CTLL_TIME_262")
                        colInfo.ColumnWidth = Me.UltraGrid1.DisplayLayout.Bands(0).Columns("DisplayedTime").Width

                        colInfo.DateTimeFormat = strdtfrmt
                    Case 1
                        colInfo.ColumnKey = "Message"
                        colInfo.Caption = I18n.GetString("CTLL_MESSAGE_270")

                        colInfo.ColumnWidth = Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Message").Width
                    Case 2
                        colInfo.ColumnKey = "SiteName"
                        colInfo.Caption = I18n.GetString("CTLL_SITE_271")

                        colInfo.ColumnWidth = Me.UltraGrid1.DisplayLayout.Bands(0).Columns("SiteName").Width
                    Case 3
                        colInfo.ColumnKey = "ControllerName"
                        colInfo.Caption = I18n.GetString("CTLL_CONTROL_272")

                        colInfo.ColumnWidth = Me.UltraGrid1.DisplayLayout.Bands(0).Columns("ControllerName").Width
                End Select
                colInfo.VisiblePosition = i + 1
                colMappings.Add(colInfo)
            Next


            Return colMappings
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Passes the merged selection and column mapping to CommServer.PrintReport; CommServer must be
    ''' assigned by whoever opens the form, otherwise the call throws and is reported.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try

            Dim rpt As CommTransmissionReportSpanning = GetSelectedReports()
            If rpt Is Nothing Then Exit Sub
            Dim colMapping As New ColInfoCollection
            colMapping = GetColMapping()
            Me.CommServer.PrintReport(Me, rpt, colMapping)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub
#End Region
#Region " Form Events "
    Private Sub frmComHistory_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles Me.Load
        Try

            ' Overrides the 1024 by 768 size set in the constructor.
            Me.WindowState = FormWindowState.Maximized

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Day whose reports are shown. PostActiveDay and DateTimePicker1_ValueChanged compare against
    ''' it to detect a real change; LoadScreen and GetCommFailureCount read it; and the purge dialog
    ''' receives it as its Tag.
    ''' </summary>
    Private _currentDate As DateTime

    ''' <summary>
    ''' Starts the first load once the form is visible: it sets today, points the month view at
    ''' CommReports.ReportDate, enables each log button only if its file exists, repaints, centres
    ''' the loading overlay and runs the worker.
    ''' </summary>
    Private Sub frmComHistory_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

            Try
                _currentDate = Now.Date
                ' The table and column names tell the month view where report dates are stored; -1
                ' is passed as it stands.
                Me.CtlCommReportMonthView1.Initialize(_currentDate, "CommReports", "ReportDate", -1)

                If File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommLog2.txt") Then
                    Me.btnSiCiCommLog.Enabled = True
                Else
                    Me.btnSiCiCommLog.Enabled = False
                End If
                If File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommServerMessages.log") Then
                    Me.btnViewAccCommLog.Enabled = True
                Else
                    Me.btnViewAccCommLog.Enabled = False
                End If

                ' The pause, Refresh and DoEvents let the form finish painting before the wait
                ' cursor appears and the load starts.
                GlobalUtility.delay_ms(500)
                Me.Refresh()
                Application.DoEvents()
                Me.Cursor = Cursors.WaitCursor
                ' Example: a pnlMiddle of 800 by 600 at (10, 50) puts the overlay's top-left
                ' corner at (410, 350).
                Dim intNewRelWidth As Integer = CInt(Me.pnlMiddle.Width / 2)
                Dim intNewRelHeight As Integer = CInt(Me.pnlMiddle.Height / 2)
                Dim ptNewRelLocation As Point = Me.pnlMiddle.Location
                ptNewRelLocation.Offset(intNewRelWidth, intNewRelHeight)
                Me.ctLoading.Anchor = AnchorStyles.None
                Me.ctLoading.Location = ptNewRelLocation
                Me.ctLoading.BringToFront()
                Me._loadWorker.RunWorkerAsync()
            Catch ex As Exception
                _ex.HandleException(ex, True)

            End Try
        Finally

        End Try
    End Sub


#End Region


    ''' <summary>
    ''' Reloads only when the month view reports a different day. _currentDate is updated before the
    ''' picker, so the ValueChanged that the assignment raises sees no change and does not select
    ''' the day again.
    ''' </summary>
    Private Sub CtlCommReportMonthView1_PostActiveDay(ByVal sender As Object, ByVal dtVal As Date) Handles CtlCommReportMonthView1.PostActiveDay
        Try

            If dtVal <> _currentDate Then
                Me._currentDate = dtVal
                DateTimePicker1.Value = dtVal.Date
                ' RunWorkerAsync throws InvalidOperationException while a load is still running;
                ' the Catch reports it.
                Me._loadWorker.RunWorkerAsync()

            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets widths of 100, 300, 150 and 150, the order and the captions of the four shown columns,
    ''' skipping any column the bound type lacks. GetDataSource and GetColMapping later copy these
    ''' widths.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        Try
            If Me.UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("DisplayedTime") Then
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("DisplayedTime").Width = 100
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("DisplayedTime").Header.VisiblePosition = 1
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("DisplayedTime").Header.Caption = I18n.GetString("CTLL_TIME_262")
            End If
            If Me.UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("Message") Then
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Message").Width = 300
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Message").Header.VisiblePosition = 2
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("Message").Header.Caption = I18n.GetString("CTLL_MESSAGE_270")
            End If
            If Me.UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("SiteName") Then
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("SiteName").Width = 150
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("SiteName").Header.Caption = I18n.GetString("CTLL_SITE_271")
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("SiteName").Header.VisiblePosition = 3
            End If
            If Me.UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("ControllerName") Then
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("ControllerName").Width = 150
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("ControllerName").Header.Caption = I18n.GetString("CTLL_CONTROL_272")
                Me.UltraGrid1.DisplayLayout.Bands(0).Columns("ControllerName").Header.VisiblePosition = 4

            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

#Region " IUIElement Draw Filter "
    ''' <summary>
    ''' Neither filter member reaches a Return, so DrawElement yields False and GetPhasesToFilter
    ''' yields the zero DrawPhase value.
    ''' </summary>
    Public Function DrawElement(ByVal drawPhase As Infragistics.Win.DrawPhase, ByRef drawParams As Infragistics.Win.UIElementDrawParams) As Boolean Implements Infragistics.Win.IUIElementDrawFilter.DrawElement
        Try

        Catch ex As Exception

        End Try
    End Function
    Public Function GetPhasesToFilter(ByRef drawParams As Infragistics.Win.UIElementDrawParams) As Infragistics.Win.DrawPhase Implements Infragistics.Win.IUIElementDrawFilter.GetPhasesToFilter
        Try

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try


    End Function
#End Region

    ''' <summary>
    ''' Styles each grid row by its item's CommMSGType: red for failure, cancelled and disabled;
    ''' green for success and connected; blue italic for warning; DarkSlateBlue or DarkRed bold for
    ''' finished okay or finished failure; black for the sending kinds and any other type.
    ''' BoldOverride adds bold where it is checked, and LineFeed rows keep the default look.
    ''' </summary>
    Private Sub UltraGrid1_InitializeRow(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles UltraGrid1.InitializeRow
        Try
            If Me.UltraGrid1.DataSource Is Nothing Then Exit Sub

            ' The row index is used directly as a position in the bound list, so the data source
            ' must be the CommListenerItems that LoadUpListener binds.
            Dim ci As CommListenerItem = CType(Me.UltraGrid1.DataSource, CommListenerItems)(e.Row.Index)
            If ci Is Nothing Then Exit Sub

            Select Case ci.CommMSGType


                Case CommMSGType_e.SendingMSG
                    e.Row.Appearance.ForeColor = Color.Black
                    If ci.BoldOverride Then

                        e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If
                Case CommMSGType_e.SendingMSGInitial
                    e.Row.Appearance.ForeColor = Color.Black

                    e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                Case CommMSGType_e.Failure

                    If ci.BoldOverride Then
                        e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If
                    e.Row.Appearance.ForeColor = Color.Red

                Case CommMSGType_e.Warning
                    If ci.BoldOverride Then
                        e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If
                    e.Row.Appearance.ForeColor = Color.Blue
                    e.Row.Appearance.FontData.Italic = Infragistics.Win.DefaultableBoolean.True
                Case CommMSGType_e.Success
                    e.Row.Appearance.ForeColor = Color.Green
                    If ci.BoldOverride Then

                        e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If
                Case CommMSGType_e.FinishedOkay
                    e.Row.Appearance.ForeColor = Color.DarkSlateBlue
                    e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True

                Case CommMSGType_e.FinishedFailure
                    e.Row.Appearance.ForeColor = Color.DarkRed
                    e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True


                Case CommMSGType_e.LineFeed
                Case CommMSGType_e.SendingControllerMSG
                    e.Row.Appearance.ForeColor = Color.Black
                    If ci.BoldOverride Then

                        e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If
                Case CommMSGType_e.SendingHubMSG
                    e.Row.Appearance.ForeColor = Color.Black
                    If ci.BoldOverride Then

                        e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If

                Case CommMSGType_e.ComCancelled
                    e.Row.Appearance.ForeColor = Color.Red

                    e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True

                Case CommMSGType_e.Connected
                    e.Row.Appearance.ForeColor = Color.Green
                Case CommMSGType_e.ComDisabled
                    e.Row.Appearance.ForeColor = Color.Red
                    e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                Case Else
                    e.Row.Appearance.ForeColor = Color.Black
                    If ci.BoldOverride Then
                        e.Row.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    End If
            End Select


        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Opens the log with the shell's default program; the existence check repeats the one in Shown
    ''' because the file may have gone since then.
    ''' </summary>
    Private Sub btnViewAccCommLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnViewAccCommLog.Click
        Dim objp As Process

        Try
            Dim strProcessPath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommServerMessages.log"

            If Not File.Exists(strProcessPath) Then Exit Sub
            objp = System.Diagnostics.Process.Start(strProcessPath)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same as the other log button, for CommLog2.txt.
    ''' </summary>
    Private Sub btnSiCiCommLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSiCiCommLog.Click
        Dim objp As Process
        Try


            Dim strProcessPath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommLog2.txt"
            If Not File.Exists(strProcessPath) Then Exit Sub
            objp = Process.Start(strProcessPath)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

#Region "Handle Load Function"

    ''' <summary>
    ''' Runs on a pool thread. Unless the configured culture is usewindows (compared ignoring case),
    ''' it applies that culture to this thread, with each assignment in its own Try so a bad name is
    ''' reported without stopping the load. It then calls LoadScreen, which marshals the query to
    ''' the UI thread.
    ''' </summary>
    Private Sub _loadWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _loadWorker.DoWork
        Try

            If String.Compare(ApplicationFeaturesManager.Culture, "usewindows", True) <> 0 Then

                Try
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)
                Catch ex As Exception
                    _ex.HandleException(ex, True)

                End Try
                Try


                    System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)
                Catch ex As Exception
                    _ex.HandleException(ex, True)

                End Try

            End If


            LoadScreen()

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Finishes a load on the UI thread after InitializeFromDB has run. It adds failure counts,
    ''' then selects the last history item, whose SelectedIndexChanged loads its details; with no
    ''' reports it shows the empty state instead. The overlay is hidden in Finally, so it disappears
    ''' even after an error.
    ''' </summary>
    Private Sub HandleLoadCompleted()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New HandleLoadCompletedDelegate(AddressOf HandleLoadCompleted))
                Exit Sub
            End If
            Me.GetCommFailureCount(_currentDate)
            If Me._rpts.Count > 0 Then
                Try
                    ' Scrolls first and selects afterwards, so the chosen item is in view when its
                    ' details load.
                    lvwHistory.EnsureVisible(Me.lvwHistory.Items.Count - 1)
                Catch ex As Exception

                End Try
                Try


                    Me.lvwHistory.Items(Me.lvwHistory.Items.Count - 1).Selected = True
                Catch ex As Exception
                    _ex.HandleException(ex, True)
                End Try
                Me.lblNoTransmissions.Visible = False

            Else
                Me.lblNoTransmissions.Visible = True
                Me.SelectedCommReport = Nothing

            End If

            Me.Cursor = Cursors.Default
            Me.ProgressBar1.Value = 0
            Me.Refresh()
            Application.DoEvents()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try
                Me.ctLoading.Visible = False
            Catch ex As Exception

            End Try

        End Try
    End Sub

    ''' <summary>
    ''' Repaints the form and pumps pending messages, marshalling to the UI thread first when
    ''' needed.
    ''' </summary>
    Private Sub RefreshUI(ByVal loadMSG As String)
        Try

            If Me.InvokeRequired Then
                Me.Invoke(New RefreshUIDelegate(AddressOf RefreshUI), New Object() {loadMSG})
                Exit Sub
            End If

            Me.Refresh()
            Application.DoEvents()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Deletes every report between two dates chosen in frmPurgeCommReportRange, optionally saving
    ''' them first. When saving, it reads the reports in range and, for each one, its listener
    ''' items, failures and summaries into one DataSet and writes it as XML to the chosen path;
    ''' DoDeletions then removes those same reports. LoadScreen rereads the day afterwards.
    ''' </summary>
    Private Sub btnPurgeRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPurgeRange.Click
        Try

            Dim ofrm As New frmPurgeCommReportRange
            ofrm.Tag = Me._currentDate
            GlobalUtility.delay_ms(500)
            Me.Refresh()
            Application.DoEvents()
            ofrm.ShowDialog(Me)
            GlobalUtility.delay_ms(500)
            Me.Refresh()
            Application.DoEvents()
            Dim dtCommReports As New DataTable("CommReports")


            ' Without Options, the method ends before any database work.
            If ofrm.Options Is Nothing Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            Dim opts As PurgeCommReportsOptions = ofrm.Options
            If opts.SavePurgedRecords = True Then
                Dim ds As New DataSet("PurgedRecords")
                Dim strSQLUpd As String
                Using sqlconn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)

                    If sqlconn.State <> ConnectionState.Open Then

                        sqlconn.Open()
                    End If
                    ' Both bounds are inclusive and compared by date only.
                    strSQLUpd = "Select * from CommReports where ReportDate >= @StartDate and reportDate <= @EndDate"
                    Using sqlcomm As New SqlCommand(strSQLUpd, sqlconn)
                        sqlcomm.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                        sqlcomm.Parameters.AddWithValue("@StartDate", opts.StartDate.Date)
                        sqlcomm.Parameters.AddWithValue("@EndDate", opts.EndDate.Date)

                        Using sqldata As New SqlDataAdapter(sqlcomm)

                            Dim dtCommListenerItems As New DataTable("CommListenerItems")
                            Dim dtCommFailureItems As New DataTable("CommFailureItems")
                            Dim dtCommSimpleSummaries As New DataTable("CommSimpleSummaries")
                            ' The same adapter fills the reports twice: into dtCommReports, whose
                            ' rows drive the child reads and the later deletes, and into the
                            ' DataSet written to the XML file.
                            sqldata.Fill(dtCommReports)

                            sqldata.Fill(ds, "CommReports")

                            If dtCommReports.Rows.Count > 0 Then
                                ' Maximum is set only when there are rows; each report then
                                ' advances the bar by one PerformStep.
                                ProgressBar1.Maximum = dtCommReports.Rows.Count

                            End If
                            Dim drv As DataRow
                            Dim liid As Long

                            Using sqlcommupd As New SqlCommand
                                sqlcommupd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                                sqlcommupd.Connection = sqlconn
                                For Each drv In dtCommReports.Rows
                                    Application.DoEvents()

                                    Me.ProgressBar1.PerformStep()
                                    liid = CType(drv("ID"), Long)
                                    sqlcommupd.Parameters.Clear()
                                    sqlcommupd.Parameters.AddWithValue("@CommReportID", liid)
                                    strSQLUpd = "Select * from commlisteneritems where commreportid = @CommReportID"
                                    sqlcommupd.CommandText = strSQLUpd
                                    ' Reusing the adapter with sqlcommupd as SelectCommand appends
                                    ' each report's child rows to the DataSet table of that name,
                                    ' so each table collects rows for all reports in the range.
                                    sqldata.SelectCommand = sqlcommupd
                                    sqldata.Fill(ds, "CommListenerItems")
                                    strSQLUpd = "Select * from commfailureitems where commreportid = @CommReportID"
                                    sqlcommupd.CommandText = strSQLUpd
                                    sqldata.SelectCommand = sqlcommupd
                                    sqldata.Fill(ds, "commfailureitems")

                                    strSQLUpd = "Select * from commsimplesummaries where commreportid = @CommReportID"
                                    sqlcommupd.CommandText = strSQLUpd
                                    sqldata.SelectCommand = sqlcommupd
                                    sqldata.Fill(ds, "commsimplesummaries")
                                Next
                            End Using
                        End Using
                    End Using
                End Using
                ' The XML is written before any delete, so an exception here ends the purge with
                ' nothing deleted.
                ds.WriteXml(opts.FilePath)
                Me.ProgressBar1.Value = 0
                ' DoDeletions receives the table that was just saved, so exactly the written
                ' reports are deleted.
                Me.DoDeletions(opts, dtCommReports)
                Me.ProgressBar1.Value = 0
                LoadScreen()


            Else


                ' Without saving, DoDeletions runs the range query itself.
                Me.DoDeletions(opts, Nothing)

                Me.ProgressBar1.Value = 0
                LoadScreen()
                Exit Sub
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' Deletes reports together with their child rows, children first and the CommReports row last,
    ''' using a new command for each report. With dtReps it deletes exactly those rows' IDs and
    ''' returns; with Nothing it queries the range in opts itself. The progress bar advances one
    ''' step per report.
    ''' </summary>
    Private Sub DoDeletions(ByVal opts As PurgeCommReportsOptions, ByVal dtReps As DataTable)

        Try

            Dim strSQLUpd As String
            Dim sqlconn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
            Using sqlconn

                If sqlconn.State <> ConnectionState.Open Then

                    sqlconn.Open()
                End If
                If Not dtReps Is Nothing Then

                    If dtReps.Rows.Count > 0 Then
                        ProgressBar1.Maximum = dtReps.Rows.Count
                        ProgressBar1.Value = 0
                    End If
                    Dim drv As DataRow
                    Dim liid As Integer
                    For Each drv In dtReps.Rows

                        ProgressBar1.PerformStep()
                        Application.DoEvents()
                        liid = CInt(drv("id"))
                        Using sqlcommupd As New SqlCommand
                            sqlcommupd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                            sqlcommupd.Connection = sqlconn
                            sqlcommupd.Parameters.AddWithValue("@ID", liid)
                            strSQLUpd = "Delete from commlisteneritems where commreportid = @ID"

                            sqlcommupd.CommandText = strSQLUpd
                            sqlcommupd.ExecuteNonQuery()
                            strSQLUpd = "Delete from commfailureitems where commreportid = @ID"

                            sqlcommupd.CommandText = strSQLUpd
                            sqlcommupd.ExecuteNonQuery()
                            strSQLUpd = "Delete from commsimplesummaries where commreportid = @ID"

                            sqlcommupd.CommandText = strSQLUpd
                            sqlcommupd.ExecuteNonQuery()
                            strSQLUpd = "Delete from CommReports where ID = @ID"

                            sqlcommupd.CommandText = strSQLUpd
                            sqlcommupd.ExecuteNonQuery()

                        End Using
                    Next
                    ' Returning here keeps the range query below from running over a set that has
                    ' already been deleted.
                    Exit Sub
                End If

                strSQLUpd = "Select * from CommReports where ReportDate >= @StartDate and reportDate <= @EndDate"
                Using sqlcomm = New SqlCommand(strSQLUpd, sqlconn)
                    sqlcomm.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    sqlcomm.Parameters.AddWithValue("@StartDate", opts.StartDate.Date)
                    sqlcomm.Parameters.AddWithValue("@EndDate", opts.EndDate.Date)

                    Using sqldata = New SqlDataAdapter(sqlcomm)
                        Dim dtCommReports As New DataTable

                        sqldata.Fill(dtCommReports)
                        If dtCommReports.Rows.Count > 0 Then
                            ProgressBar1.Maximum = dtCommReports.Rows.Count
                            ProgressBar1.Value = 0
                        End If
                        Dim drv As DataRow
                        Dim liid As Integer
                        For Each drv In dtCommReports.Rows
                            liid = CType(drv("id"), Integer)
                            ProgressBar1.PerformStep()
                            Application.DoEvents()

                            Using sqlcommupd As New SqlCommand
                                sqlcommupd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                                sqlcommupd.Parameters.AddWithValue("@ID", liid)


                                strSQLUpd = "Delete from commlisteneritems where commreportid = @ID"
                                sqlcommupd.Connection = sqlconn
                                sqlcommupd.CommandText = strSQLUpd
                                sqlcommupd.ExecuteNonQuery()
                                strSQLUpd = "Delete from commfailureitems where commreportid = @ID"

                                sqlcommupd.CommandText = strSQLUpd
                                sqlcommupd.ExecuteNonQuery()
                                strSQLUpd = "Delete from commsimplesummaries where commreportid = @ID"

                                sqlcommupd.CommandText = strSQLUpd
                                sqlcommupd.ExecuteNonQuery()
                                strSQLUpd = "Delete from CommReports where ID = @ID"

                                sqlcommupd.CommandText = strSQLUpd
                                sqlcommupd.ExecuteNonQuery()

                            End Using
                        Next
                    End Using
                End Using
            End Using
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub

#Region " Threading Safety "
    ''' <summary>
    ''' Passes the current thread's name to GlobalUtility.MainThreadCheck and returns its answer as
    ''' a Boolean; after a reported exception the function returns False.
    ''' </summary>
    Public Function IsOnMainThread() As Boolean Implements GlobalUtility.IFormThreadSafety.IsOnMainThread
        Try
            Dim ismainthread As Boolean = CType(GlobalUtility.MainThreadCheck(System.Threading.Thread.CurrentThread.Name), Boolean)
            Return ismainthread
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Builds lvwHistory from _rpts before calling HandleLoadCompleted, which needs the items to
    ''' exist so it can add failure counts and select the last one. Off the UI thread, it queues
    ''' itself with BeginInvoke.
    ''' </summary>
    Private Sub HandleCompletion()
        Try
            If Me.InvokeRequired Then

                Me.BeginInvoke(New GlobalUtility.ParameterlessDelegate(AddressOf HandleCompletion))
                Exit Sub
            End If

            Me.InitializeFromDB(Me._rpts)

            Me.HandleLoadCompleted()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Raised after DoWork ends; e.Error is not read, since DoWork catches and reports its own
    ''' exceptions.
    ''' </summary>
    Private Sub _loadWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles _loadWorker.RunWorkerCompleted
        Try


            HandleCompletion()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try


    End Sub
End Class
