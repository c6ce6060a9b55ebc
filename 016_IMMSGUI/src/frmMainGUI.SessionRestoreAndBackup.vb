' Routes events from the system object _Priam, the selected-object container, the restore,
' new-database and backup dialogs and the backup manager into status-bar updates, tree refreshes,
' database reloads and backups. Most handlers wrap their work in Try/Catch and pass failures to
' _exceptionHandler with True. UpdateStatusBar, BackupDatabaseToFile and InitializeDatabaseSession
' can be reached from other threads, so each checks InvokeRequired and re-enters itself on the UI
' thread through Invoke. The state they share is _settings, whose active database name and path
' are copied from _Priam.DatabasePath and saved to XML, plus _guiStatus and the busy cursor.
' Start-up runs from the Shown event: a short pause, RunStartupSequence, the start-up timer, then
' an optional /S argument that sends an exit-emulation command.
Option Strict On
Option Explicit On

Imports System.Threading
Imports GenericCommManager
Imports RenvaVio
Imports IMSCore.CoreFramework
Imports System.IO
Imports IMMSGUI.FenlazoGC
Imports SQLMOTools
Imports ValviRex.mdlDeclarations
Imports DraraRen
Imports System.Threading.Thread

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form


#Region "Declarations"

#End Region

#Region "Updated Methods"

    ''' <summary>
    ''' Forwards the system object's SaveDatabase event to SaveDatabase, so a failure during the
    ''' save is reported here instead of going back to whatever raised the event.
    ''' </summary>
    Private Sub RunAmmSafely(ByVal sender As Object) Handles _Priam.SaveDatabase
        Try
            Me.SaveDatabase()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ShowHelpManual()
        Try

            ' check out whether or not the IMMS help manual is present
            Dim helpPath As String = ApplicationFeaturesManager.StartupPath & Chr(92) & "IMMS 3 Help Manual" & ".pdf"

            ' helpPath is StartupPath, a backslash (Chr(92)) and the manual's file name; when no
            ' such file exists, only a warning box is shown and nothing is started.
            If System.IO.File.Exists(helpPath) = True Then
                Dim objAdobeLink As frmAdobeAcrobatLink
                Dim helpProcess As System.Diagnostics.Process
                Try
                    ' Process.Start opens the PDF through the shell's file association. It can
                    ' return Nothing when no new process is started, and it throws when no program
                    ' is associated, so both paths end in the same 400x150 link dialog, centred on
                    ' screen and modal to this form.
                    helpProcess = System.Diagnostics.Process.Start(helpPath)
                    If IsNothing(helpProcess) Then  'Help file will not open in Adobe
                        objAdobeLink = New frmAdobeAcrobatLink
                        With objAdobeLink
                            .Size = New System.Drawing.Size(400, 150)
                        End With
                        objAdobeLink.StartPosition = FormStartPosition.CenterScreen
                        objAdobeLink.ShowDialog(Me)
                    End If
                Catch ex As Exception 'Adobe is not present on computer
                    objAdobeLink = New frmAdobeAcrobatLink
                    With objAdobeLink
                        .Size = New System.Drawing.Size(400, 150)
                    End With
                    objAdobeLink.StartPosition = FormStartPosition.CenterScreen
                    objAdobeLink.ShowDialog(Me)
                End Try
            Else           'Help file could not be found
                ' The localized message gets two double-quote characters (Chr(34)) as its format
                ' arguments, so its text can quote the missing file's name.
                MessageBox.Show(String.Format(I18n.GetString("FRMG_THEHELP_972"), Chr(34), Chr(34)), I18n.GetString("FRMG_MISSING_906"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Menu entry point for the manual; ShowHelpManual already catches its own errors, so this
    ''' outer handler only sees failures from the call itself.
    ''' </summary>
    Private Sub OnHelpClicked(ByVal sender As Object, ByVal e As EventArgs) Handles mnuIMMSHelp.Click
        Try
            ''will open up the help file system
            Me.ShowHelpManual()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub OnHardwareClicked(ByVal sender As Object) Handles ctlSelectedObjectContainer1.ConfigureComPorts
        Try
            'show our hardware page
            Me.ShowHomeScreen()
            ' PerformClick raises the Hardware menu item's Click event, so the hardware page opens
            ' through that item's own handler, after the home screen has been shown.
            Me.mnuHardware.PerformClick()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Both controller-mode events rebuild whichever view is active: a full repopulate of the
    ''' programming control outside home mode, otherwise the home Gantt chart. Errors here are
    ''' swallowed without a report, while the similar handlers below pass them to _exceptionHandler.
    ''' </summary>
    Private Sub RefreshLeftTreeViews(ByVal sender As Object) Handles ctlSelectedObjectContainer1.ControllerModeChanged, ctlProgramHeader1.ControllerModeChanged
        Try
            If ltvLeftTree.HomeMode = False Then
                Me.CtlProgramming1.Populate(ctlProgramming.PopulateOptions_e.All)
            Else
                scrHome.SetupGannt()
            End If

        Catch
        End Try
    End Sub

    Private Sub RefreshLeftTreeViewsLogged(ByVal sender As Object) Handles ctlSelectedObjectContainer1.GlobalSeasonAdjustChanged
        Try
            If ltvLeftTree.HomeMode = False Then
                CtlProgramming1.Populate(ctlProgramming.PopulateOptions_e.All)
            Else
                scrHome.SetupGannt()
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SetGridViewHeight(ByVal sender As Object, ByVal GridViewHeight As Single) Handles ctlSelectedObjectContainer1.GroupBoxChanged

        Try
            Dim newDistance As Integer = CInt(SplitContainer1.Height - GridViewHeight)
            ' The splitter is placed so that the lower panel keeps the height the container asked
            ' for. Example: a height of 600 and a GridViewHeight of 150.4 give 449.6, which CInt
            ' rounds to 450. A distance outside the allowed range makes the setter throw, and that
            ' is reported.
            SplitContainer1.SplitterDistance = CInt(SplitContainer1.Height - GridViewHeight)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ExportSelectedController(ByVal sender As Object) Handles ctlSelectedObjectContainer1.SmartStackValueChanged
        Try
            ' A change to the smart-stack value runs controller emulation on whatever
            ' _selectedController currently holds.
            Me.RunControllerEmulation(_selectedController)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub RefreshLeftTreeViewOnEvent(ByVal sender As Object) Handles ctlSelectedObjectContainer1.StationDelayValueChanged
        Try
            If ltvLeftTree.HomeMode = False Then
                CtlProgramming1.Populate(ctlProgramming.PopulateOptions_e.All)

            Else
                scrHome.SetupGannt()
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SelectTreeNodeForController(ByVal sender As Object, ByRef newTreeNode As ControllerBase) Handles ctlSelectedObjectContainer1.RefreshTreeView
        Try
            ' The tree is given the current _Priam before SelectNode, so the lookup for
            ' newTreeNode runs against the live system. If no node ends up selected, EnsureVisible
            ' throws and the error is reported.
            ltvLeftTree.System_IMMS = _Priam
            ltvLeftTree.SelectNode(newTreeNode)

            ltvLeftTree.tvwMain.SelectedNode.EnsureVisible()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub RestoreDatabase()

        Try
            ' Any restore dialog still held is closed and disposed first, and errors while doing
            ' so are ignored, so a dialog that is already closed cannot stop the reload.
            If _frmRestore IsNot Nothing Then
                Try
                    _frmRestore.Close()
                    _frmRestore.Dispose()
                Catch ex As Exception

                End Try
            End If
            ' The name kept in settings is the database file name without folder or extension,
            ' e.g. D:\db\Site.mdf gives Site, while the full path is kept as ActiveDatabasePath.
            Dim dbName As String = System.IO.Path.GetFileNameWithoutExtension(_Priam.DatabasePath)
            _settings.ActiveDatabaseName = dbName
            _settings.ActiveDatabasePath = _Priam.DatabasePath
            Me.UpdateStatusBar(GuiStatus.Recovering)
            Me.SetWindowTitle(dbName)

            ' The settings XML is written only after RefreshAfterOpen returns; if that refresh
            ' throws, the new name and path are not saved and the Finally block still puts the
            ' status back to Initial.
            Me.RefreshAfterOpen()
            DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
            Me.RefreshSystemOnUiThread()
            Me.RefreshStatusView()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            Me.UpdateStatusBar(GuiStatus.Initial)
        End Try

    End Sub

    Private Sub OnEmptyBoolEvent(ByVal sender As Object, ByVal value As Boolean) Handles _frmRestore.WorkCompleted
        Try
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally

        End Try
    End Sub


    'database file name/path are held inside the IMMSSystem
    Private Sub CreateNewDatabase() Handles _frmNewDB.ReloadFromNewDB
        ' KillForm runs first, then settings are saved before LoadDatabase, so the stored active
        ' database already points at the new file even when loading it fails.
        Try
            CommunicationManager.KillForm(_frmNewDB)
            Dim dbName As String = System.IO.Path.GetFileNameWithoutExtension(_Priam.DatabasePath)
            _settings.ActiveDatabaseName = dbName
            _settings.ActiveDatabasePath = _Priam.DatabasePath
            Me.UpdateStatusBar(GuiStatus.Recovering)
            DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
            Me.LoadDatabase()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            Me.UpdateStatusBar(GuiStatus.Initial)
            ' Trash the frmNewDatabase to return resources.
            Try
                ' After KillForm the form is disposed here as well; the null check covers the case
                ' where the reference is already cleared, and its own Try keeps a dispose error
                ' from being lost in the outer Finally.
                If _frmNewDB IsNot Nothing Then
                    _frmNewDB.Dispose()
                End If
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Sub

    Private Sub OnNothingEvent(ByVal sender As Object, ByVal e As EventArgs) Handles _StartUpTmr.Tick
        Try
            ' The start-up timer ticks once.
            _StartUpTmr.Stop()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Waits a number of milliseconds. Up to 2000 it is one blocking Sleep with no message pumping.
    ''' Above that it sleeps in 250 ms steps and calls DoEvents after each one, so the window keeps
    ''' painting; a\250 drops the remainder, e.g. 3100 gives 12 steps, 3000 ms. Any exception is
    ''' ignored.
    ''' </summary>
    Private Sub PauseWithEvents(ByVal a As Long)
        Try
            If a <= 2000 Then
                System.Threading.Thread.Sleep(CInt(a))
            Else
                For i As Integer = 1 To CInt(a \ 250)
                    System.Threading.Thread.Sleep(250)
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If
        Catch
        End Try

    End Sub

    ''' <summary>The purpose of form_load for this form is to do only what is necessary to get the form onto the screen.</summary>
    ''' <remarks>
    ''' After that is completed the load form event is left so that other things may occur
    ''' The trick is getting all the code in the right order.
    ''' </remarks>
    Private Sub ProcessStartupArguments(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Dim arg As String
        Dim _Cmds As CommAction
        Try
            ' _initializedFlag makes the whole start-up sequence a one-time step, even if Shown is
            ' raised again.
            If Me._initializedFlag Then Exit Sub
            ' 250 is below the 2000 threshold, so this is a single 250 ms Sleep before
            ' RunStartupSequence.
            Me.PauseWithEvents(250)
            Me.RunStartupSequence()
            ' The start-up timer then selects the system node once the database is loaded.
            _StartUpTmr.Start()

            If My.Application.CommandLineArgs.Count > 0 Then
                For Each arg In My.Application.CommandLineArgs
                    ' The match is exact and case-sensitive: only "/S" sends the exit-emulation
                    ' command, and each occurrence on the command line sends it again.
                    If arg = "/S" Then
                        _Cmds = New CommAction
                        With _Cmds
                            .Action = CommActionType_e.ExitEmulationNormalMode
                            .DevRef = _Priam
                            .CmdData = "end"
                        End With
                        ' The start-up tick's system sync would replace this command before it
                        ' ends, and the exit check reads the active command.
                        _StartUpTmr.Stop()
                        ' The command is handed over by assigning it to ActiveCommand before
                        ' ExecuteCommCommand is called without arguments.
                        _Priam.ComMGR.ActiveCommand = _Cmds
                        _Priam.ComMGR.ExecuteCommCommand()
                    End If
                Next
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally

        End Try
    End Sub

    Private Sub InitializeDatabaseSession()
        Try
            If Me.InvokeRequired = True Then
                ' Re-enters on the UI thread through FinishCallback; the worker thread blocks in
                ' Invoke until the whole session setup has finished.
                Me.Invoke(New FinishCallback(AddressOf Me.InitializeDatabaseSession))
            Else

                ' When SQLServerConnectError is set, only the warning is shown; none of the login,
                ' backup or layout steps below run.
                If SQLServerConnectError = True Then
                    ' cant proceed
                    MessageBox.Show("Unable to to connect to SQL Server.  Please contact Fabrikam Technical support about setting proper SQL Server permissions and restarting the SQL Server services.  It is recommended that you close the application at this time.", "SQL Server Connect Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    Dim dbName As String = System.IO.Path.GetFileNameWithoutExtension(_settings.ActiveDatabaseName)
                    'set up connection string to match the user's choice of databases.. it is possible now that the user could re-enter the program and this database is not accessible now
                    If ApplicationFeaturesManager.IsSQLConnection() = False Then
                        ' A connection string is built only when none is active yet, from the
                        ' stored server name and the database name without extension.
                        ApplicationFeaturesManager.InitSQLConnectionString(ApplicationFeaturesManager.GetConnString(_settings.SQLServerName, dbName))
                    End If
                    mnuLogin.Text = I18n.GetString("FRMG_PASSWOR_961")
                    ' Order matters: the login manager is initialized, the login store is loaded
                    ' into it, and only then does SetAccessRights apply rights based on that data.
                    _loginManager.Initialize()
                    Dim loginHelper As New LoginHelperElf(_loginManager)
                    loginHelper.LoadLoginStore(_loginManager)
                    Me.SetAccessRights()

                    Try
                    Catch
                    End Try

                    ' BackupManager is created only when scheduled backups are enabled; assigning
                    ' it connects its PerformBackup event to OnPerformBackup, so with backups off
                    ' that handler is never called.
                    If _settings.EnableScheduledBackups = True Then BackupManager = New IMSCore.BackupManager(Me._Priam)

                    Try
                        ' Sets the splitter to 60% of the left panel's height, e.g. 500 gives 300;
                        ' a failure, such as a value outside the allowed range, is ignored.
                        SplitContainer1.SplitterDistance = CInt(pnlLeftClient.Height * 0.6)
                    Catch
                        'Comes out to 60% when it comes up
                    End Try

                    Try
                        ' These last steps have their own Try, so a failure while refreshing,
                        ' customizing the toolbar or selecting the system node is reported without
                        ' undoing the login and connection setup above.
                        Me.RefreshSystemOnUiThread()
                        Me._toolbarmgr.CustomizeMainToolbar(IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton)
                        Me.SelectSystemNode2()
                    Catch ex As Exception
                        _exceptionHandler.HandleException(ex, True)
                    End Try

                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally

        End Try
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub UpdateStatusBar(ByVal status As GuiStatus)
        Try
            If Me.InvokeRequired = True Then
                ' Invoke passes the array's items to the delegate as its arguments, so the
                ' one-element array carries status across to the UI thread.
                Dim args(0) As Object : args(0) = status
                Me.Invoke(New GuiStatusInvoker(AddressOf Me.UpdateStatusBar), args)
            Else

                ' _guiStatus stores the last status shown, and every status except Initial also
                ' sets the wait cursor.
                _guiStatus = status

                If status <> GuiStatus.Initial Then
                    Me.mSetCursor(Cursors.WaitCursor)
                Else
                    Me.mSetCursor(Cursors.Default)
                End If

                Try
                    Try ' * changed this so the InfoBox is in the "Ready" mode all the time
                        ' Each status sets the same text on the status bar's first panel and on
                        ' _statusProgress. Recovering shows the loading text, EnumBegin and
                        ' Initial both show Ready, and any value not listed shows its enum name
                        ' with the gear image. Resources that need ToBitmap are converted here;
                        ' the others are assigned as they are.
                        Select Case status
                            Case GuiStatus.BackingUp
                                _statusProgress.Image = My.Resources.BackingUpDatabase.ToBitmap
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_BACKING_900")
                                _statusProgress.Text = I18n.GetString("FRMG_BACKING_900")
                            Case GuiStatus.Communicating
                                _statusProgress.Image = My.Resources.Communicating.ToBitmap
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_COMMUNI_896")
                                _statusProgress.Text = I18n.GetString("FRMG_COMMUNI_896")
                            Case GuiStatus.Emulating
                                _statusProgress.Image = My.Resources.Emulating
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_EMULATI_891")
                                _statusProgress.Text = I18n.GetString("FRMG_EMULATI_891")
                            Case GuiStatus.EnumBegin
                                _statusProgress.Image = My.Resources.Ready
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_READY_890")
                                _statusProgress.Text = I18n.GetString("FRMG_READY_890")
                            Case GuiStatus.Initial
                                _statusProgress.Image = My.Resources.Ready
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_READY_890")
                                _statusProgress.Text = I18n.GetString("FRMG_READY_890")
                            Case GuiStatus.Loading
                                _statusProgress.Image = My.Resources.Gear
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_INITIAL_893")
                                _statusProgress.Text = I18n.GetString("FRMG_INITIAL_893")
                            Case GuiStatus.Recovering
                                _statusProgress.Image = My.Resources.RestoringDatabase.ToBitmap
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_LOADING_973")
                                _statusProgress.Text = I18n.GetString("FRMG_LOADING_973")
                            Case GuiStatus.Restoring
                                _statusProgress.Image = My.Resources.RestoringDatabase.ToBitmap
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_RESTORI_898")
                                _statusProgress.Text = I18n.GetString("FRMG_RESTORI_898")
                            Case GuiStatus.Save_Complete
                                _statusProgress.Image = My.Resources.Ready
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_SAVECOM_899")
                                _statusProgress.Text = I18n.GetString("FRMG_SAVECOM_899")
                            Case GuiStatus.Saving
                                _statusProgress.Image = My.Resources.SavingData.ToBitmap
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_SAVINGD_974")
                                _statusProgress.Text = I18n.GetString("FRMG_SAVINGD_974")
                            Case GuiStatus.Verifing
                                _statusProgress.Image = My.Resources.Gear
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_VERIFYI_975")
                                _statusProgress.Text = I18n.GetString("FRMG_VERIFYI_975")
                            Case GuiStatus.Generating
                                _statusProgress.Image = My.Resources.Gear
                                UltraStatusBar1.Panels(0).Text = I18n.GetString("FRMG_GENERAT_976")
                                _statusProgress.Text = I18n.GetString("FRMG_GENERAT_976")
                            Case Else
                                _statusProgress.Image = My.Resources.Gear
                                UltraStatusBar1.Panels(0).Text = status.ToString
                                _statusProgress.Text = status.ToString
                        End Select
                    Catch ex As Exception
                        _exceptionHandler.HandleException(ex, True)
                    End Try
                    ' Refresh repaints right away, so the new status appears even when the UI
                    ' thread goes straight on to long work, such as the database save in
                    ' BackupDatabaseToFile.
                    _statusProgress.Refresh()
                    UltraStatusBar1.Refresh()
                Catch ex As Exception
                    _exceptionHandler.HandleException(ex, True)
                Finally

                End Try

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub ProcessSyncItem(ByVal newItem As CustomSynchMGRItem)
        Try
            If Me.InvokeRequired = True Then
                Dim args(0) As Object : args(0) = newItem
                Me.Invoke(New SyncItemCallback(AddressOf Me.ProcessSyncItem), args)
            Else

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub OnPerformTask(ByVal sender As Object, ByRef newTreeNode As CustomSynchMGRItem) Handles CustomSyncManager.PerformTask
        Try

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally

        End Try

    End Sub

    Private Sub OnSplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        Try
            Dim disregard As Boolean = _initialized
            _initialized = False
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' _initialized is set to True while the splitter is being dragged and reset to False by
    ''' SplitterMoved once the move is done.
    ''' </summary>
    Private Sub OnSplitterMoving(ByVal sender As Object, ByVal e As SplitterCancelEventArgs) Handles SplitContainer1.SplitterMoving
        Try
            _initialized = True
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Backup/Restore"

    Private Sub OnCommStatusChange(ByVal sender As Object, ByVal e As GuiStatus) Handles _Priam.PostGUIStatus

        Try
            ' Status posted by the system object goes through UpdateStatusBar, which moves the
            ' call to the UI thread when it is raised elsewhere.
            Me.UpdateStatusBar(e)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub StartBackupStatus(ByVal sender As Object) Handles _frmBackup.BackupStarting
        Try
            ' The backup status is set through _Priam.SetGuiStatus, not by a direct
            ' UpdateStatusBar call.
            _Priam.SetGuiStatus(GuiStatus.BackingUp)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub FinishBackupDialog(ByVal sender As Object) Handles _frmBackup.WorkCompleted
        Dim archiveDb As Boolean
        Try
            '' After backups are completed, check if the program is to reload on completion.

            _Priam.SetGuiStatus(GuiStatus.Initial)
            ' ReloadDB and ArchiveDB are read before the dialog is disposed; the database is
            ' reloaded only when ReloadDB was True.
            Dim reloadDb As Boolean = _frmBackup.ReloadDB
            archiveDb = _frmBackup.ArchiveDB
            Try
                _frmBackup.Dispose()
            Catch
            End Try

            If reloadDb = True Then
                Me.LoadDatabase()
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Declared WithEvents so that OnBackupWorkerCompleted is attached to each new worker assigned
    ''' here; assigning a new worker detaches the handler from the previous one.
    ''' </summary>
    Private WithEvents _backupSlave As IMSCore.BackupDBBackgroundWorker

    ''' <summary>
    ''' Saves the live database with SaveSQLDB and, only when that returns True, deletes any
    ''' existing file at s and starts a background worker that writes the archive copy to s. The
    ''' status goes back to Initial only in OnBackupWorkerCompleted.
    ''' </summary>
    Private Sub BackupDatabaseToFile(ByVal s As String)
        Try
            ' check to see if we are being called from a different thread
            If Me.InvokeRequired = True Then
                Dim args(0) As Object : args(0) = s
                ' SaveDbInvoker carries the target path across to the UI thread, and the backup
                ' then runs from there.
                Me.Invoke(New SaveDbInvoker(AddressOf Me.BackupDatabaseToFile), args)
            Else

                'Update the GUI
                UpdateStatusBar(GuiStatus.BackingUp)

                ' The save comes first, so an earlier archive at s is deleted only once a fresh
                ' save has succeeded.
                Dim saved As Boolean = DatabaseFunctions.SaveSQLDB(_settings, _Priam)

                ' store results.. we dont run it if it fails.. dont kill that file b4 u need it
                If saved = True Then
                    ' delte the file that we save to the archive when it exists or else we will get an overwrite error
                    If File.Exists(s) Then
                        File.Delete(s)
                    End If
                    ' Make a copy into the archives
                    Me.UpdateStatusBar(GuiStatus.BackingUp)
                    ' The worker is given the system object, the target path and the database name
                    ' without extension. Its Start returns at once, and completion arrives through
                    ' WorkCompleted.
                    _backupSlave = New IMSCore.BackupDBBackgroundWorker(_Priam, s, System.IO.Path.GetFileNameWithoutExtension(_Priam.DatabasePath), 5, False)
                    _backupSlave.Start()
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub OnPerformBackup(ByVal sender As Object, ByVal path As String) Handles BackupManager.PerformBackup
        Try
            ' The path comes from the scheduled backup manager, and the event may arrive off the
            ' UI thread, which BackupDatabaseToFile handles itself.
            BackupDatabaseToFile(path)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub OnBackupWorkerCompleted(ByVal sender As Object) Handles _backupSlave.WorkCompleted
        Try
            '' After backups are completed, check if the program is to reload on completion.
            UpdateStatusBar(GuiStatus.Initial)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

End Class
