' Case-insensitive string comparison applies throughout this file. The user control shows the
' header of a controller: name, model, station count, season adjust, station delay and, for
' ACCController, the operating mode and true station count. Assigning Controller sets the numeric
' limits, toggles the ACC-only widgets and calls Populate, which copies controller values into the
' controls. Change handlers write user edits back to the controller, run its emulator and ask it
' to refresh the GUI. They act only after _blnHaveInitPopulate is set, so values written by
' Populate itself are not echoed back.
Option Compare Text

Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports IMSCore.IMMSTools
Imports L337Toolkit
Imports GenericCommManager.I18n
Imports GenericCommManager.mdlDeclarations
Imports ControllerEmulation

<Serializable()> _
Public Class ctlProgramHeader

    ''' <summary>
    ''' Declared WithEvents so that RefreshGui below follows whichever controller is assigned;
    ''' replacing the reference moves the event hookup to the new object.
    ''' </summary>
    Private WithEvents _controller As ControllerBase
    ''' <summary>
    ''' Marked NonSerialized so the handler is left out when the control is serialized; almost every
    ''' method here passes its exceptions to it.
    ''' </summary>
    <NonSerialized()> Private myExceptionHandler As New UnexpectedExceptionHandler("ctlProgramHeader")
    ''' <summary>
    ''' False while Populate or the Controller setter is filling the controls. Every change handler
    ''' checks it, so programmatic value changes neither write to the controller nor start the
    ''' emulator.
    ''' </summary>
    Private _blnHaveInitPopulate As Boolean = False

    ''' <summary>
    ''' Set only around Controller.CallForRefreshGUI in the change handlers. While it is True,
    ''' RefreshGui skips Populate, so a refresh raised at that moment leaves the controls showing
    ''' what the user just entered.
    ''' </summary>
    Private IgnoreRunEmulator As Boolean = False
    Public Event TriggerEmulator(ByVal ctlr As ControllerBase)
    Public Event ControllerModeChanged(ByVal sender As Object)
    Public Event GlobalSeasonAdjustChanged(ByVal sender As Object)
    Public Event SmartStackValueChanged(ByVal sender As Object)

    ''' <summary>
    ''' Lets RefreshGui marshal Populate onto the control's UI thread through Invoke.
    ''' </summary>
    Public Delegate Sub PopulateDelegate()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The designer runs first so the child controls exist before the Controller setter writes to
    ''' them.
    ''' </summary>
    Public Sub New(ByVal ctlr As ControllerBase)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Controller = ctlr
    End Sub

#Region "Properties"

    Public Property Controller() As ControllerBase
        Get
            Return _controller
        End Get
        Set(ByVal Value As ControllerBase)
            ' The field is stored before the Nothing check, so assigning Nothing clears the
            ' controller without touching the controls.
            _controller = Value
            If Value Is Nothing Then Exit Property
            Loaded = False
            ' Limits must be in place before Populate assigns udSeasonAdjust.Value, because a
            ' NumericUpDown rejects values outside Minimum..Maximum. For example, an ICC
            ' controller's value of 100 fits the 10..150 range.
            SetupNUDsLimits()
            Try
                Me.ctlStationDelayInput1.Controller = Value
                ' ACC controllers show the true count panel and spacer labels and hide the station
                ' delay input and its format label. All other controllers get the reverse.
                If TypeOf Value Is ACCController Then
                    Me.pnlTrueCount.Visible = True
                    Me.lblStationDelay.Visible = False
                    Me.ctlStationDelayInput1.Visible = False
                    Me.lblTimeFormat.Visible = False
                    Me.lblspl1.Visible = True
                    Me.lblspl2.Visible = True
                    Me.lblspl3.Visible = True
                    Me.lblspl4.Visible = True
                    Me.lblspl5.Visible = True
                Else
                    Me.pnlTrueCount.Visible = False
                    Me.lblspl1.Visible = False
                    Me.lblspl2.Visible = False
                    Me.lblspl3.Visible = False
                    Me.lblspl4.Visible = False
                    Me.lblspl5.Visible = False
                    Me.lblStationDelay.Visible = True
                    Me.ctlStationDelayInput1.Visible = True
                    Me.lblTimeFormat.Visible = True
                End If
                Call Populate()
                ' Populate handles its own exceptions, so Loaded ends up True even if a populate
                ' step failed part way.
                Loaded = True
            Catch ex As Exception
                myExceptionHandler.HandleException(ex, True)
            End Try
        End Set
    End Property

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' The ACCController test comes first, so an ACC controller never reaches the BController
    ''' branch. Controllers of neither type keep the box's current limits.
    ''' </summary>
    Private Sub SetupNUDs()
        Try
            If Not Controller Is Nothing Then
                If TypeOf Controller Is ACCController Then
                    Me.udSeasonAdjust.DecimalPlaces = 0
                    Me.udSeasonAdjust.Minimum = 0
                    Me.udSeasonAdjust.Maximum = 300
                    Me.udSeasonAdjust.Increment = 1
                ElseIf TypeOf Controller Is BController Then
                    ' ICC, PROC and SRC take 10..150 in steps of 10. ACC and
                    ' all other B types take 0..300 in steps of 1.
                    If Controller.ControllerType = ControllerType_e.ICC Then
                        Me.udSeasonAdjust.DecimalPlaces = 0
                        Me.udSeasonAdjust.Minimum = 10
                        Me.udSeasonAdjust.Maximum = 150
                        Me.udSeasonAdjust.Increment = 10
                    ElseIf Controller.ControllerType = ControllerType_e.PROC Then
                        Me.udSeasonAdjust.DecimalPlaces = 0
                        Me.udSeasonAdjust.Minimum = 10
                        Me.udSeasonAdjust.Maximum = 150
                        Me.udSeasonAdjust.Increment = 10
                    ElseIf Controller.ControllerType = ControllerType_e.SRC Then
                        Me.udSeasonAdjust.DecimalPlaces = 0
                        Me.udSeasonAdjust.Minimum = 10
                        Me.udSeasonAdjust.Maximum = 150
                        Me.udSeasonAdjust.Increment = 10
                        ' Setting Value here happens while Loaded is False, so
                        ' udSeasonAdjust_ValueChanged does not write 100 back to the controller.
                        Me.udSeasonAdjust.Value = 100
                    Else ' SWITCH_4 and everything else default to ACC construct
                        Me.udSeasonAdjust.DecimalPlaces = 0
                        Me.udSeasonAdjust.Minimum = 0
                        Me.udSeasonAdjust.Maximum = 300
                        Me.udSeasonAdjust.Increment = 1
                    End If
                End If
            End If

        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SetupTimingNUDs()
        Try
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing without a controller; otherwise the season adjust limits are configured by
    ''' SetupNUDs.
    ''' </summary>
    Private Sub SetupNUDsLimits()
        Try
            If Not Controller Is Nothing Then
                SetupNUDs()
                SetupTimingNUDs()
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Shares its backing field with the loaded flag that Populate clears and sets, so either path
    ''' controls whether the change handlers respond.
    ''' </summary>
    Public Property Loaded() As Boolean
        Get
            Return _blnHaveInitPopulate
        End Get
        Set(ByVal Value As Boolean)
            _blnHaveInitPopulate = Value
        End Set
    End Property
    ''' <summary>
    ''' Refreshes the program views through ProgramBase.CallForRefreshGUI. It only does so for an
    ''' ACC controller after population is complete, which keeps mode and smart stack edits from
    ''' triggering it during a fill.
    ''' </summary>
    Private Sub RefreshChild()
        Try
            If Not Controller Is Nothing AndAlso _
               TypeOf Controller Is ACCController AndAlso _
               _blnHaveInitPopulate Then

                Dim P As ProgramBase = Controller.ProgramsList.Item(0)

                ProgramBase.CallForRefreshGUI()
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Populate GUI"

    ''' <summary>
    ''' Fills the controls in order: name and season adjust, then model, station count and delay,
    ''' then the ACC mode panel or its cleared form, and finally enabled states. Change handlers
    ''' fire during this and see the flag as False.
    ''' </summary>
    Public Sub Populate()
        Try
            ' If any step throws, the flag stays False and the change handlers remain inactive
            ' until a later Populate succeeds.
            _blnHaveInitPopulate = False
            If Not Controller Is Nothing Then
                PopulateControllerName()
                PopulateControllerModel()
                ' Only ACC controllers get mode radios and smart stack values; for any other type
                ' the mode panel is hidden and its header text emptied.
                If TypeOf Controller Is ACCController Then

                    PopulateControllerModeRadioButtons()
                    SetUpModePanel()

                Else
                    ClearUpModePanel()

                End If
                EnableHeadingControls()
                _blnHaveInitPopulate = True
            End If

        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub PopulateControllerName()
        Try
            If Not Controller Is Nothing Then
                Me.txtControllerModel.Visible = True
                Me.txtControllerModel.ReadOnly = True
                Me.txtControllerName.Text = Controller.ControllerName
                Me.txtControllerName.ReadOnly = True
                Me.txtStationCount.Text = CStr(Controller.GetStationCount())
                Me.txtStationCount.ReadOnly = True
                ' Goes through the NumericUpDown's range check. A value outside the limits set by
                ' SetupNUDs throws, and the exception is passed to the handler.
                Me.udSeasonAdjust.Value = Controller.SeasonAdjust
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub PopulateControllerModel()
        Try
            If Not Controller Is Nothing Then
                ' The enum value of ControllerType is turned into display text by GetNameFromType
                ' for the read-only model box.
                Dim ctlType As String = GetNameFromType(GetType(ControllerType_e), Controller.ControllerType)
                Me.txtControllerModel.Text = ctlType
                Me.txtStationCount.Text = CStr(Controller.GetStationCount())
                ' ValveDelay is read as whole seconds. For example, 90 becomes TimeSpan 00:01:30
                ' in the delay input.
                Me.ctlStationDelayInput1.Value = New TimeSpan(0, 0, Controller.ValveDelay)
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub PopulateControllerModeRadioButtons()
        Try
            If Not Controller Is Nothing Then
                ' A ControllerMode other than the three listed leaves every radio as it was. The
                ' two numeric boxes and the true count label are still refreshed.
                If TypeOf Controller Is ACCController Then

                    ' controller mode
                    Select Case CType(Controller, ACCController).ControllerMode
                        Case ControllerEmulation.ControllerMode_e.Conventional
                            accModeConventional.Checked = True
                        Case ControllerEmulation.ControllerMode_e.SmartStacking
                            accModeSmartstack.Checked = True
                        Case ControllerEmulation.ControllerMode_e.SmartStackingWithDependency
                            accModeSmartstackSSG.Checked = True
                    End Select
                    udSmartstack.Value = CType(Controller, ACCController).SmartStackProgrammableStations
                    udSmartstackssg.Value = CType(Controller, ACCController).SmartstackSSGMode
                    'true count is found from the programs controller owns
                    lblTrueCountValue.Text = CType(Controller, ACCController).TrueStationSize
                End If
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ClearUpModePanel()
        lblBottomHeader.Text = ""
        accModeConventional.Visible = False
        accModeSmartstack.Visible = False
        accModeSmartstackSSG.Visible = False
        udSmartstack.Visible = False
        udSmartstackssg.Visible = False

    End Sub
    Private Sub SetUpModePanel()
        ' The header text is fetched by resource key through GetString.
        lblBottomHeader.Text = GetString("CTLP_ACCMODE_1577")
        accModeConventional.Visible = True
        accModeSmartstack.Visible = True
        accModeSmartstackSSG.Visible = True
        udSmartstack.Visible = True
        udSmartstackssg.Visible = True
    End Sub

#End Region

#Region "Populate_ControllerModeChanged"

    ''' <summary>
    ''' Radio CheckedChanged fires both when a button is checked and when it is unchecked. The
    ''' Checked test means only the newly selected mode is written.
    ''' </summary>
    Private Sub accModeConventional_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles accModeConventional.CheckedChanged
        Try
            If Not Controller Is Nothing AndAlso _
               TypeOf Controller Is ACCController AndAlso _
               Me.accModeConventional.Checked AndAlso _
               _blnHaveInitPopulate Then
                CType(Controller, ACCController).ControllerMode = ControllerEmulation.ControllerMode_e.Conventional

                ' The mode is stored before RunEmulator so the emulator runs with the new mode.
                ' The controller refresh and the program refresh then run with IgnoreRunEmulator
                ' held True.
                Controller.RunEmulator(True)
                IgnoreRunEmulator = True
                Controller.CallForRefreshGUI()
                RefreshChild()
                IgnoreRunEmulator = False
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub accModeSmartstack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles accModeSmartstack.CheckedChanged
        Try
            If Not Controller Is Nothing AndAlso _
               TypeOf Controller Is ACCController AndAlso _
               Me.accModeSmartstack.Checked AndAlso _
               _blnHaveInitPopulate Then
                CType(Controller, ACCController).ControllerMode = ControllerEmulation.ControllerMode_e.SmartStacking

                Controller.RunEmulator(True)
                IgnoreRunEmulator = True
                Controller.CallForRefreshGUI()
                RefreshChild()

                IgnoreRunEmulator = False
            End If
            ' This runs whether the button was checked or unchecked. So switching from smart
            ' stacking to conventional also raises ControllerModeChanged, from this handler as the
            ' button clears; the conventional handler itself raises nothing.
            If _blnHaveInitPopulate Then
                RaiseEvent ControllerModeChanged(Me)
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub accModeSmartstackSSG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles accModeSmartstackSSG.CheckedChanged
        Try
            If Not Controller Is Nothing AndAlso _
               TypeOf Controller Is ACCController AndAlso _
               Me.accModeSmartstackSSG.Checked AndAlso _
               _blnHaveInitPopulate Then
                CType(Controller, ACCController).ControllerMode = ControllerEmulation.ControllerMode_e.SmartStackingWithDependency

                Controller.RunEmulator(True)
                IgnoreRunEmulator = True
                Controller.CallForRefreshGUI()
                RefreshChild()

                IgnoreRunEmulator = False
            End If
            If _blnHaveInitPopulate Then
                RaiseEvent ControllerModeChanged(Me)
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Only acts once population is complete. For BController types the entered value is truncated
    ''' to tens before it is stored, and SRC returns without storing.
    ''' </summary>
    Private Sub udSeasonAdjust_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udSeasonAdjust.ValueChanged
        Try
            If _blnHaveInitPopulate Then
                Dim value As Integer = Convert.ToInt32(Me.udSeasonAdjust.Value)
                If Not Controller Is Nothing Then
                    If TypeOf Controller Is BController Then
                        If Controller.ControllerType = ControllerType_e.SRC Then Exit Sub

                        ' Integer division truncates to a multiple of 10, e.g. 147 \ 10 * 10 =
                        ' 140. SRC returns above without writing, and
                        ' EnableHeadingControls disables the box for that type.
                        value = CInt(value \ 10) * 10
                    End If
                    ' The controller is written before the box is corrected. For example, typing
                    ' 147 on a B controller stores 140, then sets the box text to 140 because 147
                    ' differs.
                    Controller.SeasonAdjust = value
                    If Me.udSeasonAdjust.Value <> value Then
                        Me.udSeasonAdjust.Text = CStr(value)
                    End If
                    ' The emulator runs after the new season adjust is stored, with the
                    ' self-refresh suppressed by IgnoreRunEmulator.
                    Controller.RunEmulator(True)
                    IgnoreRunEmulator = True
                    Controller.CallForRefreshGUI()
                    IgnoreRunEmulator = False
                End If
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "Time Format Changed"

    ''' <summary>
    ''' Sets the format hint next to the delay input; any format not listed leaves the label text
    ''' unchanged.
    ''' </summary>
    Private Sub ctlStationDelayInput1_TimeSpanFormatChanged(ByVal FormatType As ctlStationDelayInput.TimeSpanFormat_e) Handles ctlStationDelayInput1.TimeSpanFormatChanged
        Select Case FormatType
            Case ctlStationDelayInput.TimeSpanFormat_e.HHMMSS_e
                Me.lblTimeFormat.Text = GetString("CTLC_HHMMSS_1294")
            Case ctlStationDelayInput.TimeSpanFormat_e.HHMM_e
                Me.lblTimeFormat.Text = GetString("CTLC_HHMM_1295")
            Case ctlStationDelayInput.TimeSpanFormat_e.MMSS_e
                Me.lblTimeFormat.Text = GetString("CTLC_MMSS_1284")
            Case Else
        End Select

    End Sub

#End Region

#Region "Radio Button Checked"

    ''' <summary>
    ''' Entering the smart stack count box selects its mode radio. Through
    ''' accModeSmartstack_CheckedChanged, that switches the controller mode once population is
    ''' complete.
    ''' </summary>
    Private Sub accSmartstack_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles udSmartstack.GotFocus
        Try
            If Not Me.accModeSmartstack.Checked Then Me.accModeSmartstack.Checked = True
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub accSmartstackssg_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles udSmartstackssg.GotFocus
        ' Same for the SSG box: focusing it selects the SSG radio, whose handler changes the mode.
        If Not Me.accModeSmartstackSSG.Checked Then Me.accModeSmartstackSSG.Checked = True
    End Sub

#End Region

#Region "Control Value Changed or Validating"

    ''' <summary>
    ''' Converts the delay back to whole seconds, so 00:01:30 stores 90. Then it runs the emulator
    ''' and refreshes with the self-refresh suppressed.
    ''' </summary>
    Private Sub ctlStationDelayInput1_ValueChanged() Handles ctlStationDelayInput1.ValueChanged
        Try
            Controller.ValveDelay = CInt(ctlStationDelayInput1.Value.TotalSeconds)
            Controller.RunEmulator(True)
            IgnoreRunEmulator = True
            Controller.CallForRefreshGUI()
            IgnoreRunEmulator = False
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub udSmartstack_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udSmartstack.ValueChanged
        Try
            If TypeOf Controller Is ACCController Then
                ' The station count is written on every value change, even during Populate. Only
                ' the emulator run and the refresh wait for population to complete.
                CType(Controller, ACCController).SmartStackProgrammableStations = Convert.ToInt32(Me.udSmartstack.Value)
                If _blnHaveInitPopulate Then
                    Controller.RunEmulator(True)
                    IgnoreRunEmulator = True
                    Controller.CallForRefreshGUI()
                    ' now need to refresh child portion of GUI
                    RefreshChild()
                    IgnoreRunEmulator = False
                End If
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udSmartstackssg_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udSmartstackssg.ValueChanged
        Try
            If TypeOf Controller Is ACCController AndAlso _blnHaveInitPopulate Then
                ' The decimal box value goes through Byte to the SSG mode enum. A value outside
                ' 0..255 makes Convert.ToByte throw, and the exception is passed to the handler.
                CType(Controller, ACCController).SmartstackSSGMode = CType(Convert.ToByte(Me.udSmartstackssg.Value), ACCSmartstackSSGMode_e)
                Controller.RunEmulator(True)
                IgnoreRunEmulator = True
                Controller.CallForRefreshGUI()
                ' now need to refresh child portion of GUI
                RefreshChild()
                IgnoreRunEmulator = False
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udSeasonAdjust_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles udSeasonAdjust.Validating
        Try
            If Not Me.Controller Is Nothing AndAlso TypeOf Me.Controller Is BController Then
                Try
                    ' When focus leaves the box, any BController value is truncated to tens. For
                    ' example, 155 becomes 150, and on a 0..300 range 7 becomes 0. The new Value
                    ' passes through udSeasonAdjust_ValueChanged like any other change.
                    Me.udSeasonAdjust.Value = CDec(CLng(Me.udSeasonAdjust.Value) \ 10 * 10)
                Catch mbEx As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub udSeasonAdjust_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles udSeasonAdjust.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Me.udSeasonAdjust.ToString()
            Catch mbEx As Exception
            End Try
        End If
    End Sub
#End Region

#Region "Helper Methods"

    ''' <summary>
    ''' Handles the controller's RefreshGui event. Unless a change handler set IgnoreRunEmulator, it
    ''' repopulates all controls, calling Invoke when the event arrives on a thread other than the
    ''' control's UI thread.
    ''' </summary>
    Private Sub RefreshGui() Handles _controller.RefreshGui
        Try
            If Not IgnoreRunEmulator Then
                If Me.InvokeRequired Then
                    Me.Invoke(New PopulateDelegate(AddressOf Populate))
                Else
                    Populate()
                End If
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Get_ControllerModeSSG_States"

    Private Sub PopulateCommAction()
        Try
            If TypeOf Controller Is ACCController Then

                ' The request carries the controller itself as DevRef, typed as an ACC device,
                ' with the GET_MODE_SSG_STATES action.
                Dim CommAC As New CommAction
                CommAC.DevRef = Controller
                CommAC.DevType = DeviceType_e.ACC

                CommAC.Action = CommActionType_e.GET_MODE_SSG_STATES
                ' The command must be assigned as ActiveCommand before ExecuteCommCommand runs it.
                ' Populate then reloads the controls from the controller's values.
                Controller.Site.System.ComMGR.ActiveCommand = CommAC
                Controller.Site.System.ComMGR.ExecuteCommCommand()
                Populate()
            End If
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnGetStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetStatus.Click
        Try
            Call PopulateCommAction()

        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Public General Utilities "

    ' 20080717 add ability to enable/disable heading controls
    Private Sub EnableHeadingControls()
        ' For BController types, SRC disables both the season adjust box and the delay input, and
        ' every other type enables both. Controllers that are not BController skip to the end.
        Try
            If Controller Is Nothing Then Exit Sub
            If TypeOf Controller Is BController Then
                Select Case Controller.ControllerType
                    Case ControllerType_e.ICC
                        Me.udSeasonAdjust.Enabled = True
                        Me.ctlStationDelayInput1.Enabled = True
                    Case ControllerType_e.PROC
                        Me.udSeasonAdjust.Enabled = True
                        Me.ctlStationDelayInput1.Enabled = True
                    Case ControllerType_e.SRC
                        Me.udSeasonAdjust.Enabled = False
                        Me.ctlStationDelayInput1.Enabled = False
                    Case Else
                        Me.udSeasonAdjust.Enabled = True
                        Me.ctlStationDelayInput1.Enabled = True
                End Select
                Exit Sub
            End If
            ' Controllers outside BController keep season adjust editable but always have the
            ' station delay input disabled.
            Me.udSeasonAdjust.Enabled = True
            Me.ctlStationDelayInput1.Enabled = False
        Catch ex As Exception
            myExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    Private Sub ctlProgramHeader_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
    End Sub

End Class
