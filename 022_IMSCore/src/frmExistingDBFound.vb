' Dialog shown when a database with the chosen name already exists on the SQL server. It lets the
' user open that database, replace it, or create a new one under another name. Init must run
' before the form is shown: it stores the system and settings, preselects "open existing",
' proposes a new name and caches the server's database names. The Validating handler checks a
' typed name against that cache, and OK turns the checked radio button into OptionChosen. The
' caller then reads OptionChosen and NewDatabaseName. A background worker path hands off to
' SetMessage, which moves to the UI thread, applies the configured culture and closes the form;
' its completion stops the timer and clears the progress bar.
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Imports IMSCore.CoreFramework.DatabaseFunctions
Imports SqlmoTools

Public Class frmExistingDBFound
    Private WithEvents _priam As CoreFramework.IMMSSystem
    Private _settings As DraraRen.GlobalUtility.ImmsSettings
    Private WithEvents _worker As New System.ComponentModel.BackgroundWorker

    Private m_oldDBName As String
    ''' <summary>
    ''' Starts as Cancel, so closing through Cancel or the window's close box reports Cancel to the
    ''' caller.
    ''' </summary>
    Private m_option As ExistingDBFoundOptions = ExistingDBFoundOptions.Cancel
    Private _ueh As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("frmExistingDBFound")
    Private WithEvents _tmr As New Timer
    ''' <summary>
    ''' StringDictionary stores keys in lowercase, so lookups ignore case: "SALES" on the server
    ''' also blocks "sales".
    ''' </summary>
    Private _databases As New StringDictionary
    ''' <summary>
    ''' Written only by txtNewDatabase_Validating, which sets it to the trimmed name or to an empty
    ''' string.
    ''' </summary>
    Private m_newDBName As String

    Public Property OldDatabaseName() As String
        Set(ByVal value As String)
            m_oldDBName = value
        End Set
        Get
            Return m_oldDBName
        End Get
    End Property

    Public Property NewDatabaseName() As String
        Set(ByVal value As String)
            m_newDBName = value
        End Set
        Get
            Return m_newDBName
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Validation is run explicitly because Validating only fires when focus leaves the text
        ' box. If the user accepts the proposed name without ever entering the box,
        ' NewDatabaseName would otherwise never be set.
        If optSaveWithNewName.Checked Then
            Dim args As New System.ComponentModel.CancelEventArgs
            txtNewDatabase_Validating(txtNewDatabase, args)
            If args.Cancel Then
                txtNewDatabase.Focus()
                Exit Sub
            End If
        End If
        Try
            ' Close in the Finally block runs even if choosing the option throws. If no radio
            ' button were checked, OptionChosen would keep its earlier value; Init avoids that by
            ' checking optOpenExisting.
            DialogResult = DialogResult.OK
            If optSaveWithNewName.Checked Then
                OptionChosen = ExistingDBFoundOptions.CreateNewDB
            Else
                If optCopyOverExisting.Checked Then
                    OptionChosen = ExistingDBFoundOptions.ReplaceExisting
                End If
                If optOpenExisting.Checked Then
                    OptionChosen = ExistingDBFoundOptions.OpenExisting
                End If
            End If
        Catch ex As Exception
            _ueh.HandleException(ex, True)
        Finally
            Close()
        End Try
    End Sub

    Public Property OptionChosen() As ExistingDBFoundOptions
        Set(ByVal value As ExistingDBFoundOptions)
            m_option = value
        End Set
        Get
            Return m_option

        End Get
    End Property

    Private Delegate Sub SetMessageInvoker()

    ''' <summary>
    ''' Called from the worker's thread, InvokeRequired is true, so the method re-invokes itself
    ''' synchronously on the UI thread. Culture changes and Close therefore act on the UI thread
    ''' only.
    ''' </summary>
    Private Sub SetMessage()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetMessageInvoker(AddressOf SetMessage))
            Else
                ' The culture setting is compared case-insensitively with "usewindows"; any other
                ' value is taken as a culture name. Each assignment has its own Try, so a bad name
                ' for one does not stop the other or the Close.
                If String.Compare(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.Culture, "usewindows", True) <> 0 Then
                    Try
                        System.Threading.Thread.CurrentThread.CurrentUICulture = _
                             New System.Globalization.CultureInfo(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.Culture, False)
                    Catch ex As Exception
                        _ueh.HandleException(ex, True)
                    End Try
                    Try
                        System.Threading.Thread.CurrentThread.CurrentCulture = _
                             New System.Globalization.CultureInfo(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.Culture, False)
                    Catch ex As Exception
                        _ueh.HandleException(ex, True)
                    End Try
                End If
                Cursor = Cursors.Default
                Close()
            End If
        Catch ex As Exception
            _ueh.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread; its only work is passed to the UI thread through SetMessage.
    ''' </summary>
    Private Sub _worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _worker.DoWork
        Try

            SetMessage()

        Catch ex As Exception
            _ueh.HandleException(ex, True)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' settingsObj is passed ByRef but is only read and stored here. Any failure, such as the
    ''' server query, is reported and leaves the name cache as it was.
    ''' </summary>
    Public Sub Init(ByVal sys As CoreFramework.IMMSSystem, ByVal dbName As String, ByRef settingsObj As DraraRen.GlobalUtility.ImmsSettings)
        Try
            _priam = sys
            _settings = settingsObj
            optOpenExisting.Checked = True
            lblExistingValue.Text = dbName
            OldDatabaseName = dbName
            ' The proposed new name comes from a localized format string, with the existing name
            ' filling its first placeholder.
            Me.txtNewDatabase.Text = String.Format(GenericCommManager.I18n.GetString("FRME_0NEW_1927"), dbName)
            Dim existDbs As DataTable
            existDbs = GetDatabasesOnServer(_settings.SQLServerName)
            If existDbs.Rows.Count > 0 Then
                _databases = New StringDictionary
                ' Names are trimmed, and duplicates are skipped because StringDictionary.Add
                ' throws on a key it already has. With no rows, the empty dictionary from the
                ' field initializer stays, and only the name-format check limits new names.
                For Each _oRow As DataRow In existDbs.Rows
                    If Not _databases.ContainsKey(Trim(_oRow.Item("name"))) Then
                        _databases.Add(Trim(_oRow.Item("name")), Trim(_oRow.Item("name")))
                    End If
                Next
            End If
        Catch ex As Exception
            _ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtNewDatabase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNewDatabase.KeyDown
        Try
            Select Case e.KeyCode
                ' Editing and navigation keys pass through. Space is marked handled here, but the
                ' typed character itself is dropped in KeyPress.
                Case Keys.Back, Keys.Delete, Keys.Tab, Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    e.Handled = False
                Case Keys.Space
                    e.Handled = True
            End Select
        Catch ex As Exception
            _ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtNewDatabase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNewDatabase.KeyPress
        Try
            ' Chr(32) is the space character; swallowing it keeps typed spaces out of the new
            ' name.
            If e.KeyChar = Chr(32) Then
                e.Handled = True
            End If
        Catch ex As Exception
            _ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub _worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _worker.RunWorkerCompleted
        Try
            ' Stops the timer and resets the progress bar once DoWork has finished, whether it
            ' succeeded or failed.
            _tmr.Stop()
            CtlProgressBar1.Percentage = 0
            CtlProgressBar1.Message = ""
        Catch ex As Exception
            _ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtNewDatabase_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtNewDatabase.Validating
        Try
            ' The duplicate check runs first and exits before any assignment, so a rejected name
            ' leaves NewDatabaseName unchanged. For example, " Sales " is trimmed to "Sales" and
            ' matches a cached "sales".
            If _databases.ContainsKey(Trim(txtNewDatabase.Text)) Then
                MessageBox.Show(GenericCommManager.I18n.GetString("FRME_PLEASEE_1928"), GenericCommManager.I18n.GetString("FRME_NEWDATA_1929"), MessageBoxButtons.OK)
                e.Cancel = True
                Exit Sub
            End If
            If Not CoreFramework.DatabaseFunctions.IsDatabaseNameValid(Trim(txtNewDatabase.Text)) Then
                e.Cancel = True
                NewDatabaseName = ""
            ElseIf Len(Trim(Me.txtNewDatabase.Text)) > 0 Then
                NewDatabaseName = Trim$(Me.txtNewDatabase.Text)
                e.Cancel = False
            Else
                ' A blank name that passes IsDatabaseNameValid is accepted with NewDatabaseName
                ' set to an empty string.
                e.Cancel = False
                NewDatabaseName = ""
            End If
        Catch ex As Exception
            _ueh.HandleException(ex, True)
        End Try

    End Sub

    Private Sub optSaveWithNewName_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles optSaveWithNewName.CheckedChanged
        Try
            ' The new-name controls are visible only for this option; the two handlers below hide
            ' them when their option is selected.
            If optSaveWithNewName.Checked Then
                lblNewDB.Visible = True
                txtNewDatabase.Visible = True
            Else
                lblNewDB.Visible = False
                txtNewDatabase.Visible = False
            End If

        Catch ex As Exception
            _ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub optOpenExisting_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optOpenExisting.CheckedChanged
        If optOpenExisting.Checked Then
            lblNewDB.Visible = False
            txtNewDatabase.Visible = False
        End If
    End Sub

    Private Sub optCopyOverExisting_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optCopyOverExisting.CheckedChanged
        If optCopyOverExisting.Checked Then
            lblNewDB.Visible = False
            txtNewDatabase.Visible = False
        End If

    End Sub

    Public Sub New()
        InitializeComponent()
        ' Set after InitializeComponent so it overrides the designer's start position.
        StartPosition = FormStartPosition.CenterScreen

    End Sub
End Class
