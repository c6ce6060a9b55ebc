' Collects a name for a new SQL database, filters keystrokes and validates the name, then creates
' the database on a BackgroundWorker while a timer animates a progress bar. Init must run before
' OK is clicked, because btnOK_Click reads the settings and system object that it stores. Those
' values travel to the worker thread inside a CreateDBParams object. On success the completion
' handler raises ReloadFromNewDB on the UI thread. Closing the form requests cancellation of a
' busy worker.
Imports DraraRen.GlobalUtility
Imports BellaNia
Imports BellaNia.FenlazoReusables
Imports SQLMOTools
Imports System.Windows.Forms
Imports GenericCommManager.ColorStringPair
Imports GenericCommManager.I18n
Imports L337Toolkit

Public Class frmNewDatabase


#Region "Declaration Statements"
    Private WithEvents _priam As CoreFramework.IMMSSystem
    Private WithEvents _smo As SQLSMOFramework
    Private _extension As String
    Private WithEvents _worker As System.ComponentModel.BackgroundWorker
    Public Event ReloadFromNewDB()
    Private unexpectedExcept As New UnexpectedExceptionHandler("frmSaveAs")
    Private _Immsettings As ImmsSettings
    ''' <summary>
    ''' Set only by CheckName; btnOK_Click decides whether to create from this flag rather than from
    ''' CheckName's return value.
    ''' </summary>
    Private _bCanCreate As Boolean
#End Region


#Region "Form Initialization"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        StartPosition = FormStartPosition.CenterScreen
        ' Created here as well as in Init so OnClosing can query IsBusy even if Init is never
        ' called.
        _worker = New System.ComponentModel.BackgroundWorker
        _worker.WorkerReportsProgress = True
        _worker.WorkerSupportsCancellation = True
        Try

            InitializeFormText()

        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the form text buttons and things we are using GetString to do resource lookups
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeFormText()
        Try
            btnCancel.Text = GetString("FRMA_CANCEL_149")
            btnOK.Text = GetString("FRMA_OK_150")
        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' settingsObj is taken ByRef but is only stored, so the form shares the caller's settings
    ''' object.
    ''' </summary>
    Public Sub Init(ByVal sys As CoreFramework.IMMSSystem, ByRef settingsObj As DraraRen.GlobalUtility.ImmsSettings)
        Try

            _priam = sys

            Dim connectionString As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.DataSource
            _smo = New SQLSMOFramework(connectionString)
            _Immsettings = settingsObj
            ' Assigning a WithEvents field detaches the handlers from the constructor's worker and
            ' attaches the Handles methods to this new one.
            _worker = New System.ComponentModel.BackgroundWorker
            _worker.WorkerReportsProgress = True
            _worker.WorkerSupportsCancellation = True
            Me.txtNewDatabase.Focus()
        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Database Manipulation"


    Private Sub txtNewDatabase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNewDatabase.KeyDown
        Try

            Select Case e.KeyCode
                ' Navigation and editing keys pass through unchanged.
                Case Keys.Tab, Keys.Down, Keys.Up, Keys.Left, Keys.Right, Keys.Back, Keys.Delete
                    e.Handled = False
                Case Keys.Space
                    MessageBox.Show(GetString("FRMN_INVALID_1936"), GetString("FRME_NEWDATA_1929"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Setting Handled in KeyDown does not stop the KeyPress event, so KeyPress
                    ' discards the space character as well.
                    e.Handled = True
            End Select

        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtNewDatabase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewDatabase.KeyPress
        Try

            ' A space is dropped silently here because KeyDown has already shown the warning for
            ' it.
            If e.KeyChar = Chr(32) Then
                e.Handled = True
            Else
                Select Case Asc(e.KeyChar)
                    ' Because these are character codes, 37 to 40 and 46 are '%', '&', apostrophe,
                    ' '(' and '.', so those characters are accepted along with backspace and tab.
                    Case 8, 9, 37, 38, 39, 40, 46

                        e.Handled = False

                    ' Hyphen, digits, letters, underscore and 127 are accepted by leaving Handled
                    ' False. Any other character, for example 'é' (233), falls to Case Else.
                    Case 45, 48 To 57, 65 To 90, 95, 97 To 122, 127

                    Case Else
                        MessageBox.Show(GetString("FRMN_INVALID_1937"), GetString("FRME_NEWDATA_1929"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Handled = True

                End Select
            End If
        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True and stores the trimmed name only when the validator accepts it and it is not
    ''' blank. Every failing path clears DatabaseName and _bCanCreate.
    ''' </summary>
    Private Function CheckName() As Boolean
        Try

            If Not CoreFramework.DatabaseFunctions.IsDatabaseNameValid(Trim(txtNewDatabase.Text)) Then
                If Len(Trim(txtNewDatabase.Text)) > 0 Then
                    ' If the validator rejects "9sales", its first character is numeric, so the
                    ' digit-specific message is shown.
                    If IsNumeric(Trim(txtNewDatabase.Text)(0)) Then
                        MessageBox.Show(GetString("FRMN_INVALID_1938"), GetString("FRME_NEWDATA_1929"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information)


                    Else
                        MessageBox.Show(GetString("FRMN_INVALID_1939"), GetString("FRME_NEWDATA_1929"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

                    End If
                Else

                    MessageBox.Show(GetString("FRMN_INVALID_1939"), GetString("FRME_NEWDATA_1929"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

                End If
                DatabaseName = ""
                _bCanCreate = False
                Return False
            Else
                ' A name the validator accepts can still be empty after trimming, and that case is
                ' rejected here.
                If Len(Trim(txtNewDatabase.Text)) > 0 Then
                    DatabaseName = Trim(txtNewDatabase.Text)
                    _bCanCreate = True
                    Return True
                Else
                    DatabaseName = ""
                    _bCanCreate = False
                    Return False
                End If
            End If
        Catch ex As Exception
            ' When an exception is handled here, the function returns the Boolean default False,
            ' but _bCanCreate keeps whatever value it had before.
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Function


    Public Sub SetFocus()
        Try
            txtNewDatabase.Focus()
        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "button processing"
    ''' <summary>
    ''' Backed by _extension, which holds "" after Cancel or a rejected name, so callers can treat
    ''' an empty value as "nothing created".
    ''' </summary>
    Public Property DatabaseName() As String
        Get
            Return _extension
        End Get
        Set(ByVal value As String)
            _extension = value
        End Set
    End Property

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            _extension = ""
            Me.Close()
        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub CreateDB(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            ' The return value is ignored; the decision below reads _bCanCreate, which CheckName
            ' has just set.
            CheckName()

            If _bCanCreate Then

                ' The comparison ignores case, so "Sales" is treated as a duplicate of an active
                ' "sales" and nothing is created.
                If String.Compare(_extension, _Immsettings.ActiveDatabaseName, True) = 0 Then

                    MessageBox.Show(String.Format(GetString("FRMN_THEDATA_2062"), _extension), GetString("FRMN_DUPLICA_1940"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                Else
                    ' Disabling OK stops a second RunWorkerAsync while the worker is busy, which
                    ' would throw. The completion handler enables it again.
                    btnOK.Enabled = False
                    ' Starting the Creation Operation
                    If (Me.DatabaseName.Length > 0) Then

                        Dim dbParams As New CreateDBParams(_Immsettings, Me.DatabaseName, _priam)
                        ' The timer drives the progress animation until the completion handler
                        ' stops it.
                        Me.Timer1.Start()

                        _worker.RunWorkerAsync(dbParams)
                    End If

                End If
            End If
        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs off the UI thread. Cancellation is checked only once, before CreateSQLDB starts, so a
    ''' creation already in progress runs to the end.
    ''' </summary>
    Private Sub Worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _worker.DoWork
        Try
            Dim myWorker As System.ComponentModel.BackgroundWorker
            ' Get references to our worker and to the parameters
            myWorker = CType(sender, System.ComponentModel.BackgroundWorker)
            ' If a cancellation is pending, make sure to cancel the operation
            If myWorker.CancellationPending = True Then
                e.Cancel = True
            Else
                If e.Argument Is Nothing Then
                    ' Leaving Result as Nothing makes CBool(e.Result) False in the completion
                    ' handler, so a missing argument counts as a failure.
                    Exit Sub
                End If
                Dim dbParams As CreateDBParams = CType(e.Argument, CreateDBParams)
                'Do the real work here.
                Dim res As Boolean = CoreFramework.DatabaseFunctions.CreateSQLDB(dbParams.DbName, dbParams.Settings, dbParams.DB, False)
                If res = True Then
                    e.Result = True
                Else
                    e.Result = False
                End If

            End If
            Exit Sub
        Catch ex As Exception
            ' Because the exception is handled here, the completion handler sees no Error on its
            ' event args, so the result is marked as a failure instead.
            e.Result = False
            unexpectedExcept.HandleException(ex, True)
            Exit Sub
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Worker_DoWork never calls ReportProgress, so this handler receives nothing; progress comes
    ''' from Timer1 instead.
    ''' </summary>
    Private Sub Worker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _worker.ProgressChanged
    End Sub
    ''' <summary>
    ''' Raised on the thread that called RunWorkerAsync, which is the UI thread when the work starts
    ''' from btnOK_Click.
    ''' </summary>
    Private Sub _worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _worker.RunWorkerCompleted
        Try
            ' The background process is complete. We need to inspect
            ' our response to see if an error occurred, a cancel was
            ' requested or if we completed successfully.  
            Me.Timer1.Stop()
            btnOK.Enabled = True


            ' CancellationPending is set when OnClosing calls CancelAsync, so no reload is raised
            ' while the form is closing.
            If _worker.CancellationPending Then
                'Explicitly State a exit occured here.
                Exit Sub
            End If

            ' OrElse order matters: RunWorkerCompletedEventArgs.Result throws when Cancelled is
            ' set or Error is present, so it is read only after both checks pass.
            If e.Cancelled OrElse e.Error IsNot Nothing OrElse Not CBool(e.Result) Then
                Exit Sub
            End If

            Me.UpdateDatabasePanel()


        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Screen Updates"
    Private Delegate Sub UpdateDbPnlCallBack()
    ''' <summary>
    ''' Marshals itself onto the UI thread with Invoke when needed, then resets the bar and notifies
    ''' subscribers.
    ''' </summary>
    Private Sub UpdateDatabasePanel()
        Try

            If Me.InvokeRequired Then
                Me.Invoke(New UpdateDbPnlCallBack(AddressOf UpdateDatabasePanel))
            Else
                Me.CtlProgressBar1.Message = GetString("FRMN_DATABAS_1942")
                ' The bar returns to 0 only here, on success; after a failure it keeps the value
                ' the timer reached.
                Me.CtlProgressBar1.Percentage = 0
                RaiseEvent ReloadFromNewDB()

            End If
        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub
  
    ''' <summary>
    ''' Each tick adds 0.1 with no upper bound in this handler, so 50 ticks take the bar from 0 to
    ''' 5.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.CtlProgressBar1.Message = GetString("FRMN_CREATIN_1943")
        Me.CtlProgressBar1.Percentage += 0.1
    End Sub

#End Region

#Region "Form Closing"
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Try

            If Me._worker.IsBusy = True Then
                ' CancelAsync only sets CancellationPending; the close then continues without
                ' waiting for the worker.
                Me._worker.CancelAsync()
            End If
            MyBase.OnClosing(e)
        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Form Validation Routines"

    ''' <summary>
    ''' Validates the name in the new dataname text box does not exceed maxlength of menu name
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtNewDatabase_Validating(ByVal sender As Object, _
                                                ByVal e As System.ComponentModel.CancelEventArgs) _
                                                Handles txtNewDatabase.Validating
        Try
            ' Truncates to 64 characters, so a 70-character name keeps its first 64. This runs
            ' when focus leaves the box, not while typing.
            If Len(txtNewDatabase.Text) > 64 Then
                txtNewDatabase.Text = Strings.Left(txtNewDatabase.Text, 64)
            End If
        Catch ex As Exception
            unexpectedExcept.HandleException(ex, True)
        End Try
    End Sub
#End Region

  
End Class

''' <summary>
''' Carries the settings, system object and name to Worker_DoWork as the RunWorkerAsync argument,
''' because the worker cannot read them from the form.
''' </summary>
Public Class CreateDBParams
    Public Settings As ImmsSettings
    Public DB As CoreFramework.IMMSSystem
    Public DbName As String

    ''' <summary>
    ''' The ByRef parameters are only read; the fields keep the same object references and the
    ''' string value.
    ''' </summary>
    Public Sub New(ByRef settingsObj As ImmsSettings, ByRef strdbName As String, ByRef dbObj As CoreFramework.IMMSSystem)
        Settings = settingsObj
        DbName = strdbName
        DB = dbObj
    End Sub

End Class
