' Edits a duration as text and keeps three forms of it in step: the text box, a TimeSpan, and a
' whole number of seconds clamped to the current controller's limits. Typed text is committed
' through GetValue, which runs CvtTimeToInt, then FixTimeBasedOnStepAndRuntimeLimit, then
' CvtIntToTime, and may write the result to the runtime's Duration. Arrow keys, the scroll bar and
' the mouse wheel step the value through IncreaseVal. Controller must be set before any conversion
' gives a nonzero result, and Runtime supplies the scale factor and program index. The fChange
' flag records pending edits so that Change is raised when the edit is committed.
Option Compare Text

Imports System.ComponentModel
Imports DraraRen
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports GenericCommManager

Public Class ctlMMHHSS

    Public Enum TimeEntryDisplayType
        TextEntryOnly
        TextAndUpDown
    End Enum
    Private Const Seconds_PerMinute As Integer = 1

#Region "Member Variables"
    ''' <summary>
    ''' userTimeValue holds the last time set through Time or produced by CvtIntToTime; GetValue
    ''' reads it when it writes the runtime's Duration. m_IntTime holds the clamped seconds from the
    ''' last GetValue, and GetFormattedRuntime reads it. m_ProgIndex is the zero-based program index
    ''' that the ICC rules check.
    ''' </summary>
    Dim userTimeValue As TimeSpan
    Dim m_Controller As ControllerBase
    Dim m_Runtime As RuntimeBase
    Dim m_IntTime As Integer
    Dim m_ProgIndex As Integer
#End Region


    ''' <summary>
    ''' Change carries the committed text. It is raised after a step key, Enter, Tab, scrolling or
    ''' the wheel, and when the control loses focus or validates with a pending edit.
    ''' </summary>
    Public Event Change(ByVal runT As String)
    Public Event NextCellAcross(ByVal sender As Object) ' provided for Tab key
    Public Event NextCellDown(ByVal sender As Object)   ' provided for Enter key
    ''' <summary>
    ''' fChange is set by typing digits, Backspace or Delete, by SetMinutes and by scrolling. Each
    ''' path that raises Change clears it again, so a pending edit is reported once.
    ''' </summary>
    Dim fChange As Boolean
    Private fUnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlMMHHSS")

    ''' <summary>
    ''' When set, an Other controller treats the value as minutes and seconds capped at 5999,
    ''' instead of hours, minutes and seconds.
    ''' </summary>
    Dim m_AlarmDelay As Boolean = False

    ''' <summary>
    ''' Edit is raised with True on each digit, Backspace or Delete.
    ''' </summary>
    Public Event Edit(ByVal edit As Boolean)


    ''' <summary>
    ''' Commits the typed text through GetValue before returning it, so calling ToString can also
    ''' update the runtime's Duration and reformat the box.
    ''' </summary>
    Public Overrides Function ToString() As String
        Try
            GetValue()
            ToString = txtTime.Text
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    Public Property AlarmDelay() As Boolean
        Get
            Return m_AlarmDelay
        End Get
        Set(ByVal Value As Boolean)
            m_AlarmDelay = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero-based index; the Runtime setter derives it from the one-based ProgramIndex, and the
    ''' value 3 selects the longer ICC limit.
    ''' </summary>
    Public Property ProgIndex() As Integer
        Get
            Return m_ProgIndex
        End Get
        Set(ByVal Value As Integer)
            m_ProgIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting a runtime also updates the program index. The limit and Duration logic use this
    ''' runtime's scale factor in preference to the controller's program list.
    ''' </summary>
    Public Property Runtime() As ControllerEmulation.IRuntime
        Get
            Return m_Runtime
        End Get
        Set(ByVal Value As ControllerEmulation.IRuntime)
            m_Runtime = Value

            Try
                If (Not Value Is Nothing) Then
                    ' ProgramIndex is one-based, so 3 here gives index 2. Any failure reading the
                    ' program is swallowed and the previous index is kept.
                    m_ProgIndex = m_Runtime.Program.ProgramIndex - 1
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    'Inherited Sub Leave
    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        ' Reports a pending edit when focus leaves the control; txtTime_Validated does the same,
        ' and whichever runs first clears the flag so Change is raised once.
        If (fChange) Then
            RaiseEvent Change(Me.Text)
            fChange = False
        End If
        MyBase.OnLeave(e)
    End Sub

    ''' <summary>
    ''' Re-commits the text, then formats the stored seconds. Only BProgram runtimes get h:mm; other
    ''' runtimes, and no runtime, get h:mm:ss. For example, 5430 seconds gives "1:30" or "1:30:30".
    ''' </summary>
    Public Function GetFormattedRuntime() As String
        Try
            Dim rSeconds As Integer
            Dim tSpan As TimeSpan
            GetValue()

            rSeconds = m_IntTime
            tSpan = TimeSpan.FromSeconds(rSeconds)
            If (Not Runtime Is Nothing) Then
                If (TypeOf Runtime.Program Is BProgram) Then
                    ' TimeSpan.Hours excludes whole days, so the hour field shows only the hours
                    ' left after removing full days.
                    GetFormattedRuntime = String.Format("{0:0}:{1:0#}", tSpan.Hours, tSpan.Minutes)
                Else
                    GetFormattedRuntime = String.Format("{0:0}:{1:0#}:{2:0#}", tSpan.Hours, tSpan.Minutes, tSpan.Seconds)
                End If
            Else
                GetFormattedRuntime = String.Format("{0:0}:{1:0#}:{2:0#}", tSpan.Hours, tSpan.Minutes, tSpan.Seconds)
            End If
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Shows the raw minute count (90 shows as "90"), which CvtTimeToInt later reads as minutes
    ''' because it has no colon. Setting fChange makes the next Leave or Validated raise Change.
    ''' </summary>
    Public Sub SetMinutes(ByVal iMinutes As Integer, Optional ByVal raiseEve As Boolean = False)
        Try
            userTimeValue = TimeSpan.FromMinutes(iMinutes)
            Me.txtTime.Text = iMinutes
            fChange = True
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The setter also sets the font: regular when the text parses to zero or fails to parse, and
    ''' bold otherwise.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return txtTime.Text
        End Get
        Set(ByVal Value As String)
            Try
                txtTime.Text = Value

                Try
                    ' TimeSpan.Parse reads "0:00" as zero, so it shows regular. It reads "90" as
                    ' 90 days, so that shows bold. Text that does not parse throws, and the catch
                    ' picks the regular font.
                    If TimeSpan.Parse(Value).TotalSeconds = 0 Then
                        txtTime.Font = New Font(txtTime.Font, I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                    Else
                        txtTime.Font = New Font(txtTime.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                    End If
                Catch ex As Exception
                    txtTime.Font = New Font(txtTime.Font, I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                End Try

            Catch ex As Exception
                fUnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        End Set

    End Property

    ''' <summary>
    ''' Setting Time stores the value and then clamps and redisplays it through SetValue; the getter
    ''' may then return the clamped value, because CvtIntToTime rewrites userTimeValue.
    ''' </summary>
    Public Property Time() As TimeSpan
        Get
            Return userTimeValue
        End Get
        Set(ByVal Value As TimeSpan)
            userTimeValue = Value
            SetValue()
        End Set
    End Property

    ''' <summary>
    ''' Changing the controller reformats the current time under the new controller's type and
    ''' limits.
    ''' </summary>
    Public Property Controller() As ControllerBase
        Get
            Return m_Controller
        End Get
        Set(ByVal Value As ControllerBase)
            m_Controller = Value
            SetValue()
        End Set
    End Property


    ''' <summary>
    ''' Clamps userTimeValue, formats it and restyles the box. The background is white when every
    ''' step succeeds and red when any of them throws, and the Finally block applies the colour in
    ''' both cases.
    ''' </summary>
    Private Sub SetValue()
        Dim strText As String
        Dim c As System.Drawing.Color


        Try
            ' TotalSeconds is a Double and is narrowed to Integer here. With no controller the
            ' clamp returns 0 and CvtIntToTime returns "00:00".
            Dim intTime As Integer = FixTimeBasedOnStepAndRuntimeLimit(userTimeValue.TotalSeconds)
            strText = CvtIntToTime(intTime)
            txtTime.Text() = strText
            Try
                ' Same zero-means-regular, non-zero-means-bold rule as the Text setter, applied to
                ' the newly formatted text.
                If TimeSpan.Parse(strText).TotalSeconds = 0 Then
                    txtTime.Font = New Font(txtTime.Font, I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                Else
                    txtTime.Font = New Font(txtTime.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                End If
            Catch ex As Exception
                txtTime.Font = New Font(txtTime.Font, I18n.GetFontStyle("FNT_STYLE_REGULAR"))
            End Try

            c = System.Drawing.Color.White
        Catch ex As Exception
            c = System.Drawing.Color.Red
        Finally
            txtTime.BackColor = c
        End Try
    End Sub

    ''' <summary>
    ''' Makes the user control selectable but removes it and every child from the tab order. Tab
    ''' handling is then done through ProcessTabKey and the key handlers, which raise
    ''' NextCellAcross.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        txtTime.CausesValidation = True

        Try
            SetStyle(ControlStyles.Selectable, True)

            Me.TabStop = False

            Dim ctl As Control

            For Each ctl In Me.Controls
                ctl.TabStop = False
            Next ctl

        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Parses the typed text into seconds and clamps it. Text with no colon is minutes ("90" gives
    ''' 5400). An Other alarm delay is m:ss ("2:05" gives 125). Its other text is h:mm:ss, and
    ''' the rest is h:mm ("1:30" gives 5400). Returns 0 for empty text or no controller.
    ''' </summary>
    Public Function CvtTimeToInt(ByVal strTime As String) As Integer
        ' A Function whose result is never assigned returns 0, so empty text and any exception
        ' caught below both give 0.
        Dim i As Integer
        Dim lNewVal As Long
        Dim strTimes() As String


        If (m_Controller Is Nothing) Then
            Return 0
        End If

        Try
            If InStr(strTime, ":") <= 0 Then
                If (strTime.Length = 0) Then Exit Function

                ' Int32.MaxValue has 10 digits, so any input of 10 or more characters is replaced
                ' by that maximum before CInt can overflow.
                If strTime.Length >= Len(Int32.MaxValue.ToString()) Then
                    strTime = Int32.MaxValue.ToString()
                End If
                ' Test for equal values
                If (CInt(strTime) >= Int32.MaxValue) Then
                    i = Int32.MaxValue
                Else
                    ' The product is computed as a Long so it cannot overflow. If it has 10 or
                    ' more digits the result saturates; for example, "40000000" times 60 is
                    ' 2400000000, which becomes Int32.MaxValue.
                    lNewVal = strTime * 60
                    If Len(lNewVal.ToString()) >= Len(Int32.MaxValue.ToString()) Then
                        i = Int32.MaxValue
                    Else
                        i = CInt(strTime) * 60
                    End If
                End If

            Else
                strTimes = strTime.Split(":"c)

                ' An empty hours part becomes 0, so ":30" reads as 0 hours 30 minutes. An empty
                ' minutes part is filled only when the hours part is present, so "1:" reads as
                ' 1:00.
                If strTimes(0).Length = 0 Then
                    strTimes(0) = 0
                ElseIf strTimes(1).Length = 0 Then
                    strTimes(1) = 0
                End If

                If Not (m_Controller.ControllerType = ControllerType_e.Other) Then
                    If (strTimes(0).Length > 0) Then

                        ' Val returns a Double, so the sum is compared in floating point and
                        ' cannot overflow before the test. Any third part is ignored here, so
                        ' "1:30:45" gives 5400.
                        If (Val(Trim(strTimes(0))) * 3600 + Val(Trim(strTimes(1))) * 60) > Int32.MaxValue Then
                            i = Int32.MaxValue
                        Else
                            i = (Val(Trim(strTimes(0))) * 3600 + Val(Trim(strTimes(1))) * 60)
                        End If
                    Else
                        If (CInt(strTime) > Int32.MaxValue) Then
                            i = Int32.MaxValue
                        Else
                            i = (CInt(strTime) * 60)
                        End If
                    End If
                Else
                    If (m_AlarmDelay) Then
                        If (strTimes(0).Length > 0) Then
                            ' The alarm delay is capped at 99:59. For example, "120:00" gives
                            ' 7200, which is above the cap and becomes 5999. A third part is
                            ' ignored.
                            If (Val(Trim(strTimes(0))) * 60 + Val(Trim(strTimes(1))) > 5999) Then
                                i = 5999
                            Else
                                i = Val(Trim(strTimes(0))) * 60 + Val(Trim(strTimes(1)))
                            End If
                        End If
                    Else
                        ' Two-part Other text is hours and minutes, padded with ":00" seconds.
                        If (strTimes.Length = 2) Then
                            strTime = strTimes(0) & ":" & strTimes(1) & ":00"
                            strTimes = strTime.Split(":"c)
                        ElseIf (strTimes(2).Length = 0) Then
                            strTimes(2) = 0
                        End If
                        If (Val(Trim(strTimes(0))) * 3600 + _
                                   Val(Trim(strTimes(1))) * 60 + _
                                   Val(Trim(strTimes(2)))) > Int32.MaxValue Then
                            i = Int32.MaxValue
                        Else
                            ' With three parts, "1:30:30" gives 3600 + 1800 + 30 = 5430.
                            i = Val(Trim(strTimes(0))) * 3600 + _
                                Val(Trim(strTimes(1))) * 60 + _
                                CInt(Trim(strTimes(2)))
                        End If
                    End If
                End If
            End If

            ' Every parsed value is clamped here before it is returned, so callers that clamp
            ' again get the same value back.
            i = FixTimeBasedOnStepAndRuntimeLimit(i)
            CvtTimeToInt = i

        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Formats seconds for the model and, as a side effect, sets userTimeValue. ACC, ICC and ACCDecoder
    ''' show h:mm and drop seconds; 5430 gives "1:30". Other shows h:mm:ss ("1:30:30"), or total
    ''' minutes and seconds for an alarm delay (125 gives "2:05"). Unknown returns Nothing.
    ''' </summary>
    Public Function CvtIntToTime(ByVal iTime As Integer) As String
        Dim t As New TimeSpan

        ' With no controller this returns early, so userTimeValue is left unchanged.
        If (m_Controller Is Nothing) Then
            Return "00:00"
        End If

        Try
            Select Case m_Controller.ControllerType
                Case ControllerType_e.ACC, ControllerType_e.ICC, ControllerType_e.ACCDecoder
                    t = TimeSpan.FromSeconds(iTime)
                    userTimeValue = t
                    ' Hours exclude whole days and seconds are dropped, so 90000 seconds (25
                    ' hours) formats as "1:00".
                    CvtIntToTime = Format(t.Hours, "0") & ":" & Format(t.Minutes, "00")
                Case ControllerType_e.Other
                    t = TimeSpan.FromSeconds(iTime)
                    userTimeValue = t
                    If (AlarmDelay) Then
                        ' Hours are folded into the minutes, so 5999 seconds formats as "99:59".
                        CvtIntToTime = Format(t.Minutes + t.Hours * 60, "0") & ":" & Format(t.Seconds, "00")
                    Else
                        CvtIntToTime = Format(t.Hours, "0") & ":" & Format(t.Minutes, "00") & ":" & Format(t.Seconds, "00")
                    End If
                Case ControllerType_e.Unknown
            End Select
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Function

#Region "Form"

    ''' <summary>
    ''' Commits the text and raises Change, then NextCellAcross. Returning True tells the form the
    ''' Tab key is handled, so focus is not moved by the framework; if an exception is caught, the
    ''' function returns False.
    ''' </summary>
    Protected Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        Try
            Dim sText As String

            GetValue()
            sText = txtTime.Text

            RaiseEvent Change(sText)
            RaiseEvent NextCellAcross(Me)
            fChange = False
            ProcessTabKey = True     ' flag that we've handled the keystroke

        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try


    End Function

    Private Sub txtTime_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtTime.KeyDown
        Try

            Dim sText As String
            ' Up and Down step the value and then commit it at once, so the runtime's Duration and
            ' the Change event follow each step. Enter and Tab commit and then ask the host to
            ' move to the next cell.
            Select Case e.KeyCode
                Case Keys.Up
                    IncreaseVal(True)

                    GetValue()
                    sText = txtTime.Text

                    RaiseEvent Change(sText)
                    fChange = False
                Case Keys.Down
                    IncreaseVal(False)

                    GetValue()
                    sText = txtTime.Text

                    RaiseEvent Change(sText)
                    fChange = False
                Case Keys.Enter
                    GetValue()
                    sText = txtTime.Text
                    RaiseEvent Change(sText)
                    RaiseEvent NextCellDown(Me)
                    fChange = False
                Case Keys.Tab
                    GetValue()
                    sText = txtTime.Text
                    RaiseEvent Change(sText)
                    RaiseEvent NextCellAcross(Me)
                    fChange = False
            End Select
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub txtTime_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtTime.KeyUp
        Try
            Select Case e.KeyCode
                ' Delete does not produce a KeyPress, so it is caught here to mark the edit that
                ' txtTime_KeyPress would otherwise record.
                Case Keys.Delete
                    fChange = True
                    RaiseEvent Edit(True)
            End Select
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Steps the displayed value by one minute in either direction. Going past the limit wraps to
    ''' zero, and stepping down from zero wraps to the limit. The result is shown through the Text
    ''' property, so the font follows the new value.
    ''' </summary>
    Private Sub IncreaseVal(ByVal increase As Boolean)
        Try
            ' The current text is parsed and clamped; CvtTimeToInt already clamps, so the extra
            ' call leaves the value unchanged.
            Dim lVal As Integer = FixTimeBasedOnStepAndRuntimeLimit(CvtTimeToInt(txtTime.Text))
            Const interval As Integer = 60

            ' With no controller, the default ACC rules supply the wrap limit. This path writes
            ' txtTime directly, so the font is not updated.
            If (m_Controller Is Nothing) Then
                Dim accrules As New ControllerEmulation.IMMSControllerRules.ACCRules()

                If (increase = True) Then
                    If (lVal < accrules.MaxRuntime * interval) Then
                        lVal += interval
                    Else
                        lVal = 0
                    End If
                Else
                    If (lVal > 0) Then
                        lVal -= interval
                    Else
                        lVal = accrules.MaxRuntime * interval

                    End If
                End If

                Me.txtTime.Text = CvtIntToTime(lVal)
                Exit Sub
            End If

            If (increase = True) Then
                Select Case m_Controller.ControllerType
                    Case ControllerType_e.ACC
                        If (lVal < (m_Controller.Rules.MaxRuntime * interval)) Then
                            lVal += interval '60
                        Else
                            lVal = 0
                        End If
                    Case ControllerType_e.ICC
                        ' ICC program index 3 wraps at 12 hours (43200 s) on both step directions,
                        ' instead of at MaxRuntime minutes.
                        If (m_ProgIndex = 3) Then
                            If (lVal < 12 * 3600) Then
                                lVal += interval '60
                            Else
                                lVal = 0
                            End If
                        Else
                            If (lVal < m_Controller.Rules.MaxRuntime * 60) Then
                                lVal += interval '60
                            Else
                                lVal = 0
                            End If

                        End If
                    Case ControllerType_e.ACCDecoder
                        ' ACCDecoder wraps only at exactly the limit. Below 120 minutes it steps by 1
                        ' minute, and above that by 10 minutes, matching the rounding in
                        ' FixTimeBasedOnStepAndRuntimeLimit.
                        If (lVal = m_Controller.Rules.MaxRuntime * interval) Then
                            lVal = 0
                        ElseIf (lVal < 7200) Then
                            lVal += interval
                        Else
                            lVal += 10 * interval

                        End If
                    Case ControllerType_e.Other
                        If (AlarmDelay) Then
                            If (lVal < 5999) Then
                                lVal += interval
                            Else
                                lVal = 0
                            End If
                        Else
                            If (lVal < m_Controller.Rules.MaxRuntime * interval) Then
                                lVal += interval
                            Else
                                lVal = 0
                            End If
                        End If
                    Case ControllerType_e.Unknown
                        'Do nothing
                End Select
            Else
                ' Stepping down mirrors stepping up. With MaxRuntime 60, an ACC value of 0 wraps
                ' to 3600 and 3600 steps to 3540.
                Select Case m_Controller.ControllerType
                    Case ControllerType_e.ACC
                        If (lVal > 0) Then
                            lVal -= interval
                        Else
                            lVal = m_Controller.Rules.MaxRuntime * 60
                        End If

                    Case ControllerType_e.ICC
                        If (Me.ProgIndex = 3) Then
                            If (lVal > 0) Then
                                lVal -= interval
                            Else
                                lVal = 12 * 3600
                            End If
                        Else
                            If (lVal > 0) Then
                                lVal -= interval
                            Else
                                lVal = m_Controller.Rules.MaxRuntime * 60
                            End If
                        End If
                    Case ControllerType_e.ACCDecoder
                        ' ACCDecoder steps down by 10 minutes above 120 minutes and by 1 minute at
                        ' or below it; for example, 7800 becomes 7200, and 7200 becomes 7140.
                        If (lVal = 0) Then
                            lVal = m_Controller.Rules.MaxRuntime * interval

                        ElseIf (lVal <= 7200) Then ' < = 120 minutes
                            lVal -= interval

                        Else
                            lVal -= 10 * interval

                        End If
                    Case ControllerType_e.Other
                        If (AlarmDelay) Then
                            If (lVal > 0) Then
                                ' Values below one minute drop straight to zero rather than going
                                ' negative; for example, 30 seconds becomes 0, and the next step
                                ' down wraps to the limit.
                                If (lVal >= interval) Then
                                    lVal -= interval
                                Else
                                    lVal = 0
                                End If
                            Else
                                lVal = 5999
                            End If
                        Else
                            If (lVal > 0) Then
                                If (lVal >= interval) Then
                                    lVal -= interval
                                Else
                                    lVal = 0
                                End If
                            Else
                                lVal = m_Controller.Rules.MaxRuntime * interval
                            End If
                        End If

                    Case ControllerType_e.Unknown
                        'Do nothing
                End Select
            End If

            ' The stepped value is not clamped here; the next GetValue or CvtTimeToInt applies the
            ' limit.
            Text = CvtIntToTime(lVal)

        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Caps a time in seconds at the controller's MaxRuntime minutes multiplied by the program's
    ''' scale factor. With no controller, or an Unknown controller, it returns 0. The Double
    ''' products are narrowed to Integer when they are stored in lVal.
    ''' </summary>
    Private Function FixTimeBasedOnStepAndRuntimeLimit(ByVal timeInSeconds As Integer) As Integer
        Dim mins As Integer = timeInSeconds \ 60
        Dim runtimeScalingFactor As Double = 1
        Dim lVal As Integer

        If (m_Controller Is Nothing) Then
            Return 0
        End If

        ' The scale factor is capped at 1, so scaling can only lower the limit. If reading it from
        ' the program list throws, the handler runs and the factor stays 1.
        If (Not Runtime Is Nothing) Then
            runtimeScalingFactor = Runtime.GetRuntimeScaleFactor()
            If (runtimeScalingFactor > 1) Then runtimeScalingFactor = 1
        Else
            Try
                runtimeScalingFactor = m_Controller.ProgramsList(m_ProgIndex).GetRuntimeScaleFactor
                If (runtimeScalingFactor > 1) Then runtimeScalingFactor = 1
            Catch ex As Exception
                fUnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        End If

        Try
            Select Case m_Controller.ControllerType
                Case ControllerType_e.ACC
                    ' ACC compares with ">", so a value inside the last minute is kept. With
                    ' MaxRuntime 60 and factor 0.5, 2400 s is 40 minutes, which is over 30, so it
                    ' becomes 1800 s.
                    If (mins > (m_Controller.Rules.MaxRuntime * runtimeScalingFactor)) Then
                        lVal = m_Controller.Rules.MaxRuntime * 60 * runtimeScalingFactor
                    Else
                        lVal = timeInSeconds

                    End If
                Case ControllerType_e.ICC
                    If (ProgIndex = 3) Then
                        ' ICC program index 3 allows six times MaxRuntime, so the cap is
                        ' MaxRuntime * 360 seconds.
                        If (mins > (m_Controller.Rules.MaxRuntime * 6) * runtimeScalingFactor) Then
                            lVal = m_Controller.Rules.MaxRuntime * 360 * runtimeScalingFactor
                        Else
                            lVal = timeInSeconds
                        End If
                    Else
                        ' ICC and ACCDecoder compare with ">=". With MaxRuntime 60 and factor 1,
                        ' 3630 s is 60 whole minutes, so it becomes 3600, whereas ACC keeps 3630.
                        If (mins >= (m_Controller.Rules.MaxRuntime * runtimeScalingFactor)) Then
                            lVal = m_Controller.Rules.MaxRuntime * 60 * runtimeScalingFactor
                        Else
                            lVal = timeInSeconds
                        End If

                    End If
                Case ControllerType_e.ACCDecoder
                    If (mins >= (m_Controller.Rules.MaxRuntime * runtimeScalingFactor)) Then
                        lVal = m_Controller.Rules.MaxRuntime * 60 * runtimeScalingFactor
                    ElseIf (mins < 120) Then
                        lVal = timeInSeconds
                    Else
                        ' ACCDecoder times of 120 minutes or more are rounded down to whole 10-minute
                        ' steps, so 7799 s becomes 7200 s.
                        lVal = (timeInSeconds \ 600) * 600
                    End If
                Case ControllerType_e.Other
                    If (AlarmDelay) Then
                        If (timeInSeconds >= 6000) Then
                            lVal = 5999
                        Else
                            lVal = timeInSeconds
                        End If
                    Else
                        If (mins > (m_Controller.Rules.MaxRuntime * runtimeScalingFactor)) Then
                            lVal = m_Controller.Rules.MaxRuntime * 60 * runtimeScalingFactor
                        Else
                            lVal = timeInSeconds
                        End If
                    End If
                ' lVal keeps its default of 0, so an Unknown controller always yields 0.
                Case ControllerType_e.Unknown
                    'Do nothing

            End Select
            ' If an exception is caught below, this assignment is skipped and the function returns
            ' 0.
            FixTimeBasedOnStepAndRuntimeLimit = lVal
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Filters typing. Digits and Backspace are accepted and marked as edits. A colon is accepted
    ''' without marking an edit. Enter passes through to KeyDown. Tab moves to the next cell. Every
    ''' other character is discarded, so letters, spaces and signs never reach the box.
    ''' </summary>
    Private Sub txtTime_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTime.KeyPress
        Try
            If (Char.IsDigit(e.KeyChar)) Then
                e.Handled = False
                fChange = True
                RaiseEvent Edit(True)
            ElseIf (e.KeyChar = ChrW(Keys.Back)) Then
                e.Handled = False
                fChange = True
                RaiseEvent Edit(True)
            ElseIf (e.KeyChar = ":"c) Then
                e.Handled = False
            ElseIf (e.KeyChar = ChrW(Keys.Enter)) Then

            ElseIf (e.KeyChar = ChrW(Keys.Tab)) Then
                e.Handled = True
                RaiseEvent NextCellAcross(Me)
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the typed text: it parses, clamps, stores the seconds, and updates the runtime's
    ''' Duration when both a controller and a runtime are set. The normalized text is written back
    ''' last.
    ''' </summary>
    Private Sub GetValue()
        Try
            Dim lVal As Integer
            Dim bRuntime As RuntimeBase
            Dim runtimeScalingFactor As Double
            Dim txtT As String

            txtT = txtTime.Text
            ' The dash placeholder text is left as it is, so no conversion runs and m_IntTime
            ' keeps its previous value.
            If (String.Compare(txtT, "-----", True) = 0) Then
                Exit Sub
            End If
            lVal = CvtTimeToInt(txtT)
            ' CvtIntToTime must run before the Duration code below, because it sets userTimeValue
            ' to the clamped time that Duration is computed from.
            lVal = FixTimeBasedOnStepAndRuntimeLimit(lVal)
            m_IntTime = lVal
            txtT = CvtIntToTime(lVal)

            If ((Not Controller Is Nothing) AndAlso (Not Runtime Is Nothing)) Then
                ' ProgramIndex is one-based. For an ET program this exits before both the Duration
                ' write and the text write-back.
                If (Controller.ProgramsList(Runtime.Program.ProgramIndex - 1).IsETProgram) Then 'Don't save the runtime if ET program
                    Exit Sub
                End If

                runtimeScalingFactor = Runtime.GetRuntimeScaleFactor()
                bRuntime = Runtime
                ' A zero factor skips the Duration write, which would otherwise divide by zero.
                If (runtimeScalingFactor <> 0) Then
                    If (TypeOf (Controller) Is ACCController) Then
                        ' ACC stores unscaled seconds; for example, 1800 s with factor 0.5 stores
                        ' 3600. Other controllers store whole minutes divided by the factor, and
                        ' any positive result below 1 is raised to 1.
                        Runtime.Duration = userTimeValue.TotalSeconds / runtimeScalingFactor
                    Else
                        Try
                            Dim minutes As Integer = CInt(userTimeValue.TotalMinutes)
                            Dim runtimeVal As Double

                            If (minutes = 0) Then
                                Runtime.Duration = 0
                            Else
                                runtimeVal = minutes / Runtime.GetRuntimeScaleFactor
                                ' This keeps a nonzero time from storing a zero Duration; for
                                ' example, 1 minute with factor 2 gives 0.5, which becomes 1. Any
                                ' failure in this block is swallowed.
                                If (runtimeVal > 0) AndAlso (runtimeVal < 1) Then
                                    Runtime.Duration = 1
                                Else
                                    Runtime.Duration = minutes / Runtime.GetRuntimeScaleFactor
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If

            End If


            ' Writing through the Text property also refreshes the bold or regular font for the
            ' normalized value.
            Text = txtT

        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region " Helper Procedures "

    Public Sub SelectAll()
        Try
            txtTime.Focus()
            txtTime.SelectAll()
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Focuses the box and puts the caret at character 4 with nothing selected.
    ''' </summary>
    Public Sub SelectMinutes()
        Try
            txtTime.Focus()
            txtTime.SelectionStart = 4
            txtTime.SelectionLength = 0
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the control and brings the scroll bar in front of the text box.
    ''' </summary>
    Public Overloads Sub [Select]()
        Try
            MyBase.Select()
            VScrollBar1.BringToFront()
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        Try
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Guards the scroll handler against re-entry, because Application.DoEvents can dispatch
    ''' another Scroll before the first one finishes. Finally clears it only in the call that set it.
    ''' </summary>
    Private m_UIShutdown As Boolean

    ''' <summary>
    ''' The guard is set only after fChange, so a re-entrant Scroll still marks the value as changed
    ''' before it exits.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        Dim ownsGuard As Boolean = False
        Try
            Dim sText As String

            Try
                fChange = True
                If (m_UIShutdown) Then Exit Sub
                If (e Is Nothing) Then Exit Sub

                m_UIShutdown = True
                ownsGuard = True

                ' Pending window messages are processed before the step; this is why the guard
                ' above is needed.
                Application.DoEvents()

                Select Case e.Type
                    ' On a vertical scroll bar an increment is a move downward, so it lowers the
                    ' time, and a decrement raises it. Thumb drags and other scroll types only
                    ' mark the change.
                    Case ScrollEventType.SmallIncrement, ScrollEventType.LargeIncrement
                        IncreaseVal(False)

                        GetValue()
                        sText = txtTime.Text

                        RaiseEvent Change(sText)
                        fChange = False

                    Case ScrollEventType.SmallDecrement, ScrollEventType.LargeDecrement
                        IncreaseVal(True)

                        GetValue()
                        sText = txtTime.Text

                        RaiseEvent Change(sText)
                        fChange = False
                End Select
            Catch ex As Exception
                fUnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        Finally
            If (ownsGuard) Then m_UIShutdown = False
        End Try
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Restyles the font for the final text and reports a pending edit. This text is not normalized
    ''' through GetValue first.
    ''' </summary>
    Private Sub txtTime_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTime.Validated
        Dim sText As String

        Try
            sText = txtTime.Text


            Try
                If TimeSpan.Parse(sText).TotalSeconds = 0 Then
                    txtTime.Font = New Font(txtTime.Font, I18n.GetFontStyle("FNT_STYLE_REGULAR"))
                Else
                    txtTime.Font = New Font(txtTime.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                End If
            Catch ex As Exception
                txtTime.Font = New Font(txtTime.Font, I18n.GetFontStyle("FNT_STYLE_REGULAR"))
            End Try

            If (fChange) Then
                RaiseEvent Change(sText)
                fChange = False
            End If
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Tab pressed while the user control itself has focus also asks the host to move across.
    ''' </summary>
    Private Sub ctlMMHHSS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If (e.KeyCode = Keys.Tab) Then
                RaiseEvent NextCellAcross(Me)
            ElseIf (e.KeyCode = Keys.Enter) Then

            End If
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Wheel up raises the time by one step and wheel down lowers it. Unlike the key and scroll
    ''' handlers, this skips GetValue, so the runtime's Duration is not updated and fChange is left
    ''' as it was.
    ''' </summary>
    Private Sub txtTime_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtTime.MouseWheel
        Dim sText As String

        Try
            If (e.Delta > 0) Then
                IncreaseVal(True)
                sText = txtTime.Text

                RaiseEvent Change(sText)
            ElseIf (e.Delta = 0) Then
            Else
                IncreaseVal(False)
                sText = txtTime.Text

                RaiseEvent Change(sText)
            End If
        Catch ex As Exception
            fUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
