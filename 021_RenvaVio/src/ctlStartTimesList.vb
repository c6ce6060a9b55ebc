' User control that shows one of a program's start times, picked by an index, together with that
' start's emulated actual start and end times, and lets the user edit it. Setting Program stores
' the program, hooks its controller, picks the entry increment and draws the display. Populate
' sorts the start times and redraws, and the controller's RefreshProgramStarts event and the
' shared ChangeIndex event both lead to a redraw. Because currentIndex is shared, every instance
' of the control shows the same position in its own program's list. Edits from the entry control
' are written straight into the current start time; leaving the entry control or the whole control
' commits them by sorting, raising UpdateUsedStarts, redrawing and rerunning the emulator. Option
' Compare Text makes the "12 Hour" comparison in UpdateDisplay case-insensitive.
Option Compare Text

Imports IMSCore
Imports L337Toolkit

Public Class ctlStartTimesList

#Region "Variables"
    ''' <summary>
    ''' Most methods here catch every exception and pass it to this handler rather than letting it
    ''' reach their caller.
    ''' </summary>
    Private exceptionHandler As New UnexpectedExceptionHandler("ctlStartTimesList")

    ''' <summary>
    ''' Declared WithEvents so that StartTimeIndexNotifier_ChangeIndex is hooked to SuperThing's
    ''' shared ChangeIndex event, which a DoIndexChange call on any SuperThing instance raises.
    ''' </summary>
    Private WithEvents StartTimeIndexNotifier As New SuperThing
    ''' <summary>
    ''' Only assigned by the ChangeIndex handler, after it clamps the value, so it is never
    ''' negative; it can still point past the end of the list, which UpdateDisplay shows as out of
    ''' bounds.
    ''' </summary>
    Private Shared currentIndex As Integer

    Private _program As IMSCore.CoreFramework.ProgramBase
    ''' <summary>
    ''' Reassigned in the Program setter, which moves the RefreshProgramStarts hook from the old
    ''' controller to the new one.
    ''' </summary>
    Private WithEvents _controller As IMSCore.CoreFramework.ControllerBase


    ''' <summary>
    ''' Set by every Change from the entry control and cleared by CommitStartTimes, so a Leave with
    ''' no edit neither sorts, raises UpdateUsedStarts nor reruns the emulator.
    ''' </summary>
    Private startTimeChanged As Boolean = False

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised from CommitStartTimes after the start times are sorted but before the redraw and the
    ''' emulator run.
    ''' </summary>
    Public Event UpdateUsedStarts(ByVal sender As Object, ByVal prog As IMSCore.CoreFramework.ProgramBase)

    Public Sub Populate()
        Try
            ' Control.Invoke runs Populate again on the control's own thread and waits for it to
            ' finish, so the controller event can call this from another thread.
            If Me.InvokeRequired = True Then
                Me.Invoke(New PopulateCallback(AddressOf Populate))
            Else
                ' With no program assigned, Populate does nothing at all.
                If Not _program Is Nothing Then
                    ' Sorting can reorder the list, so the unchanged currentIndex may then name a
                    ' different start time.
                    Program.ProgramStartTimes.Sort()
                    UpdateDisplay()
                End If
            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Property Program() As IMSCore.CoreFramework.ProgramBase
        Get
            Return _program
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.ProgramBase)
            ' A Nothing value is ignored, leaving the previous program and controller in place.
            If Not Value Is Nothing Then
                _program = Value
                _controller = _program.Controller

                ' BProgram gets an entry increment of 15; every other program type gets 1.
                If TypeOf (Value) Is IMSCore.CoreFramework.BProgram Then
                    Me.CtlStartTimeEntry1.Increment = 15
                Else
                    Me.CtlStartTimeEntry1.Increment = 1
                End If

                Me.UpdateDisplay()
            End If
        End Set
    End Property
#End Region

#Region "Methods"
    'When the index changes, update the display
    Private Sub StartTimeIndexNotifier_ChangeIndex(ByVal newIndex As Integer) Handles StartTimeIndexNotifier.ChangeIndex
        ' Clamps the incoming index at zero but not at the top; a value past the end of the list
        ' is kept and shown as out of bounds by UpdateDisplay.
        Try
            If newIndex < 0 Then newIndex = 0 'Index less than zero...
            currentIndex = newIndex
            Me.UpdateDisplay()
            ' Runs even when UpdateDisplay returns early because no program is set, which would
            ' otherwise leave this label untouched.
            Me.CtlStartTimeEntry1.lblTime.Visible = True
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the text before the first time separator and between the first and second
    ''' separators. With a long pattern "HH:mm:ss", 15:05:00 becomes "15:05" (seconds dropped); with
    ''' a short pattern "h:mm tt" it becomes "3:05 PM", because the designator stays with the
    ''' minutes section.
    ''' </summary>
    Private Function FormatTime(ByVal inputTime As String) As String
        Try
            ' Anything IsDate cannot parse, such as the off text, is shown as "OFF".
            If (IsDate(inputTime)) Then

                Dim formatInfo As System.Globalization.DateTimeFormatInfo
                formatInfo = IMMSTools.GetCurrentDateTimeFormatInfo()

                ' Without culture time format information the literal text "Format" is returned
                ' instead of a time.
                If formatInfo Is Nothing Then
                    Return "Format"
                Else
                    ' Correctly format the time here
                    If IMMSTools.Is24HourFormat() Then
                        ' Figure out the format and compensate, but we want 24-hour time
                        Dim rawTimeString As String = TimeValue(inputTime).ToString(formatInfo.LongTimePattern)
                        Dim sections As String() = Split(rawTimeString, formatInfo.TimeSeparator)

                        Return sections(0) & formatInfo.TimeSeparator & sections(1)
                    Else
                        ' Figure out the format and compensate
                        Dim rawTimeString As String = TimeValue(inputTime).ToString(formatInfo.ShortTimePattern)
                        Dim sections As String() = Split(rawTimeString, formatInfo.TimeSeparator)

                        Return sections(0) & formatInfo.TimeSeparator & sections(1)
                    End If
                End If
            Else
                Return "OFF"
            End If
        Catch ex As Exception
            ' After the exception is handled, the function falls through and returns Nothing.
            exceptionHandler.HandleException(ex, True)
        End Try
    End Function
    Private Sub UpdateDisplay()
        Try
            Dim cachedStartTime As Integer

            Try
                ' With no program, the actual start shows dashes and the end time label and entry
                ' control keep whatever they showed before.
                If _program Is Nothing Then
                    lblActualStart.Text = "----"
                    Exit Sub
                End If
                ' currentIndex + 1 > Count catches any index at or past the end; for example, with
                ' 3 start times, index 3 gives 4 > 3, and an empty list fails for every index.
                If currentIndex + 1 > _program.ProgramStartTimes.Count Then
                    lblActualStart.Text = GenericCommManager.I18n.GetString("CTLS_OUTOFBO_1677")
                    ' actualStartText is kept equal to the actual start label text in every branch
                    ' that sets that label.
                    Me.actualStartText = lblActualStart.Text

                    lblEndTime.Text = GenericCommManager.I18n.GetString("CTLS_OUTOFBO_1677")

                Else

                    ' A start time configured as off shows the off text in both labels, in black
                    ' and not bold, without consulting the emulator.
                    If _program.ProgramStartTimes(currentIndex).IsOff Then
                        lblActualStart.Text = GenericCommManager.I18n.GetString("EMUL_OFF_148")
                        Me.actualStartText = lblActualStart.Text
                        lblEndTime.Text = GenericCommManager.I18n.GetString("EMUL_OFF_148")
                        Me.lblActualStart.Appearance.ForeColor = Color.Black
                        Me.lblActualStart.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                        'update labels
                        Me.lblEndTime.Appearance.ForeColor = Color.Black
                        Me.lblEndTime.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False

                    Else

                        ' The configured start's ID is the key used to find its emulated band.
                        cachedStartTime = _program.ProgramStartTimes(currentIndex).ID

                        ' Only the first entry of BandCollectionsByDay is searched; with no day
                        ' collections both labels show dashes.
                        If Program.Controller.Emulator.BandCollectionsByDay.Count > 0 Then

                            Dim stpeCandidate As ControllerEmulation.StartTimeProgramBand = _
                                Program.Controller.Emulator.BandCollectionsByDay(0).GetParentStartTimeByID(cachedStartTime)

                            'TTP 4861
                            'It's possible that stpeCandidate is Nothing at this point.  Something is sharing
                            'bands in the controller emulator that frequently get set more than once in each cycle due to timing errors.
                            'The next condition won't stop a Null Reference Exception, so test for Nothing here
                            If Not stpeCandidate Is Nothing Then

                                If stpeCandidate.IsOff Then
                                    lblActualStart.Text = GenericCommManager.I18n.GetString("EMUL_OFF_148")
                                    Me.actualStartText = lblActualStart.Text
                                    lblEndTime.Text = GenericCommManager.I18n.GetString("EMUL_OFF_148")

                                    'update labels
                                    Me.lblActualStart.Appearance.ForeColor = Color.Black
                                    Me.lblActualStart.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                                    'update labels
                                    Me.lblEndTime.Appearance.ForeColor = Color.Black
                                    Me.lblEndTime.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                                ElseIf (stpeCandidate.Status = ControllerEmulation.ProgramEventStatus_e.Running) Or (stpeCandidate.Status = ControllerEmulation.ProgramEventStatus_e.Idle) Then
                                    ' The end time is the emulated start plus Duration seconds,
                                    ' kept as time of day only, so 23:50:00 plus 1200 seconds
                                    ' shows as 00:10. A zero or negative duration shows dashes
                                    ' instead.
                                    If stpeCandidate.Duration > 0 Then
                                        lblActualStart.Text = FormatTime(stpeCandidate.StartTimeEmulated.ToLongTimeString)
                                        Me.actualStartText = lblActualStart.Text
                                        lblEndTime.Text = FormatTime(TimeValue(stpeCandidate.StartTimeEmulated.AddSeconds(CDbl(stpeCandidate.Duration))).ToLongTimeString)

                                        ' DarkSlateBlue bold is used only when real emulated times
                                        ' are shown; every other branch resets both labels to
                                        ' black and not bold.
                                        Me.lblActualStart.Appearance.ForeColor = System.Drawing.Color.DarkSlateBlue
                                        Me.lblActualStart.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True

                                        'update labels
                                        Me.lblEndTime.Appearance.ForeColor = System.Drawing.Color.DarkSlateBlue
                                        Me.lblEndTime.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                                    Else
                                        lblActualStart.Text = "----"
                                        Me.actualStartText = lblActualStart.Text
                                        lblEndTime.Text = "----"

                                        'update labels
                                        Me.lblActualStart.Appearance.ForeColor = Color.Black
                                        Me.lblActualStart.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                                        'update labels
                                        Me.lblEndTime.Appearance.ForeColor = Color.Black
                                        Me.lblEndTime.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                                    End If
                                Else
                                    lblActualStart.Text = "----"
                                    Me.actualStartText = lblActualStart.Text
                                    lblEndTime.Text = "----"

                                    'update labels
                                    Me.lblActualStart.Appearance.ForeColor = Color.Black
                                    Me.lblActualStart.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                                    'update labels
                                    Me.lblEndTime.Appearance.ForeColor = Color.Black
                                    Me.lblEndTime.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                                End If

                            Else

                                'Both stpeCandidate and its parent could be Nothing; This means
                                'that the program event never specified it in the first place
                                'One possible cause is that the controller's current day
                                'is due to change imediately
                                lblActualStart.Text = "----"
                                Me.actualStartText = lblActualStart.Text
                                lblEndTime.Text = "----"

                                'update labels
                                Me.lblActualStart.Appearance.ForeColor = Color.Black
                                Me.lblActualStart.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                                'update labels
                                Me.lblEndTime.Appearance.ForeColor = Color.Black
                                Me.lblEndTime.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False

                            End If

                        Else
                            lblActualStart.Text = "----"
                            Me.actualStartText = lblActualStart.Text
                            lblEndTime.Text = "----"

                            'update labels
                            Me.lblActualStart.Appearance.ForeColor = Color.Black
                            Me.lblActualStart.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                            'update labels
                            Me.lblEndTime.Appearance.ForeColor = Color.Black
                            Me.lblEndTime.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False

                        End If

                    End If

                    ' Both format settings, and both sides of the comparison in the 24-hour
                    ' branch, give the entry control FormatTime of the configured StartTime, so an
                    ' unparseable value shows as "OFF".
                    If IMMSTools.GetTimeFormatSetting() = "12 Hour" Then
                        CtlStartTimeEntry1.StartTime = FormatTime(_program.ProgramStartTimes(currentIndex).StartTime)

                        If _program.ProgramStartTimes(currentIndex).IsOff Then
                        End If
                    Else
                        If String.Compare(_program.ProgramStartTimes(currentIndex).StartTime, GenericCommManager.I18n.GetString("EMUL_OFF_148"), True) = 0 Then
                            CtlStartTimeEntry1.StartTime = FormatTime(_program.ProgramStartTimes(currentIndex).StartTime)
                        Else
                            CtlStartTimeEntry1.StartTime = FormatTime(_program.ProgramStartTimes(currentIndex).StartTime)
                        End If

                        If _program.ProgramStartTimes(currentIndex).IsOff Then
                        End If
                    End If

                End If

                ' Reached after every redraw that has a program and throws nothing; an exception
                ' earlier skips it.
                Me.CtlStartTimeEntry1.lblTime.Visible = True
                Me.CtlStartTimeEntry1.lblTime.BringToFront()
            Catch ex As Exception
                exceptionHandler.HandleException(ex, True)
            End Try
        Finally
        End Try
    End Sub

#Region "Component Designer generated DIMs"

    'The time that the program really starts.
    Dim actualStartText As String = ""


    ''' <summary>
    ''' Lets Populate marshal a call to itself through Control.Invoke.
    ''' </summary>
    Private Delegate Sub PopulateCallback()
#End Region

#Region "Component Designer generated code"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The labels exist only after InitializeComponent, so this styling has to follow it; both
        ' labels get the same styling apart from their gradient style values.
        Try
            Me.lblActualStart.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            Me.lblActualStart.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
            Me.lblActualStart.Appearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
            Me.lblActualStart.Appearance.BackGradientStyle = CType(28, Infragistics.Win.GradientStyle)
            Me.lblActualStart.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer))
            Me.lblActualStart.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
            Me.lblActualStart.BorderStyleOuter = CType(8, Infragistics.Win.UIElementBorderStyle)

            Me.lblEndTime.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            Me.lblEndTime.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
            Me.lblEndTime.Appearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
            Me.lblEndTime.Appearance.BackGradientStyle = CType(25, Infragistics.Win.GradientStyle)
            Me.lblEndTime.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(217, Byte), Integer))
            Me.lblEndTime.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
            Me.lblEndTime.BorderStyleOuter = CType(8, Infragistics.Win.UIElementBorderStyle)

        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    Private Sub CommitStartTimes()
        Try
            ' The flag is cleared before the redraw and emulator run, so a second Leave arriving
            ' meanwhile, or right after, finds nothing to commit.
            If startTimeChanged = True Then
                startTimeChanged = False
                ' Sorted first so that UpdateUsedStarts subscribers and the redraw see the start
                ' times in order.
                Program.ProgramStartTimes.Sort()
                RaiseEvent UpdateUsedStarts(Me, Program)


                ' currentIndex is left unchanged, so after the sort the display may show a
                ' different start time from the one just edited.
                Me.Populate()

                Program.Controller.RunEmulator(True)

                'After the emulation is run, we don't want it to run
                'again, so set startTimeChanged = False
                startTimeChanged = False

            End If
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Each change writes the same value to both StartTime and EmulatedStart of the current entry
    ''' at once; sorting and the emulator run wait until a Leave. An out-of-range index or a missing
    ''' program throws, and the exception goes to the handler.
    ''' </summary>
    Private Sub CtlStartTimeEntry1_Change(ByVal o As Object, ByVal value As String) Handles CtlStartTimeEntry1.Change
        Try
            startTimeChanged = True
            'Update the program start time
            Program.ProgramStartTimes(currentIndex).StartTime = value
            Program.ProgramStartTimes(currentIndex).EmulatedStart = value
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub lblActualStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblActualStart.Click
        ' If the entry control had focus, moving focus here can raise its Leave and so commit any
        ' pending edit.
        Me.txtBoxFocus.Focus()
    End Sub
    Private Sub lblEndTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEndTime.Click
        Me.txtBoxFocus.Focus()
    End Sub

    ''' <summary>
    ''' Together with the control's own Leave this can fire twice for one exit, and startTimeChanged
    ''' makes the second call a no-op.
    ''' </summary>
    Private Sub CtlStartTimeEntry1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CtlStartTimeEntry1.Leave
        Try
            CommitStartTimes()

        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ctlStartTimesList_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        Try
            CommitStartTimes()

        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' This event may come from another thread; Populate marshals itself onto the control's thread
    ''' before touching the labels.
    ''' </summary>
    Private Sub Controller_RefreshProgramStarts() Handles _controller.RefreshProgramStarts
        Try
            Populate()
        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region
End Class
