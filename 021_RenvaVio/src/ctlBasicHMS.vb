' Lets a user type or step a duration in a text box with a side scroll bar, and converts between
' that text and a number of seconds. The text layout depends on the controller type and the
' AlarmDelay flag. Typed text, arrow keys and scroll clicks all end in the same path: CvtTimeToInt
' parses the text, Min5 clamps it to the controller's limits, and CvtIntToTime rewrites the text
' and the stored TimeSpan. A Controller must be set before any of this gives a value other than
' zero, and ControllerType chooses the format. The Change event carries the new text and fires
' once per pending edit, tracked by a shared flag.
Option Compare Text

Imports L337Toolkit

''' <summary>
''' Time entry box that keeps its value as seconds and formats it per controller type: h:mm for
''' SRC, PROC and ICC, h:mm:ss for ACC and ACCDecoder, and mm:ss for their alarm delays.
''' </summary>
Public Class ctlBasicHMS
    Public Delegate Sub ChangeEventHandler(ByVal runT As String)
    Public Event Change As ChangeEventHandler

    Public Enum TimeEntryDisplayType
        TextEntryOnly
        TextAndUpDown
    End Enum

#Region "Private Member Variables"
    Private Const iSivalTo As Integer = 1
    ''' <summary>
    ''' Written by the Time setter and also by every CvtIntToTime call for SRC, PROC, ICC, ACC and
    ''' ACCDecoder, so after an edit it holds the last formatted value rather than only what a
    ''' caller set.
    ''' </summary>
    Private mTime As System.TimeSpan
    Private mController As IMSCore.CoreFramework.ControllerBase
    Private mControllerType As IMSCore.IMMSEnums.ControllerType_e
    ''' <summary>
    ''' Last parsed and clamped value in seconds, written by ChangeTime and again when the box is
    ''' validated.
    ''' </summary>
    Private mnTime As Integer
    ''' <summary>
    ''' Set by typed digits, backspace and scroll events, and cleared whenever Change is raised;
    ''' Enter and Validated raise Change only while it is set, so one edit is not reported twice.
    ''' </summary>
    Private mNeedToRaiseChangedEvent As Boolean
    Private mExceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlMMHHSS")

    ''' <summary>
    ''' Switches ACC and ACCDecoder to mm:ss with a 3599 s ceiling.
    ''' </summary>
    Private mbAlarmDelay As Boolean = False

#End Region

    ''' <summary>
    ''' Changing this does not redraw the text; the new format appears on the next step, edit or
    ''' validation.
    ''' </summary>
    Public Property AlarmDelay() As Boolean
        Set(ByVal Value As Boolean)
            mbAlarmDelay = Value
        End Set
        Get
            Return mbAlarmDelay
        End Get
    End Property

#Region "Properties"
    Public Overrides Property Text() As String
        Set(ByVal Value As String)
            Try
                txtTime.Text = Value
            Catch ex As Exception
                mExceptionHandler.HandleException(ex, True)
            End Try

        End Set
        Get
            Return txtTime.Text
        End Get
    End Property

    Public Property Time() As System.TimeSpan
        Set(ByVal Value As System.TimeSpan)
            mTime = Value
            ' Redraws the text at once, clamped and formatted for the current controller type.
            ShowTime()
        End Set
        Get
            Return mTime
        End Get
    End Property

    Public Property Controller() As IMSCore.CoreFramework.ControllerBase
        Set(ByVal Value As IMSCore.CoreFramework.ControllerBase)
            mController = Value
            ' ShowTime runs before the type is copied below, so the text is formatted with
            ' whatever ControllerType was set earlier; setting Time again afterwards gives the new
            ' type's format.
            ShowTime()
            If Value IsNot Nothing Then
                mControllerType = Value.ControllerType
            End If
        End Set
        Get
            Return mController
        End Get
    End Property

    ''' <summary>
    ''' Setting this alone does not redraw the text, and the Controller setter overwrites it with
    ''' the controller's own type.
    ''' </summary>
    Public Property ControllerType() As IMSCore.IMMSEnums.ControllerType_e
        Set(ByVal Value As IMSCore.IMMSEnums.ControllerType_e)
            mControllerType = Value
        End Set
        Get
            Return mControllerType
        End Get
    End Property

#End Region
    Private Sub ShowTime()
        Dim backColor As Color
        Try
            If mTime.Equals(Nothing) Then
                txtTime.Text = "<H:MM:SS>"
                Return
            End If
            ' Clamping first means a Time above the maximum shows as the maximum, and the
            ' formatting call writes the clamped value back into mTime; without a controller Min5
            ' gives 0 and the text becomes "00:00".
            Dim nSeconds As Integer = Me.Min5(CInt(mTime.TotalSeconds))
            Dim stime As String = CvtIntToTime(nSeconds)
            txtTime.Text = stime
            backColor = Color.White
        Catch ex As Exception
            ' A failure while clamping or formatting keeps the old text and marks the box red
            ' instead of raising to the caller.
            backColor = Color.Red
        Finally
            txtTime.BackColor = backColor
        End Try

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Needed so the Validating and Validated handlers below run when focus leaves the box.
        txtTime.CausesValidation = True

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Time Conversion"
    ''' <summary>
    ''' Returns 0 when there is no controller, for empty text (the function exits with its default
    ''' value), and when any step throws, after the handler reports it.
    ''' </summary>
    Public Function CvtTimeToInt(ByVal strTime As String) As Integer
        'Note: Integer value is number of seconds.
        If mController Is Nothing Then
            Return 0
        End If

        Try
            Dim runTime As Integer
            Dim sTime() As String
            ' Text without a colon counts as whole minutes for every type, so "90" gives 5400.
            If InStr(strTime, ":", CompareMethod.Text) <= 0 Then
                If strTime.Length = 0 Then
                    Exit Function
                Else
                    If CInt(strTime) > Int32.MaxValue Then
                        runTime = Int32.MaxValue
                    Else
                        runTime = CInt(strTime) * 60
                    End If
                End If
            Else
                sTime = strTime.Split(":"c)
                If sTime(0).Length = 0 Then
                    ' An empty hours part becomes "0", so ":45" reads as 0 hours and 45 minutes
                    ' (2700) for h:mm types; the second part is only filled in when the first was
                    ' not empty.
                    sTime(0) = 0
                ElseIf sTime(1).Length = 0 Then
                    sTime(1) = 0
                End If

                ' Types other than ACC and ACCDecoder read h:mm, so "1:30" gives 5400. Parts
                ' past the second are ignored.
                If mControllerType <> IMSCore.IMMSEnums.ControllerType_e.ACC AndAlso mControllerType <> IMSCore.IMMSEnums.ControllerType_e.ACCDecoder Then
                    If sTime(0).Length > 0 Then
                        ' hh:mm
                        If (Val(Trim(sTime(0))) * 3600) + (Val(Trim(sTime(1))) * 60) > Int32.MaxValue Then
                            runTime = Int32.MaxValue
                        Else
                            runTime = CInt((Val(Trim(sTime(0))) * 3600) + (Val(Trim(sTime(1))) * 60))
                        End If
                    Else
                        ' mm
                        If CInt(strTime) > Int32.MaxValue Then
                            runTime = Int32.MaxValue
                        Else
                            runTime = CInt(strTime) * 60
                        End If

                    End If
                ElseIf Me.AlarmDelay Then

                    If sTime(0).Length > 0 Then
                        ' mm:ss
                        If (Val(Trim(sTime(0))) * 60) + (Val(Trim(sTime(1)))) > 3600 Then
                            runTime = 3599
                        Else
                            runTime = CInt((Val(Trim(sTime(0))) * 60) + (Val(Trim(sTime(1)))))
                        End If
                    End If
                Else
                    ' Two parts are padded to h:mm:00, so "1:30" means one hour thirty (5400) here
                    ' too, while "1:02:03" gives 3723; an empty seconds part counts as 0.
                    If sTime.Length = 2 Then
                        strTime = sTime(0) + ":" + sTime(1) + ":00"
                        sTime = strTime.Split(":"c)
                    ElseIf sTime(2).Length = 0 Then
                        sTime(2) = 0
                    End If
                    If (Val(Trim(sTime(0))) * 3600) + (Val(Trim(sTime(1))) * 60) + Val(Trim(sTime(2))) > Int32.MaxValue Then
                        runTime = Int32.MaxValue
                    Else
                        runTime = CInt((Val(Trim(sTime(0))) * 3600) + (Val(Trim(sTime(1))) * 60) + CInt(Trim(sTime(2))))
                    End If
                End If
            End If
            Return runTime
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Function ' CvtTimeToInt 

    ''' <summary>
    ''' Returns "00:00" without a controller, and Nothing, leaving mTime unchanged, for Unknown or
    ''' any type not listed.
    ''' </summary>
    Public Function CvtIntToTime(ByVal iTime As Integer) As String
        Dim newTSpan As New System.TimeSpan(0)
        If mController Is Nothing Then
            Return "00:00"
        End If

        Try
            Select Case mControllerType
                Case IMSCore.IMMSEnums.ControllerType_e.SRC, IMSCore.IMMSEnums.ControllerType_e.PROC, IMSCore.IMMSEnums.ControllerType_e.ICC
                    ' h:mm
                    newTSpan = System.TimeSpan.FromSeconds(iTime)

                    mTime = newTSpan
                    CvtIntToTime = Format(newTSpan.Hours, "0") + ":" + Format(newTSpan.Minutes, "00")

                Case IMSCore.IMMSEnums.ControllerType_e.ACC, IMSCore.IMMSEnums.ControllerType_e.ACCDecoder
                    ' mm:ss for alarm delays, otherwise h:mm:ss
                    newTSpan = System.TimeSpan.FromSeconds(iTime)

                    mTime = newTSpan
                    If Me.AlarmDelay Then
                        ' Minutes excludes whole hours, which is why alarm delays are held to
                        ' 3599; 150 gives "02:30".
                        CvtIntToTime = Format(newTSpan.Minutes, "00") + ":" + Format(newTSpan.Seconds, "00")
                    Else
                        ' For example 3723 gives "1:02:03".
                        CvtIntToTime = Format(newTSpan.Hours, "0") + ":" + Format(newTSpan.Minutes, "00") + ":" + Format(newTSpan.Seconds, "00")
                    End If

                Case IMSCore.IMMSEnums.ControllerType_e.Unknown

            End Select
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Function ' CvtIntToTime(ByVal iTime As Integer) As String

#End Region
    Private Sub txtTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTime.KeyDown
        Dim runT As String
        Try
            ' Up and Down always raise Change after stepping and reformatting; Enter reformats,
            ' selects the text for the next entry and raises Change only if a digit or backspace
            ' was typed since the last raise.
            Select Case e.KeyCode
                Case Keys.Up
                    ConvertMinutes(True)
                    ChangeTime()
                    runT = txtTime.Text
                    RaiseEvent Change(runT)
                    mNeedToRaiseChangedEvent = False

                Case Keys.Down
                    ConvertMinutes(False)
                    ChangeTime()
                    runT = txtTime.Text
                    RaiseEvent Change(runT)
                    mNeedToRaiseChangedEvent = False

                Case Keys.Enter
                    ChangeTime()
                    txtTime.SelectAll()
                    runT = txtTime.Text
                    If mNeedToRaiseChangedEvent Then
                        RaiseEvent Change(runT)
                        mNeedToRaiseChangedEvent = False
                    End If

            End Select

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Steps the current text by one unit and wraps at the ends: stepping up at or past the maximum
    ''' runtime gives 0, and stepping down from 0 gives the maximum. The text is parsed and clamped
    ''' first, so an out-of-range entry is pulled into range before the step.
    ''' </summary>
    Private Sub ConvertMinutes(ByVal bUp As Boolean)
        Try
            Dim tInt As Integer = Me.Min5(CvtTimeToInt(txtTime.Text))

            If mController Is Nothing Then
                ' Without a controller, CvtTimeToInt and Min5 both return 0 and CvtIntToTime
                ' returns "00:00", so the text ends as "00:00" whatever the step.
                Dim rules As New ControllerEmulation.IMMSControllerRules.ACCRules
                If bUp Then
                    If tInt < rules.MaxRuntime * 60 Then
                        tInt += 60
                    Else
                        tInt = 0
                    End If
                Else
                    If tInt > 0 Then
                        tInt -= 60    'Decrement by 60 seconds = One minute.
                    Else
                        tInt = rules.MaxRuntime * 60
                    End If
                End If
                txtTime.Text = Me.CvtIntToTime(tInt)
            Else
                Select Case mControllerType
                    Case IMSCore.IMMSEnums.ControllerType_e.SRC
                        If bUp Then
                            If tInt < (mController.Rules.MaxRuntime * 60) Then
                                tInt += 60    'Increment by 60 seconds = One minute.
                            Else
                                tInt = 0
                            End If
                        Else
                            If tInt > 0 Then
                                tInt -= 60    'Decrement by 60 seconds = One minute.
                            Else
                                tInt = mController.Rules.MaxRuntime * 60
                            End If
                        End If

                    Case IMSCore.IMMSEnums.ControllerType_e.PROC
                        If bUp Then
                            If tInt < (mController.Rules.MaxRuntime * 60) Then
                                tInt += 60    'Increment by 60 seconds = One minute.
                            Else
                                tInt = 0
                            End If
                        Else
                            If tInt > 0 Then
                                tInt -= 60    'Decrement by 60 seconds = One minute.
                            Else
                                tInt = mController.Rules.MaxRuntime * 60
                            End If
                        End If

                    Case IMSCore.IMMSEnums.ControllerType_e.ICC
                        If bUp Then
                            ' ICC wraps only on an exact match with the maximum. For example, up
                            ' from 7200 gives 7800, down from 7800 gives 7200, and down from 7200
                            ' gives 7140. Min5 floors ICC values of two hours or more to
                            ' ten-minute multiples, which keeps the larger steps aligned.
                            If tInt = (mController.Rules.MaxRuntime * 60) Then
                                tInt = 0
                            ElseIf tInt < 7200 Then
                                tInt += 60    'Increment by one minute up to two hours.
                            Else
                                tInt += 600   'Increment by ten minutes above two hours.
                            End If
                        Else
                            If tInt = 0 Then
                                tInt = mController.Rules.MaxRuntime * 60
                            ElseIf tInt <= 7200 Then
                                tInt -= 60    'Decrement by one minute up to two hours.
                            Else
                                tInt -= 600   'Decrement by ten minutes above two hours.
                            End If
                        End If

                    Case IMSCore.IMMSEnums.ControllerType_e.ACC, IMSCore.IMMSEnums.ControllerType_e.ACCDecoder
                        If bUp Then
                            If Me.AlarmDelay Then
                                ' Alarm delays wrap at 3599 (59:59) instead of at the controller's
                                ' maximum runtime.
                                If tInt < 3599 Then
                                    tInt += 60    'Increment by 60 seconds = One minute.
                                Else
                                    tInt = 0
                                End If

                            ElseIf tInt < (mController.Rules.MaxRuntime * 60) Then
                                tInt += 60    'Increment by 60 seconds = One minute.
                            Else
                                tInt = 0
                            End If
                        Else

                            If tInt > 0 Then
                                ' Values under a minute, such as 30 s in an alarm delay, drop to 0
                                ' rather than going negative.
                                If tInt >= 60 Then
                                    tInt -= 60    'Decrement by 60 seconds = One minute.
                                Else
                                    tInt = 0
                                End If
                            Else
                                If Me.AlarmDelay Then
                                    tInt = 3599
                                Else
                                    tInt = mController.Rules.MaxRuntime * 60
                                End If
                            End If
                        End If

                    Case IMSCore.IMMSEnums.ControllerType_e.Unknown

                End Select
                txtTime.Text = Me.CvtIntToTime(tInt)
            End If

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Clamps a seconds value to what the controller type allows. It returns 0 without a
    ''' controller, for Unknown or unlisted types, and when the checks throw before a value is set.
    ''' </summary>
    Private Function Min5(ByVal value As Integer) As Integer
        Dim newValue As Integer
        ' The limit test uses whole minutes, so with a MaxRuntime of 60 a value of 3659 s counts
        ' as 60 minutes, is not above the limit and is kept, while 3660 s counts as 61 and is cut
        ' to 3600.
        Dim checkValue As Integer = value \ 60    'Convert from seconds to minutes.

        If mController Is Nothing Then
            Return 0
        End If

        Try
            Select Case mControllerType
                Case IMSCore.IMMSEnums.ControllerType_e.SRC

                    If checkValue > mController.Rules.MaxRuntime Then
                        newValue = mController.Rules.MaxRuntime * 60
                    Else
                        newValue = value
                    End If


                Case IMSCore.IMMSEnums.ControllerType_e.PROC
                    If checkValue > mController.Rules.MaxRuntime Then
                        newValue = mController.Rules.MaxRuntime * 60
                    Else
                        newValue = value
                    End If


                Case IMSCore.IMMSEnums.ControllerType_e.ACC, IMSCore.IMMSEnums.ControllerType_e.ACCDecoder
                    If Me.AlarmDelay Then
                        ' Capping at 3599 keeps the mm:ss text free of an hours part.
                        If value >= 3600 Then
                            newValue = 3599
                        Else
                            newValue = value
                        End If
                    Else
                        If checkValue > mController.Rules.MaxRuntime Then
                            newValue = mController.Rules.MaxRuntime * 60
                        Else
                            newValue = value
                        End If
                    End If

                Case IMSCore.IMMSEnums.ControllerType_e.ICC
                    If checkValue > mController.Rules.MaxRuntime Then
                        newValue = mController.Rules.MaxRuntime * 60
                    Else
                        ' Below two hours ICC keeps any value; from two hours on it is floored to
                        ' ten minutes, so 7799 becomes 7200.
                        If checkValue < 2 * 60 Then
                            newValue = value
                        Else
                            newValue = (value \ 600) * 600
                        End If
                    End If
                Case IMSCore.IMMSEnums.ControllerType_e.Unknown
            End Select
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
        Return newValue
    End Function

    Private Sub txtTime_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTime.KeyPress
        Try
            ' Only digits, backspace, colon and Enter reach the box; digits and backspace also
            ' mark a pending Change, but a colon alone does not.
            If Char.IsDigit(e.KeyChar) Then
                e.Handled = False
                mNeedToRaiseChangedEvent = True
            ElseIf e.KeyChar = ControlChars.Back Then
                e.Handled = False
                mNeedToRaiseChangedEvent = True
            ElseIf e.KeyChar = ":"c Then
                e.Handled = False
            ElseIf e.KeyChar = ControlChars.Cr Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Parses, clamps and rewrites the text so the box always shows the normalized value; the same
    ''' sequence runs on validation. For example, an ACC alarm delay typed as "75:00" parses to 3599
    ''' and shows "59:59".
    ''' </summary>
    Private Sub ChangeTime()

        Dim test As String
        Dim TimInt As Integer

        Try
            test = txtTime.Text
            TimInt = CvtTimeToInt(test)

            TimInt = Me.Min5(TimInt)


            mnTime = TimInt

            test = CvtIntToTime(TimInt)
            txtTime.Text = test
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the box loses focus and rewrites the text in normalized form before Validated
    ''' reports the change.
    ''' </summary>
    Private Sub txtTime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTime.Validating
        Dim test As String
        Dim TimInt As Integer

        Try
            test = txtTime.Text
            TimInt = CvtTimeToInt(test)

            TimInt = Me.Min5(TimInt)

            mnTime = TimInt

            test = CvtIntToTime(TimInt)
            txtTime.Text = test
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    Public Sub SelectAll()
        Try
            txtTime.SelectAll()
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Besides giving focus, this places the scroll bar and resizes the text box against it, so the
    ''' layout follows the control's current size.
    ''' </summary>
    Public Overloads Sub [Select]()
        Try
            MyBase.Select()
            txtTime.Select()

            VScrollBar1.BringToFront()
            SetUpScroller()

            'Make sure the text box does not overlap the scroller
            txtTime.Width = Me.Width - VScrollBar1.Width
            txtTime.Height = Me.Height - iSivalTo

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)

        Try
            SetUpScroller()
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Pins the scroll bar to the right edge at the control's height less iSivalTo; it is called on
    ''' load, on enter and from Select so it follows resizing.
    ''' </summary>
    Private Sub SetUpScroller()
        Try
            VScrollBar1.Left = Me.Width - VScrollBar1.Width  'Move it to the right side of the user control
            VScrollBar1.Top = 0
            VScrollBar1.Height = Me.Height - iSivalTo
            VScrollBar1.Visible = True
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try


    End Sub
    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        Dim runT As String

        Try
            ' The flag is set before the null check, so even an ignored scroll event leaves a
            ' pending Change for Enter or Validated.
            mNeedToRaiseChangedEvent = True
            If e Is Nothing Then Exit Sub
            ' Increment events step the time down and SmallDecrement steps it up, while
            ' LargeDecrement does nothing. Each handled step raises Change at once.
            Select Case e.Type
                Case ScrollEventType.SmallIncrement, ScrollEventType.LargeIncrement
                    ConvertMinutes(False)
                    ChangeTime()
                    runT = txtTime.Text
                    RaiseEvent Change(runT)
                    mNeedToRaiseChangedEvent = False

                Case ScrollEventType.SmallDecrement
                    ConvertMinutes(True)
                    ChangeTime()
                    runT = txtTime.Text
                    RaiseEvent Change(runT)
                    mNeedToRaiseChangedEvent = False

                Case ScrollEventType.LargeDecrement

            End Select


        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            SetUpScroller()
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs after validation has normalized the text, so the reported text is the formatted value.
    ''' </summary>
    Private Sub txtTime_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTime.Validated
        Dim runT As String = txtTime.Text
        If mNeedToRaiseChangedEvent Then
            RaiseEvent Change(runT)
            mNeedToRaiseChangedEvent = False
        End If
    End Sub

End Class
