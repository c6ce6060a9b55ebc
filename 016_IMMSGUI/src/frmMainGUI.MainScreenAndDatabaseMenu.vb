' Builds the main window at startup and runs the File-menu database commands: backup, restore, new
' database, more options, archival and saving. LoadMainScreen connects the navigation object to
' the home, programming, overview and analysis screens, adds menu items whose click handlers are
' defined below, and then navigates to the first screen. The database handlers share the form
' fields _Priam and _settings, and several call DatabaseFunctions.SaveSQLDB to store the current
' data before opening a backup, restore or new-database form. Exceptions raised in these methods
' are caught and passed to _exceptionHandler.HandleException.
Imports GenericCommManager

Partial Class frmMainGUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up screens, menus, toolbars and layout in a fixed order; the navigation references and
    ''' menu items must exist before the NavTo call near the end, which shows the first screen.
    ''' </summary>
    Private Sub LoadMainScreen()
        Try
            ApplyLocalizedText()
            ApplyTabAppearance()

            ' CreateDirectory runs only when the SupportRequests folder is missing under the
            ' common application data folder.
            If Not IO.Directory.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\SupportRequests") Then
                IO.Directory.CreateDirectory(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\SupportRequests")
            End If

            scrHome.SystemObject = _Priam

            ' Gives the navigation object a reference to each top-level screen, so that NavTo can
            ' later switch between them.
            With _navMaster
                .hScreen = scrHome
                .sysProgScreen = tabSystemProgramming
                .siteProgScreen = tabSiteProgramming
                .ctrlProgScreen = tabControllerProgramming
                .overviewScreen = ovwOverview
                .Analysis = anaAnalysis
                ' The padding change has its own empty Catch, so a failure here does not abort the
                ' rest of the setup in the outer Try.
                Try
                    .hScreen.Padding = New Padding(0, 0, 6, 0)
                Catch ex As Exception
                End Try
            End With

            pnlBorderRight.BackColor = Color.Blue
            pnlBorderLeft.BackColor = Color.Blue
            pnlBorderTop.BackColor = Color.Blue
            pnlBorderBottom.BackColor = Color.Blue
            _smartMenu = New IMMSSmartMenu(tlbMain.Font)
            pnlLegacyControllerSensors.BorderStyle = BorderStyle.None
            Me.UltraToolbarsManager1.ToolbarSettings.AllowHiding = Infragistics.Win.DefaultableBoolean.[True]
            Me.UltraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[True]
            ' ToolbarMGR is created only after the toolbar manager has been set to allow hiding
            ' and customizing; it also receives _overviewFilters.
            _toolbarmgr = New ToolbarMGR(Me.tlbMain, Me.UltraToolbarsManager1, _overviewFilters)

            ' The screen manager starts with a cleared history that holds only the home button
            ' entry.
            _screenManager = New ScreenMGR()
            _screenManager.Clear()
            _screenManager.Add(IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton)

            Me.mnuOpenFromFile.Text = I18n.GetString("FRMG_OPENSQL_2032")


            ' The Open-from-Access item is inserted directly after mnuOpenFromFile in the first
            ' top-level menu; because the test is index > 0, nothing is added when mnuOpenFromFile
            ' is missing (-1) or is the first entry (0).
            Dim menuItemopenfromACC As New MenuItem(I18n.GetString("FRMG_OPENACC_2033"), AddressOf OnOpenAccessClick)
            Dim index As Integer = Me.Menu.MenuItems(0).MenuItems.IndexOf(Me.mnuOpenFromFile)
            If index > 0 Then
                Me.Menu.MenuItems(0).MenuItems.Add(index + 1, menuItemopenfromACC)
            End If


            Dim supportrequestsMenuitem As New MenuItem(I18n.GetString("FRMG_SUPPORT_907"), AddressOf ShowSupportFilesDialog)
            mnuHelp.MenuItems.Add(supportrequestsMenuitem)

            ' When ET is enabled, an owner-drawn help item with a bitmap is inserted just before
            ' the website item; the DrawItem and MeasureItem handlers render it instead of the
            ' default menu drawing.
            If ApplicationFeaturesManager.ETEnabled Then
                Dim ietHelp As New IMSCore.CoreFramework.ExtendedMenuItem(I18n.GetString("FRMG_IMMSETH_908"), AddressOf ShowHelpFile)
                ietHelp.Bitmap = My.Resources.ETHelp.ToBitmap()
                ietHelp.OwnerDraw = True
                AddHandler ietHelp.DrawItem, AddressOf DrawExtendedMenuItem
                AddHandler ietHelp.MeasureItem, AddressOf MeasureExtendedMenuItem
                index = mnuHelp.MenuItems.IndexOf(mnuFenlazoWebsite)
                mnuHelp.MenuItems.Add(index, ietHelp)
            End If

            Dim gototsproHelp As New MenuItem(I18n.GetString("FRMG_GOTODATA_2331"), AddressOf OpenDataFolder)

            mnuHelp.MenuItems.Add(gototsproHelp)

            ' Builds the Databases submenu with five items: backup, restore, new, other options
            ' and archive. It is added only when mnuSaveAs is found (index >= 0).
            Dim menuItemDatabases As New MenuItem(I18n.GetString("FRMG_DATABAS_909"), AddressOf OnDatabaseClick)

            index = Me.Menu.MenuItems(0).MenuItems.IndexOf(Me.mnuSaveAs)

            If index >= 0 Then
                Dim mi As MenuItem
                mi = New MenuItem(I18n.GetString("FRMG_CREATEB_910"), AddressOf OnBackupDatabaseClick)
                menuItemDatabases.MenuItems.Add(mi)
                mi = New MenuItem(I18n.GetString("FRMG_RESTORE_978"), AddressOf OnRestoreClick)
                menuItemDatabases.MenuItems.Add(mi)
                mi = New MenuItem(I18n.GetString("FRMN_NEWDATA_1935"), AddressOf OnNewDatabaseClick)
                menuItemDatabases.MenuItems.Add(mi)

                mi = New MenuItem(I18n.GetString("FRMG_OTHEROP_911"), AddressOf OnMoreOptionsClick)
                menuItemDatabases.MenuItems.Add(mi)
                mi = New MenuItem(I18n.GetString("FRMG_ARCHDAT_2166"), AddressOf OnArchiveClick)
                menuItemDatabases.MenuItems.Add(mi)
                ' MenuItems.Add(index, item) returns the position the item landed at, and that
                ' position places the separator just after it; e.g. with mnuSaveAs at 4, Databases
                ' goes to 5 and the separator to 6.
                index = Me.Menu.MenuItems(0).MenuItems.Add(index + 1, menuItemDatabases)

                mi = New MenuItem("-")
                Me.Menu.MenuItems(0).MenuItems.Add(index + 1, mi)

            End If


            Me.mnuFlowHistory.Text = I18n.GetString("FRMC_ACCFLOW_2337")

            SplitContainer1.Panel1MinSize = 100
            ' The lower panel needs at least 300 pixels when graphics are enabled and 175
            ' otherwise; IIf returns an Object that is converted implicitly to Integer.
            SplitContainer1.Panel2MinSize = IIf(ApplicationFeaturesManager.GraphicsEnabled, 300, 175)
            CtlProgramming1.Dock = DockStyle.Fill
            ' The programming control starts hidden, while the custom manuals control is shown and
            ' fills its area.
            SetProgrammingVisible(False)
            CtlcustomManuals1.Visible = True
            CtlcustomManuals1.Location = New Point(0, 0)
            CtlcustomManuals1.Dock = DockStyle.Fill

            UltraStatusBar1.Height = 28


            ' Keys are set by tab position, so each of these tab controls must already hold at
            ' least two tabs; otherwise the index error goes to the outer Catch and the remaining
            ' setup is skipped.
            tabSystemProgramming.Tabs(0).Key = "NonWaterWindows"
            tabSystemProgramming.Tabs(1).Key = "SystemHardware"
            tabSiteProgramming.Tabs(0).Key = "NonWaterWindows"
            tabSiteProgramming.Tabs(1).Key = "SiteHardware"

            ' Map tabs are added before the first NavTo(0, ...) call; a failure in either is
            ' handled here, so the Reports folder step below still runs.
            Try
                If ApplicationFeaturesManager.GraphicsEnabled Then
                    AddControllerMapTabs()
                End If
                _navMaster.NavTo(0, _commandType, _Priam, Nothing)
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try

            Try
                ' Ensures the Reports folder exists under the common application data folder;
                ' errors are handled separately from the navigation block above.
                If Not IO.Directory.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports") Then
                    IO.Directory.CreateDirectory(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Reports")
                End If
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Adds a map tab to each of the three programming tab controls, with the same localized
    ''' caption and distinct keys, and moves each to visible index 1, the second position. It then
    ''' asks the home screen to add its own map tab and makes the map container fill its parent.
    ''' </summary>
    Private Sub AddControllerMapTabs()
        Try
            _firstTab = tabControllerProgramming.Tabs.Add("Controller Map View", I18n.GetString("FRMG_CTLRMAP_2190"))
            ' VisibleIndex is set only if Tabs.Add returned a tab.
            If Not (_firstTab Is Nothing) Then
                _firstTab.VisibleIndex = 1
            End If

            _secondTab = tabSiteProgramming.Tabs.Add("Site Map View", I18n.GetString("FRMG_CTLRMAP_2190"))
            If Not (_secondTab Is Nothing) Then
                _secondTab.VisibleIndex = 1
            End If

            _thirdTab = tabSystemProgramming.Tabs.Add("System Map View", I18n.GetString("FRMG_CTLRMAP_2190"))
            If Not (_thirdTab Is Nothing) Then
                _thirdTab.VisibleIndex = 1
            End If

            scrHome.AddMapTab()

            If Me.ctlMapContainer1.Dock <> DockStyle.Fill Then
                Me.ctlMapContainer1.Dock = DockStyle.Fill
            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Forwards to SelectAccessDatabase; any exception goes to the shared handler.
    ''' </summary>
    Private Sub OnOpenAccessClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            SelectAccessDatabase()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Proposes a file name made of the weekday name, the active database and "_SQL.bak"; e.g. on a
    ''' Monday with active database "Site1" it is "Monday_Site1_SQL.bak", so the same name comes up
    ''' again on that weekday each week. The current data is saved with SaveSQLDB first, and the
    ''' backup form opens only if that save succeeds.
    ''' </summary>
    Private Sub OnBackupDatabaseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim saveFile As New SaveFileDialog
        Try
            _frmBackup = New IMSCore.frmBackupDB()


            saveFile.InitialDirectory = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak"
            saveFile.Filter = "sql bak files (*.bak)|*.bak|All files (*.*)|*.*"

            Dim activeDBInFile As String = ApplicationFeaturesManager.ActiveDatabase
            Dim s As String = Format(Now, "dddd") & "_" & activeDBInFile & "_SQL.bak"
            saveFile.FileName = s

            If saveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then

                If IMSCore.CoreFramework.DatabaseFunctions.SaveSQLDB(_settings, _Priam) Then
                    Dim bakFileName As String = saveFile.FileName
                    ' Any existing file at the chosen path is deleted before the backup form
                    ' starts, so the backup form receives a path with no file at it.
                    If System.IO.File.Exists(saveFile.FileName) Then
                        System.IO.File.Delete(saveFile.FileName)
                    End If

                    ' The form is shown modelessly and kept in _frmBackup, so it stays open after
                    ' this handler returns; only the SaveFileDialog is disposed in Finally.
                    _frmBackup.Init(_Priam, bakFileName, activeDBInFile, 2, False, False)

                    _frmBackup.StartPosition = FormStartPosition.CenterScreen
                    _frmBackup.TopMost = True
                    _frmBackup.Show()
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            Try
                If Not (saveFile Is Nothing) Then
                    saveFile.Dispose()
                End If
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Sub

    Private Sub OnDatabaseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Try
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Backs up to Data\Bak\&lt;active database&gt;_PostArchival_&lt;yyyy-MM-dd&gt;.bak. The two
    ''' Boolean parameters are passed unchanged as the last two Init arguments, where the manual
    ''' backup passes False, False, and mode 5 is used instead of 2.
    ''' </summary>
    Private Sub PerformPostArchivalBackup(ByVal eventSender As System.Boolean, ByVal eventArgs As System.Boolean)
        Try

            Dim dateformat As String = "yyyy-MM-dd"
            Dim activeDBInFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak\" & ApplicationFeaturesManager.ActiveDatabase & "_PostArchival_" & Format(Now, dateformat) & ".bak"


            ' The form is reused unless it is Nothing or disposed, because Show on a disposed form
            ' throws ObjectDisposedException.
            If Me._frmBackup Is Nothing OrElse Me._frmBackup.IsDisposed Then
                _frmBackup = New IMSCore.frmBackupDB()
            End If
            _frmBackup.Init(_Priam, activeDBInFile, ApplicationFeaturesManager.ActiveDatabase, 5, eventSender, eventArgs)


            _frmBackup.StartPosition = FormStartPosition.CenterScreen
            _frmBackup.Show()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Runs when sysSystemInfo raises SaveCustomSyncMGRXML, possibly on a worker thread, so the
    ''' call is marshalled to the UI thread through Invoke with the same argument. The archival
    ''' dialog is modal, DoArchivalCheck runs only after it closes, and the dialog is disposed in
    ''' Finally even when the check throws.
    ''' </summary>
    Private Sub ShowDatabaseArchival(ByVal eventSender As System.Boolean) Handles sysSystemInfo.SaveCustomSyncMGRXML
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New CheckBackCallback(AddressOf ShowDatabaseArchival), New Object() {eventSender})
            Else
                Dim _frmArchival As IMSCore.frmDataBaseArchival = New IMSCore.frmDataBaseArchival(_Priam)
                Try
                    _frmArchival.StartPosition = FormStartPosition.CenterParent
                    _frmArchival.ShowDialog()
                    _DatabaseArchivalMGR.DoArchivalCheck()
                Finally
                    If Not (_frmArchival Is Nothing) Then
                        _frmArchival.Dispose()
                    End If
                End Try
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    Private Sub OnTextEvent(ByVal eventSender As System.String)
        Try
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Called from the menu on the UI thread, so ShowDatabaseArchival takes its non-Invoke branch
    ''' directly.
    ''' </summary>
    Private Sub OnArchiveClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Try
            ShowDatabaseArchival(True)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Opens the options dialog modally with the shared _Priam and _settings, then disposes it once
    ''' the dialog closes.
    ''' </summary>
    Private Sub OnMoreOptionsClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            _frmDBOptions = New IMSCore.frmDBMoreOptions()
            _frmDBOptions.Init(_Priam, _settings)
            _frmDBOptions.StartPosition = FormStartPosition.CenterScreen
            _frmDBOptions.ShowDialog()
            _frmDBOptions.Dispose()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the current data first, ignoring whether SaveSQLDB succeeded, then shows the
    ''' new-database form modelessly; DoEvents lets the new window paint and take focus before the
    ''' handler returns. The form is not disposed here because it stays open.
    ''' </summary>
    Private Sub OnNewDatabaseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            _frmNewDB = New IMSCore.frmNewDatabase()

            IMSCore.CoreFramework.DatabaseFunctions.SaveSQLDB(_settings, _Priam)

            _frmNewDB.Init(_Priam, _settings)
            _frmNewDB.StartPosition = FormStartPosition.CenterScreen
            _frmNewDB.Show()
            _frmNewDB.SetFocus()
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Created again on each restore and disposed in OnRestoreClick's Finally block.
    ''' </summary>
    Private WithEvents RestoreFileDialog As OpenFileDialog

    ''' <summary>
    ''' Restore sequence: confirm with the user, pick a .bak file, save the current data, read the
    ''' file list stored in the backup, take the database name from it, then choose the restore path
    ''' based on whether that database already exists on the SQL Server.
    ''' </summary>
    Private Sub OnRestoreClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Try

            Dim result As DialogResult = MessageBox.Show(I18n.GetString("FRMG_AREYOUS_912"), I18n.GetString("FRMG_RESTORE_913"), MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If result <> System.Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            _frmRestore = New IMSCore.frmRestoreDB()

            RestoreFileDialog = New OpenFileDialog

            RestoreFileDialog.InitialDirectory = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak"
            RestoreFileDialog.Filter = "sql bak files (*.bak)|*.bak|All files (*.*)|*.*"

            _restoreHandler = AddressOf RestoreDatabase
            If RestoreFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                IMSCore.CoreFramework.DatabaseFunctions.SaveSQLDB(_settings, _Priam)
                Dim activeDBInFile As String = RestoreFileDialog.FileName

                Dim dbCreator As New IMSCore.DBCreation(ApplicationFeaturesManager.CurrentConnectionString)
                ' RestoreFileList returns one row per file in the backup; the loop takes the first
                ' row as the data file and the second as the log, and ignores any further rows.
                ' For example, a first PhysicalName ending in "Site1.mdf" gives databaseName
                ' "Site1". With only one row, the log physical name stays equal to the data
                ' file's.
                Dim dt As DataTable = IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.RestoreFileList(activeDBInFile, SqlServerName)

                Dim ctr As Integer = 0
                Dim databaseName As String = ""
                Dim logicalNameDB As String = ""
                Dim logicalNameLog As String = ""
                Dim physicalNameLog As String = ""
                Dim physicalNameDB As String = ""

                For Each dr As DataRow In dt.Rows
                    If ctr = 0 Then
                        logicalNameDB = dr("LogicalName")
                        physicalNameDB = dr("PhysicalName")
                        physicalNameLog = physicalNameDB
                        databaseName = System.IO.Path.GetFileNameWithoutExtension(physicalNameDB)

                    ElseIf ctr = 1 Then
                        logicalNameLog = dr("LogicalName")
                        physicalNameLog = dr("PhysicalName")
                    End If
                    ctr += 1
                Next

                ' With no rows, databaseName stays empty and nothing is restored; DoEvents and the
                ' Finally cleanup still run.
                If Len(databaseName) > 0 Then

                    ' Any existence result other than the three handled below does nothing.
                    Select Case dbCreator.DoesSQLDBExist(databaseName, SqlServerName)
                        Case SQLMOTools.SMODeclarations.DBExistsEnum.DoesNotExist
                            ' If NotExistSQL then the MDF/LDF is not there, so the database is created before the restore
                            Dim dataFolder As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data"
                            ' The wait cursor is set only in this branch; Finally restores the
                            ' default cursor and status bar on every exit, including the early
                            ' Exit Sub when the user answers No.
                            Me.Cursor = Cursors.WaitCursor
                            UpdateStatusBar(GuiStatus.RestoringDatabase)
                            ' The empty database is created in the Data folder first; if CreateDB
                            ' returns False, no restore is attempted.
                            If dbCreator.CreateDB(dataFolder, databaseName) Then
                                _frmRestore.Init(_Priam, _settings, activeDBInFile, 2)
                                _frmRestore.StartPosition = FormStartPosition.CenterScreen
                                _frmRestore.ShowDialog()
                                If _frmRestore.RestoreSucceeded Then
                                    'Force Update of the Application Settings
                                    IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
                                    LoadDatabase()
                                End If
                            End If

                        Case SQLMOTools.SMODeclarations.DBExistsEnum.DataFileExist
                            ' This scenario exists in the case a user deletes the db from file system or moves the db.
                            ' Attach the db first
                            If IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.AttachDB(databaseName, _settings.SQLServerName) Then
                                UpdateStatusBar(GuiStatus.RestoringDatabase)

                                _frmRestore.Init(_Priam, _settings, activeDBInFile, 2)
                                _frmRestore.StartPosition = FormStartPosition.CenterScreen
                                _frmRestore.ShowDialog()
                                If _frmRestore.RestoreSucceeded Then
                                    'Force Update of the Application Settings
                                    IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
                                    LoadDatabase()
                                    _Priam.ResetSyncFlags()

                                End If
                            End If

                        ' The database already exists, so the restore runs directly over it.
                        Case SQLMOTools.SMODeclarations.DBExistsEnum.Exists
                            'If we reach the case here then the SQL database is good in the file system
                            'and we simply have to restore it
                            UpdateStatusBar(GuiStatus.RestoringDatabase)
                            _frmRestore.Init(_Priam, _settings, activeDBInFile, 2)

                            _frmRestore.StartPosition = FormStartPosition.CenterScreen
                            _frmRestore.ShowDialog()
                            ' SaveSettingsXML and LoadDatabase run only when the restore form
                            ' reports success, so a failed or cancelled restore leaves the loaded
                            ' data unchanged.
                            If _frmRestore.RestoreSucceeded Then
                                'Force Update of the Application Settings
                                IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
                                LoadDatabase()
                            End If

                    End Select

                End If
                ' Lets queued window messages run before Finally resets the cursor and status bar.
                System.Windows.Forms.Application.DoEvents()
            End If

            Exit Sub
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            ' Runs on every exit path; _frmRestore may still hold a form from an earlier call, and
            ' disposing an already disposed form again has no effect.
            Me.Cursor = Cursors.Default
            UpdateStatusBar(GuiStatus.Fresh)
            Try
                If Not (_frmRestore Is Nothing) Then
                    _frmRestore.Dispose()
                End If
                If Not (RestoreFileDialog Is Nothing) Then
                    RestoreFileDialog.Dispose()
                End If

            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End Try


    End Sub


    ''' <summary>
    ''' Saves the data to the SQL database.
    ''' </summary>
    Private Function SaveDatabase() As Boolean
        ' When called from another thread, the method calls itself on the UI thread through Invoke
        ' and converts the returned Object with CBool. It returns SaveSQLDB's result, or False
        ' after an exception.
        Try

            If Me.InvokeRequired Then
                Return CBool(Me.Invoke(New ValidateCallback(AddressOf SaveDatabase)))
            End If

            If IMSCore.CoreFramework.DatabaseFunctions.SaveSQLDB(_settings, _Priam) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' With eventSender True, the user picks a new .mdb path; the current file is copied there,
    ''' SaveSystem writes the data into it, and the settings, _Priam path and window title are
    ''' switched to it. With False, the data is saved into the current path. The result stays False
    ''' when the dialog is cancelled.
    ''' </summary>
    Private Function SaveAsAccessDatabase(Optional ByVal eventSender As Boolean = False) As Boolean

        Dim sFD As New SaveFileDialog

        Try

            _secondaryDataAccess = New IMSCore.IMMSDataAccess.IMMSAccessDatabaseConnector()

            'new option to be able to save as MDB Access db from SQL Server db.
            If eventSender Then

                sFD.InitialDirectory = _Priam.DatabasePath
                sFD.FileName = _Priam.DatabasePath
                sFD.OverwritePrompt = True
                sFD.AddExtension = True
                ' The default extension comes from a localized resource string instead of a fixed
                ' literal.
                sFD.DefaultExt = I18n.GetString("FRMG_MDB_914")

                If sFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Try
                        Dim newFileName As String = sFD.FileName
                        ' The comparison ignores case, so a path that differs only in case counts
                        ' as the same file and no copy is made; File.Copy onto the same file would
                        ' throw IOException.
                        If String.Compare(newFileName, _Priam.DatabasePath, True) <> 0 Then
                            System.IO.File.Copy(_Priam.DatabasePath, newFileName, True)
                        End If
                        If SaveSystem(_secondaryDataAccess, newFileName) Then
                            Dim fileInfo As New System.IO.FileInfo(newFileName)
                            _settings.ActiveDatabaseName = fileInfo.Name
                            _settings.ActiveDatabasePath = newFileName
                            _Priam.DatabasePath = newFileName
                            Dim appName As String = GetApplicationVersion()
                            SetWindowTitle(appName & ": " & _Priam.DatabasePath)
                            SaveAsAccessDatabase = True
                        Else
                            ' Returning here skips SaveSettingsXML, so settings are not written
                            ' when SaveSystem fails on the new file.
                            Return False
                        End If
                    Catch ex As Exception
                        _exceptionHandler.HandleException(ex, True)
                        Return False
                    End Try
                End If
            Else
                If SaveSystem(_secondaryDataAccess, _Priam.DatabasePath) Then
                    SaveAsAccessDatabase = True
                Else
                    SaveAsAccessDatabase = False
                End If
            End If
            ' Runs after either branch, including a cancelled dialog, unless an earlier Return has
            ' already left the method.
            IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)

            Exit Function

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
            Return False
        Finally
            Try
                ' The dialog is disposed in Finally, even when the method leaves through Return or
                ' after an exception.
                If Not (sFD Is Nothing) Then sFD.Dispose()
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End Try

    End Function

End Class
