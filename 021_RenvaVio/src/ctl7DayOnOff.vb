' Shows seven day labels, Sunday through Saturday, as on/off toggles and keeps them in step with a
' schedule pattern string held on a ProgramBase object. Setting Program reads the pattern that
' matches the program's schedule mode into the seven flags in m_6DayBitArray and styles each label
' from them. Clicking a label flips its flag, restyles all labels from the array, and writes the
' flags back to the program as a "Y"/"N" string. Index 0 is Sunday and index 6 is Saturday
' throughout, which matches the System.DayOfWeek values stored in the label Tags.
Option Compare Text
Option Explicit On

Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports GenericCommManager

#Region " Class Documentation "
''' <summary>
''' A control used to show which of theindicator lights are
''' on or off when used to schedule programs.  
''' This control is bound to the
''' ProgramBase Object if2 IMMSDB 
''' </summary>
#End Region

''' <summary>
''' State is split between m_Program, which owns the stored pattern string, and m_6DayBitArray,
''' which is the working copy the labels are drawn from; every path through the class updates both
''' before the next repaint.
''' </summary>
Public Class ctl7DayOnOff

    ''' <summary>
    ''' Every Try block in this class sends its exception here, so a failure in any step is reported
    ''' rather than thrown to the caller, and that method's remaining steps are skipped.
    ''' </summary>
    Private m_ErrorHandler As _
        New UnexpectedExceptionHandler("ctl7DayOnOff")
#Region "Members"

    ''' <summary>
    ''' Set only through the Program property; when it is Nothing, loading and saving patterns both
    ''' do nothing, but clicks still toggle the labels.
    ''' </summary>
    Private m_Program As ProgramBase
    ''' <summary>
    ''' Written only by SetSchedulePattern with the pattern string it has just read from the
    ''' program.
    ''' </summary>
    Private m_PatternToEdit As String
    ''' <summary>
    ''' Seven flags, index 0 = Sunday to 6 = Saturday; they stay all on until a pattern is loaded or
    ''' a label is clicked.
    ''' </summary>
    Private m_6DayBitArray As New BitArray(7, True) 'Default all to on (true, set)

#End Region

#Region "Constructors"

    ''' <summary>
    ''' InitControls reads and wires the designer-created labels, so it must run after
    ''' InitializeComponent or they would not exist yet.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '---------------------------------------------------------------
        'This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Errors while setting up the labels are reported through the handler instead of failing
        ' construction of the control.
        Try
            '-----------------------------------------------------------------
            'Add any initialization after the InitializeComponent() call
            InitControls()

        Catch ex As Exception
            m_ErrorHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Each label's Tag holds its DayOfWeek so that one click handler can serve all seven labels.
    ''' </summary>
    Private Overloads Sub InitControls()
        Try
            '---------------------------------------------------------------
            'Mark Controls With Corret Values
            lblMonVal.Tag = DayOfWeek.Monday
            ' Label text starts empty; the look of each day comes later from its border, back
            ' colour and image or text.
            lblMonVal.Text = ""

            lblTueVal.Tag = DayOfWeek.Tuesday
            lblTueVal.Text = ""

            lblWedVal.Tag = DayOfWeek.Wednesday
            lblWedVal.Text = ""

            lblThuVal.Tag = DayOfWeek.Thursday
            lblThuVal.Text = ""

            lblFriVal.Tag = DayOfWeek.Friday
            lblFriVal.Text = ""

            lblSatVal.Tag = DayOfWeek.Saturday
            lblSatVal.Text = ""

            lblSunVal.Tag = DayOfWeek.Sunday
            lblSunVal.Text = ""

            '---------------------------------------------------------------
            'Add EventHandlers
            AddHandler lblMonVal.Click, AddressOf lblVal_Click
            ' All seven labels share lblVal_Click and are told apart only by the Tag set above, so
            ' any new day label needs both a Tag and this handler.
            AddHandler lblTueVal.Click, AddressOf lblVal_Click
            AddHandler lblWedVal.Click, AddressOf lblVal_Click
            AddHandler lblThuVal.Click, AddressOf lblVal_Click
            AddHandler lblFriVal.Click, AddressOf lblVal_Click
            AddHandler lblSatVal.Click, AddressOf lblVal_Click
            AddHandler lblSunVal.Click, AddressOf lblVal_Click



        Catch ex As Exception
            ' A failure part way leaves later labels untagged or without a click handler.
            m_ErrorHandler.HandleException(ex, True)
        End Try

    End Sub


#End Region

#Region "Properties"
    ''' <summary>
    ''' Assigning a program is the entry point that loads its current on/off pattern into the
    ''' labels.
    ''' </summary>
    Public Property Program() As ProgramBase
        Get
            Return m_Program
        End Get
        Set(ByVal Value As ProgramBase)
            m_Program = Value

            ' Reads the pattern before the repaint so the labels are drawn with the new program's
            ' days; for schedule mode Off, or a Nothing program, the labels keep whatever they
            ' showed before.
            SetSchedulePattern()

            ' Forces an immediate repaint of the control and its child labels.
            Me.Refresh()


        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Maps one pattern character to a day flag; only "Y" counts as on, and any other character, or
    ''' an exception, falls through to the Boolean default False.
    ''' </summary>
    Private Function ConvertCharToBoolean(ByVal Ch As Char) As Boolean
        Try
            ' The compare ignores case, so "y" and "Y" both give True, while "N", a space or any
            ' other character gives False.
            If String.Compare(Ch, "Y", True) = 0 Then
                Return True
            End If
        Catch ex As Exception
            m_ErrorHandler.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' Gives the label text used for an on day by the string-based SetControlValue overload; with
    ''' no program it returns Nothing.
    ''' </summary>
    Private Function GetOnCharacterForScheduleMode() As String
        Try
            If Not Program Is Nothing Then
                'Get Current Programs Schedule Mode
                Dim SchedMode As ScheduleMode = Program.ProgramSchedule.SchedMode

                ' Off mode gives "Y", while OddEven, Interval, Weekday and any other mode give a
                ' single space.
                Select Case SchedMode
                    Case ScheduleMode.Off
                        Return "Y"

                    Case Else
                        Return " "

                End Select
            End If

        Catch ex As Exception
            m_ErrorHandler.HandleException(ex, True)
        End Try

    End Function


    ''' <summary>
    ''' Restyles all seven labels from a BitArray and stores each flag in m_6DayBitArray; the click
    ''' handler passes m_6DayBitArray itself, so there the stores rewrite the same values.
    ''' </summary>
    Private Sub SetControlValue(ByVal Ar As BitArray)
        Dim arBool(6) As Boolean
        Dim index As Int32

        Try
            ' The target array holds seven Booleans, so a BitArray longer than seven fails here
            ' and is reported by the handler; a shorter one leaves the later entries False.
            Ar.CopyTo(arBool, 0)

            ' index starts at 0 and steps once per element, so each element lines up with one day,
            ' Sunday first.
            For Each b As Boolean In arBool

                Select Case index
                    Case 0
                        If b Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            ' On style: 3D border, steel blue background and image 0 from
                            ' ImageList1.
                            lblSunVal.BorderStyle = BorderStyle.Fixed3D
                            lblSunVal.BackColor = Color.LightSteelBlue
                            lblSunVal.Image = ImageList1.Images(0)

                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            ' Off style: flat border, default control colour and image 1.
                            lblSunVal.BorderStyle = BorderStyle.FixedSingle
                            lblSunVal.BackColor = SystemColors.Control
                            lblSunVal.Image = ImageList1.Images(1)

                        End If


                    Case 1
                        If b Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblMonVal.BorderStyle = BorderStyle.Fixed3D
                            lblMonVal.BackColor = Color.LightSteelBlue
                            lblMonVal.Image = ImageList1.Images(0)


                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblMonVal.BorderStyle = BorderStyle.FixedSingle
                            lblMonVal.BackColor = SystemColors.Control
                            lblMonVal.Image = ImageList1.Images(1)
                        End If

                    Case 2
                        If b Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblTueVal.BorderStyle = BorderStyle.Fixed3D
                            lblTueVal.BackColor = Color.LightSteelBlue
                            lblTueVal.Image = ImageList1.Images(0)
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblTueVal.BorderStyle = BorderStyle.FixedSingle
                            lblTueVal.BackColor = SystemColors.Control
                            lblTueVal.Image = ImageList1.Images(1)
                        End If

                    Case 3
                        If b Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblWedVal.BorderStyle = BorderStyle.Fixed3D
                            lblWedVal.BackColor = Color.LightSteelBlue
                            lblWedVal.Image = ImageList1.Images(0)
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblWedVal.BorderStyle = BorderStyle.FixedSingle
                            lblWedVal.BackColor = SystemColors.Control
                            lblWedVal.Image = ImageList1.Images(1)

                        End If

                    Case 4
                        If b Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblThuVal.BorderStyle = BorderStyle.Fixed3D
                            lblThuVal.BackColor = Color.LightSteelBlue
                            lblThuVal.Image = ImageList1.Images(0)
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblThuVal.BorderStyle = BorderStyle.FixedSingle
                            lblThuVal.BackColor = SystemColors.Control
                            lblThuVal.Image = ImageList1.Images(1)
                        End If


                    Case 5
                        If b Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblFriVal.BorderStyle = BorderStyle.Fixed3D
                            lblFriVal.BackColor = Color.LightSteelBlue
                            lblFriVal.Image = ImageList1.Images(0)


                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblFriVal.BorderStyle = BorderStyle.FixedSingle
                            lblFriVal.BackColor = SystemColors.Control
                            lblFriVal.Image = ImageList1.Images(1)

                        End If


                    Case 6
                        If b Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblSatVal.BorderStyle = BorderStyle.Fixed3D
                            lblSatVal.BackColor = Color.LightSteelBlue
                            lblSatVal.Image = ImageList1.Images(0)

                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblSatVal.BorderStyle = BorderStyle.FixedSingle
                            lblSatVal.BackColor = SystemColors.Control
                            lblSatVal.Image = ImageList1.Images(1)

                        End If


                End Select

                ' Counts up to 6 exactly once per element, keeping the Select Case in step with
                ' the day order.
                index += 1


            Next

            ' Invalidate(True) also marks the child labels for repaint so the new images show.
            Me.Invalidate(True)

        Catch ex As Exception
            m_ErrorHandler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Applies a pattern string by setting day text instead of images: on days get the text from
    ''' GetOnCharacterForScheduleMode and off days get a localized string.
    ''' </summary>
    Private Sub SetControlValue(ByVal SchedPattern As String)
        Dim ch As Char
        Dim index As Int32
        Try
            ' Layout is held off while the seven labels change and is resumed after the loop.
            SuspendLayout()

            For Each ch In SchedPattern
                Select Case index
                    Case 0
                        'SunVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblSunVal.BorderStyle = BorderStyle.Fixed3D
                            lblSunVal.BackColor = Color.LightSteelBlue
                            ' The text for an on day depends on the program's schedule mode, "Y"
                            ' for Off and a space otherwise.
                            lblSunVal.Text = GetOnCharacterForScheduleMode()
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblSunVal.BorderStyle = BorderStyle.FixedSingle
                            lblSunVal.BackColor = SystemColors.Control
                            ' Off days read a localized string looked up by this key.
                            lblSunVal.Text = I18n.GetString("CTL7_N_2079")

                        End If

                    Case 1
                        'MonVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblMonVal.BorderStyle = BorderStyle.Fixed3D
                            lblMonVal.BackColor = Color.LightSteelBlue
                            lblMonVal.Text = GetOnCharacterForScheduleMode()
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblMonVal.BorderStyle = BorderStyle.FixedSingle
                            lblMonVal.BackColor = SystemColors.Control
                            lblMonVal.Text = I18n.GetString("CTL7_N_2079")
                        End If

                    Case 2
                        'TueVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblTueVal.BorderStyle = BorderStyle.Fixed3D
                            lblTueVal.BackColor = Color.LightSteelBlue
                            lblTueVal.Text = GetOnCharacterForScheduleMode()
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblTueVal.BorderStyle = BorderStyle.FixedSingle
                            lblTueVal.BackColor = SystemColors.Control
                            lblTueVal.Text = I18n.GetString("CTL7_N_2079")
                        End If

                    Case 3
                        'WedVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblWedVal.BorderStyle = BorderStyle.Fixed3D
                            lblWedVal.BackColor = Color.LightSteelBlue
                            lblWedVal.Text = GetOnCharacterForScheduleMode()
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblWedVal.BorderStyle = BorderStyle.FixedSingle
                            lblWedVal.BackColor = SystemColors.Control
                            lblWedVal.Text = I18n.GetString("CTL7_N_2079")

                        End If

                    Case 4
                        'ThuVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblThuVal.BorderStyle = BorderStyle.Fixed3D
                            lblThuVal.BackColor = Color.LightSteelBlue
                            lblThuVal.Text = GetOnCharacterForScheduleMode()
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblThuVal.BorderStyle = BorderStyle.FixedSingle
                            lblThuVal.BackColor = SystemColors.Control
                            lblThuVal.Text = I18n.GetString("CTL7_N_2079")
                        End If

                    Case 5
                        'FriVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblFriVal.BorderStyle = BorderStyle.Fixed3D
                            lblFriVal.BackColor = Color.LightSteelBlue
                            lblFriVal.Text = GetOnCharacterForScheduleMode()
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblFriVal.BorderStyle = BorderStyle.FixedSingle
                            lblFriVal.BackColor = SystemColors.Control
                            lblFriVal.Text = I18n.GetString("CTL7_N_2079")

                        End If


                    Case 6
                        'SatVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblSatVal.BorderStyle = BorderStyle.Fixed3D
                            lblSatVal.BackColor = Color.LightSteelBlue
                            lblSatVal.Text = GetOnCharacterForScheduleMode()
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblSatVal.BorderStyle = BorderStyle.FixedSingle
                            lblSatVal.BackColor = SystemColors.Control
                            lblSatVal.Text = I18n.GetString("CTL7_N_2079")

                        End If

                End Select

                ' Characters after the seventh are ignored; a pattern shorter than seven leaves
                ' the remaining days and their flags untouched.
                index += 1

                ' Example: "YYNNYYYN" stops after the seventh character, so Saturday comes from
                ' the seventh "Y" and the final "N" is never read.
                If index > 6 Then
                    Exit For
                End If

            Next
            ' Lets the labels lay out again once all days are set.
            ResumeLayout()

        Catch ex As Exception
            m_ErrorHandler.HandleException(ex, True)

        End Try

    End Sub


    ''' <summary>
    ''' Applies a pattern string by setting each label's image; SetSchedulePattern uses this
    ''' overload when a program is loaded.
    ''' </summary>
    Private Sub SetControlValue(ByVal SchedPattern As String, ByVal SetControlRefresh As Boolean)
        Dim ch As Char
        Dim index As Int32

        Try
            For Each ch In SchedPattern
                Select Case index
                    Case 0
                        'SunVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblSunVal.BorderStyle = BorderStyle.Fixed3D
                            lblSunVal.BackColor = Color.LightSteelBlue
                            ' On days show image 0, matching the BitArray overload, so labels look
                            ' the same after a load as after a click.
                            lblSunVal.Image = ImageList1.Images(0)
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblSunVal.BorderStyle = BorderStyle.FixedSingle
                            lblSunVal.BackColor = SystemColors.Control
                            lblSunVal.Image = ImageList1.Images(1)

                        End If

                    Case 1
                        'MonVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblMonVal.BorderStyle = BorderStyle.Fixed3D
                            lblMonVal.BackColor = Color.LightSteelBlue
                            lblMonVal.Image = ImageList1.Images(0)
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblMonVal.BorderStyle = BorderStyle.FixedSingle
                            lblMonVal.BackColor = SystemColors.Control
                            lblMonVal.Image = ImageList1.Images(1)
                        End If

                    Case 2
                        'TueVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblTueVal.BorderStyle = BorderStyle.Fixed3D
                            lblTueVal.BackColor = Color.LightSteelBlue
                            lblTueVal.Image = ImageList1.Images(0)
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblTueVal.BorderStyle = BorderStyle.FixedSingle
                            lblTueVal.BackColor = SystemColors.Control
                            lblTueVal.Image = ImageList1.Images(1)
                        End If

                    Case 3
                        'WedVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblWedVal.BorderStyle = BorderStyle.Fixed3D
                            lblWedVal.BackColor = Color.LightSteelBlue
                            lblWedVal.Image = ImageList1.Images(0)
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblWedVal.BorderStyle = BorderStyle.FixedSingle
                            lblWedVal.BackColor = SystemColors.Control
                            lblWedVal.Image = ImageList1.Images(1)
                        End If

                    Case 4
                        'ThuVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblThuVal.BorderStyle = BorderStyle.Fixed3D
                            lblThuVal.BackColor = Color.LightSteelBlue
                            lblThuVal.Image = ImageList1.Images(0)
                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblThuVal.BorderStyle = BorderStyle.FixedSingle
                            lblThuVal.BackColor = SystemColors.Control
                            lblThuVal.Image = ImageList1.Images(1)
                        End If


                    Case 5
                        'FriVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblFriVal.BorderStyle = BorderStyle.Fixed3D
                            lblFriVal.BackColor = Color.LightSteelBlue
                            lblFriVal.Image = ImageList1.Images(0)

                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblFriVal.BorderStyle = BorderStyle.FixedSingle
                            lblFriVal.BackColor = SystemColors.Control
                            lblFriVal.Image = ImageList1.Images(1)

                        End If


                    Case 6
                        'SatVal
                        If ConvertCharToBoolean(ch) Then
                            'SET
                            m_6DayBitArray.Set(index, True)

                            lblSatVal.BorderStyle = BorderStyle.Fixed3D
                            lblSatVal.BackColor = Color.LightSteelBlue
                            lblSatVal.Image = ImageList1.Images(0)

                        Else
                            'CLEAR
                            m_6DayBitArray.Set(index, False)

                            lblSatVal.BorderStyle = BorderStyle.FixedSingle
                            lblSatVal.BackColor = SystemColors.Control
                            lblSatVal.Image = ImageList1.Images(1)

                        End If
                End Select

                ' Moves to the next day; character n of the pattern (from 0) drives day n.
                index += 1

                If index > 6 Then
                    ' Once the seventh day is set the method returns at once, so the Invalidate
                    ' below only runs for patterns shorter than seven characters; the Program
                    ' setter's Refresh repaints in the seven-character case.
                    Exit Sub
                End If

            Next

            ' Marks the control and its labels for repaint after a short pattern.
            Me.Invalidate(True)

        Catch ex As Exception
            m_ErrorHandler.HandleException(ex, True)

        End Try

    End Sub


    ''' <summary>
    ''' Chooses which stored pattern string to display from the program's schedule mode and loads it
    ''' into the flags and labels.
    ''' </summary>
    Private Sub SetSchedulePattern()
        Try
            If Not m_Program Is Nothing Then
                With m_Program.ProgramSchedule

                    Select Case .SchedMode

                        ' Off mode loads no pattern, so the flags and labels stay as they were.
                        Case ScheduleMode.Off
                            'Do Nothing

                        Case ScheduleMode.OddEven
                            ' OddEven mode reads its days from OddEvenOnOffPattern.
                            m_PatternToEdit = m_Program.ProgramSchedule.OddEvenOnOffPattern
                            SetControlValue(m_PatternToEdit, True)

                        Case ScheduleMode.Interval
                            ' Interval mode reads its days from IntervalOnOffPattern instead.
                            m_PatternToEdit = m_Program.ProgramSchedule.IntervalOnOffPattern
                            SetControlValue(m_PatternToEdit, True)

                        Case ScheduleMode.Weekday
                            ' Weekday mode reads the same OddEvenOnOffPattern field as OddEven,
                            ' matching SetProgramSchedulePattern, which saves both modes to that
                            ' field.
                            m_PatternToEdit = m_Program.ProgramSchedule.OddEvenOnOffPattern
                            SetControlValue(m_PatternToEdit, True)

                    End Select
                End With
            End If
        Catch ex As Exception
            m_ErrorHandler.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' Toggles one day when its label is clicked, redraws every label from the flags and saves the
    ''' new pattern to the program.
    ''' </summary>
    Private Sub lblVal_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Tag is read late-bound from sender and converted to DayOfWeek; it was set per label
            ' in InitControls.
            Dim DayOfWeek As DayOfWeek = CType(sender.tag, DayOfWeek)
            Select Case DayOfWeek
                Case System.DayOfWeek.Sunday
                    ' System.DayOfWeek numbers Sunday as 0 through Saturday as 6, so each case
                    ' flips the flag at the same index as the enum value.
                    m_6DayBitArray(0) = Not m_6DayBitArray(0)

                Case System.DayOfWeek.Monday
                    m_6DayBitArray(1) = Not m_6DayBitArray(1)

                Case System.DayOfWeek.Tuesday
                    m_6DayBitArray(2) = Not m_6DayBitArray(2)

                Case System.DayOfWeek.Wednesday
                    m_6DayBitArray(3) = Not m_6DayBitArray(3)

                Case System.DayOfWeek.Thursday
                    m_6DayBitArray(4) = Not m_6DayBitArray(4)

                Case System.DayOfWeek.Friday
                    m_6DayBitArray(5) = Not m_6DayBitArray(5)

                Case System.DayOfWeek.Saturday
                    m_6DayBitArray(6) = Not m_6DayBitArray(6)

            End Select

            ' Redraws all seven labels from the updated flags, not just the one clicked.
            SetControlValue(m_6DayBitArray)

            ' Writes the flags back only after they are redrawn; in Off mode nothing is saved, so
            ' the toggle shows on screen but the program keeps its old pattern.
            SetProgramSchedulePattern(m_6DayBitArray)

            ' Repaints straight away so the click shows without waiting for the next paint cycle.
            Me.Refresh()

        Catch ex As Exception
            m_ErrorHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Turns the flags into a seven-character pattern of "Y" for on and "N" for off and stores it
    ''' in the program field that matches its schedule mode.
    ''' </summary>
    Private Sub SetProgramSchedulePattern(ByVal ar As BitArray)
        Dim strPattern As String
        Try
            ' Without a program there is nowhere to store the pattern, so it returns before
            ' building one.
            If m_Program Is Nothing Then Exit Sub

            With m_Program.ProgramSchedule

                Select Case .SchedMode
                    ' Weekday and OddEven share OddEvenOnOffPattern, mirroring how
                    ' SetSchedulePattern reads them.
                    Case ScheduleMode.Weekday, ScheduleMode.OddEven
                        ' strPattern starts as Nothing and concatenation treats it as empty; e.g.
                        ' Sunday on, Monday off and the rest on gives "YNYYYYY".
                        For Each bool As Boolean In ar
                            If bool Then
                                strPattern += "Y"
                            Else
                                strPattern += "N"

                            End If
                        Next

                        ' Replaces the stored pattern outright, so any character that was not "Y"
                        ' when loaded is saved back as "N".
                        m_Program.ProgramSchedule.OddEvenOnOffPattern = strPattern

                    Case ScheduleMode.Interval
                        For Each bool As Boolean In ar
                            If bool Then
                                strPattern += "Y"
                            Else
                                strPattern += "N"

                            End If
                        Next

                        ' Interval mode builds the same "Y"/"N" string but stores it in
                        ' IntervalOnOffPattern.
                        m_Program.ProgramSchedule.IntervalOnOffPattern = strPattern

                    ' Off mode stores nothing, so the program's existing patterns remain
                    ' unchanged.
                    Case ScheduleMode.Off
                        'Do Nothing

                End Select

            End With
        Catch ex As Exception
            m_ErrorHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

End Class
