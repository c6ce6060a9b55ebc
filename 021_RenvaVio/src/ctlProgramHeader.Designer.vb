Imports GenericCommManager.I18n

Partial Class ctlProgramHeader
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblLastRetrievedDT As System.Windows.Forms.Label
    Friend WithEvents pnlRetDT As System.Windows.Forms.Panel
    Friend WithEvents lblPCRetTimeVal As System.Windows.Forms.Label
    Friend WithEvents lblPCRetTime As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblRetDTValue As System.Windows.Forms.Label
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents panBottomBuffer As System.Windows.Forms.Panel
    Friend WithEvents panTopBuffer As System.Windows.Forms.Panel
    Friend WithEvents panUL As System.Windows.Forms.Panel
    Friend WithEvents panUL2 As System.Windows.Forms.Panel
    Friend WithEvents lblControllerModel As System.Windows.Forms.Label
    Friend WithEvents panUL1 As System.Windows.Forms.Panel
    Friend WithEvents lblControllerName As System.Windows.Forms.Label
    Friend WithEvents txtControllerName As System.Windows.Forms.TextBox
    Friend WithEvents lblStationDelay As System.Windows.Forms.Label
    Friend WithEvents udSeasonAdjust As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSeasonAdjust As System.Windows.Forms.Label
    Friend WithEvents txtControllerModel As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeFormat As System.Windows.Forms.Label
    Friend WithEvents PanUM As System.Windows.Forms.Panel
    Friend WithEvents panUM1 As System.Windows.Forms.Panel
    Friend WithEvents panUM2 As System.Windows.Forms.Panel
    Friend WithEvents panUR As System.Windows.Forms.Panel
    Friend WithEvents panUR2 As System.Windows.Forms.Panel
    Friend WithEvents panUR1 As System.Windows.Forms.Panel
    Friend WithEvents lblStationCount As System.Windows.Forms.Label
    Friend WithEvents splTopVertRight As System.Windows.Forms.Splitter
    Friend WithEvents splTopVertLeft As System.Windows.Forms.Splitter
    Friend WithEvents splMidHorDivider As System.Windows.Forms.Splitter
    Friend WithEvents panBottom As System.Windows.Forms.Panel
    Friend WithEvents panBR As System.Windows.Forms.Panel
    Friend WithEvents udSmartstackssg As System.Windows.Forms.NumericUpDown
    Friend WithEvents accModeSmartstackSSG As System.Windows.Forms.RadioButton
    Friend WithEvents udSmartstack As System.Windows.Forms.NumericUpDown
    Friend WithEvents accModeSmartstack As System.Windows.Forms.RadioButton
    Friend WithEvents panBL As System.Windows.Forms.Panel
    Friend WithEvents lblBottomHeader As System.Windows.Forms.Label
    Friend WithEvents accModeConventional As System.Windows.Forms.RadioButton
    Friend WithEvents ctlStationDelayInput1 As ctlStationDelayInput
    Friend WithEvents pnlTrueCount As System.Windows.Forms.Panel
    Friend WithEvents lblTrueCount As System.Windows.Forms.Label
    Friend WithEvents lblTrueCountValue As System.Windows.Forms.Label
    Friend WithEvents btnGetStatus As System.Windows.Forms.Button
    Friend WithEvents pnlTrueCount2 As System.Windows.Forms.Panel
    Friend WithEvents txtStationCount As System.Windows.Forms.TextBox
    Friend WithEvents splControlBottom As System.Windows.Forms.Splitter
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lblspl1 As System.Windows.Forms.Label
    Friend WithEvents lblspl2 As System.Windows.Forms.Label
    Friend WithEvents lblspl5 As System.Windows.Forms.Label
    Friend WithEvents lblspl3 As System.Windows.Forms.Label
    Friend WithEvents lblspl4 As System.Windows.Forms.Label
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlProgramHeader))
        Me.panTop = New System.Windows.Forms.Panel
        Me.panUR = New System.Windows.Forms.Panel
        Me.panUR2 = New System.Windows.Forms.Panel
        Me.pnlTrueCount = New System.Windows.Forms.Panel
        Me.lblspl4 = New System.Windows.Forms.Label
        Me.pnlTrueCount2 = New System.Windows.Forms.Panel
        Me.lblTrueCountValue = New System.Windows.Forms.Label
        Me.btnGetStatus = New System.Windows.Forms.Button
        Me.lblTrueCount = New System.Windows.Forms.Label
        Me.panUR1 = New System.Windows.Forms.Panel
        Me.lblspl3 = New System.Windows.Forms.Label
        Me.txtStationCount = New System.Windows.Forms.TextBox
        Me.lblStationCount = New System.Windows.Forms.Label
        Me.splTopVertRight = New System.Windows.Forms.Splitter
        Me.PanUM = New System.Windows.Forms.Panel
        Me.panUM2 = New System.Windows.Forms.Panel
        Me.lblTimeFormat = New System.Windows.Forms.Label
        Me.ctlStationDelayInput1 = New ctlStationDelayInput
        Me.lblStationDelay = New System.Windows.Forms.Label
        Me.panUM1 = New System.Windows.Forms.Panel
        Me.udSeasonAdjust = New System.Windows.Forms.NumericUpDown
        Me.lblSeasonAdjust = New System.Windows.Forms.Label
        Me.splTopVertLeft = New System.Windows.Forms.Splitter
        Me.panUL = New System.Windows.Forms.Panel
        Me.panUL2 = New System.Windows.Forms.Panel
        Me.txtControllerModel = New System.Windows.Forms.TextBox
        Me.lblControllerModel = New System.Windows.Forms.Label
        Me.panUL1 = New System.Windows.Forms.Panel
        Me.lblControllerName = New System.Windows.Forms.Label
        Me.txtControllerName = New System.Windows.Forms.TextBox
        Me.panTopBuffer = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.accModeConventional = New System.Windows.Forms.RadioButton
        Me.panBottomBuffer = New System.Windows.Forms.Panel
        Me.splMidHorDivider = New System.Windows.Forms.Splitter
        Me.panBottom = New System.Windows.Forms.Panel
        Me.panBR = New System.Windows.Forms.Panel
        Me.lblspl5 = New System.Windows.Forms.Label
        Me.panBL = New System.Windows.Forms.Panel
        Me.lblspl1 = New System.Windows.Forms.Label
        Me.lblBottomHeader = New System.Windows.Forms.Label
        Me.accModeSmartstack = New System.Windows.Forms.RadioButton
        Me.udSmartstack = New System.Windows.Forms.NumericUpDown
        Me.lblspl2 = New System.Windows.Forms.Label
        Me.accModeSmartstackSSG = New System.Windows.Forms.RadioButton
        Me.udSmartstackssg = New System.Windows.Forms.NumericUpDown
        Me.splControlBottom = New System.Windows.Forms.Splitter
        Me.lblLastRetrievedDT = New System.Windows.Forms.Label
        Me.pnlRetDT = New System.Windows.Forms.Panel
        Me.lblPCRetTimeVal = New System.Windows.Forms.Label
        Me.lblPCRetTime = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblRetDTValue = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.panTop.SuspendLayout()
        Me.panUR.SuspendLayout()
        Me.panUR2.SuspendLayout()
        Me.pnlTrueCount.SuspendLayout()
        Me.pnlTrueCount2.SuspendLayout()
        Me.panUR1.SuspendLayout()
        Me.PanUM.SuspendLayout()
        Me.panUM2.SuspendLayout()
        Me.panUM1.SuspendLayout()
        CType(Me.udSeasonAdjust, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panUL.SuspendLayout()
        Me.panUL2.SuspendLayout()
        Me.panUL1.SuspendLayout()
        Me.panTopBuffer.SuspendLayout()
        Me.panBottom.SuspendLayout()
        Me.panBR.SuspendLayout()
        Me.panBL.SuspendLayout()
        CType(Me.udSmartstack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udSmartstackssg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRetDT.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTop
        '
        Me.panTop.Controls.Add(Me.panUR)
        Me.panTop.Controls.Add(Me.splTopVertRight)
        Me.panTop.Controls.Add(Me.PanUM)
        Me.panTop.Controls.Add(Me.splTopVertLeft)
        Me.panTop.Controls.Add(Me.panUL)
        Me.panTop.Controls.Add(Me.panTopBuffer)
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(749, 56)
        Me.panTop.TabIndex = 0
        '
        'panUR
        '
        Me.panUR.Controls.Add(Me.panUR2)
        Me.panUR.Controls.Add(Me.panUR1)
        Me.panUR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panUR.Location = New System.Drawing.Point(510, 7)
        Me.panUR.Name = "panUR"
        Me.panUR.Size = New System.Drawing.Size(239, 49)
        Me.panUR.TabIndex = 19
        '
        'panUR2
        '
        Me.panUR2.Controls.Add(Me.pnlTrueCount)
        Me.panUR2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panUR2.Location = New System.Drawing.Point(0, 22)
        Me.panUR2.Name = "panUR2"
        Me.panUR2.Padding = New System.Windows.Forms.Padding(1)
        Me.panUR2.Size = New System.Drawing.Size(239, 27)
        Me.panUR2.TabIndex = 4
        '
        'pnlTrueCount
        '
        Me.pnlTrueCount.Controls.Add(Me.lblspl4)
        Me.pnlTrueCount.Controls.Add(Me.pnlTrueCount2)
        Me.pnlTrueCount.Controls.Add(Me.lblTrueCount)
        Me.pnlTrueCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTrueCount.Location = New System.Drawing.Point(1, 1)
        Me.pnlTrueCount.Name = "pnlTrueCount"
        Me.pnlTrueCount.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlTrueCount.Size = New System.Drawing.Size(237, 25)
        Me.pnlTrueCount.TabIndex = 4
        '
        'lblspl4
        '
        Me.lblspl4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblspl4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblspl4.Location = New System.Drawing.Point(232, -1)
        Me.lblspl4.Name = "lblspl4"
        Me.lblspl4.Size = New System.Drawing.Size(5, 28)
        Me.lblspl4.TabIndex = 15
        '
        'pnlTrueCount2
        '
        Me.pnlTrueCount2.Controls.Add(Me.lblTrueCountValue)
        Me.pnlTrueCount2.Controls.Add(Me.btnGetStatus)
        Me.pnlTrueCount2.Location = New System.Drawing.Point(128, 1)
        Me.pnlTrueCount2.Name = "pnlTrueCount2"
        Me.pnlTrueCount2.Size = New System.Drawing.Size(88, 23)
        Me.pnlTrueCount2.TabIndex = 9
        '
        'lblTrueCountValue
        '
        Me.lblTrueCountValue.BackColor = System.Drawing.Color.Honeydew
        Me.lblTrueCountValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTrueCountValue.Location = New System.Drawing.Point(0, 2)
        Me.lblTrueCountValue.Name = "lblTrueCountValue"
        Me.lblTrueCountValue.Size = New System.Drawing.Size(64, 20)
        Me.lblTrueCountValue.TabIndex = 11
        Me.lblTrueCountValue.Text = "<NA>"
        Me.lblTrueCountValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnGetStatus
        '
        Me.btnGetStatus.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnGetStatus.Image = CType(resources.GetObject("btnGetStatus.Image"), System.Drawing.Image)
        Me.btnGetStatus.Location = New System.Drawing.Point(64, 0)
        Me.btnGetStatus.Name = "btnGetStatus"
        Me.btnGetStatus.Size = New System.Drawing.Size(24, 23)
        Me.btnGetStatus.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.btnGetStatus, GetString("CTLP_GETCONT_1578"))
        '
        'lblTrueCount
        '
        Me.lblTrueCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblTrueCount.Location = New System.Drawing.Point(4, 1)
        Me.lblTrueCount.Name = "lblTrueCount"
        Me.lblTrueCount.Size = New System.Drawing.Size(68, 23)
        Me.lblTrueCount.TabIndex = 6
        Me.lblTrueCount.Text = GetString("CTLC_ACTUALS_1289")
        Me.lblTrueCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panUR1
        '
        Me.panUR1.Controls.Add(Me.lblspl3)
        Me.panUR1.Controls.Add(Me.txtStationCount)
        Me.panUR1.Controls.Add(Me.lblStationCount)
        Me.panUR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.panUR1.Location = New System.Drawing.Point(0, 0)
        Me.panUR1.Name = "panUR1"
        Me.panUR1.Padding = New System.Windows.Forms.Padding(1)
        Me.panUR1.Size = New System.Drawing.Size(239, 22)
        Me.panUR1.TabIndex = 3
        '
        'lblspl3
        '
        Me.lblspl3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblspl3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblspl3.Location = New System.Drawing.Point(233, -1)
        Me.lblspl3.Name = "lblspl3"
        Me.lblspl3.Size = New System.Drawing.Size(5, 24)
        Me.lblspl3.TabIndex = 15
        '
        'txtStationCount
        '
        Me.txtStationCount.Location = New System.Drawing.Point(128, 1)
        Me.txtStationCount.Name = "txtStationCount"
        Me.txtStationCount.Size = New System.Drawing.Size(88, 20)
        Me.txtStationCount.TabIndex = 11
        Me.txtStationCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStationCount
        '
        Me.lblStationCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblStationCount.Location = New System.Drawing.Point(5, 1)
        Me.lblStationCount.Name = "lblStationCount"
        Me.lblStationCount.Size = New System.Drawing.Size(68, 20)
        Me.lblStationCount.TabIndex = 6
        Me.lblStationCount.Text = GetString("CTLC_STATION_1290")
        Me.lblStationCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splTopVertRight
        '
        Me.splTopVertRight.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splTopVertRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splTopVertRight.Enabled = False
        Me.splTopVertRight.Location = New System.Drawing.Point(505, 7)
        Me.splTopVertRight.MinExtra = 275
        Me.splTopVertRight.MinSize = 275
        Me.splTopVertRight.Name = "splTopVertRight"
        Me.splTopVertRight.Size = New System.Drawing.Size(5, 49)
        Me.splTopVertRight.TabIndex = 18
        Me.splTopVertRight.TabStop = False
        '
        'PanUM
        '
        Me.PanUM.Controls.Add(Me.panUM2)
        Me.PanUM.Controls.Add(Me.panUM1)
        Me.PanUM.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanUM.Location = New System.Drawing.Point(253, 7)
        Me.PanUM.Name = "PanUM"
        Me.PanUM.Size = New System.Drawing.Size(252, 49)
        Me.PanUM.TabIndex = 16
        '
        'panUM2
        '
        Me.panUM2.Controls.Add(Me.lblTimeFormat)
        Me.panUM2.Controls.Add(Me.ctlStationDelayInput1)
        Me.panUM2.Controls.Add(Me.lblStationDelay)
        Me.panUM2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panUM2.Location = New System.Drawing.Point(0, 22)
        Me.panUM2.Name = "panUM2"
        Me.panUM2.Size = New System.Drawing.Size(252, 27)
        Me.panUM2.TabIndex = 2
        '
        'lblTimeFormat
        '
        Me.lblTimeFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblTimeFormat.Location = New System.Drawing.Point(84, 5)
        Me.lblTimeFormat.Name = "lblTimeFormat"
        Me.lblTimeFormat.Size = New System.Drawing.Size(72, 18)
        Me.lblTimeFormat.TabIndex = 6
        Me.lblTimeFormat.Text = GetString("CTLC_HHMMSS_1294")
        Me.lblTimeFormat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctlStationDelayInput1
        '
        Me.ctlStationDelayInput1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlStationDelayInput1.Controller = Nothing
        Me.ctlStationDelayInput1.Location = New System.Drawing.Point(160, 4)
        Me.ctlStationDelayInput1.Name = "ctlStationDelayInput1"
        Me.ctlStationDelayInput1.Program = Nothing
        Me.ctlStationDelayInput1.RoundToIncrement = True
        Me.ctlStationDelayInput1.Size = New System.Drawing.Size(88, 21)
        Me.ctlStationDelayInput1.StationDelayType = ctlStationDelayInput.StationDelayType_e.ProgramLevel
        Me.ctlStationDelayInput1.TabIndex = 7
        Me.ctlStationDelayInput1.Value = System.TimeSpan.Parse("00:00:01")
        '
        'lblStationDelay
        '
        Me.lblStationDelay.BackColor = System.Drawing.SystemColors.Control
        Me.lblStationDelay.Location = New System.Drawing.Point(2, 3)
        Me.lblStationDelay.Name = "lblStationDelay"
        Me.lblStationDelay.Size = New System.Drawing.Size(86, 20)
        Me.lblStationDelay.TabIndex = 4
        Me.lblStationDelay.Text = GetString("CTLC_STATION_1285")
        Me.lblStationDelay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panUM1
        '
        Me.panUM1.Controls.Add(Me.udSeasonAdjust)
        Me.panUM1.Controls.Add(Me.lblSeasonAdjust)
        Me.panUM1.Dock = System.Windows.Forms.DockStyle.Top
        Me.panUM1.Location = New System.Drawing.Point(0, 0)
        Me.panUM1.Name = "panUM1"
        Me.panUM1.Size = New System.Drawing.Size(252, 22)
        Me.panUM1.TabIndex = 1
        '
        'udSeasonAdjust
        '
        Me.udSeasonAdjust.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.udSeasonAdjust.Location = New System.Drawing.Point(160, 0)
        Me.udSeasonAdjust.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.udSeasonAdjust.Name = "udSeasonAdjust"
        Me.udSeasonAdjust.Size = New System.Drawing.Size(88, 20)
        Me.udSeasonAdjust.TabIndex = 5
        Me.udSeasonAdjust.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSeasonAdjust
        '
        Me.lblSeasonAdjust.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSeasonAdjust.BackColor = System.Drawing.SystemColors.Control
        Me.lblSeasonAdjust.Location = New System.Drawing.Point(2, 0)
        Me.lblSeasonAdjust.Name = "lblSeasonAdjust"
        Me.lblSeasonAdjust.Size = New System.Drawing.Size(86, 20)
        Me.lblSeasonAdjust.TabIndex = 3
        Me.lblSeasonAdjust.Text = GetString("CTLC_SEASONA_1291")
        Me.lblSeasonAdjust.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splTopVertLeft
        '
        Me.splTopVertLeft.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splTopVertLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splTopVertLeft.Enabled = False
        Me.splTopVertLeft.Location = New System.Drawing.Point(248, 7)
        Me.splTopVertLeft.MinExtra = 275
        Me.splTopVertLeft.MinSize = 275
        Me.splTopVertLeft.Name = "splTopVertLeft"
        Me.splTopVertLeft.Size = New System.Drawing.Size(5, 49)
        Me.splTopVertLeft.TabIndex = 15
        Me.splTopVertLeft.TabStop = False
        '
        'panUL
        '
        Me.panUL.Controls.Add(Me.panUL2)
        Me.panUL.Controls.Add(Me.panUL1)
        Me.panUL.Dock = System.Windows.Forms.DockStyle.Left
        Me.panUL.Location = New System.Drawing.Point(0, 7)
        Me.panUL.Name = "panUL"
        Me.panUL.Size = New System.Drawing.Size(248, 49)
        Me.panUL.TabIndex = 13
        '
        'panUL2
        '
        Me.panUL2.Controls.Add(Me.txtControllerModel)
        Me.panUL2.Controls.Add(Me.lblControllerModel)
        Me.panUL2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panUL2.Location = New System.Drawing.Point(0, 22)
        Me.panUL2.Name = "panUL2"
        Me.panUL2.Size = New System.Drawing.Size(248, 27)
        Me.panUL2.TabIndex = 1
        '
        'txtControllerModel
        '
        Me.txtControllerModel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtControllerModel.Location = New System.Drawing.Point(109, 4)
        Me.txtControllerModel.Name = "txtControllerModel"
        Me.txtControllerModel.Size = New System.Drawing.Size(138, 20)
        Me.txtControllerModel.TabIndex = 9
        Me.txtControllerModel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtControllerModel.Visible = False
        '
        'lblControllerModel
        '
        Me.lblControllerModel.BackColor = System.Drawing.SystemColors.Control
        Me.lblControllerModel.Location = New System.Drawing.Point(0, 3)
        Me.lblControllerModel.Name = "lblControllerModel"
        Me.lblControllerModel.Size = New System.Drawing.Size(104, 20)
        Me.lblControllerModel.TabIndex = 3
        Me.lblControllerModel.Text = GetString("CTLP_MODEL_1581")
        Me.lblControllerModel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panUL1
        '
        Me.panUL1.Controls.Add(Me.lblControllerName)
        Me.panUL1.Controls.Add(Me.txtControllerName)
        Me.panUL1.Dock = System.Windows.Forms.DockStyle.Top
        Me.panUL1.Location = New System.Drawing.Point(0, 0)
        Me.panUL1.Name = "panUL1"
        Me.panUL1.Size = New System.Drawing.Size(248, 22)
        Me.panUL1.TabIndex = 0
        '
        'lblControllerName
        '
        Me.lblControllerName.BackColor = System.Drawing.SystemColors.Control
        Me.lblControllerName.Location = New System.Drawing.Point(0, 0)
        Me.lblControllerName.Name = "lblControllerName"
        Me.lblControllerName.Size = New System.Drawing.Size(104, 20)
        Me.lblControllerName.TabIndex = 1
        Me.lblControllerName.Text = GetString("CTLA_NAME_1226")
        Me.lblControllerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtControllerName
        '
        Me.txtControllerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtControllerName.Location = New System.Drawing.Point(109, 0)
        Me.txtControllerName.Name = "txtControllerName"
        Me.txtControllerName.Size = New System.Drawing.Size(138, 20)
        Me.txtControllerName.TabIndex = 0
        Me.txtControllerName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'panTopBuffer
        '
        Me.panTopBuffer.Controls.Add(Me.Splitter1)
        Me.panTopBuffer.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTopBuffer.Location = New System.Drawing.Point(0, 0)
        Me.panTopBuffer.Name = "panTopBuffer"
        Me.panTopBuffer.Size = New System.Drawing.Size(749, 7)
        Me.panTopBuffer.TabIndex = 12
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 2)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(749, 5)
        Me.Splitter1.TabIndex = 16
        Me.Splitter1.TabStop = False
        '
        'accModeConventional
        '
        Me.accModeConventional.Location = New System.Drawing.Point(112, 4)
        Me.accModeConventional.Name = "accModeConventional"
        Me.accModeConventional.Size = New System.Drawing.Size(112, 22)
        Me.accModeConventional.TabIndex = 0
        Me.accModeConventional.Text = GetString("CTLP_STACKOR_1583")
        Me.ToolTip1.SetToolTip(Me.accModeConventional, GetString("CTLP_CONVENT_1584"))
        '
        'panBottomBuffer
        '
        Me.panBottomBuffer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panBottomBuffer.Location = New System.Drawing.Point(0, 123)
        Me.panBottomBuffer.Name = "panBottomBuffer"
        Me.panBottomBuffer.Size = New System.Drawing.Size(749, 6)
        Me.panBottomBuffer.TabIndex = 8
        '
        'splMidHorDivider
        '
        Me.splMidHorDivider.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splMidHorDivider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splMidHorDivider.Dock = System.Windows.Forms.DockStyle.Top
        Me.splMidHorDivider.Enabled = False
        Me.splMidHorDivider.Location = New System.Drawing.Point(0, 56)
        Me.splMidHorDivider.Name = "splMidHorDivider"
        Me.splMidHorDivider.Size = New System.Drawing.Size(749, 5)
        Me.splMidHorDivider.TabIndex = 11
        Me.splMidHorDivider.TabStop = False
        '
        'panBottom
        '
        Me.panBottom.Controls.Add(Me.panBR)
        Me.panBottom.Controls.Add(Me.panBL)
        Me.panBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.panBottom.Location = New System.Drawing.Point(0, 61)
        Me.panBottom.Name = "panBottom"
        Me.panBottom.Size = New System.Drawing.Size(749, 26)
        Me.panBottom.TabIndex = 14
        '
        'panBR
        '
        Me.panBR.Controls.Add(Me.lblspl5)
        Me.panBR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panBR.Location = New System.Drawing.Point(743, 0)
        Me.panBR.Name = "panBR"
        Me.panBR.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.panBR.Size = New System.Drawing.Size(6, 26)
        Me.panBR.TabIndex = 5
        '
        'lblspl5
        '
        Me.lblspl5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblspl5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblspl5.Location = New System.Drawing.Point(0, -1)
        Me.lblspl5.Name = "lblspl5"
        Me.lblspl5.Size = New System.Drawing.Size(5, 28)
        Me.lblspl5.TabIndex = 14
        '
        'panBL
        '
        Me.panBL.Controls.Add(Me.lblspl1)
        Me.panBL.Controls.Add(Me.lblBottomHeader)
        Me.panBL.Controls.Add(Me.accModeConventional)
        Me.panBL.Controls.Add(Me.accModeSmartstack)
        Me.panBL.Controls.Add(Me.udSmartstack)
        Me.panBL.Controls.Add(Me.lblspl2)
        Me.panBL.Controls.Add(Me.accModeSmartstackSSG)
        Me.panBL.Controls.Add(Me.udSmartstackssg)
        Me.panBL.Dock = System.Windows.Forms.DockStyle.Left
        Me.panBL.Location = New System.Drawing.Point(0, 0)
        Me.panBL.Name = "panBL"
        Me.panBL.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.panBL.Size = New System.Drawing.Size(743, 26)
        Me.panBL.TabIndex = 1
        '
        'lblspl1
        '
        Me.lblspl1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblspl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblspl1.Location = New System.Drawing.Point(248, -1)
        Me.lblspl1.Name = "lblspl1"
        Me.lblspl1.Size = New System.Drawing.Size(5, 28)
        Me.lblspl1.TabIndex = 13
        '
        'lblBottomHeader
        '
        Me.lblBottomHeader.BackColor = System.Drawing.SystemColors.Control
        Me.lblBottomHeader.Location = New System.Drawing.Point(0, 3)
        Me.lblBottomHeader.Name = "lblBottomHeader"
        Me.lblBottomHeader.Size = New System.Drawing.Size(96, 20)
        Me.lblBottomHeader.TabIndex = 12
        Me.lblBottomHeader.Text = GetString("CTLP_ACCMODE_1585")
        Me.lblBottomHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'accModeSmartstack
        '
        Me.accModeSmartstack.Location = New System.Drawing.Point(264, 4)
        Me.accModeSmartstack.Name = "accModeSmartstack"
        Me.accModeSmartstack.Size = New System.Drawing.Size(86, 20)
        Me.accModeSmartstack.TabIndex = 1
        Me.accModeSmartstack.Text = GetString("SYNC_SMARTST_674")
        '
        'udSmartstack
        '
        Me.udSmartstack.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.udSmartstack.Location = New System.Drawing.Point(413, 4)
        Me.udSmartstack.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.udSmartstack.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udSmartstack.Name = "udSmartstack"
        Me.udSmartstack.Size = New System.Drawing.Size(88, 20)
        Me.udSmartstack.TabIndex = 2
        Me.udSmartstack.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udSmartstack.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'lblspl2
        '
        Me.lblspl2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblspl2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblspl2.Location = New System.Drawing.Point(505, -1)
        Me.lblspl2.Name = "lblspl2"
        Me.lblspl2.Size = New System.Drawing.Size(5, 28)
        Me.lblspl2.TabIndex = 13
        '
        'accModeSmartstackSSG
        '
        Me.accModeSmartstackSSG.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.accModeSmartstackSSG.Location = New System.Drawing.Point(521, 5)
        Me.accModeSmartstackSSG.Name = "accModeSmartstackSSG"
        Me.accModeSmartstackSSG.Size = New System.Drawing.Size(112, 20)
        Me.accModeSmartstackSSG.TabIndex = 1
        Me.accModeSmartstackSSG.Text = GetString("CTLP_SSGSMAR_1586")
        '
        'udSmartstackssg
        '
        Me.udSmartstackssg.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.udSmartstackssg.Location = New System.Drawing.Point(641, 3)
        Me.udSmartstackssg.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.udSmartstackssg.Name = "udSmartstackssg"
        Me.udSmartstackssg.Size = New System.Drawing.Size(88, 20)
        Me.udSmartstackssg.TabIndex = 3
        Me.udSmartstackssg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'splControlBottom
        '
        Me.splControlBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splControlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splControlBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.splControlBottom.Enabled = False
        Me.splControlBottom.Location = New System.Drawing.Point(0, 87)
        Me.splControlBottom.Name = "splControlBottom"
        Me.splControlBottom.Size = New System.Drawing.Size(749, 5)
        Me.splControlBottom.TabIndex = 15
        Me.splControlBottom.TabStop = False
        '
        'lblLastRetrievedDT
        '
        Me.lblLastRetrievedDT.BackColor = System.Drawing.SystemColors.Control
        Me.lblLastRetrievedDT.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLastRetrievedDT.Location = New System.Drawing.Point(0, 0)
        Me.lblLastRetrievedDT.Name = "lblLastRetrievedDT"
        Me.lblLastRetrievedDT.Size = New System.Drawing.Size(110, 26)
        Me.lblLastRetrievedDT.TabIndex = 16
        Me.lblLastRetrievedDT.Text = GetString("CTLP_LASTRET_1587")
        Me.lblLastRetrievedDT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlRetDT
        '
        Me.pnlRetDT.Controls.Add(Me.lblPCRetTimeVal)
        Me.pnlRetDT.Controls.Add(Me.lblPCRetTime)
        Me.pnlRetDT.Controls.Add(Me.Label1)
        Me.pnlRetDT.Controls.Add(Me.lblRetDTValue)
        Me.pnlRetDT.Controls.Add(Me.lblLastRetrievedDT)
        Me.pnlRetDT.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRetDT.Location = New System.Drawing.Point(0, 92)
        Me.pnlRetDT.Name = "pnlRetDT"
        Me.pnlRetDT.Size = New System.Drawing.Size(749, 26)
        Me.pnlRetDT.TabIndex = 18
        Me.pnlRetDT.Visible = False
        '
        'lblPCRetTimeVal
        '
        Me.lblPCRetTimeVal.BackColor = System.Drawing.Color.Honeydew
        Me.lblPCRetTimeVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPCRetTimeVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPCRetTimeVal.Font = New System.Drawing.Font(GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 6.75!, GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPCRetTimeVal.Location = New System.Drawing.Point(479, 0)
        Me.lblPCRetTimeVal.Name = "lblPCRetTimeVal"
        Me.lblPCRetTimeVal.Size = New System.Drawing.Size(270, 26)
        Me.lblPCRetTimeVal.TabIndex = 22
        Me.lblPCRetTimeVal.Visible = False
        '
        'lblPCRetTime
        '
        Me.lblPCRetTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblPCRetTime.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblPCRetTime.Location = New System.Drawing.Point(330, 0)
        Me.lblPCRetTime.Name = "lblPCRetTime"
        Me.lblPCRetTime.Size = New System.Drawing.Size(149, 26)
        Me.lblPCRetTime.TabIndex = 21
        Me.lblPCRetTime.Text = GetString("CTLP_PCTIMER_1588")
        Me.lblPCRetTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblPCRetTime.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(325, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(5, 26)
        Me.Label1.TabIndex = 20
        '
        'lblRetDTValue
        '
        Me.lblRetDTValue.BackColor = System.Drawing.Color.Honeydew
        Me.lblRetDTValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRetDTValue.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblRetDTValue.Font = New System.Drawing.Font(GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 6.75!, GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetDTValue.Location = New System.Drawing.Point(110, 0)
        Me.lblRetDTValue.Name = "lblRetDTValue"
        Me.lblRetDTValue.Size = New System.Drawing.Size(215, 26)
        Me.lblRetDTValue.TabIndex = 18
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(0, 118)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(749, 5)
        Me.Splitter2.TabIndex = 19
        Me.Splitter2.TabStop = False
        '
        'ctlProgramHeader
        '
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.pnlRetDT)
        Me.Controls.Add(Me.splControlBottom)
        Me.Controls.Add(Me.panBottom)
        Me.Controls.Add(Me.splMidHorDivider)
        Me.Controls.Add(Me.panBottomBuffer)
        Me.Controls.Add(Me.panTop)
        Me.Name = "ctlProgramHeader"
        Me.Size = New System.Drawing.Size(749, 129)
        Me.panTop.ResumeLayout(False)
        Me.panUR.ResumeLayout(False)
        Me.panUR2.ResumeLayout(False)
        Me.pnlTrueCount.ResumeLayout(False)
        Me.pnlTrueCount2.ResumeLayout(False)
        Me.panUR1.ResumeLayout(False)
        Me.panUR1.PerformLayout()
        Me.PanUM.ResumeLayout(False)
        Me.panUM2.ResumeLayout(False)
        Me.panUM1.ResumeLayout(False)
        CType(Me.udSeasonAdjust, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panUL.ResumeLayout(False)
        Me.panUL2.ResumeLayout(False)
        Me.panUL2.PerformLayout()
        Me.panUL1.ResumeLayout(False)
        Me.panUL1.PerformLayout()
        Me.panTopBuffer.ResumeLayout(False)
        Me.panBottom.ResumeLayout(False)
        Me.panBR.ResumeLayout(False)
        Me.panBL.ResumeLayout(False)
        CType(Me.udSmartstack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udSmartstackssg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRetDT.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
