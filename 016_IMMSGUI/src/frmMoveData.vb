Imports IMSCore.CoreFramework
Imports DraraRen.GlobalUtility

Public Class frmMoveData

    Private ueh As New L337Toolkit.UnexpectedExceptionHandler("frmMoveData")
    Private WithEvents _tmr As System.Windows.Forms.Timer
    Private _imms As IMMSSystem
    Private _DBUpdated As Boolean

    Public Sub New()
        InitializeComponent()
        Try
            _tmr = New Timer
            _tmr.Interval = 60
            Me.lblMessage.Text = "Moving IMMS data files, please wait ... "
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    '---------------------------------------------------------------------
    ' Safe call to update the status text.
    Private Delegate Sub UpdateSegmentHandler(ByVal strVal As String)
    '---------------------------------------------------------------------

    ''' <summary>
    ''' Update the text below the status bar.
    ''' </summary>
    ''' <param name="strVal">Takes a string message.</param>
    ''' <remarks></remarks>
    Public Sub UpdateSegment(ByVal strVal As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New UpdateSegmentHandler(AddressOf UpdateSegment)
                Me.Invoke(d, New String() {strVal})
            Else
                Me.lblSegment.Text = strVal
                Me.Refresh()
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Save the updated information.
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <remarks></remarks>
    Private Sub SaveImmSettings(ByRef settings As ImmsSettings)
        Try
            Dim srl = New System.Xml.Serialization.XmlSerializer(GetType(ImmsSettings))
            Try
                ' Make sure the name is there for consistancy.
                settings.ActiveDatabaseName = System.IO.Path.GetFileNameWithoutExtension(settings.ActiveDatabasePath)
            Catch ex As Exception

            End Try

            Using fstr As IO.FileStream = New IO.FileStream(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\" & "Settings.xml", IO.FileMode.Create, IO.FileAccess.Write)
                srl.Serialize(fstr, settings)

                'Flush the stream.
                fstr.Flush()

                'Close the file stream.
                fstr.Close()

            End Using

        Catch ex As Exception
            ' Show Message that CurrentUserAppData Directory failed.
            Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMSCore.Module1")
            ueh.HandleException(ex, True)
        End Try
    End Sub

    '---------------------------------------------------------------------
    ' Safe call to increment progress
    Private Delegate Sub DoProgressHandler(ByVal inc As Integer)
    '---------------------------------------------------------------------

    ''' <summary>
    ''' Updates the dialog box actively increment the progress status bar graphic.
    ''' </summary>
    ''' <param name="inc">Pass an integer value from 0 - 100 to increment the progress bar.</param>
    ''' <remarks></remarks>
    Public Sub DoProgress(ByVal inc As Integer)
        Try
            If Me.InvokeRequired Then
                Dim d As New DoProgressHandler(AddressOf DoProgress)
                Me.Invoke(d, New Object() {inc})
            Else
                Me.UltraProgressBar1.Value = inc
                Me.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub

    '---------------------------------------------------------------------
    ' Safe call to close form
    Private Delegate Sub CloseFormHandler()
    '---------------------------------------------------------------------


    ''' <summary>
    ''' Close this form.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CloseForm()
        Try
            If Me.InvokeRequired Then
                Dim d As New CloseFormHandler(AddressOf CloseForm)
                Me.BeginInvoke(d)
            Else
                Me.Close()
            End If
        Catch ex As Exception
            Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("GUISupport")
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handle the closing event to prevent the dialog from being closed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMoveDataFiles_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' Attempt to cancel the closing.
            e.Cancel = True
            ' Hide it instead.  Nice trick.
            Me.Hide()
        Catch ex As Exception
            Me.ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmMoveDataFiles_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

        Catch ex As Exception
            Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("GUISupport")
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tmr.Tick
        Try

        Catch ex As Exception
            Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("GUISupport")
            ueh.HandleException(ex, True)
        End Try
    End Sub


End Class
