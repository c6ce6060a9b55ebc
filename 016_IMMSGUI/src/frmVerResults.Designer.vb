Imports GenericCommManager

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVerResults
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents CtlProgressBar1 As BellaNia.ctlProgressBar
    Friend WithEvents dtStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents udNumberdays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblNumOfDays As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents CtlVerificationGanttContainer1 As ControllerEmulation.ctlVerificationGanttContainer
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents lblViewDate As System.Windows.Forms.Label
    Friend WithEvents cboDayToView As System.Windows.Forms.ComboBox
    Friend WithEvents lblNoViolations As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblLegend As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboReportType As System.Windows.Forms.ComboBox
    Friend WithEvents lblReportType As System.Windows.Forms.Label
    Friend WithEvents cboSiteOption As System.Windows.Forms.ComboBox
    Friend WithEvents cboControllerOption As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelection As System.Windows.Forms.Label
    Friend WithEvents btnRunVerification As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlPrintClose As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomRight As System.Windows.Forms.Panel
    Friend WithEvents Splitter8 As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottomLeft As System.Windows.Forms.Panel
    Friend WithEvents lblViolationSummary As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents lblNonWaterWindowViolation As System.Windows.Forms.Label
    Friend WithEvents lblNoWaterWindowColor As System.Windows.Forms.Label
    Friend WithEvents lblProgRunningColor As System.Windows.Forms.Label
    Friend WithEvents lblFlowViolationColor As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVerResults))
        Me.lblLegend = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboReportType = New System.Windows.Forms.ComboBox
        Me.lblReportType = New System.Windows.Forms.Label
        Me.cboSiteOption = New System.Windows.Forms.ComboBox
        Me.cboControllerOption = New System.Windows.Forms.ComboBox
        Me.lblSelection = New System.Windows.Forms.Label
        Me.btnRunVerification = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlBottomLeft = New System.Windows.Forms.Panel
        Me.lblNoViolations = New System.Windows.Forms.Label
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.lblViolationSummary = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlBottomRight = New System.Windows.Forms.Panel
        Me.lblNonWaterWindowViolation = New System.Windows.Forms.Label
        Me.lblNoWaterWindowColor = New System.Windows.Forms.Label
        Me.lblProgRunningColor = New System.Windows.Forms.Label
        Me.lblFlowViolationColor = New System.Windows.Forms.Label
        Me.Splitter8 = New System.Windows.Forms.Splitter
        Me.pnlPrintClose = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.cboDayToView = New System.Windows.Forms.ComboBox
        Me.udNumberdays = New System.Windows.Forms.NumericUpDown
        Me.lblNumOfDays = New System.Windows.Forms.Label
        Me.dtStartDate = New System.Windows.Forms.DateTimePicker
        Me.CtlProgressBar1 = New BellaNia.ctlProgressBar
        Me.lblViewDate = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.CtlVerificationGanttContainer1 = New ControllerEmulation.ctlVerificationGanttContainer
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlBottom.SuspendLayout()
        Me.pnlBottomLeft.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottomRight.SuspendLayout()
        Me.pnlPrintClose.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        CType(Me.udNumberdays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLeft.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLegend
        '
        Me.lblLegend.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLegend.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLegend.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegend.Location = New System.Drawing.Point(0, 0)
        Me.lblLegend.Name = "lblLegend"
        Me.lblLegend.Size = New System.Drawing.Size(91, 20)
        Me.lblLegend.TabIndex = 7
        Me.lblLegend.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(37, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = I18n.GetString("FRMV_FLOWVIO_1063")
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(37, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = I18n.GetString("FRMV_PROGRAM_1064")
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(37, 86)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = I18n.GetString("FRMV_NONWATE_1065")
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(37, 38)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 17)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = I18n.GetString("FRMV_NONWATE_1066")
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboReportType
        '
        Me.cboReportType.Location = New System.Drawing.Point(3, 164)
        Me.cboReportType.Name = "cboReportType"
        Me.cboReportType.Size = New System.Drawing.Size(201, 21)
        Me.cboReportType.TabIndex = 12
        Me.cboReportType.Visible = False
        '
        'lblReportType
        '
        Me.lblReportType.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportType.Location = New System.Drawing.Point(3, 148)
        Me.lblReportType.Name = "lblReportType"
        Me.lblReportType.Size = New System.Drawing.Size(100, 16)
        Me.lblReportType.TabIndex = 13
        Me.lblReportType.Text = I18n.GetString("FRMV_REPORTT_1067")
        Me.lblReportType.Visible = False
        '
        'cboSiteOption
        '
        Me.cboSiteOption.Location = New System.Drawing.Point(3, 211)
        Me.cboSiteOption.Name = "cboSiteOption"
        Me.cboSiteOption.Size = New System.Drawing.Size(200, 21)
        Me.cboSiteOption.TabIndex = 14
        Me.cboSiteOption.Text = I18n.GetString("FRMV_1SITE1_1068")
        Me.cboSiteOption.Visible = False
        '
        'cboControllerOption
        '
        Me.cboControllerOption.Location = New System.Drawing.Point(3, 238)
        Me.cboControllerOption.Name = "cboControllerOption"
        Me.cboControllerOption.Size = New System.Drawing.Size(200, 21)
        Me.cboControllerOption.TabIndex = 15
        Me.cboControllerOption.Text = I18n.GetString("FRMV_2CONTRO_1069")
        Me.cboControllerOption.Visible = False
        '
        'lblSelection
        '
        Me.lblSelection.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelection.Location = New System.Drawing.Point(3, 192)
        Me.lblSelection.Name = "lblSelection"
        Me.lblSelection.Size = New System.Drawing.Size(100, 16)
        Me.lblSelection.TabIndex = 16
        Me.lblSelection.Text = I18n.GetString("FRMV_SELECTI_1070")
        Me.lblSelection.Visible = False
        '
        'btnRunVerification
        '
        Me.btnRunVerification.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRunVerification.Location = New System.Drawing.Point(617, 44)
        Me.btnRunVerification.Name = "btnRunVerification"
        Me.btnRunVerification.Size = New System.Drawing.Size(200, 23)
        Me.btnRunVerification.TabIndex = 17
        Me.btnRunVerification.Text = I18n.GetString("FRMV_RUNVERI_1071")
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(628, 0)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(96, 32)
        Me.btnPrint.TabIndex = 19
        Me.btnPrint.Text = I18n.GetString("CTLL_PRINT_264")
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(730, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 32)
        Me.btnClose.TabIndex = 20
        Me.btnClose.Text = I18n.GetString("FRMV_CLOSE_1072")
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.pnlBottomLeft)
        Me.pnlBottom.Controls.Add(Me.Splitter1)
        Me.pnlBottom.Controls.Add(Me.pnlBottomRight)
        Me.pnlBottom.Controls.Add(Me.Splitter8)
        Me.pnlBottom.Controls.Add(Me.pnlPrintClose)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 446)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(821, 331)
        Me.pnlBottom.TabIndex = 22
        '
        'pnlBottomLeft
        '
        Me.pnlBottomLeft.Controls.Add(Me.lblNoViolations)
        Me.pnlBottomLeft.Controls.Add(Me.UltraGrid1)
        Me.pnlBottomLeft.Controls.Add(Me.lblViolationSummary)
        Me.pnlBottomLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottomLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlBottomLeft.Name = "pnlBottomLeft"
        Me.pnlBottomLeft.Size = New System.Drawing.Size(725, 294)
        Me.pnlBottomLeft.TabIndex = 30
        '
        'lblNoViolations
        '
        Me.lblNoViolations.BackColor = System.Drawing.Color.Azure
        Me.lblNoViolations.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNoViolations.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.0!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoViolations.Location = New System.Drawing.Point(92, 147)
        Me.lblNoViolations.Name = "lblNoViolations"
        Me.lblNoViolations.Size = New System.Drawing.Size(415, 27)
        Me.lblNoViolations.TabIndex = 3
        Me.lblNoViolations.Text = I18n.GetString("FRMV_NOVIOLA_1073")
        Me.lblNoViolations.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UltraGrid1
        '
        Appearance1.BackColor = System.Drawing.SystemColors.ControlLight
        Appearance1.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGrid1.DisplayLayout.Appearance = Appearance1
        Me.UltraGrid1.DisplayLayout.InterBandSpacing = 10
        Me.UltraGrid1.DisplayLayout.MaxColScrollRegions = 1
        Me.UltraGrid1.DisplayLayout.MaxRowScrollRegions = 1
        Me.UltraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.UltraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Me.UltraGrid1.DisplayLayout.Override.CardAreaAppearance = Appearance2
        Appearance3.BackColor = System.Drawing.SystemColors.Control
        Appearance3.BackColor2 = System.Drawing.SystemColors.ControlLightLight
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Rectangular
        Me.UltraGrid1.DisplayLayout.Override.CellAppearance = Appearance3
        Me.UltraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.UltraGrid1.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        Appearance4.BackColor = System.Drawing.SystemColors.Control
        Appearance4.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Rectangular
        Appearance4.ThemedElementAlpha = Infragistics.Win.Alpha.Opaque
        Me.UltraGrid1.DisplayLayout.Override.HeaderAppearance = Appearance4
        Me.UltraGrid1.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Appearance5.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.UltraGrid1.DisplayLayout.Override.RowSelectorAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.InactiveCaption
        Appearance6.BackColor2 = System.Drawing.SystemColors.ActiveCaption
        Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Rectangular
        Me.UltraGrid1.DisplayLayout.Override.SelectedRowAppearance = Appearance6
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.UltraGrid1.DisplayLayout.RowConnectorColor = System.Drawing.SystemColors.ControlDarkDark
        Me.UltraGrid1.DisplayLayout.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.Dashed
        Me.UltraGrid1.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.UltraGrid1.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.UltraGrid1.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl
        Me.UltraGrid1.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.UltraGrid1.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.UltraGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGrid1.Location = New System.Drawing.Point(0, 20)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(725, 274)
        Me.UltraGrid1.TabIndex = 2
        '
        'lblViolationSummary
        '
        Me.lblViolationSummary.BackColor = System.Drawing.Color.Gainsboro
        Me.lblViolationSummary.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblViolationSummary.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViolationSummary.Location = New System.Drawing.Point(0, 0)
        Me.lblViolationSummary.Name = "lblViolationSummary"
        Me.lblViolationSummary.Size = New System.Drawing.Size(725, 20)
        Me.lblViolationSummary.TabIndex = 1
        Me.lblViolationSummary.Text = I18n.GetString("FRMV_VIOLATI_1074")
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(725, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 294)
        Me.Splitter1.TabIndex = 29
        Me.Splitter1.TabStop = False
        '
        'pnlBottomRight
        '
        Me.pnlBottomRight.Controls.Add(Me.Panel2)
        Me.pnlBottomRight.Controls.Add(Me.lblLegend)
        Me.pnlBottomRight.Controls.Add(Me.cboReportType)
        Me.pnlBottomRight.Controls.Add(Me.lblReportType)
        Me.pnlBottomRight.Controls.Add(Me.cboSiteOption)
        Me.pnlBottomRight.Controls.Add(Me.cboControllerOption)
        Me.pnlBottomRight.Controls.Add(Me.lblSelection)
        Me.pnlBottomRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlBottomRight.Location = New System.Drawing.Point(730, 0)
        Me.pnlBottomRight.Name = "pnlBottomRight"
        Me.pnlBottomRight.Size = New System.Drawing.Size(91, 294)
        Me.pnlBottomRight.TabIndex = 28
        Me.pnlBottomRight.Visible = False
        '
        'lblNonWaterWindowViolation
        '
        Me.lblNonWaterWindowViolation.BackColor = System.Drawing.Color.Red
        Me.lblNonWaterWindowViolation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNonWaterWindowViolation.Location = New System.Drawing.Point(12, 36)
        Me.lblNonWaterWindowViolation.Name = "lblNonWaterWindowViolation"
        Me.lblNonWaterWindowViolation.Size = New System.Drawing.Size(19, 14)
        Me.lblNonWaterWindowViolation.TabIndex = 18
        '
        'lblNoWaterWindowColor
        '
        Me.lblNoWaterWindowColor.BackColor = System.Drawing.Color.Blue
        Me.lblNoWaterWindowColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNoWaterWindowColor.Location = New System.Drawing.Point(12, 85)
        Me.lblNoWaterWindowColor.Name = "lblNoWaterWindowColor"
        Me.lblNoWaterWindowColor.Size = New System.Drawing.Size(19, 14)
        Me.lblNoWaterWindowColor.TabIndex = 18
        Me.lblNoWaterWindowColor.Visible = False
        '
        'lblProgRunningColor
        '
        Me.lblProgRunningColor.BackColor = System.Drawing.Color.Lime
        Me.lblProgRunningColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgRunningColor.Location = New System.Drawing.Point(12, 60)
        Me.lblProgRunningColor.Name = "lblProgRunningColor"
        Me.lblProgRunningColor.Size = New System.Drawing.Size(19, 14)
        Me.lblProgRunningColor.TabIndex = 18
        Me.lblProgRunningColor.Visible = False
        '
        'lblFlowViolationColor
        '
        Me.lblFlowViolationColor.BackColor = System.Drawing.Color.Yellow
        Me.lblFlowViolationColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFlowViolationColor.Location = New System.Drawing.Point(12, 12)
        Me.lblFlowViolationColor.Name = "lblFlowViolationColor"
        Me.lblFlowViolationColor.Size = New System.Drawing.Size(19, 14)
        Me.lblFlowViolationColor.TabIndex = 18
        '
        'Splitter8
        '
        Me.Splitter8.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter8.Enabled = False
        Me.Splitter8.Location = New System.Drawing.Point(0, 294)
        Me.Splitter8.Name = "Splitter8"
        Me.Splitter8.Size = New System.Drawing.Size(821, 5)
        Me.Splitter8.TabIndex = 26
        Me.Splitter8.TabStop = False
        '
        'pnlPrintClose
        '
        Me.pnlPrintClose.Controls.Add(Me.btnPrint)
        Me.pnlPrintClose.Controls.Add(Me.btnClose)
        Me.pnlPrintClose.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPrintClose.Location = New System.Drawing.Point(0, 299)
        Me.pnlPrintClose.Name = "pnlPrintClose"
        Me.pnlPrintClose.Size = New System.Drawing.Size(821, 32)
        Me.pnlPrintClose.TabIndex = 21
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 441)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(821, 5)
        Me.Splitter2.TabIndex = 27
        Me.Splitter2.TabStop = False
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.cboDayToView)
        Me.pnlTop.Controls.Add(Me.udNumberdays)
        Me.pnlTop.Controls.Add(Me.lblNumOfDays)
        Me.pnlTop.Controls.Add(Me.dtStartDate)
        Me.pnlTop.Controls.Add(Me.CtlProgressBar1)
        Me.pnlTop.Controls.Add(Me.lblViewDate)
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Controls.Add(Me.btnRunVerification)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlTop.Location = New System.Drawing.Point(0, 371)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(821, 70)
        Me.pnlTop.TabIndex = 31
        '
        'cboDayToView
        '
        Me.cboDayToView.FormattingEnabled = True
        Me.cboDayToView.Location = New System.Drawing.Point(730, 14)
        Me.cboDayToView.Name = "cboDayToView"
        Me.cboDayToView.Size = New System.Drawing.Size(79, 21)
        Me.cboDayToView.TabIndex = 18
        Me.cboDayToView.Visible = False
        '
        'udNumberdays
        '
        Me.udNumberdays.Location = New System.Drawing.Point(340, 17)
        Me.udNumberdays.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.udNumberdays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udNumberdays.Name = "udNumberdays"
        Me.udNumberdays.Size = New System.Drawing.Size(87, 20)
        Me.udNumberdays.TabIndex = 12
        Me.udNumberdays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udNumberdays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblNumOfDays
        '
        Me.lblNumOfDays.Location = New System.Drawing.Point(219, 20)
        Me.lblNumOfDays.Name = "lblNumOfDays"
        Me.lblNumOfDays.Size = New System.Drawing.Size(125, 15)
        Me.lblNumOfDays.TabIndex = 11
        Me.lblNumOfDays.Text = I18n.GetString("FRMV_DAYSTOV_1075")
        Me.lblNumOfDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtStartDate
        '
        Me.dtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtStartDate.Location = New System.Drawing.Point(71, 18)
        Me.dtStartDate.Name = "dtStartDate"
        Me.dtStartDate.Size = New System.Drawing.Size(133, 20)
        Me.dtStartDate.TabIndex = 10
        '
        'CtlProgressBar1
        '
        Me.CtlProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlProgressBar1.BandWidthPercentage = 0.25!
        Me.CtlProgressBar1.Color = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CtlProgressBar1.Location = New System.Drawing.Point(0, 45)
        Me.CtlProgressBar1.Message = ""
        Me.CtlProgressBar1.Name = "CtlProgressBar1"
        Me.CtlProgressBar1.Percentage = 0.0R
        Me.CtlProgressBar1.Size = New System.Drawing.Size(614, 25)
        Me.CtlProgressBar1.Style = BellaNia.ctlProgressBar.eBarStyle.HAlign_Center
        Me.CtlProgressBar1.TabIndex = 8
        '
        'lblViewDate
        '
        Me.lblViewDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblViewDate.Location = New System.Drawing.Point(620, 17)
        Me.lblViewDate.Name = "lblViewDate"
        Me.lblViewDate.Size = New System.Drawing.Size(121, 18)
        Me.lblViewDate.TabIndex = 6
        Me.lblViewDate.Text = I18n.GetString("FRMV_CURRENT_1076")
        Me.lblViewDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblViewDate.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = I18n.GetString("FRMP_STARTDA_369")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(821, 22)
        Me.Panel1.TabIndex = 32
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(0, 22)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(821, 5)
        Me.Splitter3.TabIndex = 33
        Me.Splitter3.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.TreeView1)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 27)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(173, 344)
        Me.pnlLeft.TabIndex = 35
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.ShowNodeToolTips = True
        Me.TreeView1.Size = New System.Drawing.Size(173, 344)
        Me.TreeView1.TabIndex = 0
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Location = New System.Drawing.Point(173, 27)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(6, 344)
        Me.Splitter4.TabIndex = 36
        Me.Splitter4.TabStop = False
        '
        'CtlVerificationGanttContainer1
        '
        Me.CtlVerificationGanttContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlVerificationGanttContainer1.Location = New System.Drawing.Point(179, 27)
        Me.CtlVerificationGanttContainer1.Name = "CtlVerificationGanttContainer1"
        Me.CtlVerificationGanttContainer1.Size = New System.Drawing.Size(642, 344)
        Me.CtlVerificationGanttContainer1.TabIndex = 37
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblFlowViolationColor)
        Me.Panel2.Controls.Add(Me.lblNonWaterWindowViolation)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.lblNoWaterWindowColor)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.lblProgRunningColor)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Location = New System.Drawing.Point(3, 20)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(200, 120)
        Me.Panel2.TabIndex = 19
        Me.Panel2.Visible = False
        '
        'frmVerResults
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(821, 777)
        Me.Controls.Add(Me.CtlVerificationGanttContainer1)
        Me.Controls.Add(Me.Splitter4)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.Splitter3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.pnlBottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmVerResults"
        Me.Text = I18n.GetString("FRMV_VERIFIC_1077")
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottomLeft.ResumeLayout(False)
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottomRight.ResumeLayout(False)
        Me.pnlPrintClose.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        CType(Me.udNumberdays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLeft.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
