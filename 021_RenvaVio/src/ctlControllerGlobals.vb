' A user control that shows and edits one ControllerBase's global settings: name, model, station
' count, season adjust and station delay, plus stack mode and Smartstack values when it is an
' ACCController. Assigning Controller runs SyncVisibility, which sets control visibility and
' spin-box ranges, and then Populate, which fills the controls while _loaded is False so that the
' change handlers fired by that filling write nothing back. Each edit handler writes the value
' into the controller, calls RunEmulator(True), then calls CallForRefreshGUI with
' _syncSettingChanged set so this panel's own RefreshGui handler skips repopulating, and finally
' raises an event for the host. Buttons queue comm commands on the site's ComMGR, reset sync
' flags, or open a dialog to move the controller to another site. Option Compare Text makes the
' string Select Case and "=" tests below case-insensitive.
Option Compare Text

#Region "Imports"

Imports IMSCore
Imports IMSCore.CoreFramework
Imports L337Toolkit
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations

Imports System.ComponentModel

#End Region

Public Class ctlControllerGlobals

#Region "Variable Declarations"

    ''' <summary>
    ''' WithEvents ties _controller_CommEnablementChanged and _controller_RefreshGui to whichever
    ''' controller is assigned here; assigning a new one moves those subscriptions to it.
    ''' </summary>
    Private WithEvents _controller As ControllerBase
    Dim eh As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlControllerGlobals")
    ''' <summary>
    ''' Gate for every edit handler: False while Populate is writing values into the controls, so
    ''' the ValueChanged and CheckedChanged events those writes raise do not flow back into the
    ''' controller.
    ''' </summary>
    Dim _loaded As Boolean = False
    Dim _siteReference As CoreFramework.IMMSSystem

    ''' <summary>
    ''' True only while an edit handler is inside its own CallForRefreshGUI call, so that
    ''' _controller_RefreshGui does not repopulate the panel halfway through the edit.
    ''' </summary>
    Private _syncSettingChanged As Boolean = False

    ''' <summary>
    ''' Lets Populate re-invoke itself on the UI thread when it is called from another thread.
    ''' </summary>
    Private Delegate Sub PopulateDelegate()

#End Region

#Region "Events"

    Public Event TriggerEmulator(ByVal ctlr As CoreFramework.ControllerBase)
    Public Event ControllerModeChanged(ByVal sender As Object)
    Public Event GlobalSeasonAdjustChanged(ByVal sender As Object)
    Public Event SmartStackValueChanged(ByVal sender As Object)
    Public Event StationDelayValueChanged(ByVal sender As Object)
    ''' <summary>
    ''' Raised after the change-site dialog reports that the tree needs rebuilding; the controller
    ''' is passed ByRef.
    ''' </summary>
    Public Event RefreshTreeView(ByVal sender As Object, ByRef ctlr As CoreFramework.ControllerBase)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Shadows hides any inherited member named Controller. The setter passes the controller to the
    ''' station delay input, closes the _loaded gate, and then runs SyncVisibility before Populate.
    ''' That order matters: SyncSeasonAdjustSetup must set udSeasonAdjust's Minimum and Maximum
    ''' before PopulateControllerInformation assigns Value. NumericUpDown throws when Value is
    ''' outside its range. For example, a SeasonAdjust of 200 would throw under the 0..300 range of
    ''' the previous controller's type if it were left unchanged.
    ''' </summary>
    Public Shadows Property Controller() As ControllerBase
        Get
            Return _controller
        End Get
        Set(ByVal value As ControllerBase)
            _controller = value

            Try
                If value Is Nothing = False Then
                    CtlStationDelayInput2.Controller = value
                    _loaded = False
                    SyncVisibility()
                    Populate()
                    ' Reached only when nothing above threw, so an exception leaves Enabled as it
                    ' was. Assigning Nothing disables the panel but leaves the old values on
                    ' screen.
                    Me.Enabled = True
                Else
                    Me.Enabled = False
                End If
            Catch ex As Exception
                eh.HandleException(ex, True)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' A non-null assignment reapplies all localized captions; Nothing is stored without touching
    ''' the UI.
    ''' </summary>
    Public Property SystemReference() As CoreFramework.IMMSSystem
        Get
            Return _siteReference
        End Get
        Set(ByVal value As CoreFramework.IMMSSystem)
            _siteReference = value
            If value Is Nothing = False Then
                RefreshLanguages()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lets the host open or close the same gate that Populate manages, for example to suppress
    ''' write-back while it changes controls itself.
    ''' </summary>
    Public Property Loaded() As Boolean
        Get
            Return _loaded
        End Get
        Set(ByVal value As Boolean)
            _loaded = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Called from the constructor and from RefreshLanguages. The captions come from I18n by key.
    ''' lblTrueCount starts with the not-available text, which PopulateStackModes replaces for an
    ''' ACCController.
    ''' </summary>
    Private Sub ApplyLanguages()
        Try

            accModeConventional.Text = I18n.GetString("CTLC_STACKOV_1283")
            accModeSmartstack.Text = I18n.GetString("SYNC_SMARTST_674")
            accModeSmartstackSSG.Text = I18n.GetString("SYNC_SSGSMAR_675")

            lblTimeFormat.Text = I18n.GetString("CTLC_MMSS_1284")
            lblStaDelay.Text = I18n.GetString("CTLC_STATION_1285")

            ToolTip1.SetToolTip(btnGetStatus, I18n.GetString("CTLC_PERFORM_1287"))

            lblActualSize.Text = I18n.GetString("CTLC_ACTUALS_1289")
            lblSize.Text = I18n.GetString("CTLC_STATION_1290")
            lblSeasonAdjust.Text = I18n.GetString("CTLC_SEASONA_1291")
            lblModel.Text = I18n.GetString("FRMC_TYPE_301")
            lblName.Text = I18n.GetString("CTLA_NAME_1226")

            lblTrueCount.Text = I18n.GetString("CTLC_NA_2149")

            ToolTip1.SetToolTip(btnResetFlags, I18n.GetString("CTLC_TTIPRESET_2185"))
            ToolTip1.SetToolTip(btnChangeSite, I18n.GetString("CTLC_CHANGES_1288"))
          
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RefreshLanguages()
        Try
            ApplyLanguages()
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before Populate when a controller is assigned. Its btnGetStatus setting is not final,
    ''' because Populate later calls AccOnlyVisible or BCastOnlyVisible, and those set Enabled
    ''' again. For example, a controller that is neither ACC nor B is enabled here but then disabled
    ''' by BCastOnlyVisible.
    ''' </summary>
    Private Sub SyncVisibility()
        Try
            If Me.Controller Is Nothing = False Then

                Call SyncSeasonAdjustSetup()
                Call SyncStationDelayVisibility()

                If TypeOf Me.Controller Is BController Then
                    Me.lblActualSize.Visible = False
                    Me.pnlActualSize.Visible = False
                    'Disable the GetStatus button for bcasts
                    Me.btnGetStatus.Enabled = False
                Else
                    Me.lblActualSize.Visible = True
                    Me.pnlActualSize.Visible = True
                    'Enable the GetStatus button for everything else but BCasts
                    Me.btnGetStatus.Enabled = True
                End If
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the season adjust spin box's range and step for the controller type. ACCController and
    ''' unlisted BController types get 0..300 in steps of 1, and ICC, PROC and SRC get 10..150 in
    ''' steps of 10. A controller of neither class keeps whatever range was set before. If changing
    ''' Minimum or Maximum clamps the current Value, the ValueChanged event it raises is ignored
    ''' because _loaded is False at this point.
    ''' </summary>
    Private Sub SyncSeasonAdjustSetup()
        Try
            If Me.Controller Is Nothing = False Then
                If TypeOf Me.Controller Is ACCController Then
                    Me.udSeasonAdjust.DecimalPlaces = 0
                    Me.udSeasonAdjust.Minimum = 0
                    Me.udSeasonAdjust.Maximum = 300
                    Me.udSeasonAdjust.Increment = 1
                ElseIf TypeOf Me.Controller Is BController Then
                    If Me.Controller.ControllerType = IMMSEnums.ControllerType_e.ICC Then
                        Me.udSeasonAdjust.DecimalPlaces = 0
                        Me.udSeasonAdjust.Minimum = 10
                        Me.udSeasonAdjust.Maximum = 150
                        Me.udSeasonAdjust.Increment = 10
                    ElseIf Me.Controller.ControllerType = IMMSEnums.ControllerType_e.PROC Then
                        Me.udSeasonAdjust.DecimalPlaces = 0
                        Me.udSeasonAdjust.Minimum = 10
                        Me.udSeasonAdjust.Maximum = 150
                        Me.udSeasonAdjust.Increment = 10
                    ElseIf Me.Controller.ControllerType = IMMSEnums.ControllerType_e.SRC Then
                        Me.udSeasonAdjust.DecimalPlaces = 0
                        Me.udSeasonAdjust.Minimum = 10
                        Me.udSeasonAdjust.Maximum = 150
                        Me.udSeasonAdjust.Increment = 10
                        ' SRC is fixed at 100. Its season adjust is disabled in
                        ' PopulateStationSize, and the ValueChanged handler ignores it.
                        Me.udSeasonAdjust.Value = 100
                    Else
                        Me.udSeasonAdjust.DecimalPlaces = 0
                        Me.udSeasonAdjust.Minimum = 0
                        Me.udSeasonAdjust.Maximum = 300
                        Me.udSeasonAdjust.Increment = 1
                    End If
                End If

            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The station delay panel is shown only for a BController; when no controller is assigned, its
    ''' visibility is left unchanged.
    ''' </summary>
    Private Sub SyncStationDelayVisibility()
        Try
            If (Me.Controller Is Nothing) = False Then
                If TypeOf Me.Controller Is BController Then
                    Me.pnlStaDelayMainContainer.Visible = True
                Else
                    Me.pnlStaDelayMainContainer.Visible = False
                End If
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Invoke is synchronous, so the UI-thread pass finishes before the calling thread's Finally
    ''' sets _loaded True. The fill order is information, then model and delay, then ACC stack modes
    ''' and control visibility, then the comm-enabled control, and last the enabling of the season
    ''' adjust and station delay inputs.
    ''' </summary>
    Public Sub Populate()

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New PopulateDelegate(AddressOf Populate))
            Else
                _loaded = False

                If Me.Controller Is Nothing = False Then
                    PopulateControllerInformation()
                    PopulatePrograms()

                    If TypeOf Me.Controller Is ACCController Then
                        PopulateStackModes()
                        AccOnlyVisible()
                    Else
                        BCastOnlyVisible()
                    End If

                    CtlCommEnabled1.SelectedObject = Me.Controller

                    'Select case on the controller type to disable/enable stuff
                    'based on the controller type
                    PopulateStationSize()
                End If
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        Finally
            ' Runs even after an exception or with no controller, so the edit handlers are always
            ' live again once Populate returns.
            _loaded = True
        End Try

    End Sub

    Private Sub BCastOnlyVisible()
        Try
            'Disable and hide the ACC only controls
            btnGetStatus.Enabled = False
            btnResetFlags.Visible = False
            splContStack.Visible = False
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub AccOnlyVisible()
        Try
            'Show and enable the ACC only controls
            btnResetFlags.Visible = True
            btnGetStatus.Enabled = True
            splContStack.Visible = True
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets which inputs can be edited. A BController of type SRC gets neither season adjust nor
    ''' station delay, and every other BController gets both. A non-B controller (for example an
    ''' ACCController) can edit season adjust only; its station delay panel is also hidden by
    ''' SyncStationDelayVisibility.
    ''' </summary>
    Private Sub PopulateStationSize()
        Try
            If Me.Controller Is Nothing Then
                Exit Sub
            End If

            If TypeOf (Me.Controller) Is BController Then
                Select Case Me.Controller.ControllerType
                    Case IMMSEnums.ControllerType_e.ICC
                        udSeasonAdjust.Enabled = True
                        CtlStationDelayInput2.Enabled = True
                    Case IMMSEnums.ControllerType_e.PROC
                        udSeasonAdjust.Enabled = True
                        CtlStationDelayInput2.Enabled = True
                    Case IMMSEnums.ControllerType_e.SRC
                        udSeasonAdjust.Enabled = False
                        CtlStationDelayInput2.Enabled = False
                    Case Else
                        udSeasonAdjust.Enabled = True
                        CtlStationDelayInput2.Enabled = True
                End Select
            Else
                udSeasonAdjust.Enabled = True
                CtlStationDelayInput2.Enabled = False
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The name, model and count boxes are made read-only each time, so they are display-only here.
    ''' The final Value assignment throws if SeasonAdjust is outside the range chosen by
    ''' SyncSeasonAdjustSetup, and this method's catch receives that exception.
    ''' </summary>
    Private Sub PopulateControllerInformation()
        Try
            If Me.Controller Is Nothing Then
                Exit Sub
            End If

            txtControllerModel.Visible = True
            txtControllerModel.ReadOnly = True

            txtControllerName.Text = Me.Controller.ControllerName
            txtControllerName.ReadOnly = True

            txtStationCount.Text = Me.Controller.GetStationCount
            txtStationCount.ReadOnly = True

            'Season adjust
            udSeasonAdjust.Value = Me.Controller.SeasonAdjust


        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, this fills the model text, station count and station delay rather than any
    ''' program data.
    ''' </summary>
    Private Sub PopulatePrograms()
        Try

            If Me.Controller Is Nothing Then
                Exit Sub
            End If

            'Get the controller type name
            Dim ct As String = IMSCore.IMMSTools.GetNameFromType(GetType(IMMSEnums.ControllerType_e), Me.Controller.ControllerType)
            Dim sNew As String


            Select Case ct
                Case "ACC"
                    sNew = I18n.GetString("CTLC_ACC_2132") 'ACC
                Case "ACCDecoder"
                    sNew = I18n.GetString("CTLC_ACCDECO_1343") 'ACC Decoder
                Case "ICC"
                    sNew = I18n.GetString("CTLC_ICC_1344") 'ICC
                Case "No"
                    sNew = I18n.GetString("IMMS_NOCONTR_2133") 'No controller
                Case "ProC"
                    sNew = I18n.GetString("CTLC_PROC_1345") 'ProC
                Case "SRC"
                    sNew = I18n.GetString("CTLC_SRC_1346") 'SRC
                Case "eSRRCommand"
                    sNew = I18n.GetString("IMMS_SRRCOMM_2135") 'eSRR
                Case "Other"
                    ' A name matching no case leaves sNew as Nothing, so the model box is cleared.
                    sNew = I18n.GetString("IMMS_OTHERCO_2134")
            End Select

            'Populate the control
            Me.txtControllerModel.Text = sNew

            Me.txtStationCount.Text = Me.Controller.GetStationCount

            ' ValveDelay is whole seconds; for example, 90 becomes 00:01:30. Unlike the other edit
            ' handlers, CtlStationDelayInput2_ValueChanged has no _loaded check.
            CtlStationDelayInput2.Value = New TimeSpan(0, 0, Me.Controller.ValveDelay)

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checking a radio button here raises its CheckedChanged event, but the handlers ignore it
    ''' because Populate holds _loaded False. A mode outside the three listed leaves every radio
    ''' button as it was.
    ''' </summary>
    Private Sub PopulateStackModes()
        Try

            If Me.Controller Is Nothing = False AndAlso TypeOf Me.Controller Is ACCController Then
                Select Case CType(Me.Controller, ACCController).ControllerMode
                    Case ControllerEmulation.ControllerMode_e.Conventional
                        accModeConventional.Checked = True
                    Case ControllerEmulation.ControllerMode_e.Smartstack
                        accModeSmartstack.Checked = True
                    Case ControllerEmulation.ControllerMode_e.SmartstackSSG
                        accModeSmartstackSSG.Checked = True
                End Select

                udSmartstack.Value = CType(Me.Controller, ACCController).SmartStackProgrammableStations
                udSmartstackssg.Value = CInt(CType(Me.Controller, ACCController).SmartstackSSGMode)


                ' Because of Option Compare Text, this test also matches "<n/a>". In that case the
                ' localized not-available text is shown instead of the raw value.
                If CType(Me.Controller, ACCController).TrueStationSize = "<N/A>" Then
                    lblTrueCount.Text = I18n.GetString("CTLC_NA_2149")
                Else
                    lblTrueCount.Text = CType(Me.Controller, ACCController).TrueStationSize
                End If
            End If

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only for an ACCController with _loaded True. The shared ProgramBase.CallForRefreshGUI
    ''' runs before the host is told that the mode changed.
    ''' </summary>
    Private Sub RaiseControllerModeChanged()
        Try
            If Not Me.Controller Is Nothing Then
                If TypeOf (Me.Controller) Is ACCController Then

                    If _loaded Then
                        ProgramBase.CallForRefreshGUI()
                        RaiseEvent ControllerModeChanged(Me)
                    End If
                End If
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "UI Handlers"

    ''' <summary>
    ''' CheckedChanged also fires when this button is unchecked because another mode was picked, so
    ''' work happens only on the newly checked button. The flag wraps both the controller refresh
    ''' and RaiseControllerModeChanged, so the RefreshGui handler does not repopulate during either
    ''' one, and ControllerModeChanged is raised once.
    ''' </summary>
    Private Sub accModeConventional_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles accModeConventional.CheckedChanged
        Try

            If Not Me.Controller Is Nothing Then
                If TypeOf (Me.Controller) Is ACCController Then
                    If accModeConventional.Checked Then 'Shouldn't be a need for both 'IF's, unless things get flipped
                        If _loaded = True Then

                            CType(Me.Controller, ACCController).ControllerMode = ControllerEmulation.ControllerMode_e.Conventional

                            Controller.RunEmulator(True)
                            _syncSettingChanged = True
                            Controller.CallForRefreshGUI()
                            RaiseControllerModeChanged()
                            _syncSettingChanged = False
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the conventional handler. The extra raise after the If means that checking
    ''' Smartstack raises ControllerModeChanged twice, and unchecking it raises the event once.
    ''' </summary>
    Private Sub accModeSmartstack_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles accModeSmartstack.CheckedChanged
        Try
            If Not Me.Controller Is Nothing Then
                If TypeOf (Me.Controller) Is ACCController Then
                    If accModeSmartstack.Checked Then  'Shouldn't be a need for both 'IF's, unless things get flipped
                        If _loaded = True Then

                            CType(Me.Controller, ACCController).ControllerMode = ControllerEmulation.ControllerMode_e.Smartstack

                            Controller.RunEmulator(True)
                            _syncSettingChanged = True
                            Controller.CallForRefreshGUI()
                            RaiseControllerModeChanged()
                            _syncSettingChanged = False
                        End If
                    End If
                End If
            End If
            If _loaded = True Then
                RaiseEvent ControllerModeChanged(Me)
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other mode handlers, this one does not call RaiseControllerModeChanged. It
    ''' refreshes programs itself and raises ControllerModeChanged once below, whether the button
    ''' was checked or unchecked.
    ''' </summary>
    Private Sub accModeSmartstackSSG_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles accModeSmartstackSSG.CheckedChanged
        Try
            If (Me.Controller Is Nothing = False AndAlso TypeOf Me.Controller Is ACCController = True) Then
                If accModeSmartstackSSG.Checked AndAlso _loaded = True Then

                    CType(Me.Controller, ACCController).ControllerMode = ControllerEmulation.ControllerMode_e.SmartstackSSG

                    Controller.RunEmulator(True)

                    _syncSettingChanged = True
                    Controller.CallForRefreshGUI()
                    'Set the status of the Linear Prorate if necessary
                    'This should be the only place that this is bumped up to "ssg" or overlap
                    If CType(Me.Controller, ACCController).ControllerMode = ControllerEmulation.ControllerMode_e.SmartstackSSG Then
                        If CType(Me.Controller, ACCController).SmartstackSSGMode <> ControllerEmulation.ACCSmartstackSSGMode_e.Overlap Then
                            'Set the programs lin prorate to false
                            CType(Me.Controller, ACCController).ProgramsList(5).ProgramStackOverlapSetting = ControllerEmulation.ProgramStackOverlapSetting.Off
                        End If
                    End If


                    ' Still inside the _syncSettingChanged window, so any controller RefreshGui
                    ' triggered here does not repopulate the panel.
                    ProgramBase.CallForRefreshGUI()

                    _syncSettingChanged = False
                End If
            End If
            If _loaded = True Then
                RaiseEvent ControllerModeChanged(Me)
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' For a BController other than SRC, the value is rounded to the nearest multiple of 10, with
    ''' halves rounding up, and a notice is shown. For example, 47 floors to 40, the remainder 7 is
    ''' at least 5, so 50 is stored and the box text is set to "50". For 44, the remainder 4 keeps
    ''' it at 40. ACC and other types store the integer value unchanged. Every stored value then
    ''' runs the emulator, refreshes with the flag held, and raises GlobalSeasonAdjustChanged.
    ''' </summary>
    Private Sub udSeasonAdjust_ValueChanged(ByVal a As Object, ByVal b As EventArgs) Handles udSeasonAdjust.ValueChanged
        Try
            Dim nNew As Integer
            Dim nRemainder As Integer

            If _loaded = True Then
                nNew = CInt(udSeasonAdjust.Value)

                If (Me.Controller Is Nothing) = False Then

                    'In the event the user enters a value that is NOT a multiple of 10 for a BController
                    'then round it to the nearest multiple of 10, per the engineering reqs.
                    If TypeOf (Me.Controller) Is BController Then
                        ' Exits before anything is written, so an SRC never gets a
                        ' SeasonAdjust, emulator run or event from this panel.
                        If Me.Controller.ControllerType = IMMSEnums.ControllerType_e.SRC Then
                            'No Season adjust on SRC
                            Exit Sub
                        End If
                        ' Integer division floors non-negative values; for example, 47 \ 10 * 10
                        ' gives 40. The notice below is shown only when this floor differs from
                        ' the entered value.
                        nNew = (nNew \ 10) * 10
                        If udSeasonAdjust.Value > nNew Then
                            MessageBox.Show(I18n.GetString("CTLC_ENTERED_1292"), I18n.GetString("CTLC_ROUNDIN_1293"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            nRemainder = CInt(udSeasonAdjust.Value Mod 10)
                            If nRemainder > 0 Then
                                If nRemainder >= 5 Then
                                    nNew = nNew + 10
                                End If
                            End If
                        End If
                    End If

                    Me.Controller.SeasonAdjust = nNew

                    ' Writes the rounded value back to the spin box only when rounding changed it.
                    If udSeasonAdjust.Value <> nNew Then
                        udSeasonAdjust.Text = CStr(nNew)
                    End If

                    Me.Controller.RunEmulator(True)
                    _syncSettingChanged = True
                    Me.Controller.CallForRefreshGUI()
                    _syncSettingChanged = False

                    RaiseEvent GlobalSeasonAdjustChanged(Me)
                End If
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the format caption in step with the display format chosen inside the station delay
    ''' input.
    ''' </summary>
    Private Sub CtlStationDelayInput2_TimeSpanFormatChanged(ByVal _format As ctlStationDelayInput.TimeSpanFormat_e) Handles CtlStationDelayInput2.TimeSpanFormatChanged
        Try
            Select Case _format
                Case ctlStationDelayInput.TimeSpanFormat_e.HHMMSS_e
                    lblTimeFormat.Text = I18n.GetString("CTLC_HHMMSS_1294")
                Case ctlStationDelayInput.TimeSpanFormat_e.HHMM_e
                    lblTimeFormat.Text = I18n.GetString("CTLC_HHMM_1295")
                Case ctlStationDelayInput.TimeSpanFormat_e.MMSS_e
                    lblTimeFormat.Text = I18n.GetString("CTLC_MMSS_1284")
            End Select
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Moving focus to the Smartstack stations box checks the Smartstack radio button. Its
    ''' CheckedChanged handler then switches the controller's mode, if _loaded is True.
    ''' </summary>
    Private Sub udSmartstack_GotFocus(ByVal a As Object, ByVal b As EventArgs) Handles udSmartstack.GotFocus
        Try
            'Check the ACC mode, as someone is spinning on the survice/smartstack programmable stations
            If Not accModeSmartstack.Checked Then
                accModeSmartstack.Checked = True
            End If

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the Smartstack box: focusing the SSG mode box selects the SSG mode through its
    ''' CheckedChanged handler. There is no Try here, so exceptions from that handler propagate.
    ''' </summary>
    Private Sub udSmartstackssg_GotFocus(ByVal a As Object, ByVal b As EventArgs) Handles udSmartstackssg.GotFocus
        If Not accModeSmartstackSSG.Checked Then
            accModeSmartstackSSG.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' There is no _loaded or Nothing check here, so every ValueChanged from the delay input writes
    ''' to the controller; a missing controller throws into the exception handler. CType from Double
    ''' rounds to the nearest whole second, so 00:01:30 stores 90.
    ''' </summary>
    Private Sub CtlStationDelayInput2_ValueChanged() Handles CtlStationDelayInput2.ValueChanged
        Try
            Controller.ValveDelay = CType(Me.CtlStationDelayInput2.Value.TotalSeconds, Integer)
            Controller.RunEmulator(True)

            _syncSettingChanged = True
            Controller.CallForRefreshGUI()
            RaiseEvent StationDelayValueChanged(Me)
            _syncSettingChanged = False
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    'Get Status for a Controller
    Private Sub GetControllerStatus()
        Try
            If TypeOf Me.Controller Is ACCController Then
                Dim ca As New GenericCommManager.mdlDeclarations.CommAction
                ca.DevRef = Me.Controller
                ca.DevType = GenericCommManager.mdlDeclarations.DeviceType_e.ACC
                ca.Action = CommActionType_e.GetControllerStatus 'actually, just get device status
                Me.Controller.Site.System.ComMGR.ActiveCommand = ca
                Me.Controller.Site.System.ComMGR.ExecuteCommCommand()
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

  
    ''' <summary>
    ''' Builds the same kind of command as GetControllerStatus, but for ResetSyncFlag, and also
    ''' carries the ACC site's port settings from IMMSTools.
    ''' </summary>
    Private Sub ResetSyncFlags()
        Try
            If (TypeOf Me.Controller Is ACCController) = True Then
                Dim ca As New GenericCommManager.mdlDeclarations.CommAction
                ca.DevRef = Me.Controller
                ca.DevType = DeviceType_e.ACC
                ca.Action = CommActionType_e.ResetSyncFlag
                ca.PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(Me.Controller)
                Me.Controller.Site.System.ComMGR.ActiveCommand = ca
                Me.Controller.Site.System.ComMGR.ExecuteCommCommand()

            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' TypeOf on Nothing gives False, so the body is skipped when no controller is assigned. Each
    ''' accepted change re-runs the emulator and passes through RaiseControllerModeChanged.
    ''' </summary>
    Private Sub udSmartstack_ValueChanged(ByVal a As Object, ByVal b As EventArgs) Handles udSmartstack.ValueChanged
        Try
            If TypeOf (Me.Controller) Is ACCController Then
                If _loaded = True Then

                    CType(Me.Controller, ACCController).SmartStackProgrammableStations = CInt(udSmartstack.Value)
                    Controller.RunEmulator(True)

                    _syncSettingChanged = True
                    Controller.CallForRefreshGUI()
                    RaiseControllerModeChanged()
                    _syncSettingChanged = False
                End If
            End If

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try

    End Sub

    Private Sub udSmartstackssg_ValueChanged(ByVal a As Object, ByVal b As EventArgs) Handles udSmartstackssg.ValueChanged
        Try
            'UD.Value will return back as a decimal
            If (Me.Controller Is Nothing = False AndAlso TypeOf Me.Controller Is ACCController = True) Then

                If _loaded = True Then
                    ' The Decimal spin value becomes the SSG mode number. Any mode other than
                    ' Overlap also turns off the overlap setting of ProgramsList(5), as in the SSG
                    ' radio handler.
                    CType(Me.Controller, ACCController).SmartstackSSGMode = CInt(udSmartstackssg.Value)
                    'Set the status of the Linear Prorate if necessary
                    'This should be the only place that this is bumped up to "ssg" or overlap
                    If CType(Me.Controller, ACCController).SmartstackSSGMode <> ControllerEmulation.ACCSmartstackSSGMode_e.Overlap Then
                        'Set the programs lin prorate to false
                        CType(Me.Controller, ACCController).ProgramsList(5).ProgramStackOverlapSetting = ControllerEmulation.ProgramStackOverlapSetting.Off
                    End If


                    Controller.RunEmulator(True)
                    _syncSettingChanged = True
                    Controller.CallForRefreshGUI()

                    ' Raised directly, so unlike RaiseControllerModeChanged there is no
                    ' ProgramBase.CallForRefreshGUI call here.
                    RaiseEvent ControllerModeChanged(Me)
                    _syncSettingChanged = False
                End If
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' For any BController, the value is floored to a multiple of 10 on validation; for example, 47
    ''' becomes 40. This applies even to types whose range steps by 1. The event is never cancelled,
    ''' and any exception, including one from the range check, is discarded without going to the
    ''' handler. When the floored value differs, the new Value raises ValueChanged again.
    ''' </summary>
    Private Sub udSeasonAdjust_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles udSeasonAdjust.Validating
        Try

            'UD.Value will return back as a decimal
            If (Me.Controller Is Nothing = False AndAlso TypeOf Me.Controller Is BController = True) Then
                Try
                    'the numeric upDown, when set to Me.DecimalPlaces = 0, will round a decimal number to the nearest
                    'integer, in this case having it round the season adjust value to the nearest 10, we don't want that
                    Me.udSeasonAdjust.Value = (Me.udSeasonAdjust.Value \ 10) * 10

                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub udSeasonAdjust_KeyDown(ByVal a As Object, ByVal b As System.Windows.Forms.KeyEventArgs) Handles udSeasonAdjust.KeyDown
        If b.KeyCode = Keys.Enter Then
            Try
                udSeasonAdjust.ToString()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reassigns the same device to CtlCommEnabled1 only when the event's sender is the object it
    ''' currently shows, so that control's SelectedObject setter runs again for its own device.
    ''' </summary>
    Private Sub _controller_CommEnablementChanged(ByVal sender As Object) Handles _controller.CommEnablementChanged
        Try
            If sender Is CtlCommEnabled1.SelectedObject Then
                CtlCommEnabled1.SelectedObject = CType(sender, ISystemDevice)
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raised through the controller's CallForRefreshGUI. Each edit handler sets
    ''' _syncSettingChanged around that call, so the panel is not repopulated in the middle of an
    ''' edit. Populate marshals itself to the UI thread if the event arrives on another thread.
    ''' </summary>
    Private Sub _controller_RefreshGui() Handles _controller.RefreshGui
        Try
            If Not _syncSettingChanged Then
                Populate()
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnGetStatus_Click(ByVal a As Object, ByVal b As EventArgs) Handles btnGetStatus.Click
        Try
            GetControllerStatus()
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The brackets let the keyword CType be used as a variable name. The value passed to
    ''' GetSiteCount is 1 for an ACCController and 2 otherwise, and the dialog opens only when more
    ''' than one such site exists. The dialog is modal, so its RefreshTreeView flag is read after it
    ''' closes. With no controller assigned, the site lookup throws into the exception handler.
    ''' </summary>
    Private Sub btnChangeSite_Click(ByVal a As Object, ByVal b As EventArgs) Handles btnChangeSite.Click
        Try
            Dim [ctype] As Integer
            If TypeOf (_controller) Is ACCController Then
                [ctype] = 1
            Else
                [ctype] = 2
            End If

            If _controller.Site.System.GetSiteCount([ctype]) > 1 Then
                Dim cps As frmChangeControllerParentSite
                cps = New frmChangeControllerParentSite()
                cps.Controller = Controller
                cps.StartPosition = FormStartPosition.CenterParent
                cps.Populate()
                cps.ShowDialog()

                If cps.RefreshTreeView Then
                    'Tell the GUI to repopulate the tree view
                    RaiseEvent RefreshTreeView(Me, _controller)
                End If
            Else
                MessageBox.Show(I18n.GetString("CTLC_YOUMUST_1296"), I18n.GetString("CTLC_CHANGES_1288"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region "New"
    ''' <summary>
    ''' InitializeComponent must run first so that the labels and tooltips exist before
    ''' ApplyLanguages sets their text.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            ApplyLanguages()
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' Holding exactly Ctrl, with no other modifier, and confirming resets sync flags on every
    ''' ACCController of the controller's site. A plain click resets only this controller, and only
    ''' if it is an ACCController. Unlike the ResetSyncFlags method above, this calls the shared
    ''' ACCController.ResetSyncFlags directly.
    ''' </summary>
    Private Sub btnResetFlags_Click(ByVal a As Object, ByVal b As EventArgs) Handles btnResetFlags.Click
        Try
            If ModifierKeys = Keys.Control Then
                If MessageBox.Show("Do you want to reset sync on all controllers on this site?", "Reset Sync", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    Dim ch As ControllerBase
                    For Each ch In Controller.Site.SiteControllers
                        If TypeOf (ch) Is ACCController Then
                            ACCController.ResetSyncFlags(CType(ch, ACCController))
                        End If
                    Next
                End If
            Else
                If (Me.Controller Is Nothing = False AndAlso TypeOf Me.Controller Is ACCController) = True Then
                    ACCController.ResetSyncFlags(CType(Me.Controller, ACCController))
                End If
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

#End Region

End Class
