Partial Class frmComHistory
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents lvwHistory As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlLoading As System.Windows.Forms.Panel
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Public WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents colHeadCount As System.Windows.Forms.ColumnHeader
    Friend WithEvents CtlCommReportMonthView1 As GenericCommManager.ctlCommReportMonthView
    Friend WithEvents btnPurgeRange As System.Windows.Forms.Button
    Friend WithEvents btnSiCiCommLog As System.Windows.Forms.Button
    Friend WithEvents btnViewAccCommLog As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents DateTimePicker1 As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents splLeftRightBottom As System.Windows.Forms.Splitter
    Friend WithEvents pnlCommSummary As System.Windows.Forms.Panel
    Friend WithEvents lvwCommSummary As System.Windows.Forms.ListView
    Friend WithEvents lblTransmissionSummary As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlFailureSummary As System.Windows.Forms.Panel
    Public WithEvents lblNoFailures As System.Windows.Forms.Label
    Friend WithEvents lvwFailures As System.Windows.Forms.ListView
    Friend WithEvents lblFailureSummary As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlAll As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Public WithEvents btnOkay As System.Windows.Forms.Button
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents lblReportDate As System.Windows.Forms.Label
    Friend WithEvents imgListHistory As System.Windows.Forms.ImageList
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblSummary As System.Windows.Forms.Label
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Public WithEvents lblNoTransmissions As System.Windows.Forms.Label
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents pnlHistories As System.Windows.Forms.Panel
    Friend WithEvents pnlDate As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComHistory))
        Me.pnlSummary = New System.Windows.Forms.Panel()
        Me.pnlFailureSummary = New System.Windows.Forms.Panel()
        Me.lblNoFailures = New System.Windows.Forms.Label()
        Me.lvwFailures = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblFailureSummary = New System.Windows.Forms.Label()
        Me.splLeftRightBottom = New System.Windows.Forms.Splitter()
        Me.pnlCommSummary = New System.Windows.Forms.Panel()
        Me.CtlCommReportMonthView1 = New GenericCommManager.ctlCommReportMonthView()
        Me.lvwCommSummary = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblTransmissionSummary = New System.Windows.Forms.Label()
        Me.pnlAll = New System.Windows.Forms.Panel()
        Me.pnlMiddle = New System.Windows.Forms.Panel()
        Me.lblNoTransmissions = New System.Windows.Forms.Label()
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.pnlHistories = New System.Windows.Forms.Panel()
        Me.lvwHistory = New System.Windows.Forms.ListView()
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHeadCount = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.pnlLoading = New System.Windows.Forms.Panel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblSummary = New System.Windows.Forms.Label()
        Me.imgListHistory = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnSiCiCommLog = New System.Windows.Forms.Button()
        Me.btnViewAccCommLog = New System.Windows.Forms.Button()
        Me.btnPurgeRange = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.pnlDate = New System.Windows.Forms.Panel()
        Me.DateTimePicker1 = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.lblReportDate = New System.Windows.Forms.Label()
        Me.btnOkay = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlSummary.SuspendLayout()
        Me.pnlFailureSummary.SuspendLayout()
        Me.pnlCommSummary.SuspendLayout()
        Me.pnlAll.SuspendLayout()
        Me.pnlMiddle.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHistories.SuspendLayout()
        Me.pnlLoading.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlDate.SuspendLayout()
        CType(Me.DateTimePicker1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlSummary
        '
        Me.pnlSummary.Controls.Add(Me.pnlFailureSummary)
        Me.pnlSummary.Controls.Add(Me.splLeftRightBottom)
        Me.pnlSummary.Controls.Add(Me.pnlCommSummary)
        Me.pnlSummary.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSummary.Location = New System.Drawing.Point(0, 302)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Size = New System.Drawing.Size(938, 201)
        Me.pnlSummary.TabIndex = 7
        '
        'pnlFailureSummary
        '
        Me.pnlFailureSummary.Controls.Add(Me.lblNoFailures)
        Me.pnlFailureSummary.Controls.Add(Me.lvwFailures)
        Me.pnlFailureSummary.Controls.Add(Me.lblFailureSummary)
        Me.pnlFailureSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFailureSummary.Location = New System.Drawing.Point(172, 0)
        Me.pnlFailureSummary.Name = "pnlFailureSummary"
        Me.pnlFailureSummary.Size = New System.Drawing.Size(766, 201)
        Me.pnlFailureSummary.TabIndex = 23
        '
        'lblNoFailures
        '
        Me.lblNoFailures.BackColor = System.Drawing.Color.White
        Me.lblNoFailures.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNoFailures.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoFailures.ForeColor = System.Drawing.Color.DarkSlateBlue
        Me.lblNoFailures.Location = New System.Drawing.Point(122, 92)
        Me.lblNoFailures.Name = "lblNoFailures"
        Me.lblNoFailures.Size = New System.Drawing.Size(240, 24)
        Me.lblNoFailures.TabIndex = 20
        Me.lblNoFailures.Text = "FRMC_NOFAILU_287"
        Me.lblNoFailures.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNoFailures.Visible = False
        '
        'lvwFailures
        '
        Me.lvwFailures.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lvwFailures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwFailures.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwFailures.FullRowSelect = True
        Me.lvwFailures.GridLines = True
        Me.lvwFailures.Location = New System.Drawing.Point(0, 20)
        Me.lvwFailures.Name = "lvwFailures"
        Me.lvwFailures.Size = New System.Drawing.Size(766, 181)
        Me.lvwFailures.TabIndex = 19
        Me.lvwFailures.UseCompatibleStateImageBehavior = False
        Me.lvwFailures.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "CTLL_TIME_262"
        Me.ColumnHeader2.Width = 141
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "CTLL_SITE_271"
        Me.ColumnHeader3.Width = 122
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "CTLL_CONTROL_272"
        Me.ColumnHeader4.Width = 129
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "CTLL_COMMAND_275"
        Me.ColumnHeader5.Width = 169
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "CTLL_MESSAGE_270"
        Me.ColumnHeader6.Width = 208
        '
        'lblFailureSummary
        '
        Me.lblFailureSummary.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblFailureSummary.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFailureSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFailureSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFailureSummary.Location = New System.Drawing.Point(0, 0)
        Me.lblFailureSummary.Name = "lblFailureSummary"
        Me.lblFailureSummary.Size = New System.Drawing.Size(766, 20)
        Me.lblFailureSummary.TabIndex = 18
        Me.lblFailureSummary.Text = "FRMC_COMMUNI_289"
        Me.lblFailureSummary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splLeftRightBottom
        '
        Me.splLeftRightBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splLeftRightBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splLeftRightBottom.Location = New System.Drawing.Point(169, 0)
        Me.splLeftRightBottom.Name = "splLeftRightBottom"
        Me.splLeftRightBottom.Size = New System.Drawing.Size(3, 201)
        Me.splLeftRightBottom.TabIndex = 20
        Me.splLeftRightBottom.TabStop = False
        '
        'pnlCommSummary
        '
        Me.pnlCommSummary.Controls.Add(Me.CtlCommReportMonthView1)
        Me.pnlCommSummary.Controls.Add(Me.lvwCommSummary)
        Me.pnlCommSummary.Controls.Add(Me.lblTransmissionSummary)
        Me.pnlCommSummary.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCommSummary.Location = New System.Drawing.Point(0, 0)
        Me.pnlCommSummary.Name = "pnlCommSummary"
        Me.pnlCommSummary.Size = New System.Drawing.Size(169, 201)
        Me.pnlCommSummary.TabIndex = 22
        '
        'CtlCommReportMonthView1
        '
        Me.CtlCommReportMonthView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlCommReportMonthView1.Location = New System.Drawing.Point(0, 20)
        Me.CtlCommReportMonthView1.Name = "CtlCommReportMonthView1"
        Me.CtlCommReportMonthView1.Size = New System.Drawing.Size(169, 181)
        Me.CtlCommReportMonthView1.TabIndex = 19
        '
        'lvwCommSummary
        '
        Me.lvwCommSummary.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvwCommSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwCommSummary.FullRowSelect = True
        Me.lvwCommSummary.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwCommSummary.Location = New System.Drawing.Point(146, 34)
        Me.lvwCommSummary.Name = "lvwCommSummary"
        Me.lvwCommSummary.Size = New System.Drawing.Size(61, 93)
        Me.lvwCommSummary.TabIndex = 18
        Me.lvwCommSummary.UseCompatibleStateImageBehavior = False
        Me.lvwCommSummary.View = System.Windows.Forms.View.Details
        Me.lvwCommSummary.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "FRMC_SUMMARY_290"
        Me.ColumnHeader1.Width = 212
        '
        'lblTransmissionSummary
        '
        Me.lblTransmissionSummary.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblTransmissionSummary.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTransmissionSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransmissionSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTransmissionSummary.Location = New System.Drawing.Point(0, 0)
        Me.lblTransmissionSummary.Name = "lblTransmissionSummary"
        Me.lblTransmissionSummary.Size = New System.Drawing.Size(169, 20)
        Me.lblTransmissionSummary.TabIndex = 17
        Me.lblTransmissionSummary.Text = "FRMC_REPORTC_291"
        Me.lblTransmissionSummary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlAll
        '
        Me.pnlAll.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAll.Controls.Add(Me.pnlMiddle)
        Me.pnlAll.Controls.Add(Me.pnlSummary)
        Me.pnlAll.Controls.Add(Me.pnlTop)
        Me.pnlAll.Location = New System.Drawing.Point(0, 0)
        Me.pnlAll.Name = "pnlAll"
        Me.pnlAll.Size = New System.Drawing.Size(938, 503)
        Me.pnlAll.TabIndex = 9
        '
        'pnlMiddle
        '
        Me.pnlMiddle.Controls.Add(Me.lblNoTransmissions)
        Me.pnlMiddle.Controls.Add(Me.UltraGrid1)
        Me.pnlMiddle.Controls.Add(Me.Splitter3)
        Me.pnlMiddle.Controls.Add(Me.pnlHistories)
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMiddle.Location = New System.Drawing.Point(0, 40)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Size = New System.Drawing.Size(938, 262)
        Me.pnlMiddle.TabIndex = 13
        '
        'lblNoTransmissions
        '
        Me.lblNoTransmissions.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblNoTransmissions.BackColor = System.Drawing.Color.White
        Me.lblNoTransmissions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNoTransmissions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoTransmissions.ForeColor = System.Drawing.Color.Blue
        Me.lblNoTransmissions.Location = New System.Drawing.Point(438, 86)
        Me.lblNoTransmissions.Name = "lblNoTransmissions"
        Me.lblNoTransmissions.Size = New System.Drawing.Size(307, 36)
        Me.lblNoTransmissions.TabIndex = 21
        Me.lblNoTransmissions.Text = "FRMC_NOCOMMT_292"
        Me.lblNoTransmissions.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNoTransmissions.Visible = False
        '
        'UltraGrid1
        '
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.UltraGrid1.DisplayLayout.Appearance = Appearance1
        Me.UltraGrid1.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        UltraGridBand1.Header.Enabled = False
        Me.UltraGrid1.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.UltraGrid1.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraGrid1.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.EmptyRowSettings.ShowEmptyRows = True
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.UltraGrid1.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.UltraGrid1.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.UltraGrid1.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.UltraGrid1.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.UltraGrid1.DisplayLayout.MaxColScrollRegions = 1
        Me.UltraGrid1.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UltraGrid1.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.UltraGrid1.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.UltraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.UltraGrid1.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.UltraGrid1.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.UltraGrid1.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.UltraGrid1.DisplayLayout.Override.CellAppearance = Appearance8
        Me.UltraGrid1.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.UltraGrid1.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.UltraGrid1.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance10.TextHAlignAsString = "Left"
        Me.UltraGrid1.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.UltraGrid1.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.UltraGrid1.DisplayLayout.Override.RowAppearance = Appearance11
        Me.UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraGrid1.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.SingleAutoDrag
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.UltraGrid1.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.UltraGrid1.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.UltraGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGrid1.Location = New System.Drawing.Point(243, 0)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(695, 262)
        Me.UltraGrid1.TabIndex = 22
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Location = New System.Drawing.Point(239, 0)
        Me.Splitter3.MinSize = 214
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(4, 262)
        Me.Splitter3.TabIndex = 21
        Me.Splitter3.TabStop = False
        '
        'pnlHistories
        '
        Me.pnlHistories.Controls.Add(Me.lvwHistory)
        Me.pnlHistories.Controls.Add(Me.pnlLoading)
        Me.pnlHistories.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlHistories.Location = New System.Drawing.Point(0, 0)
        Me.pnlHistories.Name = "pnlHistories"
        Me.pnlHistories.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlHistories.Size = New System.Drawing.Size(239, 262)
        Me.pnlHistories.TabIndex = 9
        '
        'lvwHistory
        '
        Me.lvwHistory.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.lvwHistory.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7, Me.colHeadCount, Me.ColumnHeader8})
        Me.lvwHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwHistory.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwHistory.FullRowSelect = True
        Me.lvwHistory.HideSelection = False
        Me.lvwHistory.Location = New System.Drawing.Point(1, 1)
        Me.lvwHistory.Name = "lvwHistory"
        Me.lvwHistory.Size = New System.Drawing.Size(237, 228)
        Me.lvwHistory.TabIndex = 28
        Me.lvwHistory.UseCompatibleStateImageBehavior = False
        Me.lvwHistory.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "CTLL_TIME_262"
        Me.ColumnHeader7.Width = 107
        '
        'colHeadCount
        '
        Me.colHeadCount.Text = "FRMC_ERRORS_293"
        Me.colHeadCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colHeadCount.Width = 55
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "FRMC_NAME_294"
        Me.ColumnHeader8.Width = 166
        '
        'pnlLoading
        '
        Me.pnlLoading.Controls.Add(Me.ProgressBar1)
        Me.pnlLoading.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLoading.Location = New System.Drawing.Point(1, 229)
        Me.pnlLoading.Name = "pnlLoading"
        Me.pnlLoading.Size = New System.Drawing.Size(237, 32)
        Me.pnlLoading.TabIndex = 27
        Me.pnlLoading.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(7, 5)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(223, 23)
        Me.ProgressBar1.TabIndex = 0
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblSummary)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(938, 40)
        Me.pnlTop.TabIndex = 12
        '
        'lblSummary
        '
        Me.lblSummary.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblSummary.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSummary.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSummary.Location = New System.Drawing.Point(0, 20)
        Me.lblSummary.Name = "lblSummary"
        Me.lblSummary.Size = New System.Drawing.Size(938, 20)
        Me.lblSummary.TabIndex = 19
        Me.lblSummary.Text = "FRMC_TRANSMI_295"
        Me.lblSummary.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'imgListHistory
        '
        Me.imgListHistory.ImageStream = CType(resources.GetObject("imgListHistory.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListHistory.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListHistory.Images.SetKeyName(0, "")
        Me.imgListHistory.Images.SetKeyName(1, "")
        Me.imgListHistory.Images.SetKeyName(2, "")
        Me.imgListHistory.Images.SetKeyName(3, "")
        Me.imgListHistory.Images.SetKeyName(4, "")
        Me.imgListHistory.Images.SetKeyName(5, "")
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnSiCiCommLog)
        Me.pnlBottom.Controls.Add(Me.btnViewAccCommLog)
        Me.pnlBottom.Controls.Add(Me.btnPurgeRange)
        Me.pnlBottom.Controls.Add(Me.btnExport)
        Me.pnlBottom.Controls.Add(Me.btnPrint)
        Me.pnlBottom.Controls.Add(Me.Splitter2)
        Me.pnlBottom.Controls.Add(Me.pnlDate)
        Me.pnlBottom.Controls.Add(Me.btnOkay)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 506)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(939, 32)
        Me.pnlBottom.TabIndex = 11
        '
        'btnSiCiCommLog
        '
        Me.btnSiCiCommLog.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSiCiCommLog.Location = New System.Drawing.Point(333, 0)
        Me.btnSiCiCommLog.Name = "btnSiCiCommLog"
        Me.btnSiCiCommLog.Size = New System.Drawing.Size(61, 32)
        Me.btnSiCiCommLog.TabIndex = 36
        Me.btnSiCiCommLog.Text = "FRMC_SICILOG_2060"
        Me.ToolTip1.SetToolTip(Me.btnSiCiCommLog, "FRMC_VIEWCOM_296")
        Me.btnSiCiCommLog.UseVisualStyleBackColor = True
        '
        'btnViewAccCommLog
        '
        Me.btnViewAccCommLog.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnViewAccCommLog.Location = New System.Drawing.Point(273, 0)
        Me.btnViewAccCommLog.Name = "btnViewAccCommLog"
        Me.btnViewAccCommLog.Size = New System.Drawing.Size(60, 32)
        Me.btnViewAccCommLog.TabIndex = 35
        Me.btnViewAccCommLog.Text = "CTLL_ACCLOG_266"
        Me.ToolTip1.SetToolTip(Me.btnViewAccCommLog, "FRMC_VIEWCOM_296")
        Me.btnViewAccCommLog.UseVisualStyleBackColor = True
        '
        'btnPurgeRange
        '
        Me.btnPurgeRange.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnPurgeRange.Image = CType(resources.GetObject("btnPurgeRange.Image"), System.Drawing.Image)
        Me.btnPurgeRange.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPurgeRange.Location = New System.Drawing.Point(172, 0)
        Me.btnPurgeRange.Name = "btnPurgeRange"
        Me.btnPurgeRange.Size = New System.Drawing.Size(101, 32)
        Me.btnPurgeRange.TabIndex = 34
        Me.btnPurgeRange.Text = "FRMC_PURGERE_297"
        Me.btnPurgeRange.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'btnExport
        '
        Me.btnExport.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnExport.Image = CType(resources.GetObject("btnExport.Image"), System.Drawing.Image)
        Me.btnExport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExport.Location = New System.Drawing.Point(726, 0)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(113, 32)
        Me.btnExport.TabIndex = 33
        Me.btnExport.Text = "CTLL_EXPORT_268"
        '
        'btnPrint
        '
        Me.btnPrint.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPrint.Location = New System.Drawing.Point(839, 0)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(49, 32)
        Me.btnPrint.TabIndex = 32
        Me.btnPrint.Text = "CTLL_PRINT_264"
        Me.ToolTip1.SetToolTip(Me.btnPrint, "FRMC_PRINTCO_298")
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(169, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 32)
        Me.Splitter2.TabIndex = 21
        Me.Splitter2.TabStop = False
        '
        'pnlDate
        '
        Me.pnlDate.Controls.Add(Me.DateTimePicker1)
        Me.pnlDate.Controls.Add(Me.lblReportDate)
        Me.pnlDate.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlDate.Location = New System.Drawing.Point(0, 0)
        Me.pnlDate.Name = "pnlDate"
        Me.pnlDate.Size = New System.Drawing.Size(169, 32)
        Me.pnlDate.TabIndex = 19
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateTimePicker1.Location = New System.Drawing.Point(64, 6)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(102, 21)
        Me.DateTimePicker1.TabIndex = 22
        '
        'lblReportDate
        '
        Me.lblReportDate.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblReportDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportDate.Location = New System.Drawing.Point(0, 0)
        Me.lblReportDate.Name = "lblReportDate"
        Me.lblReportDate.Size = New System.Drawing.Size(58, 32)
        Me.lblReportDate.TabIndex = 1
        Me.lblReportDate.Text = "FRMC_REPORTD_299"
        Me.lblReportDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOkay
        '
        Me.btnOkay.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOkay.Location = New System.Drawing.Point(888, 0)
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.Size = New System.Drawing.Size(51, 32)
        Me.btnOkay.TabIndex = 4
        Me.btnOkay.Text = "FRMA_OK_150"
        '
        'frmComHistory
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(939, 538)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlAll)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmComHistory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FRMC_COMMUNI_300"
        Me.pnlSummary.ResumeLayout(False)
        Me.pnlFailureSummary.ResumeLayout(False)
        Me.pnlCommSummary.ResumeLayout(False)
        Me.pnlAll.ResumeLayout(False)
        Me.pnlMiddle.ResumeLayout(False)
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHistories.ResumeLayout(False)
        Me.pnlLoading.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlDate.ResumeLayout(False)
        Me.pnlDate.PerformLayout()
        CType(Me.DateTimePicker1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
