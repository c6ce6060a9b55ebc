' Lets a user choose an evaluation type (flow totals, water costs or time estimates), a site or
' controller, a date range of at most 31 days, and cost or time units. Each choice is pushed into
' an AnalysisManager and into the system's saved analysis parameters, and the control then runs
' the analysis and shows the result in a chart and a grid that can be exported as a report.
' Setting SystemObject is the entry point: it creates the manager and fills the lists, and the
' date and evaluation-type handlers skip their work until a manager exists. Every input handler
' sets RunAnalysis to True, the run button clears it, and report creation reruns the analysis
' first while it is still set. BuildAnalysis passes its results to the grid through m_AnlLabels
' and m_AnlDataSource, which the grid layout handler and GridToReport then read.
Option Compare Text
Option Explicit On

Imports System.Math
Imports System.Globalization
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Documents.Report

Public Class ctlAnalysis
    '----------------------------CLASS MEMBERS-------------------------------------
    Private WithEvents _systemObject As IMSCore.CoreFramework.IMMSSystem
    ''' <summary>
    ''' InitializeSystemObject replaces this manager each time a non-null system is set, so earlier
    ''' selections are dropped. It holds the current type, dates, site and controller options, cost,
    ''' cost factor, time unit and the InludedControllers list that BuildAnalysis inspects.
    ''' </summary>
    Private m_AnalysisMGR As IMSCore.AnalysisManager
    ''' <summary>
    ''' BuildAnalysis resets this to False on every build and sets it to True only when the analysis
    ''' covered exactly one controller and that controller is an ACCController.
    ''' </summary>
    Private okExportActuals As Boolean

    '------------------------------------------------------------------------------
    Public Event PostAnalysis(ByVal sender As Object, ByVal aData As Object)
    ''' <summary>
    ''' True means some input changed since the last run. Every change handler sets it, and
    ''' btnRunAnalysis_Click clears it in a Finally block, so it is cleared even when the run fails.
    ''' btnCreateReport_Click reads it to decide whether to rerun before exporting.
    ''' </summary>
    Dim RunAnalysis As Boolean = True  'Doesn't want to reset everytime user changes a date range
    ''' <summary>
    ''' Every Catch block in this class passes its exception to this handler with the second
    ''' argument True.
    ''' </summary>
    Private Handler As New L337Toolkit.UnexpectedExceptionHandler("ctlAnalysis")

    'evaluation type items that get localized text
    Private FlowTotalsItem As New Infragistics.Win.ValueListItem
    Private WaterCostsItem As New Infragistics.Win.ValueListItem
    Private TimeEstimatesItem As New Infragistics.Win.ValueListItem

    'analysis results bound to the report grid
    Private m_AnlLabels As DataTable
    ''' <summary>
    ''' Unit text from CreateDataSet. It fills the format placeholder in the TotalFlow and TotalTime
    ''' column captions.
    ''' </summary>
    Private m_AnlDataSource As String

    'report generation
    Private rep As Report
    ''' <summary>
    ''' Writes the contents of UltraGrid1 into a report section that GridToReport has already
    ''' started.
    ''' </summary>
    Private WithEvents _docExp As New Infragistics.Win.UltraWinGrid.DocumentExport.UltraGridDocumentExporter

#Region "Consructors"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' lblReportType is later handed to CreateDataSet in BuildAnalysis along with the
            ' chart.
            Me.lblReportType.Text = "Analysis Not Run"
        Catch ex As Exception
            Handler.HandleException(ex, True)
        End Try

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The setter stores the reference first, because both InitializeSystemObject and
    ''' LocalizeControls read it back through this property. Assigning Nothing only clears the
    ''' reference and leaves the old manager and lists in place. LocalizeControls runs second, so
    ''' its time-unit list and flow-unit label replace those that InitializeSystemObject wrote.
    ''' </summary>
    Public Property SystemObject() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return _systemObject
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.IMMSSystem)
            _systemObject = Value
            If Value Is Nothing Then Return
            InitializeSystemObject(Value)
            LocalizeControls()
        End Set
    End Property

    ''' <summary>
    ''' Reapplies every localized caption. Clearing and refilling cboTimeUnit drops any current
    ''' selection. The flow-unit label is first set to gallons, and the Select below then replaces
    ''' it with the system's own unit.
    ''' </summary>
    Private Sub LocalizeControls()
        Try
            Me.lblHeader.Text = GenericCommManager.I18n.GetString("CTLA_ALLSITE_1241")
            Me.btnCreateReport.Text = GenericCommManager.I18n.GetString("CTLA_EXPORTR_1242")
            Me.ToolTip1.SetToolTip(Me.btnCreateReport, GenericCommManager.I18n.GetString("CTLA_EXPORTP_1243"))
            Me.btnRunAnalysis.Text = GenericCommManager.I18n.GetString("CTLA_UPDATEG_1244")
            Me.ToolTip1.SetToolTip(Me.btnRunAnalysis, GenericCommManager.I18n.GetString("CTLA_UPDATEG_1244"))
            Me.lblController.Text = GenericCommManager.I18n.GetString("CTLL_CONTROL_272")
            Me.lblSite.Text = GenericCommManager.I18n.GetString("CTLL_SITE_271")
            Me.lblEndDate.Text = GenericCommManager.I18n.GetString("CTLA_ENDDATE_1245")
            Me.lblStartDate.Text = GenericCommManager.I18n.GetString("CTLA_STARTDA_1246")
            Me.FlowTotalsItem.DisplayText = GenericCommManager.I18n.GetString("FRMD_FLOW_332")
            Me.WaterCostsItem.DisplayText = GenericCommManager.I18n.GetString("CTLA_WATERCO_1247")
            Me.TimeEstimatesItem.DisplayText = GenericCommManager.I18n.GetString("CTLL_TIME_262")
            Me.lblEvalType.Text = GenericCommManager.I18n.GetString("CTLA_EVALUTA_1248")
            Me.UnitsLabel.Text = GenericCommManager.I18n.GetString("CTLA_UNITS_1249")
            Me.LblWaterCostFlowUnit.Text = GenericCommManager.I18n.GetString("EMUD_GALLONS_140")
            Me.lblPer.Text = GenericCommManager.I18n.GetString("CTLA_FOREACH_1250")
            Me.cboTimeUnit.Items.Clear()
            Me.cboTimeUnit.Items.AddRange(New Object() {GenericCommManager.I18n.GetString("CTLA_HOURS_1251"), GenericCommManager.I18n.GetString("CTLA_MINUTES_1252")})
            Me.lblUnitsAndCosts.Text = GenericCommManager.I18n.GetString("CTLA_COSTSAN_1253")
            Me.UltraGrid1.Text = GenericCommManager.I18n.GetString("CTLA_ANALYSI_1254")
            Me.UltraChart1.EmptyChartText = GenericCommManager.I18n.GetString("CTLA_ANALYSI_1255")
            Me.UltraChart1.TitleBottom.Text = GenericCommManager.I18n.GetString("CTLA_TOTALFL_1256")

            ' When there is no system, or the unit matches none of the three cases, the gallons
            ' text set above stays.
            If Not SystemObject Is Nothing Then
                Select Case SystemObject.WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.Gallons
                        Me.LblWaterCostFlowUnit.Text = Trim(GenericCommManager.I18n.GetString("EMUD_GALLONS_140"))
                    Case ControllerEmulation.FlowUnit_e.Liters
                        Me.LblWaterCostFlowUnit.Text = Trim(GenericCommManager.I18n.GetString("EMUD_LITERS_141"))
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        Me.LblWaterCostFlowUnit.Text = Trim(GenericCommManager.I18n.GetString("EMUD_CUMETER_142"))
                End Select
            End If
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SetHeaderText(ByVal headerText As String)
        Try
            lblHeader.Text = headerText
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Refills the lists and dates and loads cost values into a new manager. Setting the dates, the
    ''' evaluation type and the lists here also raises their change handlers, which write back into
    ''' the manager and into AnalysisParameters. The order of the steps therefore matters, as the
    ''' comments below note.
    ''' </summary>
    Private Sub InitializeSystemObject(ByVal sysObject As IMSCore.CoreFramework.IMMSSystem)
        Try
            _systemObject = sysObject
            Me.m_AnalysisMGR = New IMSCore.AnalysisManager(sysObject, Nothing)
            Me.CtlProgressBar1.Percentage = 0 'reset progress bar
            If SystemObject Is Nothing Then Return

            Me.cboSites.Items.Clear()
            Me.cboControllers.Items.Clear()

            ''========================================
            ''Load eval type
            Me.optEvalType.Items.Clear()
            ' The enum value is stored as the item's DataValue, which optEvalType_ValueChanged
            ' reads back. The add order fixes the indexes at 0 for flow totals, 1 for water costs
            ' and 2 for time estimates, and the CheckedIndex mapping below depends on that order.
            Me.optEvalType.Items.Add(IMSCore.IMMSEnums.AnalysisType_e.FLOW_TOTALS, GenericCommManager.I18n.GetString("FRMD_FLOW_332"))
            Me.optEvalType.Items.Add(IMSCore.IMMSEnums.AnalysisType_e.WATER_COSTS, GenericCommManager.I18n.GetString("CTLA_WATERCO_1247"))
            Me.optEvalType.Items.Add(IMSCore.IMMSEnums.AnalysisType_e.TIME_ESTIMATES, GenericCommManager.I18n.GetString("CTLL_TIME_262"))

            'Load time units
            Me.cboTimeUnit.Items.Clear()
            Me.cboTimeUnit.Items.Add(GenericCommManager.I18n.GetString("CTLA_HOURS_1251"))
            Me.cboTimeUnit.Items.Add(GenericCommManager.I18n.GetString("CTLA_MINUTES_1252"))

            '=====================================
            'Load site list
            Dim tempSite As IMSCore.CoreFramework.SiteBase
            ' The first site entry is a plain localized string, not a SiteBase.
            ' cboSites_SelectedIndexChanged uses TypeOf to tell this all-sites entry apart from a
            ' real site.
            Me.cboSites.Items.Add(GenericCommManager.I18n.GetString("CTLA_ALLSITE_1257"))

            For Each tempSite In SystemObject.SystemSites
                Me.cboSites.Items.Add(tempSite)
            Next

            ' Site and controller objects show their FullName property, while the string entries
            ' for all sites and all controllers show as themselves.
            Me.cboSites.DisplayMember = "FullName"
            Me.cboSites.ValueMember = "Name"
            Me.cboControllers.DisplayMember = "FullName"
            Me.cboControllers.ValueMember = "Name"

            Me.cboControllers.Items.Add(GenericCommManager.I18n.GetString("CTLA_ALLCONT_1258"))

            'Default start and end dates to the saved analysis parameters
            Me.dteStartDate.Value = DateValue(SystemObject.AnalysisParameters.StartDate)
            Me.dteEndDate.Value = DateValue(SystemObject.AnalysisParameters.EndDate)

            Me.cboControllers.Text = GenericCommManager.I18n.GetString("CTLA_ALLCONT_1258")
            Me.cboSites.Text = GenericCommManager.I18n.GetString("CTLA_ALLSITE_1257")

            'Populate water cost and units
            Dim fUnit As New FlowUnitWrapper(SystemObject.WaterFlowUnit)

            Dim waterFlowUnit As String

            If fUnit.ToString = "Gallons" Then
                waterFlowUnit = GenericCommManager.I18n.GetString("EMUD_GALLONS_140")
            ElseIf fUnit.ToString = "Liters" Then
                waterFlowUnit = GenericCommManager.I18n.GetString("EMUD_LITERS_141")
            ElseIf fUnit.ToString = "CubicMeters" Then
                waterFlowUnit = GenericCommManager.I18n.GetString("EMUD_CUMETER_142")
            End If

            Me.LblWaterCostFlowUnit.Text = waterFlowUnit

            '------------------Load Run Analysis Type params-------------------------------
            Select Case SystemObject.AnalysisParameters.EvalType
                Case IMSCore.IMMSEnums.AnalysisType_e.FLOW_TOTALS
                    Me.optEvalType.CheckedIndex = 0
                Case IMSCore.IMMSEnums.AnalysisType_e.TIME_ESTIMATES
                    Me.optEvalType.CheckedIndex = 2
                Case IMSCore.IMMSEnums.AnalysisType_e.WATER_COSTS
                    Me.optEvalType.CheckedIndex = 1
            End Select
            '------------------------------------------------------------------------------

            Me.txtWaterFlowCost.Text = CStr(sysObject.WaterCost)
            Me.m_AnalysisMGR.Cost = sysObject.WaterCost
            Me.txtWaterCostFactor.Text = CStr(sysObject.WaterCostUnitSize)
            Me.m_AnalysisMGR.CostFactor = CType(sysObject.WaterCostUnitSize, Single)
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

#Region "Run If Changes Alert"
    Private Sub optEvalType_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optEvalType.ValueChanged
        Try
            If m_AnalysisMGR Is Nothing Then Return
            If Me.optEvalType.CheckedItem Is Nothing Then Return

            ' DataValue holds the enum value stored when the item was added. It is converted
            ' through Integer back to AnalysisType_e.
            Dim evalType As IMSCore.IMMSEnums.AnalysisType_e = CType(Me.optEvalType.CheckedItem.DataValue, Integer)
            'Assignments
            Me.m_AnalysisMGR.AnalysisType = evalType

            'Toggle flow unit, water unit, and time unit input text boxes
            ToggleInputComponentVisibility()

            If evalType = IMSCore.IMMSEnums.AnalysisType_e.TIME_ESTIMATES Then
                Me.cboTimeUnit.SelectedItem = AnalysisMGR.TimeUnit
            End If

            ' Saving the type lets the next InitializeSystemObject restore this choice.
            ' SystemObject is always set whenever a manager exists, because only
            ' InitializeSystemObject creates one.
            SystemObject.AnalysisParameters.EvalType = evalType
            ' For water costs, the text boxes are refreshed from the manager so that they show the
            ' values the analysis will use.
            If evalType = IMSCore.IMMSEnums.AnalysisType_e.WATER_COSTS Then
                Me.txtWaterFlowCost.Text = CType(Me.m_AnalysisMGR.Cost, String)
                Me.txtWaterCostFactor.Text = CType(Me.m_AnalysisMGR.CostFactor, String)
            End If

            RunAnalysis = True
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Shows exactly one of the three input panels for each known type. Any other type leaves the
    ''' visibility as it was.
    ''' </summary>
    Private Sub ToggleInputComponentVisibility()
        Try
            Select Case AnalysisMGR.AnalysisType
                Case IMSCore.IMMSEnums.AnalysisType_e.FLOW_TOTALS
                    Me.panWaterCosts.Visible = False
                    Me.panFlowUnit.Visible = True
                    Me.panTimeUnit.Visible = False
                Case IMSCore.IMMSEnums.AnalysisType_e.TIME_ESTIMATES
                    Me.panWaterCosts.Visible = False
                    Me.panFlowUnit.Visible = False
                    Me.panTimeUnit.Visible = True
                Case IMSCore.IMMSEnums.AnalysisType_e.WATER_COSTS
                    Me.panWaterCosts.Visible = True
                    Me.panFlowUnit.Visible = False
                    Me.panTimeUnit.Visible = False
            End Select
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the range ordered and no longer than 31 days by moving the end date. For example, a
    ''' start of Mar 1 with an end of Apr 15 moves the end to Apr 1. Changing dteEndDate here raises
    ''' dteEndDate_ValueChanged, which saves the new end date into the manager and
    ''' AnalysisParameters. That handler then finds the range valid and stops, so the two handlers
    ''' do not loop. Without a manager, GoTo Done skips straight to flagging a rerun.
    ''' </summary>
    Private Sub dteStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dteStartDate.ValueChanged
        Try
            If Me.m_AnalysisMGR Is Nothing Then GoTo Done
            Me.m_AnalysisMGR.StartDate = CDate(Me.dteStartDate.Value)

            ' A start date later than the end date pulls the end date up to it, which gives a
            ' range of zero days.
            If Me.dteStartDate.Value > Me.dteEndDate.Value Then
                Me.dteEndDate.Value = Me.dteStartDate.Value
            ElseIf Me.dteStartDate.Value < Me.dteEndDate.Value Then
                'don't change anything
            End If

            Dim tempDate As Date
            tempDate = CDate(Me.dteStartDate.Value)
            ' Saved as a culture-formatted short date, which DateValue in InitializeSystemObject
            ' parses back.
            SystemObject.AnalysisParameters.StartDate = tempDate.ToShortDateString
            'keep the range at most 31 days
            tempDate = tempDate.AddDays(31)
            If Me.dteEndDate.Value > tempDate Then Me.dteEndDate.Value = tempDate

Done:
            RunAnalysis = True
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the start handler, but moves the start date instead. For example, an end of Apr 15
    ''' with a start of Mar 1 is 45 days apart, more than 31, so the start becomes Mar 15. The start
    ''' handler that this raises checks Mar 15 plus 31 days, which is Apr 15. That is not after the
    ''' end date, so nothing changes further. Without a manager, only the rerun flag is set.
    ''' </summary>
    Private Sub dteEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dteEndDate.ValueChanged
        Try
            If Not Me.m_AnalysisMGR Is Nothing Then
                Me.m_AnalysisMGR.EndDate = CType(Me.dteEndDate.Value, DateTime)
                SystemObject.AnalysisParameters.EndDate = Me.m_AnalysisMGR.EndDate.ToShortDateString()

                If Me.dteStartDate.Value > Me.dteEndDate.Value Then
                    Me.dteStartDate.Value = Me.dteEndDate.Value
                ElseIf Me.dteStartDate.Value < Me.dteEndDate.Value Then

                    ' DateDiff with DateInterval.Day counts whole day boundaries between the two
                    ' dates, so exactly 31 days is still allowed.
                    If DateDiff(DateInterval.Day, CDate(Me.dteStartDate.Value), CDate(Me.dteEndDate.Value)) > 31 Then
                        Me.dteStartDate.Value = CDate(Me.dteEndDate.Value).AddDays(-31)
                    End If
                End If
            End If

            RunAnalysis = True
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds InludedControllers from scratch for each selection. A real site lists its own
    ''' controllers and includes only those. The all-sites string resets the controller list to its
    ''' all-controllers entry and includes every controller of every site. When nothing is selected,
    ''' the list stays empty and the header shows the localized nothing text. SiteOption receives
    ''' the raw item, which is either a SiteBase or that string.
    ''' </summary>
    Private Sub cboSites_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSites.SelectedIndexChanged
        Try
            AnalysisMGR.InludedControllers.Clear()

            If Not Me.cboSites.SelectedItem Is Nothing Then
                Me.m_AnalysisMGR.SiteOption = Me.cboSites.SelectedItem
                If TypeOf cboSites.SelectedItem Is IMSCore.CoreFramework.SiteBase Then
                    ' The controller list is cleared before the loop refills InludedControllers. A
                    ' controller handler raised by this change clears InludedControllers, and that
                    ' must happen before the new entries are added, not after.
                    Me.cboControllers.Items.Clear() 'first clear all items from list

                    Dim controller As IMSCore.CoreFramework.ControllerBase
                    For Each controller In CType(Me.cboSites.SelectedItem, IMSCore.CoreFramework.SiteBase).SiteControllers
                        Me.cboControllers.Items.Add(controller)
                        Me.AnalysisMGR.InludedControllers.Add(controller)
                    Next

                    Me.cboControllers.Text = ""
                Else
                    Me.cboControllers.Items.Clear()
                    Me.cboControllers.Items.Add(GenericCommManager.I18n.GetString("CTLA_ALLCONT_1258"))
                    Me.cboControllers.Text = ""
                    Dim site As IMSCore.CoreFramework.SiteBase
                    Dim c As IMSCore.CoreFramework.ControllerBase
                    ' Walks the manager's own SystemObject rather than this control's property.
                    For Each site In AnalysisMGR.SystemObject.SystemSites
                        For Each c In site.SiteControllers
                            Me.AnalysisMGR.InludedControllers.Add(c)
                        Next
                    Next
                End If

                'do assignments
                Dim headerText As String
                ' The header becomes "site\controller" when a controller is still selected, and
                ' just the site otherwise.
                If Not Me.cboControllers.SelectedItem Is Nothing Then
                    headerText = cboSites.SelectedItem.ToString() & "\" & cboControllers.SelectedItem.ToString
                Else
                    headerText = Me.cboSites.SelectedItem.ToString
                End If
                SetHeaderText(headerText)
            Else

                Dim nothingPleaseLocalized As String
                nothingPleaseLocalized = GenericCommManager.I18n.GetString("CTLA_NOTHING_1259")
                SetHeaderText(nothingPleaseLocalized)
            End If
            RunAnalysis = True
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns fixed English titles that are not localized, one for each known analysis type.
    ''' </summary>
    Private Function GetReportType() As String
        Try
            Select Case m_AnalysisMGR.AnalysisType
                Case IMSCore.IMMSEnums.AnalysisType_e.FLOW_TOTALS
                    Return "Estimated Flow Totals"
                Case IMSCore.IMMSEnums.AnalysisType_e.TIME_ESTIMATES
                    Return "Estimated Time"
                Case IMSCore.IMMSEnums.AnalysisType_e.WATER_COSTS
                    Return "Estimated Water Costs"
            End Select
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Narrows InludedControllers to the single selected entry, which may be the all-controllers
    ''' string rather than a ControllerBase. For that reason BuildAnalysis checks the type before it
    ''' enables okExportActuals. The header is written directly here, not through SetHeaderText.
    ''' </summary>
    Private Sub cboControllers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboControllers.SelectedIndexChanged
        Try
            AnalysisMGR.InludedControllers.Clear()

            If Not Me.cboControllers.SelectedItem Is Nothing Then
                Me.m_AnalysisMGR.ControllerOption = Me.cboControllers.SelectedItem
                AnalysisMGR.InludedControllers.Add(cboControllers.SelectedItem)
                If Not cboSites.SelectedItem Is Nothing Then
                    lblHeader.Text = cboSites.SelectedItem.ToString() & "\" & cboControllers.SelectedItem.ToString
                Else
                    lblHeader.Text = cboControllers.SelectedItem.ToString
                End If

            Else

                If Not cboSites.SelectedItem Is Nothing Then
                    lblHeader.Text = cboSites.SelectedItem.ToString
                Else
                    lblHeader.Text = GenericCommManager.I18n.GetString("CTLA_NOTHING_1259")
                End If
            End If

            RunAnalysis = True
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Runs the analysis synchronously with the current dates and the raw combo items. Those items
    ''' can be SiteBase or ControllerBase objects, the all-sites or all-controllers strings, or
    ''' Nothing. Timer1 is started at 150 ms before the call and stopped after it, then the progress
    ''' bar is reset to zero.
    ''' </summary>
    Private Sub RunAnalysisAndDateChange()
        Try

            Dim tempEdate As Date
            Dim tempSDate As Date = CDate(Me.dteStartDate.Value)
            tempEdate = CDate(Me.dteEndDate.Value)
            Me.Cursor = Cursors.WaitCursor

            'Code to progress bar
            Me.Timer1.Interval = 150
            Me.Timer1.Enabled = True

            Me.m_AnalysisMGR.InitAndRun(Me.SystemObject, tempSDate, tempEdate, Me.cboSites.SelectedItem, Me.cboControllers.SelectedItem)

            Me.Timer1.Enabled = False
            Me.Cursor = Cursors.Default
            Me.CtlProgressBar1.Percentage = 0
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try

    End Sub

    '------------------MyAnalysisMgr-------
    'Provides public acess to object
    Public Property AnalysisMGR() As IMSCore.AnalysisManager
        Get
            Return m_AnalysisMGR
        End Get
        Set(ByVal Value As IMSCore.AnalysisManager)
            m_AnalysisMGR = Value
            Try
            Catch ex As Exception

            End Try
        End Set
    End Property

#End Region

    '===============================================================================================================
    '-------------------------------AnalysisGrid Report Code-------------------------------------------
    '===============================================================================================================
    'Builds and displays analysisReport for specific site and controller
    Private Sub BuildAnalysis()
        Dim success As Boolean
        Dim ChartDataSource As AnalysisChartDataSource
        Dim AnalysisGridData() As String
        Try
            ChartDataSource = New AnalysisChartDataSource
            ' Fills the chart and returns the grid table and the unit text through m_AnlLabels
            ' and m_AnlDataSource. The table is bound to the report grid; both are used later
            ' for the export and the column captions.
            success = ChartDataSource.CreateDataSet(Me.AnalysisMGR, Me.UltraChart1, AnalysisGridData, m_AnlLabels, m_AnlDataSource, lblReportType) 'data source independent
            ' Binding raises UltraGrid1_InitializeLayout. That handler builds its captions from
            ' m_AnlDataSource, which CreateDataSet has already filled on the line before.
            Me.UltraGrid1.DataSource = m_AnlLabels

            okExportActuals = False
            If Not AnalysisMGR Is Nothing Then

                ' For example, a site with two controllers gives a Count of 2 and leaves
                ' okExportActuals False. The all-controllers string fails the type test even
                ' though the count is 1.
                If AnalysisMGR.InludedControllers.Count = 1 Then
                    If TypeOf AnalysisMGR.InludedControllers(0) Is IMSCore.CoreFramework.ACCController Then
                        'Only enable export ACC to GPD interface
                        okExportActuals = True

                    End If
                End If
            End If
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RenderLabelData()
        Try
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Always runs the analysis before building from it. The Finally block clears the rerun flag
    ''' whatever the outcome.
    ''' </summary>
    Private Sub btnRunAnalysis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunAnalysis.Click
        Try
            RunAnalysisAndDateChange()
            BuildAnalysis()
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        Finally
            RunAnalysis = False
        End Try
    End Sub

    ''' <summary>
    ''' Other threads can call this method. When called off the UI thread, it calls itself again on
    ''' the UI thread through Invoke and returns. Unlike the button, it leaves RunAnalysis as it
    ''' was.
    ''' </summary>
    Public Sub RunAndDisplay()
        Try
            If Me.InvokeRequired Then
                Invoke(New DraraRen.GlobalUtility.ParameterlessDelegate(AddressOf RunAndDisplay))
                Exit Sub
            End If
            Me.RunAnalysisAndDateChange()
            Me.BuildAnalysis()
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    'Event Handler to control progress Bar
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try

            ' Each tick adds 0.05, so at the 150 ms interval 20 ticks, about three seconds, add 1.
            ' Refresh and DoEvents repaint the bar and process pending messages.
            Me.CtlProgressBar1.Percentage += 0.05
            Me.CtlProgressBar1.Refresh()
            Application.DoEvents()
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtWaterFlowCost_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaterFlowCost.Validated
        Try
            ' The text is read as a number in the current culture first. If that fails, Val
            ' reads only the leading number with '.' as the decimal point. For example, "1.5x"
            ' gives 1.5 and empty text gives 0.
            Dim cost As Single
            If Not Single.TryParse(Me.txtWaterFlowCost.Text, NumberStyles.Float, CultureInfo.CurrentCulture, cost) Then
                cost = CType(Val(Me.txtWaterFlowCost.Text), Single)
            End If
            ' The value is stored on the system first and then read back into the manager, so both
            ' hold the same cost.
            SystemObject.WaterCost = cost
            AnalysisMGR.Cost = SystemObject.WaterCost
            RunAnalysis = True
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtWaterCostFactor_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaterCostFactor.Validated
        Try
            ' Val gives 0 for empty or non-numeric text, so a blank unit size, or one that
            ' rounds to zero, falls back to 1.
            If CType(Val(Me.txtWaterCostFactor.Text), Int32) = 0 Then
                Me.txtWaterCostFactor.Text = CStr(1.0)
                Me.txtWaterCostFactor.ToString()
            End If

            ' Val reads the text as a Double, and CType rounds it to the nearest Int32, with ties
            ' going to the even number. For example, "2.6" is stored as 3, "2.5" as 2, and "0.4"
            ' rounds to 0, so the text is reset to "1" above and 1 is stored.
            SystemObject.WaterCostUnitSize = CType(Val(Me.txtWaterCostFactor.Text), Int32)
            AnalysisMGR.CostFactor = CType(SystemObject.WaterCostUnitSize, Single)
            RunAnalysis = True
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtWaterFlowCost_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWaterFlowCost.KeyPress
        ' Only digits, Backspace and '.' get through. A second '.' can still be typed, and Val
        ' then stops at it, so "1.2.3" reads as 1.2.
        If e.KeyChar = "." Then
            e.Handled = False
        ElseIf Not IsNumeric(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Uses the same key filter as txtWaterFlowCost_KeyPress, so a '.' can be typed here even
    ''' though validation rounds the value to a whole number.
    ''' </summary>
    Private Sub txtWaterCostFactor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWaterCostFactor.KeyPress
        If e.KeyChar = "." Then
            e.Handled = False
        ElseIf Not IsNumeric(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub cboTimeUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTimeUnit.SelectedIndexChanged
        Try
            If Not Me.cboTimeUnit.SelectedItem Is Nothing Then
                ' Under Option Compare Text the comparison ignores case. Any item other than the
                ' hours string, which means the minutes entry, selects Minutes.
                If GenericCommManager.I18n.GetString("CTLA_HOURS_1251") = Me.cboTimeUnit.SelectedItem Then
                    Me.AnalysisMGR.TimeUnit = ControllerEmulation.TimeUnit_e.Hours
                Else
                    Me.AnalysisMGR.TimeUnit = ControllerEmulation.TimeUnit_e.Minutes

                End If
            End If
            RunAnalysis = True
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

#Region "Resize Controls"
    Private Sub UltraChart1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles UltraChart1.Paint
        Try
            Me.RenderLabelData()
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ResizeChart()
        Try

        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Report Generation"

    'Creates the report from the grid and publishes it in the chosen format
    Private Function GridToReport(ByVal ctlReportObj As IMMSControlsSupport.ControllerReportObject)
        Try

            rep = New Report()
            rep.Preferences.Printing.PaperSize = Infragistics.Documents.Report.Preferences.Printing.PaperSize.Letter
            rep.Preferences.Printing.PaperOrientation = Infragistics.Documents.Report.Preferences.Printing.PaperOrientation.Landscape
            rep.Preferences.Printing.FitToMargins = True

            ' Define a style to apply to the Text object below
            Dim labelStyle As New Infragistics.Documents.Report.Text.Style( _
                New Infragistics.Documents.Graphics.Font("Arial Unicode MS", 12), _
                Infragistics.Documents.Graphics.Brushes.Black)

            '  Add a section
            Dim section As Infragistics.Documents.Report.Section.ISection = rep.AddSection()
            section.PagePaddings.Left = 25
            section.PagePaddings.Right = 25
            ' Add a header of the section
            Dim header As Infragistics.Documents.Report.Section.ISectionHeader = section.AddHeader()

            header.Repeat = False
            header.Height = 150

            ' Add the text object to the header and set its style
            Dim txt As Infragistics.Documents.Report.Text.IText = header.AddText(0, 0)
            txt.Style = labelStyle
            txt.Paddings.All = 5

            txt.Alignment = New Infragistics.Documents.Report.TextAlignment( _
                Infragistics.Documents.Report.Alignment.Left, _
                Infragistics.Documents.Report.Alignment.Middle)


            txt.Height = New Infragistics.Documents.Report.RelativeHeight(75)

            ' Report header text: analysis settings
            txt.AddContent(GenericCommManager.I18n.GetString("CTLA_REPORTO_1260"))
            txt.AddLineBreak()
            txt.AddContent(String.Format(GenericCommManager.I18n.GetString("CTLA_EVALUAT_1261"), m_AnalysisMGR.AnalysisType.ToString))
            txt.AddLineBreak()
            txt.AddContent(String.Format(GenericCommManager.I18n.GetString("CTLA_DATERAN_1262"), m_AnalysisMGR.StartDate, m_AnalysisMGR.EndDate))
            txt.AddLineBreak()

            txt.AddContent(String.Format(GenericCommManager.I18n.GetString("CTLA_SITES0_1263"), Me.cboSites.Text))
            txt.AddLineBreak()
            txt.AddContent(String.Format(GenericCommManager.I18n.GetString("CTLA_CONTROL_1264"), Me.cboControllers.Text))
            txt.AddLineBreak()
            txt.Style.Font.Size = 11

            'Export model
            _docExp.Export(Me.UltraGrid1, section)

            '  Publish the report
            If ctlReportObj.ReportType = IMMSControlsSupport.ControllerReportType.PDFReport Then
                rep.Publish(ctlReportObj.ReportPath, Infragistics.Documents.Report.FileFormat.PDF)
            ElseIf ctlReportObj.ReportType = IMMSControlsSupport.ControllerReportType.PlainText Then
                rep.Publish(ctlReportObj.ReportPath, Infragistics.Documents.Report.FileFormat.Text)
            ElseIf ctlReportObj.ReportType = IMMSControlsSupport.ControllerReportType.XPSReport Then
                rep.Publish(ctlReportObj.ReportPath, Infragistics.Documents.Report.FileFormat.XPS)
            End If

        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Reruns the analysis through the button when any input changed since the last run, which
    ''' rebinds m_AnlLabels. With no results at all, it exits before showing the dialog.
    ''' </summary>
    Private Sub btnCreateReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateReport.Click
        Try


            If RunAnalysis = True Then
                Me.btnRunAnalysis.PerformClick() 'call runanalysis if user changed data. this will rebind report datasource
            End If
            If m_AnlLabels Is Nothing = False Then
                Me.UltraGrid1.DataSource = m_AnlLabels 'rebind data source just in case it has changed
            Else
                Exit Sub
            End If

            Dim frmAnalysisReport As New frmControllerReport()
            frmAnalysisReport.Text = GenericCommManager.I18n.GetString("CTLA_ANALSYS_1265")

            frmAnalysisReport.ShowDialog(GenericCommManager.mdlDeclarations.DocumentReportExportType.InfragisticsExcelExport)

            ' A Nothing ControllerReport means the dialog produced no target, so nothing is
            ' written. After publishing, the file is opened by its path, and a failure to open it
            ' is ignored, leaving the written file in place.
            If Not frmAnalysisReport.ControllerReport Is Nothing Then
                Me.GridToReport(frmAnalysisReport.ControllerReport)
                Try
                    System.Diagnostics.Process.Start(frmAnalysisReport.ControllerReport.ReportPath)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Runs when the grid's data source is bound. It styles only the columns that exist, so one
    ''' handler serves all three analysis types. N1 shows one decimal place, for example 1234.56
    ''' becomes "1,234.6" in an English culture.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        Try
            'Column display order and captions
            If Not UltraGrid1.DataSource Is Nothing Then
                If UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("DateValue") = True Then
                    UltraGrid1.DisplayLayout.Bands(0).Columns("DateValue").Header.VisiblePosition = 1
                    UltraGrid1.DisplayLayout.Bands(0).Columns("DateValue").Header.Caption = GenericCommManager.I18n.GetString("CTLA_DATE_1266")
                    UltraGrid1.DisplayLayout.Bands(0).Columns("DateValue").Width = 250
                    UltraGrid1.DisplayLayout.Bands(0).Columns("DateValue").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                End If

                If UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("TotalFlow") Then
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalFlow").Header.VisiblePosition = 2
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalFlow").Header.Caption = String.Format(GenericCommManager.I18n.GetString("CTLA_TOTALFL_1267"), m_AnlDataSource)
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalFlow").Width = 100
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalFlow").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalFlow").Format = "N1"
                End If


                If UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("TotalCost") Then
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalCost").Header.VisiblePosition = 2
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalCost").Header.Caption = GenericCommManager.I18n.GetString("CTLA_TOTALCO_1268")
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalCost").Width = 100
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalCost").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

                End If

                If UltraGrid1.DisplayLayout.Bands(0).Columns.Exists("TotalTime") Then
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalTime").Header.VisiblePosition = 2
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalTime").Header.Caption = String.Format(GenericCommManager.I18n.GetString("CTLA_TOTALTI_1269"), m_AnlDataSource)
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalTime").Width = 100
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalTime").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                    UltraGrid1.DisplayLayout.Bands(0).Columns("TotalTime").Format = "N1"
                End If
            End If

        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub btnActuals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActuals.Click
        Try
            ' The host control handles this event and performs the actual screen switch.
            RaiseEvent SwitchToFlowReportingScreen(Me)
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub
    Public Event SwitchToFlowReportingScreen(ByVal sender As Object)

    ''' <summary>
    ''' Copies the system's new flow unit into the manager and reruns at once, instead of only
    ''' setting the RunAnalysis flag. RunAnalysis is left unchanged, and the flow-unit label is not
    ''' refreshed here.
    ''' </summary>
    Private Sub SystemObject_UnitsChanged(ByVal sender As Object) Handles _systemObject.UnitsChanged
        Try
            If m_AnalysisMGR Is Nothing Then Return

            'Update Flow Units and Run
            m_AnalysisMGR.FlowUnit = _systemObject.WaterFlowUnit
            RunAnalysisAndDateChange()
            BuildAnalysis()
        Catch ex As Exception
            Me.Handler.HandleException(ex, True)
        End Try
    End Sub
End Class
