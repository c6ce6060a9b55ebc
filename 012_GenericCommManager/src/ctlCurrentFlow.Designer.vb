<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlCurrentFlow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlCurrentFlow))
        Me.lblFlowSummary = New System.Windows.Forms.Label
        Me.splTopBottom = New System.Windows.Forms.Splitter
        Me.lblCurrentVal = New System.Windows.Forms.Label
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblCurFlow = New System.Windows.Forms.Label
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.lblControllerName = New System.Windows.Forms.Label
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlValues = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.lbllastyear = New System.Windows.Forms.Label
        Me.lbllastmonth = New System.Windows.Forms.Label
        Me.lbllastweek = New System.Windows.Forms.Label
        Me.lblyesterday = New System.Windows.Forms.Label
        Me.lblyeartodate = New System.Windows.Forms.Label
        Me.lblmonthtodate = New System.Windows.Forms.Label
        Me.lblweektodate = New System.Windows.Forms.Label
        Me.lbltoday = New System.Windows.Forms.Label
        Me.pnlColumns = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.lblTodayVal = New System.Windows.Forms.Label
        Me.lblWeekToDateVal = New System.Windows.Forms.Label
        Me.lblmonthToDateVal = New System.Windows.Forms.Label
        Me.lblYearToDateVal = New System.Windows.Forms.Label
        Me.lblYesterdayVal = New System.Windows.Forms.Label
        Me.lblLastWeekVal = New System.Windows.Forms.Label
        Me.lblLastMonthVal = New System.Windows.Forms.Label
        Me.lblLastYearVal = New System.Windows.Forms.Label
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.btnHide = New System.Windows.Forms.Button
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlValues.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlColumns.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFlowSummary
        '
        Me.lblFlowSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFlowSummary.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblFlowSummary.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFlowSummary.Location = New System.Drawing.Point(0, 56)
        Me.lblFlowSummary.Name = "lblFlowSummary"
        Me.lblFlowSummary.Size = New System.Drawing.Size(288, 32)
        Me.lblFlowSummary.TabIndex = 12
        Me.lblFlowSummary.Text = I18n.GetString("CTLC_FLOWSUM_242")
        Me.lblFlowSummary.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'splTopBottom
        '
        Me.splTopBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splTopBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splTopBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splTopBottom.Location = New System.Drawing.Point(2, 280)
        Me.splTopBottom.Name = "splTopBottom"
        Me.splTopBottom.Size = New System.Drawing.Size(288, 5)
        Me.splTopBottom.TabIndex = 31
        Me.splTopBottom.TabStop = False
        '
        'lblCurrentVal
        '
        Me.lblCurrentVal.BackColor = System.Drawing.Color.Honeydew
        Me.lblCurrentVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCurrentVal.Location = New System.Drawing.Point(124, 29)
        Me.lblCurrentVal.Name = "lblCurrentVal"
        Me.lblCurrentVal.Size = New System.Drawing.Size(164, 22)
        Me.lblCurrentVal.TabIndex = 32
        Me.lblCurrentVal.Text = I18n.GetString("CTLC_0GPM_2073")
        Me.lblCurrentVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.btnHide)
        Me.pnlTop.Controls.Add(Me.lblCurrentVal)
        Me.pnlTop.Controls.Add(Me.Splitter5)
        Me.pnlTop.Controls.Add(Me.lblCurFlow)
        Me.pnlTop.Controls.Add(Me.Splitter4)
        Me.pnlTop.Controls.Add(Me.Splitter3)
        Me.pnlTop.Controls.Add(Me.lblFlowSummary)
        Me.pnlTop.Controls.Add(Me.lblControllerName)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(2, 7)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(288, 88)
        Me.pnlTop.TabIndex = 29
        '
        'lblCurFlow
        '
        Me.lblCurFlow.BackColor = System.Drawing.Color.Lavender
        Me.lblCurFlow.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCurFlow.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurFlow.Location = New System.Drawing.Point(0, 29)
        Me.lblCurFlow.Name = "lblCurFlow"
        Me.lblCurFlow.Size = New System.Drawing.Size(119, 22)
        Me.lblCurFlow.TabIndex = 30
        Me.lblCurFlow.Text = I18n.GetString("CTLC_CURRENT_243")
        Me.lblCurFlow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Location = New System.Drawing.Point(0, 51)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(288, 5)
        Me.Splitter4.TabIndex = 29
        Me.Splitter4.TabStop = False
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(0, 24)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(288, 5)
        Me.Splitter3.TabIndex = 28
        Me.Splitter3.TabStop = False
        '
        'lblControllerName
        '
        Me.lblControllerName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblControllerName.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 12.0!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControllerName.Location = New System.Drawing.Point(0, 0)
        Me.lblControllerName.Name = "lblControllerName"
        Me.lblControllerName.Size = New System.Drawing.Size(288, 24)
        Me.lblControllerName.TabIndex = 0
        Me.lblControllerName.Text = I18n.GetString("CTLC_CONTROL_244")
        Me.lblControllerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(2, 285)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(288, 40)
        Me.pnlBottom.TabIndex = 28
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(210, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = I18n.GetString("FRMA_OK_150")
        '
        'pnlValues
        '
        Me.pnlValues.Controls.Add(Me.pnlRight)
        Me.pnlValues.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlValues.Location = New System.Drawing.Point(0, 0)
        Me.pnlValues.Name = "pnlValues"
        Me.pnlValues.Size = New System.Drawing.Size(288, 185)
        Me.pnlValues.TabIndex = 30
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(2, 2)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(288, 5)
        Me.Splitter1.TabIndex = 32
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
        Me.pnlLeft.Size = New System.Drawing.Size(146, 185)
        Me.pnlLeft.TabIndex = 30
        '
        'lbllastyear
        '
        Me.lbllastyear.BackColor = System.Drawing.Color.Gray
        Me.lbllastyear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbllastyear.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbllastyear.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllastyear.Location = New System.Drawing.Point(0, 161)
        Me.lbllastyear.Name = "lbllastyear"
        Me.lbllastyear.Size = New System.Drawing.Size(146, 23)
        Me.lbllastyear.TabIndex = 30
        Me.lbllastyear.Text = I18n.GetString("CTLC_LASTYEA_245")
        Me.lbllastyear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbllastmonth
        '
        Me.lbllastmonth.BackColor = System.Drawing.Color.Gray
        Me.lbllastmonth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbllastmonth.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbllastmonth.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllastmonth.Location = New System.Drawing.Point(0, 138)
        Me.lbllastmonth.Name = "lbllastmonth"
        Me.lbllastmonth.Size = New System.Drawing.Size(146, 23)
        Me.lbllastmonth.TabIndex = 29
        Me.lbllastmonth.Text = I18n.GetString("CTLC_LASTMON_246")
        Me.lbllastmonth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbllastweek
        '
        Me.lbllastweek.BackColor = System.Drawing.Color.Gray
        Me.lbllastweek.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbllastweek.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbllastweek.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllastweek.Location = New System.Drawing.Point(0, 115)
        Me.lbllastweek.Name = "lbllastweek"
        Me.lbllastweek.Size = New System.Drawing.Size(146, 23)
        Me.lbllastweek.TabIndex = 28
        Me.lbllastweek.Text = I18n.GetString("CTLC_LASTWEE_247")
        Me.lbllastweek.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblyesterday
        '
        Me.lblyesterday.BackColor = System.Drawing.Color.Gray
        Me.lblyesterday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblyesterday.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblyesterday.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblyesterday.Location = New System.Drawing.Point(0, 92)
        Me.lblyesterday.Name = "lblyesterday"
        Me.lblyesterday.Size = New System.Drawing.Size(146, 23)
        Me.lblyesterday.TabIndex = 26
        Me.lblyesterday.Text = I18n.GetString("CTLC_YESTERD_248")
        Me.lblyesterday.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblyeartodate
        '
        Me.lblyeartodate.BackColor = System.Drawing.Color.Gray
        Me.lblyeartodate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblyeartodate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblyeartodate.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblyeartodate.Location = New System.Drawing.Point(0, 69)
        Me.lblyeartodate.Name = "lblyeartodate"
        Me.lblyeartodate.Size = New System.Drawing.Size(146, 23)
        Me.lblyeartodate.TabIndex = 24
        Me.lblyeartodate.Text = I18n.GetString("CTLC_YEARTOD_249")
        Me.lblyeartodate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblmonthtodate
        '
        Me.lblmonthtodate.BackColor = System.Drawing.Color.Gray
        Me.lblmonthtodate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblmonthtodate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblmonthtodate.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmonthtodate.Location = New System.Drawing.Point(0, 46)
        Me.lblmonthtodate.Name = "lblmonthtodate"
        Me.lblmonthtodate.Size = New System.Drawing.Size(146, 23)
        Me.lblmonthtodate.TabIndex = 10
        Me.lblmonthtodate.Text = I18n.GetString("CTLC_MONTHTO_250")
        Me.lblmonthtodate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblweektodate
        '
        Me.lblweektodate.BackColor = System.Drawing.Color.Gray
        Me.lblweektodate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblweektodate.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblweektodate.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblweektodate.Location = New System.Drawing.Point(0, 23)
        Me.lblweektodate.Name = "lblweektodate"
        Me.lblweektodate.Size = New System.Drawing.Size(146, 23)
        Me.lblweektodate.TabIndex = 9
        Me.lblweektodate.Text = I18n.GetString("CTLC_WEEKTOD_251")
        Me.lblweektodate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbltoday
        '
        Me.lbltoday.BackColor = System.Drawing.Color.Gray
        Me.lbltoday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbltoday.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbltoday.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltoday.Location = New System.Drawing.Point(0, 0)
        Me.lbltoday.Name = "lbltoday"
        Me.lbltoday.Size = New System.Drawing.Size(146, 23)
        Me.lbltoday.TabIndex = 1
        Me.lbltoday.Text = I18n.GetString("CTLC_TODAY_252")
        Me.lbltoday.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlColumns
        '
        Me.pnlColumns.Controls.Add(Me.Splitter2)
        Me.pnlColumns.Controls.Add(Me.pnlLeft)
        Me.pnlColumns.Controls.Add(Me.pnlValues)
        Me.pnlColumns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlColumns.Location = New System.Drawing.Point(2, 95)
        Me.pnlColumns.Name = "pnlColumns"
        Me.pnlColumns.Size = New System.Drawing.Size(288, 185)
        Me.pnlColumns.TabIndex = 33
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Location = New System.Drawing.Point(146, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 185)
        Me.Splitter2.TabIndex = 31
        Me.Splitter2.TabStop = False
        '
        'lblTodayVal
        '
        Me.lblTodayVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblTodayVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTodayVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTodayVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTodayVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTodayVal.Location = New System.Drawing.Point(0, 0)
        Me.lblTodayVal.Name = "lblTodayVal"
        Me.lblTodayVal.Size = New System.Drawing.Size(288, 23)
        Me.lblTodayVal.TabIndex = 21
        Me.lblTodayVal.Text = "0"
        Me.lblTodayVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWeekToDateVal
        '
        Me.lblWeekToDateVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblWeekToDateVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWeekToDateVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblWeekToDateVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWeekToDateVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblWeekToDateVal.Location = New System.Drawing.Point(0, 23)
        Me.lblWeekToDateVal.Name = "lblWeekToDateVal"
        Me.lblWeekToDateVal.Size = New System.Drawing.Size(288, 23)
        Me.lblWeekToDateVal.TabIndex = 22
        Me.lblWeekToDateVal.Text = "0"
        Me.lblWeekToDateVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblmonthToDateVal
        '
        Me.lblmonthToDateVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblmonthToDateVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblmonthToDateVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblmonthToDateVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmonthToDateVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblmonthToDateVal.Location = New System.Drawing.Point(0, 46)
        Me.lblmonthToDateVal.Name = "lblmonthToDateVal"
        Me.lblmonthToDateVal.Size = New System.Drawing.Size(288, 23)
        Me.lblmonthToDateVal.TabIndex = 23
        Me.lblmonthToDateVal.Text = "0"
        Me.lblmonthToDateVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblYearToDateVal
        '
        Me.lblYearToDateVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblYearToDateVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblYearToDateVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblYearToDateVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYearToDateVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblYearToDateVal.Location = New System.Drawing.Point(0, 69)
        Me.lblYearToDateVal.Name = "lblYearToDateVal"
        Me.lblYearToDateVal.Size = New System.Drawing.Size(288, 23)
        Me.lblYearToDateVal.TabIndex = 24
        Me.lblYearToDateVal.Text = "0"
        Me.lblYearToDateVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblYesterdayVal
        '
        Me.lblYesterdayVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblYesterdayVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblYesterdayVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblYesterdayVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYesterdayVal.ForeColor = System.Drawing.Color.Green
        Me.lblYesterdayVal.Location = New System.Drawing.Point(0, 92)
        Me.lblYesterdayVal.Name = "lblYesterdayVal"
        Me.lblYesterdayVal.Size = New System.Drawing.Size(288, 23)
        Me.lblYesterdayVal.TabIndex = 25
        Me.lblYesterdayVal.Text = "0"
        Me.lblYesterdayVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLastWeekVal
        '
        Me.lblLastWeekVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLastWeekVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastWeekVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastWeekVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastWeekVal.ForeColor = System.Drawing.Color.Green
        Me.lblLastWeekVal.Location = New System.Drawing.Point(0, 115)
        Me.lblLastWeekVal.Name = "lblLastWeekVal"
        Me.lblLastWeekVal.Size = New System.Drawing.Size(288, 23)
        Me.lblLastWeekVal.TabIndex = 26
        Me.lblLastWeekVal.Text = "0"
        Me.lblLastWeekVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLastMonthVal
        '
        Me.lblLastMonthVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLastMonthVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastMonthVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastMonthVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastMonthVal.ForeColor = System.Drawing.Color.Green
        Me.lblLastMonthVal.Location = New System.Drawing.Point(0, 138)
        Me.lblLastMonthVal.Name = "lblLastMonthVal"
        Me.lblLastMonthVal.Size = New System.Drawing.Size(288, 23)
        Me.lblLastMonthVal.TabIndex = 27
        Me.lblLastMonthVal.Text = "0"
        Me.lblLastMonthVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLastYearVal
        '
        Me.lblLastYearVal.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLastYearVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastYearVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLastYearVal.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastYearVal.ForeColor = System.Drawing.Color.Green
        Me.lblLastYearVal.Location = New System.Drawing.Point(0, 161)
        Me.lblLastYearVal.Name = "lblLastYearVal"
        Me.lblLastYearVal.Size = New System.Drawing.Size(288, 23)
        Me.lblLastYearVal.TabIndex = 29
        Me.lblLastYearVal.Text = "0"
        Me.lblLastYearVal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.pnlRight.Location = New System.Drawing.Point(0, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(288, 185)
        Me.pnlRight.TabIndex = 29
        '
        'btnHide
        '
        Me.btnHide.Image = CType(resources.GetObject("btnHide.Image"), System.Drawing.Image)
        Me.btnHide.Location = New System.Drawing.Point(263, 2)
        Me.btnHide.Name = "btnHide"
        Me.btnHide.Size = New System.Drawing.Size(22, 22)
        Me.btnHide.TabIndex = 35
        Me.btnHide.UseVisualStyleBackColor = True
        Me.btnHide.Visible = False
        '
        'ctlCurrentFlow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.pnlColumns)
        Me.Controls.Add(Me.splTopBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.Splitter1)
        Me.Name = "ctlCurrentFlow"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.Size = New System.Drawing.Size(292, 327)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlValues.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlColumns.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFlowSummary As System.Windows.Forms.Label
    Friend WithEvents splTopBottom As System.Windows.Forms.Splitter
    Friend WithEvents lblCurrentVal As System.Windows.Forms.Label
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblCurFlow As System.Windows.Forms.Label
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents lblControllerName As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlValues As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents lbllastyear As System.Windows.Forms.Label
    Friend WithEvents lbllastmonth As System.Windows.Forms.Label
    Friend WithEvents lbllastweek As System.Windows.Forms.Label
    Friend WithEvents lblyesterday As System.Windows.Forms.Label
    Friend WithEvents lblyeartodate As System.Windows.Forms.Label
    Friend WithEvents lblmonthtodate As System.Windows.Forms.Label
    Friend WithEvents lblweektodate As System.Windows.Forms.Label
    Friend WithEvents lbltoday As System.Windows.Forms.Label
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents lblLastYearVal As System.Windows.Forms.Label
    Friend WithEvents lblLastMonthVal As System.Windows.Forms.Label
    Friend WithEvents lblLastWeekVal As System.Windows.Forms.Label
    Friend WithEvents lblYesterdayVal As System.Windows.Forms.Label
    Friend WithEvents lblYearToDateVal As System.Windows.Forms.Label
    Friend WithEvents lblmonthToDateVal As System.Windows.Forms.Label
    Friend WithEvents lblWeekToDateVal As System.Windows.Forms.Label
    Friend WithEvents lblTodayVal As System.Windows.Forms.Label
    Friend WithEvents pnlColumns As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents btnHide As System.Windows.Forms.Button
End Class
