' Provides a time-entry control made of an hour box, a minute box, a separator label and an AM/PM
' box, with the current value kept in m_Hour, m_Minute, m_AMPM and the formatted string m_Time.
' Setting Time parses the text in SetTimeByString, which fills those fields and pushes them to the
' boxes through SetTextBoxesToCurrentValues. Arrow keys step the value through IncrementTimeValue,
' which builds a Date, adds hours or minutes, formats it back to a short time string and parses it
' again. Edits that are typed are clamped in the Validating handlers, then the Validated handlers
' rebuild m_Time through SetTime and raise ValueChanged. Option Compare Text makes every "="
' string comparison here case-insensitive, so a typed "pm" matches the PM value.
Option Compare Text

Imports System.Globalization
Imports IMSCore.IMMSTools
Imports GenericCommManager

Partial Public Class ctlTimeControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set the font that we want for the text boxes
        Try
            ' TimeSeparator comes from the current DateTimeFormatInfo and falls back to ":" if
            ' reading it throws.
            lblCOLONHahaha.Text = TimeSeparator
            txtHour.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Point, CType(0, Byte))

            txtMinute.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Point, CType(0, Byte))

            txtAMPM.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9, I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Point, CType(0, Byte))
            lblCOLONHahaha.Font = New Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25, I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Point, CType(0, Byte))
            ' Text is left in the case typed, because the AM/PM comparisons ignore case anyway.
            txtAMPM.CharacterCasing = CharacterCasing.Normal
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

#Region " Enums & local variables "
    Private m_Hour As Integer = 0
    Private m_Minute As Integer = 0
    Private m_AMPM As String = I18n.FormatAMPMValue("AM")
    Private m_TimeInterval As TimeSpan
    ''' <summary>
    ''' Text returned by the Time property, rebuilt by SetTimeByString, SetTime and the AM/PM toggle
    ''' paths.
    ''' </summary>
    Private m_Time As String
    ''' <summary>
    ''' True only while SetTextBoxesToCurrentValues writes the boxes, so txtAMPM_TextChanged does
    ''' not call SetTime and raise ValueChanged for a write made by code.
    ''' </summary>
    Private m_DoTextChanged As Boolean
    ''' <summary>
    ''' Set when the user types a digit or presses Up or Down in the hour box, and cleared after
    ''' ValueChanged is raised; Enter in the AM/PM box raises the event only while it is set.
    ''' </summary>
    Private m_SetByUser As Boolean

    Public Event ValueChanged(ByVal sender As Object)

    Private m_USERMANAGER As New L337Toolkit.UnexpectedExceptionHandler("ctlTimeControl")

    Private Enum TimeValueOverrideType_e
        Hour
        Minute
    End Enum
#End Region

#Region " Custom Public Properties "
    ''' <summary>
    ''' The getter returns the last string that was built, not one read from the boxes, so text
    ''' typed into a box shows up here only after that box validates.
    ''' </summary>
    Public Property Time() As String
        Get
            Time = m_Time
        End Get
        Set(ByVal Value As String)
            SetTimeByString(Value)
        End Set
    End Property

    Public ReadOnly Property Hour24() As Boolean
        Get
            Hour24 = Is24HourFormat()
        End Get
    End Property
#End Region

#Region " Time processing functions "

    ''' <summary>
    ''' Copies the fields into the boxes. The minute is padded to two digits (5 becomes "05") and
    ''' the hour is not. The AM/PM box is hidden in 24-hour mode.
    ''' </summary>
    Private Sub SetTextBoxesToCurrentValues()
        Try
            m_DoTextChanged = True
            txtHour.Text = m_Hour
            txtMinute.Text = Format(m_Minute, "00")
            txtAMPM.Text = m_AMPM

            If Me.Hour24 Then
                txtAMPM.Visible = False
            Else
                txtAMPM.Visible = True
            End If
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        Finally
            ' Reset in Finally, so the TextChanged guard is released even if a write throws.
            m_DoTextChanged = False
        End Try
    End Sub

    Private ReadOnly Property TimeSeparator() As String
        Get
            Dim tagDTFI As DateTimeFormatInfo = GetCurrentDateTimeFormatInfo()

            Try
                TimeSeparator = tagDTFI.TimeSeparator
            Catch ex As Exception
                TimeSeparator = ":"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Any string that IsDate accepts is reduced to its time of day. In 12-hour mode hour 0 becomes
    ''' 12 and hours 13 to 23 lose 12, so "14:05" gives hour 2, minute 5, PM and m_Time of 2,
    ''' separator, "05", a space and the PM value.
    ''' </summary>
    Private Sub SetTimeByString(ByVal time As String)
        'Expects "hh:mm am" or "hh:mm pm"
        Dim bParsedSuccessful As Boolean
        Dim omtDateObj As Date
        Dim invCast As InvalidCastException
        Try
            If IsDate(time) Then
                omtDateObj = TimeValue(time)
                Me.m_TimeInterval = omtDateObj.TimeOfDay
                ' The flag only records 24-hour mode. In that mode the suffix is left off m_Time
                ' for hours from 12 up and is still appended below 12.
                If Hour24 Then
                    m_Hour = m_TimeInterval.Hours
                    bParsedSuccessful = True
                Else
                    bParsedSuccessful = False
                    If m_TimeInterval.Hours > 12 Then
                        m_Hour = m_TimeInterval.Hours - 12
                    ElseIf m_TimeInterval.Hours = 0 Then
                        m_Hour = 12
                    Else
                        m_Hour = m_TimeInterval.Hours
                    End If
                End If
                m_Minute = m_TimeInterval.Minutes
                If m_TimeInterval.Hours >= 12 Then
                    m_AMPM = I18n.FormatAMPMValue("PM")
                    If bParsedSuccessful Then
                        m_Time = m_Hour & TimeSeparator & Format(m_Minute, "00")
                    Else
                        m_Time = m_Hour & TimeSeparator & Format(m_Minute, "00") & " " & m_AMPM
                    End If
                Else
                    m_AMPM = I18n.FormatAMPMValue("AM")
                    m_Time = m_Hour & TimeSeparator & Format(m_Minute, "00") & " " & m_AMPM
                End If
                SetTextBoxesToCurrentValues()
            Else
                ' Text that is not a date resets the control to midnight, shown as 0:00 in 24-hour
                ' mode or 12:00 AM otherwise, and the suffix is appended in both modes.
                If Hour24 Then
                    m_Hour = 0
                    m_Minute = 0
                    m_AMPM = I18n.FormatAMPMValue("AM")
                    m_TimeInterval = TimeSpan.Zero
                Else
                    m_Hour = 12
                    m_Minute = 0
                    m_AMPM = I18n.FormatAMPMValue("AM")
                    m_TimeInterval = CDate("12" & TimeSeparator & "00").TimeOfDay
                End If

                m_Time = m_Hour & TimeSeparator & Format(m_Minute, "00") & " " & m_AMPM
                SetTextBoxesToCurrentValues()
            End If
        Catch invCast
            m_USERMANAGER.HandleException(invCast, True)
        Catch ex As Exception
            ' Other failures reset only the hour and minute fields. m_Time and the boxes keep
            ' their previous contents.
            m_Hour = 12
            m_Minute = 0
        End Try

    End Sub
#End Region

#Region " Control events "
    ''' <summary>
    ''' Clicking selects the whole box, so the next digit replaces the value instead of being
    ''' inserted.
    ''' </summary>
    Private Sub SelectText(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtHour.MouseDown, txtMinute.MouseDown
        CType(sender, TextBox).SelectAll()
    End Sub
    Private Sub txtHour_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHour.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Up
                    m_SetByUser = True
                    e.Handled = True
                    IncrementTimeValue(1)
                Case Keys.Down
                    m_SetByUser = True
                    e.Handled = True
                    IncrementTimeValue(-1)
                Case Keys.Right
                    If txtHour.SelectionStart = txtHour.Text.Length Then
                        e.Handled = True
                        txtMinute.Focus()
                    End If
                Case Keys.Enter
                    ' Moving focus away and back runs txtHour's Validating and Validated handlers,
                    ' so the typed hour is clamped and committed before the box is selected again.
                    Me.Focus()
                    txtMinute.Focus()
                    txtHour.Focus()
                    txtHour.SelectAll()
                ' Delete is left unhandled so the text box does its normal deletion.
                Case Keys.Delete
                    'Dont disrupt the Time
                Case Else
                    ' Other keys are marked handled here. Digit entry is filtered separately in
                    ' txtHour_KeyPress.
                    e.Handled = True
            End Select
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub
    Private Sub txtMinute_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMinute.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Up
                    e.Handled = True
                    ' False makes IncrementTimeValue step minutes instead of hours.
                    IncrementTimeValue(1, False)
                    ' With the caret at 0, a following Left press moves to the hour box.
                    txtMinute.SelectionStart = 0
                Case Keys.Down
                    e.Handled = True
                    IncrementTimeValue(-1, False)
                    txtMinute.SelectionStart = 0
                Case Keys.Left
                    If txtMinute.SelectionStart = 0 Then
                        e.Handled = True
                        txtHour.Focus()
                    End If
                Case Keys.Enter
                    ' Same focus bounce as in the hour box, so that the minute is validated and
                    ' committed.
                    Me.Focus()
                    txtHour.Focus()
                    txtMinute.Focus()
                    txtMinute.SelectAll()
                Case Keys.Right
                    If txtMinute.SelectionStart = txtMinute.Text.Length Then
                        e.Handled = True
                        txtAMPM.Focus()
                    End If
                Case Keys.Delete
                    'Dont disrupt the Time
                Case Else
                    e.Handled = True
            End Select
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub
    Private Sub txtAMPM_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAMPM.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down
                    ToggleAMPM()
                    ' The suffix is always appended here, and ValueChanged is raised on every
                    ' toggle.
                    m_Time = m_Hour & TimeSeparator & Format(m_Minute, "00") & " " & m_AMPM
                    e.Handled = True
                    RaiseEvent ValueChanged(Me)
                    m_SetByUser = False
                Case Keys.Left
                    If txtAMPM.SelectionStart = 0 Then
                        e.Handled = True
                        txtMinute.Focus()
                    End If
                Case Keys.Enter
                    Me.Focus()
                    txtAMPM.Focus()
                    txtAMPM.SelectAll()
                    ' Enter raises ValueChanged only if an hour edit by the user is still pending.
                    If m_SetByUser Then
                        RaiseEvent ValueChanged(Me)
                        m_SetByUser = False
                    End If
            End Select
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ToggleAMPM()
        ' The comparison ignores case, so any casing of the AM value flips to PM and everything
        ' else flips to AM. Only m_AMPM changes, and m_Hour and m_TimeInterval stay the same.
        If m_AMPM = I18n.FormatAMPMValue("AM") Then
            m_AMPM = I18n.FormatAMPMValue("PM")
        Else
            m_AMPM = I18n.FormatAMPMValue("AM")
        End If
        SetTextBoxesToCurrentValues()
    End Sub

    ''' <summary>
    ''' Steps the time by value hours, or by value minutes when hourMinute is False. The Date starts
    ''' on the first day of year 1, so a step below midnight throws and is caught.
    ''' </summary>
    Private Sub IncrementTimeValue(ByVal value As Integer, Optional ByVal hourMinute As Boolean = True)
        Try
            Dim timeChanged As Boolean
            Dim omtDateObj As New Date

            Dim exAdd As Exception
            Dim exInc As Exception
            Dim ex12and24 As Exception
            Dim exSet As Exception

            Try
                'Break the value into a components
                If IsDate(Me.Time) Then omtDateObj = Me.Time
                ' Add Hours
                If hourMinute Then
                    If Not Hour24 Then
                        timeChanged = False
                        Try
                            ' 0:30 minus one hour goes below Date.MinValue and throws, and the
                            ' catch adds 23 hours to give 23:30. Going past 23 hours rolls into
                            ' the next day, and only the time is kept.
                            omtDateObj = omtDateObj.AddHours(value)
                        Catch exSet
                            If (value < 0) Then
                                omtDateObj = omtDateObj.AddHours(24 + value)
                            End If
                        End Try
                    Else
                        timeChanged = True
                        Try
                            omtDateObj = omtDateObj.AddHours(value)
                        Catch ex12and24
                            If (value < 0) Then
                                omtDateObj = omtDateObj.AddHours(24 + value)
                            End If
                        End Try
                    End If
                Else
                    Try
                        ' 0:00 minus one minute throws, and the catch sets 23:59 directly.
                        omtDateObj = omtDateObj.AddMinutes(value)
                    Catch exAdd
                        If (value < 0) Then
                            omtDateObj = New Date(New TimeSpan(23, 59, 0).Ticks)
                        End If
                    End Try
                End If
                ' The result is formatted with the current culture's short time pattern and parsed
                ' again, so hour, minute, AM/PM and m_Time all come from a single path.
                SetTimeByString(omtDateObj.ToShortTimeString)
                RaiseEvent ValueChanged(Me)
                m_SetByUser = False
            Catch exInc
                m_USERMANAGER.HandleException(exInc, True)
            End Try
        Finally
            ' The boxes are refreshed even when the step failed, so they show the fields as they
            ' are.
            SetTextBoxesToCurrentValues()
        End Try
    End Sub
    ''' <summary>
    ''' KeyPress runs before the character is inserted, so the clamp to 59 checks the minute text
    ''' that is already there. Periods and Backspace pass through, and other non-digits are blocked.
    ''' </summary>
    Private Sub txtMinute_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinute.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) Then
                m_SetByUser = True
                If Len(txtMinute.Text) = 0 Then Exit Sub

                If CInt(txtMinute.Text) > 59 Then
                    txtMinute.Text = 59
                    m_Minute = 59
                End If
            ElseIf e.KeyChar = "."c Then
            ElseIf e.KeyChar = Microsoft.VisualBasic.ControlChars.Back Then   'Backspace
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtHour_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHour.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) Then
                m_SetByUser = True
                ' Once the box holds more than two characters, no clamp is applied. The final
                ' range is enforced by SetHour during validation.
                If Len(txtHour.Text) > 2 Then Exit Sub
                If Is24HourFormat() Then
                    If Len(txtHour.Text) = 0 Then Exit Sub
                    ' The clamp here allows 24. SetHour later reduces anything above 23 to 23.
                    If CInt(txtHour.Text) > 24 Then
                        txtHour.Text = 24
                        m_Hour = 24
                    End If
                Else
                    If Len(txtHour.Text) = 0 Then Exit Sub
                    If CInt(txtHour.Text) > 12 Then
                        txtHour.Text = 12
                        m_Hour = 12
                    End If
                End If
            ElseIf e.KeyChar = "."c Then
            ElseIf e.KeyChar = Microsoft.VisualBasic.ControlChars.Back Then 'BackSpace
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

#Region " Time field modifiers "
    ''' <summary>
    ''' Hours are kept within 0 to 23 in 24-hour mode and 1 to 12 otherwise. Values outside the
    ''' range are clamped, not rejected.
    ''' </summary>
    Private Sub SetHour(ByVal hour As Integer)
        Try
            If Me.Hour24 Then
                If hour > 23 Then hour = 23
                If hour < 0 Then hour = 0
            Else
                If hour > 12 Then hour = 12
                If hour < 1 Then hour = 1
            End If
            m_Hour = hour
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps minutes within 0 to 59, so 75 becomes 59 and -3 becomes 0.
    ''' </summary>
    Private Sub SetMinute(ByVal minute As Integer)
        Try
            If minute > 59 Then minute = 59
            If minute < 0 Then minute = 0
            m_Minute = minute
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtAMPM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAMPM.KeyPress
    End Sub
#End Region

#Region " Text changed methods"
    ''' <summary>
    ''' Validating has already clamped the text, so Val reads a value that is in range.
    ''' </summary>
    Private Sub txtHour_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHour.Validated
        Try
            m_Hour = Val(txtHour.Text)
            SetTime()
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds m_Time from the fields and always raises ValueChanged. In 24-hour mode the suffix
    ''' is left off, so hour 7 and minute 5 give 7, separator, "05". In 12-hour mode a space and
    ''' m_AMPM are added.
    ''' </summary>
    Private Sub SetTime()
        Try
            If Hour24 Then
                m_Time = m_Hour & TimeSeparator & Format(m_Minute, "00")
            Else
                m_Time = m_Hour & TimeSeparator & Format(m_Minute, "00") & " " & m_AMPM
            End If
            RaiseEvent ValueChanged(Me)
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub
    Private Sub txtMinute_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinute.Validated
        Try
            m_Minute = Val(txtMinute.Text)
            SetTime()
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Validation is never cancelled. Empty text restores the last hour, and other text is read
    ''' with Val and clamped, so "30" becomes 12 in 12-hour mode and "ab" becomes 1 (or 0 in 24-hour
    ''' mode).
    ''' </summary>
    Private Sub txtHour_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtHour.Validating
        Try
            If Len(txtHour.Text) = 0 Then
                txtHour.Text = m_Hour
                Exit Sub
            End If
            Call SetHour(CInt(Val(txtHour.Text)))
            txtHour.Text = m_Hour
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Same as the hour box, except the minute is clamped to 0 to 59 and written back padded to two
    ''' digits.
    ''' </summary>
    Private Sub txtMinute_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMinute.Validating
        Try
            If Len(txtMinute.Text) = 0 Then
                txtMinute.Text = Format(m_Minute, "00")
                Exit Sub
            End If
            Call SetMinute(CInt(Val(txtMinute.Text)))
            txtMinute.Text = Format(m_Minute, "00")
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The trimmed text is taken as it stands. Validating has already replaced text it did not
    ''' recognize with the previous value.
    ''' </summary>
    Private Sub txtAMPM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAMPM.Validated
        Try
            m_AMPM = Trim(txtAMPM.Text)
            SetTime()
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ctlTimeControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' Keeps the control at least 20 pixels high.
            If Me.Height < 20 Then
                Me.Height = 20
            End If
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

    Private Sub TimeControl_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        ' Raised on every exit from the control, whether or not the value changed.
        RaiseEvent ValueChanged(Me)
    End Sub

    Private Sub SetTextBefore(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAMPM.Leave
        ' When the AM/PM box loses focus, it and the other boxes are redrawn from the fields.
        SetTextBoxesToCurrentValues()
    End Sub

    Private Sub txtAMPM_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAMPM.Validating
        Try
            ' The case-insensitive matches rewrite the text in the form FormatAMPMValue returns,
            ' so "pm" becomes the PM value. Unrecognized text falls back to the current m_AMPM.
            If Len(txtAMPM.Text) = 0 Then
                txtAMPM.Text = m_AMPM
                Exit Sub
            ElseIf txtAMPM.Text = I18n.FormatAMPMValue("AM") Then
                txtAMPM.Text = I18n.FormatAMPMValue("AM")
            ElseIf txtAMPM.Text = I18n.FormatAMPMValue("PM") Then
                txtAMPM.Text = I18n.FormatAMPMValue("PM")
            Else
                txtAMPM.Text = m_AMPM
            End If
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Applies only in 12-hour mode. Trimmed text that matches AM ignoring case sets AM, and any
    ''' other non-empty text, even a partial entry, sets PM. SetTime runs only for edits that do not
    ''' come from code.
    ''' </summary>
    Private Sub txtAMPM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAMPM.TextChanged
        Try
            If Not Is24HourFormat() Then
                If Len(txtAMPM.Text) > 0 Then
                    Dim AM As String = I18n.FormatAMPMValue("AM")
                    If String.Compare(AM, Trim(txtAMPM.Text), True) = 0 Then
                        m_AMPM = I18n.FormatAMPMValue("AM")
                    Else
                        m_AMPM = I18n.FormatAMPMValue("PM")
                    End If
                    If Not m_DoTextChanged Then SetTime()
                End If
            End If
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtAMPM_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAMPM.MouseUp
        Try
            CType(sender, TextBox).SelectAll()
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A double-click toggles AM/PM the same way Up or Down does, and rebuilds m_Time with the
    ''' suffix.
    ''' </summary>
    Private Sub txtAMPM_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAMPM.MouseDoubleClick
        Try
            ToggleAMPM()
            m_Time = m_Hour & TimeSeparator & Format(m_Minute, "00") & " " & m_AMPM
            RaiseEvent ValueChanged(Me)
            m_SetByUser = False
        Catch ex As Exception
            m_USERMANAGER.HandleException(ex, True)
        End Try
    End Sub

#End Region
#End Region
End Class
