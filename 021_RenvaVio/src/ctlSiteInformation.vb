' A user control that shows one site object's name, notes, maximum verification flow, flow unit
' and communication type, and writes edits back into that object. Assigning SiteData stores the
' object, fills the controls through DisplaySiteData, then applies localized label text. While
' DisplaySiteData fills the controls it raises mbIgnoreEvents, so the change handlers do not write
' the values being loaded back into the site. Edit handlers update the site and, for the name and
' comm type, mark its DataStatus as Pending. Option Compare Text makes every string comparison
' here case-insensitive, including the combo text checks.
Option Compare Text

Partial Public Class ctlSiteInformation
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Every method in the control sends caught exceptions to this single handler, which is built
    ''' with the control's name.
    ''' </summary>
    Private _UnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlSiteInformation")
#Region " Fields & Instantiation "

    'Send this container a site object, it will edit/change, and it will save the configuration for you
    'and handle all communicationis necessary for it
    Public Event SiteDataChanged()
    ''' <summary>
    ''' Starts True so that events raised while the constructor builds the lists are ignored. It
    ''' stays True until the first DisplaySiteData call clears it in its Finally block.
    ''' </summary>
    Private mbIgnoreEvents As Boolean = True
    Private mSiteData As IMSCore.CoreFramework.SiteBase
    Private mTreeNode As IMSCore.CoreFramework.CommanderTreenode

    ''' <summary>
    ''' Adds one combo item per CommType_e name, in the order GetNames returns them. DisplaySiteData
    ''' later selects an item by casting CommType to an Integer index, so it depends on this order.
    ''' When done, the combo and phone box are hidden.
    ''' </summary>
    Private Sub PopulateCommType()
        Try


            Dim oItem As String
            Dim oItems() As String = System.Enum.GetNames(GetType(IMSCore.IMMSEnums.CommType_e))
            Dim sName As String

            For Each oItem In oItems
                sName = String.Empty

                ' Under Option Compare Text this matches the enum name hardwire used elsewhere.
                ' Every other name, such as modem, gets the modem caption.
                If oItem = "Hardwire" Then
                    sName = GenericCommManager.I18n.GetString("CTLS_HARDWIR_1672")
                Else
                    sName = GenericCommManager.I18n.GetString("CTLS_MODEM_1671")
                End If

                cboCommType.Items.Add(sName)
            Next

            txtPhoneNumber.Visible = False
            cboCommType.Visible = False

        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Setting this property displays the data first and then the label text. DisplaySiteData
    ''' returns early on Nothing, but SetResources still runs.
    ''' </summary>
    Public Property SiteData() As IMSCore.CoreFramework.SiteBase
        Get
            Return Me.mSiteData
        End Get
        Set(ByVal value As IMSCore.CoreFramework.SiteBase)
            Me.mSiteData = value
            Me.DisplaySiteData()
            Me.SetResources()
        End Set
    End Property

    Private Sub DisplaySiteData()
        Try
            ' When called from another thread, Invoke runs this same method on the UI thread and
            ' waits for it. The outer call's Finally still clears mbIgnoreEvents.
            If Me.InvokeRequired Then
                Me.Invoke(New DisplaySiteDataCallback(AddressOf DisplaySiteData))
            Else

                If Me.mSiteData Is Nothing Then
                    Exit Sub
                End If

                ' Prevents the SelectedIndexChanged and ValueChanged handlers from writing the
                ' values being loaded back into the site.
                Me.mbIgnoreEvents = True

                Dim sName As String = Me.mSiteData.SiteName

                ' Uses the same 35-character limit as the name editing handlers. A 40-character
                ' name is cut to its first 35 characters, both on screen and in the site object
                ' itself.
                If Len(Me.mSiteData.SiteName) > 35 Then
                    sName = Microsoft.VisualBasic.Left(Me.mSiteData.SiteName, 35)
                    Me.mSiteData.SiteName = sName
                End If
                Me.txtSiteName.Text = sName 'Me.mSiteData.FullName
                Me.udVerifyFlow.Value = Me.mSiteData.MaxWaterFlow

                'SI-00195: An unhandled exception is generated during 
                'initialization of ctlSiteInformation form (Sites tab).
                Me.CtlCommEnabled1.SelectedObject = Me.mSiteData

                ' GetValues returns an untyped Array, so it is cast to a typed array for the loop
                ' below.
                Dim oSettings() As ControllerEmulation.WaterFlowSetting_e = CType( _
                    System.Enum.GetValues(GetType(ControllerEmulation.WaterFlowSetting_e)), _
                    ControllerEmulation.WaterFlowSetting_e() _
                    )

                Me.cboGPM.Items.Clear()

                Dim eOpt As ControllerEmulation.WaterFlowSetting_e
                Dim iSel As Integer = 0
                For Each eOpt In oSettings
                    ' Only units for the system's flow unit are offered: Gallons gives GPM and GPH,
                    ' Liters gives LPM, CubicMeters gives M3PH. Any other unit leaves the list empty.
                    Select Case SiteData.System.WaterFlowUnit
                        Case ControllerEmulation.FlowUnit_e.Gallons
                            If eOpt = ControllerEmulation.WaterFlowSetting_e.GPM Or eOpt = ControllerEmulation.WaterFlowSetting_e.GPH Then
                                Dim name As String
                                If eOpt = ControllerEmulation.WaterFlowSetting_e.GPM Then
                                    name = GenericCommManager.I18n.GetString("FRMD_GPM_333")
                                Else
                                    name = GenericCommManager.I18n.GetString("CTLC_GPH_2147")
                                End If
                                Me.cboGPM.Items.Add(name)
                            Else
                                Continue For
                            End If
                        Case ControllerEmulation.FlowUnit_e.Liters
                            If eOpt = ControllerEmulation.WaterFlowSetting_e.LPM Then
                                Me.cboGPM.Items.Add(GenericCommManager.I18n.GetString("MDLD_LPM_382"))
                            Else
                                Continue For
                            End If
                        Case ControllerEmulation.FlowUnit_e.CubicMeters
                            If eOpt <> ControllerEmulation.WaterFlowSetting_e.M3PH Then
                                Continue For
                            Else
                                Me.cboGPM.Items.Add(GenericCommManager.I18n.GetString("CTLC_M3PH_2148"))
                            End If
                        Case Else
                            Continue For
                    End Select
                    ' iSel tracks the position of the site's unit among the items actually added.
                    ' For Gallons the list is GPM then GPH, so a site set to GPH gives iSel = 1.
                    ' If nothing matches, the first entry stays selected.
                    If eOpt = Me.mSiteData.WaterFlowUnits Then
                        iSel = Me.cboGPM.Items.Count - 1
                    End If
                Next
                Me.cboGPM.SelectedIndex = iSel

                ' Works only because the combo was filled in enum order, so each list position
                ' lines up with a CommType_e value.
                Me.cboCommType.SelectedIndex = CType(Me.mSiteData.CommType, Integer)
                Me.txtPhoneNumber.Text = Me.mSiteData.PhoneNumber

                ' Only the modem caption enables phone entry. Any other selection disables the
                ' phone box and its label.
                If Me.cboCommType.SelectedItem = GenericCommManager.I18n.GetString("CTLS_MODEM_1671") Then
                    Me.txtPhoneNumber.Enabled = True
                    lblPhone.Enabled = True
                Else
                    Me.txtPhoneNumber.Enabled = False
                    lblPhone.Enabled = False
                End If

                ' Users of type User cannot change the flow limit, the unit or the comm type. The
                ' name and notes stay editable.
                If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.UserType = GenericCommManager.mdlApplicationFeatures.EnumUserType.User Then

                    Me.udVerifyFlow.Enabled = False
                    Me.cboGPM.Enabled = False

                    Me.cboCommType.Enabled = False

                Else
                    Me.udVerifyFlow.Enabled = True
                    Me.cboGPM.Enabled = True

                    Me.cboCommType.Enabled = True

                End If
                ' Descriptions are capped at 100 characters, and the shortened text is written
                ' back to the site before it is shown.
                If Len(Me.mSiteData.Description) > 100 Then
                    Me.mSiteData.Description = Microsoft.VisualBasic.Left(Me.mSiteData.Description, 100)
                End If


                ' The inner Try lets a failure when showing the notes be reported while the rest
                ' of the method still runs.
                Try
                    Me.txtSiteNotes.Text = Me.mSiteData.Description
                Catch ex As Exception
                    _UnexpectedExceptionHandler.HandleException(ex, True)
                End Try

                Me.chkWriteDelay.Visible = False

            End If
        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            ' Runs on every path, including the early exit for Nothing and the Invoke path, so the
            ' handlers are always active again afterwards.
            Me.mbIgnoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' An optional tree node whose Text is updated when the site name is edited.
    ''' </summary>
    Public Property CmdTreeNode() As IMSCore.CoreFramework.CommanderTreenode
        Get
            Return Me.mTreeNode
        End Get
        Set(ByVal value As IMSCore.CoreFramework.CommanderTreenode)
            Me.mTreeNode = value
        End Set
    End Property

    ''' <summary>
    ''' Some labels are deliberately set to empty text rather than to localized strings.
    ''' </summary>
    Private Sub SetResources()
        Try
            Me.lblSiteName.Text = GenericCommManager.I18n.GetString("CTLS_SITENAM_1676")
            Me.lblSiteSettingsHeader.Text = GenericCommManager.I18n.GetString("CTLS_SITESET_2050")
            Me.lblDescription.Text = GenericCommManager.I18n.GetString("CTCO_DESCRIP_241")
            Me.Label3.Text = GenericCommManager.I18n.GetString("CTLS_VERIFIC_2052")
            Me.lblWaterFlowHeader.Text = GenericCommManager.I18n.GetString("CTLS_WATERFL_2051")
            Me.Label6.Text = ""
            Me.lblPhone.Text = ""
            Me.Label10.Text = ""
            Me.lblSiteCommHeader.Text = ""
        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' InitializeComponent must run first because everything after it uses the designer's controls.
    ''' PopulateCommType fills the comm list before any site is assigned, so DisplaySiteData has
    ''' items to select from.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        Me.InitializeComponent()

        Try
            Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill

            Me.udVerifyFlow.DecimalPlaces = 2

            Me.PopulateCommType()

            Me.ResetAllBackColors()

        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' The three header labels directly on the control get a fixed gray (217, 217, 217). Other
    ''' top-level controls are themed only if they contain child controls; leaf controls at this
    ''' level are left as they are.
    ''' </summary>
    Private Sub ResetAllBackColors()

        Try

            Dim oParents As New List(Of Control)
            Dim oChild As Control
            Dim v As Control

            For Each oChild In Me.Controls
                If Not (oChild Is Me.lblSiteCommHeader Or oChild Is Me.lblWaterFlowHeader Or oChild Is Me.lblSiteSettingsHeader) Then
                    If oChild.HasChildren Then
                        oParents.Add(oChild)
                    End If
                Else
                    oChild.BackColor = Color.FromArgb(CType(217, Byte), CType(217, Byte), CType(217, Byte))
                End If
            Next

            For Each v In oParents
                IMMSControlsSupport.ApplyControlTheme(v)
            Next

        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#Region " -- Private Form Events -- "

    ''' <summary>
    ''' Turns the selected caption back into a CommType_e value, then redisplays the site so the
    ''' phone box's enabled state follows the new type. The site is marked Pending afterwards.
    ''' </summary>
    Private Sub cboCommType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCommType.SelectedIndexChanged
        Try
            If Not (Me.mbIgnoreEvents) Then

                If Me.cboCommType.SelectedItem = GenericCommManager.I18n.GetString("CTLS_MODEM_1671") Then
                    Me.mSiteData.CommType = IMSCore.IMMSEnums.CommType_e.modem
                    Me.DisplaySiteData()
                ElseIf Me.cboCommType.SelectedItem = GenericCommManager.I18n.GetString("CTLS_HARDWIR_1672") Then
                    If Not (Me.mSiteData Is Nothing) Then
                        If TypeOf Me.mSiteData Is IMSCore.CoreFramework.SiteACC Then
                            Me.mSiteData.CommType = IMSCore.IMMSEnums.CommType_e.hardwire
                        Else
                            Me.mSiteData.CommType = IMSCore.IMMSEnums.CommType_e.hardwire
                        End If
                    End If
                    Me.DisplaySiteData()
                End If

                Me.mSiteData.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Pending


            End If
        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on Validating. The trimmed name is limited to 35 characters: longer input shows a
    ''' message and keeps the first 35 characters. The name is then stored, the tree node is given
    ''' the site's FullName, and the site is marked Pending.
    ''' </summary>
    Private Sub txtSiteName_LostFocus(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSiteName.Validating
        Try
            If sender Is Nothing Then
                Exit Sub
            End If

            Dim oBox As System.Windows.Forms.TextBox = DirectCast(sender, System.Windows.Forms.TextBox)
            Dim sName As String = oBox.Text.Trim

            If Len(sName) > 35 Then
                MessageBox.Show(GenericCommManager.I18n.GetString("CTLS_MAXIMUM_1675"), GenericCommManager.I18n.GetString("CTLS_SITENAM_1676"), MessageBoxButtons.OK)
                oBox.Text = Microsoft.VisualBasic.Left(sName, 35)
            End If

            Me.SiteData.SiteName = Trim(Me.txtSiteName.Text)
            If Me.CmdTreeNode IsNot Nothing Then
                Me.CmdTreeNode.Text = Me.SiteData.FullName
            End If

            Me.mSiteData.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Pending

        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' The phone number is stored trimmed each time the box validates.
    ''' </summary>
    Private Sub txtPhoneNum_LostFocus(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPhoneNumber.Validating
        Try
            Me.SiteData.PhoneNumber = Trim(Me.txtPhoneNumber.Text)
        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cboGPM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboGPM.SelectedIndexChanged
        Try

            If SiteData Is Nothing Then Exit Sub
            If Not (Me.mbIgnoreEvents) Then
                ' The list position itself is cast to WaterFlowSetting_e. With the Gallons list,
                ' choosing the second entry stores the enum value 1.
                Me.SiteData.WaterFlowUnits = CType(Me.cboGPM.SelectedIndex, ControllerEmulation.WaterFlowSetting_e)
            End If

        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Enter applies the same 35-character limit, then labels the tree node with the
    ''' site's 1-based position in SystemSites. Position index 4 gives "(05) Name" and index 11
    ''' gives "(12) Name". If the site is not found, the index is -1 and the node text is left
    ''' unchanged.
    ''' </summary>
    Private Sub txtSiteName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSiteName.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Dim oBox As System.Windows.Forms.TextBox = DirectCast(sender, System.Windows.Forms.TextBox)
                Dim sText As String = oBox.Text.Trim

                If Len(sText) > 35 Then
                    MessageBox.Show(GenericCommManager.I18n.GetString("CTLS_MAXIMUM_1675"), GenericCommManager.I18n.GetString("CTLS_SITENAM_1676"), MessageBoxButtons.OK)
                    oBox.Text = Microsoft.VisualBasic.Left(sText, 35)
                End If

                Me.SiteData.SiteName = Trim(Me.txtSiteName.Text)

                If Me.CmdTreeNode IsNot Nothing Then
                    Dim z As Int32
                    With Me.CmdTreeNode
                        'Put the number in front of it.
                        z = Me.SiteData.System.SystemSites.IndexOf(Me.SiteData)
                        If z >= 0 Then
                            z = z + 1
                            ' Only single-digit numbers need the padding. Format with "00" would
                            ' print the same digits for 10 or more anyway.
                            If z < 10 Then
                                .Text = "(" & Format(z, "00") & ") " & Me.SiteData.SiteName
                            Else
                                .Text = "(" & z & ") " & Me.SiteData.SiteName
                            End If
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Notes are stored as typed. The 100-character cap is applied only when DisplaySiteData shows
    ''' the site.
    ''' </summary>
    Private Sub txtSiteNotes_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSiteNotes.Validated
        Try
            If Not (SiteData Is Nothing) Then
                Me.SiteData.Description = Me.txtSiteNotes.Text
            End If
        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub chkWriteDelay_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWriteDelay.CheckedChanged
        Try
            If Me.mbIgnoreEvents Then
                Exit Sub
            End If

            ' Only SiteACC sites have UseWriteDelay, and DisplaySiteData hides this checkbox.
            If Me.mSiteData IsNot Nothing AndAlso TypeOf (Me.mSiteData) Is IMSCore.CoreFramework.SiteACC Then
                CType(Me.mSiteData, IMSCore.CoreFramework.SiteACC).UseWriteDelay = Me.chkWriteDelay.Checked
            End If

        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udVerifyFlow_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udVerifyFlow.ValueChanged
        Try
            If Me.mbIgnoreEvents Then
                Exit Sub
            End If

            ' The editor's value, shown with two decimal places, is converted to Single for
            ' MaxWaterFlow.
            Me.SiteData.MaxWaterFlow = Convert.ToSingle(Me.udVerifyFlow.Value)
        Catch ex As Exception
            _UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Matches DisplaySiteData's signature so Invoke can call that method on the UI thread.
    ''' </summary>
    Private Delegate Sub DisplaySiteDataCallback()

End Class
