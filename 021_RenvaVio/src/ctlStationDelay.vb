' Exposes a time control, hosted in the inherited panel, as a station delay whose setter shows a
' rejected value by turning the control red instead of white.
Option Compare Text

Imports L337Toolkit
Public Class ctlStationDelay

    Inherits ctlOffsetLabelControl
    Dim m_eh As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlStationDelay")
    Dim mTs As TimeSpan

    ''' <summary>
    ''' Gets the time from the time control
    ''' </summary>
    Public Property StationDelay() As TimeSpan
        Get
            ' Reads the control rather than mTs, so the result is whatever the control currently
            ' holds.
            Return ctlTime.Time
        End Get
        Set(ByVal Value As TimeSpan)
            mTs = Value
            _SetStationDelay()
        End Set
    End Property

    Private Sub _SetStationDelay()
        Dim delayColor As System.Drawing.Color

        Try
            ctlTime.Time = mTs
            delayColor = Color.White
        Catch ex As Exception
            delayColor = Color.Red
        Finally
            ' Being in Finally, the colour is applied whether or not the assignment threw.
            ctlTime.BackColor = delayColor
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ctlTime.Parent = pnlControl
    End Sub

End Class
