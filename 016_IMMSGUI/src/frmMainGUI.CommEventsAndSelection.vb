' Reacts to communication, selection and retrieve-mode events on the main form and keeps the
' window, toolbar and detail panels in step with them. When a communication starts,
' RefreshCommWindow disables the form's controls and shows the thin progress window. When it
' finishes, InitializeApplication re-enables them and saves the database. Each finished report is
' tagged, filed by transmission type and written to the database, and GetDataSource can later turn
' it into printable rows for ShowPrintPreview. Selections from the home screen, tree and
' retrieved-info view update the shared _selectedController, the detail container and the alarm
' panel. The global RetrieveMode flag decides which menus and comm windows appear.
#Region " Imports "

Imports IMSCore.CoreFramework
Imports SMGraphicObjects
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports RenvaVio
Imports IMSCore
Imports ControllerEmulation


#End Region

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form
    Implements ValviRex.mdlDeclarations.ITimerOwner, GenericCommManager.mdlDeclarations.IMainForm

#Region " Members "



#End Region

#Region " Instance Methods "

    ''' <summary>
    ''' Runs when a communication starts; it locks the UI and chooses between the thin progress
    ''' window and a plain home-screen refresh.
    ''' </summary>
    Private Sub RefreshCommWindow()

        Try

            ' Communication events can arrive on a worker thread, so the call is re-run on the UI
            ' thread through Invoke before any control is touched.
            If Me.InvokeRequired Then
                Me.Invoke(New HideMessageCallback(AddressOf RefreshCommWindow))
                Exit Sub
            End If

            ' A minimized window is maximized only for auto-sync and alarm/status commands, so
            ' these background commands bring the form back into view.
            If (Me._Priam.ComMGR.ActiveCommand.IsAutoSync Or _
                    Me._Priam.ComMGR.ActiveCommand.IsForAlarmAndStatus) _
                      AndAlso Me.WindowState = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Maximized
            End If

            ' Controls stay disabled for the whole communication; InitializeApplication turns them
            ' back on when CommFinished fires.
            SetControlsEnabled(False)


            Dim tmpShowThinCommWindow As Boolean = True

            Try
                ' The home screen's thin listener is attached to the active comm manager so it can
                ' show progress. A failure here is reported but does not stop the rest of the
                ' setup.
                CType(scrHome.ThinCommStatusControl, GenericCommManager.ctlListener).EnabledForEvents = True
                CType(scrHome.ThinCommStatusControl, GenericCommManager.ctlListener).ComMGR = _Priam.ComMGR
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try

            Try
                Dim actionType As CommActionType_e = _Priam.ComMGR.ActiveCommand.Action
                ' Restore and backup commands suppress the thin window; the other two listed
                ' actions have no branch of their own and keep the default of showing it.
                Select Case actionType
                    Case CommActionType_e.RestoreController,
                         CommActionType_e.BackupController
                        tmpShowThinCommWindow = False

                    Case CommActionType_e.AccQuickFillOrPurge

                    Case CommActionType_e.AccClearDataMFLow

                End Select
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try

            ' In retrieve mode the thin window is shown whatever the action is; otherwise the
            ' choice made above applies.
            If Not GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.RetrieveMode = True Then
                If tmpShowThinCommWindow Then
                    ShowThinWindow()
                Else
                    'just in case they did not do OK or something and it's still popping up on bad command
                    If _frmThin IsNot Nothing Then
                        If _frmThin.Visible = True Then
                            _frmThin.Hide()
                        End If
                        ' Detaching the comm manager stops a hidden leftover window from still
                        ' tracking this communication.
                        _frmThin.ComMGR = Nothing
                    End If

                    RefreshHomeScreen()
                End If
            Else
                ShowThinWindow()
            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        Finally


        End Try

    End Sub

    ''' <summary>
    ''' Configures and shows the thin progress window for the active command. It expects _frmThin to
    ''' exist already, because it is used without a null check.
    ''' </summary>
    Private Sub ShowThinWindow()

        Try


            If Me.InvokeRequired Then
                ' This uses the same thread marshalling as RefreshCommWindow, through a
                ' parameterless callback delegate.
                Me.Invoke(New ResetStateCallback(AddressOf ShowThinWindow))
                Exit Sub
            End If

            'the popup is not needed for the JER action

            Select Case _Priam.ComMGR.ActiveCommand.Action

                ' This action returns before any window setup, so no popup appears for it.
                Case CommActionType_e.JERDisableGfi
                    Exit Sub

                Case Else
                    ' For every other action the listener is enabled and bound to the current comm
                    ' manager before the window is shown.
                    _frmThin.StartPosition = FormStartPosition.CenterScreen
                    _frmThin.CtlListener1.EnabledForEvents = True
                    _frmThin.ComMGR = _Priam.ComMGR

            End Select


            _frmThin.StartPosition = FormStartPosition.CenterScreen
            ' The cancel button is made visible and enabled every time, so a communication can
            ' always be cancelled from the popup.
            _frmThin.CtlListener1.btnCancel.Visible = True
            _frmThin.CtlListener1.btnCancel.Enabled = True

            ' Show is called only when the window is hidden, so a popup that is already open stays
            ' where it is. The window is owned by this form.
            If _frmThin.Visible = False Then
                _frmThin.Show(Me)
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try


    End Sub

    ''' <summary>
    ''' Entry point for the CommStarting event; it adds one more exception guard around
    ''' RefreshCommWindow.
    ''' </summary>
    Private Sub RefreshCommWindowSafely(ByVal sender As Object) Handles _Priam.CommStarting
        Try
            RefreshCommWindow()


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Finalizes a finished communication report: counts failures, marks cancellation, files the
    ''' report and saves it.
    ''' </summary>
    Private Sub StoreCommReport(ByVal sender As Object, ByVal report As CommTransmissionReport) Handles _Priam.PostLastCommReport
        Try
            If report Is Nothing Then Exit Sub

            ' The failure count is stored as a Short; for example, 3 failure entries give
            ' TotalFailures = 3. A count above 32767 would make CShort throw, and the catch below
            ' would then skip storing the report.
            report.SimpleSummary.TotalFailures = CShort(report.CommFailures.Count)

            ' The sender must be an IMMSSystem. Any other sender fails the cast, and the report is
            ' then neither filed nor written.
            If CType(sender, IMMSSystem).ComMGR.ComCancelled Then
                ' For a cancelled communication, a blank line and then a localized cancellation
                ' line are appended, so the cancel notice closes the listener log.
                Dim tmpItem As New CommListenerItem
                tmpItem.CommMSGType = CommMSGType_e.BlankLine
                report.ListenerItems.Add(tmpItem)

                tmpItem = New CommListenerItem
                tmpItem.CommMSGType = CommMSGType_e.Cancelled
                tmpItem.Message = I18n.GetString("CTLL_COMCANC_273")
                report.ListenerItems.Add(tmpItem)
            End If

            ' Only ACC, Legacy and Mixed reports become LastCommReport and go into a per-type
            ' list. Any other transmission type is still written to the database.
            If report.TransmissionType = CommServerActivityType_e.ACC Then
                _Priam.LastCommReport = report
                _Priam.ACCCommReports.Add(report)
            ElseIf report.TransmissionType = CommServerActivityType_e.Legacy Then
                _Priam.LastCommReport = report
                _Priam.LegacyCommReports.Add(report)
            ElseIf report.TransmissionType = CommServerActivityType_e.Mixed Then
                _Priam.LastCommReport = report
                _Priam.MixedCommCommReports.Add(report)
            End If

            _Priam.WriteCommReportToDB(report)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Sets the form's window state from any thread, passing the requested state through Invoke
    ''' when called off the UI thread.
    ''' </summary>
    Private Sub SetWindowState(ByVal state As FormWindowState)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetWindowStateCallback(AddressOf SetWindowState), state)
                Exit Sub
            End If

            Me.WindowState = state

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the status bar whenever communication starts or stops; the isCommunicating flag
    ''' itself is not used.
    ''' </summary>
    Private Sub OnCommStatusChanged(ByVal sender As Object, ByVal isCommunicating As Boolean) Handles _Priam.CommStatusChange
        Try
            Try
                UpdateStatusBar(GuiStatus.CommStatusChanged)

            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)

            End Try

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Restores the normal working state after a communication finishes: status, menus, title and
    ''' controls, then saves the database.
    ''' </summary>
    Private Sub InitializeApplication()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SaveStateCallback(AddressOf InitializeApplication))
                Exit Sub
            End If

            UpdateStatusBar(GuiStatus.Ready)

            ' In retrieve mode the first five top-level menus are disabled, so the menu must have
            ' at least five items or the index throws.
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.RetrieveMode Then
                Menu.MenuItems(0).Enabled = False
                Menu.MenuItems(1).Enabled = False
                Menu.MenuItems(2).Enabled = False
                Menu.MenuItems(3).Enabled = False
                Menu.MenuItems(4).Enabled = False
            End If

            Dim versionText As String = GetApplicationVersion()
            ' The title is the version text, a colon and a space, then the database path.
            SetWindowTitle(versionText & ": " & _Priam.DatabasePath)
            SetControlsEnabled(True)

            Try
                ' The database is saved before the exit check, so an "end" command-line run still
                ' saves its data before the application closes.
                SaveDatabase()

                ' The application closes only when the finished command is a command-line action
                ' whose data is exactly "end". The cast to BasicAction happens only after the
                ' action type has been checked.
                If _Priam.ComMGR.ActiveCommand IsNot Nothing AndAlso _
                        _Priam.ComMGR.ActiveCommand.Action = CommActionType_e.CommandLine AndAlso _
                        CType(_Priam.ComMGR.ActiveCommand, BasicAction).CmdData = "end" Then
                    Application.Exit()
                End If

            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)

            End Try

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Handles CommFinished by running InitializeApplication, which marshals itself to the UI
    ''' thread.
    ''' </summary>
    Private Sub RunInitialization(ByVal sender As Object) Handles _Priam.CommFinished
        Try
            InitializeApplication()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        Finally
            ' DoEvents in Finally pumps any pending window messages even if initialization failed,
            ' so the re-enabled UI repaints right away.
            Application.DoEvents()

        End Try

    End Sub

    ''' <summary>
    ''' Repopulates every panel when the controller settings control asks for a programming-screen
    ''' refresh.
    ''' </summary>
    Private Sub RunDeferredUpdate() Handles setControllerSettings.RefreshProgrammingScreen
        Try
            PopulateAllPanels()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' The global flag is set before ShowRetrieveMode, so later calls such as RefreshCommWindow and
    ''' InitializeApplication already see retrieve mode.
    ''' </summary>
    Private Sub EnterRetrieveMode(ByVal sender As Object) Handles scrHome.EnterRetrievalMode
        Try
            GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.RetrieveMode = True
            ShowRetrieveMode()


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Leaves retrieve mode by clearing the flag and resetting the current screen to Home, then
    ''' restoring the normal layout and refreshing the system view on the UI thread.
    ''' </summary>
    Private Sub ExitRetrieveMode(ByVal sender As Object) Handles CtlRetrievedControllerInfo1.ExitRetrieveMode
        Try
            GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.RetrieveMode = False
            GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationScreen = mdlDeclarations.ApplicationScreen_e.Home

            ShowNormalMode()
            RefreshSystemOnUiThread()


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Records the selection only when it is a controller. Nothing and non-controller devices leave
    ''' _selectedController unchanged.
    ''' </summary>
    Private Sub SelectedObjectChanged(ByVal sender As Object, ByVal Selection As GenericCommManager.mdlDeclarations.ISystemDevice)
        Try
            If Selection Is Nothing Then Exit Sub

            If TypeOf Selection Is ControllerEmulation.IController Then
                _selectedController = Selection

            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    'controls on the retrieve view.
    Private Sub UpdateRetrieveBorder(ByVal sender As Object, ByVal retrieveViewMode As IMSCore.IMMSEnums.RetrieveViewMode_e) Handles CtlRetrievedControllerInfo1.ViewModeToggled
        Try

            ' The border panels are blue when not retrieving and light green while retrieving; any
            ' other mode value leaves the colors as they are.
            Select Case retrieveViewMode

                Case IMSCore.IMMSEnums.RetrieveViewMode_e.NotRetrieving
                    Me.pnlBorderBottom.BackColor = Color.Blue
                    Me.pnlBorderLeft.BackColor = Color.Blue
                    Me.pnlBorderTop.BackColor = Color.Blue
                    Me.pnlBorderRight.BackColor = Color.Blue

                Case IMSCore.IMMSEnums.RetrieveViewMode_e.Retrieving
                    Me.pnlBorderBottom.BackColor = Color.LightGreen
                    Me.pnlBorderLeft.BackColor = Color.LightGreen
                    Me.pnlBorderTop.BackColor = Color.LightGreen
                    Me.pnlBorderRight.BackColor = Color.LightGreen

            End Select


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Save As takes the prompt-based path for SQL connections; otherwise it saves as an Access
    ''' database, passing True.
    ''' </summary>
    Private Sub HandleSqlConnectionCheck(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click

        Try
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.IsSQLConnection() Then
                PromptSaveAsDatabase()
            Else
                SaveAsAccessDatabase(True)
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Copies a database's map-image folder, found under the common data folder's Data\Maps, to a
    ''' folder named after the new database.
    ''' </summary>
    Private Sub CopyImage(ByVal dbName As String, ByVal newdbName As String)
        Dim sourceDir As String
        Dim targetDir As String
        Try

            sourceDir = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Data\Maps\" + dbName
            targetDir = ""
            ' If the source database has no map folder, nothing is copied and the method ends
            ' quietly.
            If System.IO.Directory.Exists(sourceDir) Then
                targetDir = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath + "\Data\Maps\" + newdbName

                'we have a folder to save it to.
                Try
                    ' Existing files in the target are overwritten. The inner catch reports a copy
                    ' failure separately from a failure to build the paths.
                    My.Computer.FileSystem.CopyDirectory(sourceDir, targetDir, True)

                Catch exNotUsed As Exception
                    _exceptionHandler.HandleException(exNotUsed, True)

                End Try

            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the Save As dialog for a SQL database, then copies map images to the new name and
    ''' reloads.
    ''' </summary>
    Private Sub PromptSaveAsDatabase()

        Dim tmpFrm As frmSaveAs

        Try

            tmpFrm = New frmSaveAs

            ' The form switches to its retrieve-mode layout while the dialog is up; the Finally
            ' block always switches back to normal mode.
            ShowRetrieveMode()

            ' This pauses the UI thread for half a second before the dialog is initialized.
            Threading.Thread.Sleep(500)

            tmpFrm.Init(Me._Priam, False, _settings)

            Dim existdbname As String
            Dim newdbName As String

            ' The name is read before the dialog opens, so the copy's source is the database that
            ' was active when Save As began.
            existdbname = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase

            tmpFrm.ShowDialog()
            tmpFrm.SetFocus()
            ' An empty DatabaseName means no new database was chosen; then nothing is copied,
            ' reloaded or refreshed.
            If tmpFrm.DatabaseName.Length > 0 Then
                newdbName = tmpFrm.DatabaseName
                CopyImage(existdbname, newdbName)
                LoadDatabase()

                'signal a map refresh.
                _Priam.SignalMapRefresh()

            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        Finally
            Try


                ' The dialog is disposed and normal mode restored in Finally, so both happen on
                ' success, cancel and error.
                If tmpFrm IsNot Nothing Then
                    tmpFrm.Dispose()
                End If
                ShowNormalMode()
            Catch exNotUsed As Exception
                _exceptionHandler.HandleException(exNotUsed, True)

            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Moves the tree's current selection onto the home screen's SelectedObject.
    ''' </summary>
    Private Sub SyncSelectedObjectFromTree(ByVal sender As Object) Handles ltvLeftTree.UpdateHomeScreen
        Try

            scrHome.SelectedObject = ltvLeftTree.IMMSSelected.IMMSItem
            If scrHome.SelectedObject IsNot Nothing AndAlso TypeOf scrHome.SelectedObject Is IMMSSystem Then
                Dim systemSelected As Boolean = SplitContainer1.Panel2Collapsed

            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' The runtimes grid is refreshed only outside home mode, while the selected-object container
    ''' is repopulated every time.
    ''' </summary>
    Private Sub RefreshSelectedObject(ByVal sender As System.Object) Handles _Priam.RefreshProgramHeader
        Try
            If Not ltvLeftTree.HomeMode Then
                CtlProgramming1.RefreshRuntimesGrid()

            End If


            ctlSelectedObjectContainer1.Populate()


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' The new hardwire test address is kept in two places, the system object and the saved
    ''' settings, so both see the same value.
    ''' </summary>
    Private Sub UpdateACCHardwireTestAddress(ByVal sender As Object, ByVal address As Integer) Handles sysSystemInfo.ACCHardwireTestAddressChanged
        Try

            Me._Priam.ACCHardwireTestAddress = address
            _settings.ControllerAddress = address
            Exit Sub

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Routes a selection from the home screen or retrieved-info view to the detail panel, the
    ''' controller reference and the alarm faceplate.
    ''' </summary>
    Private Sub DisplaySelectedDevice(ByVal sender As Object, ByVal selectedObject As GenericCommManager.mdlDeclarations.ISystemDevice) Handles scrHome.SelectionChanged, CtlRetrievedControllerInfo1.SelectionChanged
        Try

            ' A null selection clears the current controller and turns the alarm panel off and its
            ' image to the no-alarm state.
            If selectedObject Is Nothing Then
                _selectedController = Nothing
                SetAlarmPanelEnabled(False)
                SetAlarmPanelImage(False)
                Exit Sub
            End If

            If TypeOf selectedObject Is ACCController Then
                Dim accSelected As ACCController = CType(selectedObject, ACCController)
                _selectedController = accSelected
                Me.ctlSelectedObjectContainer1.SelectedObject = accSelected
                SplitContainer1.Panel2Collapsed = False
                'for the faceplate.
                If Not accSelected.ModeAlarms Is Nothing Then
                    If accSelected.ModeAlarms.HasAlarms = True Then
                        SetAlarmPanelEnabled(True)
                        SetAlarmPanelImage(True)
                    Else
                        SetAlarmPanelEnabled(True)
                        SetAlarmPanelImage(False)
                    End If

                Else
                    SetAlarmPanelEnabled(False)
                    SetAlarmPanelImage(False)
                End If

            ElseIf TypeOf selectedObject Is SiteBase Then
                Me.ctlSelectedObjectContainer1.SelectedObject = selectedObject
                SplitContainer1.Panel2Collapsed = False

            Else
                'a BSP or gateway is a sub controller, so the controller information is displayed
                If TypeOf selectedObject Is BController Then
                    SplitContainer1.Panel2Collapsed = False
                    Dim bswc As BController = CType(selectedObject, BController)
                    _selectedController = bswc
                    Me.ctlSelectedObjectContainer1.SelectedObject = bswc
                ElseIf TypeOf selectedObject Is IMMSSystem Then
                    Me.ctlSelectedObjectContainer1.SelectedObject = selectedObject
                    _selectedController = Nothing
                End If
                SetAlarmPanelEnabled(False)
                SetAlarmPanelImage(False)
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the vendor website through the shell. Any failure to start it is swallowed without a
    ''' message.
    ''' </summary>
    Private Sub OpenVendorWebsite(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFenlazoWebsite.Click

        Try

            Process.Start("www.irrigation-vendor.example")

        Catch exNotUsed As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Passes status updates from the programming control on to the main status bar.
    ''' </summary>
    Private Sub UpdateStatusHandler(ByVal status As mdlDeclarations.GuiStatus) Handles CtlProgramming1.PostStatus
        Try
            UpdateStatusBar(status)


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    Private Sub EmptyHandler()
        Try

        Catch exNotUsed As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Wraps the custom manual in a controller-level StartCustomManual command and runs it through
    ''' the shared command handlers against this system. The controller type is Unknown and the
    ''' remaining arguments are empty or zero.
    ''' </summary>
    Private Sub AddCustomManualCommand(ByVal manual As CustomManual) Handles CtlcustomManuals1.StartCustomManual
        Try
            Dim cmd As New IMSCore.CoreFramework.IMMSCommand
            cmd.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.StartCustomManual
            cmd.Level = IMSCore.IMMSEnums.IMMSCommandType_e.Controller
            cmd.ObjectRef = manual
            App.Irrigation.CommandHandlers.ExecuteCommand(cmd, _Priam, Nothing, Nothing, True, IMSCore.IMMSEnums.ControllerType_e.Unknown, "", 0)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Runs before the tree changes its selection; the whole step is skipped while a communication
    ''' is in progress.
    ''' </summary>
    Private Sub HandleBeforeNodeSelection(ByVal sender As Object, ByVal node As TreeNode) Handles ltvLeftTree.BeforeNodeSelection
        Try
            If _Priam.ComMGR.IsCommunicating Then Exit Sub

            ' The controller settings control is forced to lose focus before the selection moves
            ' away from it.
            setControllerSettings.ForceFocusLost()

            Try
                ' The node must be a CommanderTreenode for this cast. A failure here is caught
                ' locally, so UpdateSelectedController still runs.
                ctlSelectedObjectContainer1.SelectedObject = CType(node, CommanderTreenode).IMMSItem

            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)

            End Try

            UpdateSelectedController(CType(node, CommanderTreenode))

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Walks the main toolbar and sets the enabled state only on buttons whose Tag is the
    ''' print-button enum value; buttons without an enum tag are skipped.
    ''' </summary>
    Private Sub SetPrintButtonEnabled(ByVal enabled As Boolean)

        Dim tb As ToolBarButton
        Dim buttonType As IMMSGUIEnumerations.GUIMainToolBar_gui

        Try

            For Each tb In tlbMain.Buttons
                If (tb.Tag IsNot Nothing AndAlso TypeOf tb.Tag Is IMMSGUIEnumerations.GUIMainToolBar_gui) Then
                    buttonType = CType(tb.Tag, IMMSGUIEnumerations.GUIMainToolBar_gui)
                    If buttonType = IMMSGUIEnumerations.GUIMainToolBar_gui.printbutton Then
                        tb.Enabled = enabled
                    End If
                End If
            Next


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Passes the event's flag straight through as the enabled value for the print button.
    ''' </summary>
    Private Sub SetPrintButtonEnabledSafely(ByVal sender As Object, ByVal DisableButton As Boolean) Handles _Priam.EnableDisablePrintButton
        Try
            SetPrintButtonEnabled(DisableButton)


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Flattens a report into printable rows. It adds one row per listener item in order; if there
    ''' are failures, it then adds a localized title row, a blank row and one row per failure. For
    ''' example, 5 listener items and 2 failures give 9 rows. If an exception is handled, the
    ''' function returns Nothing.
    ''' </summary>
    Public Function GetDataSource(ByVal rpt As CommTransmissionReport) As System.Collections.IList Implements ValviRex.mdlDeclarations.ITimerOwner.GetDataSource
        Try

            Dim listenerMessages As GenericCommManager.mdlDeclarations.CommListenerPrintItems
            Dim tmpDateString As String
            Dim tmpCommListenerItem As GenericCommManager.mdlDeclarations.CommListenerItem
            Dim tmpAddData, tmpAddDataFailure As GenericCommManager.mdlDeclarations.CommListenerPrintItem
            Dim tmpCommFailureItem As GenericCommManager.mdlDeclarations.CommFailureItem
            Dim tmpLastBlankLine As GenericCommManager.mdlDeclarations.CommListenerPrintItem


            'fill listener messages
            listenerMessages = New GenericCommManager.mdlDeclarations.CommListenerPrintItems

            For Each tmpCommListenerItem In rpt.ListenerItems
                'convert the information to string data
                tmpAddData = New GenericCommManager.mdlDeclarations.CommListenerPrintItem
                tmpAddData.DisplayedTime = tmpCommListenerItem.Time.ToLongTimeString
                ' The message is indented by padding it to its length plus Indent; for example,
                ' "Done" with Indent 3 becomes "   Done".
                tmpAddData.Message = tmpCommListenerItem.Message.PadLeft(tmpCommListenerItem.Message.Length + tmpCommListenerItem.Indent, " "c)
                tmpAddData.SiteName = tmpCommListenerItem.SiteName
                tmpAddData.ControllerName = tmpCommListenerItem.ControllerName
                tmpDateString = tmpCommListenerItem.Time.ToShortDateString

                listenerMessages.Add(tmpAddData)

            Next

            If rpt.CommFailures.Count > 0 Then
                'add the title
                tmpAddDataFailure = New GenericCommManager.mdlDeclarations.CommListenerPrintItem
                tmpAddDataFailure.DisplayedTime = ""
                tmpAddDataFailure.Message = I18n.GetString("CTLL_COMMFAI_274")
                tmpAddDataFailure.SiteName = ""
                tmpAddDataFailure.ControllerName = ""

                listenerMessages.Add(tmpAddDataFailure)

                'add blank line
                tmpAddDataFailure = New GenericCommManager.mdlDeclarations.CommListenerPrintItem
                tmpAddDataFailure.DisplayedTime = ""
                tmpAddDataFailure.Message = ""
                tmpAddDataFailure.SiteName = ""
                tmpAddDataFailure.ControllerName = ""

                listenerMessages.Add(tmpAddDataFailure)


                For Each tmpCommFailureItem In rpt.CommFailures
                    tmpLastBlankLine = New GenericCommManager.mdlDeclarations.CommListenerPrintItem

                    tmpLastBlankLine.DisplayedTime = tmpCommFailureItem.Time.ToLongTimeString
                    ' Each failure row formats the failed command into a localized template and
                    ' keeps the failure's own time, site and controller.
                    tmpLastBlankLine.Message = String.Format(I18n.GetString("CTLL_COMMAND_276"), tmpCommFailureItem.Command)
                    tmpLastBlankLine.SiteName = tmpCommFailureItem.SiteName
                    tmpLastBlankLine.ControllerName = tmpCommFailureItem.ControllerName

                    listenerMessages.Add(tmpLastBlankLine)
                Next
            End If

            Return listenerMessages

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Function

    ''' <summary>
    ''' Shows a print preview for either a communication report, which GetDataSource converts to
    ''' rows first, or a ready-made list of rows.
    ''' </summary>
    Private Sub ShowPrintPreview(ByVal sender As Object, ByVal controllerReportAsObject As Object, ByVal dataFormat As ControllerEmulation.ColInfoCollection) Handles _Priam.PrintReport
        Try

            If TypeOf controllerReportAsObject Is CommTransmissionReport Then
                Dim dataSource As System.Collections.IList
                Dim rpt As CommTransmissionReport = CType(controllerReportAsObject, CommTransmissionReport)
                dataSource = Me.GetDataSource(rpt)

                If dataSource IsNot Nothing Then
                    ' A preview needs both rows and a column format. With no format nothing is
                    ' shown, and if CanShowPreview returns False the dialog is not opened.
                    If dataFormat IsNot Nothing Then
                        If _ctlUltraReportPrinter.CanShowPreview(dataSource, dataFormat) Then
                            _ctlUltraReportPrinter.UltraPrintPreviewDialog1.ShowDialog(Me)
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If

                End If
            ElseIf TypeOf controllerReportAsObject Is System.Collections.IList Then


                ' A list passed in directly is used as the data source without any conversion.
                Dim dataSource As System.Collections.IList = CType(controllerReportAsObject, System.Collections.IList)


                If dataSource IsNot Nothing Then
                    If dataFormat IsNot Nothing Then
                        If _ctlUltraReportPrinter.CanShowPreview(dataSource, dataFormat) Then
                            _ctlUltraReportPrinter.UltraPrintPreviewDialog1.ShowDialog(Me)

                        End If
                    End If
                Else
                    Exit Sub
                End If


            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try


    End Sub


End Class
