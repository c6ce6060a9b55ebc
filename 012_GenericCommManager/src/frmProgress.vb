''' <summary>
''' Shows a progress form whose bar advances on a 100 ms timer, with a message passed through to the
''' progress bar control. The timer runs from when the form is shown until it closes, and when
''' AutoKillForm is set the form closes itself after a fixed number of ticks.
''' </summary>
Public Class frmProgress

    Private WithEvents _tmr As New Timer
    Private _ex As New L337Toolkit.UnexpectedExceptionHandler("frmProgress")
    Private _counter As Integer
    Public AutoKillForm As Boolean = False

#Region "Uninteresting code"

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _tmr.Interval = 100

    End Sub

    Private Sub _tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tmr.Tick
        Try
            CtlProgressBar1.Percentage += 0.05
            _counter += 100

            Refresh()

            ' _counter gains 100 per tick, so it first exceeds 5000 on the 51st tick, about 5.1
            ' seconds after the timer starts.
            If AutoKillForm AndAlso _counter > 5000 Then
                Close()
            End If


        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Public Property Message() As String
        Get
            Return CtlProgressBar1.Message
        End Get
        Set(ByVal value As String)
            CtlProgressBar1.Message = value
        End Set
    End Property

#End Region

    Private Sub frmProgress_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' Starting here rather than in the constructor means ticks only begin once the form is
            ' displayed.
            _tmr.Start()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmProgress_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Shown starts the timer again if the form is shown once more.
        _tmr.Stop()
    End Sub

End Class
