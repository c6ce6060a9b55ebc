' Drives the main window's layout and its start-up configuration. Tab changes repopulate the
' matching settings control and record the active sub-screen. Resizing decides which of the two
' mode panels is shown and how large it is. Loading reads Settings.xml to choose and open a
' database. LoadDatabase is the start-up entry point: it calls LoadSettings, then
' InitializeDatabaseSession, then hands the communication manager to the listener controls and
' re-enables the form. Several methods re-enter themselves through Me.Invoke when called off the
' UI thread, and the shared _settings and _Priam objects are updated in place and persisted
' through SaveSettingsXML.
Imports IMSCore
Imports IMSCore.CoreFramework
Imports ValviRex.mdlDeclarations
Imports ValviRex.ClsComPort
Imports RenvaVio
Imports Infragistics.Win.UltraWinToolbars
Imports ControllerEmulation.SharedLib
Imports System.Threading
Imports System.IO
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager
Imports GenericCommManager.mdlDeclarations
Imports System.Globalization
Imports System.Net
Imports DraraRen.GlobalUtility.Utility
Imports DraraRen.GlobalUtility

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form
    Implements ValviRex.mdlDeclarations.ITimerOwner, GenericCommManager.mdlDeclarations.IMainForm

    ''' <summary>
    ''' Each tab key maps to one sub-screen value. For the four settings tabs, the control is
    ''' populated and the sub-screen updated only when that control already has a Controller, so
    ''' switching to those tabs before a controller exists changes nothing. Exceptions from any
    ''' populate call go to the shared handler instead of escaping the event.
    ''' </summary>
    Private Sub tabControllerProgramming_ActiveTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles tabControllerProgramming.ActiveTabChanged
        Try
            Select Case e.Tab.Key
                Case "Controller Hardware"
                    If (setControllerSettings.Controller Is Nothing) Then
                    Else
                        ' The hardware tab refreshes in order: the controller panels for the
                        ' current controller, then the settings control, then the sensor control.
                        UpdateControllerPanels(setControllerSettings.Controller)
                        setControllerSettings.Populate()
                        CtlACCSensor1.Populate()
                        mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.ACCSettings
                    End If

                Case "Station Settings"
                    If (CtlStationSettings1.Controller Is Nothing) Then
                    Else
                        CtlStationSettings1.Populate()
                        mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.Station
                    End If
                Case "ET Settings"
                    If (CtlETSettings1.Controller Is Nothing) Then
                    Else
                        CtlETSettings1.Populate()
                        mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.ET
                    End If

                Case "Controller Scheduling"
                    If (CtlProgramming1.Controller Is Nothing) Then
                    Else
                        CtlProgramming1.Populate(ctlProgramming.PopulateOptions_e.All)
                        mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.normal
                    End If

                Case "Custom Manual"
                    mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.CustomManual
                Case "Controller Non-Water Windows"
                    mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.ControllerNonWaterWindows
                Case "Controller Map View"
                    SplitContainer1.Panel2Collapsed = False ' keep the map view present when the user cycles through the map sets
                    ' With graphics enabled, moving to the controller map also moves the site and
                    ' system tab controls to their map views, so the three tab sets stay aligned.
                    If mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled Then
                        tabSiteProgramming.SelectedTab = tabSiteProgramming.Tabs("Site Map View")
                        tabSystemProgramming.SelectedTab = tabSystemProgramming.Tabs("System Map View")
                    End If
            End Select

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The getter returns this form and the setter stores nothing, so OwningForm is always Me.
    ''' </summary>
    Public Property OwningForm() As System.Windows.Forms.Form Implements GenericCommManager.mdlDeclarations.IMainForm.OwningForm
        Get
            Return Me
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
        End Set
    End Property

    ''' <summary>
    ''' Exposes the form's status timer to timer-owning code; assigning replaces the StatusTimer
    ''' field itself.
    ''' </summary>
    Public Property Tmr() As System.Windows.Forms.Timer Implements ValviRex.mdlDeclarations.ITimerOwner.Tmr
        Get
            Return StatusTimer
        End Get
        Set(ByVal Value As System.Windows.Forms.Timer)
            StatusTimer = Value
        End Set
    End Property

    Private Sub PopulateAllPanels()
        Try
            ' Invoke is synchronous, so a worker-thread caller waits until the UI thread has
            ' repopulated both panels. The delegate type only has to match this parameterless Sub.
            If Me.InvokeRequired Then
                Me.Invoke(New ClosePanelCallback(AddressOf PopulateAllPanels))
                Exit Sub
            End If
            CtlProgramming1.Populate(ctlProgramming.PopulateOptions_e.All)
            ctlSelectedObjectContainer1.Populate()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RefreshProgramSummary()
        Try
            CtlProgramming1.RefreshProgramSummary()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _bckMng_PerformBackup(ByVal sender As Object)

        Try
            ' Repopulates the scheduling control with every populate option when the backup event
            ' is raised.
            CtlProgramming1.Populate(ctlProgramming.PopulateOptions_e.All)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub ShowStatus(ByVal status As Object)
        Try
            If status IsNot Nothing Then
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub UpdateLayoutPlaceholder()
        Try

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RefreshPlaceholder()
        Try

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows exactly one of two panels and hides the other. Normal mode starts below the toolbar
    ''' and leaves room for toolbar and status bar scaled by 1.65. For example, a form 800 high with
    ''' a 50-pixel toolbar and a 22-pixel status bar gives 800 - 1.65 * 72 = 681.2, which CInt
    ''' rounds to 681.
    ''' </summary>
    Private Sub UpdatePanelLayout()
        Try
            If Not mdlApplicationFeatures.ApplicationFeaturesManager.RetrieveMode Then
                pnlRetrieveMode.Hide()
                If ltvLeftTree.HomeMode Then
                    pnlNormalMode.Location = New Point(0, tlbMain.Height)
                    pnlNormalMode.Width = Me.Width - 8
                    pnlNormalMode.Height = CInt(Me.Height - 1.65 * (tlbMain.Height + UltraStatusBar1.Height))
                Else
                    pnlNormalMode.Location = New Point(0, tlbMain.Height)
                    pnlNormalMode.Width = Me.Width - 8
                    pnlNormalMode.Height = CInt(Me.Height - 1.65 * (tlbMain.Height + UltraStatusBar1.Height))
                End If
                pnlNormalMode.Show()
            Else
                ' Retrieve mode starts at the top and ignores the toolbar: with the same sizes,
                ' 800 - 1.65 * 22 - 12 = 751.7, which CInt rounds to 752.
                pnlRetrieveMode.Location = New Point(0, 0)
                pnlRetrieveMode.Width = Me.Width - 8
                pnlRetrieveMode.Height = CInt(Me.Height - 1.65 * UltraStatusBar1.Height - 12)
                pnlRetrieveMode.Show()
                pnlNormalMode.Hide()
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Overloads Sub OnResize(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The refresh is marshaled first, then the panels are resized, then the splitter is
            ' clamped.
            MarshalRefresh()
            UpdatePanelLayout()
            Try
                ' Keeps the splitter from taking more than half the form: at a width of 1000, a
                ' split position of 600 is reset to 500. The nested Try lets a splitter error be
                ' reported without undoing the layout already applied.
                If splMain.SplitPosition > Me.Width / 2 Then
                    splMain.SplitPosition = CInt(Me.Width / 2)
                End If
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a SQL database under the given name. Only if creation reports success does it point
    ''' the settings, _Priam and the shared connection string at the new database, built as the
    ''' common data folder, "\Data\", the name and ".mdf", and then save Settings.xml. If creation
    ''' reports failure, it returns False without touching the settings; an exception after creation
    ''' can leave them partly updated.
    ''' </summary>
    Private Function TryCreateDatabase(ByRef sDatabaseName As String) As Boolean
        Try
            If IMSCore.CoreFramework.DatabaseFunctions.CreateSQLDB(sDatabaseName, _settings, _Priam, True) Then
                _settings.ActiveDatabaseName = sDatabaseName
                _settings.ActiveDatabasePath = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & sDatabaseName & ".mdf"
                _Priam.DatabasePath = _settings.ActiveDatabasePath
                ' The connection string is rebuilt from the configured server and the new name, so
                ' later queries reach the new database.
                mdlApplicationFeatures.ApplicationFeaturesManager.InitSQLConnectionString(mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(_settings.SQLServerName, sDatabaseName))
                IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
                Return True
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
        Return False
    End Function

    ' Set while a failed Settings.xml has been deleted and not rebuilt, so it is not written back.
    Private _settingsFileDiscarded As Boolean = False

#Region "LOAD APPLICATION SETTINGS"
    ''' <summary>
    ''' Decides which database to open at start-up. With a Settings.xml file present, it applies the
    ''' stored server, proxy, culture and logging options and opens the stored database. With no
    ''' file, it configures and opens the default database and writes a new file. Because Exit Sub
    ''' inside a Try still runs Finally, a call from a worker thread also runs the outer Finally on
    ''' that thread after the marshaled call returns.
    ''' </summary>
    Private Sub LoadSettings()
        Const MinimumControllerAddress As Integer = 1
        Try
            ' IsLoading is raised before the thread check and cleared in the outer Finally, so it
            ' is lowered on every exit path.
            ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = True
            If Me.InvokeRequired Then
                Me.Invoke(New LoadSettingsDelegate(AddressOf LoadSettings))
                Exit Sub
            End If
            ' Reset on each run, so a discard from an earlier run does not block saving.
            _settingsFileDiscarded = False

            Try
                Dim sSettingsFilePathName As String = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml"

                Dim x As New System.Xml.Serialization.XmlSerializer(GetType(ImmsSettings))
                UpdateStatusBar(GenericCommManager.mdlDeclarations.GuiStatus.LoadingDefaultDB)
                ' Controls are still disabled when this method returns; LoadDatabase re-enables
                ' them after the session is initialised.
                SetControlsEnabled(False)

                'try to open DB based on setting and path in settings.xml file
                If (File.Exists(sSettingsFilePathName)) Then
                    Using fs As New FileStream(sSettingsFilePathName, FileMode.Open, FileAccess.Read)
                        ' An error while deserializing falls outside the inner Try. It reaches the
                        ' outer handler without deleting the file or offering the default
                        ' database.
                        _settings = CType(x.Deserialize(fs), ImmsSettings)
                    End Using
                    Try

                        SqlServerName = _settings.SQLServerName

                        mdlApplicationFeatures.ApplicationFeaturesManager.DataSource = SqlServerName

                        mdlApplicationFeatures.ApplicationFeaturesManager.ACCFlowDetailDays = _settings.ACCFlowDetailDays
                        mdlApplicationFeatures.ApplicationFeaturesManager.ResetSync = _settings.ResetSync
                        Dim GPRSendPointIP As IPAddress
                        ' A value that does not parse as an IP address leaves the previous
                        ' GPRSProxyIP in place, while port and URL are copied either way.
                        Dim myResult As Boolean = System.Net.IPAddress.TryParse(_settings.GPRSProxyIP, GPRSendPointIP)
                        If myResult = True Then
                            mdlApplicationFeatures.ApplicationFeaturesManager.GPRSProxyIP = GPRSendPointIP
                        End If
                        mdlApplicationFeatures.ApplicationFeaturesManager.GPRSProxyPort = _settings.GPRSProxyPort
                        mdlApplicationFeatures.ApplicationFeaturesManager.GPRSProxyURL = _settings.GPRSProxyURL

                        Try
                            Dim s As String = _settings.Culture
                            ' The comparison ignores case, so "UseWindows" also keeps the thread's
                            ' existing culture. Any other name sets both formatting and UI
                            ' culture, and a name that fails is reported without aborting the
                            ' load.
                            If String.Compare(_settings.Culture, "usewindows", True) = 0 Then
                            Else
                                Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(_settings.Culture, False)
                                Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(_settings.Culture, False)
                            End If
                        Catch ex As System.Exception
                            _exceptionHandler.HandleException(ex, True)
                        End Try
                        ' The name is always derived from the stored path, overriding any stored
                        ' name; for example, "...\Data\Site1.mdf" gives "Site1".
                        _settings.ActiveDatabaseName = System.IO.Path.GetFileNameWithoutExtension(_settings.ActiveDatabasePath)
                        Try
                            mdlApplicationFeatures.ApplicationFeaturesManager.WriteToETCommLog = _settings.WriteToETLog
                        Catch ex As System.Exception
                            _exceptionHandler.HandleException(ex, True)
                        End Try
                        'update using active database type
                        Select Case OpenDatabaseFile(_settings.ActiveDatabasePath)
                            ' When the stored database could not be opened, the default database
                            ' is configured and the controller address reset to the minimum of 1.
                            ' Settings.xml is rewritten only if the default database opens.
                            Case DBOpenType.OpenedNone
                                If ConfigureDatabase() Then
                                    _settings.ActiveDatabaseName = mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName
                                    _settings.ControllerAddress = MinimumControllerAddress
                                    _settings.ActiveDatabasePath = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName & ".mdf"
                                    _Priam.DatabasePath = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName & ".mdf"
                                    If OpenSQLDB(mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName) Then
                                        IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
                                    End If
                                End If
                            Case DBOpenType.OpenedAccess
                                ' Spaces become underscores and apostrophes are dropped, so "North
                                ' Site's" becomes "North_Sites". A non-empty stored server name
                                ' becomes the data source before creation.
                                _settings.ActiveDatabaseName = Replace(_settings.ActiveDatabaseName, " ", "_", 1, -1, CompareMethod.Text)
                                _settings.ActiveDatabaseName = Replace(_settings.ActiveDatabaseName, "'", "", 1, -1, CompareMethod.Text)

                                If Len(_settings.SQLServerName) > 0 Then
                                    mdlApplicationFeatures.ApplicationFeaturesManager.DataSource = _settings.SQLServerName
                                End If
                                If TryCreateDatabase(_settings.ActiveDatabaseName) Then
                                    IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
                                End If
                            ' An opened SQL database needs no further change.
                            Case DBOpenType.OpenedSQL
                        End Select

                        ' The controller address, possibly just reset to 1, is copied to _Priam
                        ' whichever branch ran.
                        _Priam.ACCHardwireTestAddress = _settings.ControllerAddress


                    Catch ex As Exception
                        ' Any failure while applying the loaded settings discards the file. It is
                        ' deleted and the flag set, so the outer Finally does not write those
                        ' settings back. If deletion itself fails, the flag stays False.
                        _exceptionHandler.HandleException(ex, True)
                        Try
                            File.Delete(sSettingsFilePathName)
                            _settingsFileDiscarded = True
                        Catch ex1 As Exception
                            _exceptionHandler.HandleException(ex1, True)
                            'If there is an error deleting the settings file then do nothing
                        End Try

                        ' Only an affirmative answer rebuilds the default setup. On No, the flag
                        ' stays set and no Settings.xml is written this run. Clearing the flag
                        ' once ConfigureDatabase succeeds lets the outer Finally save the rebuilt
                        ' settings.
                        Select Case MessageBox.Show("The last known database path could not be read from the ""Settings.xml"" file.  Would you like to open the default database called """ & mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName & """.  Note, you can still open another database once the application is loaded.", "Load Default Database", MessageBoxButtons.YesNo)
                            Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                                If ConfigureDatabase() Then
                                    _settingsFileDiscarded = False
                                    _settings.ActiveDatabaseName = mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName
                                    _settings.ControllerAddress = MinimumControllerAddress
                                    _settings.ActiveDatabasePath = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName & ".mdf"
                                    _Priam.DatabasePath = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName & ".mdf"
                                    If OpenSQLDB(mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName) Then
                                        IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
                                    End If
                                End If
                        End Select
                    End Try
                Else
                    'if the XML file was deleted or is missing create it
                    If ConfigureDatabase() Then
                        ' This branch runs only if ConfigureDatabase succeeds. The culture for the
                        ' new settings comes from initialCulture.config when that file exists,
                        ' otherwise from the current thread culture.
                        Dim strDBPath As String = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName & ".mdf"
                        Dim sCultureName As String
                        Try
                            If (File.Exists(mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\initialCulture.config")) Then
                                Using oInitialSettingFile As StreamReader = New StreamReader(mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\initialCulture.config")
                                Dim sReadFromCFG As String
                                While Not oInitialSettingFile.EndOfStream
                                    sReadFromCFG = oInitialSettingFile.ReadLine
                                    sReadFromCFG = sReadFromCFG.Trim()
                                    ' Any line containing "Culture" in any case counts, and the
                                    ' last such line wins. "Culture=en-GB" yields "en-GB" because
                                    ' the "culture=" prefix is removed regardless of case.
                                    If (InStr(sReadFromCFG, "Culture", CompareMethod.Text) > 0) Then
                                        sCultureName = Replace(sReadFromCFG, "culture=", "", 1, -1, CompareMethod.Text)
                                    End If
                                End While
                                End Using
                            Else
                                sCultureName = Thread.CurrentThread.CurrentCulture.Name
                            End If

                        Catch ex As System.Exception
                            ' A read error falls back to the thread's culture.
                            sCultureName = Thread.CurrentThread.CurrentCulture.Name
                        End Try
                        ' A settings object is created only if none exists yet. The assignments
                        ' that follow apply the default name, address 1, path and culture either
                        ' way.
                        If _settings Is Nothing Then
                            _settings = New ImmsSettings With {.ActiveDatabaseName = mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName, .ActiveDatabasePath = strDBPath, .ControllerAddress = 1, .Culture = sCultureName}
                        End If
                        _settings.ActiveDatabaseName = mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName
                        _settings.ControllerAddress = MinimumControllerAddress
                        _settings.ActiveDatabasePath = strDBPath
                        _settings.Culture = sCultureName
                        ' _Priam's path and the file are updated only once the default database
                        ' opens.
                        If OpenSQLDB(mdlApplicationFeatures.ApplicationFeaturesManager.DefaultDataBaseName) Then
                            _Priam.DatabasePath = strDBPath

                            IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
                        End If


                    End If
                End If


            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)

            Finally 'protect opening of application from db errors
                ' Runs even after a failed load, so the title shows the version followed by the
                ' current database path.
                Dim sVersion As String = GetApplicationVersion()
                SetWindowTitle(sVersion & ": " & _Priam.DatabasePath)

                Try

                Catch ex As Exception
                    _exceptionHandler.HandleException(ex, True)
                End Try

                ' DoEvents lets pending UI messages, such as the new title, be processed before
                ' loading continues.
                Windows.Forms.Application.DoEvents()
            End Try

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            ' The task manager is started at most once, and only when a communication manager
            ' exists, even if loading failed.
            If _Priam IsNot Nothing AndAlso _Priam.ComMGR IsNot Nothing Then
                Try
                    If Not _Priam.ComMGR.TaskMGR.HasStarted Then
                        _Priam.ComMGR.StartTaskMGR()
                    End If
                Catch ex As Exception
                    _exceptionHandler.HandleException(ex, True)
                End Try
            End If
            ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False
            UpdateStatusBar(GenericCommManager.mdlDeclarations.GuiStatus.Ready)
            ' Settings are written on every exit path, including after a failed load, unless a
            ' failed Settings.xml was deleted and not rebuilt.
            If Not _settingsFileDiscarded Then
                ' Because this save comes after any save inside the branches, the file ends up
                ' with the final state of _settings and _Priam.
                IMSCore.CoreFramework.DatabaseFunctions.SaveSettingsXML(_settings, _Priam)
            End If
        End Try

    End Sub

#End Region

    Private Sub SyncPlaceholder()
        Try

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the system node in the left tree, marshaling to the UI thread first when needed.
    ''' </summary>
    Private Sub SelectSystemNode2()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SelectSystemNodeDelegate(AddressOf SelectSystemNode2))
                Exit Sub
            End If
            ltvLeftTree.GetAndSelectSystemNode()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the home screen by selecting the system node and then issuing the home toolbar
    ''' command, on the UI thread.
    ''' </summary>
    Private Sub ShowHomeScreen()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New CloseWindowCallback(AddressOf ShowHomeScreen))
                Exit Sub
            End If
            ltvLeftTree.GetAndSelectSystemNode()
            DoSelectMenuCommand(IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the start-up sequence: settings and database first, then the session. The communication
    ''' manager is then shared with the thin-client form when one exists and with the home screen's
    ''' listener. A failure while wiring the listeners is reported, but the status bar and controls
    ''' are still restored.
    ''' </summary>
    Private Sub LoadDatabase()
        If Me.InvokeRequired Then
            Try
                Me.Invoke(New LoadDBDelegate(AddressOf LoadDatabase))
            Catch ex As Exception
            End Try
        Else
            Try
                LoadSettings()
                InitializeDatabaseSession()
                Try
                    If _frmThin IsNot Nothing Then
                        _frmThin.ComMGR = _Priam.ComMGR
                    End If
                    ' CType throws if the home screen's status control is not a ctlListener; the
                    ' handler below then reports it.
                    CType(scrHome.ThinCommStatusControl, GenericCommManager.ctlListener).ComMGR = _Priam.ComMGR
                Catch ex As Exception
                    _exceptionHandler.HandleException(ex, True)
                End Try
                ' The status is set to Ready again here because LoadSettings may have run its own
                ' Finally before the session was initialised.
                UpdateStatusBar(GenericCommManager.mdlDeclarations.GuiStatus.Ready)
                SetControlsEnabled(True)
                SyncPlaceholder()
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End If
    End Sub
End Class
