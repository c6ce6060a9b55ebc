' A Windows Forms user control for entering a start time in separate hour, minute and AM/PM text
' boxes, or switching the time off. m_iHourField, m_iMinField and m_sAMPMField hold the time, and
' DisplayTimeSettings rebuilds the boxes, lblTime and m_sStartTime from them, so each edit path
' updates a field, calls DisplayTimeSettings and then IsTimeControlChanged, which raises Change
' only if a user-input handler has set m_bTextChanged. Input arrives through the StartTime setter,
' arrow keys, double clicks, typed text settled on Leave and Validating, and clicks on the label
' and the on/off image. Switching off saves the shown hour, minute and AM/PM so switching back on
' can restore them. Option Compare Text makes the = and Like string tests below ignore case.
Option Compare Text
Imports IMSCore

Public Class ctlStartTimeEntry
    Inherits System.Windows.Forms.UserControl

    Private Enum OnOFF_e
        On_e
        Off_e
    End Enum

    ''' <summary>
    ''' Most Catch blocks below forward their exception here with the flag True;
    ''' EnableTimeEntryControl's Catch is empty, and IsValidWhenAMPMBlank's inner Catch and
    ''' TimeSeparator return fallback values instead.
    ''' </summary>
    Private MyExceptionHandler As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlStartTimeEntry")

    ''' <summary>
    ''' Lowest hour on the 12-hour clock, and the one-hour step used for arrow keys, double clicks
    ''' and minute carries.
    ''' </summary>
    Private Const DEFAULT_HOUR As Integer = 1
    ''' <summary>
    ''' Top of the 12-hour clock; also the hour used when a parsed time has no separator and when
    ''' switching on with nothing saved.
    ''' </summary>
    Private Const DEFAULT_12_HOUR As Integer = 12
    ''' <summary>
    ''' Top hour in 24-hour mode; typed 12-hour values from 13 to this are read as PM hours.
    ''' </summary>
    Private Const DEFAULT_24_HOUR As Integer = 23
    ''' <summary>
    ''' A one-minute step; while Increment equals this, UpdateNewMinute keeps typed minutes as they
    ''' are instead of rounding them.
    ''' </summary>
    Private Const DEFAULT_MIN As Integer = 1
    ''' <summary>
    ''' Also used as hour 0 in 24-hour mode and as the remainder OnMinValidate expects.
    ''' </summary>
    Private Const MIN_MIN As Integer = 0 'Min Minute Value
    Private Const MAX_MIN As Integer = 59

    ''' <summary>
    ''' Cut-offs for rounding typed minutes to quarter hours in UpdateNewMinute: 0–7 → 0, 8–22 → 15,
    ''' 23–37 → 30, 38–52 → 45, and 53 or more → 0 with the hour moved on by one.
    ''' </summary>
    Private Const IncrementOption15Min1 As Integer = 7
    Private Const IncrementOption15Min2 As Integer = 22
    Private Const IncrementOption15Min3 As Integer = 37
    Private Const IncrementOption15Min4 As Integer = 52

    ''' <summary>
    ''' Read once when the control is built; StartTime, SetStartTime and the click handlers compare
    ''' against it to decide whether the control is off.
    ''' </summary>
    Private ReadOnly m_sOffText As String = GenericCommManager.I18n.GetString("EMUL_OFF_148")
    Private m_iHourField As Integer
    Private m_iMinField As Integer
    ''' <summary>
    ''' Starts on the localized AM marker, so a first switch-on or toggle before any time is set
    ''' begins from AM.
    ''' </summary>
    Private m_sAMPMField As String = GenericCommManager.I18n.FormatAMPMValue("AM")
    ''' <summary>
    ''' Either the composed time text built by DisplayTimeSettings or the off text set by
    ''' DisableTimeEntryControl; it is what Change carries.
    ''' </summary>
    Private m_sStartTime As String
    Private m_sTimeParts() As String
    Private m_sDisplayParts() As String

    ''' <summary>
    ''' True while the entry boxes are hidden; set by DisableTimeEntryControl and SetStartTime,
    ''' cleared by EnableTimeEntryControl and a successful parse.
    ''' </summary>
    Private m_bIsOff As Boolean
    ''' <summary>
    ''' Pending-change flag: input handlers set it and IsTimeControlChanged clears it right after
    ''' raising Change, so one edit raises Change once even when nested calls each call
    ''' IsTimeControlChanged.
    ''' </summary>
    Private m_bTextChanged As Boolean

    ''' <summary>
    ''' Minute step for arrow keys and double clicks; it is also the divisor in OnMinValidate.
    ''' </summary>
    Private m_iIncrement As Integer = DEFAULT_MIN
    ''' <summary>
    ''' Saved by ChangeStatus when switching off; an empty m_sPreviousStartAMPM means nothing has
    ''' been saved yet.
    ''' </summary>
    Private m_iPreviousStartHour As Integer
    Private m_iPreviousStartMin As Integer
    Private m_sPreviousStartAMPM As String = String.Empty

    ''' <summary>
    ''' Raised only from IsTimeControlChanged, with the current m_sStartTime as the second argument.
    ''' </summary>
    Public Event Change(ByVal sender As Object, ByVal stStart As String)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        txtColon.Text = TimeSeparator
    End Sub

#Region "Properties"
    ''' <summary>
    ''' No range check is applied: arrow keys and double clicks step minutes by this value, while
    ''' UpdateNewMinute rounds typed minutes to quarter hours for any value other than 1.
    ''' </summary>
    Public Property Increment() As Integer
        Get
            Return m_iIncrement
        End Get
        Set(ByVal Value As Integer)
            m_iIncrement = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the off text, in any casing, switches the control off. Any other value is parsed by
    ''' SetStartTime and shows image 0, or switches the control off when it is not a date. Reading returns m_sStartTime, which DisplayTimeSettings
    ''' rebuilds from the fields.
    ''' </summary>
    Public Property StartTime() As String
        Get
            Return m_sStartTime
        End Get
        Set(ByVal Value As String)
            ' The comparison ignores case, so any casing of the off text switches the control off.
            If String.Compare(Value, m_sOffText, True) = 0 Then
                ' DisableTimeEntryControl then replaces this with the localized off string, so the
                ' stored casing does not survive.
                m_sStartTime = Value
                DisableTimeEntryControl()
                lblTime.Text = GenericCommManager.I18n.GetString("EMUL_OFF_148")
                lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), FontStyle))
                lblTime.ForeColor = Color.Black
            Else
                ' SetStartTime sets m_bIsOff when the value does not parse as a date, which the
                ' following test then hides the boxes for.
                SetStartTime(Value)
                If m_bIsOff Then
                    DisableTimeEntryControl()
                Else
                    lblOnOff.ImageIndex = 0
                    lblOnOff.Visible = True
                End If
            End If


        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Does nothing while off; otherwise shows the boxes through EnableTimeEntryControl before
    ''' focusing and selecting the hour so typing replaces it.
    ''' </summary>
    Public Sub SelectHourField()
        Try
            If Not m_bIsOff Then
                EnableTimeEntryControl()
                txtHour.Focus()
                txtHour.SelectAll()
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' In 24-hour mode the result is True only when the text contains the localized AM marker. In
    ''' 12-hour mode it is True when the part before the first separator is 12 or less: "9:30" gives
    ''' True and "13:05" gives False; Val reads a non-numeric part as 0, which gives True. Text with
    ''' no separator gives False.
    ''' </summary>
    Private Function IsValidWhenAMPMBlank(ByVal stStart As String, ByVal in_bIs24Hour As Boolean) As Boolean
        Try
            If InStr(stStart, TimeSeparator, CompareMethod.Text) > 0 Then 'Make sure it contains a colon
                Dim Temp() As String = Split(stStart, TimeSeparator, , CompareMethod.Text)
                Try
                    If in_bIs24Hour Then
                        If InStr(stStart, GenericCommManager.I18n.FormatAMPMValue("AM"), CompareMethod.Text) > 0 Then
                            Return True
                        ElseIf InStr(stStart, GenericCommManager.I18n.FormatAMPMValue("PM"), CompareMethod.Text) > 0 Then
                            Return False
                        Else
                            Return False
                        End If
                    Else 'Is a 12 hour Time		
                        If Val(Temp(0)) > 12 Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
            Return False
        End Try

    End Function

#Region "Properties and Procedures To View Time"

    ''' <summary>
    ''' Taken from the current culture's format info each time it is read.
    ''' </summary>
    Private ReadOnly Property TimeSeparator() As String
        Get
            Dim _DateTimeFormat As Globalization.DateTimeFormatInfo = IMMSTools.GetCurrentDateTimeFormatInfo()

            ' Only reading the property is guarded: if the format info is Nothing the access
            ' throws and ":" is used, but an exception from GetCurrentDateTimeFormatInfo itself is
            ' not caught here.
            Try
                Return _DateTimeFormat.TimeSeparator
            Catch ex As Exception
                Return ":"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Parses a time string into the three fields and redraws. A value that is not a date turns the
    ''' control off and leaves the fields untouched, so the previous hour and minute remain for a
    ''' later switch-on.
    ''' </summary>
    Private Sub SetStartTime(ByVal stStart As String)
        Dim ex As Exception

        Try
            If Not IsDate(stStart) Then
                m_bIsOff = True
                lblTime.Text = m_sOffText
                lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), FontStyle))
                lblTime.ForeColor = Color.Black
                Return
            End If
            If String.Compare(stStart, m_sOffText, True) = 0 Then
                m_bIsOff = True
                lblTime.Text = m_sOffText
                lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), FontStyle))
                lblTime.ForeColor = Color.Black
            Else 'Valid Date
                ' The text is normalised before the separator check and parsing, so both read the
                ' culture-safe form.
                stStart = IMMSTools.FormatStartTimeCultureSafe(stStart)

                ' A date with no time separator falls to the default 12:00 and keeps the current
                ' AM/PM marker.
                If InStr(stStart, TimeSeparator, CompareMethod.Text) > 0 Then 'Make sure it contains a colon
                    If IMMSTools.Is12HourFormat Then
                        ' "hh" yields 1–12 and "HH" 0–23: for 14:05, 12-hour mode stores 2 with
                        ' "tt" giving the culture's PM marker, while 24-hour mode stores 14 and an
                        ' empty marker.
                        m_iHourField = CInt(TimeValue(stStart).ToString("hh", System.Globalization.CultureInfo.CurrentCulture))
                    Else
                        m_iHourField = CInt(TimeValue(stStart).ToString("HH", System.Globalization.CultureInfo.CurrentCulture))
                    End If
                    m_iMinField = CInt(TimeValue(stStart).ToString("mm", System.Globalization.CultureInfo.CurrentCulture))
                    If IMMSTools.Is12HourFormat Then
                        m_sAMPMField = TimeValue(stStart).ToString("tt", System.Globalization.CultureInfo.CurrentCulture)
                    Else
                        m_sAMPMField = ""
                    End If
                    m_bIsOff = False
                Else
                    m_iHourField = DEFAULT_12_HOUR
                    m_iMinField = MIN_MIN
                    m_bIsOff = False
                End If

                ' Builds m_sStartTime from the fields; the label is set from it only after this
                ' call.
                DisplayTimeSettings()

                lblTime.Text = m_sStartTime

                lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), FontStyle))
                lblTime.ForeColor = Color.DarkSlateBlue
            End If

            Me.Refresh()
        Catch ex
            Dim Temp As String = ex.ToString
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the three boxes, m_sStartTime and lblTime from the fields. Most edit paths call it
    ''' before IsTimeControlChanged so Change carries the new text.
    ''' </summary>
    Private Sub DisplayTimeSettings()
        Try
            If IMMSTools.GetTimeFormatSetting = "12 Hour" Then
                txtHour.Text = CStr(m_iHourField)
            Else
                txtHour.Text = CStr(m_iHourField)
            End If


            ' Minutes are padded to two digits: 5 → "05", 0 → "00", 10–59 as is, and 60 → "00".
            If m_iMinField > 9 And m_iMinField <= 59 Then
                txtMinute.Text = m_iMinField
            ElseIf m_iMinField = 60 Then
                txtMinute.Text = "00"
            Else
                txtMinute.Text = "0" + CStr(m_iMinField)
            End If
            txtColon.Text = TimeSeparator

            If IMMSTools.GetTimeFormatSetting = "12 Hour" Then
                txtAMPM.Text = m_sAMPMField
                ' The hour is not padded, so hour 9, minute 5 and PM compose "9:05 PM" with the
                ' culture's separator.
                m_sStartTime = txtHour.Text + txtColon.Text + txtMinute.Text + " " + m_sAMPMField
            Else
                m_sStartTime = txtHour.Text + txtColon.Text + txtMinute.Text
                ' Hiding the AM/PM box here undoes the Visible = True in EnableTimeEntryControl,
                ' which is why callers run this after enabling.
                txtAMPM.Visible = False
            End If
            lblTime.Text = m_sStartTime

            ' Text that parses as a time is drawn bold in dark slate blue, anything else regular
            ' in black.
            If IsDate(m_sStartTime) Then
                lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), FontStyle))
                lblTime.ForeColor = Color.DarkSlateBlue
            Else
                lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), FontStyle))
                lblTime.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Properties and Procedures To Increment or Decrement Time"
    ''' <summary>
    ''' Adds in_iInc to the hour, or to the minute when in_bHour is False, wrapping at the clock
    ''' limits and carrying minute overflow into the hour through a recursive call.
    ''' </summary>
    Private Sub IncrementTimeEntry(ByVal in_iInc As Integer, Optional ByVal in_bHour As Boolean = True)
        Try
            If in_bHour Then
                m_iHourField += in_iInc
                If IMMSTools.Is12HourFormat Then
                    ' 12-hour wrap: 12 + 1 gives 13 → 1, and 1 − 1 gives 0 → 12; neither wrap
                    ' flips AM/PM.
                    If m_iHourField > DEFAULT_12_HOUR Then
                        m_iHourField = DEFAULT_HOUR
                    ElseIf m_iHourField <= 0 Then
                        m_iHourField = DEFAULT_12_HOUR
                    ElseIf m_iHourField = DEFAULT_12_HOUR Then
                        ChangeAMPM()
                    ElseIf m_iHourField = DEFAULT_12_HOUR - 1 And in_iInc < 0 Then
                        ChangeAMPM()
                    End If
                Else
                    ' 24-hour wrap: 23 + 1 → 0 and 0 − 1 → 23.
                    If m_iHourField > DEFAULT_24_HOUR Then
                        m_iHourField = MIN_MIN
                    ElseIf m_iHourField < MIN_MIN Then
                        m_iHourField = DEFAULT_24_HOUR
                    End If
                End If
            Else 'Increment Minutes
                m_iMinField += in_iInc
                ' Overflow always lands on minute 0 and adds one hour: with step 15, 45 + 15 → 0
                ' of the next hour, and 50 + 15 → 0, not 5.
                If m_iMinField > MAX_MIN Then
                    m_iMinField = 0
                    ' Both branches carry exactly one hour, since m_iIncrement equals DEFAULT_MIN
                    ' in the first one.
                    If m_iIncrement = DEFAULT_MIN Then
                        IncrementTimeEntry(m_iIncrement)
                    Else
                        IncrementTimeEntry(DEFAULT_MIN)
                    End If
                ElseIf m_iMinField < 0 Then
                    ' Underflow lands on 60 minus the step and drops one hour: with step 15, 0 −
                    ' 15 → 45; with step 1, 0 − 1 → 59. The minute is set before the recursive
                    ' call so the nested redraw already shows it.
                    m_iMinField = 60 - m_iIncrement
                    If m_iIncrement = DEFAULT_MIN Then
                        IncrementTimeEntry(-m_iIncrement)
                    Else
                        IncrementTimeEntry(-DEFAULT_MIN)
                    End If
                End If
            End If

            DisplayTimeSettings()
            IsTimeControlChanged()
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Flips between the localized AM and PM markers; any value other than the AM marker, including
    ''' an empty one, becomes AM. It sets m_bTextChanged itself, so it always raises Change.
    ''' </summary>
    Private Sub ChangeAMPM()
        Try
            m_bTextChanged = True
            If m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("AM") Then
                m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("PM")
            Else
                m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("AM")
            End If
            DisplayTimeSettings()
            IsTimeControlChanged()
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The flag is cleared only after the handlers of Change have run, so a caller that finds it
    ''' False knows the current edit has already been reported.
    ''' </summary>
    Private Sub IsTimeControlChanged()
        Try
            If m_bTextChanged Then
                RaiseEvent Change(Me, m_sStartTime)
                m_bTextChanged = False
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Takes a typed value for the hour (in_bIsHour True) or the minute and maps it into range
    ''' before redrawing; called from the Leave handlers of the hour and minute boxes.
    ''' </summary>
    Private Sub UpdateNewMinute(ByVal in_iNewMin As Integer, Optional ByVal in_bIsHour As Boolean = True)
        Try
            If in_bIsHour Then
                If IMMSTools.Is12HourFormat Then
                    ' A typed 24-hour value becomes a PM hour: 15 → 3 PM. Zero, negatives and
                    ' values over 23 become 12 AM, and 1–12 keep the current AM/PM marker.
                    If in_iNewMin > DEFAULT_12_HOUR And in_iNewMin <= DEFAULT_24_HOUR Then
                        m_iHourField = in_iNewMin - DEFAULT_12_HOUR
                        m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("PM")
                    ElseIf in_iNewMin <= 0 OrElse in_iNewMin > DEFAULT_24_HOUR Then
                        m_iHourField = DEFAULT_12_HOUR
                        m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("AM")
                    Else
                        m_iHourField = in_iNewMin
                    End If
                Else
                    ' Values over 23 become 0 and negatives become 23.
                    If in_iNewMin > DEFAULT_24_HOUR Then
                        m_iHourField = MIN_MIN
                    ElseIf in_iNewMin < MIN_MIN Then
                        m_iHourField = DEFAULT_24_HOUR
                    Else
                        m_iHourField = in_iNewMin
                    End If
                End If
            Else 'Is Minute
                ' With a one-minute step, values over 59 become 0 and add an hour, negatives
                ' become 0, and 0–59 are kept.
                If Increment = DEFAULT_MIN Then 'Are incrementing min by 1
                    If in_iNewMin > MAX_MIN Then
                        m_iMinField = MIN_MIN
                        IncrementTimeEntry(DEFAULT_MIN)
                    ElseIf in_iNewMin < 0 Then
                        m_iMinField = MIN_MIN
                    Else
                        txtMinute.Text = in_iNewMin
                        m_iMinField = in_iNewMin
                    End If
                Else 'Are incrementing in increments of 15 min
                    ' With any other step the minute is rounded to the nearest quarter hour: 40 →
                    ' 45, 20 → 15, and 53 → 0 with the hour moved on.
                    If in_iNewMin <= IncrementOption15Min1 Then
                        m_iMinField = MIN_MIN
                    ElseIf in_iNewMin > IncrementOption15Min1 And in_iNewMin <= IncrementOption15Min2 Then
                        m_iMinField = 15
                    ElseIf in_iNewMin > IncrementOption15Min2 And in_iNewMin <= IncrementOption15Min3 Then
                        m_iMinField = 30
                    ElseIf in_iNewMin > IncrementOption15Min3 And in_iNewMin <= IncrementOption15Min4 Then
                        m_iMinField = 45
                    ElseIf in_iNewMin > IncrementOption15Min4 Then
                        m_iMinField = MIN_MIN
                        IncrementTimeEntry(DEFAULT_MIN)
                    End If

                End If
            End If
            ' Change is raised here only if a digit was typed since the last report, because the
            ' KeyPress handlers are what set m_bTextChanged.
            DisplayTimeSettings()
            IsTimeControlChanged()
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region
#End Region

#Region "Procedures Used to Enable and Disable Time Control"
    ''' <summary>
    ''' Shows the entry boxes and clears m_bIsOff. When the stored text is the off text, the fields
    ''' are first reloaded: in 12-hour mode from the values saved at switch-off, or 12:00 AM if none
    ''' were saved; in 24-hour mode 0:00. It does not rebuild m_sStartTime, so callers follow it
    ''' with DisplayTimeSettings.
    ''' </summary>
    Private Sub EnableTimeEntryControl()
        Try
            If m_sStartTime = m_sOffText Then
                If Not IMMSTools.Is24HourFormat Then
                    If m_sPreviousStartAMPM <> String.Empty Then
                        m_iHourField = m_iPreviousStartHour
                        m_iMinField = m_iPreviousStartMin
                        m_sAMPMField = m_sPreviousStartAMPM
                    Else
                        m_iHourField = DEFAULT_12_HOUR
                        m_iMinField = MIN_MIN
                        m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("AM")
                    End If
                Else
                    m_iHourField = MIN_MIN
                    m_iMinField = MIN_MIN
                    m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("AM")
                End If


            End If
            txtHour.Visible = True
            txtColon.Visible = True
            txtMinute.Visible = True
            lblOnOff.ImageIndex = 0
            lblOnOff.Visible = True
            txtAMPM.Visible = True
            m_bIsOff = False
            ' The summary label is hidden while editing; OnTimeDisplayLeave shows it again when
            ' focus leaves the control.
            lblTime.Visible = False

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Hides the boxes, shows image 1 and stores the localized off string in m_sStartTime. The
    ''' fields and box texts are kept, which ChangeStatus relies on when it saves them after this
    ''' call; callers set lblTime themselves.
    ''' </summary>
    Private Sub DisableTimeEntryControl()
        Try
            txtHour.Visible = False
            txtColon.Visible = False
            txtMinute.Visible = False
            txtAMPM.Visible = False
            lblOnOff.ImageIndex = 1
            lblOnOff.Visible = True
            m_bIsOff = True
            m_sStartTime = GenericCommManager.I18n.GetString("EMUL_OFF_148")
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Private Procedures to Enable AndOr Disable Time Controls"
    ''' <summary>
    ''' Clicking the summary label opens the editor when the control is on; when off it leaves the
    ''' boxes hidden and moves focus to the on/off image.
    ''' </summary>
    Private Sub OnDisplayOffOnClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTime.Click
        Try
            Me.Focus()
            ' The = test ignores case under Option Compare Text.
            If m_sStartTime = m_sOffText Then
                DisableTimeEntryControl()
                lblTime.Visible = False
                lblOnOff.Select()
                lblTime.Text = m_sOffText
                lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), FontStyle))
                lblTime.ForeColor = Color.Black
            Else
                ' Redraws before reading m_sStartTime into the label, then reports any edit still
                ' pending.
                If Not m_bIsOff Then
                    EnableTimeEntryControl()
                    DisplayTimeSettings()
                    lblTime.Text = m_sStartTime

                    lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), FontStyle))
                    lblTime.ForeColor = Color.DarkSlateBlue
                    txtHour.Select()
                    IsTimeControlChanged()
                Else
                    ' Off flag set while the stored text is not the off text: the same display as
                    ' the off branch, but a pending change is still reported.
                    lblTime.Visible = False
                    lblOnOff.Select()
                    lblTime.Text = m_sOffText
                    lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), FontStyle))
                    lblTime.ForeColor = Color.Black
                    IsTimeControlChanged()
                End If
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Clicking the on/off image toggles the control and always raises Change, since m_bTextChanged
    ''' is set in both branches.
    ''' </summary>
    Private Sub ChangeStatus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOnOff.Click
        Dim ex As Exception
        Try
            If m_bIsOff Then
                EnableTimeEntryControl()
                DisplayTimeSettings()
                lblTime.Visible = False
                lblTime.Text = m_sStartTime

                lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), FontStyle))
                lblTime.ForeColor = Color.DarkSlateBlue
                ' When values were saved at switch-off they are written back to the boxes and
                ' m_sStartTime is recomposed from the boxes with m_sAMPMField.
                m_bTextChanged = True
                If m_sPreviousStartAMPM <> String.Empty Then
                    txtHour.Text = m_iPreviousStartHour
                    txtMinute.Text = m_iPreviousStartMin
                    txtAMPM.Text = m_sPreviousStartAMPM
                    m_sStartTime = txtHour.Text + txtColon.Text + txtMinute.Text + " " + m_sAMPMField
                End If

                ' SelectHourField enables again and puts focus in the hour box before the change
                ' is reported.
                SelectHourField()
                IsTimeControlChanged()
            Else
                ' The boxes are hidden first but still hold their text, which is read next as the
                ' values to restore. An empty or non-numeric hour or minute text makes the
                ' implicit Integer conversion throw, so the label and Change updates after it are
                ' skipped.
                DisableTimeEntryControl()
                m_iPreviousStartHour = txtHour.Text
                m_iPreviousStartMin = txtMinute.Text
                m_sPreviousStartAMPM = txtAMPM.Text
                lblTime.Text = m_sOffText
                lblTime.Font = New Drawing.Font(Me.Font, CType(GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), FontStyle))
                lblTime.ForeColor = Color.Black
                m_bTextChanged = True
                IsTimeControlChanged()
            End If
        Catch ex
            MyExceptionHandler.HandleException(ex, True)
        End Try

    End Sub
#End Region

#Region "Procedures to Change Time Using Double Click"
    ''' <summary>
    ''' A double click on the hour adds one hour, with the same wrap and AM/PM flip as the Up arrow.
    ''' </summary>
    Private Sub IncrementHour(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHour.DoubleClick
        Try
            m_bTextChanged = True
            IncrementTimeEntry(DEFAULT_HOUR)
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A double click on the minute adds one step, carrying into the hour past 59.
    ''' </summary>
    Private Sub IncrementMin(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinute.DoubleClick
        Try
            m_bTextChanged = True
            IncrementTimeEntry(m_iIncrement, False)
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' A double click on the AM/PM box flips the marker and raises Change through ChangeAMPM.
    ''' </summary>
    Private Sub OnChangeAMPM(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAMPM.DoubleClick
        m_bTextChanged = True
        ChangeAMPM()
    End Sub
#End Region

#Region "Private Procedures To Handle Manual Input"
    ''' <summary>
    ''' Space is swallowed, Up and Down flip the marker, Left moves to the minutes, and A or P are
    ''' let through only in 12-hour mode so OnAMPMTextChanged can read the typed letter.
    ''' </summary>
    Private Sub OnAMPMFieldKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAMPM.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Space
                    e.Handled = True
                    Exit Sub
                Case Keys.Up, Keys.Down
                    m_bTextChanged = True
                    ChangeAMPM()
                    ' Puts the caret after the first two characters of the marker.
                    txtAMPM.SelectionStart = 2
                    e.Handled = True
                Case Keys.Left
                    e.Handled = True
                    txtMinute.Focus()
                    Exit Sub
                Case Keys.A, Keys.P 'Allows User To Choose AM or PM
                    If IMMSTools.Is24HourFormat Then
                        e.Handled = True
                    Else
                        m_bTextChanged = True
                    End If
            End Select
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Up and Down step the hour by one through IncrementTimeEntry; Right moves to the minutes;
    ''' every other key is marked handled.
    ''' </summary>
    Private Sub OnHourCharEntered(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHour.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Up
                    m_bTextChanged = True
                    e.Handled = True
                    IncrementTimeEntry(1)
                    txtHour.SelectionStart = 2
                Case Keys.Down
                    m_bTextChanged = True
                    e.Handled = True
                    IncrementTimeEntry(-1)
                    txtHour.SelectionStart = 2
                Case Keys.Right
                    e.Handled = True
                    txtMinute.Focus()
                    Exit Sub
                Case Else
                    e.Handled = True
            End Select
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Up and Down step the minutes by Increment with hour carry; Left and Right move to the
    ''' neighbouring boxes.
    ''' </summary>
    Private Sub OnMinCharEntered(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMinute.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Up
                    m_bTextChanged = True
                    e.Handled = True
                    IncrementTimeEntry(m_iIncrement, False)
                    txtMinute.SelectionStart = 2
                Case Keys.Down
                    m_bTextChanged = True
                    e.Handled = True
                    IncrementTimeEntry(-m_iIncrement, False)
                    txtMinute.SelectionStart = 2
                Case Keys.Left
                    e.Handled = True
                    txtHour.Focus()
                    Exit Sub
                Case Keys.Right
                    e.Handled = True
                    txtAMPM.Focus()
                Case Else
                    e.Handled = True
            End Select
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking any of the three boxes selects its whole text so the next keystroke replaces it.
    ''' </summary>
    Private Sub OnMouseDownOnTextBox(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtHour.MouseDown, txtMinute.MouseDown, txtAMPM.MouseDown
        Try
            CType(sender, TextBox).SelectAll()
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPress fires before the typed digit reaches the box, so this tests the text already there
    ''' and resets anything over 12 to 12 (over 23 to 23 in 24-hour format). Non-numeric text throws in CType and goes to the
    ''' exception handler.
    ''' </summary>
    Private Sub OnKeyPressJustNumbersHour(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHour.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) Then
                m_bTextChanged = True
                If Len(txtHour.Text) > 0 Then
                    If IMMSTools.Is24HourFormat Then
                        If CType(txtHour.Text, Integer) > DEFAULT_24_HOUR Then
                            txtHour.Text = DEFAULT_24_HOUR
                            m_iHourField = DEFAULT_24_HOUR
                        End If
                    ElseIf CType(txtHour.Text, Integer) > DEFAULT_12_HOUR Then
                        txtHour.Text = DEFAULT_12_HOUR
                        m_iHourField = DEFAULT_12_HOUR
                    End If
                End If
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' As with the hour box, the text checked is what was there before the new digit: a box holding
    ''' "75" is reset to 59, and a negative value to "00". Non-numeric text throws in CType and goes
    ''' to the handler.
    ''' </summary>
    Private Sub OnKeyPressJustNumbersMin(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinute.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) Then
                m_bTextChanged = True
                If Len(txtMinute.Text) > 0 Then
                    If CType(txtMinute.Text, Integer) > MAX_MIN Then
                        txtMinute.Text = MAX_MIN
                        m_iMinField = MAX_MIN
                    End If
                    If Val(txtMinute.Text) < MIN_MIN Then
                        txtMinute.Text = "00"
                        m_iMinField = MIN_MIN
                    End If
                End If
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the typed minutes to UpdateNewMinute when focus leaves the box; an empty box is left
    ''' for OnMinValidate to fill.
    ''' </summary>
    Private Sub OnMinFieldValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinute.Leave
        Try
            If Len(txtMinute.Text) > 0 Then
                UpdateNewMinute(CType(txtMinute.Text, Integer), False)
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the typed hour to UpdateNewMinute, which converts 13–23 to PM hours in 12-hour mode.
    ''' </summary>
    Private Sub OnHourFieldValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHour.Leave
        Try
            If Len(txtHour.Text) > 0 Then
                UpdateNewMinute(CType(txtHour.Text, Integer), True)
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the AM/PM box only redraws; Change is not raised here.
    ''' </summary>
    Private Sub OnAMPMLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAMPM.Leave
        Try
            DisplayTimeSettings()
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' When focus leaves the whole control, the summary label is brought back in front of the boxes
    ''' and the on/off image is sent behind.
    ''' </summary>
    Private Sub OnTimeDisplayLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Try
            lblOnOff.SendToBack()
            lblTime.BringToFront()
            lblTime.Visible = True
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' In 12-hour mode a blank box becomes AM, and text matching the AM or PM marker in any casing
    ''' is rewritten in the marker's own casing. Anything else cancels the focus change and clears
    ''' m_sAMPMField. In 24-hour mode the box and field are emptied.
    ''' </summary>
    Private Sub OnAMPMValidate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAMPM.Validating
        Try
            Dim TB As TextBox = CType(sender, TextBox)
            Dim stFieldContents As String
            If IMMSTools.Is12HourFormat Then

                If Len(TB.Text) = 0 Then
                    TB.Text = GenericCommManager.I18n.FormatAMPMValue("AM")
                End If

                stFieldContents = Trim(CType(sender, TextBox).Text)

                If String.Compare(stFieldContents, GenericCommManager.I18n.FormatAMPMValue("AM"), True) = 0 Then
                    ' This second comparison is case-sensitive, so only text in a different casing
                    ' is rewritten.
                    If String.Compare(stFieldContents, GenericCommManager.I18n.FormatAMPMValue("AM")) = 0 Then
                        m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("AM")
                    Else
                        txtAMPM.Text = GenericCommManager.I18n.FormatAMPMValue("AM")
                        m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("AM")
                    End If

                ElseIf String.Compare(stFieldContents, GenericCommManager.I18n.FormatAMPMValue("PM"), True) = 0 Then
                    If String.Compare(stFieldContents, GenericCommManager.I18n.FormatAMPMValue("PM")) = 0 Then
                        m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("PM")
                    Else
                        txtAMPM.Text = GenericCommManager.I18n.FormatAMPMValue("PM")
                        m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("PM")
                    End If
                Else
                    ' Reached only for whitespace-only text, since an empty box was already set to
                    ' AM above.
                    If Len(stFieldContents) = 0 Then
                        txtAMPM.Text = GenericCommManager.I18n.FormatAMPMValue("AM")
                        m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("AM")
                    Else
                        e.Cancel = True
                        m_sAMPMField = ""
                    End If

                End If
            Else
                txtAMPM.Text = ""
                m_sAMPMField = ""
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub OnMinValidate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMinute.Validating
        Try
            ' A hidden entry is not the one the user is in (Mono validates it on a form's close).
            If Not Me.Visible Then Exit Sub
            Dim TB As TextBox = CType(sender, TextBox)
            If Len(TB.Text) = 0 Then
                ' A blank minute box is treated as 0, which passes the check below for any step.
                TB.Text = 0
            End If
            ' The minute must be a multiple of Increment or focus stays in the box: with step 15,
            ' "30" passes and "20" does not. Leave fires before Validating, so the text here has
            ' already been through UpdateNewMinute.
            If Val(txtMinute.Text) Mod Increment = MIN_MIN Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The colon box takes focus but cannot be edited: Delete is swallowed and Left and Right move
    ''' to the hour and minute boxes.
    ''' </summary>
    Private Sub OnColonCharEntered(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtColon.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Delete
                    e.Handled = True
                Case Keys.Left
                    e.Handled = True
                    txtHour.Focus()
                    Exit Sub
                Case Keys.Right
                    e.Handled = True
                    txtMinute.Focus()
                Case Keys.Up, Keys.Down, Keys.Select, Keys.Print, Keys.Execute, Keys.Snapshot, Keys.Insert
            End Select
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Every character typed into the colon box is discarded, so the separator text stays as set.
    ''' </summary>
    Private Sub OnKeyPressOfColon(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtColon.KeyPress
        Try
            e.Handled = True
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' In 12-hour mode, sets m_sAMPMField from whatever the box now holds and redraws. Under en-US
    ''' any text starting with A in any case gives "AM" and anything else "PM"; in other cultures
    ''' only an exact match of the localized AM marker gives AM and anything else gives PM.
    ''' </summary>
    Private Sub OnAMPMTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAMPM.TextChanged
        Try
            If Not IMMSTools.Is24HourFormat Then
                If Len(txtAMPM.Text) > 0 Then
                    If "en-US" = Globalization.CultureInfo.CurrentCulture.Name Then
                        Dim stTemp As String
                        stTemp = Trim(txtAMPM.Text)
                        If stTemp.ToUpper() Like "A*" Then
                            m_sAMPMField = "AM"
                        Else
                            m_sAMPMField = "PM"
                        End If

                    Else
                        Dim stTemp As String
                        stTemp = GenericCommManager.I18n.FormatAMPMValue("AM")
                        If stTemp = Trim(txtAMPM.Text) Then
                            m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("AM")
                        Else
                            m_sAMPMField = GenericCommManager.I18n.FormatAMPMValue("PM")
                        End If
                    End If

                    DisplayTimeSettings()
                    IsTimeControlChanged()
                End If
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Space is ignored; after any other key except Backspace the whole marker is selected so the
    ''' next letter replaces it.
    ''' </summary>
    Private Sub OnControlKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAMPM.KeyUp
        Try
            Dim sender_txt As TextBox = CType(sender, TextBox)
            If (e.KeyCode = Keys.Space) Then
                e.Handled = True
                Exit Sub
            End If
            If e.KeyCode <> Keys.Back Then
                sender_txt.SelectAll()
            End If
        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Together with the KeyDown and KeyUp handlers this keeps spaces out of the AM/PM box.
    ''' </summary>
    Private Sub OnControlKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAMPM.KeyPress
        If (e.KeyChar = Chr(32)) Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Clamps only the hour text, not m_iHourField: in 24-hour mode over 23 → 23 and negative → 0;
    ''' in 12-hour mode over 12 → 12 and negative → 1. Val reads non-numeric text as 0, which is
    ''' kept.
    ''' </summary>
    Private Sub OnHourValidation(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtHour.Validating
        Try
            Dim iHour As Integer
            Dim bIsPM As Boolean
            iHour = CInt(Val(txtHour.Text))
            bIsPM = True 'True PM 'Alternative is False for AM
            If IMMSTools.Is24HourFormat Then
                If iHour > DEFAULT_24_HOUR Then
                    txtHour.Text = DEFAULT_24_HOUR
                ElseIf iHour < MIN_MIN Then
                    txtHour.Text = MIN_MIN
                End If
            Else
                If iHour > DEFAULT_12_HOUR Then
                    txtHour.Text = DEFAULT_12_HOUR
                ElseIf iHour < MIN_MIN Then
                    txtHour.Text = DEFAULT_HOUR
                End If
            End If

        Catch ex As Exception
            MyExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region


End Class
