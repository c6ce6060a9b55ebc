' Shows and edits one Sensor's settings: its model, its response, a startup delay and an interrupt
' period, where 70 is shown as the localized manual text. Assigning SensorData stores the sensor
' and calls RefreshData. RefreshData rebuilds both lists, selects the entries that match the
' sensor, and turns the dependent controls on or off. Combo choices, arrow keys, the two scroll
' controls and text validation all write back into the same Sensor object. The model and response
' handlers then call RefreshData again, so the display always follows the stored values. Option
' Compare Text makes every string comparison with = and Select Case ignore case.
Option Compare Text
Option Explicit On

Imports IMSCore
Imports IMSCore.CoreFramework
Imports RenvaVio.IMMSControlsSupport
Imports GenericCommManager
Imports L337Toolkit

Public Class ctlSensorSettings

    ''' <summary>
    ''' Every handler in this control catches its exceptions and passes them here instead of letting
    ''' them reach the caller.
    ''' </summary>
    Private ucExceptionHandler As New UnexpectedExceptionHandler("ctlSensorSettings")
    ''' <summary>
    ''' Shared state for every handler: RefreshData reads it and the event handlers write into it.
    ''' It stays Nothing until SensorData is assigned, and the handlers that use it do not check for
    ''' that.
    ''' </summary>
    Private ucSensorData As Sensor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        fillComboBoxes()

        Try
            ' Double buffering together with user painting reduces flicker while the themed
            ' controls repaint.
            Me.SetStyle( _
            ControlStyles.AllPaintingInWmPaint _
            Or ControlStyles.UserPaint _
            Or ControlStyles.OptimizedDoubleBuffer, True)

            Me.UpdateStyles()

            Dim ctlTemp As Control
            ' Only direct children are themed here; controls nested inside containers are left to
            ' ApplyControlTheme, if it handles them.
            For Each ctlTemp In Me.Controls
                Call ApplyControlTheme(ctlTemp)
            Next
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

#Region "Init"
    ''' <summary>
    ''' Builds both lists in the order Enum.GetValues returns, which is sorted by underlying value.
    ''' RefreshData relies on a list position being equal to the enum's integer value.
    ''' </summary>
    Private Sub fillComboBoxes()

        Try


            Dim ltypeName As String
            Dim SM_values() As IMMSEnums.SensorTypes_e = CType([Enum].GetValues(GetType(IMMSEnums.SensorTypes_e)), IMMSEnums.SensorTypes_e())
            Dim SR_values() As IMMSEnums.SensorResponse_e = CType([Enum].GetValues(GetType(IMMSEnums.SensorResponse_e)), IMMSEnums.SensorResponse_e())

            cboSensorModel.Items.Clear()
            cboSensorResponse.Items.Clear()

            Dim ist As IMMSEnums.SensorTypes_e
            Dim Ir As IMMSEnums.SensorResponse_e
            For Each ist In SM_values
                Dim item As New SensorModelComboItem(ist)
                Dim txt As String = String.Empty

                ' Each enum value is matched through its combo item's English ToString and shown
                ' as localized text. An unmatched model value still adds an empty string, so later
                ' positions stay aligned with the enum.
                If (item.ToString = "None") Then
                    txt = I18n.GetString("CTLP_NONE_2072")
                ElseIf (item.ToString = "Rain Clik") Then
                    txt = I18n.GetString("CTLS_RAINCLI_1662")
                ElseIf (item.ToString = "Freeze Clik") Then
                    txt = I18n.GetString("CTLS_FREEZEC_2153")
                ElseIf (item.ToString = "Wind Clik") Then
                    txt = I18n.GetString("CTLS_WINDCLI_2154")
                ElseIf (item.ToString = "MWS") Then
                    txt = I18n.GetString("MDLS_MWS_1157")
                ElseIf (item.ToString = "Flow Clik") Then
                    txt = I18n.GetString("CTLS_FLOWCLI_2155")
                End If

                cboSensorModel.Items.Add(txt)

            Next
            For Each Ir In SR_values
                Dim item As New SensorResponseComboItem(Ir)

                ' ltypeName is declared outside the loop, so it keeps its text from the previous
                ' pass when a response value matches none of these.
                If (item.ToString = "Report-Only") Then
                    ltypeName = I18n.GetString("CTLS_REPORTO_2156")
                ElseIf (item.ToString = "Shutdown-Controller") Then
                    ltypeName = I18n.GetString("CTLS_SHUTDOW_2157")
                ElseIf (item.ToString = "Shutdown-Site") Then
                    ltypeName = I18n.GetString("CTLS_SHUTDOW_2158")
                End If
                cboSensorResponse.Items.Add(ltypeName)

            Next

        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    Private Delegate Sub RefreshDataDelegate()


    ''' <summary>
    ''' Reloads the lists and the enabled state from ucSensorData. The setter and both combo
    ''' handlers call it after every change.
    ''' </summary>
    Private Sub RefreshData()
        Try
            'Make a delegate call if we need to marshall to the proper thread to perform this UI update
            If Me.InvokeRequired Then
                Dim influx As RefreshDataDelegate = AddressOf Me.RefreshData
                Me.Invoke(influx)
            Else
                If ucSensorData Is Nothing Then Exit Sub

                ' Rebuilding the lists restores any response entry removed by an earlier refresh
                ' before the selection is made again.
                fillComboBoxes()

                ' Casting to Integer treats the enum value as a list index. For example, a
                ' SensorType of 4 selects the fifth entry, the one added for MWS.
                Me.cboSensorModel.SelectedIndex = CType(ucSensorData.SensorType, Integer)

                ' The Tag keeps the raw number because the text may show the manual label instead.
                ' ProgramSetSensorShutdownTime steps from the Tag.
                txtInterruptPeriod.Tag = ucSensorData.SensorShutdownTime
                Me.txtStartupDelay.Text = ucSensorData.SensorTriggerDelay

                ' 70 is shown as the localized manual text. Any other value is shown as the number
                ' itself.
                Select Case ucSensorData.SensorShutdownTime
                    Case 70
                        txtInterruptPeriod.Text = I18n.GetString("CTLS_MANUAL_1661")
                    Case Else
                        Me.txtInterruptPeriod.Text = ucSensorData.SensorShutdownTime
                End Select

                Me.cboSensorResponse.SelectedIndex = CType(ucSensorData.SensorResponse, Integer)

                'Disabled by default, and ...
                Me.lblStartupDelay.Enabled = False
                Me.txtStartupDelay.Enabled = False

                Me.lblInterruptPeriod.Enabled = False
                Me.txtInterruptPeriod.Enabled = False

                Me.CtlCustomVScroll1.Enabled = False
                Me.CtlCustomVScroll2.Enabled = False

                'Determine whether we should enable lable/textbox
                Dim sModel As String = CStr(cboSensorModel.SelectedItem)
                ' Model None disables the response list. Rain Clik and Freeze Clik enable only the
                ' response. Every other model also enables the delay and period boxes and their
                ' scroll controls.
                Select Case sModel.ToString
                    Case I18n.GetString("CTLP_NONE_2072")
                        Me.lblSensorResponse.Enabled = False
                        Me.cboSensorResponse.Enabled = False
                    Case Else
                        Me.lblSensorResponse.Enabled = True
                        Me.cboSensorResponse.Enabled = True
                        Select Case sModel.ToString
                            Case I18n.GetString("CTLS_RAINCLI_1662"), I18n.GetString("CTLS_FREEZEC_2153")
                                'Nothing
                            Case Else
                                Me.lblStartupDelay.Enabled = True
                                Me.txtStartupDelay.Enabled = True

                                Me.lblInterruptPeriod.Enabled = True
                                Me.txtInterruptPeriod.Enabled = True

                                Me.CtlCustomVScroll1.Enabled = True
                                Me.CtlCustomVScroll2.Enabled = True
                        End Select
                End Select


                'Remove the "shutdown site" from the response list if not a BC
                If ucSensorData.Controller IsNot Nothing AndAlso TypeOf (ucSensorData.Controller) Is BController AndAlso ucSensorData.Controller.LocalID <> 1 Then
                    Dim idx As Integer = Me.cboSensorResponse.FindString(I18n.GetString("CTLS_SHUTDOW_2158"))
                    If idx <> -1 Then
                        cboSensorResponse.Items.RemoveAt(idx)
                    End If
                End If

            End If
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

#End Region

#Region "Public interface"

    ''' <summary>
    ''' Assigning a sensor refreshes the whole control at once. Assigning Nothing stores it, and
    ''' RefreshData then returns without touching the controls.
    ''' </summary>
    Public Property SensorData() As Sensor
        Get
            Return ucSensorData
        End Get
        Set(ByVal Value As Sensor)
            ucSensorData = Value
            Call RefreshData()
        End Set
    End Property

    Public Property Title() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal Value As String)
            lblTitle.Text = Value
        End Set
    End Property

#End Region

#Region "Events"
    ''' <summary>
    ''' Maps the chosen localized text to a SensorType number from 0 to 5. Text that matches none of
    ''' the earlier keys falls through to 5.
    ''' </summary>
    Private Sub cboSensorModel_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSensorModel.SelectionChangeCommitted
        Try
            If (Me.cboSensorModel.SelectedItem Is Nothing) Then Exit Sub
            Dim value As String = CStr(Me.cboSensorModel.SelectedItem)
            If (value.ToString = I18n.GetString("CTLP_NONE_2072")) Then
                ' None keeps the current response and exits after a refresh that disables the
                ' response list.
                Me.ucSensorData.SensorType = 0
                Call RefreshData()
                Exit Sub
            ElseIf (value.ToString = I18n.GetString("CTLS_RAINCLI_1662")) Then
                Me.ucSensorData.SensorType = 1
            ElseIf (value.ToString = I18n.GetString("CTLS_FREEZEC_2153")) Then
                Me.ucSensorData.SensorType = 2
            ElseIf (value.ToString = I18n.GetString("CTLS_WINDCLI_2154")) Then
                Me.ucSensorData.SensorType = 3
                ' Wind, MWS and the fallback type reset both the delay and the shutdown time to 0.
                ' Rain and Freeze keep their stored timings.
                Me.ucSensorData.SensorTriggerDelay = 0
                Me.ucSensorData.SensorShutdownTime = 0
            ElseIf (value.ToString = I18n.GetString("MDLS_MWS_1157")) Then
                Me.ucSensorData.SensorType = 4
                Me.ucSensorData.SensorTriggerDelay = 0
                Me.ucSensorData.SensorShutdownTime = 0
            Else
                Me.ucSensorData.SensorType = 5
                Me.ucSensorData.SensorTriggerDelay = 0
                Me.ucSensorData.SensorShutdownTime = 0
            End If
            ' Every model except None resets the response to 2, the value the response handler
            ' stores for the Shutdown-Site entry.
            Me.ucSensorData.SensorResponse = 2
            Call RefreshData()
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    Private Sub cboSensorResponse_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSensorResponse.SelectionChangeCommitted
        Try
            If (cboSensorResponse.SelectedItem Is Nothing) Then Exit Sub
            Dim value As String = cboSensorResponse.SelectedItem
            ' The localized entries map to Report-Only = 0, Shutdown-Controller = 1 and
            ' Shutdown-Site = 2. Any other text leaves the response unchanged but still refreshes.
            If (value.ToString = I18n.GetString("CTLS_REPORTO_2156")) Then
                Me.ucSensorData.SensorResponse = 0
                Call RefreshData()
                Exit Sub
            ElseIf (value.ToString = I18n.GetString("CTLS_SHUTDOW_2158")) Then
                Me.ucSensorData.SensorResponse = 2
            ElseIf (value.ToString = I18n.GetString("CTLS_SHUTDOW_2157")) Then
                Me.ucSensorData.SensorResponse = 1
            End If
            Call RefreshData()
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    ''' <summary>
    ''' Up and Down arrows step the interrupt period through the same ladder the scroll control
    ''' uses.
    ''' </summary>
    Private Sub txtInterruptPeriod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInterruptPeriod.KeyDown
        Try
            If e.KeyCode = Keys.Up Then
                Call ProgramSetSensorShutdownTime(1)
            ElseIf e.KeyCode = Keys.Down Then
                Call ProgramSetSensorShutdownTime(-1)
            End If
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    Private Sub txtInterruptPeriod_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInterruptPeriod.Validated
        Try
            ' A hidden page is not the one the user is in (Mono validates it on a form's close).
            If Not Me.Visible Then Exit Sub
            Dim ibox As TextBox = CType(sender, TextBox)
            ' The Validating handler runs first and has already rewritten the text to a value on
            ' the ladder, or to the manual label. This handler only stores it. Empty text stores
            ' 0.
            If ibox.Text.Length > 0 Then
                If Not IsNumeric(ibox.Text) Then
                    If String.Compare(ibox.Text, I18n.GetString("CTLS_MANUAL_1661"), True) = 0 Then
                        ucSensorData.SensorShutdownTime = 70
                    Else
                        ucSensorData.SensorShutdownTime = Val(ibox.Text)
                    End If
                Else
                    ucSensorData.SensorShutdownTime = Val(ibox.Text)
                End If
            Else
                ucSensorData.SensorShutdownTime = 0
            End If
            ' The Tag is refreshed so that the next arrow or scroll step starts from the value
            ' just typed.
            txtInterruptPeriod.Tag = CStr(ucSensorData.SensorShutdownTime)
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    Private Sub txtStartupDelay_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStartupDelay.KeyDown
        Try
            If e.KeyCode = Keys.Up Then
                Call ProgramSetSensorTriggerDelay(1)
            ElseIf e.KeyCode = Keys.Down Then
                Call ProgramSetSensorTriggerDelay(-1)
            End If
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    Private Sub txtStartupDelay_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartupDelay.Validated
        Try
            ' A hidden page is not the one the user is in (Mono validates it on a form's close).
            If Not Me.Visible Then Exit Sub
            Dim ibox As TextBox = CType(sender, TextBox)
            ' Val reads the leading number and ignores any trailing text. Validating has already
            ' snapped the value before it is stored here.
            ucSensorData.SensorTriggerDelay = Val(ibox.Text)
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

#End Region

#Region "Programmatic set"

    ''' <summary>
    ''' Wraps rather than clamps: 71 becomes 0 and -1 becomes 70. The display, the Tag and the
    ''' sensor are then all updated together. It goes through the SensorData property, so a sensor
    ''' must already be assigned.
    ''' </summary>
    Public Sub SetSensorInterruptPeriod(ByVal iNewValue As Integer)
        Try
            If iNewValue > 70 Then
                iNewValue = 0
            End If
            If iNewValue < 0 Then
                iNewValue = 70
            End If
            If iNewValue = 70 Then
                txtInterruptPeriod.Text = I18n.GetString("CTLS_MANUAL_1661")
            Else
                txtInterruptPeriod.Text = CStr(iNewValue)
            End If
            txtInterruptPeriod.Tag = CStr(iNewValue)
            SensorData.SensorShutdownTime = iNewValue
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps in the same way on 0 to 300, for example 301 becomes 0. Unlike the stepping method
    ''' below, it does not snap the value to any ladder.
    ''' </summary>
    Public Sub SetSensorTriggerDelay(ByVal iNewValue As Integer)
        Try
            If iNewValue > 300 Then
                iNewValue = 0
            End If
            If iNewValue < 0 Then
                iNewValue = 300
            End If
            txtStartupDelay.Text = CStr(iNewValue)
            SensorData.SensorTriggerDelay = iNewValue
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    Public Sub ProgramSetSensorTriggerDelay(ByVal iDir As Integer)
        Try
            Dim iNewValue As Integer
            ' Steps by 20 from the displayed text, then wraps past either end. The step for 0
            ' going down is -20, which wraps to 300.
            iNewValue = Val(txtStartupDelay.Text) + (iDir * 20)
            If iNewValue > 300 Then
                iNewValue = 0
            End If
            If iNewValue < 0 Then
                iNewValue = 300
            End If
            ' Some values are skipped so stepping visits only 0, 20, 40, 60, 80, 120, 140, 160 and
            ' 300. For example, 80 up gives 100, which becomes 120. 160 up gives 180, which
            ' becomes 300. 300 down gives 280, which becomes 160.
            Select Case iNewValue
                Case 100
                    If iDir = 1 Then
                        iNewValue = 120
                    Else
                        iNewValue = 80
                    End If
                Case 180
                    iNewValue = 300
                Case 280
                    iNewValue = 160
            End Select
            txtStartupDelay.Text = CStr(iNewValue)
            SensorData.SensorTriggerDelay = iNewValue
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    Public Sub ProgramSetSensorShutdownTime(ByVal iDir As Integer)
        Try
            ' The Tag is read because the text may hold the manual label rather than a number.
            Dim lnewval As Integer = Val(txtInterruptPeriod.Tag)
            Dim change As Integer
            ' The ladder is 0, 2, 5, 10, then steps of 10 up to 70. Going up: 0 to 2, 2 to 5, 5 to
            ' 10, 10 to 20. Going down: 10 to 5, 5 to 2, 2 to 0, and 20 to 10 through the default
            ' case.
            Select Case lnewval
                Case 0
                    change = (2 * iDir)
                Case 2
                    If (iDir = 1) Then
                        change = 3
                    Else
                        'iDir is -1
                        change = -2
                    End If
                Case 5
                    If (iDir = 1) Then
                        change = 5
                    Else
                        'iDir is -1
                        change = -3
                    End If
                Case 10
                    If (iDir = 1) Then
                        change = 10
                    Else
                        'iDir is -1
                        change = -5
                    End If
                Case Else
                    change = (10 * iDir)
            End Select
            lnewval += change

            ' Stepping up from 70 gives 80, which wraps to 0. Stepping down from 0 gives -2, which
            ' wraps to 70, shown as manual.
            If lnewval > 70 Then
                lnewval = 0
            End If
            If lnewval < 0 Then
                lnewval = 70
            End If
            If lnewval = 70 Then
                txtInterruptPeriod.Text = I18n.GetString("CTLS_MANUAL_1661")
            Else
                txtInterruptPeriod.Text = CStr(lnewval)
            End If

            txtInterruptPeriod.Tag = CStr(lnewval)
            SensorData.SensorShutdownTime = lnewval

        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

#End Region

#Region "Validation"

    ''' <summary>
    ''' Snaps typed text onto the ladder and only rewrites the text. The Validated handler stores it
    ''' afterwards. 1 becomes 0, 3 becomes 2, 4 becomes 5, values over 70 become 0, and 6 to 69
    ''' round down to tens, so 37 becomes 30 and 8 becomes 0. Text that is neither a number nor the
    ''' manual label becomes 0.
    ''' </summary>
    Private Sub txtInterruptPeriod_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtInterruptPeriod.Validating
        Try
            Dim ibox As TextBox = CType(sender, TextBox)
            Dim iValue As Integer
            If ibox.Text.Length > 0 Then
                If Not IsNumeric(ibox.Text) Then
                    If String.Compare(ibox.Text, I18n.GetString("CTLS_MANUAL_1661"), True) = 0 Then
                        iValue = 70
                    Else
                        iValue = 0
                    End If
                Else
                    iValue = Val(ibox.Text)
                    If iValue <= 5 Then
                        If iValue <= 2 Then
                            If iValue = 1 Then
                                iValue = 0
                            End If
                        ElseIf iValue <> 5 Then
                            If iValue = 3 Then
                                iValue = 2
                            Else
                                iValue = 5
                            End If

                        End If
                    ElseIf iValue > 70 Then
                        iValue = 0
                    Else
                        If iValue = 70 Then
                            'nothing
                        Else
                            iValue = ((iValue \ 10) * 10)
                        End If

                    End If
                End If
            Else
                iValue = 0
            End If
            If iValue = 70 Then
                txtInterruptPeriod.Text = I18n.GetString("CTLS_MANUAL_1661")
            Else
                txtInterruptPeriod.Text = CStr(iValue)
            End If
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

    ''' <summary>
    ''' Snaps typed text to the delay ladder. Values over 300 become 0, then the value rounds down
    ''' to a multiple of 20. A result of 100 becomes 120. Results from 180 to 220 become 160, and
    ''' results from 240 to 280 become 300, so 250 becomes 240 and then 300.
    ''' </summary>
    Private Sub txtStartupDelay_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStartupDelay.Validating
        Try
            Dim iValue As Integer
            Dim ibox As TextBox = CType(sender, TextBox)
            iValue = Val(ibox.Text)
            If iValue > 300 Then
                iValue = 0
            End If
            iValue = ((iValue \ 20) * 20)
            If (iValue > 80 And iValue < 120) Then
                '100
                If iValue >= 100 Then
                    iValue = 120
                Else
                    iValue = 80
                End If
            ElseIf (iValue > 160 And iValue < 300) Then
                '280
                If iValue >= 230 Then
                    iValue = 300
                Else
                    iValue = 160
                End If
            End If

            txtStartupDelay.Text = CStr(iValue)
        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' On a vertical scroll bar the up arrow raises SmallDecrement, so decrements step the delay up
    ''' and increments step it down.
    ''' </summary>
    Private Sub CtlCustomVScroll1_Scrolled(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles CtlCustomVScroll1.Scrolled

        Try
            If (e Is Nothing = False) Then
                Select Case e.Type
                    Case ScrollEventType.LargeIncrement, ScrollEventType.SmallIncrement
                        Call ProgramSetSensorTriggerDelay(-1)
                    Case ScrollEventType.SmallDecrement, ScrollEventType.LargeDecrement
                        Call ProgramSetSensorTriggerDelay(1)
                End Select
            End If

        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same inverted mapping as the delay scroll control, here stepping the interrupt
    ''' period through its ladder.
    ''' </summary>
    Private Sub CtlCustomVScroll2_Scrolled(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles CtlCustomVScroll2.Scrolled
        Try

            If (e Is Nothing = False) Then
                Select Case e.Type
                    Case ScrollEventType.LargeIncrement, ScrollEventType.SmallIncrement
                        Call ProgramSetSensorShutdownTime(-1)
                    Case ScrollEventType.SmallDecrement, ScrollEventType.LargeDecrement
                        Call ProgramSetSensorShutdownTime(1)
                End Select
            End If

        Catch excep As Exception
            ucExceptionHandler.HandleException(excep, True)
        End Try
    End Sub
End Class
