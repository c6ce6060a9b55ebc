Imports IMSCore.CoreFramework

' The members of ctlACCFlowSummaryReport that its pieces call and none of them holds; most hand on
' to the piece that does the work under another name.
Partial Class ctlACCFlowSummaryReport

    ''' <summary>
    ''' Sets the report to the single day of the picker (today until one is chosen: setting it runs
    ''' the month view's query, and no database is open yet), with the last week as the range, and
    ''' the tree to the chosen report type.
    ''' </summary>
    Private Sub InitControls()
        Me.dtpEnd.Value = Now.Date.AddDays(-1)
        Me.dtpStart.Value = Now.Date.AddDays(-7)
        _selectedDate = Me.dtpSingleDay.Value.Date
        Me.optReportSingleDay.Checked = True
        SetTreeSelectionMode()
    End Sub

    ''' <summary>
    ''' Rebuilds the report for the controllers marked in the tree: the day's (or range's) flow is
    ''' read from the database, then the summary grid is rebuilt from the totals. Flow Detail's
    ''' single day shows the controller's points of that day, laid out by GenerateDataSources.
    ''' </summary>
    Private Sub RefreshSummaryGrid()
        If Me.InvokeRequired Then
            Me.Invoke(New RefreshSummaryCallback(AddressOf RefreshSummaryGrid))
            Return
        End If
        If SystemObject Is Nothing Then Return
        HideNoDataToDisplay()
        GetMarkedController()
        _reportDate = If(optReportSingleDay.Checked, dtpSingleDay.Value.Date, dtpStart.Value.Date)
        If _reportSourceType = GenericCommManager.mdlDeclarations.ACCReportSourceType.ControllerView AndAlso optReportSingleDay.Checked Then
            _reportSource = _reportSourceType
            _daCtrl = _currentSelectedController
            _dtmReportDate = _reportDate
            GenerateDataSources()
            Return
        End If
        CtlCommReportMonthView1_PostActiveDay(Me, _reportDate)
        If optReportSingleDay.Checked Then
            PopulateFlowTotalDataGridNoThreadSafe()
        End If
        ' A range in the Chart view shows its chart in place of the grid, as GenerateDataSources
        ' lays them out.
        ultraChartFlowTotals.Visible = optReportRange.Checked AndAlso _reportView = GenericCommManager.mdlDeclarations.ACCReportViewType.Chart
        gridACCFlowTotals.Visible = Not ultraChartFlowTotals.Visible
        ultraChartDetailFlow.Visible = False
        UpdatePrintButtonStatus()
    End Sub

    Private Sub RefreshReport()
        RefreshSummaryGrid()
    End Sub

    Private Sub GenerateButtonClick()
        RefreshSummaryGrid()
    End Sub

    Private Sub RefreshGrid()
        If Me.InvokeRequired Then
            Me.Invoke(New RefreshGridCallback(AddressOf RefreshGrid))
            Return
        End If
        RefreshSummaryGrid()
    End Sub

    ''' <summary>Fills the grid for one day and notes whether there was data.</summary>
    Private Sub GenerateGridDataSource(ByVal reportDate As Date)
        _reportDate = reportDate
        CtlCommReportMonthView1_PostActiveDay(Me, reportDate)
        PopulateFlowTotalDataGridNoThreadSafe()
        _matchingDataExists = gridACCFlowTotals.DataSource IsNot Nothing
    End Sub

    ''' <summary>Adds up the marked controllers' totals and shows them in the summary grid.</summary>
    Private Sub PopulateFlowTotalDataGridNoThreadSafe()
        LoadTotals()
        DownloadComplete()
    End Sub

    ''' <summary>Shows the flow of the date range (read into _rangeGridTable) in the grid.</summary>
    Private Sub SetupForACCFlowSummary(ByVal flowFactor As Double, ByVal startDate As Date, ByVal endDate As Date, ByVal singleDay As Boolean)
        gridACCFlowTotals.DataSource = _rangeGridTable
        _matchingDataExists = _rangeGridTable IsNot Nothing AndAlso _rangeGridTable.Rows.Count > 0
        If _matchingDataExists Then HideNoDataToDisplay() Else ShowNoDataToDisplay()
        UpdatePrintButtonStatus()
    End Sub

    ''' <summary>Shows the detail flow of the chart's data in the grid as well.</summary>
    Private Sub FormatACGFlowDetailGrid(ByVal flowFactor As Single, ByVal startDate As Date, ByVal endDate As Date, ByVal singleDay As Boolean)
        gridACCFlowTotals.DataSource = _dtACCFlowDetail
        UpdatePrintButtonStatus()
    End Sub

    ''' <summary>Marks on the month view the days that hold flow data for the marked controllers.</summary>
    Private Sub MarkMonthViewForDataExists()
        HideNoDataToDisplay()
        Dim ids As New List(Of Integer)
        Dim marked As List(Of ControllerBase) = GetMarkedController()
        If marked IsNot Nothing Then
            For Each c As ControllerBase In marked
                ids.Add(c.ControllerID)
            Next
        End If
        If optReportSingleDay.Checked Then
            CtlCommReportMonthView1.Initialize(_reportDate, "ACCFlowDetailPoints", "ReportDate", ids.ToArray())
        Else
            CtlCommReportMonthView1.Initialize(_reportDate, "ACCFlowTotals", "CommDate", ids.ToArray())
        End If
        CtlCommReportMonthView1.Refresh()
    End Sub

    ''' <summary>Shows the "no report data" line.</summary>
    Private Sub MarkMonthViewForNoData()
        ShowNoDataToDisplay()
    End Sub

    Private Sub FormatGrid()
        FormatTotalsGridColumns()
    End Sub

    ''' <summary>Shows every row in one band, the way the summary grid is laid out.</summary>
    Private Sub ConfigureGridLayout()
        gridACCFlowTotals.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
    End Sub

    Private Sub CreateCardTemplate()
        SetupCardView()
    End Sub

    Private Sub ConfigureGridAsCardViewStyle()
        SetupCardView()
    End Sub

    ''' <summary>
    ''' The totals are shown for the fixed periods of the grid's own columns, so there is no date
    ''' range list to build.
    ''' </summary>
    Private Sub createFlowTotalDateRangeCombo()
    End Sub

    Private Sub RefreshControllerTreeview()
        ChangeSystem()
    End Sub

    Private Sub AddSiteToTree(ByVal site As SiteBase, ByVal systemNode As CommanderTreenode)
        GetTreeStructure(site, systemNode)
    End Sub

    Private Sub SelectTreeNodeByObject(ByVal item As Object)
        SelectNodeBasedOnObject(item)
    End Sub

    Private Function GetSelectedACCControllers() As List(Of ControllerEmulation.IController)
        Return GetSelectedControllers()
    End Function

End Class
