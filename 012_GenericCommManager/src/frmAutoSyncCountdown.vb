' Shows a countdown dialog that closes itself with an OK result after ten ticks unless the user
' cancels first. The Elapsed event of a timer runs on the form's thread. Each tick lowers the
' remaining count, updates the label and the progress bar, and at zero simulates an OK click. Load
' resets the count and starts the timer. Both buttons stop the timer, set the dialog result and
' close the form.
#Region " Imports "

Imports System.Threading
Imports DraraRen.GlobalUtility

#End Region

Public Class frmAutoSyncCountdown
    Implements IFormThreadSafety

#Region " MEMBER VARIABLES "

    Private _ex As New L337Toolkit.UnexpectedExceptionHandler("frmAutoSynchronization")
    ''' <summary>
    ''' Reset to 10 on Load. Each tick subtracts one, and a value of zero or below ends the dialog.
    ''' </summary>
    Private _remainingSeconds As Integer = 10
    Private m_commActionType As mdlDeclarations.CommActionType_e = mdlDeclarations.CommActionType_e.AlarmSyncCheck

#End Region

#Region " CONSTRUCTORS/DESTRUCTORS "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        DialogResult = System.Windows.Forms.DialogResult.OK

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Makes the timer raise Elapsed through the form's invoke mechanism, so tick handling
            ' normally runs on the UI thread.
            Me.tmrCountDown.SynchronizingObject = Me

            IsOnMainThread()

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " EVENT HANDLERS "

    Private Delegate Sub UpdateCountdownDelegate()

    Public Property CommActionType() As mdlDeclarations.CommActionType_e
        Get
            Return m_commActionType
        End Get
        Set(ByVal value As mdlDeclarations.CommActionType_e)
            m_commActionType = value
            ' AutoSyncCheck gets a salmon header and AlarmSyncCheck an azure one. Any other value
            ' changes only the stored field and leaves the label as it was.
            If value = mdlDeclarations.CommActionType_e.AutoSyncCheck Then
                Me.lblSyncType.BackColor = Color.LightSalmon
                Me.lblSyncType.TextAlign = ContentAlignment.MiddleCenter
                lblSyncType.Text = I18n.GetString("FRMA_SYSTEMS_281")
            ElseIf value = mdlDeclarations.CommActionType_e.AlarmSyncCheck Then
                Me.lblSyncType.BackColor = Color.Azure
                Me.lblSyncType.TextAlign = ContentAlignment.MiddleCenter
                lblSyncType.Text = I18n.GetString("FRMA_ACCSTAT_282")
            End If
        End Set
    End Property

    Private Sub tmrCountDown_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCountDown.Elapsed
        Try
            UpdateCountdown()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub UpdateCountdown()
        Try
            ' If this is called off the UI thread, it re-runs synchronously on that thread and
            ' returns. The decrement and control updates therefore happen only once, on the form's
            ' thread.
            If Me.InvokeRequired Then
                Dim d As New UpdateCountdownDelegate(AddressOf UpdateCountdown)
                Me.Invoke(d, Nothing)
                Exit Sub
            End If

            'Update variables
            _remainingSeconds = _remainingSeconds - 1
            ' For example, the first tick after Load takes the count from 10 to 9 and fills 9 into
            ' the format placeholder. The tenth tick reaches 0 and triggers SilentExit.
            lblRemainingSeconds.Text = String.Format(I18n.GetString("FRMA_0SECOND_283"), _remainingSeconds)
            ProgressBar1.PerformStep()

            If _remainingSeconds <= 0 Then
                SilentExit()
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub


    Private Sub SilentExit()
        Try
            ' Goes through btnOK_Click, so expiry takes the same path as a user pressing OK.
            btnOK.PerformClick()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
        End Try
    End Sub

    Private Sub frmAutoSyncCountdown_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            _remainingSeconds = 10
            tmrCountDown.Enabled = True
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            Try
                ' Stopping the timer first keeps further ticks from firing while the form closes.
                ' Errors here are swallowed, so the result is still set.
                tmrCountDown.Enabled = False
            Catch ex As Exception

            End Try

            DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try
                ' Runs in Finally so the form closes even if an earlier step throws.
                Me.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try

            Try
                tmrCountDown.Enabled = False
            Catch ex As Exception

            End Try

            DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            _ex.HandleException(ex, True)
        Finally
            Try
                Me.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

#End Region

    Public Function IsOnMainThread() As Boolean Implements DraraRen.GlobalUtility.IFormThreadSafety.IsOnMainThread
        Try
            ' If an exception is handled here, the function returns the default False.
            Return MainThreadCheck(Thread.CurrentThread.Name)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Function
End Class
