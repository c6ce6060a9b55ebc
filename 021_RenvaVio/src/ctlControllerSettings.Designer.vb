Partial Public Class ctlControllerSettings
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlControllerSettings))
        Me.UltraGroupBoxCustom1 = New RenvaVio.UltraGroupBoxCustom
        Me.pnlET = New RenvaVio.ctlFlickerFreePanel
        Me.pnlETSend = New RenvaVio.ctlFlickerFreePanel
        Me.tbarETSensor = New System.Windows.Forms.ToolStrip
        Me.tbarBtnETSources = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tbarBtnSendETSensor = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbarUseSensor = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.pnlETThresholds = New RenvaVio.ctlFlickerFreePanel
        Me.pnlETValuesRight = New RenvaVio.ctlFlickerFreePanel
        Me.pnlETEnglishThresholds = New RenvaVio.ctlFlickerFreePanel
        Me.udMaxWind = New System.Windows.Forms.NumericUpDown
        Me.udMaxTemp = New System.Windows.Forms.NumericUpDown
        Me.udMaxRain = New System.Windows.Forms.NumericUpDown
        Me.pnlETMetricThresholds = New RenvaVio.ctlFlickerFreePanel
        Me.udMaxWindMetric = New System.Windows.Forms.NumericUpDown
        Me.udMaxTempMetric = New System.Windows.Forms.NumericUpDown
        Me.udMaxRainMetric = New System.Windows.Forms.NumericUpDown
        Me.Splitter13 = New System.Windows.Forms.Splitter
        Me.pnlETValuesLeft = New RenvaVio.ctlFlickerFreePanel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlETSensor = New RenvaVio.ctlFlickerFreePanel
        Me.pnlETSource = New RenvaVio.ctlFlickerFreePanel
        Me.cboETSource = New System.Windows.Forms.ComboBox
        Me.lblETSource = New System.Windows.Forms.Label
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.chkETInstalled = New System.Windows.Forms.CheckBox
        Me.pnlContactInfo = New RenvaVio.ctlFlickerFreePanel
        Me.Splitter7 = New System.Windows.Forms.Splitter
        Me.btnReset = New System.Windows.Forms.Button
        Me.pnlContactInfoContainer = New RenvaVio.ctlFlickerFreePanel
        Me.pnlContactInfoLines = New RenvaVio.ctlFlickerFreePanel
        Me.txtContactInfo4 = New System.Windows.Forms.TextBox
        Me.txtContactInfo3 = New System.Windows.Forms.TextBox
        Me.txtContactInfo2 = New System.Windows.Forms.TextBox
        Me.txtContactInfo1 = New System.Windows.Forms.TextBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlCILeft = New RenvaVio.ctlFlickerFreePanel
        Me.lblLine4 = New System.Windows.Forms.Label
        Me.lblLine3 = New System.Windows.Forms.Label
        Me.lblLine2 = New System.Windows.Forms.Label
        Me.lblLine1 = New System.Windows.Forms.Label
        Me.lblContactInfoHeader = New System.Windows.Forms.Label
        Me.pnlPump = New RenvaVio.ctlFlickerFreePanel
        Me.CtlPMVSettings1 = New RenvaVio.ctlPMVSettings
        Me.lblPumpMVSettings = New System.Windows.Forms.Label
        Me.pnlCtrl = New RenvaVio.ctlFlickerFreePanel
        Me.pnlACCDataTop = New RenvaVio.ctlFlickerFreePanel
        Me.pnlPropsRight = New RenvaVio.ctlFlickerFreePanel
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlAutoAdjustStationCount = New RenvaVio.ctlFlickerFreePanel
        Me.txtDetectedStationCount = New System.Windows.Forms.TextBox
        Me.btnAutoCorrectStationCount = New System.Windows.Forms.Button
        Me.pnlStCt = New RenvaVio.ctlFlickerFreePanel
        Me.btnCommCheck = New System.Windows.Forms.Button
        Me.txtStationCount = New System.Windows.Forms.TextBox
        Me.txtADM1Present = New System.Windows.Forms.TextBox
        Me.txtBoxFirmwareVersion = New System.Windows.Forms.TextBox
        Me.chkDST = New System.Windows.Forms.CheckBox
        Me.cboAddresses = New System.Windows.Forms.ComboBox
        Me.Splitter10 = New System.Windows.Forms.Splitter
        Me.pnlACCLeft = New RenvaVio.ctlFlickerFreePanel
        Me.Splitter9 = New System.Windows.Forms.Splitter
        Me.lblDetectedStationCount = New System.Windows.Forms.Label
        Me.lblStationCount = New System.Windows.Forms.Label
        Me.lblADM1 = New System.Windows.Forms.Label
        Me.lblRevNum = New System.Windows.Forms.Label
        Me.lblDaylightSavings = New System.Windows.Forms.Label
        Me.lblACCAddress = New System.Windows.Forms.Label
        Me.pnlFlow = New RenvaVio.ctlFlickerFreePanel
        Me.cboGPM = New System.Windows.Forms.ComboBox
        Me.lblUnits = New System.Windows.Forms.Label
        Me.Splitter12 = New System.Windows.Forms.Splitter
        Me.udMaxControllerFlow = New System.Windows.Forms.NumericUpDown
        Me.lblMaxWaterFlow = New System.Windows.Forms.Label
        Me.pnlDesc = New RenvaVio.ctlFlickerFreePanel
        Me.pnlDescRight = New RenvaVio.ctlFlickerFreePanel
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.pnlDescLeft = New RenvaVio.ctlFlickerFreePanel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.chkICCV2 = New System.Windows.Forms.CheckBox
        Me.pnlNameAndType = New RenvaVio.ctlFlickerFreePanel
        Me.pnlNameTypeRight = New RenvaVio.ctlFlickerFreePanel
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlNameTypeLeft = New RenvaVio.ctlFlickerFreePanel
        Me.lblType = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.lblControllerSettings = New System.Windows.Forms.Label
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.grpCtrl = New System.Windows.Forms.GroupBox
        Me.grpBoxPumpMVSettings = New System.Windows.Forms.GroupBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.UltraGroupBoxCustom1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBoxCustom1.SuspendLayout()
        Me.pnlET.SuspendLayout()
        Me.pnlETSend.SuspendLayout()
        Me.tbarETSensor.SuspendLayout()
        Me.pnlETThresholds.SuspendLayout()
        Me.pnlETValuesRight.SuspendLayout()
        Me.pnlETEnglishThresholds.SuspendLayout()
        CType(Me.udMaxWind, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udMaxTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udMaxRain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlETMetricThresholds.SuspendLayout()
        CType(Me.udMaxWindMetric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udMaxTempMetric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udMaxRainMetric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlETValuesLeft.SuspendLayout()
        Me.pnlETSensor.SuspendLayout()
        Me.pnlETSource.SuspendLayout()
        Me.pnlContactInfo.SuspendLayout()
        Me.pnlContactInfoContainer.SuspendLayout()
        Me.pnlContactInfoLines.SuspendLayout()
        Me.pnlCILeft.SuspendLayout()
        Me.pnlPump.SuspendLayout()
        Me.pnlCtrl.SuspendLayout()
        Me.pnlACCDataTop.SuspendLayout()
        Me.pnlPropsRight.SuspendLayout()
        Me.pnlAutoAdjustStationCount.SuspendLayout()
        Me.pnlStCt.SuspendLayout()
        Me.pnlACCLeft.SuspendLayout()
        Me.pnlFlow.SuspendLayout()
        CType(Me.udMaxControllerFlow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDesc.SuspendLayout()
        Me.pnlDescRight.SuspendLayout()
        Me.pnlDescLeft.SuspendLayout()
        Me.pnlNameAndType.SuspendLayout()
        Me.pnlNameTypeRight.SuspendLayout()
        Me.pnlNameTypeLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'Appearance1
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(156, Byte), Integer))
        Appearance1.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBoxCustom1.ContentAreaAppearance = Appearance1
        Me.UltraGroupBoxCustom1.Controls.Add(Me.pnlET)
        Me.UltraGroupBoxCustom1.Controls.Add(Me.pnlContactInfo)
        Me.UltraGroupBoxCustom1.Controls.Add(Me.pnlPump)
        Me.UltraGroupBoxCustom1.Controls.Add(Me.pnlCtrl)
        Me.UltraGroupBoxCustom1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBoxCustom1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBoxCustom1.Name = "UltraGroupBoxCustom1"
        Me.UltraGroupBoxCustom1.Size = New System.Drawing.Size(385, 598)
        Me.UltraGroupBoxCustom1.TabIndex = 0
        Me.UltraGroupBoxCustom1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'pnlET
        '
        Me.pnlET.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlET.Controls.Add(Me.pnlETSend)
        Me.pnlET.Controls.Add(Me.pnlETThresholds)
        Me.pnlET.Controls.Add(Me.pnlETSensor)
        Me.pnlET.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlET.Location = New System.Drawing.Point(3, 433)
        Me.pnlET.Name = "pnlET"
        Me.pnlET.Size = New System.Drawing.Size(379, 114)
        Me.pnlET.TabIndex = 21
        '
        'pnlETSend
        '
        Me.pnlETSend.Controls.Add(Me.tbarETSensor)
        Me.pnlETSend.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlETSend.Location = New System.Drawing.Point(0, 88)
        Me.pnlETSend.Name = "pnlETSend"
        Me.pnlETSend.Size = New System.Drawing.Size(377, 24)
        Me.pnlETSend.TabIndex = 21
        '
        'tbarETSensor
        '
        Me.tbarETSensor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbarBtnETSources, Me.ToolStripSeparator2, Me.tbarBtnSendETSensor, Me.ToolStripSeparator1, Me.tbarUseSensor, Me.ToolStripSeparator3})
        Me.tbarETSensor.Location = New System.Drawing.Point(0, 0)
        Me.tbarETSensor.Name = "tbarETSensor"
        Me.tbarETSensor.Size = New System.Drawing.Size(377, 27)
        Me.tbarETSensor.TabIndex = 0
        '
        'tbarBtnETSources
        '
        Me.tbarBtnETSources.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbarBtnETSources.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbarBtnETSources.Image = CType(resources.GetObject("tbarBtnETSources.Image"), System.Drawing.Image)
        Me.tbarBtnETSources.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbarBtnETSources.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnETSources.Name = "tbarBtnETSources"
        Me.tbarBtnETSources.Size = New System.Drawing.Size(38, 24)
        Me.tbarBtnETSources.ToolTipText = "CTLC_ETSOURC_1326"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 27)
        '
        'tbarBtnSendETSensor
        '
        Me.tbarBtnSendETSensor.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbarBtnSendETSensor.Image = CType(resources.GetObject("tbarBtnSendETSensor.Image"), System.Drawing.Image)
        Me.tbarBtnSendETSensor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnSendETSensor.Name = "tbarBtnSendETSensor"
        Me.tbarBtnSendETSensor.Size = New System.Drawing.Size(141, 24)
        Me.tbarBtnSendETSensor.Text = "CTLC_SENSORC_1327"
        Me.tbarBtnSendETSensor.ToolTipText = "CTLC_ETSENSO_1328"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        'tbarUseSensor
        '
        Me.tbarUseSensor.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbarUseSensor.Image = CType(resources.GetObject("tbarUseSensor.Image"), System.Drawing.Image)
        Me.tbarUseSensor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarUseSensor.Name = "tbarUseSensor"
        Me.tbarUseSensor.Size = New System.Drawing.Size(139, 24)
        Me.tbarUseSensor.Text = "CTLC_ETSENSO_1329"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 27)
        '
        'pnlETThresholds
        '
        Me.pnlETThresholds.Controls.Add(Me.pnlETValuesRight)
        Me.pnlETThresholds.Controls.Add(Me.Splitter13)
        Me.pnlETThresholds.Controls.Add(Me.pnlETValuesLeft)
        Me.pnlETThresholds.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlETThresholds.Location = New System.Drawing.Point(0, 27)
        Me.pnlETThresholds.Name = "pnlETThresholds"
        Me.pnlETThresholds.Size = New System.Drawing.Size(377, 58)
        Me.pnlETThresholds.TabIndex = 20
        '
        'pnlETValuesRight
        '
        Me.pnlETValuesRight.Controls.Add(Me.pnlETEnglishThresholds)
        Me.pnlETValuesRight.Controls.Add(Me.pnlETMetricThresholds)
        Me.pnlETValuesRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlETValuesRight.Location = New System.Drawing.Point(117, 0)
        Me.pnlETValuesRight.Name = "pnlETValuesRight"
        Me.pnlETValuesRight.Size = New System.Drawing.Size(260, 58)
        Me.pnlETValuesRight.TabIndex = 30
        '
        'pnlETEnglishThresholds
        '
        Me.pnlETEnglishThresholds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlETEnglishThresholds.Controls.Add(Me.udMaxWind)
        Me.pnlETEnglishThresholds.Controls.Add(Me.udMaxTemp)
        Me.pnlETEnglishThresholds.Controls.Add(Me.udMaxRain)
        Me.pnlETEnglishThresholds.Location = New System.Drawing.Point(0, 0)
        Me.pnlETEnglishThresholds.Name = "pnlETEnglishThresholds"
        Me.pnlETEnglishThresholds.Size = New System.Drawing.Size(261, 60)
        Me.pnlETEnglishThresholds.TabIndex = 1
        '
        'udMaxWind
        '
        Me.udMaxWind.Dock = System.Windows.Forms.DockStyle.Top
        Me.udMaxWind.Location = New System.Drawing.Point(0, 40)
        Me.udMaxWind.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.udMaxWind.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udMaxWind.Name = "udMaxWind"
        Me.udMaxWind.Size = New System.Drawing.Size(261, 20)
        Me.udMaxWind.TabIndex = 1
        Me.udMaxWind.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udMaxWind.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'udMaxTemp
        '
        Me.udMaxTemp.Dock = System.Windows.Forms.DockStyle.Top
        Me.udMaxTemp.Location = New System.Drawing.Point(0, 20)
        Me.udMaxTemp.Maximum = New Decimal(New Integer() {45, 0, 0, 0})
        Me.udMaxTemp.Minimum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.udMaxTemp.Name = "udMaxTemp"
        Me.udMaxTemp.Size = New System.Drawing.Size(261, 20)
        Me.udMaxTemp.TabIndex = 0
        Me.udMaxTemp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udMaxTemp.Value = New Decimal(New Integer() {35, 0, 0, 0})
        '
        'udMaxRain
        '
        Me.udMaxRain.DecimalPlaces = 2
        Me.udMaxRain.Dock = System.Windows.Forms.DockStyle.Top
        Me.udMaxRain.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.udMaxRain.Location = New System.Drawing.Point(0, 0)
        Me.udMaxRain.Maximum = New Decimal(New Integer() {999, 0, 0, 131072})
        Me.udMaxRain.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.udMaxRain.Name = "udMaxRain"
        Me.udMaxRain.Size = New System.Drawing.Size(261, 20)
        Me.udMaxRain.TabIndex = 0
        Me.udMaxRain.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udMaxRain.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'pnlETMetricThresholds
        '
        Me.pnlETMetricThresholds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlETMetricThresholds.Controls.Add(Me.udMaxWindMetric)
        Me.pnlETMetricThresholds.Controls.Add(Me.udMaxTempMetric)
        Me.pnlETMetricThresholds.Controls.Add(Me.udMaxRainMetric)
        Me.pnlETMetricThresholds.Location = New System.Drawing.Point(0, 0)
        Me.pnlETMetricThresholds.Name = "pnlETMetricThresholds"
        Me.pnlETMetricThresholds.Size = New System.Drawing.Size(261, 60)
        Me.pnlETMetricThresholds.TabIndex = 2
        '
        'udMaxWindMetric
        '
        Me.udMaxWindMetric.DecimalPlaces = 1
        Me.udMaxWindMetric.Dock = System.Windows.Forms.DockStyle.Top
        Me.udMaxWindMetric.Increment = New Decimal(New Integer() {1577, 0, 0, 196608})
        Me.udMaxWindMetric.Location = New System.Drawing.Point(0, 40)
        Me.udMaxWindMetric.Maximum = New Decimal(New Integer() {80467, 0, 0, 196608})
        Me.udMaxWindMetric.Minimum = New Decimal(New Integer() {1609, 0, 0, 196608})
        Me.udMaxWindMetric.Name = "udMaxWindMetric"
        Me.udMaxWindMetric.Size = New System.Drawing.Size(261, 20)
        Me.udMaxWindMetric.TabIndex = 3
        Me.udMaxWindMetric.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udMaxWindMetric.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'udMaxTempMetric
        '
        Me.udMaxTempMetric.DecimalPlaces = 1
        Me.udMaxTempMetric.Dock = System.Windows.Forms.DockStyle.Top
        Me.udMaxTempMetric.Increment = New Decimal(New Integer() {555, 0, 0, 196608})
        Me.udMaxTempMetric.Location = New System.Drawing.Point(0, 20)
        Me.udMaxTempMetric.Maximum = New Decimal(New Integer() {72222222, 0, 0, 458752})
        Me.udMaxTempMetric.Minimum = New Decimal(New Integer() {38888889, 0, 0, -2147024896})
        Me.udMaxTempMetric.Name = "udMaxTempMetric"
        Me.udMaxTempMetric.Size = New System.Drawing.Size(261, 20)
        Me.udMaxTempMetric.TabIndex = 2
        Me.udMaxTempMetric.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'udMaxRainMetric
        '
        Me.udMaxRainMetric.DecimalPlaces = 2
        Me.udMaxRainMetric.Dock = System.Windows.Forms.DockStyle.Top
        Me.udMaxRainMetric.Increment = New Decimal(New Integer() {254, 0, 0, 196608})
        Me.udMaxRainMetric.Location = New System.Drawing.Point(0, 0)
        Me.udMaxRainMetric.Maximum = New Decimal(New Integer() {25375, 0, 0, 131072})
        Me.udMaxRainMetric.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.udMaxRainMetric.Name = "udMaxRainMetric"
        Me.udMaxRainMetric.Size = New System.Drawing.Size(261, 20)
        Me.udMaxRainMetric.TabIndex = 1
        Me.udMaxRainMetric.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udMaxRainMetric.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'Splitter13
        '
        Me.Splitter13.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter13.Location = New System.Drawing.Point(112, 0)
        Me.Splitter13.Name = "Splitter13"
        Me.Splitter13.Size = New System.Drawing.Size(5, 58)
        Me.Splitter13.TabIndex = 29
        Me.Splitter13.TabStop = False
        '
        'pnlETValuesLeft
        '
        Me.pnlETValuesLeft.Controls.Add(Me.Label3)
        Me.pnlETValuesLeft.Controls.Add(Me.Label1)
        Me.pnlETValuesLeft.Controls.Add(Me.Label2)
        Me.pnlETValuesLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlETValuesLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlETValuesLeft.Name = "pnlETValuesLeft"
        Me.pnlETValuesLeft.Size = New System.Drawing.Size(112, 58)
        Me.pnlETValuesLeft.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Gainsboro
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 20)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "CTLC_WIND_1330"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gainsboro
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 20)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "CTLC_TEMP_1331"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Gainsboro
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 20)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "CTLC_RAINMAX_1332"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlETSensor
        '
        Me.pnlETSensor.BackColor = System.Drawing.Color.LightGray
        Me.pnlETSensor.Controls.Add(Me.pnlETSource)
        Me.pnlETSensor.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlETSensor.Location = New System.Drawing.Point(0, 0)
        Me.pnlETSensor.Name = "pnlETSensor"
        Me.pnlETSensor.Size = New System.Drawing.Size(377, 27)
        Me.pnlETSensor.TabIndex = 19
        '
        'pnlETSource
        '
        Me.pnlETSource.Controls.Add(Me.cboETSource)
        Me.pnlETSource.Controls.Add(Me.lblETSource)
        Me.pnlETSource.Controls.Add(Me.Splitter3)
        Me.pnlETSource.Controls.Add(Me.chkETInstalled)
        Me.pnlETSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlETSource.Location = New System.Drawing.Point(0, 0)
        Me.pnlETSource.Name = "pnlETSource"
        Me.pnlETSource.Size = New System.Drawing.Size(377, 24)
        Me.pnlETSource.TabIndex = 5
        '
        'cboETSource
        '
        Me.cboETSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboETSource.Location = New System.Drawing.Point(198, 0)
        Me.cboETSource.Name = "cboETSource"
        Me.cboETSource.Size = New System.Drawing.Size(179, 21)
        Me.cboETSource.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.cboETSource, "CTLC_ETSOURC_1325")
        '
        'lblETSource
        '
        Me.lblETSource.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblETSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblETSource.Location = New System.Drawing.Point(143, 0)
        Me.lblETSource.Name = "lblETSource"
        Me.lblETSource.Size = New System.Drawing.Size(55, 24)
        Me.lblETSource.TabIndex = 31
        Me.lblETSource.Text = "CTLC_SOURCE_1333"
        Me.lblETSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Location = New System.Drawing.Point(138, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(5, 24)
        Me.Splitter3.TabIndex = 30
        Me.Splitter3.TabStop = False
        '
        'chkETInstalled
        '
        Me.chkETInstalled.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkETInstalled.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkETInstalled.Location = New System.Drawing.Point(0, 0)
        Me.chkETInstalled.Name = "chkETInstalled"
        Me.chkETInstalled.Size = New System.Drawing.Size(138, 24)
        Me.chkETInstalled.TabIndex = 4
        Me.chkETInstalled.Text = "CTLC_ETSENSO_1323"
        Me.ToolTip1.SetToolTip(Me.chkETInstalled, "CTLC_ETSENSO_1324")
        Me.chkETInstalled.UseVisualStyleBackColor = True
        '
        'pnlContactInfo
        '
        Me.pnlContactInfo.Controls.Add(Me.Splitter7)
        Me.pnlContactInfo.Controls.Add(Me.btnReset)
        Me.pnlContactInfo.Controls.Add(Me.pnlContactInfoContainer)
        Me.pnlContactInfo.Controls.Add(Me.lblContactInfoHeader)
        Me.pnlContactInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlContactInfo.Location = New System.Drawing.Point(3, 327)
        Me.pnlContactInfo.Name = "pnlContactInfo"
        Me.pnlContactInfo.Size = New System.Drawing.Size(379, 106)
        Me.pnlContactInfo.TabIndex = 20
        '
        'Splitter7
        '
        Me.Splitter7.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter7.Enabled = False
        Me.Splitter7.Location = New System.Drawing.Point(0, 101)
        Me.Splitter7.Name = "Splitter7"
        Me.Splitter7.Size = New System.Drawing.Size(379, 5)
        Me.Splitter7.TabIndex = 29
        Me.Splitter7.TabStop = False
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReset.Location = New System.Drawing.Point(250, 0)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(129, 20)
        Me.btnReset.TabIndex = 27
        Me.btnReset.Text = "CTLC_RESETCO_1318"
        '
        'pnlContactInfoContainer
        '
        Me.pnlContactInfoContainer.Controls.Add(Me.pnlContactInfoLines)
        Me.pnlContactInfoContainer.Controls.Add(Me.Splitter1)
        Me.pnlContactInfoContainer.Controls.Add(Me.pnlCILeft)
        Me.pnlContactInfoContainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlContactInfoContainer.Location = New System.Drawing.Point(0, 20)
        Me.pnlContactInfoContainer.Name = "pnlContactInfoContainer"
        Me.pnlContactInfoContainer.Size = New System.Drawing.Size(379, 83)
        Me.pnlContactInfoContainer.TabIndex = 28
        '
        'pnlContactInfoLines
        '
        Me.pnlContactInfoLines.Controls.Add(Me.txtContactInfo4)
        Me.pnlContactInfoLines.Controls.Add(Me.txtContactInfo3)
        Me.pnlContactInfoLines.Controls.Add(Me.txtContactInfo2)
        Me.pnlContactInfoLines.Controls.Add(Me.txtContactInfo1)
        Me.pnlContactInfoLines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContactInfoLines.Location = New System.Drawing.Point(118, 0)
        Me.pnlContactInfoLines.Name = "pnlContactInfoLines"
        Me.pnlContactInfoLines.Size = New System.Drawing.Size(261, 83)
        Me.pnlContactInfoLines.TabIndex = 29
        '
        'txtContactInfo4
        '
        Me.txtContactInfo4.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtContactInfo4.Location = New System.Drawing.Point(0, 60)
        Me.txtContactInfo4.MaxLength = 0
        Me.txtContactInfo4.Name = "txtContactInfo4"
        Me.txtContactInfo4.Size = New System.Drawing.Size(261, 20)
        Me.txtContactInfo4.TabIndex = 12
        '
        'txtContactInfo3
        '
        Me.txtContactInfo3.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtContactInfo3.Location = New System.Drawing.Point(0, 40)
        Me.txtContactInfo3.MaxLength = 0
        Me.txtContactInfo3.Name = "txtContactInfo3"
        Me.txtContactInfo3.Size = New System.Drawing.Size(261, 20)
        Me.txtContactInfo3.TabIndex = 12
        '
        'txtContactInfo2
        '
        Me.txtContactInfo2.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtContactInfo2.Location = New System.Drawing.Point(0, 20)
        Me.txtContactInfo2.MaxLength = 0
        Me.txtContactInfo2.Name = "txtContactInfo2"
        Me.txtContactInfo2.Size = New System.Drawing.Size(261, 20)
        Me.txtContactInfo2.TabIndex = 18
        '
        'txtContactInfo1
        '
        Me.txtContactInfo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtContactInfo1.Location = New System.Drawing.Point(0, 0)
        Me.txtContactInfo1.MaxLength = 0
        Me.txtContactInfo1.Name = "txtContactInfo1"
        Me.txtContactInfo1.Size = New System.Drawing.Size(261, 20)
        Me.txtContactInfo1.TabIndex = 12
        Me.txtContactInfo1.Text = "00000000000000000000"
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Location = New System.Drawing.Point(113, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 83)
        Me.Splitter1.TabIndex = 28
        Me.Splitter1.TabStop = False
        '
        'pnlCILeft
        '
        Me.pnlCILeft.Controls.Add(Me.lblLine4)
        Me.pnlCILeft.Controls.Add(Me.lblLine3)
        Me.pnlCILeft.Controls.Add(Me.lblLine2)
        Me.pnlCILeft.Controls.Add(Me.lblLine1)
        Me.pnlCILeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCILeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlCILeft.Name = "pnlCILeft"
        Me.pnlCILeft.Size = New System.Drawing.Size(113, 83)
        Me.pnlCILeft.TabIndex = 26
        '
        'lblLine4
        '
        Me.lblLine4.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLine4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLine4.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLine4.Location = New System.Drawing.Point(0, 60)
        Me.lblLine4.Name = "lblLine4"
        Me.lblLine4.Size = New System.Drawing.Size(113, 20)
        Me.lblLine4.TabIndex = 25
        Me.lblLine4.Text = "CTLC_LINE4_1319"
        Me.lblLine4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLine3
        '
        Me.lblLine3.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLine3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLine3.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLine3.Location = New System.Drawing.Point(0, 40)
        Me.lblLine3.Name = "lblLine3"
        Me.lblLine3.Size = New System.Drawing.Size(113, 20)
        Me.lblLine3.TabIndex = 24
        Me.lblLine3.Text = "CTLC_LINE3_1320"
        Me.lblLine3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLine2
        '
        Me.lblLine2.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLine2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLine2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLine2.Location = New System.Drawing.Point(0, 20)
        Me.lblLine2.Name = "lblLine2"
        Me.lblLine2.Size = New System.Drawing.Size(113, 20)
        Me.lblLine2.TabIndex = 23
        Me.lblLine2.Text = "CTLC_LINE2_1321"
        Me.lblLine2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLine1
        '
        Me.lblLine1.BackColor = System.Drawing.Color.Gainsboro
        Me.lblLine1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLine1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLine1.Location = New System.Drawing.Point(0, 0)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(113, 20)
        Me.lblLine1.TabIndex = 22
        Me.lblLine1.Text = "CTLC_LINE1_1322"
        Me.lblLine1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblContactInfoHeader
        '
        Me.lblContactInfoHeader.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblContactInfoHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblContactInfoHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactInfoHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContactInfoHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblContactInfoHeader.Name = "lblContactInfoHeader"
        Me.lblContactInfoHeader.Size = New System.Drawing.Size(379, 20)
        Me.lblContactInfoHeader.TabIndex = 16
        Me.lblContactInfoHeader.Text = "SYNC_CONTACT_697"
        Me.lblContactInfoHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlPump
        '
        Me.pnlPump.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlPump.Controls.Add(Me.CtlPMVSettings1)
        Me.pnlPump.Controls.Add(Me.lblPumpMVSettings)
        Me.pnlPump.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPump.Location = New System.Drawing.Point(3, 240)
        Me.pnlPump.Name = "pnlPump"
        Me.pnlPump.Size = New System.Drawing.Size(379, 87)
        Me.pnlPump.TabIndex = 13
        '
        'CtlPMVSettings1
        '
        Me.CtlPMVSettings1.BackColor = System.Drawing.SystemColors.Control
        Me.CtlPMVSettings1.Controller = Nothing
        Me.CtlPMVSettings1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlPMVSettings1.Location = New System.Drawing.Point(0, 20)
        Me.CtlPMVSettings1.Name = "CtlPMVSettings1"
        Me.CtlPMVSettings1.Size = New System.Drawing.Size(379, 67)
        Me.CtlPMVSettings1.TabIndex = 10
        '
        'lblPumpMVSettings
        '
        Me.lblPumpMVSettings.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblPumpMVSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPumpMVSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPumpMVSettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPumpMVSettings.Location = New System.Drawing.Point(0, 0)
        Me.lblPumpMVSettings.Name = "lblPumpMVSettings"
        Me.lblPumpMVSettings.Size = New System.Drawing.Size(379, 20)
        Me.lblPumpMVSettings.TabIndex = 1
        Me.lblPumpMVSettings.Text = "CTLC_PUMPMAS_1317"
        Me.lblPumpMVSettings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlCtrl
        '
        Me.pnlCtrl.Controls.Add(Me.pnlACCDataTop)
        Me.pnlCtrl.Controls.Add(Me.pnlFlow)
        Me.pnlCtrl.Controls.Add(Me.pnlDesc)
        Me.pnlCtrl.Controls.Add(Me.pnlNameAndType)
        Me.pnlCtrl.Controls.Add(Me.lblControllerSettings)
        Me.pnlCtrl.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCtrl.Location = New System.Drawing.Point(3, 0)
        Me.pnlCtrl.Name = "pnlCtrl"
        Me.pnlCtrl.Size = New System.Drawing.Size(379, 240)
        Me.pnlCtrl.TabIndex = 12
        '
        'pnlACCDataTop
        '
        Me.pnlACCDataTop.Controls.Add(Me.pnlPropsRight)
        Me.pnlACCDataTop.Controls.Add(Me.Splitter10)
        Me.pnlACCDataTop.Controls.Add(Me.pnlACCLeft)
        Me.pnlACCDataTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlACCDataTop.Location = New System.Drawing.Point(0, 112)
        Me.pnlACCDataTop.Name = "pnlACCDataTop"
        Me.pnlACCDataTop.Size = New System.Drawing.Size(379, 126)
        Me.pnlACCDataTop.TabIndex = 37
        '
        'pnlPropsRight
        '
        Me.pnlPropsRight.Controls.Add(Me.Splitter5)
        Me.pnlPropsRight.Controls.Add(Me.pnlAutoAdjustStationCount)
        Me.pnlPropsRight.Controls.Add(Me.pnlStCt)
        Me.pnlPropsRight.Controls.Add(Me.txtADM1Present)
        Me.pnlPropsRight.Controls.Add(Me.txtBoxFirmwareVersion)
        Me.pnlPropsRight.Controls.Add(Me.chkDST)
        Me.pnlPropsRight.Controls.Add(Me.cboAddresses)
        Me.pnlPropsRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPropsRight.Location = New System.Drawing.Point(173, 0)
        Me.pnlPropsRight.Name = "pnlPropsRight"
        Me.pnlPropsRight.Size = New System.Drawing.Size(206, 126)
        Me.pnlPropsRight.TabIndex = 37
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 121)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(206, 5)
        Me.Splitter5.TabIndex = 51
        Me.Splitter5.TabStop = False
        '
        'pnlAutoAdjustStationCount
        '
        Me.pnlAutoAdjustStationCount.Controls.Add(Me.txtDetectedStationCount)
        Me.pnlAutoAdjustStationCount.Controls.Add(Me.btnAutoCorrectStationCount)
        Me.pnlAutoAdjustStationCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAutoAdjustStationCount.Location = New System.Drawing.Point(0, 101)
        Me.pnlAutoAdjustStationCount.Name = "pnlAutoAdjustStationCount"
        Me.pnlAutoAdjustStationCount.Size = New System.Drawing.Size(206, 20)
        Me.pnlAutoAdjustStationCount.TabIndex = 50
        '
        'txtDetectedStationCount
        '
        Me.txtDetectedStationCount.BackColor = System.Drawing.Color.Silver
        Me.txtDetectedStationCount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDetectedStationCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDetectedStationCount.Location = New System.Drawing.Point(0, 0)
        Me.txtDetectedStationCount.Name = "txtDetectedStationCount"
        Me.txtDetectedStationCount.ReadOnly = True
        Me.txtDetectedStationCount.Size = New System.Drawing.Size(99, 20)
        Me.txtDetectedStationCount.TabIndex = 51
        Me.txtDetectedStationCount.Text = "CTLC_NA_2149"
        Me.txtDetectedStationCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnAutoCorrectStationCount
        '
        Me.btnAutoCorrectStationCount.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnAutoCorrectStationCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAutoCorrectStationCount.Image = CType(resources.GetObject("btnAutoCorrectStationCount.Image"), System.Drawing.Image)
        Me.btnAutoCorrectStationCount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAutoCorrectStationCount.Location = New System.Drawing.Point(99, 0)
        Me.btnAutoCorrectStationCount.Name = "btnAutoCorrectStationCount"
        Me.btnAutoCorrectStationCount.Size = New System.Drawing.Size(107, 20)
        Me.btnAutoCorrectStationCount.TabIndex = 50
        Me.btnAutoCorrectStationCount.Text = "CTLC_COUNT_1305"
        Me.ToolTip1.SetToolTip(Me.btnAutoCorrectStationCount, "CTLC_AUTOCOR_1306")
        '
        'pnlStCt
        '
        Me.pnlStCt.Controls.Add(Me.btnCommCheck)
        Me.pnlStCt.Controls.Add(Me.txtStationCount)
        Me.pnlStCt.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStCt.Location = New System.Drawing.Point(0, 81)
        Me.pnlStCt.Name = "pnlStCt"
        Me.pnlStCt.Size = New System.Drawing.Size(206, 20)
        Me.pnlStCt.TabIndex = 49
        '
        'btnCommCheck
        '
        Me.btnCommCheck.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCommCheck.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCommCheck.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCommCheck.Location = New System.Drawing.Point(99, 0)
        Me.btnCommCheck.Name = "btnCommCheck"
        Me.btnCommCheck.Size = New System.Drawing.Size(107, 20)
        Me.btnCommCheck.TabIndex = 41
        Me.btnCommCheck.Text = "CTLC_COMMCHE_1286"
        Me.btnCommCheck.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnCommCheck, "CTLC_PERFORM_1287")
        '
        'txtStationCount
        '
        Me.txtStationCount.BackColor = System.Drawing.Color.Honeydew
        Me.txtStationCount.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtStationCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStationCount.Location = New System.Drawing.Point(0, 0)
        Me.txtStationCount.Name = "txtStationCount"
        Me.txtStationCount.ReadOnly = True
        Me.txtStationCount.Size = New System.Drawing.Size(99, 20)
        Me.txtStationCount.TabIndex = 40
        Me.txtStationCount.Text = "42"
        Me.txtStationCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtADM1Present
        '
        Me.txtADM1Present.BackColor = System.Drawing.Color.Silver
        Me.txtADM1Present.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtADM1Present.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtADM1Present.Location = New System.Drawing.Point(0, 61)
        Me.txtADM1Present.Name = "txtADM1Present"
        Me.txtADM1Present.ReadOnly = True
        Me.txtADM1Present.Size = New System.Drawing.Size(206, 20)
        Me.txtADM1Present.TabIndex = 38
        Me.txtADM1Present.Text = "CTLC_NA_2149"
        Me.txtADM1Present.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtBoxFirmwareVersion
        '
        Me.txtBoxFirmwareVersion.BackColor = System.Drawing.Color.Silver
        Me.txtBoxFirmwareVersion.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtBoxFirmwareVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBoxFirmwareVersion.Location = New System.Drawing.Point(0, 41)
        Me.txtBoxFirmwareVersion.Name = "txtBoxFirmwareVersion"
        Me.txtBoxFirmwareVersion.ReadOnly = True
        Me.txtBoxFirmwareVersion.Size = New System.Drawing.Size(206, 20)
        Me.txtBoxFirmwareVersion.TabIndex = 37
        Me.txtBoxFirmwareVersion.Text = "CTLC_NA_2149"
        Me.txtBoxFirmwareVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkDST
        '
        Me.chkDST.BackColor = System.Drawing.SystemColors.Control
        Me.chkDST.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkDST.Checked = True
        Me.chkDST.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDST.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkDST.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDST.Location = New System.Drawing.Point(0, 21)
        Me.chkDST.Name = "chkDST"
        Me.chkDST.Size = New System.Drawing.Size(206, 20)
        Me.chkDST.TabIndex = 35
        Me.chkDST.UseVisualStyleBackColor = False
        '
        'cboAddresses
        '
        Me.cboAddresses.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboAddresses.Location = New System.Drawing.Point(0, 0)
        Me.cboAddresses.Name = "cboAddresses"
        Me.cboAddresses.Size = New System.Drawing.Size(206, 21)
        Me.cboAddresses.TabIndex = 22
        '
        'Splitter10
        '
        Me.Splitter10.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter10.Location = New System.Drawing.Point(168, 0)
        Me.Splitter10.Name = "Splitter10"
        Me.Splitter10.Size = New System.Drawing.Size(5, 126)
        Me.Splitter10.TabIndex = 35
        Me.Splitter10.TabStop = False
        '
        'pnlACCLeft
        '
        Me.pnlACCLeft.Controls.Add(Me.Splitter9)
        Me.pnlACCLeft.Controls.Add(Me.lblDetectedStationCount)
        Me.pnlACCLeft.Controls.Add(Me.lblStationCount)
        Me.pnlACCLeft.Controls.Add(Me.lblADM1)
        Me.pnlACCLeft.Controls.Add(Me.lblRevNum)
        Me.pnlACCLeft.Controls.Add(Me.lblDaylightSavings)
        Me.pnlACCLeft.Controls.Add(Me.lblACCAddress)
        Me.pnlACCLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlACCLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlACCLeft.Name = "pnlACCLeft"
        Me.pnlACCLeft.Size = New System.Drawing.Size(168, 126)
        Me.pnlACCLeft.TabIndex = 34
        '
        'Splitter9
        '
        Me.Splitter9.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter9.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter9.Enabled = False
        Me.Splitter9.Location = New System.Drawing.Point(0, 121)
        Me.Splitter9.Name = "Splitter9"
        Me.Splitter9.Size = New System.Drawing.Size(168, 5)
        Me.Splitter9.TabIndex = 44
        Me.Splitter9.TabStop = False
        '
        'lblDetectedStationCount
        '
        Me.lblDetectedStationCount.BackColor = System.Drawing.Color.LightSlateGray
        Me.lblDetectedStationCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDetectedStationCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDetectedStationCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDetectedStationCount.Location = New System.Drawing.Point(0, 101)
        Me.lblDetectedStationCount.Name = "lblDetectedStationCount"
        Me.lblDetectedStationCount.Size = New System.Drawing.Size(168, 20)
        Me.lblDetectedStationCount.TabIndex = 43
        Me.lblDetectedStationCount.Text = "CTLC_STATION_1307"
        Me.lblDetectedStationCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStationCount
        '
        Me.lblStationCount.BackColor = System.Drawing.Color.Gainsboro
        Me.lblStationCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStationCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStationCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStationCount.Location = New System.Drawing.Point(0, 81)
        Me.lblStationCount.Name = "lblStationCount"
        Me.lblStationCount.Size = New System.Drawing.Size(168, 20)
        Me.lblStationCount.TabIndex = 42
        Me.lblStationCount.Text = "CTLC_STATION_1308"
        Me.lblStationCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblADM1
        '
        Me.lblADM1.BackColor = System.Drawing.Color.Gainsboro
        Me.lblADM1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblADM1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblADM1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblADM1.Location = New System.Drawing.Point(0, 61)
        Me.lblADM1.Name = "lblADM1"
        Me.lblADM1.Size = New System.Drawing.Size(168, 20)
        Me.lblADM1.TabIndex = 40
        Me.lblADM1.Text = "CTLC_ADM_1309"
        Me.lblADM1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRevNum
        '
        Me.lblRevNum.BackColor = System.Drawing.Color.Gainsboro
        Me.lblRevNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRevNum.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRevNum.Location = New System.Drawing.Point(0, 41)
        Me.lblRevNum.Name = "lblRevNum"
        Me.lblRevNum.Size = New System.Drawing.Size(168, 20)
        Me.lblRevNum.TabIndex = 39
        Me.lblRevNum.Text = "CTLC_FACEPAC_1310"
        Me.lblRevNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDaylightSavings
        '
        Me.lblDaylightSavings.BackColor = System.Drawing.Color.Gainsboro
        Me.lblDaylightSavings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDaylightSavings.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDaylightSavings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDaylightSavings.Location = New System.Drawing.Point(0, 21)
        Me.lblDaylightSavings.Name = "lblDaylightSavings"
        Me.lblDaylightSavings.Size = New System.Drawing.Size(168, 20)
        Me.lblDaylightSavings.TabIndex = 37
        Me.lblDaylightSavings.Text = "CTLC_USEDAYL_1311"
        Me.lblDaylightSavings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblACCAddress
        '
        Me.lblACCAddress.BackColor = System.Drawing.Color.Gainsboro
        Me.lblACCAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblACCAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblACCAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblACCAddress.Location = New System.Drawing.Point(0, 0)
        Me.lblACCAddress.Name = "lblACCAddress"
        Me.lblACCAddress.Size = New System.Drawing.Size(168, 21)
        Me.lblACCAddress.TabIndex = 23
        Me.lblACCAddress.Text = "CTLC_ACCADDR_1312"
        Me.lblACCAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlFlow
        '
        Me.pnlFlow.Controls.Add(Me.cboGPM)
        Me.pnlFlow.Controls.Add(Me.lblUnits)
        Me.pnlFlow.Controls.Add(Me.Splitter12)
        Me.pnlFlow.Controls.Add(Me.udMaxControllerFlow)
        Me.pnlFlow.Controls.Add(Me.lblMaxWaterFlow)
        Me.pnlFlow.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFlow.Location = New System.Drawing.Point(0, 91)
        Me.pnlFlow.Name = "pnlFlow"
        Me.pnlFlow.Size = New System.Drawing.Size(379, 21)
        Me.pnlFlow.TabIndex = 23
        '
        'cboGPM
        '
        Me.cboGPM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboGPM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGPM.Location = New System.Drawing.Point(279, 0)
        Me.cboGPM.Name = "cboGPM"
        Me.cboGPM.Size = New System.Drawing.Size(100, 21)
        Me.cboGPM.TabIndex = 16
        '
        'lblUnits
        '
        Me.lblUnits.BackColor = System.Drawing.Color.Gainsboro
        Me.lblUnits.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUnits.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblUnits.Location = New System.Drawing.Point(212, 0)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(67, 21)
        Me.lblUnits.TabIndex = 15
        Me.lblUnits.Text = "FRMD_UNITS_334"
        Me.lblUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter12
        '
        Me.Splitter12.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter12.Location = New System.Drawing.Point(207, 0)
        Me.Splitter12.Name = "Splitter12"
        Me.Splitter12.Size = New System.Drawing.Size(5, 21)
        Me.Splitter12.TabIndex = 14
        Me.Splitter12.TabStop = False
        '
        'udMaxControllerFlow
        '
        Me.udMaxControllerFlow.Dock = System.Windows.Forms.DockStyle.Left
        Me.udMaxControllerFlow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.udMaxControllerFlow.Location = New System.Drawing.Point(118, 0)
        Me.udMaxControllerFlow.Maximum = New Decimal(New Integer() {25000, 0, 0, 0})
        Me.udMaxControllerFlow.Name = "udMaxControllerFlow"
        Me.udMaxControllerFlow.Size = New System.Drawing.Size(89, 21)
        Me.udMaxControllerFlow.TabIndex = 10
        Me.udMaxControllerFlow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udMaxControllerFlow.ThousandsSeparator = True
        '
        'lblMaxWaterFlow
        '
        Me.lblMaxWaterFlow.BackColor = System.Drawing.Color.Gainsboro
        Me.lblMaxWaterFlow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMaxWaterFlow.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMaxWaterFlow.Location = New System.Drawing.Point(0, 0)
        Me.lblMaxWaterFlow.Name = "lblMaxWaterFlow"
        Me.lblMaxWaterFlow.Size = New System.Drawing.Size(118, 21)
        Me.lblMaxWaterFlow.TabIndex = 3
        Me.lblMaxWaterFlow.Text = "CTLC_VERIFYF_1313"
        Me.lblMaxWaterFlow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlDesc
        '
        Me.pnlDesc.Controls.Add(Me.pnlDescRight)
        Me.pnlDesc.Controls.Add(Me.Splitter4)
        Me.pnlDesc.Controls.Add(Me.pnlDescLeft)
        Me.pnlDesc.Controls.Add(Me.chkICCV2)
        Me.pnlDesc.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDesc.Location = New System.Drawing.Point(0, 62)
        Me.pnlDesc.Name = "pnlDesc"
        Me.pnlDesc.Size = New System.Drawing.Size(379, 29)
        Me.pnlDesc.TabIndex = 21
        '
        'pnlDescRight
        '
        Me.pnlDescRight.Controls.Add(Me.txtDescription)
        Me.pnlDescRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDescRight.Location = New System.Drawing.Point(173, 0)
        Me.pnlDescRight.Name = "pnlDescRight"
        Me.pnlDescRight.Size = New System.Drawing.Size(206, 29)
        Me.pnlDescRight.TabIndex = 14
        '
        'txtDescription
        '
        Me.txtDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDescription.Location = New System.Drawing.Point(0, 0)
        Me.txtDescription.MaxLength = 50
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(206, 29)
        Me.txtDescription.TabIndex = 12
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Location = New System.Drawing.Point(168, 0)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(5, 29)
        Me.Splitter4.TabIndex = 13
        Me.Splitter4.TabStop = False
        '
        'pnlDescLeft
        '
        Me.pnlDescLeft.Controls.Add(Me.lblDescription)
        Me.pnlDescLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlDescLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlDescLeft.Name = "pnlDescLeft"
        Me.pnlDescLeft.Size = New System.Drawing.Size(168, 29)
        Me.pnlDescLeft.TabIndex = 12
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.Gainsboro
        Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(168, 29)
        Me.lblDescription.TabIndex = 3
        Me.lblDescription.Text = "CTLC_DESCRIP_1314"
        '
        'chkICCV2
        '
        Me.chkICCV2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkICCV2.Location = New System.Drawing.Point(8, 108)
        Me.chkICCV2.Name = "chkICCV2"
        Me.chkICCV2.Size = New System.Drawing.Size(128, 21)
        Me.chkICCV2.TabIndex = 7
        Me.chkICCV2.Text = "CTLC_ICCVERS_1315"
        Me.chkICCV2.Visible = False
        '
        'pnlNameAndType
        '
        Me.pnlNameAndType.Controls.Add(Me.pnlNameTypeRight)
        Me.pnlNameAndType.Controls.Add(Me.Splitter2)
        Me.pnlNameAndType.Controls.Add(Me.pnlNameTypeLeft)
        Me.pnlNameAndType.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNameAndType.Location = New System.Drawing.Point(0, 20)
        Me.pnlNameAndType.Name = "pnlNameAndType"
        Me.pnlNameAndType.Size = New System.Drawing.Size(379, 42)
        Me.pnlNameAndType.TabIndex = 19
        '
        'pnlNameTypeRight
        '
        Me.pnlNameTypeRight.Controls.Add(Me.cboType)
        Me.pnlNameTypeRight.Controls.Add(Me.txtName)
        Me.pnlNameTypeRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNameTypeRight.Location = New System.Drawing.Point(173, 0)
        Me.pnlNameTypeRight.Name = "pnlNameTypeRight"
        Me.pnlNameTypeRight.Size = New System.Drawing.Size(206, 42)
        Me.pnlNameTypeRight.TabIndex = 10
        '
        'cboType
        '
        Me.cboType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Location = New System.Drawing.Point(0, 20)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(206, 21)
        Me.cboType.TabIndex = 8
        '
        'txtName
        '
        Me.txtName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = New System.Drawing.Point(0, 0)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(206, 20)
        Me.txtName.TabIndex = 7
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Location = New System.Drawing.Point(168, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 42)
        Me.Splitter2.TabIndex = 9
        Me.Splitter2.TabStop = False
        '
        'pnlNameTypeLeft
        '
        Me.pnlNameTypeLeft.Controls.Add(Me.lblType)
        Me.pnlNameTypeLeft.Controls.Add(Me.lblName)
        Me.pnlNameTypeLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlNameTypeLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlNameTypeLeft.Name = "pnlNameTypeLeft"
        Me.pnlNameTypeLeft.Size = New System.Drawing.Size(168, 42)
        Me.pnlNameTypeLeft.TabIndex = 7
        '
        'lblType
        '
        Me.lblType.BackColor = System.Drawing.Color.Gainsboro
        Me.lblType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblType.Location = New System.Drawing.Point(0, 21)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(168, 21)
        Me.lblType.TabIndex = 2
        Me.lblType.Text = "FRMC_TYPE_301"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Gainsboro
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(168, 21)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "CTLA_NAME_1226"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblControllerSettings
        '
        Me.lblControllerSettings.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblControllerSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblControllerSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControllerSettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControllerSettings.Location = New System.Drawing.Point(0, 0)
        Me.lblControllerSettings.Name = "lblControllerSettings"
        Me.lblControllerSettings.Size = New System.Drawing.Size(379, 20)
        Me.lblControllerSettings.TabIndex = 18
        Me.lblControllerSettings.Text = "CTLC_CONTROL_1316"
        Me.lblControllerSettings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'grpCtrl
        '
        Me.grpCtrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCtrl.Location = New System.Drawing.Point(3, 0)
        Me.grpCtrl.Name = "grpCtrl"
        Me.grpCtrl.Size = New System.Drawing.Size(369, 280)
        Me.grpCtrl.TabIndex = 12
        Me.grpCtrl.TabStop = False
        '
        'grpBoxPumpMVSettings
        '
        Me.grpBoxPumpMVSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpBoxPumpMVSettings.Location = New System.Drawing.Point(0, 0)
        Me.grpBoxPumpMVSettings.Name = "grpBoxPumpMVSettings"
        Me.grpBoxPumpMVSettings.Size = New System.Drawing.Size(372, 112)
        Me.grpBoxPumpMVSettings.TabIndex = 1
        Me.grpBoxPumpMVSettings.TabStop = False
        '
        'ctlControllerSettings
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.UltraGroupBoxCustom1)
        Me.Name = "ctlControllerSettings"
        Me.Size = New System.Drawing.Size(385, 598)
        CType(Me.UltraGroupBoxCustom1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBoxCustom1.ResumeLayout(False)
        Me.pnlET.ResumeLayout(False)
        Me.pnlETSend.ResumeLayout(False)
        Me.pnlETSend.PerformLayout()
        Me.tbarETSensor.ResumeLayout(False)
        Me.tbarETSensor.PerformLayout()
        Me.pnlETThresholds.ResumeLayout(False)
        Me.pnlETValuesRight.ResumeLayout(False)
        Me.pnlETEnglishThresholds.ResumeLayout(False)
        CType(Me.udMaxWind, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udMaxTemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udMaxRain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlETMetricThresholds.ResumeLayout(False)
        CType(Me.udMaxWindMetric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udMaxTempMetric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udMaxRainMetric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlETValuesLeft.ResumeLayout(False)
        Me.pnlETSensor.ResumeLayout(False)
        Me.pnlETSource.ResumeLayout(False)
        Me.pnlContactInfo.ResumeLayout(False)
        Me.pnlContactInfoContainer.ResumeLayout(False)
        Me.pnlContactInfoLines.ResumeLayout(False)
        Me.pnlContactInfoLines.PerformLayout()
        Me.pnlCILeft.ResumeLayout(False)
        Me.pnlPump.ResumeLayout(False)
        Me.pnlCtrl.ResumeLayout(False)
        Me.pnlACCDataTop.ResumeLayout(False)
        Me.pnlPropsRight.ResumeLayout(False)
        Me.pnlPropsRight.PerformLayout()
        Me.pnlAutoAdjustStationCount.ResumeLayout(False)
        Me.pnlAutoAdjustStationCount.PerformLayout()
        Me.pnlStCt.ResumeLayout(False)
        Me.pnlStCt.PerformLayout()
        Me.pnlACCLeft.ResumeLayout(False)
        Me.pnlFlow.ResumeLayout(False)
        CType(Me.udMaxControllerFlow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDesc.ResumeLayout(False)
        Me.pnlDescRight.ResumeLayout(False)
        Me.pnlDescRight.PerformLayout()
        Me.pnlDescLeft.ResumeLayout(False)
        Me.pnlNameAndType.ResumeLayout(False)
        Me.pnlNameTypeRight.ResumeLayout(False)
        Me.pnlNameTypeRight.PerformLayout()
        Me.pnlNameTypeLeft.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
