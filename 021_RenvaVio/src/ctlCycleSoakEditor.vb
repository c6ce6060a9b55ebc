' Edits a cycle or soak duration held in whole minutes. The value is shown as H:MM in a text box
' and can be typed, stepped by one minute with the Up/Down keys or the side scroll bar, or
' committed with Enter or by leaving the control. Each path parses the text with CvtTimeToInt and
' clamps it with GetValidatedTimeInMinutes, between zero and a limit set by the controller type
' and ControlType. CvtIntToTime then formats it and also rewrites the stored TimeSpan; stepping
' then writes the minutes to the station device's CycleTime or SoakTime. A pending-change flag is
' set by typing and cleared whenever Change is raised, so Enter and leaving raise Change only
' after an edit. Controller must be set first, since without it parsing yields 0 and formatting
' yields "00:00".
Option Compare Text

Imports IMSCore
Imports ControllerEmulation
Imports L337Toolkit

Public Class ctlCycleSoakEditor : Inherits UserControl

    ''' <summary>
    ''' Returns the displayed text, not the stored TimeSpan; if reading it throws, the handler runs
    ''' and Nothing is returned.
    ''' </summary>
    Public Overrides Function ToString() As String
        Try
            Return txtTime.Text
        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' The editor type picks both the limit in MaximumMinutes and whether stepping writes the
    ''' device's CycleTime or SoakTime.
    ''' </summary>
    Public Enum EditorType
        Cycle = 0
        Soak
    End Enum

    Public Enum TimeEntryDisplayType
        TextEntryOnly
        TextAndUpDown
    End Enum


#Region " Constants "


    Private Const lngVScrl_SMALLINC As Integer = 1

    ''' <summary>
    ''' Limits in minutes: ACC and ACCDecoder controllers allow 360 for cycle and 540 for soak (6
    ''' and 9 hours); the other listed types allow 60 for both.
    ''' </summary>
    Private Const intPLC_MAXCYCLEMINUTES As Integer = 360
    Private Const intPLC_MAXSOAKMINUTES As Integer = 540
    Private Const intEUROTHERM_MAXCYCLEMINUTES As Integer = 60
    Private Const intEUROTHERM_MAXSOAKMINUTES As Integer = 60
#End Region

    ''' <summary>
    ''' Written by SetMinutes, by the Time setter and as a side effect of every successful
    ''' CvtIntToTime call, so after stepping or normalizing it holds the clamped value, not the raw
    ''' typed text.
    ''' </summary>
    Private m_Time As TimeSpan
    Private m_Controller As IMSCore.CoreFramework.ControllerBase
    Private Shadows m_StationDevice As IStationDevice

    ''' <summary>
    ''' Set by typing digits or backspace and by SetMinutes; cleared each time Change is raised. It
    ''' also decides whether a stepped value restarts the controller emulator.
    ''' </summary>
    Private m_bNeedOnChangeFired As Boolean = False

    ''' <summary>
    ''' Change carries the displayed text, not a minute count.
    ''' </summary>
    Public Event Change(ByVal runT As String) 'Change The Runtime Value
    Public Event Edit(ByVal edit As Boolean) 'Runtime Value Edit Started
    Dim m_eEditorType As EditorType = EditorType.Cycle

    Private m_utilobjErrorHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlMMHHSS")

    Public Property ControlType() As EditorType
        Get
            ControlType = m_eEditorType
        End Get
        Set(ByVal p_eET As EditorType)
            m_eEditorType = p_eET
        End Set
    End Property

    ''' <summary>
    ''' A missing controller or any type not listed falls out of the Get with the Integer default 0,
    ''' the same as None, so clamping then pins every value to zero.
    ''' </summary>
    Public ReadOnly Property MaximumMinutes() As Integer
        Get
            If (Not m_Controller Is Nothing) Then
                Select Case m_Controller.ControllerType
                    Case IMMSEnums.ControllerType_e.ACC, IMMSEnums.ControllerType_e.ACCDecoder
                        Select Case (ControlType)
                            Case EditorType.Cycle : Return intPLC_MAXCYCLEMINUTES
                            Case EditorType.Soak : Return intPLC_MAXSOAKMINUTES
                        End Select
                    Case IMMSEnums.ControllerType_e.Other, IMMSEnums.ControllerType_e.ICC, IMMSEnums.ControllerType_e.PROC, IMMSEnums.ControllerType_e.SRC
                        Select Case (ControlType)
                            Case EditorType.Cycle : Return intEUROTHERM_MAXCYCLEMINUTES
                            Case EditorType.Soak : Return intEUROTHERM_MAXSOAKMINUTES
                        End Select
                    Case IMMSEnums.ControllerType_e.None
                        Return 0

                    Case IMMSEnums.ControllerType_e.None
                        Return 0
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Always 0, so clamping never allows negative minutes.
    ''' </summary>
    Public ReadOnly Property MinumumMinutes() As Integer
        Get
            MinumumMinutes = 0
        End Get
    End Property


    Public Property StationDevice() As IStationDevice
        Get
            Return m_StationDevice
        End Get
        Set(ByVal newStationDevice As IStationDevice)
            m_StationDevice = newStationDevice
        End Set
    End Property

    ''' <summary>
    ''' Maps straight onto the inner text box; setting it neither reparses the text nor updates the
    ''' stored TimeSpan.
    ''' </summary>
    Public Overrides Property Text() As String
        Set(ByVal strTime As String)
            Try
                txtTime.Text = strTime
            Catch ex As Exception
                m_utilobjErrorHandler.HandleException(ex, True)
            End Try
        End Set
        Get
            Return txtTime.Text
        End Get
    End Property

    ''' <summary>
    ''' Stores the minutes without clamping and writes the raw count as text, so 90 shows "90"
    ''' rather than "1:30". Because the flag is set, the next Enter or leave reparses "90" (no
    ''' colon, so read as minutes), reformats it and raises Change.
    ''' </summary>
    Public Sub SetMinutes(ByVal iMinutes As Integer, Optional ByVal raiseEve As Boolean = False)
        Try
            Me.m_Time = TimeSpan.FromMinutes(iMinutes)

            txtTime.Text = iMinutes

            m_bNeedOnChangeFired = True

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    Public Property Time() As TimeSpan
        Get
            Return Me.m_Time
        End Get
        Set(ByVal v_parmNewValue As TimeSpan)
            Me.m_Time = v_parmNewValue

            ' Refreshes the text box so the display follows the new value.
            UpdateTimeDisplay()
        End Set
    End Property

    Public Property Controller() As IMSCore.CoreFramework.ControllerBase
        Get
            Return Me.m_Controller
        End Get
        Set(ByVal v_parmNewValue As IMSCore.CoreFramework.ControllerBase)
            Me.m_Controller = v_parmNewValue

            UpdateTimeDisplay()
        End Set
    End Property


    ''' <summary>
    ''' A zero TimeSpan shows a placeholder. Otherwise the minutes are clamped and formatted, e.g.
    ''' 400 minutes on an ACC cycle editor shows "6:00" and m_Time becomes 6 hours. Any exception
    ''' turns the background red.
    ''' </summary>
    Private Sub UpdateTimeDisplay()
        Dim clrBackColor As Color
        Try
            If Me.m_Time.Equals(New TimeSpan()) Then
                txtTime.Text = "<H:MM:SS>"
            Else
                ' CInt rounds fractional minutes half to even before clamping.
                Dim intTotalMinutes As Integer = GetValidatedTimeInMinutes(CInt(Me.m_Time.TotalMinutes))
                Dim strTime As String = CvtIntToTime(intTotalMinutes)
                txtTime.Text = strTime

                clrBackColor = Color.White()
            End If
        Catch ex As Exception
            clrBackColor = Color.Red
        Finally
            txtTime.BackColor = clrBackColor
        End Try
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Selectable lets the UserControl itself take focus; CausesValidation makes the text box
        ' raise its validation events when focus moves on.
        Me.SetStyle(ControlStyles.Selectable, True)
        txtTime.CausesValidation = True

    End Sub


    'Convert String to Integer
    'Will take time (hh:mm::ss) convert to minutes
    Public Function CvtTimeToInt(ByVal strTime As String) As Integer
        ' With no controller every parse gives 0, which is why stepping without a controller
        ' always starts from zero.
        If (m_Controller Is Nothing) Then
            Return 0
        End If

        Try
            ' This holds seconds. The final line divides by 60 and CInt rounds half to even, so
            ' 5445 s (90.75) gives 91 and 5430 s (90.5) gives 90.
            Dim intReturnValue As Integer
            ' Text without a colon is read as a plain count of minutes.
            If (InStr(strTime, ":", CompareMethod.Text) <= 0) Then
                'No Hours & Minutes

                'ADDED LEN FUNCTIONALITY AND EXPLICIT/IMPLICT TYPES
                'HOW CAN YOU CHECK FOR NOTHING BEFORE TYPE CAST ANYWAY DUMB ASS?

                If strTime.Length = 0 Then Exit Function
                ' Ten or more characters (the digit count of Integer.MaxValue) are replaced by
                ' Integer.MaxValue so CInt cannot overflow; that saturated value ends as 35791394
                ' minutes and is clamped later by callers.
                If strTime.Length >= Len(Integer.MaxValue.ToString()) Then strTime = Integer.MaxValue.ToString()
                If CInt(strTime) >= Integer.MaxValue Then
                    intReturnValue = Integer.MaxValue
                Else
                    Dim lngNumberOfSeconds As Long

                    ' The seconds are computed as a Double into a Long, and a digit count of ten
                    ' or more saturates instead of overflowing Integer; e.g. "45" gives 2700 s,
                    ' then 45 minutes.
                    lngNumberOfSeconds = CDbl(strTime) * 60

                    If Len(lngNumberOfSeconds.ToString()) >= Len(Integer.MaxValue.ToString()) Then
                        intReturnValue = Integer.MaxValue
                    Else
                        intReturnValue = CInt(strTime) * 60
                    End If
                End If
            Else
                'Hours, Minutes, & Seconds present
                Dim arrstr() As String  'is the temp sorter array
                arrstr = strTime.Split(":")

                ' At most one empty part is replaced: an empty hour becomes 0, or else empty
                ' minutes become 0. Val reads any other empty part as 0 anyway.
                If arrstr(0).Length = 0 Then
                    arrstr(0) = 0
                ElseIf arrstr(1).Length = 0 Then
                    arrstr(1) = 0
                End If

                ' Only ACC reads seconds; ACCDecoder and all other types take the
                ' hours-and-minutes branch below.
                If m_Controller.ControllerType = IMMSEnums.ControllerType_e.ACC Then
                    ' "1:30" becomes "1:30:00" so the third part always exists.
                    If arrstr.Length = 2 Then    'no seconds
                        strTime = arrstr(0) & ":" & arrstr(1) & ":00"
                        arrstr = strTime.Split(":")
                    ElseIf arrstr(2).Length = 0 Then
                        arrstr(2) = 0
                    End If
                    ' Val returns Doubles, so the sum can be compared to Integer.MaxValue without
                    ' overflowing; "1:30:45" gives 5445 s, which rounds to 91 minutes.
                    If ((Val(Trim(arrstr(0))) * 3600) + (Val(Trim(arrstr(1))) * 60) + (Val(Trim(arrstr(2))))) > Integer.MaxValue Then
                        intReturnValue = Integer.MaxValue 'It's Max'ed out....
                    Else
                        intReturnValue = CInt((Val(Trim(arrstr(0))) * 3600) + (Val(Trim(arrstr(1))) * 60) + Val(Trim(arrstr(2))))    'calculate it out
                    End If
                Else
                    'If it's Max'ed Out.... handle it....
                    If arrstr(0).Length > 0 Then
                        ' Seconds are ignored here: "1:30:45" gives 5400 s, exactly 90 minutes.
                        If ((Val(Trim(arrstr(0))) * 3600) + (Val(Trim(arrstr(1))) * 60)) > Integer.MaxValue Then
                            intReturnValue = Integer.MaxValue     'It Max'ed out....
                        Else
                            intReturnValue = CInt((Val(Trim(arrstr(0))) * 3600) + (Val(Trim(arrstr(1))) * 60))    'calculate it out
                        End If
                    ElseIf CInt(strTime) > Integer.MaxValue Then
                        intReturnValue = Integer.MaxValue
                    Else
                        intReturnValue = CInt(strTime) * 60
                    End If
                End If

            End If
            'Return the Integer Value
            CvtTimeToInt = CInt(intReturnValue / 60)

        Catch ex As Exception
            ' On any exception, such as letters in text without a colon, the handler runs and 0 is
            ' returned.
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Clamps to the range from MinumumMinutes to MaximumMinutes: on an ACC soak editor 600 becomes
    ''' 540 and -3 becomes 0. Without a controller the maximum is 0, so every value becomes 0.
    ''' </summary>
    Public Function GetValidatedTimeInMinutes(ByVal iMinutes As Integer) As Integer
        Try
            If iMinutes > MaximumMinutes Then Return Me.MaximumMinutes

            If iMinutes < MinumumMinutes Then Return Me.MinumumMinutes

            Return iMinutes

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' Both controller branches make the same assignment. A station device set without a controller
    ''' throws here, and the handler takes the exception. Types not listed write nothing.
    ''' </summary>
    Private Sub PushTimeValueToController(ByVal iMinutes As Integer)
        Try

            If Not (m_StationDevice Is Nothing) Then
                Dim tsTime As TimeSpan = TimeSpan.FromMinutes(iMinutes)
                Select Case m_Controller.ControllerType
                    Case IMMSEnums.ControllerType_e.Other, IMMSEnums.ControllerType_e.None, IMMSEnums.ControllerType_e.ICC, IMMSEnums.ControllerType_e.PROC, IMMSEnums.ControllerType_e.SRC
                        If ControlType = EditorType.Cycle Then
                            m_StationDevice.CycleTime = tsTime.TotalMinutes
                        Else
                            m_StationDevice.SoakTime = tsTime.TotalMinutes
                        End If
                    Case IMMSEnums.ControllerType_e.ACC, IMMSEnums.ControllerType_e.ACCDecoder
                        If ControlType = EditorType.Cycle Then
                            m_StationDevice.CycleTime = tsTime.TotalMinutes
                        Else
                            m_StationDevice.SoakTime = tsTime.TotalMinutes
                        End If
                End Select
            End If

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Used by stepping. TotalMinutes is whole here because m_Time is always built from whole
    ''' minutes on that path.
    ''' </summary>
    Private Sub PushTimeValueToController(ByVal a_tsTime As TimeSpan)
        Try

            If Not (m_StationDevice Is Nothing) Then
                Select Case m_Controller.ControllerType
                    Case IMMSEnums.ControllerType_e.Other, IMMSEnums.ControllerType_e.None, IMMSEnums.ControllerType_e.ICC, IMMSEnums.ControllerType_e.PROC, IMMSEnums.ControllerType_e.SRC
                        If ControlType = EditorType.Cycle Then
                            m_StationDevice.CycleTime = a_tsTime.TotalMinutes
                        Else
                            m_StationDevice.SoakTime = a_tsTime.TotalMinutes
                        End If
                    Case IMMSEnums.ControllerType_e.ACC, IMMSEnums.ControllerType_e.ACCDecoder
                        If ControlType = EditorType.Cycle Then
                            m_StationDevice.CycleTime = a_tsTime.TotalMinutes
                        Else
                            m_StationDevice.SoakTime = a_tsTime.TotalMinutes
                        End If
                End Select

                ' The emulator is rerun only while a change is pending. Stepping callers clear the
                ' flag after this returns, so typed digits followed by a step still trigger it.
                If m_bNeedOnChangeFired Then
                    m_Controller.RunEmulator(True)
                End If
            End If

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    'Convert Integer to String
    'Will take an integer value convert to time (hh:mm)
    Public Function CvtIntToTime(ByVal iTime As Integer) As String
        ' With no controller this returns "00:00" without clamping or touching the stored
        ' TimeSpan.
        Dim tsTime As New TimeSpan

        If (m_Controller Is Nothing) Then
            Return "00:00"
        End If

        ' Clamping happens before formatting, so the text never shows more than the controller
        ' type allows.
        iTime = GetValidatedTimeInMinutes(iTime)

        Try
            'Test for controller emulation
            Select Case m_Controller.ControllerType
                Case IMMSEnums.ControllerType_e.None, _
                IMMSEnums.ControllerType_e.Other, IMMSEnums.ControllerType_e.ICC, IMMSEnums.ControllerType_e.PROC, IMMSEnums.ControllerType_e.SRC
                    ' Formats as H:MM from the Hours and Minutes parts, with the hour unpadded: 90
                    ' gives "1:30" and 540 gives "9:00". The largest limit, 540 minutes, is under
                    ' a day, so Hours does not wrap. Types matching no case return Nothing and
                    ' leave m_Time alone.
                    tsTime = TimeSpan.FromMinutes(iTime)
                    Me.m_Time = tsTime
                    'Return the Integer Value
                    CvtIntToTime = Format(tsTime.Hours, "0") & ":" & Format(tsTime.Minutes, "00")

                Case IMMSEnums.ControllerType_e.ACC, IMMSEnums.ControllerType_e.ACCDecoder
                    tsTime = TimeSpan.FromMinutes(iTime)
                    Me.m_Time = tsTime
                    'Return the Integer Value
                    CvtIntToTime = Format(tsTime.Hours, "0") & ":" & Format(tsTime.Minutes, "00")

                Case IMMSEnums.ControllerType_e.None

                Case Else
            End Select

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Bound to KeyDown. Up and Down step the value and always raise Change. Enter normalizes the
    ''' text and raises Change only if something was typed.
    ''' </summary>
    Private Sub txtTime_Keyup(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTime.KeyDown
        Try
            Dim strTmpTxtTime As String
            Select Case e.KeyCode
                Case Keys.Up
                    txtTimeAppend(True)
                    strTmpTxtTime = txtTime.Text
                    RaiseEvent Change(strTmpTxtTime)
                    ' The flag is cleared only after stepping, so the push inside stepping still
                    ' sees a pending edit.
                    m_bNeedOnChangeFired = False
                Case Keys.Down
                    txtTimeAppend(False)
                    strTmpTxtTime = txtTime.Text
                    RaiseEvent Change(strTmpTxtTime)
                    m_bNeedOnChangeFired = False
                Case Keys.Enter
                    ctlTextHasBeenEdited()
                    strTmpTxtTime = txtTime.Text
                    If (m_bNeedOnChangeFired) Then
                        RaiseEvent Change(strTmpTxtTime)
                        m_bNeedOnChangeFired = False
                    End If
            End Select

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the current text, clamps it and steps it by one minute with wraparound: on an ACC
    ''' cycle editor, 360 up gives 0 and 0 down gives 360.
    ''' </summary>
    Private Sub txtTimeAppend(ByVal bScrollUp As Boolean)
        Try
            Dim iMinutes As Integer

            iMinutes = CvtTimeToInt(txtTime.Text)

            iMinutes = GetValidatedTimeInMinutes(iMinutes)

            ' CvtTimeToInt returned 0 and CvtIntToTime returns "00:00" whenever the controller is
            ' missing, so this branch always shows "00:00" and never writes the device.
            If m_Controller Is Nothing Then
                If bScrollUp Then
                    If iMinutes < 60 Then
                        iMinutes = iMinutes + 1     'increment banking
                    Else
                        iMinutes = 0
                    End If
                Else
                    If iMinutes > 0 Then
                        iMinutes = iMinutes - 1     'borrow for bank
                    Else
                        iMinutes = 60
                    End If
                End If

                txtTime.Text = CvtIntToTime(iMinutes)

                Exit Sub
            End If

            If bScrollUp Then  '++
                Select Case m_Controller.ControllerType
                    Case IMMSEnums.ControllerType_e.ACC, IMMSEnums.ControllerType_e.ACCDecoder
                        If iMinutes < Me.MaximumMinutes Then
                            iMinutes = iMinutes + 1     'increment banking
                        Else
                            iMinutes = 0
                        End If
                    ' Select Case takes the first match, so None stops here and Up leaves the
                    ' value unchanged.
                    Case IMMSEnums.ControllerType_e.None

                    Case IMMSEnums.ControllerType_e.Other, IMMSEnums.ControllerType_e.None, IMMSEnums.ControllerType_e.ICC, IMMSEnums.ControllerType_e.PROC, IMMSEnums.ControllerType_e.SRC
                        If iMinutes < Me.MaximumMinutes Then
                            iMinutes = iMinutes + 1     'increment banking
                        Else
                            iMinutes = 0
                        End If
                End Select
            Else      '--
                Select Case m_Controller.ControllerType
                    Case IMMSEnums.ControllerType_e.ACC, IMMSEnums.ControllerType_e.ACCDecoder
                        If iMinutes > 0 Then
                            iMinutes = iMinutes - 1     'borrow for bank
                        Else
                            iMinutes = Me.MaximumMinutes
                        End If
                    ' For None the maximum is 0, so stepping down from 0 stays at 0.
                    Case IMMSEnums.ControllerType_e.Other, IMMSEnums.ControllerType_e.None, IMMSEnums.ControllerType_e.ICC, IMMSEnums.ControllerType_e.PROC, IMMSEnums.ControllerType_e.SRC
                        If iMinutes > 0 Then
                            iMinutes = iMinutes - 1     'borrow for bank
                        Else
                            iMinutes = Me.MaximumMinutes
                        End If
                End Select
            End If

            ' CvtIntToTime updates m_Time before Me.Time is read, so the device receives the
            ' stepped value, not the old one.
            txtTime.Text = CvtIntToTime(iMinutes)
            PushTimeValueToController(Me.Time)

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lets only digits, backspace and colon reach the text box; every other character, Enter
    ''' included, is swallowed.
    ''' </summary>
    Private Sub txtTime_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTime.KeyPress
        Try
            If Char.IsDigit(e.KeyChar) Then
                e.Handled = False
                m_bNeedOnChangeFired = True
                RaiseEvent Edit(True)
            ElseIf e.KeyChar = Chr(Keys.Back) Then
                e.Handled = False
                m_bNeedOnChangeFired = True
            ElseIf e.KeyChar = ":" Then
                e.Handled = False
            ElseIf e.KeyChar = Chr(Keys.Enter) Then
                e.Handled = True
            Else
                e.Handled = True
            End If

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Parses, clamps and reformats the text in place; e.g. "7:45" on an SRC cycle editor gives 465
    ''' minutes, clamped to 60, shown as "1:00". The pending flag is left for the caller.
    ''' </summary>
    Private Sub ctlTextHasBeenEdited()
        Try
            Dim strTime As String = txtTime.Text()

            Dim iMinutes As Integer = CvtTimeToInt(strTime)
            strTime = CvtIntToTime(iMinutes)
            txtTime.Text = strTime
        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub SelectAll()
        Try
            txtTime.Focus()
            txtTime.SelectAll()
        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub SelectMinutes()
        Try
            txtTime.Focus()
            ' Puts the caret after the last character without selecting anything.
            txtTime.SelectionStart() = Len(txtTime.Text)
            txtTime.SelectionLength = 0
        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Focuses the text box, lays out the scroll bar at the right edge and sizes the text box to
    ''' fill the rest of the control.
    ''' </summary>
    Public Overloads Sub [Select]()
        Try
            MyBase.Select()

            txtTime.Select()
            VScrollBar1.BringToFront()
            ResizeScrollBoxAndMe()
            txtTime.Width = Me.Width - VScrollBar1.Width()
            txtTime.Height = Me.Height - 1
        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ResizeScrollBoxAndMe()
        Try

            ' Pins the scroll bar to the right edge, one pixel above the top, and makes it
            ' visible.
            VScrollBar1.Left = Me.Width - VScrollBar1.Width()
            VScrollBar1.Top = -1
            VScrollBar1.Height = Me.Height - 1
            VScrollBar1.Visible = True
        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The direction is inverted: an increment (toward the bottom arrow) lowers the time and a
    ''' decrement raises it. Thumb drags and other scroll types are ignored, so the bar's own
    ''' position never affects the value.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        Try
            Dim strTmpTxtTime As String
            Select Case e.Type
                Case ScrollEventType.SmallIncrement, ScrollEventType.LargeIncrement
                    txtTimeAppend(False)
                    ' Reformats the stepped text again before Change is raised.
                    ctlTextHasBeenEdited()
                    strTmpTxtTime = txtTime.Text
                    RaiseEvent Change(strTmpTxtTime)
                    m_bNeedOnChangeFired = False
                Case ScrollEventType.SmallDecrement, ScrollEventType.LargeDecrement
                    txtTimeAppend(True)
                    ctlTextHasBeenEdited()
                    strTmpTxtTime = txtTime.Text
                    RaiseEvent Change(strTmpTxtTime)
                    m_bNeedOnChangeFired = False
            End Select

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        ' The flag is cleared before MyBase.OnLeave raises Leave, so the Leave handler below finds
        ' nothing pending and Change is not raised twice.
        If (m_bNeedOnChangeFired) Then
            ctlTextHasBeenEdited()
            RaiseEvent Change(Me.Text)
            m_bNeedOnChangeFired = False
        End If

        MyBase.OnLeave(e)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' The base call runs first so the scroll bar is placed using the new size.
        MyBase.OnResize(e)
        ResizeScrollBoxAndMe()
    End Sub

    ''' <summary>
    ''' Delete produces no KeyPress character, so it is caught on KeyUp, after the deletion. Change
    ''' is raised with the unnormalized text and the flag is cleared, so a later leave does not
    ''' raise it again.
    ''' </summary>
    Private Sub ctlMMHHSS_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTime.KeyUp
        Try
            Dim strTmpTxtTime As String
            Select Case (e.KeyCode)
                Case System.Windows.Forms.Keys.Delete
                    strTmpTxtTime = txtTime.Text
                    RaiseEvent Change(strTmpTxtTime)
                    m_bNeedOnChangeFired = False
            End Select
        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtTime_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTime.Validated
        Try

        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reached only when a change is still pending. When called from OnLeave above, the flag is
    ''' already cleared and it returns at once.
    ''' </summary>
    Private Sub ctlTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Try
            If (m_bNeedOnChangeFired = False) Then Exit Sub

            ctlTextHasBeenEdited()
            Dim strTmpTxtTime As String = txtTime.Text
            If (m_bNeedOnChangeFired) Then
                RaiseEvent Change(strTmpTxtTime)
                m_bNeedOnChangeFired = False
            End If
        Catch ex As Exception
            m_utilobjErrorHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
