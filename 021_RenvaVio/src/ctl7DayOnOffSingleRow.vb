' Shows a row of seven day labels that the user clicks to switch each day on or off, and keeps the
' choice in a seven-bit array indexed Sunday=0 through Saturday=6. Assigning Program reads a Y/N
' pattern string from the program's schedule, choosing the interval or the odd/even pattern by
' schedule mode, and repaints every label from it. A click flips the clicked day's bit, repaints
' all seven labels from the array, and writes the array back to that same schedule pattern as a
' Y/N string. In Custom_Daily mode nothing is loaded or written back, and ON labels show "Y"
' instead of a blank. Option Compare Text makes = and <> comparisons of strings in this file
' ignore case.
Option Compare Text

Imports GenericCommManager
Imports IMSCore.IMMSEnums
Imports L337Toolkit

Public Class ctl7DayOnOffSingleRow
    Inherits System.Windows.Forms.UserControl

#Region " constructors ----------------------------------------------------------------------------------------------- "

    ''' <summary>
    ''' The labels are wired only after InitializeComponent has created them; until Program is
    ''' assigned, the bit array keeps its initial state of all seven days ON.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        InitializeComponent()

        ' ExceptionHandler can be used here even though it is declared further down, because VB
        ' runs instance field initializers after MyBase.New and before the rest of the constructor
        ' body.
        Try
            ' format the form
            Me.FormatObjects()
        Catch Exp As Exception
            ExceptionHandler.HandleException(Exp, True)
        End Try

    End Sub

#End Region

#Region " used to store the 7DayOnOff Pattern (as a BitArray) "

#Region " used to store the 7DayOnOffBitArray value "

    ' used to store the 7DayOnOffBitArray value
    Private _7Days As New BitArray(7, True)

#End Region

#End Region

#Region " Public Instance Properties --------------------------------------------------------------------------------- "

    ' holds the Unexpected Exception Handler Object
    Private ExceptionHandler As New UnexpectedExceptionHandler("ctl7DayOnOff")

    ' used to keep a reference to the program 
    Private _Program As IMSCore.CoreFramework.ProgramBase

    '  used to init the 7Day On/Off Pattern (Y/Ns)
    Private _7DayOnOffPattern As String

    ''' <summary>
    ''' All seven labels share one Click handler. The Tag stores each label's DayOfWeek so that
    ''' MyClick can tell which label raised the event. DayOfWeek numbers Sunday as 0 and Saturday as
    ''' 6, the same order that the bit array and the pattern strings use.
    ''' </summary>
    Private Sub FormatObjects()
        Try

            ' assign the MyClick handler to all day value labels
            AddHandler lblMonVal.Click, AddressOf MyClick
            AddHandler lblTueVal.Click, AddressOf MyClick
            AddHandler lblWedVal.Click, AddressOf MyClick
            AddHandler lblThuVal.Click, AddressOf MyClick
            AddHandler lblFriVal.Click, AddressOf MyClick
            AddHandler lblSatVal.Click, AddressOf MyClick
            AddHandler lblSunVal.Click, AddressOf MyClick

            ' assign the Tag for each day accordingly (used to decode the Click on this label)
            lblMonVal.Tag = DayOfWeek.Monday
            lblTueVal.Tag = DayOfWeek.Tuesday
            lblWedVal.Tag = DayOfWeek.Wednesday
            lblThuVal.Tag = DayOfWeek.Thursday
            lblFriVal.Tag = DayOfWeek.Friday
            lblSatVal.Tag = DayOfWeek.Saturday
            ' Sunday is tagged last but carries value 0, so its label maps to bit 0 and to the
            ' first character of a pattern string.
            lblSunVal.Tag = DayOfWeek.Sunday

        Catch Exp As Exception

            ExceptionHandler.HandleException(Exp, True)

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only for Y or y. Every other character, including N and a space, counts as OFF
    ''' because ReturnValue starts as False. For example, the characters Y, y, N and x give ON, ON,
    ''' OFF and OFF.
    ''' </summary>
    Private Function IsDayPatternON(ByVal DayValue As Char) As Boolean
        Dim ReturnValue As Boolean

        Try

            ' The Char becomes a one-character string, and ignoreCase True makes the match
            ' case-insensitive whatever Option Compare says.
            If String.Compare(DayValue, "Y", True) = 0 Then
                ' day is set to ON (default is the DAY IS OFF)
                ReturnValue = True
                Return ReturnValue
            End If

        Catch Exp As Exception

            ExceptionHandler.HandleException(Exp, True)

        End Try

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Supplies the caption shown on a day label that is ON: "Y" when the schedule mode is
    ''' Custom_Daily and a single space for every other mode. With no Program assigned, ReturnValue
    ''' is never set, so Nothing is returned and the label ends up with empty text.
    ''' </summary>
    Private Function Reset7DayBitFlagsON() As String
        Dim ReturnValue As String

        Try

            If Program IsNot Nothing Then
                Select Case Program.ProgramSchedule.SchedMode
                    Case ScheduleMode.Custom_Daily
                        ReturnValue = "Y"
                        Return ReturnValue

                    Case Else
                        ReturnValue = " "
                        Return ReturnValue
                End Select
            End If

        Catch Exp As Exception

            ExceptionHandler.HandleException(Exp, True)

        End Try

        ' Reached only when Program is Nothing or an exception was handled, and in both cases
        ' ReturnValue is still unset.
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Repaints all seven labels from a bit array and copies each bit into _7Days, so passing
    ''' _7Days itself just re-renders it. ON days get a sunken Fixed3D border, a LightSteelBlue
    ''' background and the Reset7DayBitFlagsON caption. OFF days get a single border, the default
    ''' background and the localized CTL7_N_2079 text.
    ''' </summary>
    Private Sub Set7DayBitFlagsON(ByVal BitArrayValue As BitArray)
        ' An upper bound of 6 gives seven elements, one for each day.
        Dim MyBoolArray(6) As Boolean
        ' For Each gives no position, so cnt starts at 0 and is bumped once per element to track
        ' the day index.
        Dim cnt As Integer
        Dim BoolValue As Boolean

        Try
            Me.SuspendLayout()

            ' CopyTo fills the seven-slot array, so the input may hold at most seven bits; with
            ' more, CopyTo throws and the exception goes to the handler. Because the loop reads
            ' this copy, writing to _7Days inside the loop does not change what it reads, even
            ' when BitArrayValue is _7Days.
            BitArrayValue.CopyTo(MyBoolArray, 0)

            For Each BoolValue In MyBoolArray
                ' a little logic to keep track of the array index
                Select Case cnt
                    ' Index 0 is Sunday, matching DayOfWeek.Sunday in the label tags and the first
                    ' character of a pattern string.
                    Case 0 ' Sun
                        If BoolValue Then
                            _7Days.Set(cnt, True)
                            Me.lblSunVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblSunVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblSunVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            _7Days.Set(cnt, False)
                            Me.lblSunVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblSunVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblSunVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 1 ' Mon
                        If BoolValue Then
                            _7Days.Set(cnt, True)
                            Me.lblMonVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblMonVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblMonVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            _7Days.Set(cnt, False)
                            Me.lblMonVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblMonVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblMonVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 2 ' Tue
                        If BoolValue Then
                            _7Days.Set(cnt, True)
                            Me.lblTueVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblTueVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblTueVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            _7Days.Set(cnt, False)
                            Me.lblTueVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblTueVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblTueVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 3 ' Wed
                        If BoolValue Then
                            _7Days.Set(cnt, True)
                            Me.lblWedVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblWedVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblWedVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            _7Days.Set(cnt, False)
                            Me.lblWedVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblWedVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblWedVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 4 ' Thu
                        If BoolValue Then
                            _7Days.Set(cnt, True)
                            Me.lblThuVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblThuVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblThuVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            _7Days.Set(cnt, False)
                            Me.lblThuVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblThuVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblThuVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 5 ' Fri
                        If BoolValue Then
                            _7Days.Set(cnt, True)
                            Me.lblFriVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblFriVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblFriVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            _7Days.Set(cnt, False)
                            Me.lblFriVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblFriVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblFriVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 6 ' Sat
                        If BoolValue Then
                            _7Days.Set(cnt, True)
                            Me.lblSatVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblSatVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblSatVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            _7Days.Set(cnt, False)
                            Me.lblSatVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblSatVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblSatVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                End Select

                ' The index advances whether the day was ON or OFF, so each element maps to
                ' exactly one label.
                cnt += 1
            Next

            Me.ResumeLayout()

        Catch Exp As Exception

            ExceptionHandler.HandleException(Exp, True)

        End Try
    End Sub

    ''' <summary>
    ''' Parses a Y/N pattern string, with position 0 as Sunday through position 6 as Saturday, and
    ''' updates _7Days and the labels character by character. A string shorter than seven characters
    ''' leaves the later days' bits and labels as they were, and an empty string changes nothing.
    ''' For example, "NYYYYYN" turns Sunday and Saturday OFF and Monday through Friday ON.
    ''' </summary>
    Private Sub Set7DayBitFlagsON(ByVal PatternValue As String)
        Dim cnt As Integer
        Dim DayOnOffValue As Char

        Try
            Me.SuspendLayout()

            For Each DayOnOffValue In PatternValue
                ' a little logic to keep track of the array index
                Select Case cnt
                    Case 0 ' Sun
                        ' Any character other than Y or y, such as N or a space, paints the day
                        ' OFF and clears its bit.
                        If Me.IsDayPatternON(DayOnOffValue) Then
                            Me._7Days.Set(cnt, True)
                            Me.lblSunVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblSunVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblSunVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            Me._7Days.Set(cnt, False)
                            Me.lblSunVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblSunVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblSunVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 1 ' Mon
                        If Me.IsDayPatternON(DayOnOffValue) Then
                            Me._7Days.Set(cnt, True)
                            Me.lblMonVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblMonVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblMonVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            Me._7Days.Set(cnt, False)
                            Me.lblMonVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblMonVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblMonVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 2 ' Tue
                        If Me.IsDayPatternON(DayOnOffValue) Then
                            Me._7Days.Set(cnt, True)
                            Me.lblTueVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblTueVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblTueVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            Me._7Days.Set(cnt, False)
                            Me.lblTueVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblTueVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblTueVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 3 ' Wed
                        If Me.IsDayPatternON(DayOnOffValue) Then
                            Me._7Days.Set(cnt, True)
                            Me.lblWedVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblWedVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblWedVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            Me._7Days.Set(cnt, False)
                            Me.lblWedVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblWedVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblWedVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 4 ' Thu
                        If Me.IsDayPatternON(DayOnOffValue) Then
                            Me._7Days.Set(cnt, True)
                            Me.lblThuVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblThuVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblThuVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            Me._7Days.Set(cnt, False)
                            Me.lblThuVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblThuVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblThuVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 5 ' Fri
                        If Me.IsDayPatternON(DayOnOffValue) Then
                            Me._7Days.Set(cnt, True)
                            Me.lblFriVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblFriVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblFriVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            Me._7Days.Set(cnt, False)
                            Me.lblFriVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblFriVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblFriVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                    Case 6 ' Sat
                        If Me.IsDayPatternON(DayOnOffValue) Then
                            Me._7Days.Set(cnt, True)
                            Me.lblSatVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                            Me.lblSatVal.BackColor = System.Drawing.Color.LightSteelBlue
                            Me.lblSatVal.Text = Me.Reset7DayBitFlagsON
                        Else
                            Me._7Days.Set(cnt, False)
                            Me.lblSatVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            Me.lblSatVal.BackColor = System.Windows.Forms.Control.DefaultBackColor
                            Me.lblSatVal.Text = I18n.GetString("CTL7_N_2079")
                        End If
                End Select

                cnt += 1
                ' Leaves the loop after Saturday, so characters past the seventh are ignored and
                ' never index beyond bit 6.
                If cnt > 6 Then
                    Exit For
                End If
            Next

            Me.ResumeLayout()

        Catch Exp As Exception

            ExceptionHandler.HandleException(Exp, True)

        End Try
    End Sub

    ''' <summary>
    ''' Loads the pattern that matches the schedule mode into _7DayOnOffPattern and paints it.
    ''' Custom_Daily returns at once, and a mode not listed here also changes nothing, so the bits
    ''' and labels keep their previous values (all ON for a new control). With no Program, nothing
    ''' happens.
    ''' </summary>
    Private Sub Init7DayOnOffPattern()
        Try
            If Program IsNot Nothing Then

                With Program.ProgramSchedule

                    Select Case .SchedMode

                        Case ScheduleMode.Custom_Daily
                            Exit Sub

                        Case ScheduleMode.Interval
                            ' This reads the same property that
                            ' PassOn7DayFlagValuesBackToTheProgram writes in Interval mode, so an
                            ' edit survives when Program is assigned again.
                            Me._7DayOnOffPattern = Program.ProgramSchedule.IntervalOnOffPattern
                            Set7DayBitFlagsON(Me._7DayOnOffPattern)

                        ' OddEven and Custom_Monthly share one stored pattern, and
                        ' PassOn7DayFlagValuesBackToTheProgram writes to that same property for
                        ' both modes.
                        Case ScheduleMode.OddEven, ScheduleMode.Custom_Monthly
                            Me._7DayOnOffPattern = Program.ProgramSchedule.OddEvenOnOffPattern
                            Set7DayBitFlagsON(Me._7DayOnOffPattern)
                    End Select

                End With

            End If

        Catch Exp As Exception

            ExceptionHandler.HandleException(Exp, True)

        End Try
    End Sub

    ''' <summary>
    ''' Flips one day, repaints and saves, in that order. The repaint has to read _7Days after the
    ''' flip, and the save reads the same updated array.
    ''' </summary>
    Private Sub MyClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Decode sender.tag and set the correct Bit to ON/OFF
            Select Case CType(sender.tag, DayOfWeek)
                Case DayOfWeek.Sunday ' 0
                    ' The bit index equals the DayOfWeek value. For example, clicking Wednesday
                    ' (3) switches _7Days(3) from True to False or back.
                    _7Days(0) = Not _7Days(0)

                Case DayOfWeek.Monday ' 1
                    _7Days(1) = Not _7Days(1)

                Case DayOfWeek.Tuesday ' 2
                    _7Days(2) = Not _7Days(2)

                Case DayOfWeek.Wednesday ' 3
                    _7Days(3) = Not _7Days(3)

                Case DayOfWeek.Thursday ' 4
                    _7Days(4) = Not _7Days(4)

                Case DayOfWeek.Friday ' 5
                    _7Days(5) = Not _7Days(5)

                Case DayOfWeek.Saturday ' 6
                    _7Days(6) = Not _7Days(6)
            End Select

            ' Repainting from the whole array updates the border, colour and text of the clicked
            ' label; the other six are redrawn unchanged.
            Me.Set7DayBitFlagsON(Me._7Days)

            ' update the Program with the new 7DayOnOff Pattern
            Me.PassOn7DayFlagValuesBackToTheProgram(Me._7Days)

            ' Forces an immediate redraw so the new state shows without waiting for the next
            ' paint.
            Me.Refresh()
        Catch Exp As Exception

            ExceptionHandler.HandleException(Exp, True)

        End Try
    End Sub

    ''' <summary>
    ''' Turns the array into a Y/N string, Sunday first, and stores it in the schedule property for
    ''' the current mode, which is the same property Init7DayOnOffPattern reads. For example, all
    ''' days ON except Monday gives "YNYYYYY". Custom_Daily and unlisted modes store nothing.
    ''' </summary>
    Private Sub PassOn7DayFlagValuesBackToTheProgram(ByVal ArrayValue As BitArray)
        Try
            Dim b As Boolean
            Dim c As Char
            ' PatternText starts as Nothing. VB concatenation treats Nothing as an empty string,
            ' so the first &= produces a one-character string.
            Dim PatternText As String

            ' Without a Program there is nowhere to save the pattern, so the click changes only
            ' the control's own bits and labels.
            If Me.Program Is Nothing Then Exit Sub

            With Program.ProgramSchedule

                Select Case .SchedMode

                    Case ScheduleMode.Custom_Daily
                        Exit Sub

                    Case ScheduleMode.OddEven, ScheduleMode.Custom_Monthly
                        ' For Each on a BitArray yields the bits in index order, so the characters
                        ' come out Sunday through Saturday.
                        For Each b In ArrayValue
                            If b Then
                                c = "Y"c
                            Else
                                c = "N"c
                            End If
                            PatternText &= c
                        Next

                        ' IsDayPatternON reads this string back with Y as ON and N as OFF, so
                        ' saving and then reloading keeps the same days.
                        Program.ProgramSchedule.OddEvenOnOffPattern = PatternText

                    Case ScheduleMode.Interval
                        For Each b In ArrayValue
                            If b Then
                                c = "Y"c
                            Else
                                c = "N"c
                            End If
                            PatternText &= c
                        Next

                        ' Same Y/N encoding as the OddEven branch, stored in the interval pattern
                        ' instead.
                        Program.ProgramSchedule.IntervalOnOffPattern = PatternText
                End Select
            End With

        Catch Exp As Exception

            ExceptionHandler.HandleException(Exp, True)

        End Try
    End Sub

#End Region

#Region " Public Properties ----------------------------------------------------------------------------------------p- "

    ''' <summary>
    ''' Setting Program immediately loads and paints its schedule's pattern. Assigning it is the
    ''' only way the control picks up stored data, so the schedule mode and patterns must already be
    ''' set at that point. Assigning Nothing leaves the current bits and labels in place.
    ''' </summary>
    Public Property Program() As IMSCore.CoreFramework.ACCProgram
        Get

            Return _Program

        End Get

        Set(ByVal Value As IMSCore.CoreFramework.ACCProgram)

            _Program = Value
            ' Runs before Refresh so that the redraw shows labels already set from the newly
            ' assigned program.
            Me.Init7DayOnOffPattern()
            Me.Refresh()

        End Set
    End Property

#End Region

End Class
