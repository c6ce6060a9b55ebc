Option Compare Text

Imports GenericCommManager
Imports IMSCore.CoreFramework
Imports ControllerEmulation
Imports L337Toolkit
Imports IMSCore


Partial Public Class ctlControllerSettings
    Inherits System.Windows.Forms.UserControl

    Private m_UnexpectedExcptHndlr As L337Toolkit.UnexpectedExceptionHandler

    Private m_ControllerTypeDefaultSelection As String

    '====================================
    'boolean flag (loadingGUI) to prevent event handlers for 
    'user/maxwind/maxrain from being fired during
    'initialization (i.e. when populating the 
    'usercontrol). Part of solution for CR3919

    ' Icon - Variables that used to add or remove Computed Value
    Private m_CmdrTreeNode As CommanderTreenode

#Region "Properties"


    Public Property CmdTreeNode() As CommanderTreenode
        Get
            Return m_CmdrTreeNode
        End Get
        Set(ByVal Value As CommanderTreenode)
            m_CmdrTreeNode = Value
        End Set
    End Property

    Public Property Controller() As ControllerBase
        Set(ByVal newController As ControllerBase)
            ' Populate runs from here only on the Retrieval screen's Controller_Settings
            ' subscreen. On any other screen the caller must call Populate itself.
            _controller = newController

            'Populate after the controller is set. (Part of aggregate callback)
            'Only applicable in Retrieval.
            If mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.Retrieval AndAlso _
               mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.Controller_Settings Then
                Me.Populate()
            End If

        End Set
        Get
            Return _controller
        End Get
    End Property

#End Region

#Region " Events "

    ' Event raised when the user clicks on the ET connection checkbox and it has changed

#End Region

    Private Function IsControllerAddressAvailable(ByVal checkController As ControllerBase) As Boolean

        Try
            ' With no controller set, every address is reported as available.
            If Controller IsNot Nothing Then
                For Each siteController As ControllerBase In Controller.Site.SiteControllers
                    ' Address 0 counts as unassigned and never conflicts. The checked controller
                    ' is skipped by ID. If an exception is handled, the function falls through and
                    ' returns False, so the address is reported as taken.
                    If siteController.ControllerAddress <> 0 AndAlso checkController.ControllerID <> siteController.ControllerID AndAlso siteController.ControllerAddress = checkController.ControllerAddress Then
                        Return False
                    End If
                Next
            End If

            Return True

        Catch ex As Exception
            m_UnexpectedExcptHndlr.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Lists all four flow units regardless of the site's unit system, and resets the detected
    ''' station count field to N/A.
    ''' </summary>
    Private Sub FillWaterFlowUnitCombo()

        Dim waterFlowUnit As ControllerEmulation.WaterFlowSetting_e
        Dim waterFlowText As String
        Dim waterFlowSettings As ControllerEmulation.WaterFlowSetting_e()

        Try
            cboGPM.Items.Clear()
            waterFlowSettings = [Enum].GetValues(GetType(ControllerEmulation.WaterFlowSetting_e))

            For Each waterFlowUnit In waterFlowSettings
                If waterFlowUnit = ControllerEmulation.WaterFlowSetting_e.GPH Then
                    waterFlowText = GenericCommManager.I18n.GetString("CTLC_GPH_2147")
                ElseIf waterFlowUnit = ControllerEmulation.WaterFlowSetting_e.GPM Then
                    waterFlowText = GenericCommManager.I18n.GetString("FRMD_GPM_333")
                ElseIf waterFlowUnit = ControllerEmulation.WaterFlowSetting_e.LPM Then
                    waterFlowText = GenericCommManager.I18n.GetString("MDLD_LPM_382")
                ElseIf waterFlowUnit = ControllerEmulation.WaterFlowSetting_e.M3PH Then
                    waterFlowText = GenericCommManager.I18n.GetString("CTLC_M3PH_2148")
                End If

                cboGPM.Items.Add(waterFlowText)
            Next waterFlowUnit

            txtDetectedStationCount.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")

        Catch ex As Exception
            m_UnexpectedExcptHndlr.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Fills every field from _controller. The work is marshalled to the UI thread, and handlers
    ''' are suppressed through loadingGUI until the thresholds are filled. Failures go to the
    ''' exception handler rather than to the caller.
    ''' </summary>
    Public Sub Populate()

        'PRQA S 3198 1
        Dim cWaterFlowUnit As ControllerEmulation.WaterFlowSetting_e


        'Adding a check to see if we need to invoke back to the UI thread.
        Dim waterFlowSettings As ControllerEmulation.WaterFlowSetting_e()
        Dim waterFlowText As String

        Dim controllerTypes As Array

        Dim cControllerType As IMSCore.IMMSEnums.ControllerType_e


        Try
            If InvokeRequired Then
                ' Invoke re-runs Populate on the UI thread and waits for it to finish. This call
                ' then returns without touching controls from the worker thread.
                Me.Invoke(New PopulateDelegate(AddressOf Me.Populate))
                Exit Sub
            End If

            If _controller Is Nothing Then
                Exit Sub
            End If

            'PRG-5755, Prevent exception.
            If Controller.Site.System.ComMGR.ComStatus Then
                Exit Sub
            End If

            ' This stays True until UpdateThresholds finishes, or until the Catch below runs. The
            ' early exits above return before it is set, so a skipped populate leaves the flag
            ' unchanged.
            loadingGUI = True

            ' Only change the inforamtion if it is different
            ' NEW - Add logic to enable/disable the ET checkbox if we are doing a retrieve
            '   This code could be moved to a more approriate place someday
            If mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = True Then
                ' The ET source list is rebuilt on every populate with a single "not assigned"
                ' entry, which is then selected.
                pnlET.Visible = True
                pnlETSource.Width = 350
                cboETSource.Width = 260
                cboETSource.Items.Clear()
                cboETSource.Items.Add(GenericCommManager.I18n.GetString("CTLC_NOTASSI_1297"))
                cboETSource.SelectedIndex = 0
            Else
                pnlET.Visible = False
            End If
            ' In retrieve mode, the comm check and the ET sensor send are turned off.
            If mdlApplicationFeatures.ApplicationFeaturesManager.RetrieveMode Then
                btnCommCheck.Enabled = False
                tbarBtnSendETSensor.Enabled = False
            Else
                tbarBtnSendETSensor.Enabled = True
                btnCommCheck.Enabled = True
            End If

            '=======================================================
            'Moved WaterFlowUnit combo setup to it's own routine so
            'as not to execute the twice (to fix duplicate entries)
            waterFlowSettings = [Enum].GetValues(GetType(ControllerEmulation.WaterFlowSetting_e))
            cboGPM.DropDownStyle = ComboBoxStyle.DropDownList
            cboGPM.Enabled = True
            cboGPM.Items.Clear()

            ' The site's flow unit decides which entries are offered. Gallons gets GPM and
            ' the thousands option, and the combo stays editable. Each metric unit gets its single
            ' entry, and the combo is locked as Simple and disabled.
            For Each cWaterFlowUnit In waterFlowSettings
                Select Case _controller.Site.System.WaterFlowUnit
                    Case FlowUnit_e.Gallons
                        If cWaterFlowUnit = ControllerEmulation.WaterFlowSetting_e.GPM Or cWaterFlowUnit = ControllerEmulation.WaterFlowSetting_e.GPH Then
                            waterFlowText = String.Empty

                            If cWaterFlowUnit = ControllerEmulation.WaterFlowSetting_e.GPM Then
                                waterFlowText = GenericCommManager.I18n.GetString("FRMD_GPM_333")
                            Else
                                waterFlowText = GenericCommManager.I18n.GetString("CTLC_GPH_2147")
                            End If

                            cboGPM.Items.Add(waterFlowText)
                        End If

                        cboGPM.DropDownStyle = ComboBoxStyle.DropDownList
                        cboGPM.Enabled = True

                    Case FlowUnit_e.Liters
                        If cWaterFlowUnit = ControllerEmulation.WaterFlowSetting_e.LPM Then
                            cboGPM.Items.Add(GenericCommManager.I18n.GetString("MDLD_LPM_382"))
                        End If

                        cboGPM.DropDownStyle = ComboBoxStyle.Simple
                        cboGPM.Enabled = False

                    Case FlowUnit_e.CubicMeters
                        If cWaterFlowUnit = ControllerEmulation.WaterFlowSetting_e.M3PH Then
                            cboGPM.Items.Add(GenericCommManager.I18n.GetString("CTLC_M3PH_2148"))
                        End If

                        cboGPM.DropDownStyle = ComboBoxStyle.Simple
                        cboGPM.Enabled = False
                End Select
            Next cWaterFlowUnit

            ' Requires at least one item. If the site flow unit matches none of the cases above,
            ' the list is empty, this assignment throws, and the Catch ends the populate.
            cboGPM.SelectedIndex = 0
            '=======================================================

            'Moved ControllerType combo setup to it's own routine so
            'as not to execute the twice (to fix duplicate entries)
            ' The enum's aliases repeat a value, so each type is listed once.
            controllerTypes = [Enum].GetValues(GetType(IMSCore.IMMSEnums.ControllerType_e)).Cast(Of IMSCore.IMMSEnums.ControllerType_e)().Distinct().ToArray()
            cboType.Items.Clear()

            For Each cControllerType In controllerTypes
                If Not cControllerType = IMSCore.IMMSEnums.ControllerType_e.None _
                   And Not cControllerType = IMSCore.IMMSEnums.ControllerType_e.Other _
                   And Not cControllerType = IMSCore.IMMSEnums.ControllerType_e.SRRCommander Then

                    ' ACC controllers are offered only ACC and ACCDecoder. All other
                    ' controllers get every remaining type except those two and the types excluded
                    ' above.
                    If TypeOf _controller Is ACCController Then
                        If cControllerType = IMSCore.IMMSEnums.ControllerType_e.ACC Or cControllerType = IMSCore.IMMSEnums.ControllerType_e.ACCDecoder Then
                            Dim newType As New IMSCore.CoreFramework.ControllerTypeWrapper(cControllerType)
                            cboType.Items.Add(newType)
                        End If
                    Else
                        If Not cControllerType = IMSCore.IMMSEnums.ControllerType_e.ACCDecoder And Not cControllerType = IMSCore.IMMSEnums.ControllerType_e.ACC And Not cControllerType = IMSCore.IMMSEnums.ControllerType_e.SRRCommander Then
                            Dim newType As New IMSCore.CoreFramework.ControllerTypeWrapper(cControllerType)
                            cboType.Items.Add(newType)
                        End If
                    End If
                End If
            Next cControllerType

            '--------------------------------------
            'Only attempt to set selected item if
            'a valid controller type is passed in
            Dim iControllerTypeIndex As Integer = 0

            ' The loop does not stop at the first match, so the last matching entry wins. If
            ' nothing matches, no item is selected and m_ControllerTypeDefaultSelection keeps its
            ' earlier value.
            For Each ControllerItem As IMSCore.CoreFramework.ControllerTypeWrapper In cboType.Items
                If ControllerItem.Value = _controller.ControllerType Then
                    cboType.SelectedIndex = iControllerTypeIndex
                    m_ControllerTypeDefaultSelection = ControllerItem.Value

                End If

                iControllerTypeIndex += 1
            Next ControllerItem
            '--------------------------------------

            'find the controllers length measurement and select it
            Dim iControllerGPMIndex As Integer = 0

            ' If no display text maps back to the controller's unit, the index 0 chosen above
            ' remains selected.
            For Each sControllerGPM As String In cboGPM.Items
                cWaterFlowUnit = GetGPMFromString(sControllerGPM)
                If cWaterFlowUnit = _controller.WaterFlowUnits Then
                    cboGPM.SelectedIndex = iControllerGPMIndex
                End If

                iControllerGPMIndex += 1
            Next

            With _controller
                txtName.Text = .ControllerName
                ' No clamping is done here. A MaxWaterFlow outside the control's Minimum..Maximum
                ' throws and ends the populate through the Catch.
                udMaxControllerFlow.Value = CDec(.MaxWaterFlow) 'ADM-808
                txtDescription.Text = .Description
            End With

            '--------------------------------------
            ' Addresses Combobox Created
            ' ADM-766
            ' Added Address Combobox to the Controller Tab
            ' Because of this drop down we are also allowing the user to set the controller address.
            '--------------------------------------

            cboAddresses.Items.Clear()

            If TypeOf _controller Is ACCController Then
                pnlPump.Enabled = True
                pnlFlow.Enabled = True
                pnlACCDataTop.Enabled = True
                pnlContactInfo.Enabled = True
                pnlDesc.Top = lblType.Top + lblType.Height

                'START ADM-990
                If "<N/A>" = DirectCast(_controller, ACCController).FormattedVersion Then
                    txtBoxFirmwareVersion.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")
                Else
                    txtBoxFirmwareVersion.Text = (DirectCast(_controller, ACCController)).FormattedVersion
                End If
                ' The colour follows the displayed text. Any text other than the localized N/A is
                ' shown as a detected value.
                If txtBoxFirmwareVersion.Text <> GenericCommManager.I18n.GetString("CTLC_NA_2149") Then
                    txtBoxFirmwareVersion.BackColor = Color.Honeydew
                Else
                    txtBoxFirmwareVersion.BackColor = Color.Silver
                End If
                'END ADM-990

                'GET THE MAXIMUM ADDRESS NODE FOR THE GIVEN CONTROLLER TYPE
                ' Added in the logic for 199 Controllers.

                cboAddresses.Items.Clear()
                'INITIALIZE THE LOOP
                Dim iControllerAddress As Integer = 1
                ' Candidates run from 1 while the counter is at most 999. The body always runs at
                ' least once. Each pass over the site's other controllers moves the candidate past
                ' any address it matches, and a moved candidate is checked again from the first
                ' controller. The current controller is skipped by ID, so its own address remains
                ' in the list.
                Do
                    Dim iCheckedAddress As Integer = iControllerAddress
                    'CHECK IF THE ADDRESS IS NOT ALREADY TAKEN AT THAT SITE
                    For Each myController As ControllerBase In Controller.Site.SiteControllers
                        If myController.ControllerID <> _controller.ControllerID Then
                            If myController.ControllerAddress = iControllerAddress Then
                                iControllerAddress = iControllerAddress + 1
                            End If
                        End If
                    Next  'DO THE ABOVE LOGIC FOR EACH SITE BECAUSE THE ADDRESS FIELD REQUIRES GLOBAL ADDRESSING
                    If iControllerAddress <> iCheckedAddress Then Continue Do

                    'ADD THE NEXT AVAILABLE ADDRESS NODE TO THE COMBOBOX
                    cboAddresses.Items.Add(iControllerAddress)
                    iControllerAddress += 1
                Loop While iControllerAddress <= 999

                ' Address 0 means unassigned and is shown as a blank field.
                If _controller.ControllerAddress <> 0 Then
                    cboAddresses.Text = _controller.ControllerAddress
                Else
                    cboAddresses.Text = ""
                End If
                'Set the Controller Address Information inside
                CtlPMVSettings1.Controller = _controller

                'PRQA S 3692 6
                If IsNumeric(CType(_controller, ACCController).TrueStationSize) Then
                    ' 99, 100 and 200 each select a detected message. Any other count of 99 or
                    ' more reuses the message for 100. Lower counts show "not detected".
                    If CType(CType(_controller, ACCController).TrueStationSize, Integer) >= 99 Then

                        If CType(CType(_controller, ACCController).TrueStationSize, Integer) = 99 Then
                            txtADM1Present.Text = GenericCommManager.I18n.GetString("CTLC_1DETECT_1298")
                            txtADM1Present.BackColor = Color.Honeydew
                        ElseIf CType(CType(_controller, ACCController).TrueStationSize, Integer) = 100 Then
                            txtADM1Present.Text = GenericCommManager.I18n.GetString("CTLC_1DETECT_1299")
                            txtADM1Present.BackColor = Color.Honeydew
                        ElseIf CType(CType(_controller, ACCController).TrueStationSize, Integer) = 200 Then
                            'ADM-930 
                            'If Controller has 200 actual stations then now "ADM1-200 Controller Detected" will be shown in the field of "ADM1 Detected" 
                            txtADM1Present.Text = GenericCommManager.I18n.GetString("CTLC_1DETECT_1300")
                            txtADM1Present.BackColor = Color.Honeydew
                        Else
                            txtADM1Present.Text = GenericCommManager.I18n.GetString("CTLC_1DETECT_1299")
                            txtADM1Present.BackColor = Color.Honeydew
                        End If
                    Else
                        txtADM1Present.Text = GenericCommManager.I18n.GetString("CTLC_NOTDETE_1301")
                        txtADM1Present.BackColor = Color.Honeydew
                    End If

                    'START ADM-990
                    If "<N/A>" = CType(_controller, ACCController).TrueStationSize Then
                        txtDetectedStationCount.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")
                    Else
                        txtDetectedStationCount.Text = (CType(_controller, ACCController).TrueStationSize)
                    End If
                    'END ADM-990
                    txtDetectedStationCount.BackColor = Color.Honeydew
                    'Get the string value or blank as an alternative value.

                    'find out if the user wants to change the station count
                    Dim iCountDetected As Integer
                    Dim iCountAssigned As Integer
                    Dim sWarning As String 'ADM-989
                    iCountDetected = CInt(CType(_controller, ACCController).TrueStationSize) 'PRQA S 3692
                    iCountAssigned = _controller.StationList.Count
                    'ADM-989
                    sWarning = GenericCommManager.I18n.GetString("CTLC_PRESSBU_1302")

                    ' Created only once per control. Later populates reuse this instance even
                    ' after the Controller property has been given a different controller.
                    If m_CommCheckInfo Is Nothing Then
                        m_CommCheckInfo = New ControllerCommCheckInfo(CType(_controller, ACCController))
                    End If

                    ' Reset on every populate so that an action from an earlier mismatch does not
                    ' survive when the counts now agree.
                    m_CommCheckInfo.CorrectionAction = ControllerCorrectionAction.NONE

                    'If the user has a station count that is different from the actual station count then give them a message
                    'to correct the station count
                    If iCountDetected <> iCountAssigned Then
                        btnAutoCorrectStationCount.Visible = True
                        If _controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACCDecoder Then
                            If iCountDetected < 99 Then
                                m_CommCheckInfo.CorrectionAction = (ControllerCorrectionAction.ACCDecoderToACC)
                            Else
                                m_CommCheckInfo.CorrectionAction = (ControllerCorrectionAction.ChangeStationCount)
                            End If
                        Else
                            If iCountDetected >= 99 Then
                                Select Case iCountDetected
                                    Case 99
                                        m_CommCheckInfo.CorrectionAction = (ControllerCorrectionAction.ACCToACCDecoder)
                                        'PRQA S 2016 4 'ADM-930 
                                    Case 100
                                        m_CommCheckInfo.CorrectionAction = (ControllerCorrectionAction.ACCToACCDecoder)
                                    Case 200
                                        m_CommCheckInfo.CorrectionAction = (ControllerCorrectionAction.ACCToACCDecoder)
                                End Select
                            Else
                                m_CommCheckInfo.CorrectionAction = (ControllerCorrectionAction.ChangeStationCount)
                            End If
                        End If
                        ToolTip1.SetToolTip(btnAutoCorrectStationCount, sWarning)
                        ' With nothing detected, the button stays visible with its tooltip but
                        ' cannot be pressed.
                        If iCountDetected = 0 Then
                            btnAutoCorrectStationCount.Enabled = False
                        Else
                            btnAutoCorrectStationCount.Enabled = True
                        End If
                    Else
                        btnAutoCorrectStationCount.Visible = False
                    End If
                Else
                    txtADM1Present.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")
                    txtADM1Present.BackColor = Color.Silver 'ADM-990
                    txtDetectedStationCount.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")
                    txtDetectedStationCount.BackColor = Color.Silver 'ADM-990

                    btnAutoCorrectStationCount.Visible = False
                End If

                '----------------------------
                'Set the number of stations.
                '----------------------------
                txtStationCount.Text = Controller.StationList.Count

                chkDST.Checked = CType(_controller, ACCController).UseDaylightSavings


                ' ContactInfo is read by index 0 to 3, so it must hold at least four entries.
                txtContactInfo1.Text = CType(_controller, ACCController).ContactInfo(0)
                txtContactInfo2.Text = CType(_controller, ACCController).ContactInfo(1)
                txtContactInfo3.Text = CType(_controller, ACCController).ContactInfo(2)
                txtContactInfo4.Text = CType(_controller, ACCController).ContactInfo(3)

                'TFS 4288 Justify all text is set as left aligned. Set the alignment to center.
                txtContactInfo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
                txtContactInfo2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
                txtContactInfo3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
                txtContactInfo4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center

            Else
                'Sets the GroupBox Pnl flow and paint the screen
                pnlFlow.Enabled = True
                pnlPump.Enabled = False
                pnlACCDataTop.Enabled = False
                pnlContactInfo.Enabled = False
                pnlDesc.Top = pnlFlow.Top + pnlFlow.Height
                ' Non-ACC controllers have no ACC data. This clears those fields and detaches the
                ' pump and master valve settings.
                CmdResetControllerTypeComponents() 'ADM-925
            End If

            '--------------------------------
            ' Check if the user is post retrieved. If these is , 
            ' enable the flow menu option on the Task bar 'NavigationManager
            ' Also set the controllertype disabled if the value is post retrieved
            '--------------------------------

            If mdlApplicationFeatures.ApplicationFeaturesManager.UserType = mdlApplicationFeatures.EnumUserType.PostRetrievalUser Then
                cboType.Enabled = False
                cboGPM.Enabled = False
                udMaxControllerFlow.Enabled = False
                CtlPMVSettings1.Enabled = False
            Else
                cboType.Enabled = True
                cboGPM.Enabled = True
                udMaxControllerFlow.Enabled = True
                CtlPMVSettings1.Enabled = True
            End If

            ' The ET checkbox is shown only for ACCDecoder and ACC. Its checked state is still
            ' set for every type.
            Select Case _controller.ControllerType
                Case IMSCore.IMMSEnums.ControllerType_e.ACCDecoder, IMSCore.IMMSEnums.ControllerType_e.ACC
                    Me.chkETInstalled.Visible = True
                Case Else
                    Me.chkETInstalled.Visible = False
            End Select

            Me.chkETInstalled.Checked = _controller.IsETConnected

            ' UpdateThresholds clears loadingGUI in its Finally block, which ends the populate
            ' guard set above. Keep this call last so that handlers stay suppressed until every
            ' control has been filled.
            UpdateSiteControls()

            'Call the metric, ENGL imperial values to disable them
            UpdateThresholds()

        Catch ex As Exception
            loadingGUI = False
            m_UnexpectedExcptHndlr.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Restores the ACC-only fields to N/A for controllers that are not ACC controllers.
    ''' </summary>
    Private Sub CmdResetControllerTypeComponents()

        Try
            txtContactInfo1.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")
            txtContactInfo2.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")
            txtContactInfo3.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")
            txtContactInfo4.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")

            CtlPMVSettings1.Controller = Nothing

            txtADM1Present.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")
            txtADM1Present.BackColor = Color.Silver 'ADM-990
            txtDetectedStationCount.Text = GenericCommManager.I18n.GetString("CTLC_NA_2149")
            txtDetectedStationCount.BackColor = Color.Silver 'ADM-990

            btnAutoCorrectStationCount.Visible = False

        Catch ex As Exception
            m_UnexpectedExcptHndlr.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the rain, wind and temperature thresholds in imperial or metric units, following the
    ''' controller's flow units. It also clears loadingGUI on exit.
    ''' </summary>
    Private Sub UpdateThresholds()

        Try
            If InvokeRequired Then
                ' Re-runs on the UI thread. The Finally block still runs on the calling thread
                ' after Invoke returns.
                Me.Invoke(New UpdateThresholdsDelegate(AddressOf UpdateThresholds))
                Exit Sub
            End If
            loadingGUI = True
            If _controller Is Nothing Then
                Exit Sub
            End If

            ' Thresholds are read from the controller as imperial values. The metric branch
            ' converts them with the ControllerBase helpers before display. Out-of-range values
            ' are clamped and written back to the controller, so showing this panel can change the
            ' stored thresholds. A NumericUpDown throws when Value is set outside
            ' Minimum..Maximum, which is why every value is clamped before assignment.
            If _controller.GetFlowUnits() = FlowUnit_e.Gallons Then
                'ADM-746
                If _controller.Rainthreshold > Convert.ToDouble(udMaxRain.Maximum) Then
                    _controller.Rainthreshold = Convert.ToDouble(udMaxRain.Maximum)
                ElseIf _controller.Rainthreshold < Convert.ToDouble(udMaxRain.Minimum) Then
                    _controller.Rainthreshold = Convert.ToDouble(udMaxRain.Minimum)
                End If
                udMaxRain.Value = CDec(_controller.Rainthreshold)
                'ADM-746
                If _controller.Windthreshold > Convert.ToDouble(udMaxWind.Maximum) Then
                    _controller.Windthreshold = Convert.ToDouble(udMaxWind.Maximum)
                ElseIf _controller.Windthreshold < Convert.ToDouble(udMaxWind.Minimum) Then
                    _controller.Windthreshold = Convert.ToDouble(udMaxWind.Minimum)
                End If
                udMaxWind.Value = CDec(_controller.Windthreshold)
                'ADM-856 ENABLE WINF FLAG
                'ADM-746
                If _controller.Tempthreshold > Convert.ToDouble(udMaxTemp.Maximum) Then
                    _controller.Tempthreshold = Convert.ToDouble(udMaxTemp.Maximum)
                ElseIf _controller.Tempthreshold < Convert.ToDouble(udMaxTemp.Minimum) Then
                    _controller.Tempthreshold = Convert.ToDouble(udMaxTemp.Minimum)
                End If
                udMaxTemp.Value = CDec(_controller.Tempthreshold)

                pnlETEnglishThresholds.Visible = True
                pnlETMetricThresholds.Visible = False

            Else
                Dim dblRain As Double = ControllerBase.InchesToMillimeters(_controller.Rainthreshold)
                If dblRain > Convert.ToDouble(udMaxRainMetric.Maximum) Then
                    dblRain = Convert.ToDouble(udMaxRainMetric.Maximum)
                    _controller.Rainthreshold = ControllerBase.MillimetersToInches(dblRain)
                ElseIf dblRain < Convert.ToDouble(udMaxRainMetric.Minimum) Then
                    dblRain = Convert.ToDouble(udMaxRainMetric.Minimum)
                    _controller.Rainthreshold = ControllerBase.MillimetersToInches(dblRain)
                End If
                udMaxRainMetric.Value = CDec(dblRain)

                Dim dblWind As Double = ControllerBase.MphToKph(_controller.Windthreshold)
                If dblWind > Convert.ToDouble(udMaxWindMetric.Maximum) Then
                    dblWind = Convert.ToDouble(udMaxWindMetric.Maximum)
                    _controller.Windthreshold = ControllerBase.KphToMph(dblWind)
                ElseIf dblWind < Convert.ToDouble(udMaxWindMetric.Minimum) Then
                    dblWind = Convert.ToDouble(udMaxWindMetric.Minimum)
                    _controller.Windthreshold = ControllerBase.KphToMph(dblWind)
                End If
                udMaxWindMetric.Value = CDec(dblWind)

                Dim dblTemp As Double = ControllerBase.FahrenheitToCelsium(_controller.Tempthreshold)
                If dblTemp > Convert.ToDouble(udMaxTempMetric.Maximum) Then
                    dblTemp = Convert.ToDouble(udMaxTempMetric.Maximum)
                    _controller.Tempthreshold = ControllerBase.CelsiumToFahrenheit(dblTemp)
                ElseIf dblTemp < Convert.ToDouble(udMaxTempMetric.Minimum) Then
                    dblTemp = Convert.ToDouble(udMaxTempMetric.Minimum)
                    _controller.Tempthreshold = ControllerBase.CelsiumToFahrenheit(dblTemp)
                End If
                udMaxTempMetric.Value = CDec(dblTemp)

                pnlETEnglishThresholds.Visible = False
                pnlETMetricThresholds.Visible = True
            End If

        Catch ex As Exception
            m_UnexpectedExcptHndlr.HandleException(ex, False)
        Finally
            ' This runs on every exit path, including the early exit for a missing controller. It
            ' therefore also clears the flag that Populate set.
            loadingGUI = False
        End Try

    End Sub

End Class
