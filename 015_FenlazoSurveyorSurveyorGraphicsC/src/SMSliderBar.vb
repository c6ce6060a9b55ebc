Imports System.Drawing
Imports L337Toolkit

''' <summary>
''' The bar of a slider: its range, tick spacing and fill colour, drawn as a filled bar with an
''' outline and, when asked, a tick every TickFrequency units of the range.
''' </summary>
Public Class SMSliderBar

    Private _barHeight As Integer = 8
    Private _minimum As Single = 0
    Private _maximum As Single = 255
    Private _tickFrequency As Single = 5
    Private _fillColor As Color = Color.LightSteelBlue
    Private _ueh As New UnexpectedExceptionHandler("SMSliderBar")

    Public Property BarHeight() As Integer
        Get
            Return _barHeight
        End Get
        Set(ByVal Value As Integer)
            _barHeight = Value
        End Set
    End Property

    Public Property Minimum() As Single
        Get
            Return _minimum
        End Get
        Set(ByVal Value As Single)
            _minimum = Value
        End Set
    End Property

    Public Property Maximum() As Single
        Get
            Return _maximum
        End Get
        Set(ByVal Value As Single)
            _maximum = Value
        End Set
    End Property

    Public Property TickFrequency() As Single
        Get
            Return _tickFrequency
        End Get
        Set(ByVal Value As Single)
            _tickFrequency = Value
        End Set
    End Property

    Public Property FillColor() As Color
        Get
            Return _fillColor
        End Get
        Set(ByVal Value As Color)
            _fillColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Draws the bar at (x, y), wd wide and BarHeight * sca high.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal wd As Single, ByVal sca As Single, ByVal showTicks As Boolean)
        Try
            Dim ht As Single = _barHeight * sca
            Using b As New SolidBrush(_fillColor)
                g.FillRectangle(b, x, y, wd - 1, ht)
            End Using
            g.DrawRectangle(Pens.DimGray, x, y, wd - 1, ht)
            If showTicks AndAlso _tickFrequency > 0 AndAlso _maximum > _minimum Then
                Dim ticks As Integer = CInt(Math.Floor((_maximum - _minimum) / _tickFrequency))
                For i As Integer = 0 To ticks
                    Dim tx As Single = x + (wd - 1) * i * _tickFrequency / (_maximum - _minimum)
                    g.DrawLine(Pens.DimGray, tx, y + ht, tx, y + ht + 3)
                Next
            End If
        Catch exp As Exception
            _ueh.HandleException(exp, False)
        End Try
    End Sub

End Class
