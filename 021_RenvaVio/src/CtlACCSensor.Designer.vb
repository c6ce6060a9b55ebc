Partial Class ctlACCSensor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents ctlGroupBox As UltraGroupBoxCustom
    Friend WithEvents lblAccSensor As System.Windows.Forms.Label
    Friend WithEvents pnlTop As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlBtm As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlSensors As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents lblSensorName As System.Windows.Forms.Label
    Friend WithEvents lblnothing As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlRight As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents pnlOffsetKfactor As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents lblKfactor As System.Windows.Forms.Label
    Friend WithEvents txtOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblOffset As System.Windows.Forms.Label
    Friend WithEvents txtKfactor As System.Windows.Forms.TextBox
    Friend WithEvents lblSensors As System.Windows.Forms.Label
    Friend WithEvents lblBlank As System.Windows.Forms.Label
    Friend WithEvents pnlSendContainer As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents pnlSendSpacer As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents CtlACCSensorSiteResponse3 As RenvaVio.ctlACCSensorSiteResponse
    Friend WithEvents CtlACCSensorSiteResponse2 As RenvaVio.ctlACCSensorSiteResponse
    Friend WithEvents CtlACCSensorSiteResponse4 As RenvaVio.ctlACCSensorSiteResponse
    Friend WithEvents CtlACCSensorSiteResponse1 As RenvaVio.ctlACCSensorSiteResponse
    Friend WithEvents pnlSensorsRight As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents cboFSLocation As System.Windows.Forms.ComboBox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lblFSLocation As System.Windows.Forms.Label
    Friend WithEvents lblSensorLocation As System.Windows.Forms.Label
    Friend WithEvents pnlSend As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblFSDecoderAddress As System.Windows.Forms.Label
    Friend WithEvents lblSensorDecoderAddress As System.Windows.Forms.Label
    Friend WithEvents pnlSensorsLeft As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents cboFSDecAddress As System.Windows.Forms.ComboBox
    Friend WithEvents lblFSPort As System.Windows.Forms.Label
    Friend WithEvents cboFSPort As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents lblFlowSensorNote As System.Windows.Forms.Label
    Friend WithEvents ugdRespProg As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents pnlHeader As RenvaVio.ctlFlickerFreePanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblSen1 As System.Windows.Forms.Label
    Friend WithEvents lblProgram As System.Windows.Forms.Label
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents lblSensorPort As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlACCSensor))
        Me.ctlGroupBox = New UltraGroupBoxCustom
        Me.pnlTop = New RenvaVio.ctlFlickerFreePanel
        Me.pnlRight = New RenvaVio.ctlFlickerFreePanel
        Me.cboFSPort = New System.Windows.Forms.ComboBox
        Me.cboFSDecAddress = New System.Windows.Forms.ComboBox
        Me.cboFSLocation = New System.Windows.Forms.ComboBox
        Me.pnlOffsetKfactor = New RenvaVio.ctlFlickerFreePanel
        Me.lblKfactor = New System.Windows.Forms.Label
        Me.txtOffset = New System.Windows.Forms.TextBox
        Me.lblOffset = New System.Windows.Forms.Label
        Me.txtKfactor = New System.Windows.Forms.TextBox
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New RenvaVio.ctlFlickerFreePanel
        Me.lblFSPort = New System.Windows.Forms.Label
        Me.lblFSDecoderAddress = New System.Windows.Forms.Label
        Me.lblFSLocation = New System.Windows.Forms.Label
        Me.lblBlank = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.lblAccSensor = New System.Windows.Forms.Label
        Me.pnlBtm = New RenvaVio.ctlFlickerFreePanel
        Me.pnlHeader = New RenvaVio.ctlFlickerFreePanel
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblSen1 = New System.Windows.Forms.Label
        Me.lblProgram = New System.Windows.Forms.Label
        Me.ugdRespProg = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlSend = New RenvaVio.ctlFlickerFreePanel
        Me.Panel1 = New RenvaVio.ctlFlickerFreePanel
        Me.lblWarning = New System.Windows.Forms.Label
        Me.lblFlowSensorNote = New System.Windows.Forms.Label
        Me.btnSend = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlSensors = New RenvaVio.ctlFlickerFreePanel
        Me.pnlSensorsRight = New RenvaVio.ctlFlickerFreePanel
        Me.CtlACCSensorSiteResponse4 = New RenvaVio.ctlACCSensorSiteResponse
        Me.CtlACCSensorSiteResponse3 = New RenvaVio.ctlACCSensorSiteResponse
        Me.CtlACCSensorSiteResponse2 = New RenvaVio.ctlACCSensorSiteResponse
        Me.CtlACCSensorSiteResponse1 = New RenvaVio.ctlACCSensorSiteResponse
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlSensorsLeft = New RenvaVio.ctlFlickerFreePanel
        Me.lblSensorPort = New System.Windows.Forms.Label
        Me.lblSensorDecoderAddress = New System.Windows.Forms.Label
        Me.lblSensorLocation = New System.Windows.Forms.Label
        Me.lblSensorName = New System.Windows.Forms.Label
        Me.lblnothing = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSensors = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlSendContainer = New RenvaVio.ctlFlickerFreePanel
        Me.pnlSendSpacer = New RenvaVio.ctlFlickerFreePanel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlTop.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlOffsetKfactor.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlBtm.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        CType(Me.ugdRespProg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSend.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlSensors.SuspendLayout()
        Me.pnlSensorsRight.SuspendLayout()
        Me.pnlSensorsLeft.SuspendLayout()
        Me.pnlSendContainer.SuspendLayout()
        Me.pnlSendSpacer.SuspendLayout()
        Me.ctlGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.pnlRight)
        Me.pnlTop.Controls.Add(Me.Splitter2)
        Me.pnlTop.Controls.Add(Me.pnlLeft)
        Me.pnlTop.Controls.Add(Me.lblAccSensor)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlTop.Size = New System.Drawing.Size(442, 145)
        Me.pnlTop.TabIndex = 0
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.cboFSPort)
        Me.pnlRight.Controls.Add(Me.cboFSDecAddress)
        Me.pnlRight.Controls.Add(Me.cboFSLocation)
        Me.pnlRight.Controls.Add(Me.pnlOffsetKfactor)
        Me.pnlRight.Controls.Add(Me.cboType)
        Me.pnlRight.Controls.Add(Me.txtName)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(93, 21)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(348, 123)
        Me.pnlRight.TabIndex = 18
        '
        'cboFSPort
        '
        Me.cboFSPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboFSPort.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboFSPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFSPort.Location = New System.Drawing.Point(0, 104)
        Me.cboFSPort.Name = "cboFSPort"
        Me.cboFSPort.Size = New System.Drawing.Size(348, 21)
        Me.cboFSPort.TabIndex = 24
        Me.cboFSPort.Tag = "FSDecPort"
        '
        'cboFSDecAddress
        '
        Me.cboFSDecAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboFSDecAddress.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboFSDecAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFSDecAddress.Location = New System.Drawing.Point(0, 83)
        Me.cboFSDecAddress.Name = "cboFSDecAddress"
        Me.cboFSDecAddress.Size = New System.Drawing.Size(348, 21)
        Me.cboFSDecAddress.TabIndex = 23
        Me.cboFSDecAddress.Tag = "FSDecAddress"
        '
        'cboFSLocation
        '
        Me.cboFSLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboFSLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFSLocation.Location = New System.Drawing.Point(0, 62)
        Me.cboFSLocation.Name = "cboFSLocation"
        Me.cboFSLocation.Size = New System.Drawing.Size(348, 21)
        Me.cboFSLocation.TabIndex = 19
        '
        'pnlOffsetKfactor
        '
        Me.pnlOffsetKfactor.Controls.Add(Me.lblKfactor)
        Me.pnlOffsetKfactor.Controls.Add(Me.txtOffset)
        Me.pnlOffsetKfactor.Controls.Add(Me.lblOffset)
        Me.pnlOffsetKfactor.Controls.Add(Me.txtKfactor)
        Me.pnlOffsetKfactor.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOffsetKfactor.Location = New System.Drawing.Point(0, 41)
        Me.pnlOffsetKfactor.Name = "pnlOffsetKfactor"
        Me.pnlOffsetKfactor.Size = New System.Drawing.Size(348, 21)
        Me.pnlOffsetKfactor.TabIndex = 18
        '
        'lblKfactor
        '
        Me.lblKfactor.BackColor = System.Drawing.Color.Gainsboro
        Me.lblKfactor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblKfactor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblKfactor.Location = New System.Drawing.Point(164, 0)
        Me.lblKfactor.Name = "lblKfactor"
        Me.lblKfactor.Size = New System.Drawing.Size(82, 21)
        Me.lblKfactor.TabIndex = 16
        Me.lblKfactor.Text = GenericCommManager.I18n.GetString("CTLA_KFACTOR_1220")
        '
        'txtOffset
        '
        Me.txtOffset.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtOffset.Location = New System.Drawing.Point(82, 0)
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.Size = New System.Drawing.Size(82, 20)
        Me.txtOffset.TabIndex = 15
        Me.txtOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblOffset
        '
        Me.lblOffset.BackColor = System.Drawing.Color.Gainsboro
        Me.lblOffset.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOffset.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblOffset.Location = New System.Drawing.Point(0, 0)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.Size = New System.Drawing.Size(82, 21)
        Me.lblOffset.TabIndex = 14
        Me.lblOffset.Text = GenericCommManager.I18n.GetString("CTLA_OFFSET_1221")
        '
        'txtKfactor
        '
        Me.txtKfactor.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtKfactor.Location = New System.Drawing.Point(246, 0)
        Me.txtKfactor.Name = "txtKfactor"
        Me.txtKfactor.Size = New System.Drawing.Size(102, 20)
        Me.txtKfactor.TabIndex = 13
        Me.txtKfactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cboType
        '
        Me.cboType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Location = New System.Drawing.Point(0, 20)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(348, 21)
        Me.cboType.TabIndex = 16
        '
        'txtName
        '
        Me.txtName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtName.Location = New System.Drawing.Point(0, 0)
        Me.txtName.MaxLength = 35
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(348, 20)
        Me.txtName.TabIndex = 15
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(88, 21)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 123)
        Me.Splitter2.TabIndex = 17
        Me.Splitter2.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLeft.Controls.Add(Me.lblFSPort)
        Me.pnlLeft.Controls.Add(Me.lblFSDecoderAddress)
        Me.pnlLeft.Controls.Add(Me.lblFSLocation)
        Me.pnlLeft.Controls.Add(Me.lblBlank)
        Me.pnlLeft.Controls.Add(Me.lblType)
        Me.pnlLeft.Controls.Add(Me.lblName)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(1, 21)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(87, 123)
        Me.pnlLeft.TabIndex = 15
        '
        'lblFSPort
        '
        Me.lblFSPort.BackColor = System.Drawing.Color.Gainsboro
        Me.lblFSPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFSPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFSPort.Location = New System.Drawing.Point(0, 104)
        Me.lblFSPort.Name = "lblFSPort"
        Me.lblFSPort.Size = New System.Drawing.Size(87, 21)
        Me.lblFSPort.TabIndex = 31
        Me.lblFSPort.Text = GenericCommManager.I18n.GetString("CTLA_PORT_1222")
        Me.lblFSPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFSDecoderAddress
        '
        Me.lblFSDecoderAddress.BackColor = System.Drawing.Color.Gainsboro
        Me.lblFSDecoderAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFSDecoderAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFSDecoderAddress.Location = New System.Drawing.Point(0, 83)
        Me.lblFSDecoderAddress.Name = "lblFSDecoderAddress"
        Me.lblFSDecoderAddress.Size = New System.Drawing.Size(87, 21)
        Me.lblFSDecoderAddress.TabIndex = 30
        Me.lblFSDecoderAddress.Text = GenericCommManager.I18n.GetString("CTLA_DECADDR_1223")
        Me.lblFSDecoderAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFSLocation
        '
        Me.lblFSLocation.BackColor = System.Drawing.Color.Gainsboro
        Me.lblFSLocation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFSLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFSLocation.Location = New System.Drawing.Point(0, 62)
        Me.lblFSLocation.Name = "lblFSLocation"
        Me.lblFSLocation.Size = New System.Drawing.Size(87, 21)
        Me.lblFSLocation.TabIndex = 26
        Me.lblFSLocation.Text = GenericCommManager.I18n.GetString("CTLA_LOCATIO_1224")
        Me.lblFSLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBlank
        '
        Me.lblBlank.BackColor = System.Drawing.Color.Gainsboro
        Me.lblBlank.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBlank.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBlank.Location = New System.Drawing.Point(0, 41)
        Me.lblBlank.Name = "lblBlank"
        Me.lblBlank.Size = New System.Drawing.Size(87, 21)
        Me.lblBlank.TabIndex = 25
        '
        'lblType
        '
        Me.lblType.BackColor = System.Drawing.Color.Gainsboro
        Me.lblType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblType.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblType.Location = New System.Drawing.Point(0, 21)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(87, 20)
        Me.lblType.TabIndex = 22
        Me.lblType.Text = GenericCommManager.I18n.GetString("FRMC_TYPE_301")
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Gainsboro
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(87, 21)
        Me.lblName.TabIndex = 20
        Me.lblName.Text = GenericCommManager.I18n.GetString("CTLA_NAME_1226")
        '
        'lblAccSensor
        '
        Me.lblAccSensor.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblAccSensor.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAccSensor.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccSensor.Location = New System.Drawing.Point(1, 1)
        Me.lblAccSensor.Name = "lblAccSensor"
        Me.lblAccSensor.Size = New System.Drawing.Size(440, 20)
        Me.lblAccSensor.TabIndex = 1
        Me.lblAccSensor.Text = GenericCommManager.I18n.GetString("CTLA_FLOWSEN_1227")
        Me.lblAccSensor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBtm
        '
        Me.pnlBtm.Controls.Add(Me.pnlHeader)
        Me.pnlBtm.Controls.Add(Me.ugdRespProg)
        Me.pnlBtm.Controls.Add(Me.pnlSend)
        Me.pnlBtm.Controls.Add(Me.pnlSensors)
        Me.pnlBtm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBtm.Location = New System.Drawing.Point(0, 153)
        Me.pnlBtm.Name = "pnlBtm"
        Me.pnlBtm.Size = New System.Drawing.Size(442, 447)
        Me.pnlBtm.TabIndex = 2
        '
        'pnlHeader
        '
        Me.pnlHeader.Controls.Add(Me.Label5)
        Me.pnlHeader.Controls.Add(Me.Label4)
        Me.pnlHeader.Controls.Add(Me.Label3)
        Me.pnlHeader.Controls.Add(Me.lblSen1)
        Me.pnlHeader.Controls.Add(Me.lblProgram)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 146)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(442, 22)
        Me.pnlHeader.TabIndex = 35
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(339, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 22)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = GenericCommManager.I18n.GetString("CTLA_SENSOR4_1228")
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Location = New System.Drawing.Point(257, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 22)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = GenericCommManager.I18n.GetString("FRMG_SENSOR3_884")
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Location = New System.Drawing.Point(175, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 22)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = GenericCommManager.I18n.GetString("FRMG_SENSOR2_885")
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSen1
        '
        Me.lblSen1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSen1.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSen1.Location = New System.Drawing.Point(93, 0)
        Me.lblSen1.Name = "lblSen1"
        Me.lblSen1.Size = New System.Drawing.Size(82, 22)
        Me.lblSen1.TabIndex = 1
        Me.lblSen1.Text = GenericCommManager.I18n.GetString("FRMG_SENSOR1_886")
        Me.lblSen1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProgram
        '
        Me.lblProgram.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgram.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblProgram.Location = New System.Drawing.Point(0, 0)
        Me.lblProgram.Name = "lblProgram"
        Me.lblProgram.Size = New System.Drawing.Size(93, 22)
        Me.lblProgram.TabIndex = 0
        Me.lblProgram.Text = GenericCommManager.I18n.GetString("CTLA_PROGRAM_1213")
        Me.lblProgram.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ugdRespProg
        '
        Me.ugdRespProg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.ugdRespProg.DisplayLayout.Appearance = Appearance1
        Me.ugdRespProg.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        UltraGridBand1.Header.Enabled = False
        UltraGridBand1.HeaderVisible = True
        Me.ugdRespProg.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.ugdRespProg.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugdRespProg.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.ugdRespProg.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugdRespProg.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.ugdRespProg.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugdRespProg.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.ugdRespProg.DisplayLayout.MaxColScrollRegions = 1
        Me.ugdRespProg.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ugdRespProg.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.ugdRespProg.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.ugdRespProg.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.ugdRespProg.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ugdRespProg.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.ugdRespProg.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugdRespProg.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugdRespProg.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.ugdRespProg.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.ugdRespProg.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.ugdRespProg.DisplayLayout.Override.CellAppearance = Appearance8
        Me.ugdRespProg.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.ugdRespProg.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.ugdRespProg.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance10.TextHAlignAsString = "Left"
        Me.ugdRespProg.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.ugdRespProg.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.ugdRespProg.DisplayLayout.Override.RowAppearance = Appearance11
        Me.ugdRespProg.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugdRespProg.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.ugdRespProg.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.[Single]
        Me.ugdRespProg.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugdRespProg.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ugdRespProg.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.ugdRespProg.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.ugdRespProg.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugdRespProg.Location = New System.Drawing.Point(1, 168)
        Me.ugdRespProg.Name = "ugdRespProg"
        Me.ugdRespProg.Size = New System.Drawing.Size(439, 208)
        Me.ugdRespProg.TabIndex = 34
        '
        'pnlSend
        '
        Me.pnlSend.Controls.Add(Me.Panel1)
        Me.pnlSend.Controls.Add(Me.Label1)
        Me.pnlSend.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSend.Location = New System.Drawing.Point(0, 379)
        Me.pnlSend.Name = "pnlSend"
        Me.pnlSend.Size = New System.Drawing.Size(442, 68)
        Me.pnlSend.TabIndex = 33
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblWarning)
        Me.Panel1.Controls.Add(Me.lblFlowSensorNote)
        Me.Panel1.Controls.Add(Me.btnSend)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(442, 48)
        Me.Panel1.TabIndex = 33
        '
        'lblWarning
        '
        Me.lblWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWarning.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblWarning.Location = New System.Drawing.Point(31, 3)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(277, 42)
        Me.lblWarning.TabIndex = 37
        Me.lblWarning.Text = GenericCommManager.I18n.GetString("CTLA_FLOWSEN_1229")
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFlowSensorNote
        '
        Me.lblFlowSensorNote.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFlowSensorNote.Image = CType(resources.GetObject("lblFlowSensorNote.Image"), System.Drawing.Image)
        Me.lblFlowSensorNote.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblFlowSensorNote.Location = New System.Drawing.Point(3, 3)
        Me.lblFlowSensorNote.Name = "lblFlowSensorNote"
        Me.lblFlowSensorNote.Size = New System.Drawing.Size(28, 42)
        Me.lblFlowSensorNote.TabIndex = 36
        Me.lblFlowSensorNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSend
        '
        Me.btnSend.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSend.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSend.Image = CType(resources.GetObject("btnSend.Image"), System.Drawing.Image)
        Me.btnSend.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSend.Location = New System.Drawing.Point(308, 3)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(131, 42)
        Me.btnSend.TabIndex = 29
        Me.btnSend.Text = GenericCommManager.I18n.GetString("CTLA_SENDALL_1230")
        Me.btnSend.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnSend, GenericCommManager.I18n.GetString("MDLD_SENDFLO_423"))
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(442, 20)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = GenericCommManager.I18n.GetString("CTLA_SENDSEN_1231")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlSensors
        '
        Me.pnlSensors.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSensors.Controls.Add(Me.pnlSensorsRight)
        Me.pnlSensors.Controls.Add(Me.Splitter3)
        Me.pnlSensors.Controls.Add(Me.pnlSensorsLeft)
        Me.pnlSensors.Controls.Add(Me.lblSensors)
        Me.pnlSensors.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSensors.Location = New System.Drawing.Point(0, 0)
        Me.pnlSensors.Name = "pnlSensors"
        Me.pnlSensors.Size = New System.Drawing.Size(442, 146)
        Me.pnlSensors.TabIndex = 14
        '
        'pnlSensorsRight
        '
        Me.pnlSensorsRight.Controls.Add(Me.CtlACCSensorSiteResponse4)
        Me.pnlSensorsRight.Controls.Add(Me.CtlACCSensorSiteResponse3)
        Me.pnlSensorsRight.Controls.Add(Me.CtlACCSensorSiteResponse2)
        Me.pnlSensorsRight.Controls.Add(Me.CtlACCSensorSiteResponse1)
        Me.pnlSensorsRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSensorsRight.Location = New System.Drawing.Point(93, 20)
        Me.pnlSensorsRight.Name = "pnlSensorsRight"
        Me.pnlSensorsRight.Size = New System.Drawing.Size(349, 126)
        Me.pnlSensorsRight.TabIndex = 22
        '
        'CtlACCSensorSiteResponse4
        '
        Me.CtlACCSensorSiteResponse4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlACCSensorSiteResponse4.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlACCSensorSiteResponse4.Location = New System.Drawing.Point(246, 0)
        Me.CtlACCSensorSiteResponse4.Name = "CtlACCSensorSiteResponse4"
        Me.CtlACCSensorSiteResponse4.Sensor = Nothing
        Me.CtlACCSensorSiteResponse4.Size = New System.Drawing.Size(103, 126)
        Me.CtlACCSensorSiteResponse4.TabIndex = 10
        '
        'CtlACCSensorSiteResponse3
        '
        Me.CtlACCSensorSiteResponse3.Dock = System.Windows.Forms.DockStyle.Left
        Me.CtlACCSensorSiteResponse3.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlACCSensorSiteResponse3.Location = New System.Drawing.Point(164, 0)
        Me.CtlACCSensorSiteResponse3.Name = "CtlACCSensorSiteResponse3"
        Me.CtlACCSensorSiteResponse3.Sensor = Nothing
        Me.CtlACCSensorSiteResponse3.Size = New System.Drawing.Size(82, 126)
        Me.CtlACCSensorSiteResponse3.TabIndex = 9
        '
        'CtlACCSensorSiteResponse2
        '
        Me.CtlACCSensorSiteResponse2.Dock = System.Windows.Forms.DockStyle.Left
        Me.CtlACCSensorSiteResponse2.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlACCSensorSiteResponse2.Location = New System.Drawing.Point(82, 0)
        Me.CtlACCSensorSiteResponse2.Name = "CtlACCSensorSiteResponse2"
        Me.CtlACCSensorSiteResponse2.Sensor = Nothing
        Me.CtlACCSensorSiteResponse2.Size = New System.Drawing.Size(82, 126)
        Me.CtlACCSensorSiteResponse2.TabIndex = 8
        '
        'CtlACCSensorSiteResponse1
        '
        Me.CtlACCSensorSiteResponse1.Dock = System.Windows.Forms.DockStyle.Left
        Me.CtlACCSensorSiteResponse1.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlACCSensorSiteResponse1.Location = New System.Drawing.Point(0, 0)
        Me.CtlACCSensorSiteResponse1.Name = "CtlACCSensorSiteResponse1"
        Me.CtlACCSensorSiteResponse1.Sensor = Nothing
        Me.CtlACCSensorSiteResponse1.Size = New System.Drawing.Size(82, 126)
        Me.CtlACCSensorSiteResponse1.TabIndex = 7
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(88, 20)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(5, 126)
        Me.Splitter3.TabIndex = 21
        Me.Splitter3.TabStop = False
        '
        'pnlSensorsLeft
        '
        Me.pnlSensorsLeft.Controls.Add(Me.lblSensorPort)
        Me.pnlSensorsLeft.Controls.Add(Me.lblSensorDecoderAddress)
        Me.pnlSensorsLeft.Controls.Add(Me.lblSensorLocation)
        Me.pnlSensorsLeft.Controls.Add(Me.lblSensorName)
        Me.pnlSensorsLeft.Controls.Add(Me.lblnothing)
        Me.pnlSensorsLeft.Controls.Add(Me.Label2)
        Me.pnlSensorsLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSensorsLeft.Location = New System.Drawing.Point(0, 20)
        Me.pnlSensorsLeft.Name = "pnlSensorsLeft"
        Me.pnlSensorsLeft.Size = New System.Drawing.Size(88, 126)
        Me.pnlSensorsLeft.TabIndex = 20
        '
        'lblSensorPort
        '
        Me.lblSensorPort.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSensorPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSensorPort.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSensorPort.Location = New System.Drawing.Point(0, 105)
        Me.lblSensorPort.Name = "lblSensorPort"
        Me.lblSensorPort.Size = New System.Drawing.Size(88, 20)
        Me.lblSensorPort.TabIndex = 21
        Me.lblSensorPort.Text = GenericCommManager.I18n.GetString("CTLA_PORT_1222")
        Me.lblSensorPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSensorDecoderAddress
        '
        Me.lblSensorDecoderAddress.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSensorDecoderAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSensorDecoderAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSensorDecoderAddress.Location = New System.Drawing.Point(0, 84)
        Me.lblSensorDecoderAddress.Name = "lblSensorDecoderAddress"
        Me.lblSensorDecoderAddress.Size = New System.Drawing.Size(88, 21)
        Me.lblSensorDecoderAddress.TabIndex = 20
        Me.lblSensorDecoderAddress.Text = GenericCommManager.I18n.GetString("CTLA_DECADDR_1223")
        Me.lblSensorDecoderAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSensorLocation
        '
        Me.lblSensorLocation.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSensorLocation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSensorLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSensorLocation.Location = New System.Drawing.Point(0, 63)
        Me.lblSensorLocation.Name = "lblSensorLocation"
        Me.lblSensorLocation.Size = New System.Drawing.Size(88, 21)
        Me.lblSensorLocation.TabIndex = 17
        Me.lblSensorLocation.Text = GenericCommManager.I18n.GetString("CTLA_LOCATIO_1224")
        Me.lblSensorLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSensorName
        '
        Me.lblSensorName.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSensorName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSensorName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSensorName.Location = New System.Drawing.Point(0, 42)
        Me.lblSensorName.Name = "lblSensorName"
        Me.lblSensorName.Size = New System.Drawing.Size(88, 21)
        Me.lblSensorName.TabIndex = 12
        Me.lblSensorName.Text = GenericCommManager.I18n.GetString("CTLA_SENSORN_1232")
        '
        'lblnothing
        '
        Me.lblnothing.BackColor = System.Drawing.Color.Gainsboro
        Me.lblnothing.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblnothing.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblnothing.Location = New System.Drawing.Point(0, 21)
        Me.lblnothing.Name = "lblnothing"
        Me.lblnothing.Size = New System.Drawing.Size(88, 21)
        Me.lblnothing.TabIndex = 16
        Me.lblnothing.Text = GenericCommManager.I18n.GetString("FRMC_TYPE_301")
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 21)
        Me.Label2.TabIndex = 16
        '
        'lblSensors
        '
        Me.lblSensors.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblSensors.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSensors.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSensors.Location = New System.Drawing.Point(0, 0)
        Me.lblSensors.Name = "lblSensors"
        Me.lblSensors.Size = New System.Drawing.Size(442, 20)
        Me.lblSensors.TabIndex = 18
        Me.lblSensors.Text = GenericCommManager.I18n.GetString("CTLA_OTHERSE_1233")
        Me.lblSensors.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlSendContainer
        '
        Me.pnlSendContainer.Controls.Add(Me.pnlSendSpacer)
        Me.pnlSendContainer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSendContainer.Location = New System.Drawing.Point(0, 145)
        Me.pnlSendContainer.Name = "pnlSendContainer"
        Me.pnlSendContainer.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlSendContainer.Size = New System.Drawing.Size(442, 8)
        Me.pnlSendContainer.TabIndex = 30
        '
        'pnlSendSpacer
        '
        Me.pnlSendSpacer.Controls.Add(Me.Splitter1)
        Me.pnlSendSpacer.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSendSpacer.Location = New System.Drawing.Point(2, 2)
        Me.pnlSendSpacer.Name = "pnlSendSpacer"
        Me.pnlSendSpacer.Size = New System.Drawing.Size(438, 12)
        Me.pnlSendSpacer.TabIndex = 31
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(438, 5)
        Me.Splitter1.TabIndex = 18
        Me.Splitter1.TabStop = False
        '
        'ctlGroupBox
        '
        Me.ctlGroupBox.Controls.Add(Me.pnlBtm)
        Me.ctlGroupBox.Controls.Add(Me.pnlSendContainer)
        Me.ctlGroupBox.Controls.Add(Me.pnlTop)
        Me.ctlGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'ctlACCSensor
        '
        Me.Controls.Add(Me.ctlGroupBox)
        Me.Name = "ctlACCSensor"
        Me.Size = New System.Drawing.Size(442, 600)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlRight.PerformLayout()
        Me.pnlOffsetKfactor.ResumeLayout(False)
        Me.pnlOffsetKfactor.PerformLayout()
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlBtm.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        CType(Me.ugdRespProg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSend.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlSensors.ResumeLayout(False)
        Me.pnlSensorsRight.ResumeLayout(False)
        Me.pnlSensorsLeft.ResumeLayout(False)
        Me.pnlSendContainer.ResumeLayout(False)
        Me.pnlSendSpacer.ResumeLayout(False)
        Me.ctlGroupBox.ResumeLayout(False)
        Me.ctlGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
