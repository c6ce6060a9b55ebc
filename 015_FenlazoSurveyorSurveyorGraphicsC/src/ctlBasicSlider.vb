Option Strict On
Option Explicit On 

Imports L337Toolkit
Imports System.Resources
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Text
Imports System.Drawing.Imaging

''' <summary>
''' ctlSlider class-
''' An inheritor from the UserControl UI element.  Three major classes are
''' used to draw this control.  SMSLiderBar, SMSliderBarMarker, SMSLiderBarLabel.
''' Thismarker's position is relfected by the SliderPosition property.
''' SliderPosition can be obtained by translating the Value property
''' from whatever device coordinates it currently has to Page coordniates.
''' 
''' </summary>
''' <remarks></remarks>
Public Class ctlBasicSlider
    Inherits UserControl


    'sets maximum number, associated with far right hand slider
    Private _max As Single = 255.0F

    'sets the minimum number, associated with far left hand slider
    Private _min As Single = 0

    'if True sliders over to allow input of a number in the min, max range
    Private _allowInput As Boolean = True

    'sets the signicance after the decimal point ie
    'if input is 1200.23456 and _significane is 3
    'then number displayed will #.### = 1200.234
    Private _precision As Byte = 0

    'sets the tick mark frequency
    Private _tickFrequency As Integer = 5

    'holds the slider's marker position
    Private _sliderPosition As Single = 0

    'specifies if the control is being clicked
    Private _clicked As Boolean

    'for double click input
    Private _InputBoxName As String = "Enter Slider Value"

    'the value with which the slider corresponds
    Private _value As Single

    Private _showTicks As Boolean = True


    Private _barFillColor As Color = Color.FromArgb(200, Color.LightBlue)
    Private _BarBoxColor As Color = Color.FromArgb(200, Color.LightSteelBlue)
    Private _SliderBar As New SMSliderBar

    Private _barMarker As New SMSliderBarMarker
    Private _fillColor As Color = Color.FromArgb(200, Color.Navy)
    ''' <summary>
    ''' One tooltip per slider. Its text is replaced on every mouse enter, hover, move and
    ''' press.
    ''' </summary>
    Private WithEvents _toolTip As New ToolTip
    Private _ueh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlSlider")


    ''' <summary>
    ''' Raised only from mouse press and drag. Setting Value in code or through the double-click
    ''' dialog does not raise it.
    ''' </summary>
    Public Event ValueChanged(ByVal value As Single)


#Region " constructors "

    ''--------------------------------------------------------------------------------
    ''	ctlSlider
    ''
    ''/
    Public Sub New()
        MyBase.New()

        ' With UserPaint and AllPaintingInWmPaint, OnPaint draws everything, and double
        ' buffering keeps dragging from flickering. ResizeRedraw repaints after a resize.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)

        InitializeComponent()
        'init slider
        SliderBar.BarHeight = 8
        ' These are set on SliderBar directly to match the field defaults (_max 255, tick
        ' frequency 5). The property setters are not used here.
        SliderBar.Maximum = 255
        SliderBar.FillColor = Color.FromArgb(255, Color.LightSteelBlue)
        SliderBar.TickFrequency = 5
    End Sub

#End Region



    ''' <summary>
    ''' Property for the color of the slider bar fill area
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Public Overridable Property BarFillColor() As Color
        Get
            Return _barFillColor
        End Get
        Set(ByVal Value As Color)
            _barFillColor = Value
            If SliderBar IsNot Nothing Then
                SliderBar.FillColor = Value
            End If

            Try
                Invalidate(True)
            Catch exp As Exception

            End Try

        End Set
    End Property


    ''' <summary>
    ''' Property for Fill color
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Public Overridable Property SliderBarMarkerFillCol() As Color
        Get
            Return _fillColor
        End Get
        Set(ByVal Value As Color)
            _fillColor = Value
            If SliderBarMarker IsNot Nothing Then
                SliderBarMarker.FillColor = Value
            End If

            Invalidate(True)

        End Set
    End Property


    ''' <summary>
    ''' contains the information about how the slider bar is shaped, colored, and what not
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property SliderBar() As SMSliderBar
        Get
            Return _SliderBar
        End Get
        Set(ByVal Value As SMSliderBar)
            _SliderBar = Value
        End Set
    End Property

    ''' <summary>
    ''' contains all the information about the marker (position, etc...)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property SliderBarMarker() As SMSliderBarMarker
        Get
            Return _barMarker
        End Get
        Set(ByVal Value As SMSliderBarMarker)
            _barMarker = Value
        End Set
    End Property

    ''' <summary>
    ''' tells whether the ticks are shown on the slider bar or not
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property ShowTicks() As Boolean
        Get
            Return _showTicks
        End Get
        Set(ByVal Value As Boolean)
            _showTicks = Value
            Invalidate(True)
        End Set
    End Property

    ''' <summary>
    ''' represents the value that is displayed in the label beside the slider
    ''' sets the slider position based on the value set.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property Value() As Single
        Get
            Try
                Return _value
            Catch exp As Exception

            End Try

        End Get
        Set(ByVal Value As Single)
            Try
                ' Clamped through the overridable Minimum and Maximum, so a derived class's
                ' limits apply. The marker position is then recomputed from the clamped value.
                If Value > Maximum Then
                    Value = Maximum
                End If
                If Value < Minimum Then
                    Value = Minimum
                End If
                _value = Value
                SliderPosition = CSng(ValueToPosition(_value))
                Invalidate(True)
            Catch exp As Exception

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Linear map from value to x in 0..Width: (value - Minimum) * Width / (Maximum - Minimum).
    ''' With 0..255 and Width 150, value 51 gives x 30. The base setters keep the range at least
    ''' 1.
    ''' </summary>
    Protected Function ValueToPosition(ByVal value As Single) As Single
        Try

            Dim range As Single = Maximum - Minimum
            Dim ppux As Single = SliderPosition
            Dim sliderWidth As Single = Me.Width

            Dim minn As Single = CSng(Minimum)
            Dim maxx As Single = CSng(Maximum)
            ppux = CSng(value * sliderWidth / range - minn * sliderWidth / range)

            Return ppux
        Catch exp As Exception

        End Try
    End Function
    ''' <summary>
    ''' Inverse of ValueToPosition: x 30 on a 150 wide control with range 0..255 gives 51. x is
    ''' not clamped here, so callers clamp it to 0..Width first.
    ''' </summary>
    Protected Function PointToValue(ByVal pf As PointF) As Single
        Try
            Dim percent As Single = (pf.X / Me.Width)
            Dim range As Single = Maximum - Minimum
            Return (Minimum + (range * percent))
        Catch exp As Exception

        End Try
    End Function

    ''' <summary>
    ''' specifies how often the ticks should appear
    ''' must be less than the difference between the Minimum and Maximum
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property TickFrequency() As Integer
        Get
            Return _tickFrequency
        End Get
        Set(ByVal Value As Integer)
            ' Negative input becomes 1, but 0 is kept. Input at or above Maximum becomes
            ' Maximum - 1, which is 254 with the default limit.
            If Value < 0 Then
                Value = 1
            ElseIf Value >= Maximum Then
                Value = CInt(Maximum) - 1
            End If
            _tickFrequency = Value
            Me.SliderBar.TickFrequency = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' this position is determined by the translation of the Value property to the MSControlDofer
    ''' coordinate system (the world or Page)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property SliderPosition() As Single
        Get
            Return _sliderPosition
        End Get
        Set(ByVal Value As Single)


            ' Moves the marker only; Value is not updated. The mouse handlers set both.
            _sliderPosition = Value
            _barMarker.Position = Value
        End Set
    End Property

    ''' <summary>
    ''' the maximum number associated with the right most part of the slider ctlSlider
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property Maximum() As Single
        Get
            Return _max
        End Get
        Set(ByVal Value As Single)
            ' Keeps Maximum above Minimum: with Minimum 10, input 5 gives 11. TickFrequency is
            ' clamped before _max is stored, so its own setter still compares against the old
            ' Maximum.
            If Value <= _min Then
                Value = _min + 1
            End If
            If Value <= TickFrequency Then
                TickFrequency = CInt(Value) - 1
            End If

            _max = Value

            SliderBar.Maximum = Value
            Me.Value = _value
            Invalidate(True)
        End Set
    End Property

    ''' <summary>
    ''' the minimum number associated with the left most par of the slider ctlSlider
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property Minimum() As Single
        Get
            Return _min
        End Get
        Set(ByVal Value As Single)
            ' Keeps Minimum below Maximum. There is no lower bound here.
            If Value >= _max Then
                Value = _max - 1
            End If

            _min = Value
            SliderBar.Minimum = Value
            Me.Value = _value
            Invalidate(True)
        End Set
    End Property

    ''' <summary>
    ''' number of decimal places accounted for with regards to the input box
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property Precision() As Byte
        Get
            Return _precision
        End Get
        Set(ByVal Value As Byte)
            ' Only used for the default text in the double-click dialog. Tooltips always show
            ' whole numbers.
            _precision = Value
        End Set
    End Property


#Region " Mouse Events "


    ''--------------------------------------------------------------------------------
    ''	OnMouseMove
    ''
    ''	  Only moves the slider based on mouse movement if the mouse button is down
    ''    and the mouse position is within the valid range of the slider boundaries.
    ''    This procedure also correctly sets the Value property based on the new
    ''    sliderPosition
    ''/
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim val As Single
        Try
            ' Dragging only happens between OnMouseDown and OnMouseUp, and any mouse button
            ' starts it.
            If _clicked = True Then
                ' x is clamped to 0..Width so the derived value stays within Minimum..Maximum.
                If e.X < 0 Then
                    SliderPosition = 0
                ElseIf e.X > Me.Width Then
                    SliderPosition = Me.Width
                Else
                    SliderPosition = e.X
                End If

                ' The Value setter maps val back to a position, so SliderPosition ends up as
                ' the round trip of the clamped x.
                val = PointToValue(New PointF(SliderPosition, 0))
                Value = val
                RaiseEvent ValueChanged(val)

                ' CInt already rounds to a whole number, with halves going to even, so the
                ' tooltip shows 2 for 2.5 whatever Precision is.
                _toolTip.SetToolTip(Me, Decimal.Round(CInt(val), 0).ToString())
                Invalidate()
            Else

                '
                '  The following line of code is executed when the mouse moves over the slider control but
                '  not when the mouse button is currently depressed on the control.  The reason for the second
                '  line of code is to erase the current tooltip... the tooltip will take care of itself
                '  when the client code does something with the val_changed event... usually a form will have a 
                '  a picturebox or such that is drawn with the new scale with wihch to view the slider values and then
                '  this is done and the slider tooltip is 'erased'.. but if it stays on the screen, erase it right away
                '
                _toolTip.SetToolTip(Me, "")
            End If
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try
    End Sub

    ''--------------------------------------------------------------------------------
    ''	OnPaint
    ''
    ''	Manages the Drawing of the control _sliderBar and _sliderThumb
    ''/
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            ' The container keeps the translate and scale from leaking out of OnPaint.
            ' Everything is shifted by 1 and scaled to 93%, while positions stay in unscaled
            ' pixels: x 150 draws near 140.5.
            Dim gCont As GraphicsContainer = e.Graphics.BeginContainer
            Dim xx As Integer
            Dim xpos As Single
            Dim yy As Integer
            e.Graphics.TranslateTransform(1, 1)
            e.Graphics.ScaleTransform(0.93F, 0.93F)
            ' Centres the bar vertically. Height 32 and BarHeight 11 give 16 - 5.5 = 10.5,
            ' which CInt rounds to 10.
            yy = CInt(Me.Height * 0.5 - _SliderBar.BarHeight * 0.5)

            xx = 0
            'GRAB some abstract slider stuff
            SliderBar.Draw(e.Graphics, xx, yy, Me.Width, 1.0F, Me.ShowTicks)

            ' At the two ends the marker is drawn 2 and 1 pixels to the left of its position.
            If SliderPosition = Me.Width Then
                xpos = SliderPosition - 2
            ElseIf SliderPosition = 0 Then
                xpos = SliderPosition - 1
            Else
                xpos = SliderPosition
            End If
            ' The marker spans 60% of the control height and is shifted down 19%. For Height
            ' 32 it is 19.2 tall, starting at 6.08.
            Dim markerHeight As Single = CSng(Me.Height * 0.6)
            Dim yyy As Single = CSng(Me.Height * 0.19)
            SliderBarMarker.Draw(e.Graphics, xpos, 1, 1, 4, markerHeight, yyy)
            e.Graphics.EndContainer(gCont)
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try

    End Sub

    ''--------------------------------------------------------------------------------
    ''	OnMouseDown
    ''
    ''/
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Set before the Try, so a drag is still in progress even if this first update fails.
        _clicked = True
        MyBase.OnMouseDown(e)
        Dim val As Single
        Try
            If e.X < 0 Then
                SliderPosition = 0
            ElseIf e.X > Me.Width Then
                SliderPosition = Me.Width
            Else
                SliderPosition = e.X
            End If

            val = PointToValue(New PointF(SliderPosition, 0))
            Value = val
            RaiseEvent ValueChanged(val)

            _toolTip.SetToolTip(Me, Decimal.Round(CInt(val), 0).ToString())
            Invalidate()
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try

    End Sub

    ''--------------------------------------------------------------------------------
    ''	OnMouseUp
    ''
    ''/

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Ends dragging. Later moves only clear the tooltip.
        _clicked = False
        MyBase.OnMouseUp(e)
    End Sub

#End Region


    ''--------------------------------------------------------------------------------
    ''	OnResize
    ''
    ''	Redraws when the control is resized
    ''/
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Bar height follows the control height: 35% of 32 is 11.2, stored as 11, replacing
        ' the 8 set in the constructor. MyBase is not called, so Resize handlers are not
        ' raised.
        Dim sliderHeight As Integer = CInt(Me.Height * 0.35)
        SliderBar.BarHeight = sliderHeight
        SliderPosition = ValueToPosition(_value)
        Invalidate(True)
    End Sub


    Protected Overrides Sub OnMouseHover(ByVal e As System.EventArgs)
        'Show the value with which the slider is associated.
        Try
            _toolTip.SetToolTip(Me, CInt(Value).ToString())
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' name of the dialog that comes up when the slider is double clicked on
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property InputBoxName() As [String]
        Get
            Return _InputBoxName
        End Get
        Set(ByVal Value As [String])
            _InputBoxName = Value
        End Set
    End Property


    'specifies what kind of found happens on dbl click on slider bar
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)
        ' Empty input, including Cancel, leaves Value unchanged. Entered text is clamped by
        ' the Value setter, and ValueChanged is not raised.
        Try

            Dim inputstring As String
            Dim validationString As String
            Dim result As Single
            validationString = "Enter a value between " & Minimum.ToString & " and " & Maximum.ToString

            If Precision > 0 Then
                ' Math.Round with digits rounds halves to even: with Precision 2, 1.125 shows
                ' as 1.12.
                inputstring = InputBox(validationString, Me.InputBoxName, Round(CDbl(Value), Precision).ToString())
            Else
                inputstring = InputBox(validationString, Me.InputBoxName, CInt(Value).ToString())
            End If
            Try
                If Len(inputstring) > 0 Then
                    ' Val reads only "." as a decimal separator and stops at the first
                    ' character it cannot use. "12abc" gives 12 and "abc" gives 0, which the
                    ' setter then clamps to Minimum if Minimum is above 0.
                    result = CSng(Val(inputstring))
                    Value = result
                    Invalidate()
                End If
            Catch e2 As Exception
                ' A conversion error is dropped, and Value keeps its old value.
                Err.Clear()
            End Try
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try
    End Sub


    ''--------------------------------------------------------------------------------
    ''	OnMouseEnter
    ''
    ''	Assures tooltip shows when mouse enters the control... works in conjunction
    ''	with OnMouseMove--> prevents disabling of the tool tip just in case
    ''	the mouse moves slowly into the control...at the point where the ytp is
    ''	redisplayed
    ''/
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        Try
            _toolTip.SetToolTip(Me, CInt(Value).ToString)
        Catch
        End Try
    End Sub

End Class


''' <summary>
''' holds marker information such as position, etc...
''' </summary>
''' <remarks></remarks>
Public Class SMSliderBarMarker
    ''' <summary>
    ''' The drawn width is fixed at 2.5 whatever wd is passed to Draw. Position is stored here,
    ''' but Draw takes its x from markerX.
    ''' </summary>
    Private Const _MARKER_WIDTH As Single = 2.5
    Private _position As Single
    '
    'ColorsToUse
    '
    Private _fillColor As Color = Color.FromArgb(200, Color.Navy)
    Private _ueh As UnexpectedExceptionHandler


    ''' <summary>
    ''' property that represents the color of the marker fill color
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FillColor() As Color
        Get
            Return _fillColor
        End Get
        Set(ByVal Value As Color)
            _fillColor = Value
        End Set
    End Property


    ''' <summary>
    ''' represents the marker's position on the slider bar
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Position() As Single
        Get
            Return _position
        End Get
        Set(ByVal Value As Single)
            _position = Value
        End Set
    End Property

    ''' <summary>
    ''' draws the slider bar marker according to the current graphics setting
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="MarkerX"></param>
    ''' <param name="MarkerY"></param>
    ''' <param name="sca"></param>
    ''' <param name="wd"></param>
    ''' <param name="ht"></param>
    ''' <param name="yShift">this paramater is used to center the sliderBarMarker if
    ''' its height specified by the user is bigger than the sliderBar itself</param>
    ''' <remarks></remarks>
    Public Sub Draw(ByVal g As Graphics, ByVal markerX As Single, ByVal markerY As Single, ByVal sca As Single, _
                    ByVal wd As Single, ByVal ht As Single, ByVal yShift As Single)
        Try
            Dim gCont As GraphicsContainer = g.BeginContainer
            ' yShift is applied inside a container so it does not carry over to later drawing.
            g.TranslateTransform(0, yShift)

            ' A height of ht - 1 keeps the 1 pixel outline within ht.
            Using br As New SolidBrush(FillColor)
                g.FillRectangle(br, markerX, markerY, _MARKER_WIDTH, (ht - 1))
            End Using
            Using pn As New Pen(Color.Black, 1)
                g.DrawRectangle(pn, markerX, markerY, _MARKER_WIDTH, (ht - 1))
            End Using
            g.EndContainer(gCont)
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try

    End Sub

    Public Sub New()
        _ueh = New UnexpectedExceptionHandler("SMSliderBarMarker")
    End Sub
End Class
