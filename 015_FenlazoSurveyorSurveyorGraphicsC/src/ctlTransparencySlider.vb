Option Strict On
Option Explicit On 



''' <summary>
''' Derived from ctlBasicSlider
''' </summary>
''' <remarks></remarks>
Public Class ctlTransparencySlider
    Inherits ctlBasicSlider

    
    ''' <summary>
    ''' the name of the box that comes up when you double click on the slider
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property InputBoxName() As [String]
        Get
            Return _InputBoxName
        End Get
        Set(ByVal Value As [String])
        End Set
    End Property
    ''' <summary>
    ''' The InputBoxName setter discards what it is given, so the dialog title is always this
    ''' text.
    ''' </summary>
    Private _InputBoxName As String = "Transparency Value"

    ''' <summary>
    ''' These fields replace the base limits. The base Minimum and Maximum setters never run for
    ''' this class, so they never update SliderBar here. Both fields start at 0, so assign
    ''' Maximum before relying on Value clamping.
    ''' </summary>
    Private _Min As Single
    ''' <summary>
    ''' set/get the minimum value that can be attributed to the slider
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Minimum() As Single
        Get
            Return _Min
        End Get
        Set(ByVal Value As Single)
            ' Negative input becomes 0, and input above Maximum becomes Maximum - 1, but never
            ' below 0. A value equal to Maximum is kept as is.
            If Value < 0 Then
                Value = 0
            ElseIf Value > Maximum Then
                Value = Math.Max(0.0F, CSng(Maximum - 1))
            End If
            _Min = Value
        End Set
    End Property

    Private _Max As Single
    ''' <summary>
    ''' set/get the maximum value that can be attributed to the slider 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Maximum() As Single
        Get
            Return _Max
        End Get
        Set(ByVal Value As Single)
            ' Capped at 255. A value at or below Minimum becomes Minimum + 1: with Minimum 10,
            ' setting 5 stores 11.
            If Value > 255 Then
                Value = 255
            ElseIf Value <= Minimum Then
                Value = CSng(Minimum + 1)
            End If
            _Max = Value
        End Set
    End Property
End Class
