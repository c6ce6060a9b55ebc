<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlStationActivity
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.trViewSystem = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.CtlNoDataToDisplay1 = New RenvaVio.ctlNoDataToDisplay()
        Me.grdStationActivity = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.Splitter8 = New System.Windows.Forms.Splitter()
        Me.pnlDatesContainer = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtStart = New System.Windows.Forms.DateTimePicker()
        Me.dtEnd = New System.Windows.Forms.DateTimePicker()
        Me.pnlApply = New System.Windows.Forms.Panel()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.lblDates = New System.Windows.Forms.Label()
        Me.CtlUltraReportPrinter1 = New GenericCommManager.ctlUltraReportPrinter()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.trViewSystem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdStationActivity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDatesContainer.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlApply.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.trViewSystem)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.CtlUltraReportPrinter1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.CtlNoDataToDisplay1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdStationActivity)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Splitter8)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlDatesContainer)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(1)
        Me.SplitContainer1.Size = New System.Drawing.Size(912, 626)
        Me.SplitContainer1.SplitterDistance = 167
        Me.SplitContainer1.TabIndex = 0
        '
        'trViewSystem
        '
        Me.trViewSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trViewSystem.HideSelection = False
        Me.trViewSystem.Location = New System.Drawing.Point(1, 1)
        Me.trViewSystem.Name = "trViewSystem"
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Single
        Me.trViewSystem.Override = Override1
        Me.trViewSystem.Size = New System.Drawing.Size(165, 624)
        Me.trViewSystem.TabIndex = 0
        '
        'CtlNoDataToDisplay1
        '
        Me.CtlNoDataToDisplay1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CtlNoDataToDisplay1.Location = New System.Drawing.Point(249, 229)
        Me.CtlNoDataToDisplay1.Name = "CtlNoDataToDisplay1"
        Me.CtlNoDataToDisplay1.Size = New System.Drawing.Size(222, 65)
        Me.CtlNoDataToDisplay1.TabIndex = 47
        '
        'grdStationActivity
        '
        Appearance9.BackColor = System.Drawing.SystemColors.Window
        Appearance9.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.grdStationActivity.DisplayLayout.Appearance = Appearance9
        Me.grdStationActivity.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grdStationActivity.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance1.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance1.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance1.BorderColor = System.Drawing.SystemColors.Window
        Me.grdStationActivity.DisplayLayout.GroupByBox.Appearance = Appearance1
        Appearance2.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdStationActivity.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance2
        Me.grdStationActivity.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance3.BackColor2 = System.Drawing.SystemColors.Control
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdStationActivity.DisplayLayout.GroupByBox.PromptAppearance = Appearance3
        Me.grdStationActivity.DisplayLayout.MaxColScrollRegions = 1
        Me.grdStationActivity.DisplayLayout.MaxRowScrollRegions = 1
        Appearance4.BackColor = System.Drawing.SystemColors.Window
        Appearance4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grdStationActivity.DisplayLayout.Override.ActiveCellAppearance = Appearance4
        Appearance5.BackColor = System.Drawing.SystemColors.Highlight
        Appearance5.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.grdStationActivity.DisplayLayout.Override.ActiveRowAppearance = Appearance5
        Me.grdStationActivity.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.grdStationActivity.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free
        Me.grdStationActivity.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdStationActivity.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdStationActivity.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.grdStationActivity.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance6.BackColor = System.Drawing.SystemColors.Window
        Me.grdStationActivity.DisplayLayout.Override.CardAreaAppearance = Appearance6
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Appearance11.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.grdStationActivity.DisplayLayout.Override.CellAppearance = Appearance11
        Me.grdStationActivity.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.grdStationActivity.DisplayLayout.Override.CellPadding = 0
        Me.grdStationActivity.DisplayLayout.Override.ColumnSizingArea = Infragistics.Win.UltraWinGrid.ColumnSizingArea.EntireColumn
        Appearance7.BackColor = System.Drawing.SystemColors.Control
        Appearance7.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance7.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance7.BorderColor = System.Drawing.SystemColors.Window
        Me.grdStationActivity.DisplayLayout.Override.GroupByRowAppearance = Appearance7
        Appearance8.TextHAlignAsString = "Left"
        Me.grdStationActivity.DisplayLayout.Override.HeaderAppearance = Appearance8
        Me.grdStationActivity.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.grdStationActivity.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance10.BackColor = System.Drawing.SystemColors.Window
        Appearance10.BorderColor = System.Drawing.Color.Silver
        Me.grdStationActivity.DisplayLayout.Override.RowAppearance = Appearance10
        Me.grdStationActivity.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdStationActivity.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.grdStationActivity.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.grdStationActivity.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.grdStationActivity.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.grdStationActivity.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.grdStationActivity.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.grdStationActivity.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.grdStationActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStationActivity.Location = New System.Drawing.Point(1, 1)
        Me.grdStationActivity.Name = "grdStationActivity"
        Me.grdStationActivity.Size = New System.Drawing.Size(739, 524)
        Me.grdStationActivity.TabIndex = 46
        '
        'Splitter8
        '
        Me.Splitter8.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter8.Enabled = False
        Me.Splitter8.Location = New System.Drawing.Point(1, 525)
        Me.Splitter8.Name = "Splitter8"
        Me.Splitter8.Size = New System.Drawing.Size(739, 5)
        Me.Splitter8.TabIndex = 45
        Me.Splitter8.TabStop = False
        '
        'pnlDatesContainer
        '
        Me.pnlDatesContainer.Controls.Add(Me.Panel1)
        Me.pnlDatesContainer.Controls.Add(Me.pnlApply)
        Me.pnlDatesContainer.Controls.Add(Me.lblDates)
        Me.pnlDatesContainer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDatesContainer.Location = New System.Drawing.Point(1, 530)
        Me.pnlDatesContainer.Name = "pnlDatesContainer"
        Me.pnlDatesContainer.Size = New System.Drawing.Size(739, 95)
        Me.pnlDatesContainer.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.dtStart)
        Me.Panel1.Controls.Add(Me.dtEnd)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 18)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(588, 77)
        Me.Panel1.TabIndex = 48
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(50, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(122, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "CTLR_START_1636"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(309, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(107, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "CTLR_END_1635"
        '
        'dtStart
        '
        Me.dtStart.Location = New System.Drawing.Point(90, 29)
        Me.dtStart.Name = "dtStart"
        Me.dtStart.Size = New System.Drawing.Size(195, 20)
        Me.dtStart.TabIndex = 1
        '
        'dtEnd
        '
        Me.dtEnd.Location = New System.Drawing.Point(344, 29)
        Me.dtEnd.Name = "dtEnd"
        Me.dtEnd.Size = New System.Drawing.Size(195, 20)
        Me.dtEnd.TabIndex = 1
        '
        'pnlApply
        '
        Me.pnlApply.Controls.Add(Me.btnPrint)
        Me.pnlApply.Controls.Add(Me.btnExport)
        Me.pnlApply.Controls.Add(Me.btnUpdate)
        Me.pnlApply.Controls.Add(Me.Splitter1)
        Me.pnlApply.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlApply.Location = New System.Drawing.Point(588, 18)
        Me.pnlApply.Name = "pnlApply"
        Me.pnlApply.Size = New System.Drawing.Size(151, 77)
        Me.pnlApply.TabIndex = 47
        '
        'btnPrint
        '
        Me.btnPrint.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrint.Location = New System.Drawing.Point(5, 2)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(146, 25)
        Me.btnPrint.TabIndex = 49
        Me.btnPrint.Text = "CTLL_PRINT_264"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExport.Location = New System.Drawing.Point(5, 27)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(146, 25)
        Me.btnExport.TabIndex = 48
        Me.btnExport.Text = "CTLL_EXPORT_268"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdate.Location = New System.Drawing.Point(5, 52)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(146, 25)
        Me.btnUpdate.TabIndex = 47
        Me.btnUpdate.Text = "CTLS_REFRESH_1678"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 77)
        Me.Splitter1.TabIndex = 46
        Me.Splitter1.TabStop = False
        '
        'lblDates
        '
        Me.lblDates.BackColor = System.Drawing.Color.LightGray
        Me.lblDates.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDates.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDates.Location = New System.Drawing.Point(0, 0)
        Me.lblDates.Name = "lblDates"
        Me.lblDates.Size = New System.Drawing.Size(739, 18)
        Me.lblDates.TabIndex = 0
        Me.lblDates.Text = "CTLS_REPORTD_1679"
        Me.lblDates.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CtlUltraReportPrinter1
        '
        Me.CtlUltraReportPrinter1.Location = New System.Drawing.Point(17, 16)
        Me.CtlUltraReportPrinter1.Margins = New Integer() {20, 20, 20, 20}
        Me.CtlUltraReportPrinter1.Name = "CtlUltraReportPrinter1"
        Me.CtlUltraReportPrinter1.ReportWidth = 0
        Me.CtlUltraReportPrinter1.Size = New System.Drawing.Size(260, 182)
        Me.CtlUltraReportPrinter1.TabIndex = 1
        Me.CtlUltraReportPrinter1.Visible = False
        '
        'ctlStationActivity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ctlStationActivity"
        Me.Size = New System.Drawing.Size(912, 626)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.trViewSystem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdStationActivity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDatesContainer.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlApply.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents trViewSystem As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents pnlDatesContainer As System.Windows.Forms.Panel
    Friend WithEvents Splitter8 As System.Windows.Forms.Splitter
    Friend WithEvents lblDates As System.Windows.Forms.Label
    Friend WithEvents grdStationActivity As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents pnlApply As System.Windows.Forms.Panel
    Friend WithEvents CtlNoDataToDisplay1 As RenvaVio.ctlNoDataToDisplay
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents CtlUltraReportPrinter1 As GenericCommManager.ctlUltraReportPrinter

End Class
