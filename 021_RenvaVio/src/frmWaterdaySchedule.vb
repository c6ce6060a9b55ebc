' A modal Windows Forms dialog that edits one program's watering schedule: the mode (week, odd,
' even or interval), the seven weekday toggles, the interval length and remaining days, and the
' odd/even exclusion used in interval mode. ShowDialog stores the program, passes it to
' Ctl7DayOnOff1 and calls Populate to load the controls before the form appears. Each handler then
' writes its change into _programBase.ProgramSchedule, refreshes the next-water-date label through
' NextWaterDate and GetNextDateString, and most of them set _RunEmulator. OK or Enter closes the
' form and, if that flag is set, asks the controller to run its emulator. Every Try block sends
' its exceptions to _exceptionHandler.
Option Compare Text
Option Explicit On
Option Strict On

Imports IMSCore
Imports IMSCore.CoreFramework

Public Class frmWaterdaySchedule
    ''' <summary>
    ''' The program being edited, set by ShowDialog or the Program property. Populate does nothing
    ''' while it is Nothing, but the click and CheckedChanged handlers use it directly, so any error
    ''' there goes to _exceptionHandler.
    ''' </summary>
    Private _programBase As IMSCore.CoreFramework.ProgramBase
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("frmWaterdayschedule")
    ''' <summary>
    ''' Set to True only in Populate, for programs that are not BProgram, and never cleared in this
    ''' form. It chooses the first branch of _updateControls.
    ''' </summary>
    Private _isMirrored As Boolean
    ''' <summary>
    ''' Set by handlers that change the schedule. OKFunction reads it to decide whether
    ''' Controller.RunEmulator(True) is called on close.
    ''' </summary>
    Private _RunEmulator As Boolean
    Private _onColor As Color = Color.LightGreen
    Private _offColor As Color = SystemColors.Control
    ''' <summary>
    ''' Seven slots, index 0 = Sunday through 6 = Saturday. The index matches each button's Tag and
    ''' the ProgramSchedule.dayOfWeek index.
    ''' </summary>
    Private _dayButtons(6) As Button
    ''' <summary>
    ''' Four slots in the order Week, Odd, Even, Interval.
    ''' </summary>
    Private _scheduleRadioButtons(3) As RadioButton

    Public Sub New()
        InitializeComponent()
        ' Must follow InitializeComponent, because it reads the designer-created buttons.
        Initialize()
    End Sub

    ''' <summary>
    ''' Setting this alone neither repopulates the controls nor updates Ctl7DayOnOff1; ShowDialog
    ''' does both.
    ''' </summary>
    Public property Program() as IMSCore.CoreFramework.ProgramBase
        Get
            Return _programBase
        End Get
        Set(ByVal Value as IMSCore.CoreFramework.ProgramBase)
            _programBase = Value
        End Set
    End Property

    ''' <summary>
    ''' Order matters: Ctl7DayOnOff1 receives the program and Populate loads the controls before the
    ''' modal loop starts, so the form opens showing the stored schedule.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByRef prog As IMSCore.CoreFramework.ProgramBase)
        _programBase = prog
        Ctl7DayOnOff1.Program = prog

        Me.Populate()

        ' Blocks until OKFunction calls Close.
        MyBase.ShowDialog

    End Sub

    ''' <summary>
    ''' Runs once from the constructor. Calling it again would attach a second Click handler to each
    ''' day button, so one click would toggle that day twice.
    ''' </summary>
    Private Sub Initialize()
        Try
            ' The Tag values are the dayOfWeek indices that cmdDays_Click reads back with CInt.
            btnSun.Tag = 0
            btnMon.Tag = 1
            btnTue.Tag = 2
            btnWed.Tag = 3
            btnThu.Tag = 4
            btnFri.Tag = 5
            btnSat.Tag = 6

            _dayButtons(0) = btnSun
            _dayButtons(1) = btnMon
            _dayButtons(2) = btnTue
            _dayButtons(3) = btnWed
            _dayButtons(4) = btnThu
            _dayButtons(5) = btnFri
            _dayButtons(6) = btnSat

            _scheduleRadioButtons(0) = radWeek
            _scheduleRadioButtons(1) = radOdd
            _scheduleRadioButtons(2) = radEven
            _scheduleRadioButtons(3) = radInterval


            For Each dayButton As Button In _dayButtons
                ' The day buttons are left out of the tab order; they are reached by mouse only.
                dayButton.TabStop = False
                AddHandler dayButton.Click, AddressOf cmdDays_Click
            Next
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try
    End Sub

    ''' <summary>
    ''' Loads the controls in this order: the mode radio, the visibility of the interval controls,
    ''' the interval and remaining values, the weekday colours, then the panel layout and the
    ''' next-date label. Setting Checked and Value here raises the matching handlers, which write
    ''' the same values back and set _RunEmulator.
    ''' </summary>
    Public Sub Populate()
        Try
            If _programBase Is Nothing Then
                Return
            End If

            Dim i As Integer


            ' A SchedMode outside these four values leaves every radio button as it was.
            If _programBase.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Week Then
                radWeek.Checked = True
            ElseIf _programBase.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Odd Then
                radOdd.Checked = True
            ElseIf _programBase.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Even Then
                radEven.Checked = True
            ElseIf _programBase.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Interval Then
                radInterval.Checked = True
            End If

            ' Only a BProgram on a None controller loses the interval controls. Any other program type is
            ' treated as mirrored.
            If TypeOf _programBase Is BProgram Then
                If _programBase.Controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then
                    radInterval.Visible = False
                    lblIntervalDays.Visible = False
                    lblDays.Visible = False
                    lblRemainingDays.Visible = False
                    nudIntervalDays.Visible = False
                    nudRemainingDays.Visible = False
                Else
                    radInterval.Visible = True
                    lblIntervalDays.Visible = True
                    lblDays.Visible = True
                    lblRemainingDays.Visible = True
                    nudIntervalDays.Visible = True
                    nudRemainingDays.Visible = True
                End If
            Else
                _isMirrored = True

                radInterval.Visible = True
                lblIntervalDays.Visible = True
                lblDays.Visible = True
                lblRemainingDays.Visible = True
                nudIntervalDays.Visible = True
                nudRemainingDays.Visible = True
            End If



            ' If the value changes, this raises nudIntervalDays_ValueChanged, which writes
            ' IntervalLength back and may adjust RemainingDay. A value outside the control's
            ' Minimum/Maximum throws, and the rest of Populate is then skipped.
            nudIntervalDays.Value = _programBase.ProgramSchedule.IntervalLength
            ' Remaining days run from 0 to length-1. For example, IntervalLength 3 gives a maximum
            ' of 2, so a stored RemainingDay of 5 is reset to 0 below before being shown.
            nudRemainingDays.Maximum = _programBase.ProgramSchedule.IntervalLength - 1

            If _programBase.ProgramSchedule.RemainingDay > nudRemainingDays.Maximum Then
                _programBase.ProgramSchedule.RemainingDay = 0
            End If
            nudRemainingDays.Value = _programBase.ProgramSchedule.RemainingDay
            If _programBase.ProgramSchedule.RemainingDay = 0 Then
                ' DateValue(CStr(Now)) keeps today's date with the time part dropped.
                _programBase.FirstDate = DateValue(CStr(Now))
            End If

            ' The loop bound comes from the schedule's array but indexes _dayButtons, so it
            ' assumes dayOfWeek has no more than seven entries.
            For i = 0 To _programBase.ProgramSchedule.dayOfWeek.GetUpperBound(0)
                If _programBase.ProgramSchedule.dayOfWeek(i) = True Then
                    _dayButtons(i).BackColor = _onColor

                Else
                    _dayButtons(i).BackColor = _offColor

                End If
            Next
            ' Runs after the visibility settings above, so its panel choices are applied last.
            _updateControls(_isMirrored, _programBase.ProgramSchedule.SchedMode)
            UpdateNextWaterDate()
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try

    End Sub


    ''' <summary>
    ''' If RunEmulator throws, Close is skipped and the dialog stays open.
    ''' </summary>
    Private Sub OKFunction()

        Try
            If _RunEmulator = True Then
                _programBase.Controller.RunEmulator(True)
            End If
            Me.Close()
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try
    End Sub

    ''' <summary>
    ''' Each Click handler was attached in Initialize. The button's Tag selects the day to toggle.
    ''' For example, btnWed (Tag 3) flips dayOfWeek(3); if the flag was False, it becomes True and
    ''' the button turns _onColor.
    ''' </summary>
    Private Sub cmdDays_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim Btn As Button
            Btn = CType(sender, Button)
            Dim temp As Integer = CInt(Btn.Tag)
            _programBase.ProgramSchedule.dayOfWeek(temp) = Not _programBase.ProgramSchedule.dayOfWeek(temp)
            If _programBase.ProgramSchedule.dayOfWeek(temp) = False Then
                Btn.BackColor = _offColor
            Else
                Btn.BackColor = _onColor
            End If

            Dim resultDate As String
            ' Repeats the work of UpdateNextWaterDate inline so the label matches the toggled day.
            resultDate = _programBase.NextWaterDate("1/1/1900")

            lblNextdate.Text = GetNextDateString(resultDate)

            _RunEmulator = True
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' NextWaterDate returns either "NONE" or a date string; GetNextDateString turns either one
    ''' into the label text.
    ''' </summary>
    Private Sub UpdateNextWaterDate()

        Try
            Dim res As String = _programBase.NextWaterDate("1/1/1900")
            lblNextdate.Text = GetNextDateString(res)
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try


    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        OKFunction()
    End Sub

    ''' <summary>
    ''' Wraps the value around instead of clamping it: 32 becomes 1 and 0 becomes 31. Writing the
    ''' wrapped value back raises this handler once more, but that second pass finds the value in
    ''' range and does not write again.
    ''' </summary>
    Private Sub nudIntervalDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudIntervalDays.ValueChanged
        Try
            If _programBase Is Nothing Then
                Return
            End If

            Dim interval As Int32 = Convert.ToInt32(nudIntervalDays.Value)

            If interval > 31 Then
                interval = 1
            End If

            If interval < 1 Then
                interval = 31
            End If

            nudIntervalDays.Value = interval

            _programBase.ProgramSchedule.IntervalLength = interval

            Try
                ' Lowering Maximum makes NumericUpDown pull a larger Value down to the new limit,
                ' which can raise nudRemainingDays_ValueChanged. Any failure here is ignored, so
                ' the IntervalLength stored above stays.
                nudRemainingDays.Maximum = interval - 1
            Catch
            End Try


            ' Keeps the remaining days below the length, with a floor of 0. For example, interval
            ' 5 with a remaining value of 7 stores and shows 4.
            If interval < Convert.ToInt32(nudRemainingDays.Value) Then
                interval -= 1

                If interval < 0 Then
                    interval = 0
                End If
                _programBase.ProgramSchedule.RemainingDay = interval
                nudRemainingDays.Value = interval
            End If


            UpdateNextWaterDate()

            _RunEmulator = True
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try


    End Sub

    ''' <summary>
    ''' Unlike nudIntervalDays_ValueChanged, this does not test _programBase. A value above the
    ''' interval length becomes 0, and a negative value becomes the length. The result is written
    ''' back to the control and then to RemainingDay.
    ''' </summary>
    Private Sub nudRemainingDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudRemainingDays.ValueChanged
        Try

            Dim interval As Int32 = Convert.ToInt32(nudRemainingDays.Value)

            If interval > Convert.ToInt32(nudIntervalDays.Value) Then
                interval = 0
            End If

            If interval < 0 Then
                interval = Convert.ToInt32(nudIntervalDays.Value)
            End If

            nudRemainingDays.Value = interval
            _programBase.ProgramSchedule.RemainingDay = interval

            UpdateNextWaterDate()


            _RunEmulator = True
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try
    End Sub

    ''' <summary>
    ''' Like the other mode handlers, this does not test Checked, so it also runs when radInterval
    ''' is being cleared. The stored mode therefore comes from whichever radio event is raised last.
    ''' </summary>
    Private Sub radInterval_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radInterval.CheckedChanged
        Try
            _programBase.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Interval
            lblIntervalDays.Visible = True
            lblDays.Visible = True
            lblRemainingDays.Visible = True
            nudIntervalDays.Visible = True
            nudRemainingDays.Visible = True
            lblDays.Visible = True

            Dim resultDate As String = _programBase.NextWaterDate("1/1/1900")

            ' When both IntervalLength and RemainingDay are 0, the label shows the raw result
            ' without the weekday suffix that GetNextDateString adds.
            If _programBase.ProgramSchedule.IntervalLength = 0 And _programBase.ProgramSchedule.RemainingDay = 0 Then
                If resultDate = "NONE" Then
                    lblNextdate.Text = GenericCommManager.I18n.GetString("FRMW_NEXTWAT_1896") + GenericCommManager.I18n.GetString("CTLP_NONE_2072")
                Else
                    lblNextdate.Text = GenericCommManager.I18n.GetString("FRMW_NEXTWAT_1896") + resultDate
                End If
            Else
                lblNextdate.Text = GetNextDateString(resultDate)
            End If


            ' Hands the program to Ctl7DayOnOff1 again after the mode change.
            Ctl7DayOnOff1.Program = _programBase
            _updateControls(_isMirrored, _programBase.ProgramSchedule.SchedMode)

            ' Setting an option's Checked raises its handler, which stores the same exclusion
            ' value back. Any other exclusion value leaves the three options unchanged.
            Select Case _programBase.ProgramSchedule.IntervalOddEvenExclusion
                Case IMSCore.IMMSEnums.OddEvenDayExclusion.NotSet
                    optNotSet.Checked = True
                Case IMSCore.IMMSEnums.OddEvenDayExclusion.NoWaterOnEvenDays
                    optNoWaterOnEvenDays.Checked = True
                Case IMSCore.IMMSEnums.OddEvenDayExclusion.NoWaterOnOddDAys
                    optNoWaterOnOddDAys.Checked = True
            End Select
            ' Each mode handler swaps this caption; Interval, Odd and Even each use their own
            ' resource key.
            lblNonWaterDaysByDayOfWeek.Text = GenericCommManager.I18n.GetString("FRMW_NONWATE_1900")

            _RunEmulator = True
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try

    End Sub

    ''' <summary>
    ''' This sets panel visibility from the mirrored flag, the controller type and the schedule
    ''' mode. For None, only Interval and Week change pnlDays and pnlInterval; any
    ''' other mode leaves them as they were.
    ''' </summary>
    Private Sub _updateControls(ByVal isMirrored As Boolean, ByVal iSchedMode As IMSCore.IMMSEnums.ScheduleMode)
        Try
            ' Mirrored branch: Odd and Even are always offered, and each of the three cases sets
            ' all four panels. A mode outside these cases leaves the panels as they were.
            If isMirrored = True Then
                radOdd.Visible = True
                radEven.Visible = True


                Select Case iSchedMode
                    Case IMSCore.IMMSEnums.ScheduleMode.Interval
                        pnlRightBottom.Visible = True
                        pnlInterval.Visible = True
                        pnlOddEvenExclusion.Visible = True
                        pnlDays.Visible = False
                        Exit Select
                    Case IMSCore.IMMSEnums.ScheduleMode.Week
                        pnlRightBottom.Visible = False
                        pnlInterval.Visible = False
                        pnlDays.Visible = True
                        pnlOddEvenExclusion.Visible = False
                        Exit Select
                    Case IMSCore.IMMSEnums.ScheduleMode.Even, IMSCore.IMMSEnums.ScheduleMode.Odd
                        pnlRightBottom.Visible = True
                        pnlInterval.Visible = False
                        pnlDays.Visible = False
                        pnlOddEvenExclusion.Visible = False
                        Exit Select

                End Select
            Else
                ' On a None controller, pnlRightBottom and pnlOddEvenExclusion are shown first;
                ' the Week case then hides the exclusion panel again. For example, Week ends with
                ' pnlDays shown, pnlOddEvenExclusion hidden and pnlRightBottom still visible.
                If Program.Controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then
                    radOdd.Visible = False
                    radEven.Visible = False
                    pnlRightBottom.Visible = True
                    pnlOddEvenExclusion.Visible = True

                    Select Case iSchedMode
                        Case IMSCore.IMMSEnums.ScheduleMode.Interval
                            pnlDays.Visible = False
                            pnlInterval.Visible = True
                            pnlNonWaterDays.Visible = True
                            pnlOddEvenExclusion.Visible = True
                            Exit Select
                        Case IMSCore.IMMSEnums.ScheduleMode.Week
                            pnlDays.Visible = True
                            pnlInterval.Visible = False
                            pnlOddEvenExclusion.Visible = False
                            pnlNonWaterDays.Visible = False

                    End Select
                ElseIf Program.Controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then
                    ' None offers no exclusion settings in any mode.
                    pnlRightBottom.Visible = False
                    pnlOddEvenExclusion.Visible = False
                    radOdd.Visible = True
                    radEven.Visible = True

                    Select Case iSchedMode
                        Case IMSCore.IMMSEnums.ScheduleMode.Even, IMSCore.IMMSEnums.ScheduleMode.Odd
                            pnlDays.Visible = False
                            pnlInterval.Visible = False

                        Case IMSCore.IMMSEnums.ScheduleMode.Interval
                            pnlDays.Visible = False
                            pnlInterval.Visible = True

                        Case IMSCore.IMMSEnums.ScheduleMode.Week
                            pnlDays.Visible = True
                            pnlInterval.Visible = False

                    End Select
                Else
                    ' Here radInterval is hidden, so only Week, Odd and Even can be picked.
                    ' pnlDays keeps whatever visibility it had before.
                    radOdd.Visible = True
                    radEven.Visible = True
                    radInterval.Visible = False
                    radWeek.Visible = True

                    pnlInterval.Visible = False
                    pnlRightBottom.Visible = False
                    pnlOddEvenExclusion.Visible = False
                End If


            End If

        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try

    End Sub

    ''' <summary>
    ''' Counts the checked weekdays so that a schedule with no days shows the raw NextWaterDate
    ''' result, without a weekday suffix.
    ''' </summary>
    Private Sub radWeek_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radWeek.CheckedChanged
        Try
            _programBase.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Week

            lblIntervalDays.Visible = False
            lblDays.Visible = False
            lblRemainingDays.Visible = False
            nudIntervalDays.Visible = False
            nudRemainingDays.Visible = False

            Dim i As Integer
            Dim daysChecked As Integer
            ' The bound comes from _dayButtons (0..6) while dayOfWeek is indexed, so it assumes at
            ' least seven entries.
            For i = 0 To _dayButtons.GetUpperBound(0)
                If _programBase.ProgramSchedule.dayOfWeek(i) = True Then
                    daysChecked += 1
                End If
            Next

            Dim resultDate As String = _programBase.NextWaterDate("1/1/1900")


            If daysChecked = 0 Then
                If resultDate = "NONE" Then
                    lblNextdate.Text = GenericCommManager.I18n.GetString("FRMW_NEXTWAT_1896") + GenericCommManager.I18n.GetString("CTLP_NONE_2072")
                Else
                    lblNextdate.Text = GenericCommManager.I18n.GetString("FRMW_NEXTWAT_1896") + resultDate

                End If
            Else
                lblNextdate.Text = GetNextDateString(resultDate)
            End If


            Ctl7DayOnOff1.Program = _programBase
            _updateControls(_isMirrored, _programBase.ProgramSchedule.SchedMode)
            _RunEmulator = True
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try

    End Sub

    ''' <summary>
    ''' Odd and Even share the same steps; they differ only in the stored mode and the caption
    ''' resource key.
    ''' </summary>
    Private Sub radOdd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radOdd.CheckedChanged
        Try
            _programBase.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Odd
            lblIntervalDays.Visible = False
            lblDays.Visible = False
            lblRemainingDays.Visible = False
            nudIntervalDays.Visible = False
            nudRemainingDays.Visible = False


            Dim resultDate As String = _programBase.NextWaterDate("1/1/1900")

            lblNextdate.Text = GetNextDateString(resultDate)

            Ctl7DayOnOff1.Program = _programBase
            _updateControls(_isMirrored, _programBase.ProgramSchedule.SchedMode)

            ' Odd mode uses its own caption key for the non-water-days label.
            lblNonWaterDaysByDayOfWeek.Text = GenericCommManager.I18n.GetString("FRMW_ODDDAYS_1901")

            _RunEmulator = True
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try
    End Sub

    Private Sub radEven_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radEven.CheckedChanged
        Try
            _programBase.ProgramSchedule.SchedMode = IMSCore.IMMSEnums.ScheduleMode.Even
            lblIntervalDays.Visible = False
            lblDays.Visible = False
            lblRemainingDays.Visible = False
            nudIntervalDays.Visible = False
            nudRemainingDays.Visible = False


            Dim resultDate As String = _programBase.NextWaterDate("1/1/1900")

            lblNextdate.Text = GetNextDateString(resultDate)

            Ctl7DayOnOff1.Program = _programBase
            _updateControls(_isMirrored, _programBase.ProgramSchedule.SchedMode)

            ' Even mode uses its own caption key for the non-water-days label.
            lblNonWaterDaysByDayOfWeek.Text = GenericCommManager.I18n.GetString("FRMW_EVENDAY_1902")

            _RunEmulator = True
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try

    End Sub

    ''' <summary>
    ''' The exclusion handlers write through the Program property, which returns the same
    ''' _programBase. Like the mode radios, they run on both checking and clearing.
    ''' </summary>
    Private Sub optNoWaterOnEvenDays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNoWaterOnEvenDays.CheckedChanged
        Try

            Program.ProgramSchedule.IntervalOddEvenExclusion = IMSCore.IMMSEnums.OddEvenDayExclusion.NoWaterOnEvenDays
            _RunEmulator = True
        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try
    End Sub

    Private Sub optNoWaterOnOddDAys_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNoWaterOnOddDAys.CheckedChanged
        Try

            Program.ProgramSchedule.IntervalOddEvenExclusion = IMSCore.IMMSEnums.OddEvenDayExclusion.NoWaterOnOddDAys
            _RunEmulator = True

        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try
    End Sub


    ''' <summary>
    ''' This handler does not set _RunEmulator, so picking Not Set alone does not trigger the
    ''' emulator on OK.
    ''' </summary>
    Private Sub optNotSet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNotSet.CheckedChanged
        Try
            Program.ProgramSchedule.IntervalOddEvenExclusion = IMSCore.IMMSEnums.OddEvenDayExclusion.NotSet

        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try
    End Sub

    ''' <summary>
    ''' The key is read from msg.WParam rather than keyData. Enter pressed in any control, including
    ''' the NumericUpDowns, runs OKFunction and is consumed. After a caught exception the function
    ''' reaches End Function without a Return, so VB returns False.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            Dim key As Keys = CType(msg.WParam.ToInt32(), Keys)
            If key = Keys.Enter Then
                OKFunction()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)

        Catch excep As Exception
            _exceptionHandler.HandleException(excep, True) 'This allows continuous execution.
        End Try
    End Function

    ''' <summary>
    ''' For a date result, NextWaterDate is called a second time to get the weekday rather than
    ''' parsing resultDate. For a result string d, the label reads prefix + d + "(" + weekday name +
    ''' ")".
    ''' </summary>
    Private Function GetNextDateString(ByVal resultDate As String) As String
        Dim retval As String = String.Empty

        If resultDate = "NONE" Then
            retval = GenericCommManager.I18n.GetString("FRMW_NEXTWAT_1896") + GenericCommManager.I18n.GetString("CTLP_NONE_2072")
        Else
            retval = GenericCommManager.I18n.GetString("FRMW_NEXTWAT_1896") + resultDate + "(" + GetWeekdayFromDate(_programBase.NextWaterDate("1/1/1900")) + ")"

        End If
        Return retval

    End Function

    Private Function GetWeekdayFromDate(ByVal dateSo As String) As String

        ' CDate parses with the current culture, and an unparseable string throws into the
        ' caller's Try. Weekday and WeekdayName both use Sunday as the first day, so the number
        ' 1..7 maps back to the matching name; False asks for the full name rather than the
        ' abbreviation.
        Return WeekdayName(Weekday(CDate(dateSo), FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday)

    End Function

End Class
