' A dialog that asks for a new database name and copies the active SQL database to it without
' blocking the form. Init supplies the system and settings, and sets the title for either creating
' a new database or saving as. The OK button checks the name, stores it in DatabaseName, starts a
' progress timer and launches the BackgroundWorker. On the worker, RunBackgroundWork copies the
' database and, if the copy succeeds, points the connection string at the copy, saves the settings
' and signals the rename, then closes the form. WorkComplete stops the timer and turns the buttons
' back on.
Option Explicit On 
Imports DraraRen
Imports DraraRen.GlobalUtility
Imports GenericCommManager
Imports GenericCommManager.CommunicationManager
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore.CoreFramework
Public Class frmSaveAs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The system passed to Init. The copy, the settings save and the saved-as signal all use it.
    ''' </summary>
    Private WithEvents _priam As IMMSSystem
    Private mSettings As ImmsSettings
    Private WithEvents _worker As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Holds DatabaseName. It is emptied by Cancel and by an invalid or blank name, so a caller
    ''' that reads DatabaseName after the form closes gets an empty string in those cases.
    ''' </summary>
    Private mNewDatabase As String
    Private mErrorNotifier As New L337Toolkit.UnexpectedExceptionHandler("frmSaveAs")
    ''' <summary>
    ''' Its Tick handler advances the progress bar while the worker copies. It runs from the OK
    ''' click until WorkComplete.
    ''' </summary>
    Private WithEvents _tmr As New Timer
#Region "Public Interface"
    Public Sub New()

        'Required for Windows Form Designer support
        InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterScreen

    End Sub
    Public Property SettingsObject() As ImmsSettings
        Get
            SettingsObject = mSettings
        End Get
        Set(ByVal Value As ImmsSettings)

            mSettings = Value

        End Set
    End Property
    ''' <summary>
    ''' settingsObj is ByRef but is only stored. The caller's variable is never reassigned.
    ''' </summary>
    Public Sub Init(ByVal sys As IMMSSystem, ByVal blnForNewDB As Boolean, ByRef settingsObj As ImmsSettings)

        Try
            _priam = sys
            mSettings = settingsObj
            ' Runs first because it writes a generic title and prompt. The branch below then
            ' replaces them for the chosen mode, and both modes use the same prompt.
            InitStringTable()
            If blnForNewDB Then
                Me.Text = I18n.GetString("FRMS_CREATEN_1951")
                lblEnter.Text = I18n.GetString("FRMS_ENTERDA_1952")
            Else
                Me.Text = I18n.GetString("FRMS_SAVEAS_1953")
                lblEnter.Text = I18n.GetString("FRMS_ENTERDA_1952")
            End If
        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try

        
    End Sub
    ''' <summary>
    ''' Exceptions are swallowed with no report, so a string that fails to load leaves that
    ''' control's current text in place.
    ''' </summary>
    Private Sub InitStringTable()

        Try
            btnOK.Text = I18n.GetString("FRMA_OK_150")
            btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
            lblEnter.Text = I18n.GetString("FRMS_ENTERDA_1949")
            Me.Text = I18n.GetString("FRMS_SAVEDAT_1950")
           
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Only Space is marked handled here; every other key passes through unchanged.
    ''' </summary>
    Private Sub Enter_Keydown(ByVal o As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNewDatabase.KeyDown

        Try
            'disable all keys that are not allowed
            Select Case e.KeyCode
                Case Keys.Back, Keys.Tab, Keys.Left, Keys.Up, Keys.Right, Keys.Down, Keys.Delete
                    e.Handled = False
                Case Keys.Space
                    e.Handled = True
            End Select
        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Setting Handled in KeyDown does not stop the character from arriving. This handler drops the
    ''' typed space itself, so spaces cannot be entered by typing.
    ''' </summary>
    Private Sub Enter_KeyPress(ByVal o As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewDatabase.KeyPress

        Try
            If e.KeyChar = Chr(32) Then
                e.Handled = True
            End If
        Catch

        End Try

    End Sub
    Private Sub Enter_Validating(ByVal o As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Try
            If Not DatabaseFunctions.IsDatabaseNameValid(Trim(txtNewDatabase.Text)) Then
                e.Cancel = True
                DatabaseName = ""
            Else
                If Len(Trim(txtNewDatabase.Text)) > 0 Then
                    DatabaseName = Trim(txtNewDatabase.Text)
                    e.Cancel = False
                Else
                    e.Cancel = False
                    DatabaseName = ""
                End If

            End If

        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Set on the form's thread before RunWorkerAsync and read on the worker thread. The copy
    ''' therefore sees the trimmed name fixed at OK time.
    ''' </summary>
    Public Property DatabaseName() As String
        Get
            DatabaseName = mNewDatabase
        End Get
        Set(ByVal Value As String)
            mNewDatabase = Value
        End Set
    End Property
    Private Sub btnCancel_Click(ByVal o As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            ' Clearing the name lets a caller tell a cancel apart from a save.
            mNewDatabase = ""
            Me.Close()
        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal o As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try
            ' The name is validated in trimmed form, so "  Sales  " is checked as "Sales". An
            ' invalid name shows a message and leaves the form open for another try.
            If Not DatabaseFunctions.IsDatabaseNameValid(Trim(txtNewDatabase.Text)) Then
                DatabaseName = ""
                MessageBox.Show(I18n.GetString("FRMN_INVALID_1939"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' A blank name that passes validation exits with no message and does not start a copy.
            If Len(Trim(txtNewDatabase.Text)) > 0 Then
                DatabaseName = Trim(txtNewDatabase.Text)
            Else
                DatabaseName = ""
                Exit Sub
            End If
            ' The timer starts before the worker so the bar already moves while the copy runs.
            _tmr.Start()
            Me.Cursor = Cursors.WaitCursor
            ' The copy runs on the worker while the form stays live, so neither button can start
            ' a second copy or close the form under it; the worker closes the form when done.
            btnOK.Enabled = False
            btnCancel.Enabled = False
            _worker.RunWorkerAsync()
        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try
    End Sub
    Public Sub SetFocus()
        Try
            If txtNewDatabase.CanFocus Then
                txtNewDatabase.Focus()
            End If
        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try

    End Sub
    Private Sub IncrementProgress(ByVal o As Object, ByVal e As System.EventArgs) Handles _tmr.Tick

        Try
            ' Adds 0.1 per tick and only ever rises until WorkComplete stops the timer.
            CtlProgressBar1.Percentage += 0.1
        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try

    End Sub
    Private Sub RunBackgroundWork()
        Try
            ' DoWork calls this on the worker thread, so the copy runs there and the form's thread
            ' stays free for the timer and the bar. The message, cursor and close are marshalled
            ' back onto the form's thread.
            ' "usewindows" is compared case-insensitively and keeps the thread's current
            ' culture. Each setter has its own Try, so a rejected UI culture still lets the
            ' formatting culture be set.
            If Not String.Compare(ApplicationFeaturesManager.Culture, "usewindows", True) = 0 Then
                Try
                    Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)
                Catch eX As Exception
                    mErrorNotifier.HandleException(eX, True)
                End Try
                Try
                    Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(ApplicationFeaturesManager.Culture, False)
                Catch x As Exception
                    mErrorNotifier.HandleException(x, True)
                End Try
            End If
            Dim strOldDBName As String
            Try
                ' The current database is read before the copy because it is both the copy source
                ' and the old name passed to SignalSavedAs.
                strOldDBName = ApplicationFeaturesManager.ActiveDatabase
                ' An empty name skips the copy, but the form still closes below.
                If DatabaseName.Length > 0 Then
                    Me.Invoke(New ProcessWorks(Sub() CtlProgressBar1.Message = String.Format(I18n.GetString("FRMS_SAVINGD_1954"), DatabaseName)))
                    ' The connection-string switch, the settings save and the signal happen only
                    ' when CopySQLDB returns True. On False, the form closes without them.
                    If DatabaseFunctions.CopySQLDB(DatabaseName, strOldDBName, mSettings, _priam, True) Then
                        ' The new connection string keeps the server from the settings and names
                        ' the copied database.
                        ApplicationFeaturesManager.InitSQLConnectionString(ApplicationFeaturesManager.GetConnString(mSettings.SQLServerName, DatabaseName))
                        DatabaseFunctions.SaveSettingsXML(mSettings, _priam)
                        'Raise an event that the currently opened database has been saved 
                        'to a new database
                        _priam.SignalSavedAs(strOldDBName, DatabaseName)
                    End If

                End If

                ' Invoke blocks the worker until the form's thread has restored the cursor and
                ' closed the form. The close therefore happens before DoWork returns.
                Me.Invoke(New ProcessWorks(Sub()
                                               Me.Cursor = Cursors.Default
                                               Me.Close()
                                           End Sub))
            Catch eX As Exception
                ' An exception here skips the close above, so the form stays open.
                mErrorNotifier.HandleException(eX, True)
            Finally

            End Try

        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a pool thread. UI work inside RunBackgroundWork must go through Invoke.
    ''' </summary>
    Private Sub RunWork(ByVal o As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _worker.DoWork

        Try
            RunBackgroundWork()
        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try
    End Sub
    Private Sub WorkComplete(ByVal o As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
    Handles _worker.RunWorkerCompleted

        Try
            ' Runs once DoWork has returned, which is after the copy and the form close have been
            ' attempted. The buttons come back for a form that an exception left open.
            _tmr.Stop()
            btnOK.Enabled = True
            btnCancel.Enabled = True
        Catch ex As Exception
            mErrorNotifier.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' A parameterless delegate that wraps the lambdas passed to Control.Invoke from the worker
    ''' thread.
    ''' </summary>
    Private Delegate Sub ProcessWorks()

#End Region
End Class
