' A Windows Forms user control that shows and edits one site's communication settings (name, phone
' number, comm type, COM port, IP address and port) and sends modem connect, hangup and comm-check
' commands for ACC sites. SystemReference sets the captions, and SiteReference fills every field
' through LoadProperties. The change and validation handlers write edits back to the site, and
' _bIgnoreUpdates stops them from firing while LoadProperties is filling the controls. The button
' handlers put a CommAction into ComMGR.ActiveCommand and then execute it. When the system raises
' CommFinished or ForcedDisconnect, HandleCommFinished refreshes the disconnect button on the UI
' thread. Option Compare Text makes every string comparison in the file case-insensitive.
Option Compare Text

Imports IMSCore
Imports IMSCore.IMMSEnums
Imports GenericCommManager.mdlDeclarations

Public Class ctlSiteGlobals

    ''' <summary>
    ''' Raised from ConfigureComPortsButton_Click with this control as the sender.
    ''' </summary>
    Public Event ConfigureComPorts(ByVal sender As Object)

#Region " IMMSControl Interface "

    ' exception handler
    Private exHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlSiteGlobals")

    ' reference to site
    '    object must be added to list after instantiating the control class
    '    New childControl with .SiteReference = _site
    '    where childControl is the control class and _site is a CoreFramework.SiteBase object
    Private WithEvents _site As CoreFramework.SiteBase
    ''' <summary>
    ''' The setter stores the site before loading, so LoadProperties reads the new object. Because
    ''' _site is WithEvents, the assignment also moves CommEnablementChanged handling to the new
    ''' site. Assigning Nothing disables the control but leaves the old values on screen.
    ''' </summary>
    Public Property SiteReference() As CoreFramework.SiteBase
        Get
            Return _site
        End Get
        Set(ByVal value As CoreFramework.SiteBase)
            _site = value

            Try
                If Not value Is Nothing Then
                    ' set visual properties based on object properties
                    LoadProperties()
                    Me.Enabled = True
                Else
                    Me.Enabled = False
                End If
            Catch ex As Exception
                exHandler.HandleException(ex, True)
            End Try
        End Set
    End Property

    ' suppresses change handlers while the controls are being filled
    Private _bIgnoreUpdates As Boolean

    ' reference to IMMSSystem
    Private WithEvents _systemReference As CoreFramework.IMMSSystem

    ''' <summary>
    ''' Set this before SiteReference for ACC modem sites, because LoadProperties reads
    ''' _systemReference.ComMGR in that case. Without it, the resulting exception goes to exHandler
    ''' and the remaining fields stay unfilled. Assigning Nothing keeps the existing captions.
    ''' </summary>
    Public Property SystemReference() As CoreFramework.IMMSSystem
        Get
            Return _systemReference
        End Get
        Set(ByVal value As CoreFramework.IMMSSystem)
            _systemReference = value

            If Not value Is Nothing Then
                ' assign control captions
                AssignCaptions()
            End If
        End Set
    End Property

#End Region

#Region " TranslationHelper "

    ''' <summary>
    ''' takes care of setting all the captions on this control
    ''' </summary>
    Private Sub AssignCaptions()
        ' All text comes from I18n resource keys. The comm-check button's font family and style
        ' are also looked up, so a translation can change the font as well as the text.
        Try
            ' form header
            lblPort.Text = GenericCommManager.I18n.GetString("CTLS_COMMPOR_1666")
            lblCommType.Text = GenericCommManager.I18n.GetString("CTLS_COMMTYP_1667")
            lblName.Text = GenericCommManager.I18n.GetString("CTLA_NAME_1226")

            ' comm check
            btnGetStatus.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            btnGetStatus.Text = GenericCommManager.I18n.GetString("CTLC_COMMCHE_1286")
            ToolTip1.SetToolTip(btnGetStatus, GenericCommManager.I18n.GetString("CTLC_PERFORM_1287"))

            ' modem phone number
            lblPhone.Text = GenericCommManager.I18n.GetString("CTLS_PHONENU_1670")
            ' The same key supplies both the connect button text and its tooltip.
            btnSiteConnect.Text = GenericCommManager.I18n.GetString("FORM_MODEMCO_40")

            ' tooltips
            Me.ToolTip1.SetToolTip(btnSiteConnect, GenericCommManager.I18n.GetString("FORM_MODEMCO_40"))
            Me.ToolTip1.SetToolTip(btnDisconnect, GenericCommManager.I18n.GetString("FORM_HANGUP_39"))

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' obtain actual values then populate object properties based on comm type
    ''' </summary>
    Private Sub LoadProperties()

        ' Calls from a worker thread are passed to the UI thread with the synchronous Invoke and
        ' then return, so the caller waits until the refresh is done. The Finally still resets
        ' _bIgnoreUpdates on that path, but only after the UI-thread call has finished.
        Try

            ' exit if no object reference
            If _site Is Nothing Then Exit Sub

            ' marshal the call to the UI thread
            If Me.InvokeRequired Then
                Dim d As New LoadPropertiesCallback(AddressOf LoadProperties)
                Me.Invoke(d)
                Exit Sub
            Else

                ' disable triggering event updates
                _bIgnoreUpdates = True

                ' obtain new comm settings
                Dim families() As String = [Enum].GetNames(GetType(CommType_e))
                Dim availablePort As String
                ' The combo is cleared and refilled while _bIgnoreUpdates is True, so
                ' cboComType_SelectedValueChanged does not write a comm type back during the
                ' refill.
                cboComType.Items.Clear()
                For Each family As String In families
                    If family = "Hardwire" Then
                        availablePort = GenericCommManager.I18n.GetString("CTLS_HARDWIR_1672")
                    ElseIf family = "Modem" Then
                        availablePort = GenericCommManager.I18n.GetString("CTLS_MODEM_1671")
                    Else
                        If TypeOf _site Is CoreFramework.SiteACC Then
                            If family = "TCPIP" Then
                                availablePort = "TCPIP"
                            Else
                                availablePort = "GPRS"
                            End If

                        Else
                            availablePort = ""
                        End If

                    End If
                    If Len(availablePort) > 0 Then
                        cboComType.Items.Add(availablePort)
                    End If
                Next

                txtPhoneNumber.Text = _site.PhoneNumber

                Dim result As PortSettings
                ' get the current port settings for this site to display on the controls
                result = IMMSTools.GetACCSitePortSettings(_site)
                Me.txtSiteName.Text = _site.SiteName

                ' populate object properties to display on controls
                Select Case _site.CommType
                    Case CommType_e.Modem
                        cboComType.Text = GenericCommManager.I18n.GetString("CTLS_MODEM_1671")
                        If TypeOf _site Is CoreFramework.SiteACC Then
                            ' controls visible
                            btnSiteConnect.Enabled = True
                            ' The disconnect button is enabled only when the ACC comm server
                            ' reports this site's modem string as connected. ImageIndex 1 goes
                            ' with connected, 2 with not connected, and 0 with sites where hangup
                            ' does not apply.
                            If _systemReference.ComMGR.ACCCommServer.IsModemConnected(result.ModemString) Then
                                btnDisconnect.Enabled = True
                                btnDisconnect.ImageIndex = 1
                            Else
                                btnDisconnect.Enabled = False
                                btnDisconnect.ImageIndex = 2
                            End If

                        Else
                            btnSiteConnect.Enabled = False
                            btnDisconnect.Enabled = False
                            btnDisconnect.ImageIndex = 0
                        End If

                        ' A port number of 0 shows the localized "none" entry. Otherwise the text
                        ' is the COM prefix followed by the number, for example the prefix plus
                        ' "3" for port 3. cboPorts_ValueChanged parses it back using the same
                        ' prefix key.
                        If result.PortNumber = 0 Then
                            cboPorts.Text = GenericCommManager.I18n.GetString("CTLP_NONE_2072")
                        Else
                            cboPorts.Text = GenericCommManager.I18n.GetString("CTLS_COM_2086") & result.PortNumber
                        End If
                        pnlModem.Visible = True
                        pnlSerialPort.Visible = False
                        pnlIP.Visible = False
                    Case CommType_e.Hardwire
                        cboComType.Text = GenericCommManager.I18n.GetString("CTLS_HARDWIR_1672")
                        btnSiteConnect.Enabled = False
                        btnDisconnect.Enabled = False
                        btnDisconnect.ImageIndex = 0
                        pnlModem.Visible = False
                        pnlSerialPort.Visible = True
                        pnlIP.Visible = False
                        If result.PortNumber = 0 Then
                            cboPorts.Text = GenericCommManager.I18n.GetString("CTLP_NONE_2072")
                        Else
                            cboPorts.Text = GenericCommManager.I18n.GetString("CTLS_COM_2086") & result.PortNumber
                        End If
                    Case CommType_e.TCPIP
                        cboComType.Text = "TCPIP"
                        btnSiteConnect.Enabled = False
                        btnDisconnect.Enabled = False
                        btnDisconnect.ImageIndex = 0
                        pnlModem.Visible = False
                        pnlSerialPort.Visible = False
                        pnlIP.Visible = True
                        lblIPAddress.Text = "IP:"
                        lblIPPort.Visible = True
                        txtIPPort.Visible = True
                        txtIPPort.Enabled = True

                        txtIPAddress.Enabled = True
                        txtIPAddress.Text = _site.IPAddress
                        txtIPPort.Text = _site.IPPort
                    ' GPRS hides the port box but still loads txtIPPort from the site, so the
                    ' hidden box holds the site's current port.
                    Case CommType_e.GPRS
                        cboComType.Text = "GPRS"
                        btnSiteConnect.Enabled = False
                        btnDisconnect.Enabled = False
                        btnDisconnect.ImageIndex = 0
                        pnlModem.Visible = False
                        pnlSerialPort.Visible = False
                        pnlIP.Visible = True
                        lblIPAddress.Text = "Contoso IP:"

                        lblIPPort.Visible = False
                        txtIPPort.Visible = False

                        txtIPAddress.Enabled = True
                        txtIPAddress.Text = _site.IPAddress
                        txtIPPort.Text = _site.IPPort
                End Select

                CtlCommEnabled1.SelectedObject = _site

                ' Conventional sites cannot run a comm check or connect. This overrides the
                ' Enabled value set in the Modem case above.
                If TypeOf _site Is CoreFramework.SiteConventional Then
                    btnGetStatus.Enabled = False
                    btnSiteConnect.Enabled = False
                Else
                    btnGetStatus.Enabled = True
                End If

            End If
            ' This block sits outside the Else but runs only on the UI thread, because the Invoke
            ' path exits above. The disconnect border colour follows whatever Enabled state is current.
            If btnDisconnect.Enabled = True Then
                btnDisconnect.FlatAppearance.BorderColor = Color.MediumBlue
            Else
                btnDisconnect.FlatAppearance.BorderColor = Color.LightSlateGray
            End If

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        Finally
            ' allows triggering events again
            _bIgnoreUpdates = False

        End Try


    End Sub

#Region " Form Events "

    ''' <summary>
    ''' Ignored while LoadProperties is filling the combo. Each branch sets the site's CommType and
    ''' then reloads, so the panels and buttons are rebuilt for the new type. An item that matches
    ''' no branch changes nothing.
    ''' </summary>
    Private Sub cboComType_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboComType.SelectedValueChanged

        Try
            If Me._bIgnoreUpdates Then Exit Sub
            If cboComType.SelectedItem = GenericCommManager.I18n.GetString("CTLS_MODEM_1671") Then
                _site.CommType = CommType_e.Modem

                LoadProperties()
                Exit Sub
            ElseIf cboComType.SelectedItem = GenericCommManager.I18n.GetString("CTLS_HARDWIR_1672") Then
                ' change the comm type
                If Not _site Is Nothing Then
                    If TypeOf _site Is CoreFramework.SiteACC Then
                        _site.CommType = CommType_e.Hardwire
                    Else
                        _site.CommType = CommType_e.Hardwire
                    End If
                End If

                LoadProperties()
                Exit Sub
            ElseIf cboComType.SelectedItem = "TCPIP" Then
                If Not _site Is Nothing Then
                    _site.CommType = CommType_e.TCPIP
                End If

                LoadProperties()
                Exit Sub
            ElseIf cboComType.SelectedItem = "GPRS" Then
                ' GPRS always resets the port to 10001, because its panel hides the port box. For
                ' example, switching from TCPIP with port 5000 to GPRS overwrites 5000 with 10001.
                If Not _site Is Nothing Then
                    _site.CommType = CommType_e.GPRS
                    _site.IPPort = 10001
                End If
                LoadProperties()
                Exit Sub
            End If

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Private Members "


    ''' <summary>
    ''' An optional tree node whose text follows the site's FullName after a rename.
    ''' </summary>
    Public Property CmdTreeNode As CoreFramework.CommanderTreenode

    ''' <summary>
    ''' Validated fires only after focus leaves the box and validation succeeds. The trimmed name is
    ''' stored first, then the node text is refreshed from FullName rather than from the typed text.
    ''' </summary>
    Private Sub txtSiteName_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSiteName.Validated
        Try
            _site.SiteName = Trim(Me.txtSiteName.Text)

            If Not Me.CmdTreeNode Is Nothing Then
                Me.CmdTreeNode.Text = _site.FullName
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtPhoneNumber_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPhoneNumber.Validated
        Try
            ' Stored trimmed. Unlike the IP fields, an empty phone number is written through.
            _site.PhoneNumber = Trim(Me.txtPhoneNumber.Text)
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Site Events "

    ''' <summary>
    ''' Any enablement change on the site reloads the whole view. LoadProperties handles the thread
    ''' switch if the event is raised off the UI thread.
    ''' </summary>
    Private Sub _site_CommEnablementChanged(ByVal sender As Object) Handles _site.CommEnablementChanged
        Try
            LoadProperties()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Buttons "

    Private Sub btnGetStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetStatus.Click
        Try
            GetStatus()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub




    ''' <summary>
    ''' Runs only for SiteACC sites and uses the site's own System rather than _systemReference.
    ''' ActiveCommand is set before ExecuteCommCommand is called, and HandleCommFinished later reads
    ''' ActiveCommand.Action to decide how to refresh.
    ''' </summary>
    Private Sub GetStatus()
        Try
            If TypeOf Me.SiteReference Is CoreFramework.SiteACC Then
                Dim Cmd As New CommAction
                ' get serial number
                Cmd.DevRef = Me.SiteReference
                Cmd.DevType = DeviceType_e.NimString
                Cmd.Action = CommActionType_e.SiteCommCheck
                Cmd.PortSettings = IMMSTools.GetACCSitePortSettings(Me.SiteReference)

                Me.SiteReference.System.ComMGR.ActiveCommand = Cmd
                Me.SiteReference.System.ComMGR.ExecuteCommCommand()
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ConfigureComPortsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent ConfigureComPorts(Me)
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub disconnectFromSite_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try


        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The port list is built once: the localized "none" entry, then COM1 up to MAX_COMPORTS. For
    ''' example, a maximum of 4 gives none, COM1, COM2, COM3, COM4. DropDownList limits cboPorts to
    ''' these entries.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            cboPorts.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList

            ' populate combo with available comports
            _portNames = New List(Of String)
            _portNames.Add(GenericCommManager.I18n.GetString("CTLP_NONE_2072"))
            Dim pCount As Integer
            For pCount = 1 To DraraRen.GlobalUtility.MAX_COMPORTS
                _portNames.Add("COM" & pCount)
            Next
            txtIPAddress.ReadOnly = False
            txtIPPort.ReadOnly = False
            txtIPPort.TextAlign = HorizontalAlignment.Center
            txtIPAddress.TextAlign = HorizontalAlignment.Center
            ' The binding comes last, after the list is fully populated.
            cboPorts.DataSource = _portNames

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The data source for cboPorts, filled only in the constructor.
    ''' </summary>
    Private _portNames As List(Of String)

#Region " form procecdures "

    ''' <summary>
    ''' The same command pattern as GetStatus with the ModemConnect action. The button state updates
    ''' later, when CommFinished reaches HandleCommFinished.
    ''' </summary>
    Private Sub btnSiteConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSiteConnect.Click
        Try
            If TypeOf Me.SiteReference Is CoreFramework.SiteACC Then
                Dim Cmd As New CommAction
                ' get serial number
                Cmd.DevRef = Me.SiteReference
                Cmd.DevType = DeviceType_e.NimString
                Cmd.Action = CommActionType_e.ModemConnect
                Cmd.PortSettings = IMMSTools.GetACCSitePortSettings(Me.SiteReference)

                Me.SiteReference.System.ComMGR.ActiveCommand = Cmd
                Me.SiteReference.System.ComMGR.ExecuteCommCommand()
            End If

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' May be called from a comm thread, and Invoke runs it again on the UI thread. Each missing
    ''' reference exits silently. ModemConnect and ModemHangup both apply the same rule, based on
    ''' whether the modem is connected now rather than on the command's result. Any other action,
    ''' such as SiteCommCheck, only recomputes the border colour from the button's current state.
    ''' </summary>
    Public Sub HandleCommFinished()
        Try
            If Me.InvokeRequired Then
                Dim d As New DraraRen.GlobalUtility.ParameterlessDelegate(AddressOf HandleCommFinished)
                Me.Invoke(d)
            Else
                If _systemReference Is Nothing Then Exit Sub
                If _systemReference.ComMGR Is Nothing Then Exit Sub

                If Not _systemReference.ComMGR.ActiveCommand Is Nothing Then
                    If _systemReference.ComMGR.ACCCommServer Is Nothing Then Exit Sub
                    If _site Is Nothing Then Exit Sub
                    ' The modem string is derived again from the site's current port settings, not
                    ' taken from the command's PortSettings.
                    Dim modemstr As String = IMMSTools.GetACCSitePortSettings(_site).ModemString
                    'check to see if the command was change state
                    If _systemReference.ComMGR.ActiveCommand.Action = CommActionType_e.ModemConnect Then
                        If _systemReference.ComMGR.ACCCommServer.IsModemConnected(modemstr) Then
                            btnDisconnect.Enabled = True
                            btnDisconnect.ImageIndex = 1
                        Else
                            btnDisconnect.Enabled = False
                            btnDisconnect.ImageIndex = 2
                        End If
                    ElseIf _systemReference.ComMGR.ActiveCommand.Action = CommActionType_e.ModemHangup Then
                        If _systemReference.ComMGR.ACCCommServer.IsModemConnected(modemstr) Then
                            btnDisconnect.Enabled = True
                            btnDisconnect.ImageIndex = 1
                        Else
                            btnDisconnect.Enabled = False
                            btnDisconnect.ImageIndex = 2
                        End If
                    End If
                    If btnDisconnect.Enabled = True Then
                        btnDisconnect.FlatAppearance.BorderColor = Color.MediumBlue
                    Else
                        btnDisconnect.FlatAppearance.BorderColor = Color.LightSlateGray
                    End If
                End If
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' CommFinished and ForcedDisconnect both go through the same refresh. The button therefore
    ''' changes only if ActiveCommand is still a connect or hangup action.
    ''' </summary>
    Private Sub _systemReference_CommFinished(ByVal sender As Object) Handles _systemReference.CommFinished
        Try
            HandleCommFinished()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The same command pattern as btnSiteConnect_Click with ModemHangup. The result is shown
    ''' through HandleCommFinished.
    ''' </summary>
    Private Sub btnDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        Try
            If TypeOf Me.SiteReference Is CoreFramework.SiteACC Then
                Dim Cmd As New CommAction
                ' get serial number
                Cmd.DevRef = Me.SiteReference
                Cmd.DevType = DeviceType_e.NimString
                Cmd.Action = CommActionType_e.ModemHangup
                Cmd.PortSettings = IMMSTools.GetACCSitePortSettings(Me.SiteReference)

                Me.SiteReference.System.ComMGR.ActiveCommand = Cmd
                Me.SiteReference.System.ComMGR.ExecuteCommCommand()
            End If


        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _systemReference_ForcedDisconnect(ByVal sender As Object) Handles _systemReference.ForcedDisconnect
        Try
            HandleCommFinished()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub lblCommPort_Click(sender As System.Object, e As System.EventArgs)
        Try
            If _site Is Nothing Then Exit Sub
            Select Case _site.CommType
                Case CommType_e.Hardwire
                Case CommType_e.Modem
            End Select
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while LoadProperties is running. A Nothing or empty value exits through the Len
    ''' check.
    ''' </summary>
    Private Sub cboPorts_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPorts.ValueChanged
        Try
            If Me._bIgnoreUpdates Then Exit Sub

            Dim portName As String
            portName = cboPorts.Value

            Dim strVal As String
            If Len(portName) = 0 Then Exit Sub
            strVal = GenericCommManager.I18n.GetString("CTLS_COM_2086")

            ' If the value contains the COM prefix, the prefix is stripped and a numeric remainder
            ' becomes ComPort, for example "COM3" becomes 3. A non-numeric remainder leaves
            ' ComPort unchanged. Any value without the prefix, such as the "none" entry, sets the
            ' port to 0.
            If InStr(portName, strVal, CompareMethod.Text) > 0 Then
                portName = Replace(portName, strVal, "")

                If IsNumeric(portName) Then
                    _site.ComPort = Val(portName)
                End If
            Else
                _site.ComPort = 0
            End If

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub lblUnlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUnlock.Click
        Try
            If _site Is Nothing Then Exit Sub
            Dim sPort As PortSettings
            sPort = IMMSTools.GetACCSitePortSettings(_site)

            Select Case _site.CommType
                Case CommType_e.Hardwire
                    If TypeOf _site Is CoreFramework.SiteACC Then
                        If sPort.PortNumber <> _site.System.ACCHardwirePort Then
                        End If
                    Else
                        If sPort.PortNumber <> _site.System.CCCPort Then
                        End If
                    End If

                Case CommType_e.Modem
            End Select

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtIPAddress_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtIPAddress.KeyDown
        Try
            If _site Is Nothing Then Exit Sub

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' An empty or blank box is ignored, so clearing it keeps the previous address. Any other
    ''' trimmed text is stored without a format check.
    ''' </summary>
    Private Sub txtIPAddress_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIPAddress.Validated
        Try
            If _site Is Nothing Then Exit Sub

            Dim tstr As String
            tstr = Trim(txtIPAddress.Text)
            If Len(tstr) = 0 Then Exit Sub

            _site.IPAddress = tstr

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Blank or non-numeric text is ignored and the site keeps its old port. For example, " 8080 "
    ''' becomes 8080.
    ''' </summary>
    Private Sub txtIPPort_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIPPort.Validated
        Try
            If _site Is Nothing Then Exit Sub

            Dim tstr As String
            tstr = Trim(txtIPPort.Text)
            If Len(tstr) = 0 Then Exit Sub
            If IsNumeric(tstr) Then
                _site.IPPort = Val(tstr)
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Lets LoadProperties call itself again on the UI thread through Invoke.
    ''' </summary>
    Private Delegate Sub LoadPropertiesCallback()
    Private Delegate Sub RefreshCallback()

End Class
