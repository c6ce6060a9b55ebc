' Shows the progress of a CommunicationManager run in an embedded listener control, and turns
' closing into hiding so the same form can be shown again. The ComMGR property binds the manager
' to both the form and the listener. Closing and the listener's HideControl event both end by
' clearing the listener's list, restoring the cancel button text and hiding the form. The
' auto-close panel is kept hidden on load, on first show and when its own button is clicked.
Imports L337Toolkit.Communicator
Imports L337Toolkit
Imports DraraRen

Public Class frmThinCommWindow
    Implements mdlDeclarations.ICommStatusWindow

#Region " PRIVATE VARIABLES "
    Dim _ex As New UnexpectedExceptionHandler("frmThinCommWindow")
#End Region

#Region " CONSTANTS "
    Const SEC_DELAY As Integer = 45
#End Region

#Region " MEMBER VARIABLES "
    Dim WithEvents _comMGR As CommunicationManager
    ''' <summary>
    ''' Setting this also hands the same manager to CtlListener1, so the form and the listener stay
    ''' bound to one manager; because _comMGR is WithEvents, assigning it also moves the
    ''' CommFinished handler to the new manager.
    ''' </summary>
    Public Property ComMGR() As CommunicationManager Implements mdlDeclarations.ICommStatusWindow.ComMGR
        Get
            Return _comMGR
        End Get
        Set(ByVal value As CommunicationManager)
            _comMGR = value

            CtlListener1.ComMGR = value
        End Set
    End Property

    Private blnCommFinished As Boolean
#End Region

#Region " PUBLIC METHODS "
    ''' <summary>
    ''' When the user hides the control we want to hide the window as well
    ''' </summary>
    Private Sub CtlListener1_HideControl(ByVal sender As Object) Handles CtlListener1.HideControl
        Try
            ' The cast throws if sender is not a ctlListener, and _ex then handles the error.
            CType(sender, ctlListener).btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
            Me.Hide()
            CtlListener1.UltraListView1.Items.Clear()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region " EVENTS HANDLERS "

    Private Sub frmThinCommWindow_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            'Cancel a running communication before the window is hidden
            If _comMGR IsNot Nothing AndAlso _comMGR.IsCommunicating Then
                ' Cancelling goes through the listener's own cancel button, and the 1500 ms wait
                ' gives that cancel time to act before the manager is detached below.
                CtlListener1.btnCancel.PerformClick()
                GlobalUtility.delay_ms(1500)
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try
                ' This sits in Finally so the window is hidden even if the cancel attempt fails;
                ' e.Cancel = True keeps the form alive instead of disposing it.
                e.Cancel = True
                'Detach from the communication manager so the window does not reappear
                If Not ComMGR Is Nothing Then
                    ' Going through the property clears the listener's manager as well as the
                    ' form's and unhooks the event handler.
                    ComMGR = Nothing
                End If
                CtlListener1.UltraListView1.Items.Clear()
                CtlListener1.btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
                Me.Hide()
            Catch ex As Exception
                _ex.HandleException(ex, True)
            End Try
        End Try
    End Sub
#End Region
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            With CtlListener1
                ' The hide button is hidden because the form's own close box already hides the
                ' window.
                .btnHide.Visible = False
            End With
            Me.ControlBox = True
            Me.MaximizeBox = True
            Me.MinimizeBox = True
            Me.DoubleBuffered = True

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try

    End Sub
    Private Sub frmThinCommWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            pnlAutoClose.Visible = False
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _comMGR_CommFinished(ByVal sender As System.Object) Handles _comMGR.CommFinished
        Try
            ' Records that the bound manager raised CommFinished.
            blnCommFinished = True
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)
    End Sub

    Private Sub btnCancelAutoClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelAutoClose.Click
        Try
            pnlAutoClose.Visible = False
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub HandleShownFormDelegate()
    Private Sub HandleShownForm()
        Try
            ' When called off the UI thread, the method re-invokes itself on the form's thread, so
            ' the panel is only changed by the thread that owns it.
            If Me.InvokeRequired Then
                Dim dlg As New HandleShownFormDelegate(AddressOf HandleShownForm)
                Me.Invoke(dlg)
            Else
                pnlAutoClose.Visible = False
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub HandleTimerDelegate()
    Private Sub frmThinCommWindow_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            HandleShownForm()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

End Class
