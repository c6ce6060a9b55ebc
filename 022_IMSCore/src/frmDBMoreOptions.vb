Imports System.IO
Imports L337Toolkit
Imports SQLMOTools
Imports GenericCommManager
Imports DraraRen.GlobalUtility

''' <summary>
''' Dialog listing the databases whose .mdf files sit in the active database's directory and that
''' also exist on the server. Any of them except the active one can be dropped or detached.
''' </summary>
Public Class frmDBMoreOptions
    Inherits System.Windows.Forms.Form

    ' Handles errors
    Private _ExceptionHandler As New UnexpectedExceptionHandler("frmDatabaseOptions")

    Private WithEvents _priam As CoreFramework.IMMSSystem

    Private WithEvents _smo As SQLSMOFramework

    ' Stores the name of the active database
    Private _activeDB As String

    ' Stores the user selected database name; the one to delete or detach
    Private _selectedName As String

    Private _settingsObj As ImmsSettings

    ' Stores the directory of the database files to delete or detach
    Private _dbFileDir As String

    ''' <summary>
    ''' Sets the active database.
    ''' </summary>
    ''' <value>A string containing the active database.</value>
    ''' <remarks></remarks>
    Property ActiveDB() As String
        Get
            Return _activeDB
        End Get
        Set(ByVal value As String)
            _activeDB = value
        End Set
    End Property

    Property SettingsObj() As ImmsSettings
        Get
            Return _settingsObj
        End Get
        Set(ByVal value As ImmsSettings)
            _settingsObj = value
        End Set
    End Property

    ''' <summary>
    ''' Initializes this form.  Database functions applies to the database file specified in the given settingsObj object.
    ''' Initializes list of detachable/deleteable databases based on files present in the directory of the given databasefile
    ''' </summary>
    ''' <param name="sys">Reference to primary IMMS system</param>
    ''' <param name="settingsObj">Reference to struct holding application settings</param>
    ''' <remarks></remarks>
    Public Sub Init(ByVal sys As CoreFramework.IMMSSystem, ByRef settingsObj As ImmsSettings)
        Try
            ' Set the active database and data source using the active database in settingsObj
            _activeDB = Path.GetFileNameWithoutExtension(settingsObj.ActiveDatabasePath)

            _priam = sys

            Dim dataSource As String = mdlApplicationFeatures.ApplicationFeaturesManager.DataSource

            _smo = New SQLSMOFramework(dataSource)

            _settingsObj = settingsObj

            ' The directory scanned for .mdf files is that of the active database, e.g.
            ' "D:\Data\Main.mdf" gives "D:\Data".
            _dbFileDir = Path.GetDirectoryName(settingsObj.ActiveDatabasePath)

            'Add database files to the tree view
            InitDatabaseList()
        Catch ex As Exception
            _ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the tree view with the databases whose files are in the database directory
    ''' </summary>
    ''' <remarks>
    ''' Only databases that exist on the server are listed; the active database is selected.
    ''' </remarks>
    Private Sub InitDatabaseList()
        Try
            tvwDBList.BeginUpdate()
            ' The list is rebuilt from scratch on every refresh after a drop or detach, so it must
            ' be cleared first or nodes would be duplicated.
            tvwDBList.Nodes.Clear()

            Dim databaseFiles() As String = Directory.GetFiles(_dbFileDir, "*.mdf")

            For Each databaseFile As String In databaseFiles
                ' The server database name is taken from the file name, e.g. "D:\Data\Sales.mdf"
                ' gives "Sales". Databases whose server name differs from their file name are not
                ' listed.
                Dim dbName = Path.GetFileNameWithoutExtension(databaseFile)

                ' Make sure the given database exists on the server
                ' (as a result of user may have deleted db directory from the file system)
                If _smo.DatabaseExists(dbName) Then
                    Dim newNode As TreeNode = New TreeNode(dbName)
                    tvwDBList.Nodes.Add(newNode)
                End If
            Next

            If tvwDBList.Nodes.Count > 0 Then
                'Select the active database
                For Each activeNode As TreeNode In tvwDBList.Nodes
                    ' Selecting the active node raises AfterSelect, which sets _selectedName to
                    ' the active database. Until the user picks another node, Delete and Detach
                    ' refuse to act.
                    If String.Compare(activeNode.Text, _activeDB, True) = 0 Then
                        tvwDBList.SelectedNode = activeNode
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            _ExceptionHandler.HandleException(ex, True)
        Finally
            tvwDBList.EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' Private function used to delete a database.  
    ''' Cannot delete the active database.
    ''' Triggers a prompt to ensure that the user is aware that the operation is permanent and not reversible.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            ' This check must stay ahead of the confirmation so the active database is never
            ' offered for dropping.
            If String.Compare(_selectedName, _activeDB, True) = 0 Then
                MessageBox.Show(I18n.GetString("FRMD_THEDATA_1913"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Button2 (No) is the default, so pressing Enter does not confirm a permanent
                ' drop.
                If MessageBox.Show(I18n.GetString("FRMD_AREYOUS_1914"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    If _smo.DropDB(_selectedName) Then
                        ' Refilling the list selects the active database again, so the next action
                        ' needs a fresh user selection.
                        InitDatabaseList()
                    Else
                        MessageBox.Show(I18n.GetString("FRMD_FAILEDT_1915"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            _ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Private function to monitor the changes in the list of databases.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub tvwdbList_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwDBList.AfterSelect
        Try
            ' AfterSelect is the only place _selectedName changes, whether the selection comes
            ' from the user or from InitDatabaseList.
            _selectedName = tvwDBList.SelectedNode.Text
        Catch ex As Exception
            _ExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Private function to detach a database.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Will prompt user that the operation is permanent.
    ''' Triggers a warning or alert if a user attempts to detach the active (user selected) database.
    ''' </remarks>
    Private Sub btnDetach_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetach.Click
        Try
            ' Check if user wants to detach the active database
            If String.Compare(_selectedName, _activeDB, True) = 0 Then
                MessageBox.Show(I18n.GetString("FRMD_THEDATA_1916"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Warn the user.
                If MessageBox.Show(I18n.GetString("FRMD_AREYOUS_1917"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' Code to detach
                    If _smo.DetachDB(_selectedName, False) Then
                        ' The list is refreshed only when the detach succeeded. On failure it
                        ' keeps the current nodes and selection.
                        InitDatabaseList()
                    Else
                        MessageBox.Show(I18n.GetString("FRMD_DETACHI_1918"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            _ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
