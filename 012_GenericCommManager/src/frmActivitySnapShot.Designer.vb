<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActivitySnapShot
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblLastFlow As System.Windows.Forms.Label
    Friend WithEvents lblLastFlowValue As System.Windows.Forms.Label
    Friend WithEvents pnlToday As System.Windows.Forms.Panel
    Friend WithEvents lblTodayValue As System.Windows.Forms.Label
    Friend WithEvents lblYesterdayValue As System.Windows.Forms.Label
    Friend WithEvents splTopBottom As System.Windows.Forms.Splitter
    Friend WithEvents lblThisWeekValue As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lblThisMonthValue As System.Windows.Forms.Label
    Friend WithEvents lblLastMonthValue As System.Windows.Forms.Label
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents lblThisYearValue As System.Windows.Forms.Label
    Friend WithEvents lblLastYearValue As System.Windows.Forms.Label
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents lblToday As System.Windows.Forms.Label
    Friend WithEvents lblYesterDay As System.Windows.Forms.Label
    Friend WithEvents lblThisWeek As System.Windows.Forms.Label
    Friend WithEvents lblLastWeek As System.Windows.Forms.Label
    Friend WithEvents lblThisMonth As System.Windows.Forms.Label
    Friend WithEvents lblLastMonth As System.Windows.Forms.Label
    Friend WithEvents lblThisYear As System.Windows.Forms.Label
    Friend WithEvents lblLastYear As System.Windows.Forms.Label
    Friend WithEvents lblFlowTotalsHeader As System.Windows.Forms.Label
    Friend WithEvents lblLastWeekValue As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblTimeTaken As System.Windows.Forms.Label
    Friend WithEvents lblTimeTakenValue As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlSelectedObject As System.Windows.Forms.Panel
    Friend WithEvents pnlTotals As System.Windows.Forms.Panel
    Friend WithEvents pnlYear As System.Windows.Forms.Panel
    Friend WithEvents pnlMonth As System.Windows.Forms.Panel
    Friend WithEvents pnlWeek As System.Windows.Forms.Panel
    Friend WithEvents pnlActiveStations As System.Windows.Forms.Panel
    Friend WithEvents lvwActiveStations As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblActiveStations As System.Windows.Forms.Label
    Friend WithEvents lblSelectedControllerHeader As System.Windows.Forms.Label
    Friend WithEvents pnlUnitsAndRate As System.Windows.Forms.Panel
    Friend WithEvents pnlFlowRate As System.Windows.Forms.Panel
    Friend WithEvents lblFlowRateHeader As System.Windows.Forms.Label
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents pnlUnits As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSysUnits As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActivitySnapShot))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlSelectedObject = New System.Windows.Forms.Panel
        Me.lblSelectedControllerHeader = New System.Windows.Forms.Label
        Me.lblTimeTaken = New System.Windows.Forms.Label
        Me.lblTimeTakenValue = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblLastFlow = New System.Windows.Forms.Label
        Me.lblLastFlowValue = New System.Windows.Forms.Label
        Me.pnlUnitsAndRate = New System.Windows.Forms.Panel
        Me.pnlUnits = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSysUnits = New System.Windows.Forms.Label
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnlFlowRate = New System.Windows.Forms.Panel
        Me.lblFlowRateHeader = New System.Windows.Forms.Label
        Me.pnlTotals = New System.Windows.Forms.Panel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlYear = New System.Windows.Forms.Panel
        Me.lblThisYear = New System.Windows.Forms.Label
        Me.lblThisYearValue = New System.Windows.Forms.Label
        Me.lblLastYear = New System.Windows.Forms.Label
        Me.lblLastYearValue = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlMonth = New System.Windows.Forms.Panel
        Me.lblThisMonth = New System.Windows.Forms.Label
        Me.lblThisMonthValue = New System.Windows.Forms.Label
        Me.lblLastMonth = New System.Windows.Forms.Label
        Me.lblLastMonthValue = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlWeek = New System.Windows.Forms.Panel
        Me.lblThisWeek = New System.Windows.Forms.Label
        Me.lblThisWeekValue = New System.Windows.Forms.Label
        Me.lblLastWeek = New System.Windows.Forms.Label
        Me.lblLastWeekValue = New System.Windows.Forms.Label
        Me.splTopBottom = New System.Windows.Forms.Splitter
        Me.pnlToday = New System.Windows.Forms.Panel
        Me.lblFlowTotalsHeader = New System.Windows.Forms.Label
        Me.lblToday = New System.Windows.Forms.Label
        Me.lblTodayValue = New System.Windows.Forms.Label
        Me.lblYesterDay = New System.Windows.Forms.Label
        Me.lblYesterdayValue = New System.Windows.Forms.Label
        Me.pnlActiveStations = New System.Windows.Forms.Panel
        Me.lblActiveStations = New System.Windows.Forms.Label
        Me.lvwActiveStations = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.Panel1.SuspendLayout()
        Me.pnlSelectedObject.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlUnitsAndRate.SuspendLayout()
        Me.pnlUnits.SuspendLayout()
        Me.pnlFlowRate.SuspendLayout()
        Me.pnlTotals.SuspendLayout()
        Me.pnlYear.SuspendLayout()
        Me.pnlMonth.SuspendLayout()
        Me.pnlWeek.SuspendLayout()
        Me.pnlToday.SuspendLayout()
        Me.pnlActiveStations.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlSelectedObject)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(2, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(488, 88)
        Me.Panel1.TabIndex = 0
        '
        'pnlSelectedObject
        '
        Me.pnlSelectedObject.Controls.Add(Me.lblSelectedControllerHeader)
        Me.pnlSelectedObject.Controls.Add(Me.lblTimeTaken)
        Me.pnlSelectedObject.Controls.Add(Me.lblTimeTakenValue)
        Me.pnlSelectedObject.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSelectedObject.Location = New System.Drawing.Point(0, 16)
        Me.pnlSelectedObject.Name = "pnlSelectedObject"
        Me.pnlSelectedObject.Size = New System.Drawing.Size(488, 72)
        Me.pnlSelectedObject.TabIndex = 30
        '
        'lblSelectedControllerHeader
        '
        Me.lblSelectedControllerHeader.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSelectedControllerHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSelectedControllerHeader.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedControllerHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelectedControllerHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblSelectedControllerHeader.Name = "lblSelectedControllerHeader"
        Me.lblSelectedControllerHeader.Size = New System.Drawing.Size(488, 20)
        Me.lblSelectedControllerHeader.TabIndex = 28
        Me.lblSelectedControllerHeader.Text = I18n.GetString("FRML_SELECTE_353")
        Me.lblSelectedControllerHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTimeTaken
        '
        Me.lblTimeTaken.AutoSize = True
        Me.lblTimeTaken.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeTaken.Location = New System.Drawing.Point(64, 38)
        Me.lblTimeTaken.Name = "lblTimeTaken"
        Me.lblTimeTaken.Size = New System.Drawing.Size(66, 13)
        Me.lblTimeTaken.TabIndex = 26
        Me.lblTimeTaken.Text = I18n.GetString("FRML_LASTTIM_354")
        '
        'lblTimeTakenValue
        '
        Me.lblTimeTakenValue.BackColor = System.Drawing.Color.White
        Me.lblTimeTakenValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTimeTakenValue.Location = New System.Drawing.Point(144, 32)
        Me.lblTimeTakenValue.Name = "lblTimeTakenValue"
        Me.lblTimeTakenValue.Size = New System.Drawing.Size(192, 22)
        Me.lblTimeTakenValue.TabIndex = 27
        Me.lblTimeTakenValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(488, 16)
        Me.Panel2.TabIndex = 28
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(2, 591)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(488, 48)
        Me.pnlBottom.TabIndex = 21
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(405, 16)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = I18n.GetString("FRMA_OK_150")
        '
        'lblLastFlow
        '
        Me.lblLastFlow.AutoSize = True
        Me.lblLastFlow.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastFlow.Location = New System.Drawing.Point(88, 35)
        Me.lblLastFlow.Name = "lblLastFlow"
        Me.lblLastFlow.Size = New System.Drawing.Size(96, 13)
        Me.lblLastFlow.TabIndex = 23
        Me.lblLastFlow.Text = I18n.GetString("FRML_LASTFLO_355")
        Me.lblLastFlow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLastFlowValue
        '
        Me.lblLastFlowValue.BackColor = System.Drawing.Color.White
        Me.lblLastFlowValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLastFlowValue.Location = New System.Drawing.Point(184, 32)
        Me.lblLastFlowValue.Name = "lblLastFlowValue"
        Me.lblLastFlowValue.Size = New System.Drawing.Size(120, 22)
        Me.lblLastFlowValue.TabIndex = 24
        Me.lblLastFlowValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlUnitsAndRate
        '
        Me.pnlUnitsAndRate.Controls.Add(Me.pnlUnits)
        Me.pnlUnitsAndRate.Controls.Add(Me.Splitter4)
        Me.pnlUnitsAndRate.Controls.Add(Me.pnlFlowRate)
        Me.pnlUnitsAndRate.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUnitsAndRate.Location = New System.Drawing.Point(2, 250)
        Me.pnlUnitsAndRate.Name = "pnlUnitsAndRate"
        Me.pnlUnitsAndRate.Size = New System.Drawing.Size(488, 134)
        Me.pnlUnitsAndRate.TabIndex = 25
        '
        'pnlUnits
        '
        Me.pnlUnits.Controls.Add(Me.Label1)
        Me.pnlUnits.Controls.Add(Me.Label2)
        Me.pnlUnits.Controls.Add(Me.lblSysUnits)
        Me.pnlUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUnits.Location = New System.Drawing.Point(0, 69)
        Me.pnlUnits.Name = "pnlUnits"
        Me.pnlUnits.Size = New System.Drawing.Size(488, 65)
        Me.pnlUnits.TabIndex = 29
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gainsboro
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(488, 20)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = I18n.GetString("FRML_WATERUN_356")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(96, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = I18n.GetString("FRML_CURRENT_357")
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSysUnits
        '
        Me.lblSysUnits.BackColor = System.Drawing.Color.White
        Me.lblSysUnits.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSysUnits.Location = New System.Drawing.Point(184, 32)
        Me.lblSysUnits.Name = "lblSysUnits"
        Me.lblSysUnits.Size = New System.Drawing.Size(120, 22)
        Me.lblSysUnits.TabIndex = 24
        Me.lblSysUnits.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 64)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(488, 5)
        Me.Splitter4.TabIndex = 28
        Me.Splitter4.TabStop = False
        '
        'pnlFlowRate
        '
        Me.pnlFlowRate.Controls.Add(Me.lblFlowRateHeader)
        Me.pnlFlowRate.Controls.Add(Me.lblLastFlow)
        Me.pnlFlowRate.Controls.Add(Me.lblLastFlowValue)
        Me.pnlFlowRate.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFlowRate.Location = New System.Drawing.Point(0, 0)
        Me.pnlFlowRate.Name = "pnlFlowRate"
        Me.pnlFlowRate.Size = New System.Drawing.Size(488, 64)
        Me.pnlFlowRate.TabIndex = 26
        '
        'lblFlowRateHeader
        '
        Me.lblFlowRateHeader.BackColor = System.Drawing.Color.Gainsboro
        Me.lblFlowRateHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFlowRateHeader.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFlowRateHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFlowRateHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblFlowRateHeader.Name = "lblFlowRateHeader"
        Me.lblFlowRateHeader.Size = New System.Drawing.Size(488, 20)
        Me.lblFlowRateHeader.TabIndex = 26
        Me.lblFlowRateHeader.Text = I18n.GetString("FRML_FLOWRAT_358")
        Me.lblFlowRateHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlTotals
        '
        Me.pnlTotals.Controls.Add(Me.Splitter3)
        Me.pnlTotals.Controls.Add(Me.pnlYear)
        Me.pnlTotals.Controls.Add(Me.Splitter2)
        Me.pnlTotals.Controls.Add(Me.pnlMonth)
        Me.pnlTotals.Controls.Add(Me.Splitter1)
        Me.pnlTotals.Controls.Add(Me.pnlWeek)
        Me.pnlTotals.Controls.Add(Me.splTopBottom)
        Me.pnlTotals.Controls.Add(Me.pnlToday)
        Me.pnlTotals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTotals.Location = New System.Drawing.Point(2, 384)
        Me.pnlTotals.Name = "pnlTotals"
        Me.pnlTotals.Size = New System.Drawing.Size(488, 207)
        Me.pnlTotals.TabIndex = 28
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(0, 201)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(488, 5)
        Me.Splitter3.TabIndex = 25
        Me.Splitter3.TabStop = False
        '
        'pnlYear
        '
        Me.pnlYear.Controls.Add(Me.lblThisYear)
        Me.pnlYear.Controls.Add(Me.lblThisYearValue)
        Me.pnlYear.Controls.Add(Me.lblLastYear)
        Me.pnlYear.Controls.Add(Me.lblLastYearValue)
        Me.pnlYear.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlYear.Location = New System.Drawing.Point(0, 161)
        Me.pnlYear.Name = "pnlYear"
        Me.pnlYear.Size = New System.Drawing.Size(488, 40)
        Me.pnlYear.TabIndex = 24
        '
        'lblThisYear
        '
        Me.lblThisYear.AutoSize = True
        Me.lblThisYear.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThisYear.Location = New System.Drawing.Point(13, 16)
        Me.lblThisYear.Name = "lblThisYear"
        Me.lblThisYear.Size = New System.Drawing.Size(87, 13)
        Me.lblThisYear.TabIndex = 23
        Me.lblThisYear.Text = I18n.GetString("FRML_YEARTOD_359")
        '
        'lblThisYearValue
        '
        Me.lblThisYearValue.BackColor = System.Drawing.Color.White
        Me.lblThisYearValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblThisYearValue.Location = New System.Drawing.Point(120, 8)
        Me.lblThisYearValue.Name = "lblThisYearValue"
        Me.lblThisYearValue.Size = New System.Drawing.Size(112, 22)
        Me.lblThisYearValue.TabIndex = 24
        Me.lblThisYearValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLastYear
        '
        Me.lblLastYear.AutoSize = True
        Me.lblLastYear.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastYear.Location = New System.Drawing.Point(248, 16)
        Me.lblLastYear.Name = "lblLastYear"
        Me.lblLastYear.Size = New System.Drawing.Size(65, 13)
        Me.lblLastYear.TabIndex = 23
        Me.lblLastYear.Text = I18n.GetString("CTLC_LASTYEA_245")
        '
        'lblLastYearValue
        '
        Me.lblLastYearValue.BackColor = System.Drawing.Color.White
        Me.lblLastYearValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLastYearValue.Location = New System.Drawing.Point(320, 8)
        Me.lblLastYearValue.Name = "lblLastYearValue"
        Me.lblLastYearValue.Size = New System.Drawing.Size(112, 22)
        Me.lblLastYearValue.TabIndex = 24
        Me.lblLastYearValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 156)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(488, 5)
        Me.Splitter2.TabIndex = 23
        Me.Splitter2.TabStop = False
        '
        'pnlMonth
        '
        Me.pnlMonth.Controls.Add(Me.lblThisMonth)
        Me.pnlMonth.Controls.Add(Me.lblThisMonthValue)
        Me.pnlMonth.Controls.Add(Me.lblLastMonth)
        Me.pnlMonth.Controls.Add(Me.lblLastMonthValue)
        Me.pnlMonth.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMonth.Location = New System.Drawing.Point(0, 113)
        Me.pnlMonth.Name = "pnlMonth"
        Me.pnlMonth.Size = New System.Drawing.Size(488, 43)
        Me.pnlMonth.TabIndex = 22
        '
        'lblThisMonth
        '
        Me.lblThisMonth.AutoSize = True
        Me.lblThisMonth.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThisMonth.Location = New System.Drawing.Point(13, 12)
        Me.lblThisMonth.Name = "lblThisMonth"
        Me.lblThisMonth.Size = New System.Drawing.Size(96, 13)
        Me.lblThisMonth.TabIndex = 23
        Me.lblThisMonth.Text = I18n.GetString("FRML_MONTHTO_360")
        '
        'lblThisMonthValue
        '
        Me.lblThisMonthValue.BackColor = System.Drawing.Color.White
        Me.lblThisMonthValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblThisMonthValue.Location = New System.Drawing.Point(120, 9)
        Me.lblThisMonthValue.Name = "lblThisMonthValue"
        Me.lblThisMonthValue.Size = New System.Drawing.Size(112, 22)
        Me.lblThisMonthValue.TabIndex = 24
        Me.lblThisMonthValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLastMonth
        '
        Me.lblLastMonth.AutoSize = True
        Me.lblLastMonth.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastMonth.Location = New System.Drawing.Point(248, 12)
        Me.lblLastMonth.Name = "lblLastMonth"
        Me.lblLastMonth.Size = New System.Drawing.Size(74, 13)
        Me.lblLastMonth.TabIndex = 23
        Me.lblLastMonth.Text = I18n.GetString("CTLC_LASTMON_246")
        '
        'lblLastMonthValue
        '
        Me.lblLastMonthValue.BackColor = System.Drawing.Color.White
        Me.lblLastMonthValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLastMonthValue.Location = New System.Drawing.Point(320, 9)
        Me.lblLastMonthValue.Name = "lblLastMonthValue"
        Me.lblLastMonthValue.Size = New System.Drawing.Size(112, 22)
        Me.lblLastMonthValue.TabIndex = 24
        Me.lblLastMonthValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 108)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(488, 5)
        Me.Splitter1.TabIndex = 8
        Me.Splitter1.TabStop = False
        '
        'pnlWeek
        '
        Me.pnlWeek.Controls.Add(Me.lblThisWeek)
        Me.pnlWeek.Controls.Add(Me.lblThisWeekValue)
        Me.pnlWeek.Controls.Add(Me.lblLastWeek)
        Me.pnlWeek.Controls.Add(Me.lblLastWeekValue)
        Me.pnlWeek.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWeek.Location = New System.Drawing.Point(0, 64)
        Me.pnlWeek.Name = "pnlWeek"
        Me.pnlWeek.Size = New System.Drawing.Size(488, 44)
        Me.pnlWeek.TabIndex = 7
        '
        'lblThisWeek
        '
        Me.lblThisWeek.AutoSize = True
        Me.lblThisWeek.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThisWeek.Location = New System.Drawing.Point(13, 13)
        Me.lblThisWeek.Name = "lblThisWeek"
        Me.lblThisWeek.Size = New System.Drawing.Size(94, 13)
        Me.lblThisWeek.TabIndex = 23
        Me.lblThisWeek.Text = I18n.GetString("FRML_WEEKTOD_361")
        '
        'lblThisWeekValue
        '
        Me.lblThisWeekValue.BackColor = System.Drawing.Color.White
        Me.lblThisWeekValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblThisWeekValue.Location = New System.Drawing.Point(120, 10)
        Me.lblThisWeekValue.Name = "lblThisWeekValue"
        Me.lblThisWeekValue.Size = New System.Drawing.Size(112, 22)
        Me.lblThisWeekValue.TabIndex = 24
        Me.lblThisWeekValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLastWeek
        '
        Me.lblLastWeek.AutoSize = True
        Me.lblLastWeek.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastWeek.Location = New System.Drawing.Point(248, 13)
        Me.lblLastWeek.Name = "lblLastWeek"
        Me.lblLastWeek.Size = New System.Drawing.Size(72, 13)
        Me.lblLastWeek.TabIndex = 23
        Me.lblLastWeek.Text = I18n.GetString("CTLC_LASTWEE_247")
        '
        'lblLastWeekValue
        '
        Me.lblLastWeekValue.BackColor = System.Drawing.Color.White
        Me.lblLastWeekValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLastWeekValue.Location = New System.Drawing.Point(320, 10)
        Me.lblLastWeekValue.Name = "lblLastWeekValue"
        Me.lblLastWeekValue.Size = New System.Drawing.Size(112, 22)
        Me.lblLastWeekValue.TabIndex = 24
        Me.lblLastWeekValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'splTopBottom
        '
        Me.splTopBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splTopBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splTopBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.splTopBottom.Enabled = False
        Me.splTopBottom.Location = New System.Drawing.Point(0, 59)
        Me.splTopBottom.Name = "splTopBottom"
        Me.splTopBottom.Size = New System.Drawing.Size(488, 5)
        Me.splTopBottom.TabIndex = 6
        Me.splTopBottom.TabStop = False
        '
        'pnlToday
        '
        Me.pnlToday.Controls.Add(Me.lblFlowTotalsHeader)
        Me.pnlToday.Controls.Add(Me.lblToday)
        Me.pnlToday.Controls.Add(Me.lblTodayValue)
        Me.pnlToday.Controls.Add(Me.lblYesterDay)
        Me.pnlToday.Controls.Add(Me.lblYesterdayValue)
        Me.pnlToday.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToday.Location = New System.Drawing.Point(0, 0)
        Me.pnlToday.Name = "pnlToday"
        Me.pnlToday.Size = New System.Drawing.Size(488, 59)
        Me.pnlToday.TabIndex = 0
        '
        'lblFlowTotalsHeader
        '
        Me.lblFlowTotalsHeader.BackColor = System.Drawing.Color.Gainsboro
        Me.lblFlowTotalsHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFlowTotalsHeader.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFlowTotalsHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFlowTotalsHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblFlowTotalsHeader.Name = "lblFlowTotalsHeader"
        Me.lblFlowTotalsHeader.Size = New System.Drawing.Size(488, 20)
        Me.lblFlowTotalsHeader.TabIndex = 27
        Me.lblFlowTotalsHeader.Text = I18n.GetString("FRML_FLOWTOT_362")
        Me.lblFlowTotalsHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblToday
        '
        Me.lblToday.AutoSize = True
        Me.lblToday.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToday.Location = New System.Drawing.Point(13, 29)
        Me.lblToday.Name = "lblToday"
        Me.lblToday.Size = New System.Drawing.Size(46, 13)
        Me.lblToday.TabIndex = 23
        Me.lblToday.Text = I18n.GetString("CTLC_TODAY_252")
        '
        'lblTodayValue
        '
        Me.lblTodayValue.BackColor = System.Drawing.Color.White
        Me.lblTodayValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTodayValue.Location = New System.Drawing.Point(120, 29)
        Me.lblTodayValue.Name = "lblTodayValue"
        Me.lblTodayValue.Size = New System.Drawing.Size(112, 22)
        Me.lblTodayValue.TabIndex = 24
        Me.lblTodayValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblYesterDay
        '
        Me.lblYesterDay.AutoSize = True
        Me.lblYesterDay.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYesterDay.Location = New System.Drawing.Point(248, 29)
        Me.lblYesterDay.Name = "lblYesterDay"
        Me.lblYesterDay.Size = New System.Drawing.Size(67, 13)
        Me.lblYesterDay.TabIndex = 23
        Me.lblYesterDay.Text = I18n.GetString("CTLC_YESTERD_248")
        '
        'lblYesterdayValue
        '
        Me.lblYesterdayValue.BackColor = System.Drawing.Color.White
        Me.lblYesterdayValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblYesterdayValue.Location = New System.Drawing.Point(320, 29)
        Me.lblYesterdayValue.Name = "lblYesterdayValue"
        Me.lblYesterdayValue.Size = New System.Drawing.Size(112, 22)
        Me.lblYesterdayValue.TabIndex = 24
        Me.lblYesterdayValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlActiveStations
        '
        Me.pnlActiveStations.Controls.Add(Me.lblActiveStations)
        Me.pnlActiveStations.Controls.Add(Me.lvwActiveStations)
        Me.pnlActiveStations.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlActiveStations.Location = New System.Drawing.Point(2, 90)
        Me.pnlActiveStations.Name = "pnlActiveStations"
        Me.pnlActiveStations.Size = New System.Drawing.Size(488, 160)
        Me.pnlActiveStations.TabIndex = 29
        '
        'lblActiveStations
        '
        Me.lblActiveStations.BackColor = System.Drawing.Color.Gainsboro
        Me.lblActiveStations.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblActiveStations.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActiveStations.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblActiveStations.Location = New System.Drawing.Point(0, 0)
        Me.lblActiveStations.Name = "lblActiveStations"
        Me.lblActiveStations.Size = New System.Drawing.Size(488, 20)
        Me.lblActiveStations.TabIndex = 28
        Me.lblActiveStations.Text = I18n.GetString("FRML_ACTIVES_2233")
        Me.lblActiveStations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvwActiveStations
        '
        Me.lvwActiveStations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwActiveStations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvwActiveStations.FullRowSelect = True
        Me.lvwActiveStations.GridLines = True
        Me.lvwActiveStations.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwActiveStations.Location = New System.Drawing.Point(8, 25)
        Me.lvwActiveStations.MultiSelect = False
        Me.lvwActiveStations.Name = "lvwActiveStations"
        Me.lvwActiveStations.Size = New System.Drawing.Size(471, 128)
        Me.lvwActiveStations.TabIndex = 21
        Me.lvwActiveStations.UseCompatibleStateImageBehavior = False
        Me.lvwActiveStations.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = I18n.GetString("FRML_RUNNING_363")
        Me.ColumnHeader1.Width = 481
        '
        'frmActivitySnapShot
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(492, 641)
        Me.Controls.Add(Me.pnlTotals)
        Me.Controls.Add(Me.pnlUnitsAndRate)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlActiveStations)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActivitySnapShot"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.Text = I18n.GetString("FRML_ACTIVIT_364")
        Me.Panel1.ResumeLayout(False)
        Me.pnlSelectedObject.ResumeLayout(False)
        Me.pnlSelectedObject.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlUnitsAndRate.ResumeLayout(False)
        Me.pnlUnits.ResumeLayout(False)
        Me.pnlUnits.PerformLayout()
        Me.pnlFlowRate.ResumeLayout(False)
        Me.pnlFlowRate.PerformLayout()
        Me.pnlTotals.ResumeLayout(False)
        Me.pnlYear.ResumeLayout(False)
        Me.pnlYear.PerformLayout()
        Me.pnlMonth.ResumeLayout(False)
        Me.pnlMonth.PerformLayout()
        Me.pnlWeek.ResumeLayout(False)
        Me.pnlWeek.PerformLayout()
        Me.pnlToday.ResumeLayout(False)
        Me.pnlToday.PerformLayout()
        Me.pnlActiveStations.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
