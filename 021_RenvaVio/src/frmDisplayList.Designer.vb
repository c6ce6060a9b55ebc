Partial Class frmDisplayList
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
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlBottomLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lvwInformation As System.Windows.Forms.ListView
    Friend WithEvents chSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents chController As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStation As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStarttime As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDuration As System.Windows.Forms.ColumnHeader
    Friend WithEvents chProgram As System.Windows.Forms.ColumnHeader
    Friend WithEvents chTotalflow As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlIrrigationSummary As System.Windows.Forms.Panel
    Friend WithEvents pnlAlarmSummary As System.Windows.Forms.Panel
    Friend WithEvents pnlNonWaterWindowSummary As System.Windows.Forms.Panel
    Friend WithEvents lblTotalEvents As System.Windows.Forms.Label
    Friend WithEvents lblIrrEventCount As System.Windows.Forms.Label
    Friend WithEvents lblTotalFlow As System.Windows.Forms.Label
    Friend WithEvents lblTotalFlowValue As System.Windows.Forms.Label
    Friend WithEvents lblAlarmCount As System.Windows.Forms.Label
    Friend WithEvents lblTotalNonWaterWindows As System.Windows.Forms.Label
    Friend WithEvents lblTotalAlarms As System.Windows.Forms.Label
    Friend WithEvents lblTotalNonWaterWindowCount As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomRight As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblReportDate As System.Windows.Forms.Label
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents lblReportDateValue As System.Windows.Forms.Label
    Friend WithEvents lblFlowUnits As System.Windows.Forms.Label
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents CtlUltraReportPrinter1 As GenericCommManager.ctlUltraReportPrinter
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisplayList))
        Me.pnlBottomLeft = New System.Windows.Forms.Panel
        Me.pnlIrrigationSummary = New System.Windows.Forms.Panel
        Me.lblFlowUnits = New System.Windows.Forms.Label
        Me.lblIrrEventCount = New System.Windows.Forms.Label
        Me.lblTotalEvents = New System.Windows.Forms.Label
        Me.lblTotalFlow = New System.Windows.Forms.Label
        Me.lblTotalFlowValue = New System.Windows.Forms.Label
        Me.pnlAlarmSummary = New System.Windows.Forms.Panel
        Me.lblAlarmCount = New System.Windows.Forms.Label
        Me.lblTotalAlarms = New System.Windows.Forms.Label
        Me.pnlNonWaterWindowSummary = New System.Windows.Forms.Panel
        Me.lblTotalNonWaterWindowCount = New System.Windows.Forms.Label
        Me.lblTotalNonWaterWindows = New System.Windows.Forms.Label
        Me.pnlHeader = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblReportDateValue = New System.Windows.Forms.Label
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.lblReportDate = New System.Windows.Forms.Label
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlBottomRight = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.lvwInformation = New System.Windows.Forms.ListView
        Me.chSite = New System.Windows.Forms.ColumnHeader
        Me.chController = New System.Windows.Forms.ColumnHeader
        Me.chStation = New System.Windows.Forms.ColumnHeader
        Me.chDate = New System.Windows.Forms.ColumnHeader
        Me.chStarttime = New System.Windows.Forms.ColumnHeader
        Me.chDuration = New System.Windows.Forms.ColumnHeader
        Me.chProgram = New System.Windows.Forms.ColumnHeader
        Me.chTotalflow = New System.Windows.Forms.ColumnHeader
        Me.CtlUltraReportPrinter1 = New GenericCommManager.ctlUltraReportPrinter
        Me.pnlBottomLeft.SuspendLayout()
        Me.pnlIrrigationSummary.SuspendLayout()
        Me.pnlAlarmSummary.SuspendLayout()
        Me.pnlNonWaterWindowSummary.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlBottomRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottomLeft
        '
        Me.pnlBottomLeft.Controls.Add(Me.pnlIrrigationSummary)
        Me.pnlBottomLeft.Controls.Add(Me.pnlAlarmSummary)
        Me.pnlBottomLeft.Controls.Add(Me.pnlNonWaterWindowSummary)
        Me.pnlBottomLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBottomLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlBottomLeft.Name = "pnlBottomLeft"
        Me.pnlBottomLeft.Size = New System.Drawing.Size(400, 40)
        Me.pnlBottomLeft.TabIndex = 4
        '
        'pnlIrrigationSummary
        '
        Me.pnlIrrigationSummary.Controls.Add(Me.lblFlowUnits)
        Me.pnlIrrigationSummary.Controls.Add(Me.lblIrrEventCount)
        Me.pnlIrrigationSummary.Controls.Add(Me.lblTotalEvents)
        Me.pnlIrrigationSummary.Controls.Add(Me.lblTotalFlow)
        Me.pnlIrrigationSummary.Controls.Add(Me.lblTotalFlowValue)
        Me.pnlIrrigationSummary.Location = New System.Drawing.Point(4, 5)
        Me.pnlIrrigationSummary.Name = "pnlIrrigationSummary"
        Me.pnlIrrigationSummary.Size = New System.Drawing.Size(460, 32)
        Me.pnlIrrigationSummary.TabIndex = 0
        '
        'lblFlowUnits
        '
        Me.lblFlowUnits.Location = New System.Drawing.Point(336, 8)
        Me.lblFlowUnits.Name = "lblFlowUnits"
        Me.lblFlowUnits.Size = New System.Drawing.Size(56, 20)
        Me.lblFlowUnits.TabIndex = 2
        Me.lblFlowUnits.Text = GenericCommManager.I18n.GetString("FRMD_UNITS_1778")
        Me.lblFlowUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIrrEventCount
        '
        Me.lblIrrEventCount.BackColor = System.Drawing.Color.White
        Me.lblIrrEventCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIrrEventCount.Location = New System.Drawing.Point(88, 6)
        Me.lblIrrEventCount.Name = "lblIrrEventCount"
        Me.lblIrrEventCount.Size = New System.Drawing.Size(64, 18)
        Me.lblIrrEventCount.TabIndex = 1
        Me.lblIrrEventCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTotalEvents
        '
        Me.lblTotalEvents.AutoSize = True
        Me.lblTotalEvents.Location = New System.Drawing.Point(8, 8)
        Me.lblTotalEvents.Name = "lblTotalEvents"
        Me.lblTotalEvents.Size = New System.Drawing.Size(70, 13)
        Me.lblTotalEvents.TabIndex = 0
        Me.lblTotalEvents.Text = GenericCommManager.I18n.GetString("FRMD_TOTALEV_1779")
        '
        'lblTotalFlow
        '
        Me.lblTotalFlow.AutoSize = True
        Me.lblTotalFlow.Location = New System.Drawing.Point(168, 8)
        Me.lblTotalFlow.Name = "lblTotalFlow"
        Me.lblTotalFlow.Size = New System.Drawing.Size(59, 13)
        Me.lblTotalFlow.TabIndex = 0
        Me.lblTotalFlow.Text = GenericCommManager.I18n.GetString("FRMD_TOTALFL_1780")
        '
        'lblTotalFlowValue
        '
        Me.lblTotalFlowValue.BackColor = System.Drawing.Color.White
        Me.lblTotalFlowValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotalFlowValue.Location = New System.Drawing.Point(232, 6)
        Me.lblTotalFlowValue.Name = "lblTotalFlowValue"
        Me.lblTotalFlowValue.Size = New System.Drawing.Size(96, 18)
        Me.lblTotalFlowValue.TabIndex = 1
        Me.lblTotalFlowValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlAlarmSummary
        '
        Me.pnlAlarmSummary.Controls.Add(Me.lblAlarmCount)
        Me.pnlAlarmSummary.Controls.Add(Me.lblTotalAlarms)
        Me.pnlAlarmSummary.Location = New System.Drawing.Point(208, 8)
        Me.pnlAlarmSummary.Name = "pnlAlarmSummary"
        Me.pnlAlarmSummary.Size = New System.Drawing.Size(216, 32)
        Me.pnlAlarmSummary.TabIndex = 0
        '
        'lblAlarmCount
        '
        Me.lblAlarmCount.BackColor = System.Drawing.Color.White
        Me.lblAlarmCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAlarmCount.Location = New System.Drawing.Point(92, 7)
        Me.lblAlarmCount.Name = "lblAlarmCount"
        Me.lblAlarmCount.Size = New System.Drawing.Size(96, 18)
        Me.lblAlarmCount.TabIndex = 3
        '
        'lblTotalAlarms
        '
        Me.lblTotalAlarms.AutoSize = True
        Me.lblTotalAlarms.Location = New System.Drawing.Point(4, 9)
        Me.lblTotalAlarms.Name = "lblTotalAlarms"
        Me.lblTotalAlarms.Size = New System.Drawing.Size(68, 13)
        Me.lblTotalAlarms.TabIndex = 2
        Me.lblTotalAlarms.Text = GenericCommManager.I18n.GetString("FRMD_TOTALAL_1781")
        '
        'pnlNonWaterWindowSummary
        '
        Me.pnlNonWaterWindowSummary.Controls.Add(Me.lblTotalNonWaterWindowCount)
        Me.pnlNonWaterWindowSummary.Controls.Add(Me.lblTotalNonWaterWindows)
        Me.pnlNonWaterWindowSummary.Location = New System.Drawing.Point(232, 8)
        Me.pnlNonWaterWindowSummary.Name = "pnlNonWaterWindowSummary"
        Me.pnlNonWaterWindowSummary.Size = New System.Drawing.Size(232, 32)
        Me.pnlNonWaterWindowSummary.TabIndex = 0
        '
        'lblTotalNonWaterWindowCount
        '
        Me.lblTotalNonWaterWindowCount.BackColor = System.Drawing.Color.White
        Me.lblTotalNonWaterWindowCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotalNonWaterWindowCount.Location = New System.Drawing.Point(168, 8)
        Me.lblTotalNonWaterWindowCount.Name = "lblTotalNonWaterWindowCount"
        Me.lblTotalNonWaterWindowCount.Size = New System.Drawing.Size(96, 18)
        Me.lblTotalNonWaterWindowCount.TabIndex = 5
        Me.lblTotalNonWaterWindowCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTotalNonWaterWindows
        '
        Me.lblTotalNonWaterWindows.AutoSize = True
        Me.lblTotalNonWaterWindows.Location = New System.Drawing.Point(12, 9)
        Me.lblTotalNonWaterWindows.Name = "lblTotalNonWaterWindows"
        Me.lblTotalNonWaterWindows.Size = New System.Drawing.Size(136, 13)
        Me.lblTotalNonWaterWindows.TabIndex = 4
        Me.lblTotalNonWaterWindows.Text = GenericCommManager.I18n.GetString("FRMD_TOTALNO_1782")
        '
        'pnlHeader
        '
        Me.pnlHeader.Controls.Add(Me.Splitter2)
        Me.pnlHeader.Controls.Add(Me.Panel1)
        Me.pnlHeader.Controls.Add(Me.Splitter3)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(966, 48)
        Me.pnlHeader.TabIndex = 6
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 14)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(966, 5)
        Me.Splitter2.TabIndex = 23
        Me.Splitter2.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblReportDateValue)
        Me.Panel1.Controls.Add(Me.Splitter4)
        Me.Panel1.Controls.Add(Me.lblReportDate)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(966, 24)
        Me.Panel1.TabIndex = 22
        '
        'lblReportDateValue
        '
        Me.lblReportDateValue.BackColor = System.Drawing.Color.Honeydew
        Me.lblReportDateValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblReportDateValue.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportDateValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportDateValue.Location = New System.Drawing.Point(157, 0)
        Me.lblReportDateValue.Name = "lblReportDateValue"
        Me.lblReportDateValue.Size = New System.Drawing.Size(809, 24)
        Me.lblReportDateValue.TabIndex = 21
        Me.lblReportDateValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Location = New System.Drawing.Point(152, 0)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(5, 24)
        Me.Splitter4.TabIndex = 20
        Me.Splitter4.TabStop = False
        '
        'lblReportDate
        '
        Me.lblReportDate.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblReportDate.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblReportDate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReportDate.Location = New System.Drawing.Point(0, 0)
        Me.lblReportDate.Name = "lblReportDate"
        Me.lblReportDate.Size = New System.Drawing.Size(152, 24)
        Me.lblReportDate.TabIndex = 19
        Me.lblReportDate.Text = GenericCommManager.I18n.GetString("FRMC_REPORTD_299")
        Me.lblReportDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(0, 43)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(966, 5)
        Me.Splitter3.TabIndex = 21
        Me.Splitter3.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.pnlBottomRight)
        Me.pnlBottom.Controls.Add(Me.Splitter1)
        Me.pnlBottom.Controls.Add(Me.pnlBottomLeft)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 365)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(966, 40)
        Me.pnlBottom.TabIndex = 7
        '
        'pnlBottomRight
        '
        Me.pnlBottomRight.Controls.Add(Me.btnOK)
        Me.pnlBottomRight.Controls.Add(Me.btnPrint)
        Me.pnlBottomRight.Controls.Add(Me.btnDelete)
        Me.pnlBottomRight.Controls.Add(Me.btnCancel)
        Me.pnlBottomRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottomRight.Location = New System.Drawing.Point(405, 0)
        Me.pnlBottomRight.Name = "pnlBottomRight"
        Me.pnlBottomRight.Size = New System.Drawing.Size(561, 40)
        Me.pnlBottomRight.TabIndex = 7
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(202, 10)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(88, 23)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = GenericCommManager.I18n.GetString("ALAR_DELETE_836")
        Me.btnDelete.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(290, 10)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(470, 9)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(382, 9)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(88, 24)
        Me.btnPrint.TabIndex = 2
        Me.btnPrint.Text = GenericCommManager.I18n.GetString("CTLL_PRINT_264")
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(400, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 40)
        Me.Splitter1.TabIndex = 6
        Me.Splitter1.TabStop = False
        '
        'lvwInformation
        '
        Me.lvwInformation.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chSite, Me.chController, Me.chStation, Me.chDate, Me.chStarttime, Me.chDuration, Me.chProgram, Me.chTotalflow})
        Me.lvwInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwInformation.HideSelection = False
        Me.lvwInformation.Location = New System.Drawing.Point(0, 48)
        Me.lvwInformation.Name = "lvwInformation"
        Me.lvwInformation.Size = New System.Drawing.Size(966, 317)
        Me.lvwInformation.TabIndex = 8
        Me.lvwInformation.UseCompatibleStateImageBehavior = False
        Me.lvwInformation.View = System.Windows.Forms.View.Details
        '
        'chSite
        '
        Me.chSite.Text = GenericCommManager.I18n.GetString("CTLL_SITE_271")
        Me.chSite.Width = 100
        '
        'chController
        '
        Me.chController.Text = GenericCommManager.I18n.GetString("CTLL_CONTROL_272")
        Me.chController.Width = 100
        '
        'chStation
        '
        Me.chStation.Text = GenericCommManager.I18n.GetString("FRMA_STATION_871")
        Me.chStation.Width = 100
        '
        'chDate
        '
        Me.chDate.Text = GenericCommManager.I18n.GetString("CTLA_DATE_1266")
        Me.chDate.Width = 100
        '
        'chStarttime
        '
        Me.chStarttime.Text = GenericCommManager.I18n.GetString("FORM_STARTTI_62")
        Me.chStarttime.Width = 100
        '
        'chDuration
        '
        Me.chDuration.Text = GenericCommManager.I18n.GetString("FRMD_DURATIO_1784")
        Me.chDuration.Width = 100
        '
        'chProgram
        '
        Me.chProgram.Text = GenericCommManager.I18n.GetString("CTLA_PROGRAM_1213")
        Me.chProgram.Width = 100
        '
        'chTotalflow
        '
        Me.chTotalflow.Text = GenericCommManager.I18n.GetString("FRMD_TOTALFL_1785")
        Me.chTotalflow.Width = 100
        '
        'CtlUltraReportPrinter1
        '
        Me.CtlUltraReportPrinter1.Location = New System.Drawing.Point(0, 0)
        Me.CtlUltraReportPrinter1.Margins = New Integer() {20, 20, 20, 20}
        Me.CtlUltraReportPrinter1.Name = "CtlUltraReportPrinter1"
        Me.CtlUltraReportPrinter1.ReportWidth = 0
        Me.CtlUltraReportPrinter1.Size = New System.Drawing.Size(464, 408)
        Me.CtlUltraReportPrinter1.TabIndex = 9
        Me.CtlUltraReportPrinter1.Visible = False
        '
        'frmDisplayList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(966, 405)
        Me.Controls.Add(Me.lvwInformation)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.CtlUltraReportPrinter1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(728, 400)
        Me.Name = "frmDisplayList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GenericCommManager.I18n.GetString("FRMC_EVENTIN_310")
        Me.pnlBottomLeft.ResumeLayout(False)
        Me.pnlIrrigationSummary.ResumeLayout(False)
        Me.pnlIrrigationSummary.PerformLayout()
        Me.pnlAlarmSummary.ResumeLayout(False)
        Me.pnlAlarmSummary.PerformLayout()
        Me.pnlNonWaterWindowSummary.ResumeLayout(False)
        Me.pnlNonWaterWindowSummary.PerformLayout()
        Me.pnlHeader.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottomRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
