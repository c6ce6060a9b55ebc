' Opens, saves and attaches system databases for the main form, for SQL Server .mdf files and
' Access .mdb files. The menu handlers choose between the SQL save and the Access save from the
' active path's extension or the connection type, and then go to the file pickers.
' SelectDatabaseFile and SelectAccessDatabase record the chosen file in _settings and
' _Priam.DatabasePath and call LoadDatabase. OpenDatabaseFile routes by extension to
' OpenSqlDatabaseFile or OpenSystem. Those methods, and OpenSQLDB, load into _Priam while
' LoadStatusManager.IsLoading is True, then call RefreshAfterOpen. RefreshAfterOpen rewires the
' emulators, replaces the communication manager and loads the maps, so it must come after the
' load.
Imports DraraRen.GlobalUtility
Imports IMMSGUI.SharedGUI.SharedGUIFunctions
Imports DraraRenControls
Imports System.IO
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports System.Data.SqlClient
Imports IMSCore.IMMSDataAccess
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports IMSCore.CoreFramework.DatabaseFunctions
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports IMSCore.IMMSDelegates
Imports IMMSACCComm
Imports IMMSGUI.SharedGUI.RunGUI
Imports IMSCore.IMMSInterfaces
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports IMMSGUI.Tagger
Imports System.Xml.Serialization
Imports SQLMOTools
Imports ITranslation
Imports SplashLib
Imports GenericCommManager.mdlDeclarations

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form
    Implements ValviRex.mdlDeclarations.ITimerOwner
    Implements IMainForm

#Region "Form Data Variables"

#End Region

#Region "Application Entry Code"

#Region "Form Event Code"


    ''' <summary>
    ''' Handles the Save menu. Only the active database path's extension picks the SQL save or the
    ''' Access save. Any exception goes to the shared handler with its second argument True.
    ''' </summary>
    Private Sub SaveActiveDatabase(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            ' Case-insensitive compare, so ".MDF" also takes the SQL save; any other extension,
            ' including an empty path, falls to SaveAsAccessDatabase(False).
            If String.Compare(System.IO.Path.GetExtension(_settings.ActiveDatabasePath), ".mdf", True) = 0 Then
                SaveSQLDB(_settings, _Priam)
            Else
                SaveAsAccessDatabase(False)
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' The click event handler for mnuOpenFromFile
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ConfirmAndSaveDatabase(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpenFromFile.Click

        ' Offers to save pending changes and then opens the database picker through
        ' SelectDatabaseFile.
        Try

            ' On a SQL connection the question is asked only when _Priam.DataStatus is
            ' FileSaveNeeded. Any other status goes straight to the picker.
            If ApplicationFeaturesManager.IsSQLConnection Then

                If _Priam.DataStatus = DataStatus_e.FileSaveNeeded Then
                    If MessageBox.Show(I18n.GetString("FRMG_DOYOUWA_915"), I18n.GetString("FRMG_OPENDAT_916"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then

                        ' If SaveSQLDB reports failure, Exit Sub returns before the picker, so the
                        ' current database stays open.
                        If Not SaveSQLDB(_settings, _Priam) Then Exit Sub

                    End If

                End If

            Else
                ' No DataStatus check or Yes/No question happens here. SaveAsAccessDatabase is
                ' called with its default argument, its result is not examined, and the picker
                ' still opens.
                SaveAsAccessDatabase()
            End If

            ' Runs whether the user answered Yes or No; a failed save or an exception skips it.
            SelectDatabaseFile()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub     'ConfirmAndSaveDatabase
#End Region


#End Region

#Region "Application Functional Code"

#Region ".Open Database Code"

    ''' <summary>
    ''' Save the system through the given data access object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SaveSystem(ByVal da As IIMMSDataAccess, ByVal filePath As String) As Boolean
        ' The return value is assigned only while the GUI is in Normal status. Any other status,
        ' or an exception, leaves the Boolean default of False.
        Try
            If _guiStatus = GuiStatus.Normal Then
                UpdateStatusBar(GuiStatus.BusySaving)

                ' The data access object writes _Priam to filePath, and its Boolean result becomes
                ' this function's result.
                If da.SaveSystem(_Priam, filePath) Then
                    SaveSystem = True
                Else
                    SaveSystem = False
                End If
            End If

            ' Runs whether or not the save took place, so any busy status shown before the call is
            ' set back to Normal here.
            UpdateStatusBar(GuiStatus.Normal)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Chooses the loader from the file extension, compared in lower case, so "Plant.MDB" gives
    ''' ".mdb" and takes the Access branch. The result is OpenedSQL, OpenedAccess or OpenedNone. A
    ''' file that does not exist returns OpenedNone and leaves the paths and window title unchanged.
    ''' </summary>
    Private Function OpenDatabaseFile(ByVal systemFile As String) As DBOpenType
        ' This preset gives OpenedNone when the file is missing or an exception is thrown. The
        ' Finally block tests this value.
        OpenDatabaseFile = DBOpenType.OpenedNone

        Try
            If File.Exists(systemFile) Then
                UpdateStatusBar(GuiStatus.BusyLoading)
                Dim oFile As System.IO.FileInfo = New System.IO.FileInfo(systemFile)

                If oFile.Extension.ToLower() = ".mdf" Then

                    ' OpenSqlDatabaseFile already sets these same paths when GetSystem succeeds.
                    ' It returns True even when the load itself fails, so OpenedSQL means the
                    ' database was reached and refreshed.
                    If OpenSqlDatabaseFile(systemFile) Then
                        _settings.ActiveDatabasePath = systemFile
                        _Priam.DatabasePath = systemFile
                        Return DBOpenType.OpenedSQL

                    Else
                        ' The title becomes the localized format filled with the application
                        ' version only, with no database path.
                        Dim version As String = GetApplicationVersion()
                        SetWindowTitle(String.Format(I18n.GetString("FRMG_0DATABA_918"), version))

                        ' Clearing both paths also sends the next Save click down the
                        ' SaveAsAccessDatabase(False) branch, since the extension is no longer .mdf.
                        _settings.ActiveDatabasePath = ""
                        _Priam.DatabasePath = ""
                        Return DBOpenType.OpenedNone

                    End If

                ElseIf oFile.Extension.ToLower() = ".mdb" Then
                    'Create an Access data access object
                    _dataAccess = New IMMSAccessDatabaseConnector
                    'Open the system from this database
                    If OpenSystem(_dataAccess, systemFile) Then
                        ' The Access data access object created just above stays in _dataAccess
                        ' after the open.
                        _settings.ActiveDatabasePath = systemFile
                        _Priam.DatabasePath = systemFile
                        Return DBOpenType.OpenedAccess

                    Else
                        Dim version As String = GetApplicationVersion()
                        SetWindowTitle(String.Format(I18n.GetString("FRMG_0DATABA_918"), version))

                        _settings.ActiveDatabasePath = ""
                        _Priam.DatabasePath = ""
                        Return DBOpenType.OpenedNone
                    End If
                Else
                    ' Any extension other than .mdf or .mdb is treated as a failed open, with the
                    ' same title and path reset.
                    Dim version As String = GetApplicationVersion()
                    SetWindowTitle(String.Format(I18n.GetString("FRMG_0DATABA_918"), version))

                    _settings.ActiveDatabasePath = ""
                    _Priam.DatabasePath = ""
                    Return DBOpenType.OpenedNone

                End If

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            ' Finally reads the function's own value, which each Return has already set. Only a
            ' successful open resets the status bar, starts the communication task manager and
            ' pumps pending window messages.
            If OpenDatabaseFile <> DBOpenType.OpenedNone Then
                UpdateStatusBar(GuiStatus.Normal)
                ConnectToComm(_Priam)
                Application.DoEvents()
            End If
        End Try

    End Function


    ''' <summary>
    ''' Points the communication manager back at the system and starts its task manager. It does
    ''' nothing when Priam or its ComMGR is Nothing.
    ''' </summary>
    Private Function ConnectToComm(ByRef Priam As IMSCore.CoreFramework.IMMSSystem) As Object

        Try
            'make sure that every thing is set before running this code
            If Not Priam Is Nothing AndAlso Not Priam.ComMGR Is Nothing Then
                Priam.ComMGR.SystemObject = Priam
                Priam.ComMGR.StartTaskMGR()

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' When called from another thread, it runs again on the UI thread through a synchronous
    ''' Invoke. On the UI thread it shows "version: path" as the title, runs the home toolbar action
    ''' and selects the system node in the left tree.
    ''' </summary>
    Private Sub RefreshStatusView()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ClearDisplayCallback(AddressOf RefreshStatusView))

            Else

                Dim appVersion = GetApplicationVersion()

                SetWindowTitle(appVersion & ": " & _Priam.DatabasePath)
                HandleToolBarClick(IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton)

                ltvLeftTree.GetAndSelectSystemNode()

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The picker is limited to *.mdf files in the common Data folder. Only the chosen file's name
    ''' is kept, and the .mdf and .ldf paths are rebuilt in that folder. For example, choosing
    ''' Plant.mdf gives dbName "Plant", mdfFile "...\Data\Plant.mdf" and ldfFile
    ''' "...\Data\Plant.ldf".
    ''' </summary>
    Private Sub SelectDatabaseFile()
        Dim oDlg As New RenvaVio.frmSelectFile

        Try
            oDlg.DirectoryPath = ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Data\"
            oDlg.FileFilter = "*.mdf"

            ' Cancel or any result other than OK leaves settings and the loaded system untouched.
            ' The dialog is still disposed in Finally.
            If oDlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Return

            End If
            Dim dbFile As String = oDlg.SelectedFile

            Dim dbName = System.IO.Path.GetFileNameWithoutExtension(dbFile)
            Dim mdfFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbName & ".mdf"
            Dim ldfFile As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbName & ".ldf"
            Dim sqlHelper As New SQLMOTools.SQLSMOFramework(_settings.SQLServerName)

            ' Attaching happens only for a name the server does not already have.
            If Not sqlHelper.DatabaseExists(dbName) Then
                Dim attachmentFiles As New System.Collections.Specialized.StringCollection

                If File.Exists(mdfFile) Then
                    attachmentFiles.Add(mdfFile)
                End If

                If File.Exists(ldfFile) Then
                    attachmentFiles.Add(ldfFile)
                End If

                ' Each file adds at most one entry, so a count of 2 means both .mdf and .ldf
                ' exist. With one file or none the attach is skipped, but the settings below still
                ' switch to this name.
                If attachmentFiles.Count >= 2 Then
                    sqlHelper.AttachDB(dbName, attachmentFiles)
                End If

            End If

            ' The settings and _Priam.DatabasePath are updated and written out with
            ' SaveSettingsXML before LoadDatabase runs.
            _settings.ActiveDatabaseName = dbName
            _settings.ActiveDatabasePath = mdfFile
            _Priam.DatabasePath = mdfFile
            SaveSettingsXML(_settings, _Priam)
            'save the path to the file in the xml file and then load the database

            LoadDatabase()

            ' ResetSyncFlags runs while IsLoading is True. OpenSystem raises the same flag so that
            ' smap and controller selection events return without action.
            ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = True
            _Priam.ResetSyncFlags()
            ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False

            ' Any status other than Synced after the reset triggers SaveDatabase right away.
            If _Priam.DataStatus <> DataStatus_e.Synced Then

                SaveDatabase()
            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            ' A failing Dispose is ignored, so this Finally block never throws.
            Try
                If oDlg IsNot Nothing Then
                    oDlg.Dispose()
                End If

            Catch ex As Exception
                ' Don't Care
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Picks an Access .mdb file with the standard dialog. Unlike the SQL picker there is no attach
    ''' step: the full chosen path is stored as-is and LoadDatabase runs only if the file exists.
    ''' </summary>
    Private Sub SelectAccessDatabase()
        Dim fdg As New OpenFileDialog

        Try

            fdg.Filter = "Access | *.mdb"

            If fdg.ShowDialog() = Windows.Forms.DialogResult.OK Then

                If File.Exists(fdg.FileName) Then
                    Dim dbName = System.IO.Path.GetFileNameWithoutExtension(fdg.FileName)
                    Dim dbFile = fdg.FileName
                    _settings.ActiveDatabaseName = dbName
                    _settings.ActiveDatabasePath = dbFile
                    _Priam.DatabasePath = dbFile
                    SaveSettingsXML(_settings, _Priam)


                    LoadDatabase()
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            If Not fdg Is Nothing Then
                fdg.Dispose()
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Call this after opening an immsAccess or immsSQL database
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshAfterOpen()
        Try
            ' Marshals itself onto the UI thread because it assigns form controls. OpenSystem,
            ' OpenSQLDB and OpenSqlDatabaseFile call it after GetSystem or LoadSystem, whether or
            ' not the load succeeded.
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateAfterOpenDBDelegate(AddressOf RefreshAfterOpen))

            Else
                'assign the emulation reactor delegate only after the database has been loaded
                'otherwise the loaded version of the controller emulators will be replaced
                'by the user selected version of the controller emulators.
                _Priam.ControllerEmuDelegate = _controllerEmulatorHandler

                ' Every controller of every site gets the same emulator handler that was just
                ' given to _Priam.
                For Each site As SiteBase In _Priam.SystemSites
                    For Each controller As ControllerBase In site.SiteControllers
                        controller.EmulationReactor = _controllerEmulatorHandler
                    Next
                Next

                ' The old task manager's timer is stopped before ComMGR is replaced, because the
                ' old manager can no longer be reached through _Priam afterwards.
                If Not _Priam Is Nothing AndAlso Not _Priam.ComMGR Is Nothing AndAlso Not _Priam.ComMGR.TaskMGR Is Nothing Then
                    _Priam.ComMGR.TaskMGR.StopTimer()
                End If

                'Create a new communication manager object
                _Priam.ComMGR = New CommunicationManager(_convComServ, _accComServ, Me)
                ' SystemObject, SynchronizingObject and SyncIntervalFactor are all set before
                ' InitializeTaskMGR, which receives the configured system.
                _Priam.ComMGR.SystemObject = _Priam
                'This is how the comm needs to be set up to allow a reference to the gui
                _Priam.ComMGR.SynchronizingObject = Me

                scrHome.SystemObject = _Priam
                Me.ctlSelectedObjectContainer1.SystemReference = _Priam
                Me.ctlSelectedObjectContainer1.MapSurface1 = Me.ctlMapContainer1.MapSurface1

                Dim CurrentDB As String = _settings.ActiveDatabasePath
                Dim version As String = GetApplicationVersion()
                SetWindowTitle(String.Concat(version, ": ", CurrentDB))

                _Priam.SyncIntervalFactor = _settings.SyncIntervalFactor

                _Priam.ComMGR.InitializeTaskMGR(_Priam)

                ' LoadMaps catches its own exceptions, so this handler mainly covers the custom
                ' sync assignment after it.
                Try
                    LoadMaps()

                    'PRAV-1866 Disable custom sync
                    sysSystemInfo.IsEnabledForCustomSync = False

                Catch ex As Exception
                    _exceptionHandler.HandleException(ex, True)
                End Try
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Loads the map of the active database and links the maps to the sites and controllers
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadMaps()

        ' Finds or creates the root map, links site and controller startup maps, and saves the
        ' maps to SQL when _Priam requests it.
        Dim smpUri As String
        Dim dbFile As String

        Try
            'If the map count is zero do not do anything
            If _Priam.Maps.Count = 0 Then
                ' A system with no maps returns here, so none of the map loading, creation or
                ' linking below runs.
                Return
            End If

            ' The active database name is used as both the folder and the file name. For "Plant"
            ' the path is "...\Data\Maps\Plant\Plant.smp".
            dbFile = ApplicationFeaturesManager.ActiveDatabase
            smpUri = ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Data\Maps\" & ApplicationFeaturesManager.ActiveDatabase & "\" & dbFile & ".smp"

            'Initialize the map control
            ctlMapContainer1.SystemReference = _Priam

            If _Priam.Maps.Count > 0 Then

                ' An existing MapReference wins. Its URI is loaded, or created and saved if the
                ' file is missing, and no new reference is added.
                If Not _Priam.MapReference Is Nothing Then
                    'It was already defined. 
                    If File.Exists(_Priam.MapReference.MapURI) Then
                        'Load this map
                        ctlMapContainer1.LoadRootSMP(_Priam.MapReference.MapURI)
                    Else
                        ' Creating and then saving puts a file on disk at the stored URI, so the
                        ' next open takes the load branch.
                        ctlMapContainer1.CreateNewMap(_Priam.MapReference.MapURI)
                        ctlMapContainer1.SaveMap()
                    End If

                Else

                    ' Without a MapReference, the default path built above is loaded or created.
                    If File.Exists(smpUri) Then
                        'Load it
                        ctlMapContainer1.LoadRootSMP(smpUri)


                    Else
                        'Create a new one
                        ctlMapContainer1.CreateNewMap(smpUri)
                        'And save it
                        ctlMapContainer1.SaveMap()

                    End If

                    'Add a reference to the System Object
                    Dim smr As New SMMapReference
                    ' The new reference is marked as the global root map. It is added to
                    ' _Priam.Maps but is not assigned to _Priam.MapReference here.
                    smr.ParentSystem = _Priam
                    ' Takes the current Maps id counter and then advances it. For example, a
                    ' counter of 5 gives MapID 5 and leaves 6 for the next map.
                    smr.MapID = _Priam.NextID(TableType.Maps)
                    _Priam.NextID(TableType.Maps) += 1
                    smr.MapDesignation = MapDesignation.Global
                    smr.MapType = MapType.CImaging
                    smr.MapServerSource = MapServerSource.Hybrid
                    smr.MapURI = smpUri
                    smr.IsRootMap = True
                    smr.NavParams = "zoomextents"
                    _Priam.Maps.Add(smr)

                    ' FileSaveNeeded is the status ConfirmAndSaveDatabase checks before asking to
                    ' save on a SQL connection.
                    _Priam.DataStatus = DataStatus_e.FileSaveNeeded  'dirty flag

                End If

                '' Update the map references for the sites and controllers
                For Each site As SiteBase In _Priam.SystemSites
                    ' A value of -1 means no startup map. Otherwise the first map with an equal
                    ' MapID is linked. With no match the site's MapReference is left as it was.
                    If site.MapIDForStartup <> (-1) Then
                        'First find if there is a valid reference here
                        Dim val As Integer = site.MapIDForStartup
                        For Each sm As SMMapReference In _Priam.Maps
                            Dim id As Integer = sm.MapID
                            If id = val Then
                                'We have a hit
                                site.MapReference = sm
                                Exit For
                            End If
                        Next
                    End If

                    ' Controllers follow the same rule as their site: -1 skips, the first equal
                    ' MapID wins, and no match changes nothing.
                    For Each ctlr As ControllerBase In site.SiteControllers
                        'Same as above
                        If ctlr.MapIDForStartup <> (-1) Then
                            'First find if there is a valid reference here
                            Dim val As Integer = ctlr.MapIDForStartup
                            For Each sm As SMMapReference In _Priam.Maps
                                Dim id As Integer = sm.MapID
                                If id = val Then
                                    'We have a hit
                                    ctlr.MapReference = sm
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                Next
            End If

            ' This runs when the flag is set, even if the early return for zero maps did not
            ' happen. It uses the application-wide connection string that the SQL open paths set,
            ' and clears the flag so the save happens once.
            If _Priam.SaveMapsAfterDBLoad Then
                Using _sql As New SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    _Priam.SaveMaps(_sql)
                    _Priam.SaveMapsAfterDBLoad = False
                End Using

            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Open an ImmsAccess database
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OpenSystem(ByRef da As IIMMSDataAccess, ByVal filePath As String) As Boolean
        ' Loads _Priam through the given data access object. False is returned only when
        ' LoadSystem reports failure, after the localized message is shown.
        Try

            ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = True    'signal smap and controller selection events to return without action

            OpenSystem = True

            Dim oldDBPath As String = _Priam.DatabasePath  'Save the old priam database path

            ' LoadSystem fills _Priam from filePath. IsLoaded then records the outcome for later
            ' code to check.
            If da.LoadSystem(_Priam, filePath) = False Then

                'Report the error

                MessageBox.Show(I18n.GetString("FRMG_THEREWE_919"), I18n.GetString("FRMG_OPENDAT_916"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                OpenSystem = False
                _Priam.IsLoaded = False  ' signals load fails

            Else
                _Priam.IsLoaded = True   ' signals load succeeds

            End If

            ' Runs after a failed load too, so the communication manager, title and maps are
            ' rebuilt either way.
            RefreshAfterOpen()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            ' IsLoading is cleared only when _Priam exists.
            If Not _Priam Is Nothing Then
                ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False   'enable smap and controller selection events
            End If
        End Try

    End Function


    ''' <summary>
    ''' Builds the custom sync manager from CustomSyncMGR.xml in the common data folder. The Finally
    ''' block starts the manager and hands it to _Priam. A missing file gives an empty manager.
    ''' </summary>
    Private Sub LoadCustomSyncItems()
        'Connect the custom sync mgr to the system object
        Dim FileLocation = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CustomSyncMGR.xml"
        Try


            If File.Exists(FileLocation) Then
                Dim x As New XmlSerializer(GetType(CustomSyncMGRItems))
                ' If opening the stream throws, the outer handler runs, and whatever
                ' CustomSyncManager already held is the one started and assigned.
                Dim fs As New FileStream(FileLocation, FileMode.Open, FileAccess.Read)
                Try
                    ' The manager is created before Deserialize. If the XML is bad, an empty
                    ' manager is still started and assigned.
                    CustomSyncManager = New CustomSynchMGR
                    Dim items As New CustomSyncMGRItems
                    items = CType(x.Deserialize(fs), CustomSyncMGRItems)
                    If Not items Is Nothing Then
                        CustomSyncManager.AddRange(items.ToArray)
                    End If
                Catch ex As Exception
                    _exceptionHandler.HandleException(ex, True)
                Finally
                    ' The stream is closed whether or not deserialization succeeded.
                    fs.Dispose()
                End Try
            Else
                CustomSyncManager = New CustomSynchMGR
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            If Not CustomSyncManager Is Nothing Then
                CustomSyncManager.StartMGR()
            End If
            ' A failure in this assignment is reported without escaping the Finally block.
            Try
                _Priam.CustomSyncMGR = CustomSyncManager
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)

            End Try
        End Try

    End Sub

    Public Sub SaveCustomSyncMGRXML() Implements IMainForm.SaveCustomSyncMGRXML
        Try
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            Try

            Catch inex As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Open an ImmsSql database
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OpenSQLDB(ByRef dbName As String) As Boolean

        ' dbName is a server database name, not a file path. Off the UI thread, the call is
        ' repeated through Invoke and its result is converted with CBool. The server name comes
        ' from _settings, or from SqlServerName when _settings is Nothing.
        Try
            If Me.InvokeRequired Then
                Dim d As New DatabaseOpenDelegate(AddressOf OpenSQLDB)
                Return CBool(Me.Invoke(d, New Object() {dbName}))

            Else
                ' IsLoading is raised only in the UI-thread branch. The Finally block clears it on
                ' both branches whenever _Priam exists.
                ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = True  'signal smap and controller selection events to return without action

                OpenSQLDB = True

                Dim oldDbPath As String = _Priam.DatabasePath  'save the old priam database path
                Dim newDbPath As String = dbName    'set the new value for the database

                Dim serverName As String

                If _settings IsNot Nothing Then
                    serverName = _settings.SQLServerName
                Else
                    serverName = SqlServerName
                End If

                ' The application-wide connection string switches to newDbPath here, before the
                ' server and existence checks, and stays switched if they return False.
                ApplicationFeaturesManager.InitSQLConnectionString(ApplicationFeaturesManager.GetConnString(serverName, newDbPath))

                Dim sqlhelper As SQLMOTools.SQLSMOFramework

                ' If the SMO helper cannot be built, a localized message names the server and the
                ' function returns False with nothing loaded.
                Try
                    sqlhelper = New SQLMOTools.SQLSMOFramework(serverName)
                Catch ex As Exception
                    MessageBox.Show(String.Format(I18n.GetString("FRMG_COULDNO_920"), serverName))
                    Return False
                End Try

                ' The connection is disposed on every exit from the Using block, including the
                ' Returns inside it.
                Using sqlcn As New SqlConnection(ApplicationFeaturesManager.GetConnString(serverName, newDbPath))

                ' A database missing on the server shows a message and returns False, leaving
                ' _Priam as it was.
                If sqlhelper IsNot Nothing AndAlso Not sqlhelper.DatabaseExists(newDbPath) Then
                    MessageBox.Show(String.Format(I18n.GetString("FRMG_DATABAS_921"), newDbPath))
                    Return False
                End If

                'load the new table values
                If IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetSystem(sqlcn, _Priam) = False Then
                    _Priam.IsLoaded = False
                Else
                    _Priam.IsLoaded = True

                End If

                ' Returns True whether or not GetSystem succeeded. Callers can tell a failed load
                ' only from _Priam.IsLoaded.
                RefreshAfterOpen()

                Return True
                End Using

            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        Finally
            If Not _Priam Is Nothing Then
                ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False   'enable smap and controller selection events
            End If

        End Try


    End Function

    ''' <summary>
    ''' Opens an sql database file, attaching it when it is not known to the server, and updates the settings with the active database
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OpenSqlDatabaseFile(ByVal dbPath As String) As Boolean

        ' Takes the database name from the file name, so "...\Data\Plant.mdf" opens "Plant", and
        ' attaches the database if the server lacks it. The SMO helper is kept in SmoFramework.
        Try
            ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = True    'signal smap and controller selection events to return without action

            OpenSqlDatabaseFile = True

            Dim oldDbPath As String = _Priam.DatabasePath  'save the old priam database path
            Dim dbName As String = System.IO.Path.GetFileNameWithoutExtension(dbPath)
            Dim serverName As String = _settings.SQLServerName

            Try
                ' If the SMO helper cannot be built, this returns False with no message, and
                ' OpenDatabaseFile then clears the paths.
                SmoFramework = New SQLMOTools.SQLSMOFramework(serverName)
            Catch ex As Exception
                Return False
            End Try


            If Not SmoFramework.DatabaseExists(dbName) Then

                ' If the attach fails, this returns False before the connection string changes.
                If AttachExistingDatabase(dbName) = False Then
                    Return False
                End If

            End If

            ' The connection string switches only once the database is known to the server, either
            ' already present or just attached.
            ApplicationFeaturesManager.InitSQLConnectionString(ApplicationFeaturesManager.GetConnString(serverName, dbName))

            Using sqlcn As New SqlConnection(ApplicationFeaturesManager.GetConnString(serverName, dbName))

                If IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetSystem(sqlcn, _Priam) = False Then
                    _Priam.IsLoaded = False

                Else

                    _Priam.IsLoaded = True

                    ' The settings and _Priam path change only after a successful GetSystem.
                    _settings.ActiveDatabasePath = dbPath
                    _settings.ActiveDatabaseName = dbName
                    _Priam.DatabasePath = dbPath
                End If

                RefreshAfterOpen()

            End Using

            ' Reached after a failed GetSystem too, so only setup failures return False.
            Return True

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        Finally
            ' IsLoading is cleared only when _Priam exists.
            If Not _Priam Is Nothing Then
                ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False   'enable smap and controller selection events
            End If
        End Try

    End Function

#End Region


#End Region

End Class
