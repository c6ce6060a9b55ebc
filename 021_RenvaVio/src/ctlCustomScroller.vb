' Wraps a vertical scroll bar as a user control, re-raising the bar's Scroll and ValueChanged
' events with this control as sender and exposing its range and position through pass-through
' properties. The constructor, the event forwarding and the Minimum and Maximum setters send
' exceptions to one handler, while the MaxPrograms and Value setters let them reach the caller.
Imports L337Toolkit

Public Class ctlCustomScroller

    Private myEh As New L337Toolkit.UnexpectedExceptionHandler("ctlProgramVScroll")
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' With steps of one and a maximum of 5, the user can scroll from 0 to 5, because the
            ' top reachable value is Maximum minus LargeChange plus one.
            VScrollBar1.SmallChange = 1
            VScrollBar1.LargeChange = 1
            VScrollBar1.Minimum = 0
            VScrollBar1.Maximum = 5

        Catch ex As Exception
            myEh.HandleException(ex, True)
        End Try
        'Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Control's Events"
    Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Scrolled(ByVal sender As Object, ByVal e As ScrollEventArgs)

    Private Sub OnScrolled(ByVal o As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        Try
            ' The original ScrollEventArgs passes through unchanged, so the scroll type and new
            ' value reach handlers.
            RaiseEvent Scrolled(Me, e)
        Catch ex As Exception
            myEh.HandleException(ex, True)
        End Try

    End Sub
    Private Sub OnValueChanged(ByVal o As Object, ByVal e As EventArgs) Handles VScrollBar1.ValueChanged
        Try
            ' The sender passed on is this control, not the inner scroll bar.
            RaiseEvent ValueChanged(Me, e)
        Catch ex As Exception
            myEh.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Control Properties"


    Public Property Minimum() As Integer
        Get
            Return VScrollBar1.Minimum
        End Get
        Set(ByVal Value As Integer)
            Try
                VScrollBar1.Minimum = Value
            Catch ex As Exception
                myEh.HandleException(ex, True)
            End Try

        End Set
    End Property


    Public Property Maximum() As Integer
        Get
            Return VScrollBar1.Maximum
        End Get
        Set(ByVal Value As Integer)
            Try
                VScrollBar1.Maximum = Value
            Catch ex As Exception
                myEh.HandleException(ex, True)
            End Try
        End Set
    End Property

    Private m_MaxPrograms As Integer
    ''' <summary>
    ''' Setting 10 stores 10 and makes 0 to 10 reachable when Minimum is 0, but setting Maximum
    ''' directly later does not change the stored count.
    ''' </summary>
    Public Property MaxPrograms() As Integer
        Get
            Return Me.m_MaxPrograms
        End Get
        Set(ByVal Value As Integer)
            m_MaxPrograms = Value
            VScrollBar1.Maximum = Value
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return VScrollBar1.Value
        End Get
        Set(ByVal Value As Integer)
            ' Unguarded, so a value outside Minimum to Maximum throws to the caller.
            VScrollBar1.Value = Value
        End Set
    End Property

#End Region

End Class
