Partial Class frmCheckCurrentFlow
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblControllerName As System.Windows.Forms.Label
    Friend WithEvents lblFlowSummary As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlValues As System.Windows.Forms.Panel
    Friend WithEvents lbltoday As System.Windows.Forms.Label
    Friend WithEvents splTopBottom As System.Windows.Forms.Splitter
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents lblweektodate As System.Windows.Forms.Label
    Friend WithEvents lblmonthtodate As System.Windows.Forms.Label
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents lblLastMonthVal As System.Windows.Forms.Label
    Friend WithEvents lblLastWeekVal As System.Windows.Forms.Label
    Friend WithEvents lblYesterdayVal As System.Windows.Forms.Label
    Friend WithEvents lblYearToDateVal As System.Windows.Forms.Label
    Friend WithEvents lblmonthToDateVal As System.Windows.Forms.Label
    Friend WithEvents lblWeekToDateVal As System.Windows.Forms.Label
    Friend WithEvents lblTodayVal As System.Windows.Forms.Label
    Friend WithEvents lblyeartodate As System.Windows.Forms.Label
    Friend WithEvents lblyesterday As System.Windows.Forms.Label
    Friend WithEvents lbllastweek As System.Windows.Forms.Label
    Friend WithEvents lbllastmonth As System.Windows.Forms.Label
    Friend WithEvents lbllastyear As System.Windows.Forms.Label
    Friend WithEvents lblLastYearVal As System.Windows.Forms.Label
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents lblCurFlow As System.Windows.Forms.Label
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents lblCurrentVal As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblControllerName = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblFlowSummary = New System.Windows.Forms.Label
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlValues = New System.Windows.Forms.Panel
        Me.lbltoday = New System.Windows.Forms.Label
        Me.splTopBottom = New System.Windows.Forms.Splitter
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.lblweektodate = New System.Windows.Forms.Label
        Me.lblmonthtodate = New System.Windows.Forms.Label
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.lblLastMonthVal = New System.Windows.Forms.Label
        Me.lblLastWeekVal = New System.Windows.Forms.Label
        Me.lblYesterdayVal = New System.Windows.Forms.Label
        Me.lblYearToDateVal = New System.Windows.Forms.Label
        Me.lblmonthToDateVal = New System.Windows.Forms.Label
        Me.lblWeekToDateVal = New System.Windows.Forms.Label
        Me.lblTodayVal = New System.Windows.Forms.Label
        Me.lblyeartodate = New System.Windows.Forms.Label
        Me.lblyesterday = New System.Windows.Forms.Label
        Me.lbllastweek = New System.Windows.Forms.Label
        Me.lbllastmonth = New System.Windows.Forms.Label
        Me.lbllastyear = New System.Windows.Forms.Label
        Me.lblLastYearVal = New System.Windows.Forms.Label
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.lblCurFlow = New System.Windows.Forms.Label
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.lblCurrentVal = New System.Windows.Forms.Label
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlValues.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblControllerName
        '
        Me.lblControllerName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblControllerName.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 12, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControllerName.Location = New System.Drawing.Point(0, 0)
        Me.lblControllerName.Name = "lblControllerName"
        Me.lblControllerName.Size = New System.Drawing.Size(282, 24)
        Me.lblControllerName.TabIndex = 0
        Me.lblControllerName.Text = GenericCommManager.I18n.GetString("CTLC_CONTROL_244")
        Me.lblControllerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(204, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'lblFlowSummary
        '
        Me.lblFlowSummary.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblFlowSummary.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFlowSummary.Location = New System.Drawing.Point(0, 56)
        Me.lblFlowSummary.Name = "lblFlowSummary"
        Me.lblFlowSummary.Size = New System.Drawing.Size(282, 32)
        Me.lblFlowSummary.TabIndex = 12
        Me.lblFlowSummary.Text = GenericCommManager.I18n.GetString("CTLC_FLOWSUM_242")
        Me.lblFlowSummary.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 295)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(282, 40)
        Me.pnlBottom.TabIndex = 21
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblCurrentVal)
        Me.pnlTop.Controls.Add(Me.Splitter5)
        Me.pnlTop.Controls.Add(Me.lblCurFlow)
        Me.pnlTop.Controls.Add(Me.Splitter4)
        Me.pnlTop.Controls.Add(Me.Splitter3)
        Me.pnlTop.Controls.Add(Me.lblFlowSummary)
        Me.pnlTop.Controls.Add(Me.lblControllerName)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(282, 88)
        Me.pnlTop.TabIndex = 24
        '
        'pnlValues
        '
        Me.pnlValues.Controls.Add(Me.pnlRight)
        Me.pnlValues.Controls.Add(Me.Splitter2)
        Me.pnlValues.Controls.Add(Me.pnlLeft)
        Me.pnlValues.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlValues.Location = New System.Drawing.Point(0, 88)
        Me.pnlValues.Name = "pnlValues"
        Me.pnlValues.Size = New System.Drawing.Size(282, 207)
        Me.pnlValues.TabIndex = 25
        '
        'lbltoday
        '
        Me.lbltoday.BackColor = System.Drawing.Color.Gray
        Me.lbltoday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbltoday.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbltoday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltoday.Location = New System.Drawing.Point(0, 0)
        Me.lbltoday.Name = "lbltoday"
        Me.lbltoday.Size = New System.Drawing.Size(120, 23)
        Me.lbltoday.TabIndex = 1
        Me.lbltoday.Text = GenericCommManager.I18n.GetString("CTLC_TODAY_252")
        Me.lbltoday.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'splTopBottom
        '
        Me.splTopBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splTopBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splTopBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splTopBottom.Location = New System.Drawing.Point(0, 290)
        Me.splTopBottom.Name = "splTopBottom"
        Me.splTopBottom.Size = New System.Drawing.Size(282, 5)
        Me.splTopBottom.TabIndex = 26
        Me.splTopBottom.TabStop = False
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 88)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(282, 5)
        Me.Splitter1.TabIndex = 27
        Me.Splitter1.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.lbllastyear)
        Me.pnlLeft.Controls.Add(Me.lbllastmonth)
        Me.pnlLeft.Controls.Add(Me.lbllastweek)
        Me.pnlLeft.Controls.Add(Me.lblyesterday)
        Me.pnlLeft.Controls.Add(Me.lblyeartodate)
        Me.pnlLeft.Controls.Add(Me.lblmonthtodate)
        Me.pnlLeft.Controls.Add(Me.lblweektodate)
        Me.pnlLeft.Controls.Add(Me.lbltoday)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(120, 207)
        Me.pnlLeft.TabIndex = 21
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Location = New System.Drawing.Point(120, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 207)
        Me.Splitter2.TabIndex = 28
        Me.Splitter2.TabStop = False
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.lblLastYearVal)
        Me.pnlRight.Controls.Add(Me.lblLastMonthVal)
        Me.pnlRight.Controls.Add(Me.lblLastWeekVal)
        Me.pnlRight.Controls.Add(Me.lblYesterdayVal)
        Me.pnlRight.Controls.Add(Me.lblYearToDateVal)
        Me.pnlRight.Controls.Add(Me.lblmonthToDateVal)
        Me.pnlRight.Controls.Add(Me.lblWeekToDateVal)
        Me.pnlRight.Controls.Add(Me.lblTodayVal)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(125, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(157, 207)
        Me.pnlRight.TabIndex = 29
        '
        'lblweektodate
        '
        Me.lblweektodate.BackColor = System.Drawing.Color.Gray
        Me.lblweektodate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblweektodate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblweektodate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblweektodate.Location = New System.Drawing.Point(0, 23)
        Me.lblweektodate.Name = "lblweektodate"
        Me.lblweektodate.Size = New System.Drawing.Size(120, 23)
        Me.lblweektodate.TabIndex = 9
        Me.lblweektodate.Text = GenericCommManager.I18n.GetString("CTLC_WEEKTOD_251")
        Me.lblweektodate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblmonthtodate
        '
        Me.lblmonthtodate.BackColor = System.Drawing.Color.Gray
        Me.lblmonthtodate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblmonthtodate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblmonthtodate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmonthtodate.Location = New System.Drawing.Point(0, 46)
        Me.lblmonthtodate.Name = "lblmonthtodate"
        Me.lblmonthtodate.Size = New System.Drawing.Size(120, 23)
        Me.lblmonthtodate.TabIndex = 10
        Me.lblmonthtodate.Text = GenericCommManager.I18n.GetString("CTLC_MONTHTO_250")
        Me.lblmonthtodate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(0, 24)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(282, 5)
        Me.Splitter3.TabIndex = 28
        Me.Splitter3.TabStop = False
        '
        'lblLastMonthVal
        '
        Me.lblLastMonthVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLastMonthVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastMonthVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastMonthVal.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastMonthVal.ForeColor = System.Drawing.Color.Green
        Me.lblLastMonthVal.Location = New System.Drawing.Point(0, 138)
        Me.lblLastMonthVal.Name = "lblLastMonthVal"
        Me.lblLastMonthVal.Size = New System.Drawing.Size(157, 23)
        Me.lblLastMonthVal.TabIndex = 27
        Me.lblLastMonthVal.Text = "0"
        Me.lblLastMonthVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLastWeekVal
        '
        Me.lblLastWeekVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLastWeekVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastWeekVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastWeekVal.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastWeekVal.ForeColor = System.Drawing.Color.Green
        Me.lblLastWeekVal.Location = New System.Drawing.Point(0, 115)
        Me.lblLastWeekVal.Name = "lblLastWeekVal"
        Me.lblLastWeekVal.Size = New System.Drawing.Size(157, 23)
        Me.lblLastWeekVal.TabIndex = 26
        Me.lblLastWeekVal.Text = "0"
        Me.lblLastWeekVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblYesterdayVal
        '
        Me.lblYesterdayVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblYesterdayVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblYesterdayVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblYesterdayVal.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYesterdayVal.ForeColor = System.Drawing.Color.Green
        Me.lblYesterdayVal.Location = New System.Drawing.Point(0, 92)
        Me.lblYesterdayVal.Name = "lblYesterdayVal"
        Me.lblYesterdayVal.Size = New System.Drawing.Size(157, 23)
        Me.lblYesterdayVal.TabIndex = 25
        Me.lblYesterdayVal.Text = "0"
        Me.lblYesterdayVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblYearToDateVal
        '
        Me.lblYearToDateVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblYearToDateVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblYearToDateVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblYearToDateVal.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYearToDateVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblYearToDateVal.Location = New System.Drawing.Point(0, 69)
        Me.lblYearToDateVal.Name = "lblYearToDateVal"
        Me.lblYearToDateVal.Size = New System.Drawing.Size(157, 23)
        Me.lblYearToDateVal.TabIndex = 24
        Me.lblYearToDateVal.Text = "0"
        Me.lblYearToDateVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblmonthToDateVal
        '
        Me.lblmonthToDateVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblmonthToDateVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblmonthToDateVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblmonthToDateVal.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmonthToDateVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblmonthToDateVal.Location = New System.Drawing.Point(0, 46)
        Me.lblmonthToDateVal.Name = "lblmonthToDateVal"
        Me.lblmonthToDateVal.Size = New System.Drawing.Size(157, 23)
        Me.lblmonthToDateVal.TabIndex = 23
        Me.lblmonthToDateVal.Text = "0"
        Me.lblmonthToDateVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWeekToDateVal
        '
        Me.lblWeekToDateVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblWeekToDateVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWeekToDateVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblWeekToDateVal.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWeekToDateVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWeekToDateVal.Location = New System.Drawing.Point(0, 23)
        Me.lblWeekToDateVal.Name = "lblWeekToDateVal"
        Me.lblWeekToDateVal.Size = New System.Drawing.Size(157, 23)
        Me.lblWeekToDateVal.TabIndex = 22
        Me.lblWeekToDateVal.Text = "0"
        Me.lblWeekToDateVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTodayVal
        '
        Me.lblTodayVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblTodayVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTodayVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTodayVal.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTodayVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTodayVal.Location = New System.Drawing.Point(0, 0)
        Me.lblTodayVal.Name = "lblTodayVal"
        Me.lblTodayVal.Size = New System.Drawing.Size(157, 23)
        Me.lblTodayVal.TabIndex = 21
        Me.lblTodayVal.Text = "0"
        Me.lblTodayVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblyeartodate
        '
        Me.lblyeartodate.BackColor = System.Drawing.Color.Gray
        Me.lblyeartodate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblyeartodate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblyeartodate.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblyeartodate.Location = New System.Drawing.Point(0, 69)
        Me.lblyeartodate.Name = "lblyeartodate"
        Me.lblyeartodate.Size = New System.Drawing.Size(120, 23)
        Me.lblyeartodate.TabIndex = 24
        Me.lblyeartodate.Text = GenericCommManager.I18n.GetString("CTLC_YEARTOD_249")
        Me.lblyeartodate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblyesterday
        '
        Me.lblyesterday.BackColor = System.Drawing.Color.Gray
        Me.lblyesterday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblyesterday.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblyesterday.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblyesterday.Location = New System.Drawing.Point(0, 92)
        Me.lblyesterday.Name = "lblyesterday"
        Me.lblyesterday.Size = New System.Drawing.Size(120, 23)
        Me.lblyesterday.TabIndex = 26
        Me.lblyesterday.Text = GenericCommManager.I18n.GetString("CTLC_YESTERD_248")
        Me.lblyesterday.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbllastweek
        '
        Me.lbllastweek.BackColor = System.Drawing.Color.Gray
        Me.lbllastweek.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbllastweek.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbllastweek.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllastweek.Location = New System.Drawing.Point(0, 115)
        Me.lbllastweek.Name = "lbllastweek"
        Me.lbllastweek.Size = New System.Drawing.Size(120, 23)
        Me.lbllastweek.TabIndex = 28
        Me.lbllastweek.Text = GenericCommManager.I18n.GetString("CTLC_LASTWEE_247")
        Me.lbllastweek.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbllastmonth
        '
        Me.lbllastmonth.BackColor = System.Drawing.Color.Gray
        Me.lbllastmonth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbllastmonth.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbllastmonth.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllastmonth.Location = New System.Drawing.Point(0, 138)
        Me.lbllastmonth.Name = "lbllastmonth"
        Me.lbllastmonth.Size = New System.Drawing.Size(120, 23)
        Me.lbllastmonth.TabIndex = 29
        Me.lbllastmonth.Text = GenericCommManager.I18n.GetString("CTLC_LASTMON_246")
        Me.lbllastmonth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbllastyear
        '
        Me.lbllastyear.BackColor = System.Drawing.Color.Gray
        Me.lbllastyear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbllastyear.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbllastyear.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllastyear.Location = New System.Drawing.Point(0, 161)
        Me.lbllastyear.Name = "lbllastyear"
        Me.lbllastyear.Size = New System.Drawing.Size(120, 23)
        Me.lbllastyear.TabIndex = 30
        Me.lbllastyear.Text = GenericCommManager.I18n.GetString("CTLC_LASTYEA_245")
        Me.lbllastyear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLastYearVal
        '
        Me.lblLastYearVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLastYearVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastYearVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastYearVal.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastYearVal.ForeColor = System.Drawing.Color.Green
        Me.lblLastYearVal.Location = New System.Drawing.Point(0, 161)
        Me.lblLastYearVal.Name = "lblLastYearVal"
        Me.lblLastYearVal.Size = New System.Drawing.Size(157, 23)
        Me.lblLastYearVal.TabIndex = 29
        Me.lblLastYearVal.Text = "0"
        Me.lblLastYearVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Location = New System.Drawing.Point(0, 51)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(282, 5)
        Me.Splitter4.TabIndex = 29
        Me.Splitter4.TabStop = False
        '
        'lblCurFlow
        '
        Me.lblCurFlow.BackColor = System.Drawing.Color.Lavender
        Me.lblCurFlow.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCurFlow.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurFlow.Location = New System.Drawing.Point(0, 29)
        Me.lblCurFlow.Name = "lblCurFlow"
        Me.lblCurFlow.Size = New System.Drawing.Size(119, 22)
        Me.lblCurFlow.TabIndex = 30
        Me.lblCurFlow.Text = GenericCommManager.I18n.GetString("CTLC_CURRENT_243")
        Me.lblCurFlow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Location = New System.Drawing.Point(119, 29)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(5, 22)
        Me.Splitter5.TabIndex = 31
        Me.Splitter5.TabStop = False
        '
        'lblCurrentVal
        '
        Me.lblCurrentVal.BackColor = System.Drawing.Color.Honeydew
        Me.lblCurrentVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCurrentVal.Location = New System.Drawing.Point(124, 29)
        Me.lblCurrentVal.Name = "lblCurrentVal"
        Me.lblCurrentVal.Size = New System.Drawing.Size(158, 22)
        Me.lblCurrentVal.TabIndex = 32
        Me.lblCurrentVal.Text = GenericCommManager.I18n.GetString("CTLC_0GPM_2073")
        Me.lblCurrentVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmCheckCurrentFlow
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(282, 335)
        Me.ControlBox = False
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.splTopBottom)
        Me.Controls.Add(Me.pnlValues)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmCheckCurrentFlow"
        Me.Text = GenericCommManager.I18n.GetString("FRMC_CHECKCU_459")
        Me.TopMost = True
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlValues.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
