' Shows a controller's ET and rain settings in a user control and writes user edits back to that
' controller. Populate is the hub. It reads the controller and picks inch or millimetre display
' from the site's water flow unit. It then sets the assignment and lock state against the
' controller's ET source. Populate is re-run after the lock toggle, the use-parent box, the ET
' sources dialog and the controller's refresh events. It holds _firstLoad True while it fills the
' controls, so the change handlers, which convert millimetres back to inches and write to the
' controller, ignore its own assignments. Edits that affect the rest of the program end by raising
' UpdateUI, and ET retrieval is handed to the comm manager as a CommAction.
Imports System.Text
Imports GenericCommManager.I18n
Imports GenericCommManager
Imports IMSCore.CoreFramework
Imports IMSCore.CoreFramework.ControllerBase
Imports ControllerEmulation
Imports System.ComponentModel
Imports MapComponentsInitializer
Imports L337Toolkit

Partial Public Class ctlETandRainValues
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' True only while Populate fills the controls; the ValueChanged and CheckedChanged handlers
    ''' exit while it is set, so Populate's own assignments are not written back to the controller
    ''' and raise no prompt.
    ''' </summary>
    Private _firstLoad As Boolean

    Private exHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlETandRainValues")

    ''' <summary>
    ''' Started at the end of each Populate unless a run is already in progress; progress reporting
    ''' is switched on in the constructor.
    ''' </summary>
    Private WithEvents _ETDataworker As New BackgroundWorker
    ''' <summary>
    ''' Holds the ET sources dialog only while ShowETSources shows it; it is disposed as soon as
    ''' ShowDialog returns.
    ''' </summary>
    Private f_ETFrm As frmETSources

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        Try
            ' The up-downs hold display units, so this caps them at the millimetre equivalent of 5
            ' inches. The two one-shot extra boxes keep this cap in both unit systems, while
            ' Populate later narrows ud24ManualETRate to one inch or its millimetre equivalent.
            ud24ManualETRate.Maximum = InchesToMillimeters(5)
            udExtraETToApplyOnce.Maximum = InchesToMillimeters(5)
            udExtraRainToApplyOnce.Maximum = InchesToMillimeters(5)

            ' With Step 25, four steps take the bar from 0 to 100.
            ProgressBar1.Maximum = 100
            ProgressBar1.Minimum = 0
            ProgressBar1.Step = 25
            ' Without this, BackgroundWorker throws when the worker calls ReportProgress.
            _ETDataworker.WorkerReportsProgress = True
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try

    End Sub

    Public Sub Populate()

        Try
            ' When called off the UI thread, the call is re-run on the control's thread and this
            ' pass returns; the Finally below still runs for this pass.
            If InvokeRequired Then
                Invoke(New MethodInvoker(AddressOf Populate))
                Return
            End If

            ' Set before any control is touched and cleared in the Finally, so every exit,
            ' including the early Returns and exceptions, leaves the handlers active again.
            _firstLoad = True

            lblModeMessage.Text = ""
            If _controller Is Nothing Then Return

            ' For a BController these three toolbar tools are disabled; ShowETReports also returns
            ' early for that type.
            If TypeOf (_controller) Is BController Then

                UltraToolbarsManager1.Toolbars(0).Tools("StationActivity").SharedProps.Enabled = False
                UltraToolbarsManager1.Toolbars(0).Tools("ETReports").SharedProps.Enabled = False
                UltraToolbarsManager1.Toolbars(0).Tools("ManualIrrigationOptions").SharedProps.Enabled = False

            Else
                UltraToolbarsManager1.Toolbars(0).Tools("StationActivity").SharedProps.Enabled = True
                UltraToolbarsManager1.Toolbars(0).Tools("ETReports").SharedProps.Enabled = True
                UltraToolbarsManager1.Toolbars(0).Tools("ManualIrrigationOptions").SharedProps.Enabled = True
            End If


            ' Minimum and Value are zeroed before the unit-dependent Maximum is set below, so the
            ' rate boxes start from 0 whatever range the previous unit system left.
            ud24ManualETRate.Minimum = 0
            ud24ManualETRate.Value = 0
            udMinRate.Minimum = 0
            udMinRate.Value = 0
            udMaxRate.Minimum = 0
            udMaxRate.Value = 0

            ' Controller values are kept in inches, since the change handlers convert millimetres
            ' back. divisor therefore stays 1 for inch display and becomes millimetres per inch
            ' otherwise; despite its name it multiplies.
            Dim divisor As Double = 1
            Dim unit As String
            Dim rateUnit As String


            ' Any flow unit other than Gallons selects metric display. Example: a stored 24-hour
            ' rate of 0.2 shows as 0.2 times InchesToMillimeters(1), rounded to two places,
            ' followed by the mm/day label.
            If _controller.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons Then

                divisor = InchesToMillimeters(1)
                unit = I18n.GetString("CTLE_MM_1410")
                rateUnit = I18n.GetString("CTLE_MMDAY_1411")

                ' The rate boxes take up to one inch per day or its millimetre equivalent. A
                ' stored rate above that cannot be assigned to Value below; NumericUpDown rejects
                ' it and the fill ends in the Catch.
                ud24ManualETRate.Maximum = InchesToMillimeters(1)
                udMinRate.Maximum = InchesToMillimeters(1)
                udMaxRate.Maximum = InchesToMillimeters(1)

            Else
                ud24ManualETRate.Maximum = 1
                udMinRate.Maximum = 1
                udMaxRate.Maximum = 1

                unit = I18n.GetString("CTLE_IN_1412")
                rateUnit = I18n.GetString("CTLE_INDAY_1413")
            End If


            ' Converted first, then rounded to two decimals, then the unit label is appended.
            lblLastETAccumulationValue.Text = Math.Round(_controller.ETandRainRetrievalPoint.LastETAccumulation * divisor, 2) & " " & unit

            tbarLblAssignment.TextImageRelation = TextImageRelation.ImageBeforeText

            ' Times not after the fixed cutoff count as never retrieved and show the not-available
            ' text.
            If _controller.ETandRainRetrievalPoint.RetrievalTime > DateValue("2000-01-01 00:00:00") Then
                lblLastRetrievalValue.Text = _controller.ETandRainRetrievalPoint.RetrievalTime
            Else
                lblLastRetrievalValue.Text = I18n.GetString("FRMS_NA_2234")
            End If

            ud24ManualETRate.Value = Math.Round(_controller.ETRate24Hour * divisor, 2)

            lblETCoastValue.Text = Math.Round(_controller.ETCoast * divisor, 2)


            udMinRate.Value = Math.Round(_controller.ETRateMin * divisor, 2)
            udMaxRate.Value = Math.Round(_controller.ETRateMax * divisor, 2)


            txtBoxDepletion.Text = _controller.AllowableDepletionPercentage

            chkUseParent.Checked = _controller.LockWithETSource
            chkEnforceMinMax.Checked = _controller.ETRateMinMaxEnforced

            chkSepETLog.Checked = _controller.HasSeparateDebugFile

            ' Disabled by default; only the Calculated-mode branch further down enables the
            ' min/max panel.
            pnlETMinMax.Enabled = False

            ' With no ET source the controller is shown as unassigned, and its mode options stay
            ' editable.
            If _controller.ETSource Is Nothing Then
                pnlModeOpts.Enabled = True
                chkUseParent.Visible = False
                tbarLblAssignment.Image = Nothing
                tbarBtnLock.Visible = False
                tbarLblAssignment.Text = I18n.GetString("CTLE_ETNOTAS_1414")
                tbarLblLockStatus.Text = ""
                tbarLblLockStatus.ForeColor = Color.Red
                tbarBtnLock.Image = ImageList1.Images(0)
                lblAssignmentMessage.Text = I18n.GetString("CTLE_THISCON_1415")
            Else
                ' From here the controller has a source: either it is the source itself, or it
                ' depends on one and the lock decides whether the mode is inherited.
                lblModeMessage.Text = String.Format(I18n.GetString("CTLE_MODE_1416"), _controller.ETSource.ETMode.ToString)

                ' A controller that is its own source has no parent to lock to, so the lock button
                ' and the use-parent box are hidden.
                If _controller.IsETSource = True Then
                    tbarLblAssignment.Text = I18n.GetString("CTLE_ETSOURC_1417")
                    tbarLblAssignment.Image = ImageList1.Images(2)
                    tbarBtnLock.Visible = False
                    chkUseParent.Visible = False
                    tbarLblLockStatus.Text = ""
                    lblAssignmentMessage.Text = I18n.GetString("CTLE_DEPENDE_1418")
                    pnlModeOpts.Enabled = True
                Else

                    If _controller.ETSource IsNot Nothing Then
                        tbarBtnLock.Visible = True
                        chkUseParent.Visible = True
                        tbarLblAssignment.Text = I18n.GetString("CTLE_ETDEPEN_1419")
                        tbarLblAssignment.Image = ImageList1.Images(3)
                        tbarLblAssignment.TextImageRelation = TextImageRelation.ImageBeforeText
                        ' Locked dependents copy the source's ET mode into the controller and
                        ' cannot change it locally.
                        If _controller.LockWithETSource = True Then
                            tbarLblLockStatus.Text = I18n.GetString("CTLE_LOCKED_1420")
                            tbarLblLockStatus.ForeColor = Color.Red
                            tbarBtnLock.Image = ImageList1.Images(0)
                            lblAssignmentMessage.Text = I18n.GetString("CTLE_USEPARE_1421")
                            pnlModeOpts.Enabled = False
                            If _controller.ETSource IsNot Nothing Then
                                ' This writes to the controller during display, so the radio
                                ' buttons set further down show the inherited mode.
                                _controller.ETMode = _controller.ETSource.ETMode
                            End If

                        Else
                            tbarLblLockStatus.Text = I18n.GetString("CTLE_UNLOCKE_1422")
                            tbarLblLockStatus.ForeColor = Color.Black
                            tbarBtnLock.Image = ImageList1.Images(1)

                            If _controller.ETSource IsNot Nothing Then
                                ' An unlocked dependent whose source is Manual is forced to Manual
                                ' too, and its mode panel is disabled; with a Calculated source
                                ' the local mode may be chosen.
                                If _controller.ETSource.ETMode = SharedLib.ETMode.Manual Then
                                    _controller.ETMode = SharedLib.ETMode.Manual
                                    pnlModeOpts.Enabled = False
                                    lblModeMessage.Text = String.Format(I18n.GetString("CTLE_MODERES_1423"), _controller.ETSource.ETMode.ToString)
                                    lblAssignmentMessage.Text = I18n.GetString("CTLE_USELOCA_1424")
                                Else
                                    lblAssignmentMessage.Text = I18n.GetString("CTLE_USEPARE_1421")
                                    pnlModeOpts.Enabled = True
                                End If
                            Else
                                lblAssignmentMessage.Text = ""
                            End If
                        End If

                    Else
                        pnlModeOpts.Enabled = True
                        chkUseParent.Visible = False
                        tbarLblAssignment.Image = Nothing
                        tbarBtnLock.Visible = False
                        tbarLblAssignment.Text = I18n.GetString("CTLE_ETNOTAS_1414")
                        tbarLblLockStatus.Text = ""
                        tbarLblLockStatus.ForeColor = Color.Red
                        tbarBtnLock.Image = ImageList1.Images(0)
                        lblAssignmentMessage.Text = I18n.GetString("CTLE_THISCON_1415")
                    End If

                End If


            End If

            ' Radio buttons are set while _firstLoad is True, so optManual_CheckedChanged shows no
            ' prompt and neither handler writes the mode back.
            If _controller.ETSource IsNot Nothing Then
                pnlManualETandRain.Enabled = True
                pnlValues.Enabled = True
                UltraToolbarsManager1.Toolbars(0).Tools("GetETRain").SharedProps.Enabled = True

                If _controller.ETMode = SharedLib.ETMode.Calculated Then
                    optAuto.Checked = True
                    optManual.Checked = False

                    pnlETMinMax.Enabled = True
                    udMinRate.Value = Math.Round(_controller.ETRateMin * divisor, 2)
                    udMaxRate.Value = Math.Round(_controller.ETRateMax * divisor, 2)

                Else
                    optAuto.Checked = False
                    optManual.Checked = True
                End If

            Else
                ' Without a source, ET values and retrieval are disabled and both mode options are
                ' cleared.
                pnlManualETandRain.Enabled = False
                pnlValues.Enabled = False
                UltraToolbarsManager1.Toolbars(0).Tools("GetETRain").SharedProps.Enabled = False
                lblAssignmentMessage.Text = I18n.GetString("CTLE_THISCON_1425")
                optAuto.Checked = False
                optManual.Checked = False
            End If


            ' RunWorkerAsync throws on a busy BackgroundWorker, so a Populate during a run skips
            ' starting another.
            If _ETDataworker.IsBusy = False Then

                _ETDataworker.RunWorkerAsync()
            End If

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        Finally
            _firstLoad = False
        End Try

    End Sub

    ''' <summary>
    ''' Pushes the current ET into the controller's cycle-and-soak and program settings, runs the
    ''' emulator, then tells listeners through UpdateUI; with no controller nothing happens.
    ''' </summary>
    Private Sub ApplyETToController()
        Try
            If _controller Is Nothing = False Then
                UpdateControllerCycleAndSoakForET(Controller)
                UpdateControllerProgramsForET(Controller)
                Controller.RunEmulator(True)
                RaiseEvent UpdateUI(Me)
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a GetETAndRain comm action for the current controller, typed by whether it is a
    ''' BController, and hands it to the comm manager. With no _priam the action is built but never
    ''' run; completion arrives through _priam_CommFinished.
    ''' </summary>
    Private Sub RetrieveETAndRain()
        Try
            Dim action As New CommAction
            action.DevRef = Controller
            If TypeOf (Controller) Is BController Then
                action.DevType = DeviceType_e.BController
            Else
                action.DevType = DeviceType_e.ACCController
            End If
            action.Action = CommActionType_e.GetETAndRain
            action.SwitchToHomeScreen = False
            If _priam IsNot Nothing Then
                ' Port settings are looked up for this controller right before the command becomes
                ' active and is executed.
                action.PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(Controller)
                _priam.ComMGR.ActiveCommand = action
                _priam.ComMGR.ExecuteCommCommand()
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises UpdateUI when the comm manager finishes; any exception from listeners is swallowed
    ''' here and never reaches exHandler.
    ''' </summary>
    Private Sub _priam_CommFinished(ByVal sender As Object) Handles _priam.CommFinished
        Try
            RaiseEvent UpdateUI(Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Gallons sites store the box value unchanged; other sites convert the millimetre value back
    ''' to inches, undoing the divisor Populate applied.
    ''' </summary>
    Private Sub ud24ManualETRate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ud24ManualETRate.ValueChanged
        Try
            If _controller Is Nothing = False Then
                ' Populate assigns Value itself; without this exit the rounded display value would
                ' be written back to the controller.
                If _firstLoad Then
                    Exit Sub
                End If
                If _controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
                    Me.Controller.ETRate24Hour = Convert.ToDouble(ud24ManualETRate.Value)

                Else
                    Me.Controller.ETRate24Hour = MillimetersToInches(Convert.ToDouble(ud24ManualETRate.Value))
                End If

            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checking optAuto selects Calculated mode and unchecking it selects Manual. The message then
    ''' shows the ET source's mode, not the controller's own.
    ''' </summary>
    Private Sub optAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAuto.CheckedChanged
        Try
            If _controller Is Nothing = False Then

                If _firstLoad Then
                    Exit Sub
                End If
                If optAuto.Checked Then
                    _controller.ETMode = SharedLib.ETMode.Calculated
                Else
                    _controller.ETMode = SharedLib.ETMode.Manual
                End If
                lblModeMessage.Text = String.Format(I18n.GetString("CTLE_MODE_1416"), _controller.ETSource.ETMode.ToString)
            End If

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Switching to Manual needs confirmation. Declining re-checks optAuto, whose handler then sets
    ''' Calculated, and exits without updating the message here.
    ''' </summary>
    Private Sub optManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optManual.CheckedChanged
        Try
            If _controller Is Nothing = False Then
                If _firstLoad Then
                    Exit Sub
                End If
                If optManual.Checked Then
                    Dim result As DialogResult = MessageBox.Show(I18n.GetString("CTLE_AREYOUS_1426"), I18n.GetString("CTLE_ETMODES_1427"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If result = DialogResult.Yes Then
                        _controller.ETMode = SharedLib.ETMode.Manual
                    Else
                        optAuto.Checked = True
                        Exit Sub
                    End If

                Else
                    _controller.ETMode = SharedLib.ETMode.Calculated
                End If
                lblModeMessage.Text = String.Format(I18n.GetString("CTLE_MODE_1416"), _controller.ETSource.ETMode.ToString)
            End If


        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub btnApplyETRate_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try


        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the ET reports modally, with the controller passed in Tag; BController returns early,
    ''' matching the tool Populate disables for it.
    ''' </summary>
    Private Sub ShowETReports()

        Try
            If Controller Is Nothing Then Return
            If TypeOf (Controller) Is BController Then

                Return
            End If



            Dim etf As New frmETReports
            etf.Tag = Controller
            etf.StartPosition = FormStartPosition.CenterScreen
            etf.Size = New Size(1024, 768)
            etf.ShowDialog()
            Try
                If etf IsNot Nothing Then
                    ' ShowDialog does not dispose the form on close, so it is disposed here; a
                    ' failure while disposing is ignored.
                    etf.Dispose()
                End If
            Catch ex As Exception

            End Try


        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Opens the ET sources dialog with _priam as its system object. Afterwards Populate re-reads
    ''' the assignment, which the dialog may have changed, and UpdateUI tells listeners.
    ''' </summary>
    Private Sub ShowETSources()
        Try
            f_ETFrm = New frmETSources
            f_ETFrm.StartPosition = FormStartPosition.CenterScreen

            f_ETFrm.SystemObject = _priam

            f_ETFrm.ShowDialog()
            f_ETFrm.Dispose()
            Populate()
            RaiseEvent UpdateUI(Me)

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Flips LockWithETSource only for a dependent controller; an ET source has nothing to lock to
    ''' and is left alone. Populate then updates chkUseParent while _firstLoad is set, so
    ''' chkUseParent_CheckedChanged does not flip the lock back.
    ''' </summary>
    Private Sub tbarBtnLock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbarBtnLock.Click

        Try
            If Controller Is Nothing = False Then
                If Controller.IsETSource = False Then
                    If Controller.LockWithETSource = True Then
                        Controller.LockWithETSource = False
                    Else
                        Controller.LockWithETSource = True
                    End If
                    Populate()
                End If
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps LockWithETSource equal to the check box, then redraws; the _firstLoad exit stops the
    ''' re-entry when Populate itself sets Checked.
    ''' </summary>
    Private Sub chkUseParent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseParent.CheckedChanged
        Try
            If _firstLoad Then
                Exit Sub
            End If
            If chkUseParent.Checked = True Then

                If Controller Is Nothing = False Then
                    Controller.LockWithETSource = True
                End If
            Else
                If Controller Is Nothing = False Then
                    Controller.LockWithETSource = False
                End If
            End If
            Populate()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Both unit changes and general refreshes from the controller redraw the whole control;
    ''' Populate moves to the UI thread when needed.
    ''' </summary>
    Private Sub ctlETandRainValues_RefreshGui() Handles _controller.RefreshGuiForUnitsChange, _controller.RefreshGui
        Try
            Populate()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a one-time extra ET, converted to inches as in ud24ManualETRate_ValueChanged, and
    ''' clears the box. It then updates programs before cycle and soak, the reverse of the order in
    ''' ApplyETToController, and raises UpdateUI.
    ''' </summary>
    Private Sub btnApplyExtraET_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApplyExtraET.Click
        Try
            If _controller Is Nothing = False Then
                If _controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then

                    _controller.ETExtra = Convert.ToDouble(udExtraETToApplyOnce.Value)
                Else
                    _controller.ETExtra = MillimetersToInches(Convert.ToDouble(udExtraETToApplyOnce.Value))
                End If


                udExtraETToApplyOnce.Value = 0

                UpdateControllerProgramsForET(_controller)
                UpdateControllerCycleAndSoakForET(_controller)

                RaiseEvent UpdateUI(Me)
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as btnApplyExtraET_Click, but for one-time extra rainfall.
    ''' </summary>
    Private Sub btnApplyExtraRain_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApplyExtraRain.Click
        Try
            If _controller Is Nothing = False Then
                If _controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
                    _controller.RainfallExtra = Convert.ToDouble(udExtraRainToApplyOnce.Value)

                Else
                    _controller.RainfallExtra = MillimetersToInches(Convert.ToDouble(udExtraRainToApplyOnce.Value))
                End If
                udExtraRainToApplyOnce.Value = 0

                UpdateControllerProgramsForET(_controller)
                UpdateControllerCycleAndSoakForET(_controller)

                RaiseEvent UpdateUI(Me)
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' Only the latest station log window is referenced; opening another disposes the previous one.
    ''' </summary>
    Private WithEvents _frmStationLogs As frmStationLogItems

    ''' <summary>
    ''' The window is shown modelessly, so it stays open beside this control and is disposed only
    ''' when the next call replaces it. Errors while disposing the old window are ignored.
    ''' </summary>
    Private Sub ShowStationLog()
        Try
            If _frmStationLogs Is Nothing = False Then
                Try
                    _frmStationLogs.Dispose()

                Catch ex As Exception

                End Try

            End If
            _frmStationLogs = New frmStationLogItems
            _frmStationLogs.SystemObject = Me.Controller.Site.System
            _frmStationLogs.StartPosition = FormStartPosition.CenterParent
            _frmStationLogs.SelectedController = Me.Controller

            _frmStationLogs.Show()


        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Arrow keys step the allowable depletion by 5 within 15 to 70 and wrap at the ends; Return
    ''' clamps whatever was typed. Every handled key stores the value in the controller and, through
    ''' the Finally, raises UpdateUI, even on the early Exit Sub paths.
    ''' </summary>
    Private Sub txtBoxDepletion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBoxDepletion.KeyDown
        Dim blnVal As Boolean
        Try
            Dim txtBox As TextBox = CType(sender, TextBox)

            If e.KeyCode = Keys.Up Then

                blnVal = True
                ' Val reads leading digits and gives 0 for text with none, and assigning its
                ' Double to Integer rounds halves to even, so 42.5 becomes 42. Up from 68 gives
                ' 73, which is clamped to 70; up from 70 wraps to 15.
                Dim intVal As Integer = Val(txtBox.Text)
                If intVal >= 70 Then
                    intVal = 15
                    txtBoxDepletion.Text = intVal
                    Controller.AllowableDepletionPercentage = intVal
                    Exit Sub
                End If
                intVal += 5
                If intVal > 70 Then intVal = 70
                If intVal < 15 Then intVal = 15
                txtBoxDepletion.Text = intVal
                Controller.AllowableDepletionPercentage = intVal
            ElseIf e.KeyCode = Keys.Down Then

                blnVal = True
                ' Down from 17 gives 12, which is clamped to 15; down from 15 or less wraps to 70,
                ' so text reading 0 jumps to 70.
                Dim intVal As Integer = Val(txtBox.Text)
                If intVal <= 15 Then
                    intVal = 70
                    txtBoxDepletion.Text = intVal
                    Controller.AllowableDepletionPercentage = intVal
                    Exit Sub
                End If
                intVal -= 5
                If intVal > 70 Then intVal = 70
                If intVal < 15 Then intVal = 15
                txtBoxDepletion.Text = intVal
                Controller.AllowableDepletionPercentage = intVal
            ElseIf e.KeyCode = Keys.Return Then
                blnVal = True
                ' Return only clamps: 90 becomes 70 and 3 becomes 15. The text is then selected,
                ' so the next entry replaces it.
                Dim intVal As Integer = Val(txtBox.Text)

                If intVal > 70 Then intVal = 70
                If intVal < 15 Then intVal = 15
                txtBoxDepletion.Text = intVal
                Controller.AllowableDepletionPercentage = intVal
                txtBoxDepletion.SelectAll()
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        Finally
            If blnVal Then
                RaiseEvent UpdateUI(Me)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Non-numeric text is refused with a message, and e.Cancel keeps focus in the box; numeric
    ''' text is clamped to 15 to 70 and stored.
    ''' </summary>
    Private Sub txtBoxDepletion_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBoxDepletion.Validating
        Try

            Dim txtBox As TextBox = CType(sender, TextBox)
            Dim txt As String = txtBox.Text
            If IsNumeric(txt) = False Then
                MessageBox.Show(I18n.GetString("CTLE_PLEASEE_1429"), I18n.GetString("CTLE_DEPLETI_1430"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtBoxDepletion.SelectAll()
                e.Cancel = True
                Exit Sub
            End If

            Dim intVal As Integer = Val(txt)

            If intVal > 70 Then intVal = 70
            If intVal < 15 Then intVal = 15

            txtBoxDepletion.Text = intVal
            Controller.AllowableDepletionPercentage = intVal

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when Validating did not cancel, so listeners are told after the value has been
    ''' accepted.
    ''' </summary>
    Private Sub txtBoxDepletion_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBoxDepletion.Validated
        Try


            RaiseEvent UpdateUI(Me)
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Leave fires before Validating, so non-numeric text is left untouched here for Validating to
    ''' report. Numeric text is clamped and stored at once, and Validating then repeats the same
    ''' clamp.
    ''' </summary>
    Private Sub txtBoxDepletion_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBoxDepletion.Leave
        Try
            Dim txtBox As TextBox = CType(sender, TextBox)
            Dim txt As String = txtBox.Text
            If IsNumeric(txt) = False Then
                Exit Sub
            End If

            Dim intVal As Integer = Val(txt)


            If intVal > 70 Then intVal = 70
            If intVal < 15 Then intVal = 15
            txtBoxDepletion.Text = intVal
            Controller.AllowableDepletionPercentage = intVal
            RaiseEvent UpdateUI(Me)

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Filters typed characters only; pasted text bypasses KeyPress and is caught by the IsNumeric
    ''' tests in Validating and Leave.
    ''' </summary>
    Private Sub txtBoxDepletion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBoxDepletion.KeyPress
        Try


            ' Only characters that IsNumeric accepts, and Backspace, reach the box. Every other
            ' keystroke is discarded.
            If IsNumeric(e.KeyChar) = False AndAlso e.KeyChar <> ControlChars.Back Then

                e.Handled = True
            End If


        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try


    End Sub


End Class
