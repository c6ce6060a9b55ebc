Partial Public Class ctlSystemInformation
    Inherits System.Windows.Forms.UserControl

    'control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlSystemInformation))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.cboSyncInterval = New System.Windows.Forms.ComboBox()
        Me.lblSyncStartTime = New System.Windows.Forms.Label()
        Me.lblSyncInterval = New System.Windows.Forms.Label()
        Me.cboModemPort = New System.Windows.Forms.ComboBox()
        Me.cboCCCPort = New System.Windows.Forms.ComboBox()
        Me.lblModemPort = New System.Windows.Forms.Label()
        Me.lblCCCPort = New System.Windows.Forms.Label()
        Me.lblPortSettings = New System.Windows.Forms.Label()
        Me.txtAccount = New System.Windows.Forms.TextBox()
        Me.txtFax = New System.Windows.Forms.TextBox()
        Me.txtPhone = New System.Windows.Forms.TextBox()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtCentralName = New System.Windows.Forms.TextBox()
        Me.lblAccount = New System.Windows.Forms.Label()
        Me.lblFax = New System.Windows.Forms.Label()
        Me.lblPhone = New System.Windows.Forms.Label()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.spltIrrProf = New System.Windows.Forms.Splitter()
        Me.lblIrrProInf = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblCentralName = New System.Windows.Forms.Label()
        Me.lblGlobalSystemSettings = New System.Windows.Forms.Label()
        Me.btnCCCTest = New System.Windows.Forms.Button()
        Me.btnModemTest = New System.Windows.Forms.Button()
        Me.lblACCHardwire = New System.Windows.Forms.Label()
        Me.cboACCHardwirePorts = New System.Windows.Forms.ComboBox()
        Me.btnACCHardwireTest = New System.Windows.Forms.Button()
        Me.pnlCentral = New ctlFlickerFreePanel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.pnlIrrigationProfessionalInfo = New ctlFlickerFreePanel()
        Me.pnlPortSettings = New ctlFlickerFreePanel()
        Me.pnlACCHardwire = New ctlFlickerFreePanel()
        Me.udAddressForTest = New System.Windows.Forms.NumericUpDown()
        Me.chkDirectMode = New System.Windows.Forms.CheckBox()
        Me.lblControllerAddress = New System.Windows.Forms.Label()
        Me.Splitter4 = New System.Windows.Forms.Splitter()
        Me.pnlModem = New ctlFlickerFreePanel()
        Me.lblDTROption = New System.Windows.Forms.Label()
        Me.cboDTROption = New System.Windows.Forms.ComboBox()
        Me.btnModemInitString = New System.Windows.Forms.Button()
        Me.pnlModemLeft = New ctlFlickerFreePanel()
        Me.btnViewModemTestResults = New System.Windows.Forms.Button()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.pnlCCCHardwire = New ctlFlickerFreePanel()
        Me.CtlProgressBar1 = New BellaNia.ctlProgressBar()
        Me.pnlSiCiHardwire = New ctlFlickerFreePanel()
        Me.btnGetAvailPorts = New System.Windows.Forms.Button()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.lblSyncOptions = New System.Windows.Forms.Label()
        Me.pnlSyncOptions = New ctlFlickerFreePanel()
        Me.udACCDetailFlowDays = New System.Windows.Forms.NumericUpDown()
        Me.udSyncIntervalFactor = New System.Windows.Forms.NumericUpDown()
        Me.lblSyncFactor = New System.Windows.Forms.Label()
        Me.pnlCustomSyncMGR = New ctlFlickerFreePanel()
        Me.lblCustomSync = New System.Windows.Forms.Label()
        Me.btnSyncMGR = New System.Windows.Forms.Button()
        Me.timeSyncStartTime = New ctlTimeControl()
        Me.Splitter5 = New System.Windows.Forms.Splitter()
        Me.lblAlarmRetrievalOptions = New System.Windows.Forms.Label()
        Me.pnlAlarmSync = New ctlFlickerFreePanel()
        Me.chkGetFlowTotals = New System.Windows.Forms.CheckBox()
        Me.cboAlarmStatusInterval = New System.Windows.Forms.ComboBox()
        Me.lblAutoStatusCheckInterval = New System.Windows.Forms.Label()
        Me.ctltatusAlarmRetrievalTime = New ctlTimeControl()
        Me.lblRetrievalTime = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlDatabase = New ctlFlickerFreePanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CtlTimeControlDB = New ctlTimeControl()
        Me.lblDatabaseBackup = New System.Windows.Forms.Label()
        Me.Splitter8 = New System.Windows.Forms.Splitter()
        Me.Splitter9 = New System.Windows.Forms.Splitter()
        Me.UltraGroupBox1 = New UltraGroupBoxCustom()
        Me.chkBackupEnabled = New System.Windows.Forms.CheckBox()
        Me.lblACCFlowDetailDays = New System.Windows.Forms.Label()
        Me.pnlCentral.SuspendLayout()
        Me.pnlIrrigationProfessionalInfo.SuspendLayout()
        Me.pnlPortSettings.SuspendLayout()
        Me.pnlACCHardwire.SuspendLayout()
        CType(Me.udAddressForTest, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlModem.SuspendLayout()
        Me.pnlModemLeft.SuspendLayout()
        Me.pnlCCCHardwire.SuspendLayout()
        Me.pnlSiCiHardwire.SuspendLayout()
        Me.pnlSyncOptions.SuspendLayout()
        CType(Me.udACCDetailFlowDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udSyncIntervalFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCustomSyncMGR.SuspendLayout()
        Me.pnlAlarmSync.SuspendLayout()
        Me.pnlDatabase.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboSyncInterval
        '
        Me.cboSyncInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboSyncInterval, "cboSyncInterval")
        Me.cboSyncInterval.Name = "cboSyncInterval"
        '
        'lblSyncStartTime
        '
        Me.lblSyncStartTime.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblSyncStartTime, "lblSyncStartTime")
        Me.lblSyncStartTime.Name = "lblSyncStartTime"
        '
        'lblSyncInterval
        '
        Me.lblSyncInterval.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblSyncInterval, "lblSyncInterval")
        Me.lblSyncInterval.Name = "lblSyncInterval"
        '
        'cboModemPort
        '
        Me.cboModemPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboModemPort, "cboModemPort")
        Me.cboModemPort.Name = "cboModemPort"
        '
        'cboCCCPort
        '
        Me.cboCCCPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboCCCPort, "cboCCCPort")
        Me.cboCCCPort.Name = "cboCCCPort"
        '
        'lblModemPort
        '
        Me.lblModemPort.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblModemPort, "lblModemPort")
        Me.lblModemPort.Name = "lblModemPort"
        '
        'lblCCCPort
        '
        Me.lblCCCPort.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblCCCPort, "lblCCCPort")
        Me.lblCCCPort.Name = "lblCCCPort"
        '
        'lblPortSettings
        '
        Me.lblPortSettings.BackColor = System.Drawing.Color.Silver
        resources.ApplyResources(Me.lblPortSettings, "lblPortSettings")
        Me.lblPortSettings.Name = "lblPortSettings"
        '
        'txtAccount
        '
        resources.ApplyResources(Me.txtAccount, "txtAccount")
        Me.txtAccount.Name = "txtAccount"
        '
        'txtFax
        '
        resources.ApplyResources(Me.txtFax, "txtFax")
        Me.txtFax.Name = "txtFax"
        '
        'txtPhone
        '
        resources.ApplyResources(Me.txtPhone, "txtPhone")
        Me.txtPhone.Name = "txtPhone"
        '
        'txtAddress
        '
        resources.ApplyResources(Me.txtAddress, "txtAddress")
        Me.txtAddress.Name = "txtAddress"
        '
        'txtEmail
        '
        resources.ApplyResources(Me.txtEmail, "txtEmail")
        Me.txtEmail.Name = "txtEmail"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        '
        'txtCentralName
        '
        resources.ApplyResources(Me.txtCentralName, "txtCentralName")
        Me.txtCentralName.Name = "txtCentralName"
        '
        'lblAccount
        '
        resources.ApplyResources(Me.lblAccount, "lblAccount")
        Me.lblAccount.BackColor = System.Drawing.SystemColors.Control
        Me.lblAccount.Name = "lblAccount"
        '
        'lblFax
        '
        resources.ApplyResources(Me.lblFax, "lblFax")
        Me.lblFax.BackColor = System.Drawing.SystemColors.Control
        Me.lblFax.Name = "lblFax"
        '
        'lblPhone
        '
        Me.lblPhone.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblPhone, "lblPhone")
        Me.lblPhone.Name = "lblPhone"
        '
        'lblAddress
        '
        Me.lblAddress.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblAddress, "lblAddress")
        Me.lblAddress.Name = "lblAddress"
        '
        'lblEmail
        '
        resources.ApplyResources(Me.lblEmail, "lblEmail")
        Me.lblEmail.BackColor = System.Drawing.SystemColors.Control
        Me.lblEmail.Name = "lblEmail"
        '
        'spltIrrProf
        '
        Me.spltIrrProf.BackColor = System.Drawing.Color.LightSteelBlue
        Me.spltIrrProf.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.spltIrrProf, "spltIrrProf")
        Me.spltIrrProf.Name = "spltIrrProf"
        Me.spltIrrProf.TabStop = False
        '
        'lblIrrProInf
        '
        Me.lblIrrProInf.BackColor = System.Drawing.Color.Silver
        resources.ApplyResources(Me.lblIrrProInf, "lblIrrProInf")
        Me.lblIrrProInf.Name = "lblIrrProInf"
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'lblCentralName
        '
        Me.lblCentralName.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblCentralName, "lblCentralName")
        Me.lblCentralName.Name = "lblCentralName"
        '
        'lblGlobalSystemSettings
        '
        Me.lblGlobalSystemSettings.BackColor = System.Drawing.Color.Silver
        resources.ApplyResources(Me.lblGlobalSystemSettings, "lblGlobalSystemSettings")
        Me.lblGlobalSystemSettings.Name = "lblGlobalSystemSettings"
        '
        'btnCCCTest
        '
        resources.ApplyResources(Me.btnCCCTest, "btnCCCTest")
        Me.btnCCCTest.Name = "btnCCCTest"
        '
        'btnModemTest
        '
        resources.ApplyResources(Me.btnModemTest, "btnModemTest")
        Me.btnModemTest.Name = "btnModemTest"
        '
        'lblACCHardwire
        '
        Me.lblACCHardwire.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblACCHardwire, "lblACCHardwire")
        Me.lblACCHardwire.Name = "lblACCHardwire"
        '
        'cboACCHardwirePorts
        '
        Me.cboACCHardwirePorts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboACCHardwirePorts, "cboACCHardwirePorts")
        Me.cboACCHardwirePorts.Name = "cboACCHardwirePorts"
        '
        'btnACCHardwireTest
        '
        resources.ApplyResources(Me.btnACCHardwireTest, "btnACCHardwireTest")
        Me.btnACCHardwireTest.Name = "btnACCHardwireTest"
        '
        'pnlCentral
        '
        Me.pnlCentral.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCentral.Controls.Add(Me.lblGlobalSystemSettings)
        Me.pnlCentral.Controls.Add(Me.lblCentralName)
        Me.pnlCentral.Controls.Add(Me.txtCentralName)
        resources.ApplyResources(Me.pnlCentral, "pnlCentral")
        Me.pnlCentral.Name = "pnlCentral"
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter1, "Splitter1")
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.TabStop = False
        '
        'pnlIrrigationProfessionalInfo
        '
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.lblAddress)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.lblPhone)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.txtFax)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.lblFax)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.lblAccount)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.txtPhone)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.txtAddress)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.txtName)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.txtEmail)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.lblName)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.txtAccount)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.lblIrrProInf)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.lblEmail)
        Me.pnlIrrigationProfessionalInfo.Controls.Add(Me.spltIrrProf)
        resources.ApplyResources(Me.pnlIrrigationProfessionalInfo, "pnlIrrigationProfessionalInfo")
        Me.pnlIrrigationProfessionalInfo.Name = "pnlIrrigationProfessionalInfo"
        '
        'pnlPortSettings
        '
        Me.pnlPortSettings.Controls.Add(Me.pnlACCHardwire)
        Me.pnlPortSettings.Controls.Add(Me.Splitter4)
        Me.pnlPortSettings.Controls.Add(Me.pnlModem)
        Me.pnlPortSettings.Controls.Add(Me.Splitter3)
        Me.pnlPortSettings.Controls.Add(Me.pnlCCCHardwire)
        Me.pnlPortSettings.Controls.Add(Me.lblPortSettings)
        resources.ApplyResources(Me.pnlPortSettings, "pnlPortSettings")
        Me.pnlPortSettings.Name = "pnlPortSettings"
        '
        'pnlACCHardwire
        '
        Me.pnlACCHardwire.Controls.Add(Me.udAddressForTest)
        Me.pnlACCHardwire.Controls.Add(Me.chkDirectMode)
        Me.pnlACCHardwire.Controls.Add(Me.lblControllerAddress)
        Me.pnlACCHardwire.Controls.Add(Me.cboACCHardwirePorts)
        Me.pnlACCHardwire.Controls.Add(Me.lblACCHardwire)
        Me.pnlACCHardwire.Controls.Add(Me.btnACCHardwireTest)
        resources.ApplyResources(Me.pnlACCHardwire, "pnlACCHardwire")
        Me.pnlACCHardwire.Name = "pnlACCHardwire"
        '
        'udAddressForTest
        '
        resources.ApplyResources(Me.udAddressForTest, "udAddressForTest")
        Me.udAddressForTest.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.udAddressForTest.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udAddressForTest.Name = "udAddressForTest"
        Me.udAddressForTest.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkDirectMode
        '
        resources.ApplyResources(Me.chkDirectMode, "chkDirectMode")
        Me.chkDirectMode.Name = "chkDirectMode"
        Me.chkDirectMode.UseVisualStyleBackColor = True
        '
        'lblControllerAddress
        '
        resources.ApplyResources(Me.lblControllerAddress, "lblControllerAddress")
        Me.lblControllerAddress.BackColor = System.Drawing.SystemColors.Control
        Me.lblControllerAddress.Name = "lblControllerAddress"
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter4, "Splitter4")
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.TabStop = False
        '
        'pnlModem
        '
        Me.pnlModem.Controls.Add(Me.lblDTROption)
        Me.pnlModem.Controls.Add(Me.cboDTROption)
        Me.pnlModem.Controls.Add(Me.btnModemInitString)
        Me.pnlModem.Controls.Add(Me.pnlModemLeft)
        resources.ApplyResources(Me.pnlModem, "pnlModem")
        Me.pnlModem.Name = "pnlModem"
        '
        'lblDTROption
        '
        Me.lblDTROption.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblDTROption, "lblDTROption")
        Me.lblDTROption.Name = "lblDTROption"
        '
        'cboDTROption
        '
        Me.cboDTROption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboDTROption, "cboDTROption")
        Me.cboDTROption.Items.AddRange(New Object() {resources.GetString("cboDTROption.Items"), resources.GetString("cboDTROption.Items1")})
        Me.cboDTROption.Name = "cboDTROption"
        '
        'btnModemInitString
        '
        resources.ApplyResources(Me.btnModemInitString, "btnModemInitString")
        Me.btnModemInitString.Name = "btnModemInitString"
        Me.btnModemInitString.UseVisualStyleBackColor = True
        '
        'pnlModemLeft
        '
        Me.pnlModemLeft.Controls.Add(Me.lblModemPort)
        Me.pnlModemLeft.Controls.Add(Me.btnViewModemTestResults)
        Me.pnlModemLeft.Controls.Add(Me.btnModemTest)
        Me.pnlModemLeft.Controls.Add(Me.cboModemPort)
        resources.ApplyResources(Me.pnlModemLeft, "pnlModemLeft")
        Me.pnlModemLeft.Name = "pnlModemLeft"
        '
        'btnViewModemTestResults
        '
        resources.ApplyResources(Me.btnViewModemTestResults, "btnViewModemTestResults")
        Me.btnViewModemTestResults.Name = "btnViewModemTestResults"
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter3, "Splitter3")
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.TabStop = False
        '
        'pnlCCCHardwire
        '
        Me.pnlCCCHardwire.Controls.Add(Me.CtlProgressBar1)
        Me.pnlCCCHardwire.Controls.Add(Me.pnlSiCiHardwire)
        Me.pnlCCCHardwire.Controls.Add(Me.btnGetAvailPorts)
        resources.ApplyResources(Me.pnlCCCHardwire, "pnlCCCHardwire")
        Me.pnlCCCHardwire.Name = "pnlCCCHardwire"
        '
        'CtlProgressBar1
        '
        Me.CtlProgressBar1.BandWidthPercentage = 0.25!
        Me.CtlProgressBar1.Color = System.Drawing.Color.FromArgb(150, 0, 0, 255)
        resources.ApplyResources(Me.CtlProgressBar1, "CtlProgressBar1")
        Me.CtlProgressBar1.Message = ""
        Me.CtlProgressBar1.Name = "CtlProgressBar1"
        Me.CtlProgressBar1.Percentage = 0.0R
        Me.CtlProgressBar1.Style = BellaNia.ctlProgressBar.eBarStyle.Normal
        '
        'pnlSiCiHardwire
        '
        Me.pnlSiCiHardwire.Controls.Add(Me.lblCCCPort)
        Me.pnlSiCiHardwire.Controls.Add(Me.btnCCCTest)
        Me.pnlSiCiHardwire.Controls.Add(Me.cboCCCPort)
        resources.ApplyResources(Me.pnlSiCiHardwire, "pnlSiCiHardwire")
        Me.pnlSiCiHardwire.Name = "pnlSiCiHardwire"
        '
        'btnGetAvailPorts
        '
        resources.ApplyResources(Me.btnGetAvailPorts, "btnGetAvailPorts")
        Me.btnGetAvailPorts.Name = "btnGetAvailPorts"
        Me.btnGetAvailPorts.UseVisualStyleBackColor = True
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter2, "Splitter2")
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.TabStop = False
        '
        'lblSyncOptions
        '
        Me.lblSyncOptions.BackColor = System.Drawing.Color.Silver
        resources.ApplyResources(Me.lblSyncOptions, "lblSyncOptions")
        Me.lblSyncOptions.Name = "lblSyncOptions"
        '
        'pnlSyncOptions
        '
        Me.pnlSyncOptions.Controls.Add(Me.lblACCFlowDetailDays)
        Me.pnlSyncOptions.Controls.Add(Me.udACCDetailFlowDays)
        Me.pnlSyncOptions.Controls.Add(Me.udSyncIntervalFactor)
        Me.pnlSyncOptions.Controls.Add(Me.lblSyncFactor)
        Me.pnlSyncOptions.Controls.Add(Me.pnlCustomSyncMGR)
        Me.pnlSyncOptions.Controls.Add(Me.timeSyncStartTime)
        Me.pnlSyncOptions.Controls.Add(Me.cboSyncInterval)
        Me.pnlSyncOptions.Controls.Add(Me.lblSyncStartTime)
        Me.pnlSyncOptions.Controls.Add(Me.lblSyncInterval)
        resources.ApplyResources(Me.pnlSyncOptions, "pnlSyncOptions")
        Me.pnlSyncOptions.Name = "pnlSyncOptions"
        '
        'udACCDetailFlowDays
        '
        resources.ApplyResources(Me.udACCDetailFlowDays, "udACCDetailFlowDays")
        Me.udACCDetailFlowDays.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.udACCDetailFlowDays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udACCDetailFlowDays.Name = "udACCDetailFlowDays"
        Me.udACCDetailFlowDays.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'udSyncIntervalFactor
        '
        resources.ApplyResources(Me.udSyncIntervalFactor, "udSyncIntervalFactor")
        Me.udSyncIntervalFactor.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.udSyncIntervalFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udSyncIntervalFactor.Name = "udSyncIntervalFactor"
        Me.udSyncIntervalFactor.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblSyncFactor
        '
        resources.ApplyResources(Me.lblSyncFactor, "lblSyncFactor")
        Me.lblSyncFactor.BackColor = System.Drawing.SystemColors.Control
        Me.lblSyncFactor.Name = "lblSyncFactor"
        '
        'pnlCustomSyncMGR
        '
        Me.pnlCustomSyncMGR.Controls.Add(Me.lblCustomSync)
        Me.pnlCustomSyncMGR.Controls.Add(Me.btnSyncMGR)
        resources.ApplyResources(Me.pnlCustomSyncMGR, "pnlCustomSyncMGR")
        Me.pnlCustomSyncMGR.Name = "pnlCustomSyncMGR"
        '
        'lblCustomSync
        '
        Me.lblCustomSync.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblCustomSync, "lblCustomSync")
        Me.lblCustomSync.Name = "lblCustomSync"
        '
        'btnSyncMGR
        '
        resources.ApplyResources(Me.btnSyncMGR, "btnSyncMGR")
        Me.btnSyncMGR.Name = "btnSyncMGR"
        Me.btnSyncMGR.UseVisualStyleBackColor = True
        '
        'timeSyncStartTime
        '
        resources.ApplyResources(Me.timeSyncStartTime, "timeSyncStartTime")
        Me.timeSyncStartTime.Name = "timeSyncStartTime"
        Me.timeSyncStartTime.Time = "12:00 AM"
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter5, "Splitter5")
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.TabStop = False
        '
        'lblAlarmRetrievalOptions
        '
        Me.lblAlarmRetrievalOptions.BackColor = System.Drawing.Color.Silver
        resources.ApplyResources(Me.lblAlarmRetrievalOptions, "lblAlarmRetrievalOptions")
        Me.lblAlarmRetrievalOptions.Name = "lblAlarmRetrievalOptions"
        '
        'pnlAlarmSync
        '
        Me.pnlAlarmSync.Controls.Add(Me.chkGetFlowTotals)
        Me.pnlAlarmSync.Controls.Add(Me.cboAlarmStatusInterval)
        Me.pnlAlarmSync.Controls.Add(Me.lblAutoStatusCheckInterval)
        Me.pnlAlarmSync.Controls.Add(Me.ctltatusAlarmRetrievalTime)
        Me.pnlAlarmSync.Controls.Add(Me.lblRetrievalTime)
        resources.ApplyResources(Me.pnlAlarmSync, "pnlAlarmSync")
        Me.pnlAlarmSync.Name = "pnlAlarmSync"
        '
        'chkGetFlowTotals
        '
        resources.ApplyResources(Me.chkGetFlowTotals, "chkGetFlowTotals")
        Me.chkGetFlowTotals.Checked = True
        Me.chkGetFlowTotals.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGetFlowTotals.Name = "chkGetFlowTotals"
        Me.chkGetFlowTotals.UseVisualStyleBackColor = True
        '
        'cboAlarmStatusInterval
        '
        Me.cboAlarmStatusInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboAlarmStatusInterval, "cboAlarmStatusInterval")
        Me.cboAlarmStatusInterval.Name = "cboAlarmStatusInterval"
        '
        'lblAutoStatusCheckInterval
        '
        Me.lblAutoStatusCheckInterval.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblAutoStatusCheckInterval, "lblAutoStatusCheckInterval")
        Me.lblAutoStatusCheckInterval.Name = "lblAutoStatusCheckInterval"
        '
        'ctltatusAlarmRetrievalTime
        '
        resources.ApplyResources(Me.ctltatusAlarmRetrievalTime, "ctltatusAlarmRetrievalTime")
        Me.ctltatusAlarmRetrievalTime.Name = "ctltatusAlarmRetrievalTime"
        Me.ctltatusAlarmRetrievalTime.Time = "12:00 AM"
        '
        'lblRetrievalTime
        '
        Me.lblRetrievalTime.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblRetrievalTime, "lblRetrievalTime")
        Me.lblRetrievalTime.Name = "lblRetrievalTime"
        '
        'pnlDatabase
        '
        Me.pnlDatabase.Controls.Add(Me.chkBackupEnabled)
        Me.pnlDatabase.Controls.Add(Me.Label1)
        Me.pnlDatabase.Controls.Add(Me.CtlTimeControlDB)
        resources.ApplyResources(Me.pnlDatabase, "pnlDatabase")
        Me.pnlDatabase.Name = "pnlDatabase"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'CtlTimeControlDB
        '
        resources.ApplyResources(Me.CtlTimeControlDB, "CtlTimeControlDB")
        Me.CtlTimeControlDB.Name = "CtlTimeControlDB"
        Me.CtlTimeControlDB.Time = "12:00 AM"
        '
        'lblDatabaseBackup
        '
        Me.lblDatabaseBackup.BackColor = System.Drawing.Color.Silver
        resources.ApplyResources(Me.lblDatabaseBackup, "lblDatabaseBackup")
        Me.lblDatabaseBackup.Name = "lblDatabaseBackup"
        '
        'Splitter8
        '
        Me.Splitter8.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter8, "Splitter8")
        Me.Splitter8.Name = "Splitter8"
        Me.Splitter8.TabStop = False
        '
        'Splitter9
        '
        Me.Splitter9.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Splitter9, "Splitter9")
        Me.Splitter9.Name = "Splitter9"
        Me.Splitter9.TabStop = False
        '
        'UltraGroupBox1
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(217, 217, 217)
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(124, 140, 156)
        Appearance1.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox1.ContentAreaAppearance = Appearance1
        Me.UltraGroupBox1.Controls.Add(Me.Splitter9)
        Me.UltraGroupBox1.Controls.Add(Me.pnlDatabase)
        Me.UltraGroupBox1.Controls.Add(Me.lblDatabaseBackup)
        Me.UltraGroupBox1.Controls.Add(Me.Splitter8)
        Me.UltraGroupBox1.Controls.Add(Me.pnlAlarmSync)
        Me.UltraGroupBox1.Controls.Add(Me.lblAlarmRetrievalOptions)
        Me.UltraGroupBox1.Controls.Add(Me.Splitter5)
        Me.UltraGroupBox1.Controls.Add(Me.pnlSyncOptions)
        Me.UltraGroupBox1.Controls.Add(Me.lblSyncOptions)
        Me.UltraGroupBox1.Controls.Add(Me.Splitter2)
        Me.UltraGroupBox1.Controls.Add(Me.pnlPortSettings)
        Me.UltraGroupBox1.Controls.Add(Me.pnlIrrigationProfessionalInfo)
        Me.UltraGroupBox1.Controls.Add(Me.Splitter1)
        Me.UltraGroupBox1.Controls.Add(Me.pnlCentral)
        resources.ApplyResources(Me.UltraGroupBox1, "UltraGroupBox1")
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007
        '
        'lblACCFlowDetailDays
        '
        resources.ApplyResources(Me.lblACCFlowDetailDays, "lblACCFlowDetailDays")
        Me.lblACCFlowDetailDays.BackColor = System.Drawing.SystemColors.Control
        Me.lblACCFlowDetailDays.Name = "lblACCFlowDetailDays"
        '
        'chkBackupEnabled
        '
        resources.ApplyResources(Me.chkBackupEnabled, "chkBackupEnabled")
        Me.chkBackupEnabled.Checked = True
        Me.chkBackupEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBackupEnabled.Name = "chkBackupEnabled"
        Me.chkBackupEnabled.UseVisualStyleBackColor = True
        '
        'ctlSystemInformation
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Name = "ctlSystemInformation"
        resources.ApplyResources(Me, "$this")
        Me.pnlCentral.ResumeLayout(False)
        Me.pnlCentral.PerformLayout()
        Me.pnlIrrigationProfessionalInfo.ResumeLayout(False)
        Me.pnlIrrigationProfessionalInfo.PerformLayout()
        Me.pnlPortSettings.ResumeLayout(False)
        Me.pnlACCHardwire.ResumeLayout(False)
        Me.pnlACCHardwire.PerformLayout()
        CType(Me.udAddressForTest, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlModem.ResumeLayout(False)
        Me.pnlModemLeft.ResumeLayout(False)
        Me.pnlCCCHardwire.ResumeLayout(False)
        Me.pnlSiCiHardwire.ResumeLayout(False)
        Me.pnlSyncOptions.ResumeLayout(False)
        Me.pnlSyncOptions.PerformLayout()
        CType(Me.udACCDetailFlowDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udSyncIntervalFactor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCustomSyncMGR.ResumeLayout(False)
        Me.pnlAlarmSync.ResumeLayout(False)
        Me.pnlAlarmSync.PerformLayout()
        Me.pnlDatabase.ResumeLayout(False)
        Me.pnlDatabase.PerformLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cboSyncInterval As System.Windows.Forms.ComboBox
    Friend WithEvents lblSyncStartTime As System.Windows.Forms.Label
    Friend WithEvents lblSyncInterval As System.Windows.Forms.Label
    Friend WithEvents cboModemPort As System.Windows.Forms.ComboBox
    Friend WithEvents cboCCCPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblModemPort As System.Windows.Forms.Label
    Friend WithEvents lblCCCPort As System.Windows.Forms.Label
    Friend WithEvents txtAccount As System.Windows.Forms.TextBox
    Friend WithEvents txtFax As System.Windows.Forms.TextBox
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtCentralName As System.Windows.Forms.TextBox
    Friend WithEvents lblAccount As System.Windows.Forms.Label
    Friend WithEvents lblFax As System.Windows.Forms.Label
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents spltIrrProf As System.Windows.Forms.Splitter
    Friend WithEvents lblIrrProInf As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblCentralName As System.Windows.Forms.Label
    Friend WithEvents lblGlobalSystemSettings As System.Windows.Forms.Label
    Friend WithEvents btnCCCTest As System.Windows.Forms.Button
    Friend WithEvents btnModemTest As System.Windows.Forms.Button
    Friend WithEvents timeSyncStartTime As ctlTimeControl
    Friend WithEvents lblACCHardwire As System.Windows.Forms.Label
    Friend WithEvents cboACCHardwirePorts As System.Windows.Forms.ComboBox
    Friend WithEvents btnACCHardwireTest As System.Windows.Forms.Button
    Friend WithEvents lblPortSettings As System.Windows.Forms.Label
    Friend WithEvents pnlCentral As ctlFlickerFreePanel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlIrrigationProfessionalInfo As ctlFlickerFreePanel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents lblSyncOptions As System.Windows.Forms.Label
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents lblAlarmRetrievalOptions As System.Windows.Forms.Label
    Friend WithEvents pnlAlarmSync As ctlFlickerFreePanel
    Friend WithEvents lblRetrievalTime As System.Windows.Forms.Label
    Friend WithEvents ctltatusAlarmRetrievalTime As ctlTimeControl
    Friend WithEvents cboAlarmStatusInterval As System.Windows.Forms.ComboBox
    Friend WithEvents lblAutoStatusCheckInterval As System.Windows.Forms.Label
    Friend WithEvents udAddressForTest As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblControllerAddress As System.Windows.Forms.Label
    Public WithEvents pnlPortSettings As ctlFlickerFreePanel
    Friend WithEvents pnlCCCHardwire As ctlFlickerFreePanel
    Friend WithEvents pnlACCHardwire As ctlFlickerFreePanel
    Friend WithEvents pnlModem As ctlFlickerFreePanel
    Friend WithEvents pnlSyncOptions As ctlFlickerFreePanel
    Friend WithEvents chkDirectMode As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlCustomSyncMGR As ctlFlickerFreePanel
    Friend WithEvents lblCustomSync As System.Windows.Forms.Label
    Friend WithEvents btnSyncMGR As System.Windows.Forms.Button
    Friend WithEvents chkGetFlowTotals As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetAvailPorts As System.Windows.Forms.Button
    Friend WithEvents btnViewModemTestResults As System.Windows.Forms.Button
    Friend WithEvents pnlSiCiHardwire As ctlFlickerFreePanel
    Friend WithEvents pnlModemLeft As ctlFlickerFreePanel
    Friend WithEvents btnModemInitString As System.Windows.Forms.Button
    Friend WithEvents pnlDatabase As ctlFlickerFreePanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CtlTimeControlDB As ctlTimeControl
    Friend WithEvents lblDatabaseBackup As System.Windows.Forms.Label
    Friend WithEvents Splitter8 As System.Windows.Forms.Splitter
    Friend WithEvents udSyncIntervalFactor As System.Windows.Forms.NumericUpDown
    Friend WithEvents CtlProgressBar1 As BellaNia.ctlProgressBar
    Friend WithEvents Splitter9 As System.Windows.Forms.Splitter
    Friend WithEvents lblSyncFactor As System.Windows.Forms.Label
    Friend WithEvents UltraGroupBox1 As UltraGroupBoxCustom
    Friend WithEvents lblDTROption As System.Windows.Forms.Label
    Friend WithEvents cboDTROption As System.Windows.Forms.ComboBox
    Friend WithEvents udACCDetailFlowDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblACCFlowDetailDays As System.Windows.Forms.Label
    Friend WithEvents chkBackupEnabled As System.Windows.Forms.CheckBox

End Class
