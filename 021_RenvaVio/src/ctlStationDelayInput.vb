Option Compare Text

Imports System.ComponentModel
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports L337Toolkit

Public Class ctlStationDelayInput
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Used as the spin panel's width in pixels when the panel is shown.
    ''' </summary>
    Private Const cControlInternalHght As Integer = 14
    ''' <summary>
    ''' Used to track the current delay value of the station.
    ''' </summary>
    ''' <remarks>This is the unit of value by which we track the station delay, so functions that attempt
    ''' to track the delay value should only use this to track station delay.  All displayed values
    ''' (i.e. in a text box) should get their value from this, not use their own separate variables.</remarks>
    Private mdtValue As TimeSpan
    ''' <summary>
    ''' Used to track the ACCProgram from which we display station delay information
    ''' </summary>
    ''' <remarks>This instance cannot be changed once it is set.  If we change objects, create a 
    ''' new Delay Control and replace the old one with the new one on the interface page.</remarks>
    Private moProgram As ACCProgram
    ''' <summary>
    ''' Used to track the controller to which we apply a change in delay.
    ''' </summary>
    ''' <remarks>This instance cannot be changed once it is set.  If we change objects, create a 
    ''' new Delay Control and replace the old one with the new one on the interface page.</remarks>
    Private moController As ControllerBase
    ''' <summary>
    ''' Both parsing and display follow this field. It starts as hours:minutes:seconds and only
    ''' SmallIncrementUI changes it.
    ''' </summary>
    Private menuTimeSpanFormat As TimeSpanFormat_e = TimeSpanFormat_e.HHMMSS_e

    ''' <summary>
    ''' This variable tracks where we get the current value of the time delay.
    ''' </summary>
    ''' <remarks>Potentially, this variable could also track other types of delays
    ''' as well, provided there was an implementation of how to handle them.</remarks>
    Private menuDelayType As StationDelayType_e = StationDelayType_e.ControllerLevel

    ''' <summary>
    ''' The minimum value that this station delay control will return.
    ''' </summary>
    ''' <remarks>This is the unit of value by which we derive all other values for this station delay control.</remarks>
    Private miMinimum As Integer
    ''' <summary>
    ''' The max value that this station delay control will return.
    ''' </summary>
    ''' <remarks>This is the unit of value by which we derive all other values for this station delay control.</remarks>
    Private miMaximum As Integer
    ''' <summary>
    ''' This object tracks the small increment by which a delay value can be increased.
    ''' </summary>
    Private miIncrement As Integer

    ''' <summary>
    ''' Tracks whether the text of the delay has been changed by the user.
    ''' </summary>
    Private bTextHasChanged As Boolean

    ''' <summary>
    ''' A direction enumeration to provide description as to what the some increment functions are trying to do.
    ''' </summary>
    Public Enum IncrementDirection_e
        Updir_e
        Downdir_e
        ''' <summary>
        ''' Nodir_e is used by the rounding in DelayIntegerInSecondsToString, where no step is being
        ''' taken.
        ''' </summary>
        Nodir_e
    End Enum

    ''' <summary>
    ''' Enumerates the types of delay time that can be displayed by the control.
    ''' </summary>
    Public Enum StationDelayType_e
        ControllerLevel
        ProgramLevel
    End Enum

    ''' <summary>
    ''' Enumerates the formats in which the delay time can be displayed.
    ''' </summary>
    Public Enum TimeSpanFormat_e
        MMSS_e
        HHMM_e
        HHMMSS_e
    End Enum

    Public Delegate Sub ValueChangedEventHandler()
    ''' <summary>
    ''' ValueChanged carries no arguments, so handlers read Value.
    ''' </summary>
    Public Event ValueChanged As ValueChangedEventHandler

    Public Delegate Sub TimeSpanFormatChangedEventHandler(ByVal tsf As TimeSpanFormat_e)
    ''' <summary>
    ''' Raised on each SmallIncrementUI call, whether or not the format changed.
    ''' </summary>
    Public Event TimeSpanFormatChanged As TimeSpanFormatChangedEventHandler

#Region "Primary Properties and Functionality"
    ''' <summary>
    ''' This tracks whether or not the text box is enabled
    ''' </summary>
    ''' <value>True if enabled, false if not</value>
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' Overloads hides UserControl.Enabled rather than overriding it. Setting Enabled
            ' through a Control or UserControl reference therefore skips the text box changes
            ' below.
            MyBase.Enabled = Value
            If Not Value Then
                Me.txtBoxDelay.Enabled = False
                Me.txtBoxDelay.BackColor = Color.Silver
            Else
                Me.txtBoxDelay.Enabled = True
                Me.txtBoxDelay.BackColor = Color.White
            End If
        End Set
    End Property

    ''' <summary>
    ''' This specifies whether or not we round a time value when we set it to the increment.
    ''' </summary>
    ''' <value>True to round when an increment value is not possible, false to set to the next 
    ''' possible value with the increment, regardless of the value.</value>
    Private mbRoundToIncrement As Boolean = True
    Private moErrorHandler As New UnexpectedExceptionHandler("ctlStationDelay")
    Public Property RoundToIncrement() As Boolean
        Get
            Return mbRoundToIncrement
        End Get
        Set(ByVal Value As Boolean)
            mbRoundToIncrement = Value
        End Set
    End Property

    ''' <summary>
    ''' The minimum value that this station delay control will return.
    ''' </summary>
    ''' <remarks>This is the unit of value by which we derive all other values for this station delay control.</remarks>
    Private Property Minimum() As Integer
        Get
            Return miMinimum
        End Get
        Set(ByVal Value As Integer)
            miMinimum = Value
        End Set
    End Property
    ''' <summary>
    ''' The max value that this station delay control will return.
    ''' </summary>
    ''' <remarks>This is the unit of value by which we derive all other values for this station delay control.</remarks>
    Private Property Maximum() As Integer
        Get
            Return miMaximum
        End Get
        Set(ByVal Value As Integer)
            miMaximum = Value
        End Set
    End Property
    ''' <summary>
    ''' The small increment increases that may be made by this control.
    ''' </summary>
    ''' <remarks>This is not related to the IncrementDirection_e enumeration.</remarks>
    Private Property Increment() As Integer
        Get
            Return miIncrement
        End Get
        Set(ByVal Value As Integer)
            miIncrement = Value
        End Set
    End Property

    ''' <summary>
    ''' This tracks the source of the delay time.
    ''' </summary>
    ''' <value>StationDelayType_e enumeration value</value>
    ''' <remarks>This is not used to set the control as to what format to display the data
    ''' in the control.  This is just to set from where the station delay that the control
    ''' provides is coming.  (i.e. Program level, controller level, etc.)</remarks>
    Public Property StationDelayType() As StationDelayType_e
        Get
            Return menuDelayType
        End Get
        Set(ByVal Value As StationDelayType_e)
            menuDelayType = Value
        End Set
    End Property

    ''' <summary>
    ''' This sets or returns the current value of the text box.
    ''' </summary>
    ''' <value>The value should be in HH:MM:SS, HH:MM, or SS format.</value>
    ''' <remarks>Setting to this property has the same affect as the private member mdtValue.  
    ''' That is, it sets the current value of the station delay.</remarks>
    Public Property Text() As String
        Get
            ' The getter reads the text box rather than Value, so it shows typed text that has not
            ' been parsed yet. The property shadows Control.Text, and code holding a Control
            ' reference reaches the base Text instead.
            Return Trim(txtBoxDelay.Text)
        End Get
        Set(ByVal Value As String)
            ' Method:  Sets the text (delay or SD) value, which changes the value of the object,
            '  which in turn, changes the text in the text box.
            ' Inputs:   New value for the time value

            Dim iSeconds As Integer

            ' Parsing follows the current TimeSpanFormat, which the last SmallIncrementUI call
            ' left, so "1:30" can read differently depending on earlier steps.
            iSeconds = TextToSeconds(Value)
            Me.Value = New TimeSpan(0, 0, iSeconds)
        End Set
    End Property

    ''' <summary>
    ''' This function creates the initial minimum, maximum, and increment amounts.
    ''' </summary>
    Private Sub SetMinMaxIncrement(ByVal oProgram As ACCProgram)
        ' Inputs:   A program to use to find the min, max, and increment for the delay control

        Try
            ' We do not track program level delay at this point in time, but when we do, it
            ' will be from the ACC Program.  This program should only be set, however, if 
            ' we intend to set the program level delay with it, since originally we wanted
            ' to allow the user to only set the program level delay with a dialogbox set up
            ' with a ACC program level as a parameter.
            Minimum = 0
            ' 21600 seconds is 6 hours. The scroll bar gets the same range so that
            ' VScrollBar1.Value can hold any delay in it.
            Maximum = 21600

            VScrollBar1.Minimum = 0
            VScrollBar1.Maximum = 21600
            VScrollBar1.SmallChange = 1
            VScrollBar1.LargeChange = 1

            Increment = 1
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' This function sets the minimum, maximum, and increment for station level delays.
    ''' </summary>
    ''' <param name="oControllerBase">Controller used to get the minimum, maximum, and increment</param>
    Private Sub SetMinMaxIncrement(ByVal oControllerBase As ControllerBase)
        Try
            If oControllerBase Is Nothing Then
                Minimum = 0
                Maximum = 0
                Increment = 0
                Return
            End If

            ' Ranges are in seconds: 21600 is 6 hours, 36000 is 10 hours, 240 * 60 is 4 hours. An
            ' unknown type leaves a 0 to 0 range with step 0. Arrow steps then add nothing, and
            ' rounding falls back to a zero string. This overload does not touch the scroll bar
            ' range.
            Select Case oControllerBase.ControllerType
                Case ControllerType_e.Other
                    Minimum = 0
                    Maximum = 21600
                    Increment = 1
                Case ControllerType_e.ICC
                    Minimum = 0
                    Maximum = 36000
                    Increment = 5
                Case ControllerType_e.PROC
                    Minimum = 0
                    Maximum = 240 * 60
                    Increment = 1
                Case Else
                    Minimum = 0
                    Maximum = 0
                    Increment = 0
            End Select

        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try

    End Sub

    ''' <summary>
    ''' This sets or returns the data format currently used by the control.
    ''' </summary>
    Protected Property TimeSpanFormat() As TimeSpanFormat_e
        Get
            Return menuTimeSpanFormat
        End Get
        Set(ByVal Value As TimeSpanFormat_e)
            menuTimeSpanFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' This function makes sure the integer passed to it is within the min and max of this control.
    ''' </summary>
    ''' <param name="iValue">The delay value in seconds</param>
    ''' <returns>The delay value in seconds within the range of this control</returns>
    Private Function CheckMinMax(ByVal iValue As Integer) As Integer
        ' Method:  Determines whether or not the value given is allowable by the control, or if it
        '          needs to be adjusted to be so.
        ' Inputs:   The delay value, in seconds, as an integer.
        ' Returns:  The adjusted value in seconds.  This should be set to the mdtValue member by the
        '           calling function.

        If (iValue > Maximum) Then
            Return Maximum
        ElseIf (iValue < Minimum) Then
            Return Minimum
        End If

        Return iValue
    End Function

    ''' <summary>
    ''' This function returns a value in seconds given the current text value of the control.
    ''' </summary>
    ''' <returns>The integer value in seconds from the delay time value.</returns>
    Private Function TextToSeconds() As Integer
        ' Method:  Converts the text value of the text box into a value in seconds.  This is
        '          makes this control a display agnostic of the data value stored.
        ' Returns:  This functions returns the integer value representing the value inthe 
        '           train control object mdtValue.

        Try
            ' This overload reads the text box directly and serves the Enter key. The Text setter
            ' and Validating use the overload taking a string. The two differ on overflow, on two
            ' parts under HHMM_e, and on three or more parts under MMSS_e.
            Dim szText As String
            Dim iPos As Integer
            Dim iSeconds As Integer
            szText = txtBoxDelay.Text
            iPos = szText.IndexOf(":", 0)

            ' Inside this branch the text holds at least one colon, so Split yields at least two
            ' parts.
            If (iPos >= 0) Then ' then its in the form of minutes:seconds
                Dim saArray() As String
                Dim iUpperBound As Integer
                Dim iMinutes As Integer
                Dim iHours As Integer

                ' A limit of -1 keeps every part, including empty ones, and Val reads an empty or
                ' non-numeric part as 0, so "5::" gives 5 hours under HHMMSS_e. Parts beyond those
                ' a format reads are ignored.
                saArray = Split(szText, ":", -1, CompareMethod.Text)
                iUpperBound = saArray.GetUpperBound(0)
                Select Case TimeSpanFormat
                    Case TimeSpanFormat_e.HHMMSS_e
                        Select Case iUpperBound
                            Case iUpperBound < 0
                                Return 0
                            Case 0
                                iSeconds = CInt(Val(saArray(0)))
                                Return iSeconds
                            Case 1
                                iHours = CInt(Val(saArray(0)))
                                iSeconds = CInt(Val(saArray(1)))

                                ' With two parts under HHMMSS_e, the first part is scaled by
                                ' SECONDS_IN_MINUTE, so the pair is read as minutes and seconds.
                                Return (iHours * SECONDS_IN_MINUTE) + iSeconds
                            Case 2
                                iHours = CInt(Val(saArray(0)))
                                iMinutes = CInt(Val(saArray(1)))
                                iSeconds = CInt(Val(saArray(2)))

                                Return (iHours * SECONDS_IN_HOUR) + (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                            Case Is > 2
                                iHours = CInt(Val(saArray(0)))
                                iMinutes = CInt(Val(saArray(1)))
                                iSeconds = CInt(Val(saArray(2)))

                                Return (iHours * SECONDS_IN_HOUR) + (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                        End Select
                    Case TimeSpanFormat_e.HHMM_e
                        Select Case iUpperBound
                            Case iUpperBound < 0
                                Return 0
                            Case 0
                                iSeconds = CInt(Val(saArray(0)) * SECONDS_IN_MINUTE)
                                Return iSeconds
                            Case 1
                                iHours = CInt(Val(saArray(0)))
                                iSeconds = CInt(Val(saArray(1)))

                                ' As under HHMMSS_e, two parts are read here as minutes and
                                ' seconds.
                                Return (iHours * SECONDS_IN_MINUTE) + iSeconds
                            Case Is > 1
                                iHours = CInt(Val(saArray(0)))
                                iMinutes = CInt(Val(saArray(1)))
                                iSeconds = CInt(Val(saArray(2)))

                                Return (iHours * SECONDS_IN_HOUR) + (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                        End Select
                    Case TimeSpanFormat_e.MMSS_e
                        Select Case iUpperBound
                            Case iUpperBound < 0
                                Return 0
                            Case 0
                                iSeconds = CInt(Val(saArray(0)))
                                Return iSeconds
                            Case 1
                                iMinutes = CInt(Val(saArray(0)))
                                iSeconds = CInt(Val(saArray(1)))

                                Return (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                            Case 2
                                ' Only the last two parts are read, so "1:02:03" gives 2 minutes
                                ' and 3 seconds and the first part is dropped.
                                iMinutes = CInt(Val(saArray(UBound(saArray) - 1)))
                                iSeconds = CInt(Val(saArray(UBound(saArray))))
                                Return (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                            Case Is > 2
                                iMinutes = CInt(Val(saArray(UBound(saArray) - 1)))
                                iSeconds = CInt(Val(saArray(UBound(saArray))))
                                Return (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                        End Select
                End Select
            Else
                ' In this case, we provided a string without a :, implying
                ' minutes and seconds only
                iSeconds = CInt(Val(szText))
                ' Without a colon the whole text is seconds in every format. Val stops at the
                ' first non-numeric character, so "90s" gives 90 and empty text gives 0. CInt
                ' rounds half to even, so "12.5" gives 12.
                Return iSeconds
            End If

        Catch Exc As OverflowException
            ' VB integer arithmetic and CInt are overflow-checked, so a huge part or product lands
            ' here. This overload returns Int32.MaxValue where the string overload returns 0.
            Return Int32.MaxValue
        Catch Exc As Exception
            ' If the handler returns, the function ends without a Return and yields 0.
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Function
    Private Function TextToSeconds(ByVal szText As String) As Integer
        ' Method:  Converts the text value of the text box into a value in seconds.  This is
        '          makes this control a display agnostic of the data value stored.
        ' Inputs:   The text value of the delay control
        ' Returns:  This functions returns the integer value representing the value inthe 
        '           train control object mdtValue.

        Try
            Dim iPos As Integer
            Dim iSeconds As Integer
            ' A Nothing argument throws at IndexOf and reaches the general handler, so the result
            ' is 0 if that handler returns.
            iPos = szText.IndexOf(":", 0)

            If (iPos >= 0) Then ' then its in the form of minutes:seconds
                Dim saArray() As String
                Dim iUpperBound As Integer
                Dim iMinutes As Integer
                Dim iHours As Integer

                saArray = Split(szText, ":", -1, CompareMethod.Text)
                iUpperBound = saArray.GetUpperBound(0)
                Select Case TimeSpanFormat
                    Case TimeSpanFormat_e.HHMMSS_e
                        Select Case iUpperBound
                            Case iUpperBound < 0
                                Return 0
                            Case 0
                                iSeconds = CInt(Val(saArray(0)))
                                Return iSeconds
                            Case 1
                                iHours = CInt(Val(saArray(0)))
                                iSeconds = CInt(Val(saArray(1)))

                                Return (iHours * SECONDS_IN_MINUTE) + iSeconds
                            Case 2
                                iHours = CInt(Val(saArray(0)))
                                iMinutes = CInt(Val(saArray(1)))
                                iSeconds = CInt(Val(saArray(2)))

                                Return (iHours * SECONDS_IN_HOUR) + (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                            Case Is > 2
                                iHours = CInt(Val(saArray(0)))
                                iMinutes = CInt(Val(saArray(1)))
                                iSeconds = CInt(Val(saArray(2)))

                                Return (iHours * SECONDS_IN_HOUR) + (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                        End Select
                    Case TimeSpanFormat_e.HHMM_e
                        Select Case iUpperBound
                            Case iUpperBound < 0
                                Return 0
                            Case 0
                                iSeconds = CInt(Val(saArray(0)) * SECONDS_IN_MINUTE)
                                Return iSeconds
                            Case 1
                                iHours = CInt(Val(saArray(0)))
                                iMinutes = CInt(Val(saArray(1)))

                                ' Unlike the text box overload, two parts are read here as hours
                                ' and minutes, so "12:30" is 12 * SECONDS_IN_HOUR + 30 *
                                ' SECONDS_IN_MINUTE.
                                Return (iHours * SECONDS_IN_HOUR) + (iMinutes * SECONDS_IN_MINUTE)
                            Case Is > 1
                                iHours = CInt(Val(saArray(0)))
                                iMinutes = CInt(Val(saArray(1)))
                                iSeconds = CInt(Val(saArray(2)))

                                Return (iHours * SECONDS_IN_HOUR) + (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                        End Select
                    Case TimeSpanFormat_e.MMSS_e
                        Select Case iUpperBound
                            Case iUpperBound < 0
                                Return 0
                            Case 0
                                iSeconds = CInt(Val(saArray(0)))
                                Return iSeconds
                            Case 1
                                iMinutes = CInt(Val(saArray(0)))
                                iSeconds = CInt(Val(saArray(1)))

                                Return (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                            Case Is > 1
                                ' Unlike the text box overload, three or more parts are read here
                                ' as hours, minutes and seconds.
                                iHours = CInt(Val(saArray(0)))
                                iMinutes = CInt(Val(saArray(1)))
                                iSeconds = CInt(Val(saArray(2)))

                                Return (iHours * SECONDS_IN_HOUR) + (iMinutes * SECONDS_IN_MINUTE) + iSeconds
                        End Select
                End Select
            Else
                ' In this case, we provided a string without a :, implying
                ' minutes and seconds only
                iSeconds = CInt(Val(szText))
                Return iSeconds
            End If

        Catch Exc As OverflowException
            ' Overflow gives 0 here, where the text box overload gives Int32.MaxValue.
            Return 0
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Function

    Public Property Program() As ACCProgram
        Get
            Return moProgram
        End Get
        Set(ByVal Value As ACCProgram)
            ' The ACCProgram overload of SetMinMaxIncrement ignores its argument. It sets 0 to
            ' 21600 seconds in steps of 1 even for Nothing, so whichever of Program and Controller
            ' is set last decides the range.
            moProgram = Value

            ' Set up the range for the control
            SetMinMaxIncrement(Value)
            If (Value Is Nothing = False) Then
                Me.Value = TimeSpan.FromSeconds(Value.StationDelay)
                ' ScrollBar.Value throws ArgumentOutOfRangeException outside Minimum..Maximum.
                ' This line depends on SetMinMaxIncrement having set the bar to 0..21600 first,
                ' and a StationDelay outside that range throws here.
                VScrollBar1.Value = Value.StationDelay
            End If
        End Set
    End Property

    Public Property Controller() As ControllerBase
        Get
            Return moController
        End Get
        Set(ByVal Value As ControllerBase)
            moController = Value
            ' Setting Nothing stores it but keeps the previous minimum, maximum and increment.
            If Value Is Nothing Then Exit Property

            ' Set up the range for the control
            SetMinMaxIncrement(Value)

            ' Set the delay type from the value.
            If TypeOf Value Is BController Then
                ' Only a BController loads a value, from ValveDelay. Any other controller leaves
                ' Value as it was and marks the delay as program level.
                StationDelayType = StationDelayType_e.ControllerLevel
                If Value Is Nothing = False Then
                    Me.Value = New TimeSpan(0, 0, Value.ValveDelay)
                End If
            Else
                StationDelayType = StationDelayType_e.ProgramLevel
            End If
        End Set
    End Property

    ''' <summary>
    ''' The current value of the station delay for this control.
    ''' </summary>
    ''' <value>This must be in the form of HH:MM:SS, HH:MM, or SS, depending on the increment 
    ''' used for calculations.</value>
    Public Property Value() As TimeSpan
        Get
            Return mdtValue
        End Get
        Set(ByVal Value As TimeSpan)
            ' Setting Value raises no ValueChanged; the callers in this class raise it
            ' themselves. The text box shows the new value in the current format.
            mdtValue = Value
            txtBoxDelay.Text = DelayIntegerInSecondsToString(CInt(Value.TotalSeconds))
        End Set
    End Property

    ''' <summary>
    ''' This function returns the text of the station delay in a certain 
    ''' text format based on the number of seconds passed in as an argument.
    ''' This function will work regardless of the increment because a delay value, by definition,
    ''' cannot be a fraction of a second.
    ''' </summary>
    Private Function DelayIntegerInSecondsToString(ByVal curDelay As Integer) As String
        Try
            Dim scOutputString As String
            Dim tmpDataTime As TimeSpan

            If RoundToIncrement Then
                Dim incdir As Integer
                ' SmallIncrementUI is called for its side effects as well. It sets TimeSpanFormat
                ' and raises TimeSpanFormatChanged, so it must run before the format Select below.
                ' Nodir_e keeps an ICC delay of exactly 600 in minutes:seconds.
                incdir = SmallIncrementUI(curDelay, IncrementDirection_e.Nodir_e)
                ' Integer division truncates to a multiple of the step. For an ICC delay of
                ' 437 seconds the multiplier is 1 and Increment is 5, so 437 \ 5 * 5 gives 435.
                ' When Increment is 0 this throws DivideByZeroException, and the handler below
                ' returns an all-zero string in the current format.
                curDelay = (curDelay \ (Increment * incdir)) * (Increment * incdir)
            End If
            ' TimeSpan.Hours drops whole days and MMSS_e drops hours. The text therefore matches
            ' the delay only below 24 hours, or below one hour in minutes:seconds.
            tmpDataTime = New TimeSpan(0, 0, curDelay)

            'default output string
            Select Case TimeSpanFormat
                Case TimeSpanFormat_e.HHMMSS_e
                    scOutputString = _
                    Format(tmpDataTime.Hours, "00") & ":" & _
                    Format(tmpDataTime.Minutes, "00") & ":" & _
                    Format(tmpDataTime.Seconds, "00")
                Case TimeSpanFormat_e.HHMM_e
                    scOutputString = _
                    Format(tmpDataTime.Hours, "00") & ":" & _
                    Format(tmpDataTime.Minutes, "00")
                Case TimeSpanFormat_e.MMSS_e
                    scOutputString = _
                    Format(tmpDataTime.Minutes, "00") & ":" & _
                    Format(tmpDataTime.Seconds, "00")
            End Select
            Return scOutputString
        Catch exc As DivideByZeroException
            ' On divide by zero, return a zero time value.
            Dim scOutputString As String
            Select Case TimeSpanFormat
                Case TimeSpanFormat_e.HHMMSS_e
                    scOutputString = _
                    Format(0, "00") & ":" & _
                    Format(0, "00") & ":" & _
                    Format(0, "00")
                    Return scOutputString
                Case TimeSpanFormat_e.HHMM_e
                    scOutputString = _
                    Format(0, "00") & ":" & _
                    Format(0, "00")
                    Return scOutputString
                Case TimeSpanFormat_e.MMSS_e
                    scOutputString = _
                    Format(0, "00") & ":" & _
                    Format(0, "00")
                    Return scOutputString
            End Select
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Function

#End Region
#Region "Delay Text Box Event Functions"
    ''' <summary>
    ''' This function handles the Validating event which fires when the text box loses focus.
    ''' It also sets the value of the control.
    ''' </summary>
    Private Sub txtBoxDelay_Validating(ByVal sender As Object, ByVal cent As CancelEventArgs) Handles txtBoxDelay.Validating
        ' Method:  Handles the Validating event of the text box.
        ' Inputs:   Default event inputs
        ' Returns:  Default event outputs

        Try
            Dim szText As String
            Dim iSeconds As Integer

            szText = txtBoxDelay.Text ' get the text in the form of minutes:seconds
            iSeconds = TextToSeconds(szText)
            ' Check for min/max
            Me.Value = New TimeSpan(0, 0, CheckMinMax(iSeconds))

            ' Then check to see if the value changed and if so, raise the VaueChanged Event.
            If bTextHasChanged Then
                ' bTextHasChanged is cleared only by Enter, so after typed digits every later
                ' validation raises ValueChanged again until Enter is pressed.
                RaiseEvent ValueChanged()
            End If

        Catch Exc As OverflowException
            cent.Cancel = True
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' This function increases or decreases the delay to a smaller or larger increment based
    ''' on the value passed to it.
    ''' </summary>
    ''' <param name="iDelay">The current delay value.</param>
    ''' <param name="ID">The direction in which to increase (or decreasae) the delay value.</param>
    ''' <returns>An integer with the current increment.</returns>
    ''' <remarks>This function set the current increment for the delay and the updates the format of 
    ''' the display.  The return value shows the value of the increment for this function.</remarks>
    Private Function SmallIncrementUI(ByVal iDelay As Integer, ByVal ID As IncrementDirection_e) As Integer
        ' Method:  Determines the current increment for the delay.  Also, this function
        '          sets how the current increment and the display format are set.
        ' Inputs:   The current delay in seconds and the direction of the change.
        ' Returns:  The increment factor for the current display format.

        If Me.Controller Is Nothing = False Then
            ' Every call sets TimeSpanFormat and raises TimeSpanFormatChanged, even when the
            ' format does not change. Subscribers see the event on every arrow step, scroll step
            ' and rounding call.
            Select Case Me.Controller.ControllerType

                ' Set time span format based on controller type
                Case ControllerType_e.Other
                    TimeSpanFormat = TimeSpanFormat_e.HHMMSS_e
                    RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.HHMMSS_e)

                    Return 1
                Case ControllerType_e.ICC
                    ' The <, > and = tests cover every value, so this branch always returns. Below
                    ' 600 seconds it shows minutes:seconds and steps by Increment seconds. Above
                    ' 600 it shows hours:minutes and steps by Increment minutes. With Increment 5
                    ' that is 5 seconds below and 5 * SECONDS_IN_MINUTE above.
                    If iDelay < 600 Then
                        TimeSpanFormat = TimeSpanFormat_e.MMSS_e
                        RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.MMSS_e)
                        Return 1
                    ElseIf iDelay > 600 Then
                        TimeSpanFormat = TimeSpanFormat_e.HHMM_e
                        RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.HHMM_e)
                        Return SECONDS_IN_MINUTE
                    ElseIf iDelay = 600 Then
                        If ID = IncrementDirection_e.Downdir_e Then
                            TimeSpanFormat = TimeSpanFormat_e.MMSS_e
                            RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.MMSS_e)
                            Return 1
                        ElseIf ID = IncrementDirection_e.Updir_e Then
                            TimeSpanFormat = TimeSpanFormat_e.HHMM_e
                            RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.HHMM_e)
                            Return SECONDS_IN_MINUTE
                        Else
                            TimeSpanFormat = TimeSpanFormat_e.MMSS_e
                            RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.MMSS_e)
                            Return 1
                        End If
                    End If

                Case ControllerType_e.PROC
                    ' PROC switches at SECONDS_IN_MINUTE the way ICC switches at 600,
                    ' and the three tests again cover every value.
                    If iDelay < SECONDS_IN_MINUTE Then
                        TimeSpanFormat = TimeSpanFormat_e.MMSS_e
                        RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.MMSS_e)
                        Return 1
                    ElseIf iDelay > SECONDS_IN_MINUTE Then
                        TimeSpanFormat = TimeSpanFormat_e.HHMM_e
                        RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.HHMM_e)
                        Return SECONDS_IN_MINUTE
                    ElseIf iDelay = SECONDS_IN_MINUTE Then
                        If ID = IncrementDirection_e.Downdir_e Then
                            TimeSpanFormat = TimeSpanFormat_e.MMSS_e
                            RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.MMSS_e)
                            Return 1
                        ElseIf ID = IncrementDirection_e.Updir_e Then
                            TimeSpanFormat = TimeSpanFormat_e.HHMM_e
                            RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.HHMM_e)
                            Return SECONDS_IN_MINUTE
                        Else
                            ' With no direction at the boundary, the display switches to
                            ' hours:minutes but the multiplier stays 1.
                            TimeSpanFormat = TimeSpanFormat_e.HHMM_e
                            RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.HHMM_e)
                            Return 1
                        End If
                    End If

                Case Else
                    TimeSpanFormat = TimeSpanFormat_e.HHMMSS_e
                    RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.HHMMSS_e)
                    Return 1
            End Select
        Else
            ' Without a controller the format falls back to hours:minutes:seconds and the
            ' multiplier returned is 1.
            TimeSpanFormat = TimeSpanFormat_e.HHMMSS_e
            RaiseEvent TimeSpanFormatChanged(TimeSpanFormat_e.HHMMSS_e)
        End If

        If (Me.Program Is Nothing = False) Then
            Return 1
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' This function handles the key press event for the delay control.
    ''' </summary>
    Private Sub txtBoxDelay_KeyDown(ByVal sender As Object, ByVal ioeArg As System.Windows.Forms.KeyEventArgs) Handles txtBoxDelay.KeyDown
        ' Method:  Handles arrow key and enter key pressing in the text box.
        ' Inputs:   Default event handler
        ' Returns:  Default event handler

        ' Check for UpArrow key
        If ioeArg.KeyValue = System.Windows.Forms.Keys.Up Then
            ' up arrow
            Dim iIncrementDirection As Integer
            Dim iIncrement As Integer
            Dim secUI As Integer

            ' CInt would round fractional seconds, and values built from whole-second TimeSpans
            ' have none.
            secUI = CInt(Value.TotalSeconds)
            iIncrementDirection = SmallIncrementUI(secUI, IncrementDirection_e.Updir_e)
            ' The step is Increment times the multiplier from SmallIncrementUI, such as 5 seconds
            ' below 600 on an ICC. The result is kept within Minimum and Maximum. With Increment 0
            ' the range is 0 to 0, so the value becomes 0, and ValueChanged below is still raised.
            iIncrement = Increment * iIncrementDirection

            Value = New TimeSpan(0, 0, CheckMinMax(secUI + iIncrement))

            RaiseEvent ValueChanged()
            ' Down arrow
        ElseIf ioeArg.KeyValue = Windows.Forms.Keys.Down Then
            Dim iIncrementDirection As Integer
            Dim iIncrement As Integer
            Dim secUI As Integer

            secUI = CInt(Value.TotalSeconds)
            iIncrementDirection = SmallIncrementUI(secUI, IncrementDirection_e.Downdir_e)
            iIncrement = Increment * iIncrementDirection

            Value = New TimeSpan(0, 0, CheckMinMax(secUI - iIncrement))

            RaiseEvent ValueChanged()

        ElseIf ioeArg.KeyValue = Windows.Forms.Keys.Enter Then
            Dim iSeconds As Integer

            ' Get the number of seconds from the displayed value from either 
            ' minutes:seconds or just seconds
            iSeconds = TextToSeconds()
            ' Check for min/max
            Value = New TimeSpan(0, 0, CheckMinMax(iSeconds))

            ' Enter raises ValueChanged only after a digit or Delete was typed, then clears the
            ' flag so a second Enter stays silent.
            If bTextHasChanged Then
                RaiseEvent ValueChanged()
                bTextHasChanged = False
            End If

        ElseIf ioeArg.KeyValue = Windows.Forms.Keys.Delete Then
            ' If the delete key was pressed, we need to allow the next keystroke check.
            bTextHasChanged = True
        End If
    End Sub

    Public Overloads Sub [Select]()
        ' Method:  Handles when the control gets focus.
        ' Inputs:   None
        ' Returns:  None

        Try
            MyBase.Select() ' select the object on this form
            txtBoxDelay.Select() ' and the text box cntrl, too

            ' Bring spin button to the front
            VScrollBar1.BringToFront()
            ' The text box is narrowed by the scroll bar width so both fit within the control's
            ' width.
            txtBoxDelay.Width = Me.Width - VScrollBar1.Width
            txtBoxDelay.Height = Me.Height - 1
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' This function handles the spin button events.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles VScrollBar1.Scroll
        ' Method:  Handles the spin events.
        ' Inputs:   Default event handler inputs
        ' Returns:  Default event handler outputs

        ' up or down we have to now determine
        Try
            Select Case e.Type
                ' A vertical scroll bar reports its up arrow as SmallDecrement and its down arrow
                ' as SmallIncrement. So increments lower the delay through SmallIncrement(False),
                ' and LargeIncrement lowers it the same way.
                Case System.Windows.Forms.ScrollEventType.SmallIncrement, System.Windows.Forms.ScrollEventType.LargeIncrement
                    SmallIncrement(False)
                    ' ValueChanged is raised here even when SmallIncrement returned early because
                    ' no controller is set.
                    RaiseEvent ValueChanged()

                Case System.Windows.Forms.ScrollEventType.SmallDecrement
                    SmallIncrement(True)
                    RaiseEvent ValueChanged()

                ' LargeDecrement changes nothing and raises no event, unlike LargeIncrement above.
                Case System.Windows.Forms.ScrollEventType.LargeDecrement

                Case Else
                    Exit Sub
            End Select
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' This function increases or decreases the delay to the next smaller or larger increment.
    ''' </summary>
    ''' <param name="bDown">True for a scroll decrement, which raises the value; false lowers the value.</param>
    Private Sub SmallIncrement(ByVal bDown As Boolean)
        ' Method:  Handles lowering or raising by the small increment.
        ' Inputs:   Flag indicating whether to raise or lower the time to the next increment.
        ' Returns:  None

        Try
            ' If there is no controller, we don't want to uselessly increment the value.
            If Controller Is Nothing Then Return

            If bDown Then
                Dim iCurrentSeconds As Integer
                Dim iDirection As Integer
                Dim iSmallIncrementSeconds As Integer

                iCurrentSeconds = CInt(Value.TotalSeconds)
                ' bDown comes from a scroll decrement, which is the up arrow, hence Updir_e and
                ' Add.
                iDirection = SmallIncrementUI(iCurrentSeconds, IncrementDirection_e.Updir_e)
                iSmallIncrementSeconds = Increment * iDirection

                Value = New TimeSpan(0, 0, CheckMinMax(iCurrentSeconds + iSmallIncrementSeconds))
            Else
                Dim iCurrentSeconds As Integer
                Dim iDirection As Integer
                Dim iSmallIncrementSeconds As Integer

                iCurrentSeconds = CInt(Value.TotalSeconds)
                iDirection = SmallIncrementUI(iCurrentSeconds, IncrementDirection_e.Downdir_e)
                iSmallIncrementSeconds = Increment * iDirection

                Value = New TimeSpan(0, 0, CheckMinMax(iCurrentSeconds - iSmallIncrementSeconds))
            End If
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Sub
#End Region
#Region "Event Procedure Handlers"
    Private Sub ctlStationDelayInput_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        ' Method:  Handles the event in which the control gets the focus
        ' Inputs:   Default target handler
        ' Returns:  Default target hander

        Try
            ' The spin panel is shown on Enter and hidden on Leave, so the spin button is only
            ' visible while the control has focus.
            DisplayInnerSpin()
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Sub

    Private Sub ctlStationDelayInput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' Method:  Handles the event in which the control loses focus.
        ' Inputs: Default target handler
        ' Returns: Default target hander

        Try
            HideInnerSpin()
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Sub
#End Region
#Region "Spin Button Magic"
    ''' <summary>
    ''' Displays the spin button part of the control.
    ''' </summary>
    Private Sub DisplayInnerSpin()
        ' Method:  Displays the panel with the spin button control in it
        '          by resizing the Train control object control on this form.
        ' Inputs:   None
        ' Returns:  None

        Try
            ' get this to not repaint
            Me.SuspendLayout() ' no repainting until resume layout is called
            pnlRight.Visible = True ' make the inner spin button panel visible
            ' change the size of the time objects and panel so that it shows the spin button
            pnlRight.Location = New Point(Me.Width - cControlInternalHght, 0)
            ' The spin panel and the left panel both size from cControlInternalHght, so the spin
            ' strip is 14 pixels wide and the text side gets the rest.
            pnlRight.Width = cControlInternalHght
            pnlLeft.Width = Me.Width - cControlInternalHght
            pnlLeft.Location = New Point(0, 0)
            Me.ResumeLayout() ' let the system take care of repaint
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the spin button part of the control.
    ''' </summary>
    Private Sub HideInnerSpin()
        ' Method:  Hides the control for the spin button on the control
        '          by resizing the panel that houses it.
        ' Inputs:   None
        ' Returns:  None

        Try
            ' Make this not repaint
            Me.SuspendLayout() ' no repainting until resume layout is called
            pnlRight.Visible = False ' make the inner spin button panel invisible
            ' move the panel so that when we show it again, it does so at the
            ' original size
            pnlRight.Width = Me.Width
            pnlRight.Location = New Point(0, 0)
            Me.ResumeLayout() ' let the system take care of repaint
        Catch Exc As Exception
            Me.moErrorHandler.HandleException(Exc, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Handles key press events for all entries.
    ''' </summary>
    Private Sub txtBoxDelay_BoxKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBoxDelay.KeyPress
        ' Only digits here and Delete in KeyDown mark the text as changed. A colon or Backspace
        ' alone does not, so Enter and Validating then store the parsed value without raising
        ' ValueChanged.
        If Char.IsDigit(e.KeyChar) Then
            bTextHasChanged = True
        End If
    End Sub
End Class
