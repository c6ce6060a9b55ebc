Partial Class ctlAnalysis
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    '------------------------Component objects---------------------------
    Friend WithEvents LblWaterCostFlowUnit As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCreateReport As System.Windows.Forms.Button
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents panHeader As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblReportType As System.Windows.Forms.Label
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents btnActuals As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents panHeaderMain As System.Windows.Forms.Panel
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents panMiddle As System.Windows.Forms.Panel
    Friend WithEvents UltraChart1 As Infragistics.Win.UltraWinChart.UltraChart
    Friend WithEvents panAnalysisType As System.Windows.Forms.Panel
    Friend WithEvents panDateRange As System.Windows.Forms.Panel
    Friend WithEvents panSiteController As System.Windows.Forms.Panel
    Friend WithEvents lblEvalType As System.Windows.Forms.Label
    Friend WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents lblEndDate As System.Windows.Forms.Label
    Friend WithEvents panSiteFilter As System.Windows.Forms.Panel
    Friend WithEvents lblSite As System.Windows.Forms.Label
    Friend WithEvents panControllerFilter As System.Windows.Forms.Panel
    Friend WithEvents lblController As System.Windows.Forms.Label
    Friend WithEvents panStartDate As System.Windows.Forms.Panel
    Friend WithEvents panEndDate As System.Windows.Forms.Panel
    Friend WithEvents optEvalType As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents dteStartDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents dteEndDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents btnRunAnalysis As System.Windows.Forms.Button
    Friend WithEvents cboSites As System.Windows.Forms.ComboBox
    Friend WithEvents cboControllers As System.Windows.Forms.ComboBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents CtlProgressBar1 As BellaNia.ctlProgressBar
    Friend WithEvents panUnitsAndCosts As System.Windows.Forms.Panel
    Friend WithEvents lblUnitsAndCosts As System.Windows.Forms.Label
    Friend WithEvents panUCMIddle As System.Windows.Forms.Panel
    Friend WithEvents panTimeUnit As System.Windows.Forms.Panel
    Friend WithEvents panWaterCosts As System.Windows.Forms.Panel
    Friend WithEvents panFlowUnit As System.Windows.Forms.Panel
    Friend WithEvents cboTimeUnit As System.Windows.Forms.ComboBox
    Friend WithEvents txtWaterFlowCost As System.Windows.Forms.TextBox
    Friend WithEvents lblPer As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents txtWaterCostFactor As System.Windows.Forms.TextBox

#Region "Component Initialization Code"
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ValueListItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem9 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem10 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim PaintElement45 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim Appearance45 As Infragistics.UltraChart.Resources.Appearance.ColumnChartAppearance = New Infragistics.UltraChart.Resources.Appearance.ColumnChartAppearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlAnalysis))
        Me.panHeaderMain = New System.Windows.Forms.Panel
        Me.pnlOptions = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.btnCreateReport = New System.Windows.Forms.Button
        Me.btnRunAnalysis = New System.Windows.Forms.Button
        Me.panSiteController = New System.Windows.Forms.Panel
        Me.panControllerFilter = New System.Windows.Forms.Panel
        Me.cboControllers = New System.Windows.Forms.ComboBox
        Me.lblController = New System.Windows.Forms.Label
        Me.panSiteFilter = New System.Windows.Forms.Panel
        Me.cboSites = New System.Windows.Forms.ComboBox
        Me.lblSite = New System.Windows.Forms.Label
        Me.panDateRange = New System.Windows.Forms.Panel
        Me.panEndDate = New System.Windows.Forms.Panel
        Me.dteEndDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.panStartDate = New System.Windows.Forms.Panel
        Me.dteStartDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.lblStartDate = New System.Windows.Forms.Label
        Me.panAnalysisType = New System.Windows.Forms.Panel
        Me.optEvalType = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.lblEvalType = New System.Windows.Forms.Label
        Me.panUnitsAndCosts = New System.Windows.Forms.Panel
        Me.panUCMIddle = New System.Windows.Forms.Panel
        Me.panWaterCosts = New System.Windows.Forms.Panel
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.LblWaterCostFlowUnit = New System.Windows.Forms.Label
        Me.lblPer = New System.Windows.Forms.Label
        Me.txtWaterCostFactor = New System.Windows.Forms.TextBox
        Me.txtWaterFlowCost = New System.Windows.Forms.TextBox
        Me.panTimeUnit = New System.Windows.Forms.Panel
        Me.cboTimeUnit = New System.Windows.Forms.ComboBox
        Me.panFlowUnit = New System.Windows.Forms.Panel
        Me.CtlProgressBar1 = New BellaNia.ctlProgressBar
        Me.lblUnitsAndCosts = New System.Windows.Forms.Label
        Me.panMiddle = New System.Windows.Forms.Panel
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.UltraChart1 = New Infragistics.Win.UltraWinChart.UltraChart
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.panHeader = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblReportType = New System.Windows.Forms.Label
        Me.lblHeader = New System.Windows.Forms.Label
        Me.btnActuals = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.panHeaderMain.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.panSiteController.SuspendLayout()
        Me.panControllerFilter.SuspendLayout()
        Me.panSiteFilter.SuspendLayout()
        Me.panDateRange.SuspendLayout()
        Me.panEndDate.SuspendLayout()
        CType(Me.dteEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panStartDate.SuspendLayout()
        CType(Me.dteStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panAnalysisType.SuspendLayout()
        CType(Me.optEvalType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panUnitsAndCosts.SuspendLayout()
        Me.panUCMIddle.SuspendLayout()
        Me.panWaterCosts.SuspendLayout()
        Me.panTimeUnit.SuspendLayout()
        Me.panMiddle.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraChart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panHeader.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'panHeaderMain
        '
        Me.panHeaderMain.Controls.Add(Me.panHeader)
        Me.panHeaderMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.panHeaderMain.Location = New System.Drawing.Point(0, 0)
        Me.panHeaderMain.Name = "panHeaderMain"
        Me.panHeaderMain.Size = New System.Drawing.Size(633, 38)
        Me.panHeaderMain.TabIndex = 0
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.Splitter1)
        Me.pnlOptions.Controls.Add(Me.pnlBottom)
        Me.pnlOptions.Controls.Add(Me.panSiteController)
        Me.pnlOptions.Controls.Add(Me.panDateRange)
        Me.pnlOptions.Controls.Add(Me.panAnalysisType)
        Me.pnlOptions.Controls.Add(Me.panUnitsAndCosts)
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOptions.Location = New System.Drawing.Point(0, 383)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(633, 189)
        Me.pnlOptions.TabIndex = 2
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(633, 5)
        Me.Splitter1.TabIndex = 5
        Me.Splitter1.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnActuals)
        Me.pnlBottom.Controls.Add(Me.Splitter2)
        Me.pnlBottom.Controls.Add(Me.btnCreateReport)
        Me.pnlBottom.Controls.Add(Me.btnRunAnalysis)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 142)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(633, 47)
        Me.pnlBottom.TabIndex = 4
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(633, 5)
        Me.Splitter2.TabIndex = 6
        Me.Splitter2.TabStop = False
        '
        'btnCreateReport
        '
        Me.btnCreateReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreateReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateReport.Image = CType(resources.GetObject("btnCreateReport.Image"), System.Drawing.Image)
        Me.btnCreateReport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCreateReport.Location = New System.Drawing.Point(262, 9)
        Me.btnCreateReport.Name = "btnCreateReport"
        Me.btnCreateReport.Size = New System.Drawing.Size(181, 31)
        Me.btnCreateReport.TabIndex = 4
        Me.btnCreateReport.Text = "CTLA_EXPORTR_1242"
        Me.ToolTip1.SetToolTip(Me.btnCreateReport, "CTLA_EXPORTP_1243")
        '
        'btnRunAnalysis
        '
        Me.btnRunAnalysis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRunAnalysis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRunAnalysis.Image = CType(resources.GetObject("btnRunAnalysis.Image"), System.Drawing.Image)
        Me.btnRunAnalysis.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRunAnalysis.Location = New System.Drawing.Point(446, 9)
        Me.btnRunAnalysis.Name = "btnRunAnalysis"
        Me.btnRunAnalysis.Size = New System.Drawing.Size(182, 31)
        Me.btnRunAnalysis.TabIndex = 3
        Me.btnRunAnalysis.Text = "CTLA_UPDATEG_1244"
        Me.ToolTip1.SetToolTip(Me.btnRunAnalysis, "CTLA_UPDATEG_1244")
        '
        'panSiteController
        '
        Me.panSiteController.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panSiteController.Controls.Add(Me.panControllerFilter)
        Me.panSiteController.Controls.Add(Me.panSiteFilter)
        Me.panSiteController.Location = New System.Drawing.Point(296, 8)
        Me.panSiteController.Name = "panSiteController"
        Me.panSiteController.Size = New System.Drawing.Size(136, 128)
        Me.panSiteController.TabIndex = 2
        '
        'panControllerFilter
        '
        Me.panControllerFilter.Controls.Add(Me.cboControllers)
        Me.panControllerFilter.Controls.Add(Me.lblController)
        Me.panControllerFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panControllerFilter.Location = New System.Drawing.Point(0, 64)
        Me.panControllerFilter.Name = "panControllerFilter"
        Me.panControllerFilter.Size = New System.Drawing.Size(134, 62)
        Me.panControllerFilter.TabIndex = 2
        '
        'cboControllers
        '
        Me.cboControllers.Location = New System.Drawing.Point(8, 26)
        Me.cboControllers.Name = "cboControllers"
        Me.cboControllers.Size = New System.Drawing.Size(120, 21)
        Me.cboControllers.TabIndex = 5
        '
        'lblController
        '
        Me.lblController.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblController.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblController.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblController.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblController.Location = New System.Drawing.Point(0, 0)
        Me.lblController.Name = "lblController"
        Me.lblController.Size = New System.Drawing.Size(134, 19)
        Me.lblController.TabIndex = 3
        Me.lblController.Text = "CTLL_CONTROL_272"
        '
        'panSiteFilter
        '
        Me.panSiteFilter.Controls.Add(Me.cboSites)
        Me.panSiteFilter.Controls.Add(Me.lblSite)
        Me.panSiteFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.panSiteFilter.Location = New System.Drawing.Point(0, 0)
        Me.panSiteFilter.Name = "panSiteFilter"
        Me.panSiteFilter.Size = New System.Drawing.Size(134, 64)
        Me.panSiteFilter.TabIndex = 1
        '
        'cboSites
        '
        Me.cboSites.Location = New System.Drawing.Point(8, 27)
        Me.cboSites.Name = "cboSites"
        Me.cboSites.Size = New System.Drawing.Size(120, 21)
        Me.cboSites.TabIndex = 4
        '
        'lblSite
        '
        Me.lblSite.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblSite.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSite.Location = New System.Drawing.Point(0, 0)
        Me.lblSite.Name = "lblSite"
        Me.lblSite.Size = New System.Drawing.Size(134, 19)
        Me.lblSite.TabIndex = 3
        Me.lblSite.Text = "CTLL_SITE_271"
        '
        'panDateRange
        '
        Me.panDateRange.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panDateRange.Controls.Add(Me.panEndDate)
        Me.panDateRange.Controls.Add(Me.panStartDate)
        Me.panDateRange.Location = New System.Drawing.Point(152, 8)
        Me.panDateRange.Name = "panDateRange"
        Me.panDateRange.Size = New System.Drawing.Size(136, 128)
        Me.panDateRange.TabIndex = 1
        '
        'panEndDate
        '
        Me.panEndDate.Controls.Add(Me.dteEndDate)
        Me.panEndDate.Controls.Add(Me.lblEndDate)
        Me.panEndDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panEndDate.Location = New System.Drawing.Point(0, 64)
        Me.panEndDate.Name = "panEndDate"
        Me.panEndDate.Size = New System.Drawing.Size(134, 62)
        Me.panEndDate.TabIndex = 1
        '
        'dteEndDate
        '
        Me.dteEndDate.Location = New System.Drawing.Point(7, 26)
        Me.dteEndDate.Name = "dteEndDate"
        Me.dteEndDate.Size = New System.Drawing.Size(120, 21)
        Me.dteEndDate.TabIndex = 5
        '
        'lblEndDate
        '
        Me.lblEndDate.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblEndDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEndDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblEndDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.Location = New System.Drawing.Point(0, 0)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(134, 19)
        Me.lblEndDate.TabIndex = 3
        Me.lblEndDate.Text = "CTLA_ENDDATE_1245"
        '
        'panStartDate
        '
        Me.panStartDate.Controls.Add(Me.dteStartDate)
        Me.panStartDate.Controls.Add(Me.lblStartDate)
        Me.panStartDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.panStartDate.Location = New System.Drawing.Point(0, 0)
        Me.panStartDate.Name = "panStartDate"
        Me.panStartDate.Size = New System.Drawing.Size(134, 64)
        Me.panStartDate.TabIndex = 0
        '
        'dteStartDate
        '
        Me.dteStartDate.Location = New System.Drawing.Point(8, 27)
        Me.dteStartDate.Name = "dteStartDate"
        Me.dteStartDate.Size = New System.Drawing.Size(120, 21)
        Me.dteStartDate.TabIndex = 4
        '
        'lblStartDate
        '
        Me.lblStartDate.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblStartDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStartDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStartDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartDate.Location = New System.Drawing.Point(0, 0)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(134, 19)
        Me.lblStartDate.TabIndex = 3
        Me.lblStartDate.Text = "CTLA_STARTDA_1246"
        '
        'panAnalysisType
        '
        Me.panAnalysisType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panAnalysisType.Controls.Add(Me.optEvalType)
        Me.panAnalysisType.Controls.Add(Me.lblEvalType)
        Me.panAnalysisType.Location = New System.Drawing.Point(8, 8)
        Me.panAnalysisType.Name = "panAnalysisType"
        Me.panAnalysisType.Size = New System.Drawing.Size(136, 128)
        Me.panAnalysisType.TabIndex = 0
        '
        'optEvalType
        '
        Me.optEvalType.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        ValueListItem8.DataValue = CType(0, Short)
        ValueListItem8.DisplayText = "FRMD_FLOW_332"
        ValueListItem9.DataValue = CType(0, Short)
        ValueListItem9.DisplayText = "CTLA_WATERCO_1247"
        ValueListItem10.DataValue = CType(0, Short)
        ValueListItem10.DisplayText = "CTLL_TIME_262"
        Me.optEvalType.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem8, ValueListItem9, ValueListItem10})
        Me.optEvalType.ItemSpacingVertical = 12
        Me.optEvalType.Location = New System.Drawing.Point(8, 24)
        Me.optEvalType.Name = "optEvalType"
        Me.optEvalType.Size = New System.Drawing.Size(120, 80)
        Me.optEvalType.TabIndex = 2
        '
        'lblEvalType
        '
        Me.lblEvalType.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblEvalType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEvalType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblEvalType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvalType.Location = New System.Drawing.Point(0, 0)
        Me.lblEvalType.Name = "lblEvalType"
        Me.lblEvalType.Size = New System.Drawing.Size(134, 19)
        Me.lblEvalType.TabIndex = 1
        Me.lblEvalType.Text = "CTLA_EVALUTA_1248"
        '
        'panUnitsAndCosts
        '
        Me.panUnitsAndCosts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panUnitsAndCosts.Controls.Add(Me.panUCMIddle)
        Me.panUnitsAndCosts.Controls.Add(Me.CtlProgressBar1)
        Me.panUnitsAndCosts.Controls.Add(Me.lblUnitsAndCosts)
        Me.panUnitsAndCosts.Location = New System.Drawing.Point(440, 8)
        Me.panUnitsAndCosts.Name = "panUnitsAndCosts"
        Me.panUnitsAndCosts.Size = New System.Drawing.Size(184, 128)
        Me.panUnitsAndCosts.TabIndex = 3
        '
        'panUCMIddle
        '
        Me.panUCMIddle.Controls.Add(Me.panWaterCosts)
        Me.panUCMIddle.Controls.Add(Me.panTimeUnit)
        Me.panUCMIddle.Controls.Add(Me.panFlowUnit)
        Me.panUCMIddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panUCMIddle.Location = New System.Drawing.Point(0, 19)
        Me.panUCMIddle.Name = "panUCMIddle"
        Me.panUCMIddle.Size = New System.Drawing.Size(182, 93)
        Me.panUCMIddle.TabIndex = 8
        '
        'panWaterCosts
        '
        Me.panWaterCosts.Controls.Add(Me.UnitsLabel)
        Me.panWaterCosts.Controls.Add(Me.LblWaterCostFlowUnit)
        Me.panWaterCosts.Controls.Add(Me.lblPer)
        Me.panWaterCosts.Controls.Add(Me.txtWaterCostFactor)
        Me.panWaterCosts.Controls.Add(Me.txtWaterFlowCost)
        Me.panWaterCosts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panWaterCosts.Location = New System.Drawing.Point(0, 0)
        Me.panWaterCosts.Name = "panWaterCosts"
        Me.panWaterCosts.Size = New System.Drawing.Size(182, 93)
        Me.panWaterCosts.TabIndex = 9
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.UnitsLabel.Location = New System.Drawing.Point(133, 55)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(43, 20)
        Me.UnitsLabel.TabIndex = 5
        Me.UnitsLabel.Text = "CTLA_UNITS_1249"
        '
        'LblWaterCostFlowUnit
        '
        Me.LblWaterCostFlowUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblWaterCostFlowUnit.Location = New System.Drawing.Point(74, 46)
        Me.LblWaterCostFlowUnit.Name = "LblWaterCostFlowUnit"
        Me.LblWaterCostFlowUnit.Size = New System.Drawing.Size(60, 21)
        Me.LblWaterCostFlowUnit.TabIndex = 5
        Me.LblWaterCostFlowUnit.Text = "EMUD_GALLONS_140"
        '
        'lblPer
        '
        Me.lblPer.AutoSize = True
        Me.lblPer.Location = New System.Drawing.Point(74, 13)
        Me.lblPer.Name = "lblPer"
        Me.lblPer.Size = New System.Drawing.Size(121, 13)
        Me.lblPer.TabIndex = 3
        Me.lblPer.Text = "CTLA_FOREACH_1250"
        '
        'txtWaterCostFactor
        '
        Me.txtWaterCostFactor.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.txtWaterCostFactor.Location = New System.Drawing.Point(3, 53)
        Me.txtWaterCostFactor.Name = "txtWaterCostFactor"
        Me.txtWaterCostFactor.Size = New System.Drawing.Size(65, 20)
        Me.txtWaterCostFactor.TabIndex = 3
        Me.txtWaterCostFactor.Text = "1000"
        '
        'txtWaterFlowCost
        '
        Me.txtWaterFlowCost.Location = New System.Drawing.Point(3, 10)
        Me.txtWaterFlowCost.Name = "txtWaterFlowCost"
        Me.txtWaterFlowCost.Size = New System.Drawing.Size(65, 20)
        Me.txtWaterFlowCost.TabIndex = 0
        Me.txtWaterFlowCost.Text = "1.00"
        '
        'panTimeUnit
        '
        Me.panTimeUnit.Controls.Add(Me.cboTimeUnit)
        Me.panTimeUnit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTimeUnit.Location = New System.Drawing.Point(0, 0)
        Me.panTimeUnit.Name = "panTimeUnit"
        Me.panTimeUnit.Size = New System.Drawing.Size(182, 93)
        Me.panTimeUnit.TabIndex = 10
        '
        'cboTimeUnit
        '
        Me.cboTimeUnit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTimeUnit.Items.AddRange(New Object() {"CTLA_HOURS_1251", "CTLA_MINUTES_1252"})
        Me.cboTimeUnit.Location = New System.Drawing.Point(6, 10)
        Me.cboTimeUnit.Name = "cboTimeUnit"
        Me.cboTimeUnit.Size = New System.Drawing.Size(170, 21)
        Me.cboTimeUnit.TabIndex = 0
        '
        'panFlowUnit
        '
        Me.panFlowUnit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panFlowUnit.Location = New System.Drawing.Point(0, 0)
        Me.panFlowUnit.Name = "panFlowUnit"
        Me.panFlowUnit.Size = New System.Drawing.Size(182, 93)
        Me.panFlowUnit.TabIndex = 8
        '
        'CtlProgressBar1
        '
        Me.CtlProgressBar1.BandWidthPercentage = 0.25!
        Me.CtlProgressBar1.Color = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CtlProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlProgressBar1.Location = New System.Drawing.Point(0, 112)
        Me.CtlProgressBar1.Message = ""
        Me.CtlProgressBar1.Name = "CtlProgressBar1"
        Me.CtlProgressBar1.Percentage = 0
        Me.CtlProgressBar1.Size = New System.Drawing.Size(182, 14)
        Me.CtlProgressBar1.Style = BellaNia.ctlProgressBar.eBarStyle.breathe
        Me.CtlProgressBar1.TabIndex = 6
        Me.CtlProgressBar1.Visible = False
        '
        'lblUnitsAndCosts
        '
        Me.lblUnitsAndCosts.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblUnitsAndCosts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUnitsAndCosts.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUnitsAndCosts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnitsAndCosts.Location = New System.Drawing.Point(0, 0)
        Me.lblUnitsAndCosts.Name = "lblUnitsAndCosts"
        Me.lblUnitsAndCosts.Size = New System.Drawing.Size(182, 19)
        Me.lblUnitsAndCosts.TabIndex = 2
        Me.lblUnitsAndCosts.Text = "CTLA_COSTSAN_1253"
        '
        'panMiddle
        '
        Me.panMiddle.Controls.Add(Me.UltraGrid1)
        Me.panMiddle.Controls.Add(Me.UltraChart1)
        Me.panMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panMiddle.Location = New System.Drawing.Point(0, 38)
        Me.panMiddle.Name = "panMiddle"
        Me.panMiddle.Padding = New System.Windows.Forms.Padding(8)
        Me.panMiddle.Size = New System.Drawing.Size(633, 345)
        Me.panMiddle.TabIndex = 3
        '
        'UltraGrid1
        '
        Me.UltraGrid1.Font = New System.Drawing.Font("Arial Unicode MS", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraGrid1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(624, 287)
        Me.UltraGrid1.TabIndex = 2
        Me.UltraGrid1.Text = "CTLA_ANALYSI_1254"
        Me.UltraGrid1.Visible = False
        '
        'UltraChart1
        '
        Me.UltraChart1.Axis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        PaintElement45.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        PaintElement45.Fill = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.UltraChart1.Axis.PE = PaintElement45
        Me.UltraChart1.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.UltraChart1.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.X.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.X.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.X.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.X.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.X.Visible = True
        Me.UltraChart1.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.UltraChart1.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.UltraChart1.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.X2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.X2.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.X2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.X2.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.X2.Visible = False
        Me.UltraChart1.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.UltraChart1.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.00>"
        Me.UltraChart1.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.FormatString = ""
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.UltraChart1.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Y.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Y.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.Y.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Y.MinorGridLines.Visible = True
        Me.UltraChart1.Axis.Y.Visible = True
        Me.UltraChart1.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:00.00>"
        Me.UltraChart1.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.FormatString = ""
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.UltraChart1.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Y2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Y2.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.Y2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Y2.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.Y2.Visible = False
        Me.UltraChart1.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Z.Labels.ItemFormatString = ""
        Me.UltraChart1.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Z.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Z.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.Z.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Z.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.Z.Visible = False
        Me.UltraChart1.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Z2.Labels.ItemFormatString = ""
        Me.UltraChart1.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.UltraChart1.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.UltraChart1.Axis.Z2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.UltraChart1.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Z2.MajorGridLines.Visible = True
        Me.UltraChart1.Axis.Z2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.UltraChart1.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.UltraChart1.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.UltraChart1.Axis.Z2.MinorGridLines.Visible = False
        Me.UltraChart1.Axis.Z2.Visible = False
        Me.UltraChart1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.UltraChart1.ColorModel.AlphaLevel = CType(150, Byte)
        Me.UltraChart1.ColorModel.ColorBegin = System.Drawing.Color.Red
        Me.UltraChart1.ColorModel.ColorEnd = System.Drawing.Color.Red
        Me.UltraChart1.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear
        Appearance45.ColumnSpacing = 1
        Appearance45.SeriesSpacing = 2
        Me.UltraChart1.ColumnChart = Appearance45
        Me.UltraChart1.Data.RowLabelsColumn = 1
        Me.UltraChart1.Data.UseRowLabelsColumn = True
        Me.UltraChart1.Data.ZeroAligned = True
        Me.UltraChart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraChart1.EmptyChartText = "CTLA_ANALYSI_1255"
        Me.UltraChart1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UltraChart1.Location = New System.Drawing.Point(8, 8)
        Me.UltraChart1.Name = "UltraChart1"
        Me.UltraChart1.Padding = New System.Windows.Forms.Padding(5)
        Me.UltraChart1.Size = New System.Drawing.Size(617, 329)
        Me.UltraChart1.TabIndex = 1
        Me.UltraChart1.TitleBottom.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.TitleBottom.Text = "CTLA_TOTALFL_1256"
        Me.UltraChart1.TitleBottom.VerticalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.TitleLeft.VerticalAlign = System.Drawing.StringAlignment.Near
        Me.UltraChart1.TitleTop.Visible = False
        Me.UltraChart1.Tooltips.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        '
        'panHeader
        '
        Me.panHeader.Controls.Add(Me.Panel1)
        Me.panHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panHeader.Location = New System.Drawing.Point(0, 0)
        Me.panHeader.Name = "panHeader"
        Me.panHeader.Size = New System.Drawing.Size(633, 38)
        Me.panHeader.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblReportType)
        Me.Panel1.Controls.Add(Me.lblHeader)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 13)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(633, 25)
        Me.Panel1.TabIndex = 2
        '
        'lblReportType
        '
        Me.lblReportType.BackColor = System.Drawing.Color.RosyBrown
        Me.lblReportType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblReportType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblReportType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportType.Location = New System.Drawing.Point(186, 0)
        Me.lblReportType.Name = "lblReportType"
        Me.lblReportType.Size = New System.Drawing.Size(447, 25)
        Me.lblReportType.TabIndex = 1
        Me.lblReportType.Text = "Analysis Not Run"
        Me.lblReportType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.LightSlateGray
        Me.lblHeader.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(186, 25)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = " (All Sites) | (All Controllers)"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnActuals
        '
        Me.btnActuals.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnActuals.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActuals.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnActuals.ImageIndex = 0
        Me.btnActuals.ImageList = Me.ImageList1
        Me.btnActuals.Location = New System.Drawing.Point(9, 9)
        Me.btnActuals.Name = "btnActuals"
        Me.btnActuals.Size = New System.Drawing.Size(178, 31)
        Me.btnActuals.TabIndex = 8
        Me.btnActuals.Text = "     Actual Flows (ACC Only)"
        Me.ToolTip1.SetToolTip(Me.btnActuals, "Go to ACC Flow Reporting Screen")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "FlowTotals.png")
        '
        'ctlAnalysis
        '
        Me.Controls.Add(Me.panMiddle)
        Me.Controls.Add(Me.pnlOptions)
        Me.Controls.Add(Me.panHeaderMain)
        Me.Name = "ctlAnalysis"
        Me.Size = New System.Drawing.Size(633, 572)
        Me.panHeaderMain.ResumeLayout(False)
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.panSiteController.ResumeLayout(False)
        Me.panControllerFilter.ResumeLayout(False)
        Me.panSiteFilter.ResumeLayout(False)
        Me.panDateRange.ResumeLayout(False)
        Me.panEndDate.ResumeLayout(False)
        Me.panEndDate.PerformLayout()
        CType(Me.dteEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panStartDate.ResumeLayout(False)
        Me.panStartDate.PerformLayout()
        CType(Me.dteStartDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panAnalysisType.ResumeLayout(False)
        CType(Me.optEvalType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panUnitsAndCosts.ResumeLayout(False)
        Me.panUCMIddle.ResumeLayout(False)
        Me.panWaterCosts.ResumeLayout(False)
        Me.panWaterCosts.PerformLayout()
        Me.panTimeUnit.ResumeLayout(False)
        Me.panMiddle.ResumeLayout(False)
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraChart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panHeader.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
