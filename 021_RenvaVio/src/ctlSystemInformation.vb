' Edits the settings of one IMMSSystem in a Windows Forms control. Assigning SystemData stores the
' system and calls Populate, which fills the text boxes, interval combos, time pickers, backup
' options and port lists from it; each event handler then writes its edit straight back to that
' object or to ApplicationFeaturesManager. Port scans and modem DTR checks start on
' BackgroundWorker threads, but they hand their work back to the UI thread through Invoke and the
' private callback delegates, so the comm-server calls run there. The constructor, a port scan and
' a Ctrl+right-click reset each rebuild _availablePorts before PopulateComPortList rebinds the
' three port combos. _blnSkipUI keeps some handlers from writing back while the first Populate
' runs.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports L337Toolkit
Imports DraraRen.GlobalUtility
Imports IMSCore.CoreFramework
Imports IMSCore.CoreFramework.DatabaseFunctions
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlShared
Imports GenericCommManager.mdlApplicationFeatures
Imports AccServerCore.ACCCommServer

Partial Public Class ctlSystemInformation
    ''' <summary>
    ''' Every Catch in this control reports through this handler, so a failing handler reports the
    ''' error and leaves the control in whatever state it had reached.
    ''' </summary>
    Dim _errorHandler As New UnexpectedExceptionHandler("ctlSystemInformation")

    Dim _selectedBackColor As Color = Color.Goldenrod
    ''' <summary>
    ''' Populate paints every direct child TextBox with this color.
    ''' </summary>
    Dim _textBoxBackColor As Color = SystemColors.Window

#Region "Properties and Fields"
    Dim _settings As ImmsSettings           'Settings file for downloading variables

    ''' <summary>
    ''' Display strings for the three port combos. Entry 0 is always the localized "none" text and
    ''' the rest are port names, either COM1 to COM(MAX_COMPORTS) or whatever the last scan found.
    ''' </summary>
    Dim _availablePorts As New List(Of String)
    ''' <summary>
    ''' Runs GetValidPorts off the UI thread. btnGetAvailPorts_Click checks IsBusy, so only one scan
    ''' runs at a time.
    ''' </summary>
    Dim WithEvents _portFinder As New BackgroundWorker
    Dim WithEvents _tmr As New System.Windows.Forms.Timer

    Dim WithEvents _sys As IMMSSystem
    ''' <summary>
    ''' Starts True and is cleared in Populate's Finally once a system is set. Handlers that test it
    ''' therefore ignore only the changes raised while the first Populate fills the controls.
    ''' </summary>
    Dim _blnSkipUI As Boolean = True
    Dim _fullyLoaded As Boolean = True
    Private _userType As EnumUserType
    Public Event SystemDataChanged(ByVal sender As Object)
    Public Event SaveCustomSyncMGRXML(ByVal sender As Object)
    Public Event ACCHardwireTestAddressChanged(ByVal sender As Object, ByVal address As Integer)
    Public Event ReloadDatabasae(ByVal sender As Object)
    Public Event CheckBackupManager(ByVal DoBackup As Boolean)
    ''' <summary>
    ''' Set by the host; pnlCustomSyncMGR is shown only when this is True and the system has a
    ''' CustomSyncMGR.
    ''' </summary>
    Public IsEnabledForCustomSync As Boolean
    ''' <summary>
    ''' Holds the DTR string read in the constructor; only "&amp;D2" is shown as such, and any other
    ''' value shows "&amp;D3".
    ''' </summary>
    Private _dtrMessage As String = "&D3"
    ''' <summary>
    ''' Runs CheckForPortsLongRunning with the DTR string the user picked; its completion handler
    ''' stores the result.
    ''' </summary>
    Private WithEvents _dtrChecker As New BackgroundWorker
    Private _syncLock As New Object

    ''' <summary>
    ''' The leading backslash lets this be appended directly to the common application data folder
    ''' path.
    ''' </summary>
    Private Const ACC_SETTINGS_FILE As String = "\ACCSettings.xml"
    Private _accSettings As ACCSettings
    Private _accSettingsPath As String

    ''' <summary>
    ''' These delegates let Populate, GetValidPorts, UpdateProgress, CheckForPortsLongRunning and
    ''' PopulateComPortList re-invoke themselves on the UI thread when called from a worker thread.
    ''' </summary>
    Private Delegate Sub PopulateCallback()
    Private Delegate Sub GetValidPortsCallback(ByVal e As DoWorkEventArgs)
    Private Delegate Sub UpdateProgressCallback(ByVal sngVal As Single)
    Private Delegate Sub CheckForPortsCallback(ByVal workArgs As DoWorkEventArgs, ByVal worker As BackgroundWorker)
    Private Delegate Sub PopulateComPortListCallback(ByVal e As DoWorkEventArgs)

#End Region

    ''' <summary>
    ''' Fills every control from _sys. It does nothing while no system is assigned and moves itself
    ''' to the UI thread when needed. Setting SelectedIndex and the time and number controls here
    ''' raises their change handlers, which write the same values back to the system.
    ''' </summary>
    Public Sub Populate()
        Try
            If _sys Is Nothing Then Exit Sub
            If Me.InvokeRequired Then
                Me.Invoke(New PopulateCallback(AddressOf Populate))
                Exit Sub
            End If

            ' Setting this value fires udACCDetailFlowDays_ValueChanged, which stores it back into
            ' the same global setting.
            udACCDetailFlowDays.Value = ApplicationFeaturesManager.ACCFlowDetailDays

            cboSyncInterval.Items.Clear()
            cboAlarmStatusInterval.Items.Clear()

            ' Both interval combos are rebuilt from every value of their enums, wrapped so each
            ' item carries its enum Value for the matching loops below.
            Dim intervals As SyncInterval_e() = [Enum].GetValues(GetType(SyncInterval_e))
            For Each syncInterval As SyncInterval_e In intervals
                Dim Sw As New SyncIntervalWrapper(syncInterval)
                cboSyncInterval.Items.Add(Sw)
            Next

            intervals = [Enum].GetValues(GetType(AlarmSyncInterval_e))
            For Each alarmInterval As AlarmSyncInterval_e In intervals
                Dim Sw As New AlarmSyncIntervalWrapper(alarmInterval)
                cboAlarmStatusInterval.Items.Add(Sw)
            Next

            'Account, Address, Central Name, Email and Name are restricted to 255 characters, Fax and Phone to 50
            If Len(_sys.SpecialistAccount) > 255 Then _sys.SpecialistAccount = Microsoft.VisualBasic.Left(_sys.SpecialistAccount, 255)
            If Len(_sys.SpecialistAddress) > 255 Then _sys.SpecialistAddress = Microsoft.VisualBasic.Left(_sys.SpecialistAddress, 255)
            If Len(_sys.SystemName) > 255 Then _sys.SystemName = Microsoft.VisualBasic.Left(_sys.SystemName, 255)
            If Len(_sys.SpecialistEMail) > 255 Then _sys.SpecialistEMail = Microsoft.VisualBasic.Left(_sys.SpecialistEMail, 255)
            If Len(_sys.SpecialistFax) > 50 Then _sys.SpecialistFax = Microsoft.VisualBasic.Left(_sys.SpecialistFax, 50)
            If Len(_sys.SpecialistName) > 255 Then _sys.SpecialistName = Microsoft.VisualBasic.Left(_sys.SpecialistName, 255)
            If Len(_sys.SpecialistPhone) > 50 Then _sys.SpecialistPhone = Microsoft.VisualBasic.Left(_sys.SpecialistPhone, 50)

            txtAccount.MaxLength = 255
            txtAddress.MaxLength = 255
            txtCentralName.MaxLength = 255
            txtEmail.MaxLength = 255
            txtFax.MaxLength = 50
            txtName.MaxLength = 255
            txtPhone.MaxLength = 50

            txtAccount.Text = _sys.SpecialistAccount
            txtAddress.Text = _sys.SpecialistAddress
            txtCentralName.Text = _sys.SystemName
            txtEmail.Text = _sys.SpecialistEMail
            txtFax.Text = _sys.SpecialistFax
            txtName.Text = _sys.SpecialistName
            txtPhone.Text = _sys.SpecialistPhone

            chkGetFlowTotals.Checked = _sys.GetFlowTotalsAtAlarmSync

            ' cnt tracks the item index because For Each gives no position. If no wrapper matches
            ' the stored interval, the combo keeps the -1 index left by Items.Clear.
            Dim cnt As Integer = 0
            'Synch Interval
            For Each sw As SyncIntervalWrapper In cboSyncInterval.Items
                If sw.Value = _sys.SyncInterval Then
                    cboSyncInterval.SelectedIndex = cnt
                    Exit For
                End If
                cnt += 1
            Next

            'Status Interval
            cnt = 0
            For Each sw As AlarmSyncIntervalWrapper In cboAlarmStatusInterval.Items
                If sw.Value = _sys.AlarmSyncInterval Then
                    cboAlarmStatusInterval.SelectedIndex = cnt
                    Exit For
                End If
                cnt += 1
            Next


            ' The sync start and alarm retrieval times take the system's stored values. Their
            ' ValueChanged handlers parse and store them again.
            timeSyncStartTime.Time = _sys.SyncStartTime
            ctltatusAlarmRetrievalTime.Time = _sys.AlarmSyncStartTime

            'Set all the textbox backcolors to the same color
            For Each ctl As Control In Me.Controls
                If TypeOf ctl Is TextBox Then
                    ctl.BackColor = _textBoxBackColor
                End If
            Next

            ' Raises ACCHardwireTestAddressChanged through udAddressForTest_ValueChanged whenever
            ' the stored address differs from the current value.
            udAddressForTest.Value = SystemData.ACCHardwireTestAddress


            ' Limited-functionality users can see but not change sync, port, modem and hardwire
            ' settings.
            If ApplicationFeaturesManager.UserType = EnumUserType.LimitedFunctionalityUser Then
                pnlSyncOptions.Enabled = False
                pnlPortSettings.Enabled = False
                pnlModem.Enabled = False
                pnlACCHardwire.Enabled = False
            Else
                pnlSyncOptions.Enabled = True
                pnlPortSettings.Enabled = True
                pnlModem.Enabled = True
                pnlACCHardwire.Enabled = True
            End If

            If _sys.CustomSyncMGR IsNot Nothing AndAlso IsEnabledForCustomSync Then
                pnlCustomSyncMGR.Visible = True
            Else
                pnlCustomSyncMGR.Visible = False
            End If

            ' The button is only ever enabled here, once a previous modem test has left its log
            ' file.
            If IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ModemDetails.log") Then
                btnViewModemTestResults.Enabled = True
            End If

            ' TimeOfDay.ToString yields a time-only string such as "14:30:00".
            ' CtlTimeControlDB_ValueChanged parses it back with CDate.
            Me.CtlTimeControlDB.Time = _sys.BackupTime.TimeOfDay.ToString

            ' GetIMMSSettings returns Nothing when Settings.xml cannot be read, and the backup
            ' checkbox then keeps its current state.
            _settings = GetIMMSSettings()

            If _settings IsNot Nothing Then chkBackupEnabled.Checked = _settings.EnableScheduledBackups

            udSyncIntervalFactor.Value = _sys.SyncIntervalFactor

            ' Nothing is passed because the argument is used only when the call has to be
            ' marshalled.
            PopulateComPortList(Nothing)

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        Finally
            ' The loaded flags change only when a system was actually assigned, so an early exit
            ' for a missing system leaves them as they were.
            If _sys IsNot Nothing Then
                _blnSkipUI = False
                Me._fullyLoaded = False
            End If
        End Try
    End Sub

    Private _cmdTreeNode As CommanderTreenode
    Public Property CmdTreeNode() As CommanderTreenode
        Get
            Return _cmdTreeNode
        End Get
        Set(ByVal Value As CommanderTreenode)
            _cmdTreeNode = Value
        End Set
    End Property

#Region "Properties and Fields"
    ''' <summary>
    ''' The setter always calls Populate, so assigning the same system again refreshes every control
    ''' from it.
    ''' </summary>
    Public Property SystemData() As IMMSSystem
        Get
            Return _sys
        End Get
        Set(ByVal Value As IMMSSystem)
            _sys = Value
            Populate()
        End Set
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' The port list starts as the localized "none" entry followed by COM1 to COM(MAX_COMPORTS),
    ''' before any scan. The DTR combo shows the stored modem DTR setting.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.chkDirectMode.Visible = False

        Try
            _portFinder.WorkerReportsProgress = True
            _portFinder.WorkerSupportsCancellation = True
            _dtrChecker.WorkerReportsProgress = True
            _dtrChecker.WorkerSupportsCancellation = True
            _tmr.Interval = 100

            ' InitializeResources runs before the first I18n lookup for the port list.
            _availablePorts = New List(Of String)

            InitializeResources()

            _availablePorts = New List(Of String)

            _availablePorts.Add(I18n.GetString("CTLP_NONE_2072"))
            For x As Integer = 1 To MAX_COMPORTS
                _availablePorts.Add("COM" & x)
            Next

            ' Only an exact "&D2" is shown as &D2; any other stored value, including an empty one,
            ' shows "&D3".
            _dtrMessage = GET_MODEM_DTR()
            If _dtrMessage = "&D2" Then
                Me.cboDTROption.Text = "&D2"
            Else
                Me.cboDTROption.Text = "&D3"
            End If

            Dim NewPointForcboDTROption As Point = Me.cboDTROption.Location
            NewPointForcboDTROption.Offset(-26, -5)
            Me.cboDTROption.Width = 50
            Me.lblDTROption.Width = 75
            ' Puts the 75-pixel label immediately to the left of the 50-pixel combo, on the same
            ' top edge.
            Me.lblDTROption.Location = New Point(Me.cboDTROption.Left - Me.lblDTROption.Width, Me.cboDTROption.Top)

            Me.spltIrrProf.Height = 5

            Me.CtlProgressBar1.Visible = False

            Me.lblACCFlowDetailDays.Visible = True
            Me.lblACCFlowDetailDays.Location = New Point(515, 19)
            Me.udACCDetailFlowDays.Visible = True

            ' Panel backgrounds are made transparent and each panel's label is centered through
            ' IMMSControlsSupport.CenterLabel.
            ResizeControllerSystemInfoTreeControl()

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try

        ' btnACCHardwireTest is wired at runtime here rather than with a Handles clause.
        AddHandler btnACCHardwireTest.Click, AddressOf btnACCHardwireTest_Click
    End Sub

    Private Sub ResizeControllerSystemInfoTreeControl()
        Try
            Dim P As New List(Of Control)

            pnlDatabase.BackColor = Color.Transparent
            pnlAlarmSync.BackColor = Color.Transparent
            pnlSyncOptions.BackColor = Color.Transparent
            pnlPortSettings.BackColor = Color.Transparent
            pnlIrrigationProfessionalInfo.BackColor = Color.Transparent
            pnlCentral.BackColor = Color.Transparent

            P.Add(pnlDatabase)
            P.Add(pnlAlarmSync)
            P.Add(pnlSyncOptions)
            P.Add(pnlPortSettings)
            P.Add(pnlIrrigationProfessionalInfo)
            P.Add(pnlCentral)

            For Each cp As Control In P
                IMMSControlsSupport.CenterLabel(cp)
            Next
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Loads all caption and tooltip text from I18n keys. Three section headers get five leading
    ''' spaces before their text.
    ''' </summary>
    Private Sub InitializeResources()
        Try
            lblSyncStartTime.Text = I18n.GetString("CTLS_SYNCSTA_2023")
            lblSyncInterval.Text = I18n.GetString("CTLS_FULLSYN_2022")
            lblModemPort.Text = I18n.GetString("CTLS_MODEMPO_2014")
            lblCCCPort.Text = I18n.GetString("CTLS_SICIHAR_2013")
            lblPortSettings.Text = I18n.GetString("CTLS_COMPORT_2012")
            lblAccount.Text = I18n.GetString("CTLS_ACCOUNT_2011")
            lblFax.Text = I18n.GetString("CTLS_FAX_2010")
            lblPhone.Text = I18n.GetString("CTLH_PHONE_1549")
            lblAddress.Text = I18n.GetString("CTLH_ADDRESS_1552")
            lblEmail.Text = I18n.GetString("CTLH_EMAIL_1553")
            lblIrrProInf.Text = I18n.GetString("CTLS_IRRIGAT_2006")
            lblName.Text = I18n.GetString("FRMC_NAME_294")
            lblCentralName.Text = I18n.GetString("CTLS_CENTRAL_2004")
            lblGlobalSystemSettings.Text = I18n.GetString("CTLS_GLOBALS_2015")
            btnCCCTest.Text = I18n.GetString("CTLS_TEST_2027")
            btnModemTest.Text = I18n.GetString("CTLS_TEST_2027")
            lblACCHardwire.Text = I18n.GetString("CTLS_ACCHARD_2018")
            btnACCHardwireTest.Text = I18n.GetString("CTLS_TEST_2027")
            ToolTip1.SetToolTip(chkDirectMode, I18n.GetString("FRMC_SKIPSCO_2245"))
            lblControllerAddress.Text = I18n.GetString("CTLS_TESTADD_2017")
            btnModemInitString.Text = I18n.GetString("FRMA_MODEMIN_2026")
            ToolTip1.SetToolTip(btnModemInitString, I18n.GetString("FRMA_MODEMIN_2026"))
            btnViewModemTestResults.Text = I18n.GetString("CTLS_VIEWLAS_2024")
            btnGetAvailPorts.Text = I18n.GetString("CTLS_REFRESH_2025")
            ToolTip1.SetToolTip(btnGetAvailPorts, I18n.GetString("CTLS_REFRESH_2025"))
            lblSyncOptions.Text = "     " & I18n.GetString("CTLS_SYNCOPT_2016")

            lblAlarmRetrievalOptions.Text = "     " & I18n.GetString("CTLS_AUTOMAT_2182")
            chkGetFlowTotals.Text = I18n.GetString("CTLS_GETACCF_2184")
            lblAutoStatusCheckInterval.Text = I18n.GetString("CTLS_ALARMCH_2185")
            lblRetrievalTime.Text = I18n.GetString("CTLS_RETRIEV_2183")

            Label1.Text = I18n.GetString("CTLS_BACKUPT_2187")
            lblDatabaseBackup.Text = "     " & I18n.GetString("CTLS_DATABAS_2186")
            lblDTROption.Text = I18n.GetString("MODEM_DTR_OPTION_2341")
            ' The flow-days label combines two resource strings, e.g. "<flow text> (<days text>)".
            lblACCFlowDetailDays.Text = I18n.GetString("FRMA_ACCFLOW_152") & " (" & I18n.GetString("FRMD_NUMDAYS_337") & ")"
            chkBackupEnabled.Text = I18n.GetString("CTLS_DATABAS_2186") & " " & I18n.GetString("FRMW_ENABLED_2043")

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Enter commits the name at once, before the box loses focus, and renames the matching tree
    ''' node so the tree matches the system name.
    ''' </summary>
    Private Sub txtCentralName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCentralName.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                SystemData.SystemName = txtCentralName.Text
                If CmdTreeNode IsNot Nothing Then
                    CmdTreeNode.Text = SystemData.SystemName
                End If
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the name whenever the box loses focus after validation, keeping the tree node text
    ''' in step with the system.
    ''' </summary>
    Private Sub txtCentralName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCentralName.Validated
        Try
            Me.SystemData.SystemName = Me.txtCentralName.Text
            If CmdTreeNode IsNot Nothing Then
                CmdTreeNode.Text = SystemData.SystemName
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtAccount_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccount.Validated
        Try
            SystemData.SpecialistAccount = txtAccount.Text
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtAddress_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAddress.Validated
        Try
            SystemData.SpecialistAddress = txtAddress.Text
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub TxtEmail_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmail.Validated
        Try
            SystemData.SpecialistEMail = txtEmail.Text
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtFax_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFax.Validated
        Try
            SystemData.SpecialistFax = txtFax.Text
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Validated
        Try
            SystemData.SpecialistName = txtName.Text
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Disables both test buttons during the loop test so the CCC and modem tests cannot run at the
    ''' same time. The Finally restores the buttons and cursor even when the test throws.
    ''' </summary>
    Private Sub btnCCCTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCCCTest.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            btnCCCTest.Enabled = False
            btnModemTest.Enabled = False

            Dim f As Form = FindForm()
            ' tmp starts as CommTestError and is passed to CCCLoopTest alongside the system, the
            ' parent form and the current CCC port.
            Dim tmp As ValviRex.mdlDeclarations.ComPortResponse = ValviRex.mdlDeclarations.ComPortResponse.CommTestError
            ValviRex.mdlShared.CCCLoopTest(SystemData, f, tmp, SystemData.CCCPort)

            btnModemTest.Enabled = True
            btnCCCTest.Enabled = True
            Me.Cursor = Cursors.Default
            btnCCCTest.Focus()
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        Finally
            btnModemTest.Enabled = True
            btnCCCTest.Enabled = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs the modem check on the configured port. An empty response leaves the log file
    ''' untouched; a non-empty one overwrites ModemDetails.log and also goes to the comm server's
    ''' log.
    ''' </summary>
    Private Sub btnModemTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModemTest.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            btnModemTest.Enabled = False
            btnCCCTest.Enabled = False
            Dim tmpRes As String = ""
            Dim f As Form = FindForm()
            ValviRex.mdlShared.VerifyModemPort(SystemData.ModemPort, tmpRes, f)

            If Len(tmpRes) > 0 Then
                _modemResponse = tmpRes
                btnViewModemTestResults.Enabled = True

                'Log everything to file, the file is overwritten
                Try
                    _mdmDetailsLog = New StreamWriter(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ModemDetails.log", False)
                    _mdmDetailsLog.AutoFlush = True
                    _mdmDetailsLog.WriteLine("IMMS Modem Test")
                    _mdmDetailsLog.WriteLine("Time: " & Now.ToShortDateString & " " & Now.ToLongTimeString)
                    _mdmDetailsLog.Write(_modemResponse)

                    Try
                        ' This inner Try keeps a failing comm-server log write, including a failed
                        ' cast, from skipping the file close in the outer Finally.
                        CType(SystemData.ComMGR.ACCCommServer, IMMSACCComm.ACCComManager).AccCommServer.WriteToLog(_modemResponse, False)
                    Catch ex As Exception
                        _errorHandler.HandleException(ex, True)
                    End Try

                Catch ex As Exception
                    _errorHandler.HandleException(ex, True)
                Finally
                    If _mdmDetailsLog IsNot Nothing Then _mdmDetailsLog.Close()
                End Try

            End If


        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        Finally
            btnModemTest.Enabled = True
            btnCCCTest.Enabled = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The last modem test response and the writer for its log file; the writer is closed after
    ''' every write.
    ''' </summary>
    Dim _modemResponse As String
    Private _mdmDetailsLog As StreamWriter

    ''' <summary>
    ''' Stores the chosen interval immediately. That also happens when Populate selects the stored
    ''' interval, which writes the same value back.
    ''' </summary>
    Private Sub cboSyncInterval_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSyncInterval.SelectedIndexChanged
        Try
            If cboSyncInterval.SelectedItem IsNot Nothing Then
                Dim sw As SyncIntervalWrapper = DirectCast(cboSyncInterval.SelectedItem, SyncIntervalWrapper)
                SystemData.SyncInterval = sw.Value
                ' Only None disables the start time; every other interval, DAILY included, needs
                ' it.
                Select Case sw.Value
                    Case SyncInterval_e.DAILY
                        timeSyncStartTime.Enabled = True
                    Case SyncInterval_e.None
                        timeSyncStartTime.Enabled = False
                    Case Else
                        timeSyncStartTime.Enabled = True
                End Select
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen alarm interval and enables the retrieval time for every value except
    ''' UseAutoSync.
    ''' </summary>
    Private Sub cboAlarmStatusInterval_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAlarmStatusInterval.SelectedIndexChanged
        Try
            If cboAlarmStatusInterval.SelectedItem IsNot Nothing Then
                Dim sw As AlarmSyncIntervalWrapper = DirectCast(cboAlarmStatusInterval.SelectedItem, AlarmSyncIntervalWrapper)
                SystemData.AlarmSyncInterval = sw.Value
                ' Only UseAutoSync disables the retrieval time.
                Select Case sw.Value
                    Case AlarmSyncInterval_e.UseAutoSync
                        ctltatusAlarmRetrievalTime.Enabled = False
                    Case AlarmSyncInterval_e.DAILY
                        ctltatusAlarmRetrievalTime.Enabled = True
                    Case Else
                        ctltatusAlarmRetrievalTime.Enabled = True
                End Select
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name this handles ValueChanged. Unparseable text is ignored, and valid text is
    ''' stored in the current culture's short time format.
    ''' </summary>
    Private Sub timeSyncStartTime_Validated(ByVal v As Object) Handles timeSyncStartTime.ValueChanged
        Try
            If SystemData Is Nothing Then Exit Sub
            Dim strTime As String = timeSyncStartTime.Time
            If IsDate(strTime) Then
                SystemData.SyncStartTime = TimeValue(strTime).ToShortTimeString
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same parse-and-store rule as the sync start time, applied to the alarm retrieval time.
    ''' </summary>
    Private Sub timeAlarmStatusSyncTime_ValueChanged(ByVal v As Object) Handles ctltatusAlarmRetrievalTime.ValueChanged
        Try
            If SystemData Is Nothing Then Exit Sub
            Dim strTime As String = ctltatusAlarmRetrievalTime.Time
            If IsDate(strTime) Then
                SystemData.AlarmSyncStartTime = TimeValue(strTime).ToShortTimeString
            End If

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The IsBusy guard stops a second click from starting another scan. 256 is the worker argument
    ''' that GetValidPorts passes to FindValidPorts as an integer.
    ''' </summary>
    Private Sub btnGetAvailPorts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetAvailPorts.Click
        Try
            If Not _portFinder.IsBusy Then
                _portFinder.RunWorkerAsync(256)
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the three port combos from _availablePorts and shows each role's current port. The
    ''' argument is used only to re-invoke this method on the UI thread.
    ''' </summary>
    Private Sub PopulateComPortList(ByVal e As DoWorkEventArgs)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New PopulateComPortListCallback(AddressOf PopulateComPortList), e)
                Exit Sub
            End If

            ' DataSource must be cleared before Items.Clear, because WinForms does not allow
            ' changes to the Items of a bound combo.
            Me.cboCCCPort.DataSource = Nothing
            Me.cboACCHardwirePorts.DataSource = Nothing
            Me.cboModemPort.DataSource = Nothing

            Me.cboCCCPort.Items.Clear()
            Me.cboACCHardwirePorts.Items.Clear()
            Me.cboModemPort.Items.Clear()

            ' Each combo gets its own copy of the list. Combos bound to the same list share one
            ' CurrencyManager, so choosing a port in one would move the others.
            Dim dataListForCCC As New List(Of String)
            Dim dataListForACC As New List(Of String)
            Dim dataListForModm As New List(Of String)

            dataListForCCC.AddRange(_availablePorts.ToArray())
            dataListForACC.AddRange(_availablePorts.ToArray())
            dataListForModm.AddRange(_availablePorts.ToArray())

            Me.cboCCCPort.DataSource = dataListForCCC
            Me.cboACCHardwirePorts.DataSource = dataListForACC
            Me.cboModemPort.DataSource = dataListForModm

            Dim sw As New ComportEnumWrapper
            sw.Value = SystemData.CCCPort
            ' A role with no port shows the localized "none" text, which is entry 0 of every list;
            ' any other port shows its wrapper's string.
            If sw.Value = CommPort_e.None Then
                Dim st_none As String = I18n.GetString("CTLP_NONE_2072")
                cboCCCPort.Text = st_none
            Else
                cboCCCPort.Text = sw.ToString
            End If
            sw.Value = SystemData.ACCHardwirePort
            If sw.Value = CommPort_e.None Then
                Dim st_none As String = I18n.GetString("CTLP_NONE_2072")
                cboACCHardwirePorts.Text = st_none
            Else
                cboACCHardwirePorts.Text = sw.ToString
            End If
            sw.Value = SystemData.ModemPort
            If sw.Value = CommPort_e.None Then
                Dim st_none As String = I18n.GetString("CTLP_NONE_2072")
                cboModemPort.Text = st_none
            Else
                cboModemPort.Text = sw.ToString
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Converts the chosen display text to a port. If another role already uses that port, the user
    ''' is warned and the combo goes back to the stored port, or to the "none" entry when no
    ''' positive port is stored. The test button is enabled only while a port is assigned.
    ''' </summary>
    Private Sub cboACCHardwirePorts_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboACCHardwirePorts.SelectionChangeCommitted
        Try
            If cboACCHardwirePorts.SelectedItem IsNot Nothing Then
                Dim sw As ComportEnumWrapper = I18n.GetComportEnumValue(CStr(cboACCHardwirePorts.SelectedItem))

                If IsPortInUse(sw, CommPortType.ACCHardwire, SystemData) Then
                    MsgBox(I18n.GetString("CTLS_COMPORT_1724"), MsgBoxStyle.Exclamation, I18n.GetString("CTLS_COMPORT_1725"))
                    If CInt(_sys.ACCHardwirePort) > 0 Then
                        Dim w As New ComportEnumWrapper
                        w.Value = _sys.ACCHardwirePort
                        cboACCHardwirePorts.Text = w.ToString
                    Else
                        cboACCHardwirePorts.SelectedIndex = 0
                    End If
                Else
                    SystemData.ACCHardwirePort = sw.Value
                End If

                If SystemData.ACCHardwirePort = CommPort_e.None Then
                    btnACCHardwireTest.Enabled = False
                Else
                    btnACCHardwireTest.Enabled = True
                End If
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same conflict check and revert rule as the hardwire combo, applied to the CCC port and its
    ''' test button.
    ''' </summary>
    Private Sub cboCCCPort_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCCCPort.SelectionChangeCommitted
        Try
            If cboCCCPort.SelectedItem IsNot Nothing Then
                Dim sw As ComportEnumWrapper = I18n.GetComportEnumValue(CStr(cboCCCPort.SelectedItem))
                If IsPortInUse(sw, CommPortType.CCC, SystemData) Then
                    MsgBox(I18n.GetString("CTLS_COMPORT_1724"), MsgBoxStyle.Exclamation, I18n.GetString("CTLS_COMPORT_1725"))
                    If CInt(_sys.CCCPort) > 0 Then
                        Dim w As New ComportEnumWrapper
                        w.Value = _sys.CCCPort
                        cboCCCPort.Text = w.ToString
                    Else
                        cboCCCPort.SelectedIndex = 0
                    End If
                Else
                    SystemData.CCCPort = sw.Value
                End If

                If SystemData.CCCPort = CommPort_e.None Then
                    btnCCCTest.Enabled = False
                Else
                    btnCCCTest.Enabled = True
                End If
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same conflict check and revert rule, applied to the modem port and the modem test button.
    ''' </summary>
    Private Sub cboModemPort_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboModemPort.SelectionChangeCommitted
        Try
            If cboModemPort.SelectedItem IsNot Nothing Then
                Dim sw As ComportEnumWrapper = I18n.GetComportEnumValue(CStr(cboModemPort.SelectedItem))
                If IsPortInUse(sw, CommPortType.Modem, SystemData) Then
                    MsgBox(I18n.GetString("CTLS_COMPORT_1724"), MsgBoxStyle.Exclamation, I18n.GetString("CTLS_COMPORT_1725"))
                    If CInt(_sys.ModemPort) > 0 Then
                        Dim w As New ComportEnumWrapper
                        w.Value = _sys.ModemPort
                        cboModemPort.Text = w.ToString
                    Else
                        cboModemPort.SelectedIndex = 0
                    End If
                Else
                    SystemData.ModemPort = sw.Value
                End If

                If SystemData.ModemPort = CommPort_e.None Then
                    btnModemTest.Enabled = False
                Else
                    btnModemTest.Enabled = True
                End If
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the log with the shell's default handler for the file. When no test has written it
    ''' yet, an information message is shown instead.
    ''' </summary>
    Private Sub btnViewModemTestResults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewModemTestResults.Click
        Try
            If File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ModemDetails.log") Then
                Process.Start(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ModemDetails.log")
            Else
                MessageBox.Show(I18n.GetString("CTLS_MODEMDE_2239"), I18n.GetString("CTLS_VIEWMOD_1726"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reads ACCSettings.xml and shows the modem initialization dialog over it. When the file is
    ''' missing, a default with an empty init string is passed to SaveACCSettingsXML and no dialog
    ''' opens on that call.
    ''' </summary>
    Private Sub LaunchConfigureModem()
        Try
            Dim filename As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & ACC_SETTINGS_FILE
            _accSettingsPath = filename
            If File.Exists(filename) Then
                Dim reader As New System.Xml.Serialization.XmlSerializer(GetType(ACCSettings))
                Using file As New FileStream(filename, FileMode.Open, FileAccess.Read)
                    Try
                        ' A failed deserialization is reported and leaves _accSettings as it was,
                        ' so a value from an earlier call can still open the dialog.
                        _accSettings = CType(reader.Deserialize(file), ACCSettings)
                    Catch ex As Exception
                        _errorHandler.HandleException(ex, True)
                    End Try
                End Using

                If _accSettings IsNot Nothing Then
                    Using frm As New frmModemInit(_accSettings)
                        frm.ShowDialog()
                    End Using
                    Exit Sub
                End If
            Else
                _accSettings = New ACCSettings
                _accSettings.ModemInitialization = ""
                SaveACCSettingsXML(_accSettings)
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the backup time only while a system is assigned and the control's text parses as a
    ''' date.
    ''' </summary>
    Private Sub CtlTimeControlDB_ValueChanged(ByVal newVal As Object) Handles CtlTimeControlDB.ValueChanged
        Try
            If _sys IsNot Nothing AndAlso IsDate(CtlTimeControlDB.Time) Then
                _sys.BackupTime = CDate(CtlTimeControlDB.Time)
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Ignored during the first Populate; afterwards every change is stored as an integer factor.
    ''' </summary>
    Private Sub udSyncIntervalFactor_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udSyncIntervalFactor.ValueChanged
        Try
            If Me._blnSkipUI Then Exit Sub

            SystemData.SyncIntervalFactor = Convert.ToInt32(udSyncIntervalFactor.Value)
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the button's click path, including its busy check. PerformClick does nothing while
    ''' the button cannot be selected, for example when it is disabled.
    ''' </summary>
    Public Sub LaunchPortFinder()
        Try
            btnGetAvailPorts.PerformClick()
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. The thread's UI and formatting cultures are set from the
    ''' application culture unless that culture is "usewindows" (compared case-insensitively), so
    ''' strings built during the scan match the UI.
    ''' </summary>
    Private Sub _portFinder_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _portFinder.DoWork
        Try
            If String.Compare(ApplicationFeaturesManager.Culture, "usewindows", True) <> 0 Then
                Try
                    ' Each culture assignment has its own Try, so an invalid culture name reported
                    ' for one still lets the other be attempted.
                    Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)
                Catch ex As Exception
                    _errorHandler.HandleException(ex, True)
                End Try
                Try
                    Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)

                Catch ex As Exception
                    _errorHandler.HandleException(ex, True)
                End Try
            End If

            ' Without a comm manager no scan is made and the port list stays as it was.
            If SystemData.ComMGR IsNot Nothing Then
                GetValidPorts(e)
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread and sets the progress bar. A value of 0 also clears its message,
    ''' and DoEvents lets the bar repaint while the caller keeps the thread busy.
    ''' </summary>
    Private Sub UpdateProgress(ByVal sngVal As Single)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateProgressCallback(AddressOf UpdateProgress), sngVal)
                Exit Sub
            End If

            CtlProgressBar1.Percentage = sngVal
            If sngVal = 0 Then
                CtlProgressBar1.Message = ""
            End If
            Application.DoEvents()
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the hidden checkbox state to the ACC comm manager; a failing cast is reported by the
    ''' Catch.
    ''' </summary>
    Private Sub chkBypassTransparentMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDirectMode.CheckedChanged
        Try
            CType(SystemData.ComMGR.ACCCommServer, IMMSACCComm.ACCComManager).DirectMode = chkDirectMode.Checked
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Skipped when no system is assigned or while the first Populate runs.
    ''' </summary>
    Private Sub chkGetFlowTotals_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGetFlowTotals.CheckedChanged
        Try
            If Me._sys Is Nothing Then Exit Sub
            If Me._blnSkipUI Then Exit Sub

            _sys.GetFlowTotalsAtAlarmSync = chkGetFlowTotals.Checked
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnModemInitString_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnModemInitString.Click
        Try
            LaunchConfigureModem()
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Walks the ports from None through COM8 and returns the first one no role uses. If all are
    ''' used, the Function ends without Return and yields the enum's default value.
    ''' </summary>
    Private Function GetFirstFreePort() As CommPort_e
        Try
            For i As CommPort_e = CommPort_e.None To CommPort_e.COM8
                ' Or evaluates all three comparisons; a port is skipped when it matches any one of
                ' the hardwire, CCC or modem port.
                If Not (i = SystemData.ACCHardwirePort Or i = SystemData.CCCPort Or i = SystemData.ModemPort) Then
                    Return i
                End If
            Next
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Re-invokes itself on the UI thread, so FindValidPorts and the rebinding both run there.
    ''' Nothing happens while the comm manager is communicating, which leaves the port list
    ''' unchanged.
    ''' </summary>
    Private Sub GetValidPorts(ByVal e As DoWorkEventArgs)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New GetValidPortsCallback(AddressOf GetValidPorts), e)
                Exit Sub
            End If

            If SystemData.ComMGR.IsCommunicating Then Exit Sub

            Dim ports As New List(Of String)
            ports.Add("None")

            Dim validPorts As ICollection = CType(CType(SystemData.ComMGR.ACCCommServer, IMMSACCComm.ACCComManager).AccCommServer.FindValidPorts(CInt(e.Argument)), ICollection)

            ' The list becomes the localized "none" entry followed by the ports found. When none
            ' are found, only "none" is offered.
            _availablePorts = New List(Of String)
            _availablePorts.Insert(0, I18n.GetString("CTLP_NONE_2072"))

            If validPorts IsNot Nothing AndAlso validPorts.Count > 0 Then
                For Each port As Object In validPorts
                    ' Each port is converted separately, so one entry that fails CStr is reported
                    ' and the rest are still added.
                    Try
                        _availablePorts.Add(CStr(port))
                    Catch ex As Exception
                        _errorHandler.HandleException(ex, True)
                    End Try
                Next
            End If

            PopulateComPortList(e)
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Called from the DTR worker. It records the requested DTR string, then marshals to the UI
    ''' thread, where CheckModemDTR tests that string on the configured modem port. The response
    ''' goes into the worker's Result for RunWorkerCompleted.
    ''' </summary>
    Private Sub CheckForPortsLongRunning(ByVal workArgs As DoWorkEventArgs, ByVal worker As BackgroundWorker)
        Try
            ' While the comm manager is communicating, no check is made and Result stays Nothing,
            ' so the completion handler changes nothing.
            If SystemData.ComMGR.IsCommunicating Then Exit Sub
            Dim port As String = CStr(workArgs.Argument)
            CurCheckingPort = port
            If Me.InvokeRequired Then
                Me.Invoke(New CheckForPortsCallback(AddressOf CheckForPortsLongRunning), workArgs, worker)
            Else
                Dim response As ModemResponses

                Dim defaultDtr As String = port
                response = CType(SystemData.ComMGR.ACCCommServer, IMMSACCComm.ACCComManager).AccCommServer.CheckModemDTR(CInt(SystemData.ModemPort), defaultDtr)
                LastCheckPortResponse = response
                workArgs.Result = response

            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The last DTR check response and the DTR string being checked. RunWorkerCompleted reads
    ''' CurCheckingPort to know which setting was tested.
    ''' </summary>
    Private LastCheckPortResponse As ModemResponses
    Private CurCheckingPort As String

    ''' <summary>
    ''' Keeps the test address within 1 to 999. Empty text becomes 1, 0 or a negative becomes 1, and
    ''' 1200 becomes 999.
    ''' </summary>
    Private Sub udAddressForTest_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles udAddressForTest.Validating
        Try
            If sender Is Nothing Then Exit Sub
            Dim nud As NumericUpDown = DirectCast(sender, NumericUpDown)
            Dim strValue As String = CStr(nud.Text)
            If Len(strValue) = 0 Then
                nud.Value = 1
                nud.Text = "1"
            End If

            If Val(nud.Value) <= 0 Then nud.Value = 1
            If Val(nud.Value) > 999 Then nud.Value = 999
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Passes every change to listeners as an integer, including the one raised when Populate loads
    ''' the stored address.
    ''' </summary>
    Private Sub udAddressForTest_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udAddressForTest.ValueChanged
        Try
            RaiseEvent ACCHardwireTestAddressChanged(Me, Convert.ToInt32(udAddressForTest.Value))

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the phone text only when the event comes with a sender box.
    ''' </summary>
    Private Sub txtPhone_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPhone.Validated
        Try
            If sender Is Nothing Then Exit Sub
            Dim tb As TextBox = DirectCast(sender, TextBox)
            SystemData.SpecialistPhone = tb.Text
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Ctrl plus right-click on the hardwire panel toggles the checkbox that the constructor hides.
    ''' </summary>
    Private Sub ShowHideDirectMode(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlACCHardwire.MouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso (Control.ModifierKeys And Keys.Control) <> Keys.None Then
                If Me.chkDirectMode.Visible Then
                    Me.chkDirectMode.Visible = False
                Else
                    Me.chkDirectMode.Visible = True
                End If
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Ctrl plus right-click on the sync panel shows or hides the sync interval factor and its
    ''' label together.
    ''' </summary>
    Private Sub ShowHideSyncFactor(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlSyncOptions.MouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso (Control.ModifierKeys And Keys.Control) <> Keys.None Then
                If Me.udSyncIntervalFactor.Visible Then
                    Me.udSyncIntervalFactor.Visible = False
                    Me.lblSyncFactor.Visible = False
                Else
                    Me.udSyncIntervalFactor.Visible = True
                    Me.lblSyncFactor.Visible = True
                End If
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Ctrl plus right-click on either hardwire panel resets the port lists to the full COM1 to
    ''' COM(MAX_COMPORTS) range without scanning.
    ''' </summary>
    Private Sub ShowHideCommanderDTRMsg(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlSiCiHardwire.MouseClick, pnlCCCHardwire.MouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso (Control.ModifierKeys And Keys.Control) <> Keys.None Then
                _availablePorts = New List(Of String)

                _availablePorts.Add(I18n.GetString("CTLP_NONE_2072"))

                For x As Integer = 1 To MAX_COMPORTS
                    _availablePorts.Add("COM" & x)
                Next

                PopulateComPortList(Nothing)
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try


    End Sub

#Region "DTR Operations"

    ''' <summary>
    ''' Starts a DTR check for the chosen string. If a check is still running, RunWorkerAsync throws
    ''' and the Catch reports it.
    ''' </summary>
    Private Sub cboDTROption_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDTROption.SelectionChangeCommitted
        Try
            If cboDTROption.SelectedIndex <> -1 Then
                Dim newDTR As String = CStr(cboDTROption.SelectedItem)
                _dtrChecker.RunWorkerAsync(newDTR)
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the assigned system once its database has loaded.
    ''' </summary>
    Private Sub _sys_DBLoaded(ByVal sys As Object) Handles _sys.DBLoaded
        _fullyLoaded = True
    End Sub

    ''' <summary>
    ''' Only a String argument, the DTR option, starts a check; any other argument leaves Result
    ''' empty.
    ''' </summary>
    Private Sub _dtrChecker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _dtrChecker.DoWork
        Try
            If e.Argument Is Nothing Then Exit Sub

            If TypeOf e.Argument Is String Then
                CheckForPortsLongRunning(e, _dtrChecker)
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after a check. Ok saves and shows the requested DTR string. ERR always
    ''' saves and shows "&amp;D2", whichever string was requested. Any other response, or an empty
    ''' result, leaves the setting unchanged.
    ''' </summary>
    Private Sub _dtrChecker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _dtrChecker.RunWorkerCompleted
        Try
            If e.Result Is Nothing Then Exit Sub
            Dim response As ModemResponses = CType(e.Result, ModemResponses)
            Dim desiredDTR As String = CurCheckingPort
            Select Case response
                Case ModemResponses.Ok
                    SET_MODEM_DTR(desiredDTR)
                    Me.cboDTROption.Text = desiredDTR
                Case ModemResponses.ERR
                    If String.Compare(desiredDTR, "&D3", True) = 0 Then
                        SET_MODEM_DTR("&D2")
                        Me.cboDTROption.Text = "&D2"
                    Else
                        SET_MODEM_DTR("&D2")
                        Me.cboDTROption.Text = "&D2"
                    End If
            End Select
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The flow-detail days setting is application-wide and does not belong to the assigned system.
    ''' </summary>
    Private Sub udACCDetailFlowDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udACCDetailFlowDays.ValueChanged
        Try
            ApplicationFeaturesManager.ACCFlowDetailDays = Convert.ToInt32(udACCDetailFlowDays.Value)
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes Settings.xml from the common application data folder. A missing or unreadable
    ''' file is reported under "CommMGR", and the Function then returns Nothing.
    ''' </summary>
    Private Function GetIMMSSettings() As ImmsSettings
        Try
            Dim filename As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml"

            Dim reader As New System.Xml.Serialization.XmlSerializer(GetType(ImmsSettings))
            Using file As New System.IO.FileStream(filename, IO.FileMode.Open, FileAccess.Read)
                Return CType(reader.Deserialize(file), ImmsSettings)
            End Using
        Catch ex As Exception
            Dim ue As New UnexpectedExceptionHandler("CommMGR")
            ue.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' Acts only when the checkbox differs from the loaded settings, so Populate setting the same
    ''' value does not resave. A real change is saved through SaveSettingsXML and then announced
    ''' through CheckBackupManager.
    ''' </summary>
    Private Sub cboeScheduledBackups_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBackupEnabled.CheckedChanged

        Try
            If _settings IsNot Nothing Then
                If _settings.EnableScheduledBackups <> chkBackupEnabled.Checked Then

                    _settings.EnableScheduledBackups = chkBackupEnabled.Checked
                    SaveSettingsXML(_settings, _sys)
                    RaiseEvent CheckBackupManager(_settings.EnableScheduledBackups)

                End If

            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
