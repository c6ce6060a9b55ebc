' Shows and edits one ACCProgram taken from the controller assigned through SelectedController,
' and that controller must hold exactly six programs before anything is loaded. Assigning the
' controller picks a program through the private ActiveProgram setter, which records
' LastProgramIndex (raising ProgramViewed) and calls Populate to copy the program's fields into
' the child controls. Most event handlers then write user edits straight back into m_Program, the
' one object they all share. m_IsPopulating is True while Populate pushes values into controls, so
' the handlers that check it neither write back nor redraw panels mid-load. The navigation buttons
' cycle ActiveProgram through program indexes 1 to 6.
Option Compare Text

Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums

Imports ControllerEmulation
Imports L337Toolkit
Imports DraraRen
Imports GenericCommManager

Public Class ctlRetrievedProgramHeaders
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Program currently shown; handlers write edits straight into it, and most return early while
    ''' it is Nothing.
    ''' </summary>
    Private m_Program As ACCProgram
    ''' <summary>
    ''' Controller whose ProgramsList supplies the programs; navigation indexes into it with
    ''' ProgramIndex minus one.
    ''' </summary>
    Private m_Controller As ACCController
    ''' <summary>
    ''' Shared by every handler; each catch block passes its exception here along with this
    ''' control's name.
    ''' </summary>
    Private _exceptionHandler As New UnexpectedExceptionHandler("ctlRetrievedProgramHeaders")
    ''' <summary>
    ''' Starts True so the handlers that check it ignore change events raised before the first
    ''' Populate; Populate sets it True on entry and False when it finishes or fails.
    ''' </summary>
    Private m_IsPopulating As Boolean = True
    ''' <summary>
    ''' Day buttons indexed 0 (Sunday) to 6 (Saturday), matching the ProgramSchedule.dayOfWeek index
    ''' used by Populate and DayOfWeekButtonClicked.
    ''' </summary>
    Private dayButtonCol(6) As Button
    Private dayOnColor As System.Drawing.Color = System.Drawing.Color.LightGreen
    Private dayOffColor As System.Drawing.Color = System.Drawing.SystemColors.Control
    ''' <summary>
    ''' 1-based ProgramIndex of the last program shown; SelectedController subtracts one from it to
    ''' choose which list entry to open.
    ''' </summary>
    Private m_LastProgramIndex As Integer

    ''' <summary>
    ''' Raised with the active program's ProgramIndex each time LastProgramIndex is assigned while a
    ''' program is active.
    ''' </summary>
    Public Event ProgramViewed(ByVal progIndex As Integer)

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Dim btn As Button
        Dim ctrl As Control
        Try

            ' Each day button's Tag is its dayOfWeek array index, read back by
            ' DayOfWeekButtonClicked.
            btnSun.Tag = 0 : btnMon.Tag = 1 : btnTue.Tag = 2 : btnWed.Tag = 3
            btnThu.Tag = 4 : btnFri.Tag = 5 : btnSat.Tag = 6
            dayButtonCol(0) = btnSun : dayButtonCol(1) = btnMon : dayButtonCol(2) = btnTue
            dayButtonCol(3) = btnWed : dayButtonCol(4) = btnThu : dayButtonCol(5) = btnFri
            dayButtonCol(6) = btnSat

            ' One shared handler serves all seven buttons; the Tag tells them apart.
            For Each btn In dayButtonCol
                AddHandler btn.Click, AddressOf DayOfWeekButtonClicked
            Next

            ' Tags 1 to 10 map each start time entry to ProgramStartTimes item Tag minus one in
            ' ctlStartTimeEntry_Change, so for example Tag 3 writes Item(2).
            CtlStartTimeEntry1.Tag = 1 : CtlStartTimeEntry2.Tag = 2 : CtlStartTimeEntry3.Tag = 3
            CtlStartTimeEntry4.Tag = 4 : CtlStartTimeEntry5.Tag = 5 : CtlStartTimeEntry6.Tag = 6
            CtlStartTimeEntry7.Tag = 7 : CtlStartTimeEntry8.Tag = 8 : CtlStartTimeEntry9.Tag = 9
            CtlStartTimeEntry10.Tag = 10

            'wire the start time entry controls change and leave events
            For Each ctrl In Me.Controls
                ' The search descends through container controls, so start time entries nested
                ' inside panels are wired as well.
                WireAllControlsChangeLeaveEvents(ctrl)
            Next

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Walks the control tree depth first: a ctlStartTimeEntry gets its Change and Leave handlers
    ''' and is not searched further, while any other control is searched through its own children.
    ''' </summary>
    Private Sub WireAllControlsChangeLeaveEvents(ByVal c As Control)
        Dim ctrl As Control
        Try
            For Each ctrl In c.Controls
                If TypeOf (ctrl) Is ctlStartTimeEntry Then
                    AddHandler CType(ctrl, ctlStartTimeEntry).Change, AddressOf ctlStartTimeEntry_Change
                    AddHandler CType(ctrl, ctlStartTimeEntry).Leave, AddressOf CtlStartTimeEntry_Leave
                Else
                    WireAllControlsChangeLeaveEvents(ctrl)
                End If
            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Property LastProgramIndex() As Integer
        Get
            Return m_LastProgramIndex
        End Get
        Set(ByVal value As Integer)
            ' The event carries ActiveProgram.ProgramIndex, not the assigned value; the
            ' ActiveProgram setter stores m_Program before assigning this property, so there the
            ' two agree.
            m_LastProgramIndex = value
            'fire the programviewed event
            If ActiveProgram IsNot Nothing Then RaiseEvent ProgramViewed(ActiveProgram.ProgramIndex)
        End Set
    End Property

    ''' <summary>
    ''' Copies the edited time from one of the ten entries into its ProgramStartTimes slot, which is
    ''' the entry's Tag minus one as set in New. A Nothing sender, a missing Tag or a Tag outside 1
    ''' to 10 changes nothing.
    ''' </summary>
    Private Sub ctlStartTimeEntry_Change(ByVal sender As Object, ByVal value As String)
        Try
            If sender Is Nothing Then Exit Sub
            Dim o As ctlStartTimeEntry = CType(sender, ctlStartTimeEntry)
            If o.Tag Is Nothing Then Exit Sub

            Select Case CInt(o.Tag)
                Case 1
                    m_Program.ProgramStartTimes.Item(0).StartTime = o.StartTime
                Case 2
                    m_Program.ProgramStartTimes.Item(1).StartTime = o.StartTime
                Case 3
                    m_Program.ProgramStartTimes.Item(2).StartTime = o.StartTime
                Case 4
                    m_Program.ProgramStartTimes.Item(3).StartTime = o.StartTime
                Case 5
                    m_Program.ProgramStartTimes.Item(4).StartTime = o.StartTime
                Case 6
                    m_Program.ProgramStartTimes.Item(5).StartTime = o.StartTime
                Case 7
                    m_Program.ProgramStartTimes.Item(6).StartTime = o.StartTime
                Case 8
                    m_Program.ProgramStartTimes.Item(7).StartTime = o.StartTime
                Case 9
                    m_Program.ProgramStartTimes.Item(8).StartTime = o.StartTime
                Case 10
                    m_Program.ProgramStartTimes.Item(9).StartTime = o.StartTime
            End Select


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the panels belonging to the current mode: the day-of-week panel for DayOfWeek; the
    ''' interval panel and both non-water-day panels for Interval; only the
    ''' non-water-days-by-day-of-week panel for Odd or Even. Any other mode leaves visibility
    ''' unchanged.
    ''' </summary>
    Private Sub ShowScheduleModePanels()
        Try
            If m_Program Is Nothing Then Exit Sub
            Select Case m_Program.ProgramSchedule.SchedMode
                Case ScheduleMode.DayOfWeek
                    Me.pnlDayOfWeek.Visible = True
                    Me.pnlInterval.Visible = False
                    Me.pnlNonWaterDaysByDayOfWeek.Visible = False
                    Me.pnlNonWaterDaysByOddEven.Visible = False
                Case ScheduleMode.Interval
                    Me.pnlInterval.Visible = True
                    Me.pnlNonWaterDaysByDayOfWeek.Visible = True
                    Me.pnlNonWaterDaysByOddEven.Visible = True
                    Me.pnlDayOfWeek.Visible = False
                Case ScheduleMode.Odd
                    Me.pnlDayOfWeek.Visible = False
                    Me.pnlInterval.Visible = False
                    Me.pnlNonWaterDaysByDayOfWeek.Visible = True
                    Me.pnlNonWaterDaysByOddEven.Visible = False
                Case ScheduleMode.Even
                    Me.pnlDayOfWeek.Visible = False
                    Me.pnlInterval.Visible = False
                    Me.pnlNonWaterDaysByDayOfWeek.Visible = True
                    Me.pnlNonWaterDaysByOddEven.Visible = False

            End Select
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts ProgramStartTimes in place and rewrites the ten entries in sorted order, so the
    ''' display reorders once the user leaves an entry. Populate calls it with Nothing arguments,
    ''' which works because neither argument is read. Items past the tenth are not shown, and when
    ''' the list holds fewer than ten items the remaining entries keep whatever they showed before.
    ''' </summary>
    Private Sub CtlStartTimeEntry_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Int16
        Dim StartTime As StartTime

        Try
            i = 0
            If m_Program Is Nothing Then Exit Sub
            ' Sorting also decides which Item index each entry writes to next, so after the
            ' refresh entry n again matches the nth item.
            m_Program.ProgramStartTimes.Sort()
            For Each StartTime In m_Program.ProgramStartTimes
                Select Case i
                    Case 0
                        CtlStartTimeEntry1.StartTime = StartTime.StartTime
                    Case 1
                        CtlStartTimeEntry2.StartTime = StartTime.StartTime
                    Case 2
                        CtlStartTimeEntry3.StartTime = StartTime.StartTime
                    Case 3
                        CtlStartTimeEntry4.StartTime = StartTime.StartTime
                    Case 4
                        CtlStartTimeEntry5.StartTime = StartTime.StartTime
                    Case 5
                        CtlStartTimeEntry6.StartTime = StartTime.StartTime
                    Case 6
                        CtlStartTimeEntry7.StartTime = StartTime.StartTime
                    Case 7
                        CtlStartTimeEntry8.StartTime = StartTime.StartTime
                    Case 8
                        CtlStartTimeEntry9.StartTime = StartTime.StartTime
                    Case 9
                        CtlStartTimeEntry10.StartTime = StartTime.StartTime
                End Select
                ' i counts the items seen so far; for example the fourth sorted item (i = 3) goes
                ' to CtlStartTimeEntry4.
                i += 1
            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the day whose index is in the clicked button's Tag, then recolours the button from
    ''' the new value: light green for on, the default control colour for off. The flag changes in
    ''' the program at once.
    ''' </summary>
    Private Sub DayOfWeekButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim btn As Button = CType(sender, Button)
            Dim WeekDayInt As Integer = CInt(btn.Tag)

            ' The toggle reads and writes the same slot, so a click on Wednesday (Tag 3) flips
            ' dayOfWeek(3).
            m_Program.ProgramSchedule.dayOfWeek(WeekDayInt) = Not m_Program.ProgramSchedule.dayOfWeek(WeekDayInt)

            If m_Program.ProgramSchedule.dayOfWeek(WeekDayInt) = False Then
                btn.BackColor = dayOffColor
            Else
                btn.BackColor = dayOnColor
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the fields of m_Program into the controls. Assigning Checked or Value here raises the
    ''' matching change events; handlers guarded by m_IsPopulating ignore them, while the schedule
    ''' radio handlers still store the same mode and skip the panel refresh, which runs once further
    ''' down.
    ''' </summary>
    Public Sub Populate()
        Dim i As Integer

        Try
            ' Set before the Nothing check, so with no program the flag stays True and guarded
            ' handlers keep ignoring changes until a later Populate finishes.
            m_IsPopulating = True
            If m_Program Is Nothing Then Exit Sub

            ' A setting other than Overlap or Stack leaves both radios as they were.
            If m_Program.ProgramStackOverlapSetting = ProgramStackOverlapSetting.Overlap Then
                radioOverlap.Checked = True
            ElseIf m_Program.ProgramStackOverlapSetting = ProgramStackOverlapSetting.Stack Then
                radioStack.Checked = True
            End If

            Select Case m_Program.ProgramSchedule.SchedMode
                Case ScheduleMode.DayOfWeek
                    radioDayOfWeek.Checked = True
                Case ScheduleMode.Even
                    radioEven.Checked = True

                Case ScheduleMode.Interval
                    radioInterval.Checked = True
                    ' Only Interval mode copies the odd/even exclusion here; the DayOfWeek and
                    ' Interval radio handlers raised by these Checked assignments also copy it.
                    Select Case m_Program.ProgramSchedule.IntervalOddEvenExclusion
                        Case OddEvenDayExclusion.NoExclusion
                            optNotSet.Checked = True
                        Case OddEvenDayExclusion.EvenDays
                            optNoWaterOnEvenDays.Checked = True
                        Case OddEvenDayExclusion.OddDays
                            optNoWaterOnOddDAys.Checked = True
                    End Select
                Case ScheduleMode.Odd
                    radioOdd.Checked = True

            End Select

            ShowScheduleModePanels()

            ' The stack/overlap child control gets the program again so it redraws from the
            ' current setting.
            CtlACCStackOverlapMode1.Program = m_Program

            ' When the controller is not in Stack mode, only program index 6 may switch between
            ' stack and overlap; in Stack mode every program may.
            If m_Program.Controller.ControllerMode <> ControllerEmulation.ControllerMode_e.Stack Then
                If m_Program.ProgramIndex = 6 Then
                    radioOverlap.Enabled = True
                    radioStack.Enabled = True
                Else
                    radioOverlap.Enabled = False
                    radioStack.Enabled = False
                End If
            Else
                radioOverlap.Enabled = True
                radioStack.Enabled = True
            End If

            txtBoxProgramName.Text = Trim(m_Program.ProgramName)

            lblProgNumber.Text = CStr(m_Program.ProgramLetter)

            ' Sorted before the entries are filled so CtlStartTimeEntry1 shows the first item; the
            ' Leave handler sorts again, which leaves the order as it is.
            m_Program.ProgramStartTimes.Sort()

            CtlStartTimeEntry_Leave(Nothing, Nothing)

            ' Bounded by the dayOfWeek array, whose upper bound must not pass 6, the last slot of
            ' dayButtonCol.
            For i = 0 To m_Program.ProgramSchedule.dayOfWeek.GetUpperBound(0)
                If m_Program.ProgramSchedule.dayOfWeek(i) Then
                    dayButtonCol(i).BackColor = dayOnColor
                Else
                    dayButtonCol(i).BackColor = dayOffColor
                End If
            Next


            ' When this differs from the control's current value it raises
            ' nudIntervalDays_ValueChanged, which has no populating guard and may rewrite
            ' IntervalLength and RemainingDay before the lines below run.
            nudIntervalDays.Value = CInt(m_Program.ProgramSchedule.IntervalLength)

            ' Remaining days may go up to one less than the interval, so a 7-day interval caps it
            ' at 6.
            nudRemainingDays.Maximum = CDec(m_Program.ProgramSchedule.IntervalLength - 1)
            nudRemainingDays.Value = CInt(m_Program.ProgramSchedule.RemainingDay)
            ' A remaining count of zero resets FirstDate to today's date without a time part.
            If m_Program.ProgramSchedule.RemainingDay = 0 Then m_Program.FirstDate = DateValue(Now)


            Ctl7DayOnOffSingleRow1.Program = m_Program

            'set nonwaterwindow settings
            If m_Program.NonWaterWindowACC IsNot Nothing Then
                chkInUse.Checked = m_Program.NonWaterWindowACC.InUse
            End If

            ' The indicator is handed the window even when it is Nothing.
            CtlNoWaterWindowIndicator1.NonWaterWindow = m_Program.NonWaterWindowACC

            ' The time pickers are enabled only when a window exists and is in use.
            If m_Program.NonWaterWindowACC Is Nothing OrElse m_Program.NonWaterWindowACC.InUse = False Then
                timeEndTime.Enabled = False
                timeStartTime.Enabled = False
            Else
                timeEndTime.Enabled = True
                timeStartTime.Enabled = True
            End If

            If m_Program.NonWaterWindowACC IsNot Nothing Then
                timeStartTime.Time = m_Program.NonWaterWindowACC.StartTime
                timeEndTime.Time = m_Program.NonWaterWindowACC.EndTime
            End If

            CtlProgramSeasonAdjust1.Program = m_Program
            CtlStationDelayInput1.Program = m_Program

            m_IsPopulating = False
        Catch ex As Exception
            ' Cleared on failure too, so one bad program does not leave the guarded handlers
            ' switched off.
            m_IsPopulating = False
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Re-applies both picker times to the active program's non-water window, enables the start/end
    ''' panel to match InUse and redraws the indicator. If either time text does not parse as a
    ''' date, it returns before touching the panel or the indicator. Its callers check that
    ''' NonWaterWindowACC is not Nothing first.
    ''' </summary>
    Private Sub ValidateNonWaterWindow()

        Try
            If ActiveProgram Is Nothing Then Exit Sub

            Dim startTime As String = timeStartTime.Time
            Dim endTime As String = timeEndTime.Time

            ' And evaluates both sides and both must parse; TimeValue keeps only the time of day,
            ' so the stored start and end carry no meaningful date part.
            If IsDate(startTime) And IsDate(endTime) Then
                ActiveProgram.NonWaterWindowACC.StartTime = TimeValue(startTime)
                ActiveProgram.NonWaterWindowACC.EndTime = TimeValue(endTime)
            Else
                Exit Sub
            End If

            If ActiveProgram.NonWaterWindowACC.InUse Then
                pnlNWWStartEnd.Enabled = True
            Else
                pnlNWWStartEnd.Enabled = False
            End If

            CtlNoWaterWindowIndicator1.NonWaterWindow = ActiveProgram.NonWaterWindowACC
            CtlNoWaterWindowIndicator1.Refresh()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Stores Stack and hands the program to the stack/overlap control again so it shows the
    ''' change.
    ''' </summary>
    Private Sub radioStack_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioStack.CheckedChanged
        Try
            If m_Program Is Nothing = False Then
                m_Program.ProgramStackOverlapSetting = ProgramStackOverlapSetting.Stack
                CtlACCStackOverlapMode1.Program = m_Program

            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stores Overlap and hands the program to the stack/overlap control again, matching the Stack
    ''' handler.
    ''' </summary>
    Private Sub radioOverlap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioOverlap.CheckedChanged
        Try
            If m_Program Is Nothing = False Then
                m_Program.ProgramStackOverlapSetting = ProgramStackOverlapSetting.Overlap
                CtlACCStackOverlapMode1.Program = m_Program
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Ignored during Populate. CDate parses the picker text, and text that does not parse throws
    ''' into the exception handler before the window changes; ValidateNonWaterWindow then re-reads
    ''' both pickers.
    ''' </summary>
    Private Sub timeStartTime_ValueChanged(ByVal sender As Object) Handles timeStartTime.ValueChanged
        Try
            If m_IsPopulating Then Exit Sub
            If m_Program Is Nothing = False Then
                If m_Program.NonWaterWindowACC Is Nothing = False Then
                    m_Program.NonWaterWindowACC.StartTime = CDate(CType(sender, ctlTimeControl).Time)
                    ValidateNonWaterWindow()
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same path as the start time handler, writing EndTime instead.
    ''' </summary>
    Private Sub timeEndTime_ValueChanged(ByVal sender As Object) Handles timeEndTime.ValueChanged
        Try
            If m_IsPopulating Then Exit Sub
            If m_Program Is Nothing = False Then
                If m_Program.NonWaterWindowACC Is Nothing = False Then
                    m_Program.NonWaterWindowACC.EndTime = CDate(CType(sender, ctlTimeControl).Time)
                    ValidateNonWaterWindow()
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' An empty name passes; otherwise any character that isValidChar rejects cancels validation,
    ''' which keeps focus in the text box. The name is stored only in Text1_Validated, which runs
    ''' after validation succeeds.
    ''' </summary>
    Private Sub txtBoxProgramName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBoxProgramName.Validating
        Try
            'an empty name is accepted
            Dim StringToCheck As String = txtBoxProgramName.Text

            If Len(StringToCheck) = 0 Then
                e.Cancel = False
                Exit Sub
            End If

            If isValidString(StringToCheck) = False Then
                e.Cancel = True
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Backspace (code 8) always gets through; any other typed key that isValidChar rejects is
    ''' swallowed. Pasted text skips this check and is caught by the Validating handler.
    ''' </summary>
    Private Sub txtBoxProgramName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBoxProgramName.KeyPress
        Try
            If Asc(e.KeyChar) = 8 Then
                e.Handled = False
            ElseIf Not isValidChar(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts character codes 32 (space) through 122 ('z') and 8 (backspace); for anything else,
    ''' such as '{' or '~', the function falls through and returns the default False.
    ''' </summary>
    Private Function isValidChar(ByVal KeyASCII As Char) As Boolean
        Try
            If (Asc(KeyASCII) >= 32 And Asc(KeyASCII) <= 122) Or Asc(KeyASCII) = 8 Then
                isValidChar = True
                Exit Function
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Checks each character with isValidChar and stops at the first rejected one; an empty string
    ''' returns True.
    ''' </summary>
    Private Function isValidString(ByVal InString As String) As Boolean
        Dim ch As Char
        Try
            For Each ch In InString
                If Not isValidChar(ch) Then Return False
            Next
            Return True
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Runs only after Validating succeeds; the TypeOf test is False while no program is active, so
    ''' nothing is written then.
    ''' </summary>
    Private Sub Text1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBoxProgramName.Validated
        Try
            'change the program name
            If TypeOf (ActiveProgram) Is ACCProgram = True Then
                ActiveProgram.ProgramName = txtBoxProgramName.Text
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the program to day-of-week scheduling and re-syncs the odd/even exclusion options
    ''' from the program, which raises their handlers and stores the same exclusion again. Panels
    ''' are rearranged here only outside Populate, which rearranges them itself.
    ''' </summary>
    Private Sub radioDayOfWeek_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioDayOfWeek.CheckedChanged
        Try
            If m_Program Is Nothing = True Then Exit Sub

            m_Program.ProgramSchedule.SchedMode = ScheduleMode.DayOfWeek

            Select Case m_Program.ProgramSchedule.IntervalOddEvenExclusion
                Case OddEvenDayExclusion.NoExclusion
                    optNotSet.Checked = True
                Case OddEvenDayExclusion.EvenDays
                    optNoWaterOnEvenDays.Checked = True
                Case OddEvenDayExclusion.OddDays
                    optNoWaterOnOddDAys.Checked = True
            End Select

            Ctl7DayOnOffSingleRow1.Program = m_Program
            If m_IsPopulating = False Then ShowScheduleModePanels()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the day-of-week handler but stores Interval mode; the exclusion options it
    ''' re-syncs sit on panels that Interval mode shows.
    ''' </summary>
    Private Sub radioInterval_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioInterval.CheckedChanged
        Try
            If m_Program Is Nothing Then Exit Sub

            m_Program.ProgramSchedule.SchedMode = ScheduleMode.Interval

            Select Case m_Program.ProgramSchedule.IntervalOddEvenExclusion
                Case OddEvenDayExclusion.NoExclusion
                    optNotSet.Checked = True
                Case OddEvenDayExclusion.EvenDays
                    optNoWaterOnEvenDays.Checked = True
                Case OddEvenDayExclusion.OddDays
                    optNoWaterOnOddDAys.Checked = True
            End Select


            Ctl7DayOnOffSingleRow1.Program = m_Program
            If m_IsPopulating = False Then ShowScheduleModePanels()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Odd mode stores only the mode and refreshes the seven-day row; no exclusion options are
    ''' touched.
    ''' </summary>
    Private Sub radioOdd_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioOdd.CheckedChanged
        Try
            If m_Program Is Nothing = True Then Exit Sub

            m_Program.ProgramSchedule.SchedMode = ScheduleMode.Odd
            Ctl7DayOnOffSingleRow1.Program = m_Program
            If m_IsPopulating = False Then ShowScheduleModePanels()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Even mode follows the same steps as Odd.
    ''' </summary>
    Private Sub radioEven_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioEven.CheckedChanged
        Try
            If m_Program Is Nothing = True Then Exit Sub
            m_Program.ProgramSchedule.SchedMode = ScheduleMode.Even
            Ctl7DayOnOffSingleRow1.Program = m_Program
            If m_IsPopulating = False Then ShowScheduleModePanels()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each exclusion option writes its value through ActiveProgram, which returns m_Program, then
    ''' hands the program to the seven-day row again so it redraws with the new exclusion.
    ''' </summary>
    Private Sub optNoWaterOnEvenDays_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optNoWaterOnEvenDays.CheckedChanged
        Try
            If m_Program Is Nothing = True Then Exit Sub

            ActiveProgram.ProgramSchedule.IntervalOddEvenExclusion = OddEvenDayExclusion.EvenDays
            Ctl7DayOnOffSingleRow1.Program = m_Program
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub optNoWaterOnOddDAys_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optNoWaterOnOddDAys.CheckedChanged
        Try
            If m_Program Is Nothing = True Then Exit Sub
            ActiveProgram.ProgramSchedule.IntervalOddEvenExclusion = OddEvenDayExclusion.OddDays
            Ctl7DayOnOffSingleRow1.Program = m_Program
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub optNotSet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optNotSet.CheckedChanged
        Try
            If m_Program Is Nothing = True Then Exit Sub
            ActiveProgram.ProgramSchedule.IntervalOddEvenExclusion = OddEvenDayExclusion.NoExclusion
            Ctl7DayOnOffSingleRow1.Program = m_Program
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Stores the controller, then opens a program only if it holds exactly six; with any other
    ''' count, or Nothing, Enabled and the current program stay as they were.
    ''' </summary>
    Public Property SelectedController() As ACCController
        Get
            Return m_Controller
        End Get
        Set(ByVal value As ACCController)
            m_Controller = value
            If value IsNot Nothing = True Then
                If value.ProgramsList.Count <> 6 Then
                    Exit Property
                Else
                    Me.Enabled = True
                End If
                ' LastProgramIndex is 1-based, hence the minus one; with LastProgramIndex 0 the
                ' index -1 is raised to 0, and 4 opens entry 3.
                Dim Idx As Integer = LastProgramIndex - 1
                If Idx < 0 Then Idx = 0
                If Idx > value.ProgramsList.Count - 1 Then Idx = value.ProgramsList.Count - 1
                Me.ActiveProgram = CType(value.ProgramsList(Idx), IMSCore.CoreFramework.ACCProgram)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting a program records its ProgramIndex in LastProgramIndex, raising ProgramViewed, and
    ''' then repopulates the controls; assigning Nothing only calls Populate, which returns at once.
    ''' </summary>
    Private Property ActiveProgram() As ACCProgram
        Get
            Return m_Program
        End Get
        Set(ByVal newProg As ACCProgram)
            m_Program = newProg
            Try
                If Not newProg Is Nothing Then LastProgramIndex = newProg.ProgramIndex
                Populate()
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End Set
    End Property

    Private Sub BackButtonFrm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrior.Click
        Try
            BackButtonClicked()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the previous program, wrapping from index 1 to 6: ProgramIndex 1 gives 0, which
    ''' becomes 6, so list entry 5 opens. The bounds check passes for every index from 1 to 6 when
    ''' six programs are loaded.
    ''' </summary>
    Private Sub BackButtonClicked()
        Try
            Dim oneBackIndex As Integer = ActiveProgram.ProgramIndex - 1

            If oneBackIndex <= 0 Then oneBackIndex = 6

            If oneBackIndex <= SelectedController.ProgramsList.Count Then
                Me.ActiveProgram = CType(SelectedController.ProgramsList(oneBackIndex - 1), IMSCore.CoreFramework.ACCProgram)
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Moves to the next program, wrapping 6 back to 1: ProgramIndex 6 gives 7, which becomes 1 and
    ''' opens list entry 0.
    ''' </summary>
    Private Sub NextButtonClicked()
        Try
            Dim oneNextIndex As Integer = ActiveProgram.ProgramIndex + 1

            If oneNextIndex > 6 Then oneNextIndex = 1
            If oneNextIndex <= SelectedController.ProgramsList.Count Then
                Me.ActiveProgram = CType(SelectedController.ProgramsList(oneNextIndex - 1), IMSCore.CoreFramework.ACCProgram)
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Opens list entry 0; does nothing without a controller.
    ''' </summary>
    Private Sub FirstButtonClicked()
        Try
            If Not SelectedController Is Nothing Then
                Me.ActiveProgram = CType(SelectedController.ProgramsList(0), IMSCore.CoreFramework.ACCProgram)
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the final list entry, which is entry 5 when six programs are loaded.
    ''' </summary>
    Private Sub LastButtonClicked()
        Try
            If Not SelectedController Is Nothing Then
                Me.ActiveProgram = CType(SelectedController.ProgramsList(SelectedController.ProgramsList.Count - 1), IMSCore.CoreFramework.ACCProgram)
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub FirstButtonFrm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        Try
            FirstButtonClicked()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub LastButtonFrm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        Try
            LastButtonClicked()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            NextButtonClicked()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Skipped during Populate. A value above the interval length becomes 0 and a negative one
    ''' becomes the interval length; with a 7-day interval, 8 wraps to 0. The result is written back
    ''' to the control, which raises this handler again only if it changed, and is stored as
    ''' RemainingDay.
    ''' </summary>
    Private Sub nudRemainingDays_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudRemainingDays.ValueChanged
        Try
            If m_IsPopulating Then Exit Sub
            If ActiveProgram Is Nothing Then Exit Sub

            Dim RemainingDays As Integer = System.Convert.ToInt32(nudRemainingDays.Value)

            If RemainingDays > System.Convert.ToInt32(nudIntervalDays.Value) Then RemainingDays = 0
            If (RemainingDays < 0) Then RemainingDays = System.Convert.ToInt32(nudIntervalDays.Value)

            nudRemainingDays.Value = CType(RemainingDays, Decimal)

            m_Program.ProgramSchedule.RemainingDay = RemainingDays

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the interval length within 1 to 31 by wrapping: 32 becomes 1 and 0 becomes 31. The
    ''' wrapped value is stored, the remaining-days maximum becomes one less, and RemainingDay is
    ''' lowered when the displayed count exceeds the new interval. Unlike most handlers it has no
    ''' populating guard.
    ''' </summary>
    Private Sub nudIntervalDays_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudIntervalDays.ValueChanged

        'bug 1800
        'bug 828
        Try
            If m_Program Is Nothing Then Exit Sub
            Dim IntervalLength As Integer = System.Convert.ToInt32(nudIntervalDays.Value)
            If IntervalLength > 31 Then IntervalLength = 1
            If IntervalLength < 1 Then IntervalLength = 31

            nudIntervalDays.Value = CInt(IntervalLength)
            m_Program.ProgramSchedule.IntervalLength = IntervalLength
            ' Any failure while setting the maximum is ignored so the remaining-days check below
            ' still runs.
            Try
                nudRemainingDays.Maximum = CDec(IntervalLength - 1)
            Catch ex As Exception
            End Try

            ' For example, setting the interval to 3 while remaining shows 5 stores and shows
            ' RemainingDay 2.
            If IntervalLength < System.Convert.ToInt32(nudRemainingDays.Value) Then
                IntervalLength = IntervalLength - 1
                If IntervalLength < 0 Then IntervalLength = 0
                m_Program.ProgramSchedule.RemainingDay = IntervalLength
                nudRemainingDays.Value = IntervalLength
            End If


            Dim NextWaterByDateTime As String = m_Program.NextWaterDate("1/1/1900")

            If NextWaterByDateTime = "NONE" Then Exit Sub

        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Skipped during Populate or without a window; otherwise stores InUse, enables the pickers to
    ''' match and lets ValidateNonWaterWindow update the start/end panel and the indicator.
    ''' </summary>
    Private Sub CheckBoxIsProgramInUse_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles chkInUse.CheckedChanged

        Try

            If m_IsPopulating Then Exit Sub
            If m_Program Is Nothing Then Exit Sub

            If m_Program.NonWaterWindowACC Is Nothing Then Exit Sub
            m_Program.NonWaterWindowACC.InUse = chkInUse.Checked

            If m_Program.NonWaterWindowACC.InUse Then
                timeStartTime.Enabled = True
                timeEndTime.Enabled = True
            Else
                timeStartTime.Enabled = False
                timeEndTime.Enabled = False
            End If

            ValidateNonWaterWindow()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the delay as whole seconds, so 2 minutes 30 seconds becomes 150; errors here are
    ''' dropped without reaching the exception handler.
    ''' </summary>
    Private Sub CtlStationDelayInput1_ValueChanged() Handles CtlStationDelayInput1.ValueChanged
        Try

            If Not m_Program Is Nothing Then m_Program.StationDelay = CType(CtlStationDelayInput1.Value.TotalSeconds, Integer)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors a setting changed inside the stack/overlap control onto the two radios, reading it
    ''' from m_Program rather than the event arguments; a setting other than Stack or Overlap leaves
    ''' the radios unchanged.
    ''' </summary>
    Private Sub CtlACCStackOverlapMode1_StackOverlapSettingChanged(ByVal changedProgram As ACCProgram, ByVal newSetting As ControllerEmulation.ProgramStackOverlapSetting) Handles CtlACCStackOverlapMode1.StackOverlapSettingChanged
        Try
            If m_Program Is Nothing = False Then
                If m_Program.ProgramStackOverlapSetting = ProgramStackOverlapSetting.Overlap Then
                    radioOverlap.Checked = True
                ElseIf m_Program.ProgramStackOverlapSetting = ProgramStackOverlapSetting.Stack Then
                    radioStack.Checked = True
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

End Class
