' Builds the printable "Flow Totals" grid for a report and handles the control's events that pick
' a date, a report source type (system average or controller view), a view type and tree
' selections, most of which end by calling RefreshSummaryGrid. The fields _selectedDate,
' _reportSourceType and _currentSelectedController are shared state: event handlers write them,
' and the refresh, tree-mode and detail-flow code read them. A detail-flow request is packed into
' a CommAction and handed to the system's communication manager. The classes at the end hold one
' summary row each: names plus eight period totals, and for a controller, lists of station and SSG
' rows.
Option Compare Text
Imports IMSCore.SharedLib
Imports System.Threading
Imports ControllerEmulation.SharedLib
Imports ControllerEmulation
Imports IMSCore.CoreFramework
Imports System.ComponentModel
Imports Infragistics.Documents.Report.Grid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures


Partial Public Class ctlACCFlowSummaryReport
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Every Catch block in this class passes its exception here with True; the string given is
    ''' this control's name.
    ''' </summary>
    Private oApp As New L337Toolkit.UnexpectedExceptionHandler("ctlACCFlowSummaryReport")
    Private _isInitialized As Boolean
    ''' <summary>
    ''' Written by the month calendar, the date pickers and the Today button; read by the
    ''' detail-flow request (single date and the future-date check) and when the calendar is
    ''' scrolled after a combo change.
    ''' </summary>
    Private _selectedDate As Date
    ''' <summary>
    ''' Chooses the tree mode in SetTreeSelectionMode: check boxes for SystemAverageView, single
    ''' selection for ControllerView.
    ''' </summary>
    Private _reportSourceType As ACCReportSourceType
    ''' <summary>
    ''' Printed in the report's controller caption cell only when _controllers holds exactly one
    ''' controller.
    ''' </summary>
    Private _controlKey As String

    ''' <summary>
    ''' HandleCreateSections lists these in the report; when empty, the controller caption rows are
    ''' skipped.
    ''' </summary>
    Private _controllers As New List(Of ControllerBase)

    ''' <summary>
    ''' Guard flag, True only while SetTreeSelectionMode changes the tree, so tvwSystem_AfterSelect
    ''' ignores selection events raised by those changes.
    ''' </summary>
    Private _isInTreeViewCheck As Boolean

    ''' <summary>
    ''' Cleared at the start of each detail-flow click and set again before the date check, so it
    ''' holds the arguments built even when the request is not sent.
    ''' </summary>
    Private _detailFlowRequestArgs As ACCDetailFlowArguments
    ''' <summary>
    ''' Set from the tree when check boxes are off; it is the target of the detail-flow command and
    ''' is reselected in the tree after a combo change.
    ''' </summary>
    Private _currentSelectedController As ControllerBase

    ''' <summary>
    ''' Adds a two-column grid, 300 units wide, to the band: a title row, optional controller rows,
    ''' a "Date"/"Total Flow" header row, then one row per table row, reading table columns 0 and 1
    ''' by index. A Nothing or empty table adds nothing at all.
    ''' </summary>
    Private Sub HandleCreateSections(ByVal rootBand As Infragistics.Documents.Report.Band.IBand, ByVal dt As DataTable)
        Try

            If (dt Is Nothing) Then Exit Sub
            If (dt.Rows.Count = 0) Then Exit Sub

            ' Header captions; index 0 and 1 match the table columns read in the data loop below.
            Dim cap() As String = {"Date", "Total Flow"}
          
            ' Whole-grid pattern: 2-point black border and a WhiteSmoke background.
            Dim pattern As Infragistics.Documents.Report.Grid.GridPattern = New Infragistics.Documents.Report.Grid.GridPattern
            pattern.Borders = New Infragistics.Documents.Report.Borders( _
                New Infragistics.Documents.Graphics.Pen( _
                    New Infragistics.Documents.Graphics.Color(0, 0, 0), 2.0F))
            pattern.Background = New Infragistics.Documents.Report.Background(Infragistics.Documents.Graphics.Brushes.WhiteSmoke)


            ' Used only for the title cell; HeaderCellPattern2 styles every other cell.
            Dim HeaderCellPattern As New Infragistics.Documents.Report.Grid.GridCellPattern
            HeaderCellPattern.Paddings = New Infragistics.Documents.Report.Paddings(1, 2)
            HeaderCellPattern.Borders = New Infragistics.Documents.Report.Borders( _
                New Infragistics.Documents.Graphics.Pen( _
                    New Infragistics.Documents.Graphics.Color(0, 0, 0), 1.0F))
            HeaderCellPattern.Alignment = New Infragistics.Documents.Report.ContentAlignment( _
            Infragistics.Documents.Report.Alignment.Center, Infragistics.Documents.Report.Alignment.Middle)

            Dim HeaderCellPattern2 As New Infragistics.Documents.Report.Grid.GridCellPattern
            HeaderCellPattern2.Borders = New Infragistics.Documents.Report.Borders( _
               New Infragistics.Documents.Graphics.Pen( _
                   New Infragistics.Documents.Graphics.Color(0, 0, 0), 1.0F))
            HeaderCellPattern2.Paddings = New Infragistics.Documents.Report.Paddings(1, 2)
            HeaderCellPattern2.Alignment = New Infragistics.Documents.Report.ContentAlignment( _
            Infragistics.Documents.Report.Alignment.Center, Infragistics.Documents.Report.Alignment.Middle)

            Dim GridMain As Infragistics.Documents.Report.Grid.IGrid = rootBand.AddGrid
            GridMain.Width = New Infragistics.Documents.Report.FixedWidth(300)

            GridMain.ApplyPattern(pattern)

            ' Two columns; every row below gets either two cells or one cell spanning both.
            For i As Integer = 0 To 1
                GridMain.AddColumn()
            Next
           
            Dim myGridMainHeader As Infragistics.Documents.Report.Grid.IGridHeader = GridMain.Header
            Dim GridMainHeaderCell As Infragistics.Documents.Report.Grid.IGridCell = myGridMainHeader.AddCell
            ' The title cell spans both columns because it is the only cell in the header.
            GridMainHeaderCell.ColSpan = 2
            myGridMainHeader.Height = New Infragistics.Documents.Report.FixedHeight(24)
            HeaderCellPattern.Apply(GridMainHeaderCell)
            Dim myContent As Infragistics.Documents.Report.Text.IText = GridMainHeaderCell.AddText
            myContent.Alignment = New Infragistics.Documents.Report.TextAlignment( _
            Infragistics.Documents.Report.Alignment.Center, Infragistics.Documents.Report.Alignment.Middle)
            myContent.AddContent("Flow Totals")

            ' With no controllers, control jumps straight to the Date/Total Flow header row.
            If Not (_controllers.Count > 0) Then GoTo CreateDataRow

            ' This first row holds a single blank cell spanning both columns, separating the title
            ' from the captions.
            Dim GridMainRow As Infragistics.Documents.Report.Grid.IGridRow = GridMain.AddRow

            Dim gridMainSecondCell As Infragistics.Documents.Report.Grid.IGridCell = GridMainRow.AddCell
            Dim myContent2 As Infragistics.Documents.Report.Text.IText = gridMainSecondCell.AddText
            myContent2.AddRichContent("")
            gridMainSecondCell.ColSpan = 2

            ' This row gets no cells; GridMainRow is reassigned on the next line, so the caption
            ' lands in the row after it.
            GridMainRow = GridMain.AddRow

            GridMainRow = GridMain.AddRow

            gridMainSecondCell = GridMainRow.AddCell
            Dim caption As String

            caption = "Selected Controller(s)"
            gridMainSecondCell.ColSpan = 2
            HeaderCellPattern2.Apply(gridMainSecondCell)
            myContent2 = gridMainSecondCell.AddText
            myContent2.AddRichContent(caption)
            myContent2.Style.Font = New Infragistics.Documents.Graphics.Font(Me.Font.Name, 11, Infragistics.Documents.Graphics.FontStyle.Bold)

            ' With exactly one controller, _controlKey is added as a second bold text inside the
            ' same caption cell instead of a new row.
            If (_controllers.Count = 1) Then myContent2 = gridMainSecondCell.AddText : myContent2.AddRichContent(_controlKey) : myContent2.Style.Font = New Infragistics.Documents.Graphics.Font(Me.Font.Name, 11, Infragistics.Documents.Graphics.FontStyle.Bold)

            ' With two or more controllers, each gets its own row showing "site full
            ' name\controller full name" in bold.
            If Not (_controllers.Count = 1) Then

                For Each controller As ControllerBase In _controllers

                    GridMainRow = GridMain.AddRow

                    gridMainSecondCell = GridMainRow.AddCell
                    HeaderCellPattern2.Apply(gridMainSecondCell)
                    gridMainSecondCell.ColSpan = 2
                    myContent2 = gridMainSecondCell.AddText
                    myContent2.AddRichContent(controller.Site.FullName & "\" & controller.FullName)
                    myContent2.Style.Font = New Infragistics.Documents.Graphics.Font(Me.Font.Name, 11, Infragistics.Documents.Graphics.FontStyle.Bold)
                    gridMainSecondCell = GridMainRow.AddCell

                Next

            End If

' Reached from both paths, so the header row is always built whenever the table has rows.
CreateDataRow:
            '  Create the data row
            Dim gridLowerRow As Infragistics.Documents.Report.Grid.IGridRow = GridMain.AddRow

            Dim gridLowerCell As Infragistics.Documents.Report.Grid.IGridCell
           
            Dim caption2 As String
            For i As Integer = 0 To 1
                gridLowerCell = gridLowerRow.AddCell
                caption2 = cap(i)
                HeaderCellPattern2.Apply(gridLowerCell)
                Dim lowerCellContent As Infragistics.Documents.Report.Text.IText = gridLowerCell.AddText

                lowerCellContent.AddRichContent(caption2)
                lowerCellContent.Style.Font = New Infragistics.Documents.Graphics.Font(Me.Font.Name, 11, Infragistics.Documents.Graphics.FontStyle.Bold)

            Next

            ' Data rows are written only below 720 table rows: 719 rows give 719 grid rows, while
            ' 720 or more leave just the header row.
            If (dt.Rows.Count < 720) Then
                For j As Integer = 0 To dt.Rows.Count - 1
                    gridLowerRow = GridMain.AddRow
                    For i As Integer = 0 To 1
                        Dim valueString As String

                        ' A null value adds an empty cell, so that row keeps one cell for each
                        ' of the two columns.
                        If dt.Rows(j).IsNull(i) Then

                            valueString = ""
                            gridLowerCell = gridLowerRow.AddCell
                            HeaderCellPattern2.Apply(gridLowerCell)

                        Else

                            gridLowerCell = gridLowerRow.AddCell


                            ' Column 1 is the flow total, formatted with no decimals and group
                            ' separators under the current culture, e.g. 12345.6 becomes "12,346"
                            ' in an English culture.
                            If (i = 1) Then
                                valueString = Format(dt.Rows(j)(i), "N0")

                            ElseIf TypeOf (dt.Rows(j)(i)) Is DateTime Then

                                valueString = Format(dt.Rows(j)(i), ApplicationFeaturesManager.Get_yyyyMMdd_FormatString)

                            Else

                                valueString = CType(dt.Rows(j)(i), String)

                            End If

                            HeaderCellPattern2.Apply(gridLowerCell)

                            Dim lowerCellContent As Infragistics.Documents.Report.Text.IText = gridLowerCell.AddText
                            lowerCellContent.AddRichContent(valueString)
                            lowerCellContent.Style.Font = New Infragistics.Documents.Graphics.Font(Me.Font.Name, 11)

                        End If

                    Next

                Next
            End If
        Catch ex As Exception
            ' An exception stops the loop partway; rows already added stay in the band.
            oApp.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Sizes band 0's columns by key, using a unit of grid width divided by 13: a 1300-pixel grid
    ''' gives 100 for each period column and 87 for each name column. Every column is centered
    ''' first; name columns are then left-aligned, and columns with other keys keep their width.
    ''' </summary>
    Private Sub FormatTotalsGridColumns()
        Try
            Dim grid As UltraGrid = gridACCFlowTotals
            Dim column As UltraGridColumn


            ' Before a data source is bound there are no columns to size.
            If grid.DataSource Is Nothing Then Exit Sub


            Dim defaultWidth As Single = grid.Width / 13
            Dim totalFlowWidth As Single = (grid.Width / 13) * 0.87


            For i As Integer = 0 To grid.DisplayLayout.Bands(0).Columns.Count - 1

                column = grid.DisplayLayout.Bands(0).Columns(i)
                column.CellAppearance.TextHAlign = HAlign.Center

                Dim param As String = ""
                param = column.Key

                Select Case param
                    ' The left alignment here overrides the centering set above for the five name
                    ' columns.
                    Case "System", "Site", "Controller", "Program", "Station" : column.Width = totalFlowWidth : column.CellAppearance.TextHAlign = HAlign.Left
                    Case "Today", "Yesterday", "ThisWeek", "LastWeek", "ThisMonth", "LastMonth", "ThisYear" : column.Width = defaultWidth
                    Case "LastYear" : column.Width = defaultWidth
                End Select


            Next
        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Handles the grid's Resize, not the control's, so column widths follow the width/13 rule
    ''' whenever the grid changes size.
    ''' </summary>
    Private Sub ctlACCFlowSummaryReport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridACCFlowTotals.Resize
        Try
            FormatTotalsGridColumns()
        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the calendar's active day and pushes it into both date pickers; setting dtpSingleDay
    ''' can raise its ValueChanged, which refreshes the summary when single-day mode is on and the
    ''' value differs.
    ''' </summary>
    Private Sub SelectMonthCalendarDate(ByVal sender As Object, ByVal curDate As Date) Handles CtlCommReportMonthView1.PostActiveDay
        Try
            Dim tmpDate As Date
            ' The date is formatted with the culture's sortable pattern and parsed back, which
            ' keeps it to whole seconds; if parsing fails, nothing is changed.
            If Date.TryParse(Format(curDate, Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern), tmpDate) Then

                curDate = tmpDate


                _selectedDate = curDate
                dtpStart.Value = curDate
                dtpSingleDay.Value = curDate

            End If


        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try

    End Sub

    Private Sub btnToday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToday.Click
        'Centers the MonthCalendar on Today 
        Try

            CtlCommReportMonthView1.ScrollDayIntoView(Now().Date.AddDays(-7))
            'Bolds today's date
            CtlCommReportMonthView1.SelectDay(Now().Date, False)
            ' Only the shared date field is set before the refresh; the two date pickers keep
            ' their values.
            _selectedDate = Now().Date

            RefreshSummaryGrid()

        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Shared by both charts: when a chart receives data it cannot plot, its message text is
    ''' emptied and styled in blue bold 14-point Arial, centered, with best-fit sizing off.
    ''' </summary>
    Private Sub ultraChartFlowTotals_InvalidDataReceived(ByVal sender As Object, ByVal e As Infragistics.UltraChart.Shared.Events.ChartDataInvalidEventArgs) Handles ultraChartFlowTotals.InvalidDataReceived, ultraChartDetailFlow.InvalidDataReceived
        Try
            e.Text = ""
            e.LabelStyle.FontColor = Drawing.Color.Blue
            e.LabelStyle.Font = New Font("arial", 14, FontStyle.Bold)
            e.LabelStyle.HorizontalAlign = StringAlignment.Center
            e.LabelStyle.VerticalAlign = StringAlignment.Center
            e.LabelStyle.FontSizeBestFit = False
        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Enables only the single-day picker when checked, otherwise the range pickers; then takes
    ''' dtpSingleDay's full value, time included, as the selected date and refreshes.
    ''' </summary>
    Private Sub optReportSingleDay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optReportSingleDay.Click
        Try
            If optReportSingleDay.Checked Then

                lblStart.Enabled = False
                lblEnd.Enabled = False
                dtpEnd.Enabled = False
                dtpStart.Enabled = False
                dtpSingleDay.Enabled = True
                lblViewType.Enabled = False
                cboViewType.Enabled = False
            Else

                lblStart.Enabled = True
                lblEnd.Enabled = True
                dtpEnd.Enabled = True
                dtpStart.Enabled = True
                dtpSingleDay.Enabled = False
                lblViewType.Enabled = True
                cboViewType.Enabled = False
            End If

            _selectedDate = dtpSingleDay.Value
            RefreshSummaryGrid()

        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the single-day option; here the selected date is the start picker's date with its
    ''' time dropped.
    ''' </summary>
    Private Sub optReportRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optReportRange.Click
        Try

            If optReportRange.Checked Then

                lblStart.Enabled = True
                lblEnd.Enabled = True
                dtpEnd.Enabled = True
                dtpStart.Enabled = True
                dtpSingleDay.Enabled = False
                lblViewType.Enabled = True
                cboViewType.Enabled = True
            Else

                lblStart.Enabled = False
                lblEnd.Enabled = False
                dtpEnd.Enabled = False
                dtpStart.Enabled = False
                dtpSingleDay.Enabled = True
                lblViewType.Enabled = False
                cboViewType.Enabled = False
            End If

            _selectedDate = dtpStart.Value.Date
            RefreshSummaryGrid()
        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ctlACCFlowSummaryReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try


    End Sub

    Private Sub copyToClipboardToolStripMenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the flow-points dialog modally for the first selected ACC controller, or for Nothing
    ''' when none is selected; Using disposes the form once the dialog closes.
    ''' </summary>
    Private Sub btnDetailFlowPoints_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetailFlowPoints.Click
        Try
            Using frm As New frmDisplayedFlowPoints
                Dim controllers As List(Of IController) = GetSelectedACCControllers()
                If (controllers.Count > 0) Then
                    frm.ShowDialog(SystemObject, controllers(0))
                Else
                    frm.ShowDialog(SystemObject, Nothing)
                End If

            End Using

        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Reacts only in single-day mode: stores the date, marks it on the calendar and refreshes; in
    ''' range mode, changes to this picker are ignored here.
    ''' </summary>
    Private Sub dtpSingleDay_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpSingleDay.ValueChanged
        Try
            If optReportSingleDay.Checked Then
                _selectedDate = dtpSingleDay.Value.Date

                'Select the month calendarr date
                CtlCommReportMonthView1.SelectDay(dtpSingleDay.Value.Date, False)
                RefreshSummaryGrid()
            End If
        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 maps to SystemAverageView and 1 to ControllerView; any other index, including -1
    ''' with no selection, leaves the value unchanged. No refresh happens here.
    ''' </summary>
    Private Sub cboReportType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboReportType.SelectedIndexChanged
        Try

            If cboReportType.SelectedIndex = 0 Then
                _reportSourceType = ACCReportSourceType.SystemAverageView
            ElseIf cboReportType.SelectedIndex = 1 Then
                _reportSourceType = ACCReportSourceType.ControllerView
            End If

        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the user commits a choice; the wrapper's value overrides the index mapping, the
    ''' tree mode is switched, the current controller is reselected (and checked in system-average
    ''' mode), then the summary is refreshed and the calendar scrolled to the selected date.
    ''' </summary>
    Private Sub cboReportType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboReportType.SelectionChangeCommitted
        Try

            If cboReportType.SelectedItem IsNot Nothing Then
                Dim item As ACCReportSourceTypeWrapper = CType(cboReportType.SelectedItem, ACCReportSourceTypeWrapper)

                _reportSourceType = item.Value
                SetTreeSelectionMode()

                If item IsNot Nothing Then
                    If (item.Value = ACCReportSourceType.ControllerView) Then
                        SelectTreeNodeByObject(_currentSelectedController)

                    Else
                        SelectTreeNodeByObject(_currentSelectedController)
                        tvwSystem.SelectedNode.Checked = True
                    End If

                End If

                RefreshSummaryGrid()
                CtlCommReportMonthView1.ScrollDayIntoView(_selectedDate)
            End If


        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' System-average mode turns on tree check boxes and the summary retrieve button and turns off
    ''' the detail-flow options; controller view does the opposite. The tree is fully expanded in
    ''' both modes.
    ''' </summary>
    Private Sub SetTreeSelectionMode()
        Try
            _isInTreeViewCheck = True

            If (_reportSourceType = ACCReportSourceType.SystemAverageView) Then
                optDetailFlowNumDays.Enabled = False
                optDetailFlowRetrieveSingleDay.Enabled = False
                udNumberOfDays.Enabled = False

                tvwSystem.CheckBoxes = True
                tvwSystem.ExpandAll()
                btnRetrieveFlow.Enabled = True
                btnRetrieveFlowDetailData.Enabled = False
            Else

                optDetailFlowNumDays.Enabled = True
                optDetailFlowRetrieveSingleDay.Enabled = True
                udNumberOfDays.Enabled = True
                tvwSystem.CheckBoxes = False

                tvwSystem.ExpandAll()
                btnRetrieveFlow.Enabled = False
                btnRetrieveFlowDetailData.Enabled = True

            End If
        Catch ex As Exception
            oApp.HandleException(ex, True)
        Finally


            ' Cleared in Finally so the AfterSelect guard is released even when a step above
            ' throws.
            _isInTreeViewCheck = False

        End Try
    End Sub

    ''' <summary>
    ''' Builds detail-flow arguments from the options: a number of days with no single date, or one
    ''' day at the selected date; with neither option checked the arguments keep their defaults.
    ''' Existing days are never overwritten.
    ''' </summary>
    Private Sub btnRetrieveFlowDetailData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRetrieveFlowDetailData.Click
        Try
            _detailFlowRequestArgs = Nothing
            _isInitialized = True
            Dim arg As New ACCDetailFlowArguments
            If (optDetailFlowNumDays.Checked) Then
                arg.NumberOfDays = udNumberOfDays.Value
                arg.SingleDate = Nothing
            ElseIf (optDetailFlowRetrieveSingleDay.Checked) Then
                arg.NumberOfDays = 1
                arg.SingleDate = _selectedDate.Date
            End If

            arg.OverwriteExistingDays = False
            _detailFlowRequestArgs = arg
            ' Only dates after today are refused: with today the 10th, the 10th or any earlier day
            ' is sent, while the 11th shows the message.
            If (_selectedDate.Date <= Now.Date) Then

                RetrieveACCDetailFlow(arg)
            Else
                MessageBox.Show("Please select a date that is within the past 30 days.", "Detail Flow", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If


        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Packs the request into a CommAction for an ACC device with the AccDetailFlow action, the
    ''' current controller as device reference, the arguments as command data and that controller's
    ''' site port settings.
    ''' </summary>
    Private Sub RetrieveACCDetailFlow(ByVal arg As ACCDetailFlowArguments)
        Try
            Dim cmd As New CommAction
            cmd = New CommAction
            cmd.DevType = DeviceType_e.ACC
            cmd.Action = CommActionType_e.AccDetailFlow
            cmd.DevRef = _currentSelectedController
            cmd.CmdData = arg
            ' as the program's other commands to a controller, over its site's port
            cmd.PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(_currentSelectedController)

            ' Nothing is sent without a current controller; ActiveCommand must be set before
            ' ExecuteCommCommand, which takes no arguments.
            If _currentSelectedController IsNot Nothing Then
                SystemObject.ComMGR.ActiveCommand = cmd
                SystemObject.ComMGR.ExecuteCommCommand()
            End If

        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while SetTreeSelectionMode runs and whenever check boxes are on; in controller view
    ''' the first selected ACC controller, or Nothing when none, becomes the current controller
    ''' before the refresh.
    ''' </summary>
    Private Sub tvwSystem_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwSystem.AfterSelect
        Try
            If _isInTreeViewCheck Then Exit Sub

            If (tvwSystem.CheckBoxes = False) Then
                Dim controllers As List(Of IController) = GetSelectedACCControllers()
                If Not controllers Is Nothing AndAlso controllers.Count > 0 Then
                    _currentSelectedController = controllers(0)
                Else
                    _currentSelectedController = Nothing
                End If
                RefreshSummaryGrid()
            End If
        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Stores the chosen view type, reapplies the tree mode for the current source type, reselects
    ''' the current controller (checking it outside controller view), then refreshes and scrolls the
    ''' calendar to the selected date.
    ''' </summary>
    Private Sub cboViewType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboViewType.SelectionChangeCommitted
        Try
            If cboViewType.SelectedItem IsNot Nothing Then
                Dim item As ACCReportViewTypeWrapper = CType(cboViewType.SelectedItem, ACCReportViewTypeWrapper)

                _reportView = item.Value
                SetTreeSelectionMode()
                If item IsNot Nothing Then

                    If _reportSourceType = ACCReportSourceType.ControllerView Then
                        SelectTreeNodeByObject(_currentSelectedController)
                    Else
                        SelectTreeNodeByObject(_currentSelectedController)
                        tvwSystem.SelectedNode.Checked = True

                    End If

                End If

                RefreshSummaryGrid()
                CtlCommReportMonthView1.ScrollDayIntoView(_selectedDate)
            End If


        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Card style is configured before card view is turned on; turning it off resets the card
    ''' settings first.
    ''' </summary>
    Private Sub chkCardView_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCardView.CheckedChanged
        Try
            Dim band As UltraGridBand = gridACCFlowTotals.DisplayLayout.Bands(0)
            If (chkCardView.Checked) Then
                ConfigureGridAsCardViewStyle()
                band.CardView = True
            Else
                band.CardSettings.Reset()
                band.CardView = False
            End If
        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the group box's MouseDown: a right click with Ctrl held toggles whether the
    ''' card-view check box is shown.
    ''' </summary>
    Private Sub gridACCFlowTotals_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grpBoxGetCurrent.MouseDown
        Try
            If (e.Button = Windows.Forms.MouseButtons.Right) AndAlso (Control.ModifierKeys And Keys.Control) <> 0 Then
                If (chkCardView.Visible) Then
                    chkCardView.Visible = False
                Else
                    chkCardView.Visible = True
                End If

            End If
        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A change of units on the system refreshes the grid so the values shown follow the new units.
    ''' </summary>
    Private Sub _system_UnitsChanged(ByVal sender As Object) Handles _system.UnitsChanged
        Try
            RefreshGrid()
        Catch ex As Exception
            oApp.HandleException(ex, True)
        End Try

    End Sub

    Private Delegate Sub RefreshGridCallback()
    Private Delegate Sub RefreshChartCallback()
    Private Delegate Sub RefreshSummaryCallback()
    Public Delegate Sub PrintReportEventHandler(ByVal sender As Object)
    Public Delegate Sub RetrievingACCFlowSummaryReportEventHandler(ByVal sender As Object)

    Private Enum StringFormatOption As Integer
        StringASComma = 0
        StringComma = 1
    End Enum

    Private Enum TblType_e As Integer
        SystemTable = 0
        SiteTable = 1
        ControllerTable = 2
        ProgramTable = 3
        StationTable = 4
        SSGTable = 5
    End Enum

    Public Delegate Sub UpdateUI()

End Class

#Region "Classes"

''' <summary>
''' Summary row for a controller, adding lists of station and SSG rows; both lists are created in
''' the constructor, so they are never Nothing, and callers add rows to the returned instances.
''' </summary>
Public Class ACCControllerFlowSummaryItem
    Inherits ACCFlowSummaryItem

    Private _stationItems As StationItems
    Private _ssgItems As SSGItems

    Public Sub New()
        _stationItems = New StationItems
        _ssgItems = New SSGItems
    End Sub

    Public ReadOnly Property StationItems() As StationItems
        Get
            Return _stationItems
        End Get
    End Property

    Public ReadOnly Property SSGItems() As SSGItems
        Get
            Return _ssgItems
        End Get
    End Property

End Class

''' <summary>
''' Named list type with no members of its own.
''' </summary>
Public Class StationItems
    Inherits List(Of ACCFlowSummaryItem)

End Class

Public Class SSGItems
    Inherits List(Of ACCFlowSummaryItem)
End Class

''' <summary>
''' One summary row: five name properties and eight period totals stored as Single. The totals'
''' property names match the column keys sized in FormatTotalsGridColumns; the ID fields are marked
''' Browsable(False).
''' </summary>
Public Class ACCFlowSummaryItem
    Private _system As String
    Private _site As String
    Private _controller As String
    Private _program As String
    Private _station As String
    Private _today As Single
    Private _yesterday As Single
    Private _thisWeek As Single
    Private _lastWeek As Single
    Private _thisMonth As Single
    Private _lastMonth As Single
    Private _thisYear As Single
    Private _lastYear As Single
    <Browsable(False)> Public SystemID As Integer
    <Browsable(False)> Public SiteID As Integer
    <Browsable(False)> Public ControllerID As Integer
    <Browsable(False)> Public ProgramID As Integer
    <Browsable(False)> Public StationID As Integer
    <Browsable(False)> Public SSGID As Integer


    Public Property LastYear() As Single
        Get
            Return _lastYear
        End Get
        Set(ByVal Value As Single)
            _lastYear = Value
        End Set
    End Property

    Public Property ThisYear() As Single
        Get
            Return _thisYear
        End Get
        Set(ByVal Value As Single)
            _thisYear = Value
        End Set
    End Property
    Public Property LastMonth() As Single
        Get
            Return _lastMonth
        End Get
        Set(ByVal Value As Single)
            _lastMonth = Value
        End Set
    End Property
    Public Property ThisMonth() As Single
        Get
            Return _thisMonth
        End Get
        Set(ByVal Value As Single)
            _thisMonth = Value
        End Set
    End Property
    Public Property LastWeek() As Single
        Get
            Return _lastWeek
        End Get
        Set(ByVal Value As Single)
            _lastWeek = Value
        End Set
    End Property
    Public Property ThisWeek() As Single
        Get
            Return _thisWeek
        End Get
        Set(ByVal Value As Single)
            _thisWeek = Value
        End Set
    End Property
    Public Property Yesterday() As Single
        Get
            Return _yesterday
        End Get
        Set(ByVal Value As Single)
            _yesterday = Value
        End Set
    End Property
    Public Property Today() As Single
        Get
            Return _today
        End Get
        Set(ByVal Value As Single)
            _today = Value
        End Set
    End Property
    ''' <summary>
    ''' True only when the sum of all eight totals is above zero; all zeros give False, and negative
    ''' totals can cancel positive ones, e.g. Today 5 and LastYear -5 give False.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property HasFlow() As Boolean
        Get
            Return (Val(Today) + Val(Yesterday) + Val(ThisWeek) + Val(LastWeek) + Val(ThisMonth) + Val(LastMonth) + Val(ThisYear) + Val(LastYear)) > 0
        End Get
    End Property


    Public Property Station() As String
        Get
            Return _station
        End Get
        Set(ByVal Value As String)
            _station = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared with no type, so the property is Object; the value set is converted into the String
    ''' field.
    ''' </summary>
    Public Property Program()
        Get
            Return _program
        End Get
        Set(ByVal Value)
            _program = Value
        End Set
    End Property

    Public Property Controller() As String
        Get
            Return _controller
        End Get
        Set(ByVal Value As String)
            _controller = Value
        End Set
    End Property


    Public Property Site() As String
        Get
            Return _site
        End Get
        Set(ByVal Value As String)
            _site = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared with no type like Program, so it is Object backed by a String field.
    ''' </summary>
    Public Property System()
        Get
            Return _system
        End Get
        Set(ByVal Value)
            _system = Value
        End Set
    End Property

End Class

#End Region
