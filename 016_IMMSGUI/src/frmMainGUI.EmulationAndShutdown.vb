' Handles the main window's status-bar clicks, controller emulation, the emulation and
' flow-summary displays, events from the system-info screen, and application shutdown. An
' emulation starts from the Emulation status panel or a smart-stack change. RunControllerEmulation
' starts an EmulationWorker, whose DoWork hands off to PerformEmulation. PerformEmulation marshals
' onto the UI thread and rebuilds the controller's Emulator there. When the worker completes,
' HandleEmulationCompletion refreshes the grids and Gantt view and resets the status bar. The
' methods share the form's selected controller, the programming control's controller, `_settings`,
' `_Priam` and the single `_emuWorker` field.
Imports System.Xml.Serialization
Imports System.IO
Imports IMSCore.CoreFramework
Imports IMSCore.CoreFramework.DatabaseFunctions
Imports DraraRen.GlobalUtility
Imports L337Toolkit
Imports IMMSGUIEnumerations
Imports RenvaVio
Imports System.Globalization
Imports System.Threading
Imports System.ComponentModel
Imports IMSCore
Imports GenericCommManager
Imports RenvaVio.ctlProgramming
Imports ControllerEmulation

Partial Public Class frmMainGUI
    Inherits Form

#Region "Private Class Variables"

    'Params

    'Login & Overheads

#End Region '

#Region "Private Methods"


    ''' <summary>
    ''' Saves the settings.
    ''' </summary>
    ''' <param name="currentSettings">The setting object.</param>
    ''' <remarks></remarks>
    Private Sub SaveSettings(ByRef currentSettings As ImmsSettings)
        ' Any failure while building the serializer or writing the file goes to a new
        ' UnexpectedExceptionHandler rather than the form's own handler.
        Try
            Dim ds As New XmlSerializer(GetType(ImmsSettings))
            Try
                ' Derives the name from the path, e.g. "C:\Data\Site.mdf" gives "Site". A bad path
                ' only leaves the old name in place, because the exception is swallowed.
                currentSettings.ActiveDatabaseName = Path.GetFileNameWithoutExtension(currentSettings.ActiveDatabasePath)
            Catch ex As Exception

            End Try
            ' FileMode.Create truncates an existing Settings.xml, so the file always holds exactly
            ' the object serialized here.
            Using FileStream As New System.IO.FileStream(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml", FileMode.Create, FileAccess.Write)


                ds.Serialize(FileStream, currentSettings)
                FileStream.Flush()
                FileStream.Close()
            End Using
        Catch ne As Exception
            Dim ueh As New UnexpectedExceptionHandler("IMSCore.Module1")
            ueh.HandleException(ne, True)
        End Try

    End Sub
#End Region

#Region "Meat And Potatoes Of the GUI Protected"

    ''' <summary>
    ''' Sets the access rights in the application
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetAccessRights()
      Try
        ' Both managers are assigned before RefreshToolBar so the refresh sees the current screen
        ' and login state.
        _toolbarmgr.ScreenManager = _screenManager
        _toolbarmgr.LoginManager = _loginManager
        _toolbarmgr.RefreshToolBar()

        _smartMenu.LoginManager = _loginManager
        ' Operators get the sensor panels disabled and one login menu caption. Every other user
        ' type gets the panels enabled and the other caption.
        If ApplicationFeaturesManager.UserType = EnumUserType.Operator Then
          pnlSiteSensors.Enabled = False
          pnlLegacyControllerSensors.Enabled = False
          mnuLogin.Text = I18n.GetString("FRMG_LOGIN_960")
        Else
          pnlSiteSensors.Enabled = True
          pnlLegacyControllerSensors.Enabled = True
          mnuLogin.Text = I18n.GetString("FRMG_PASSWOR_961")
        End If
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub UltraStatusBar1_ButtonClick(ByVal sender As Object, ByVal e As _
                                            Infragistics.Win.UltraWinStatusBar.PanelClickEventArgs) Handles UltraStatusBar1.ButtonClick
    End Sub


    Private Sub UltraStatusBar1_PanelClick(ByVal sender As Object, ByVal e As _
        Infragistics.Win.UltraWinStatusBar.PanelEventArgs) Handles UltraStatusBar1.PanelClick

      ' The panel's Key string selects the action. A panel with an unlisted key does nothing.
      Dim myPanel As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = e.Panel

      Try
        If myPanel IsNot Nothing Then
          If myPanel.Key = "Emulation" Then
            RunControllerEmulation(_selectedController)

          ElseIf myPanel.Key = "Alerts" Then
            ' The archival screen opens only when a database archival alert is pending.
            If _Priam.Alerts.HasDBArchivalAlert() Then
              ShowDatabaseArchival(False)
            End If
          ElseIf myPanel.Key = "CommHistory" Then
            Dim frm As New frmComHistory
            frm.StartPosition = FormStartPosition.CenterScreen
            ' The history dialog reads from the system's comm manager and blocks until closed.
            frm.CommServer = _Priam.ComMGR
            frm.ShowDialog()

          ElseIf myPanel.Key = "EmulationGraph" Then
            'QuickView Graph
            DisplayEmulationGraph()
          ElseIf myPanel.Key = "Alarms" Then
            'display the mode alarms
            If _frmModeAlarms IsNot Nothing Then _frmModeAlarms.Dispose()
            ' Any earlier alarms window is disposed first, so at most one instance is held in
            ' `_frmModeAlarms`.
            _frmModeAlarms = New frmModeAlarms
            _frmModeAlarms.TopMost = True
            ' In home mode the controller comes from the home screen's status panel; otherwise it
            ' comes from the tree selection. Only an ACCController is accepted in either case.
            If ltvLeftTree.HomeMode Then
              If scrHome.CtlHomeScreenStatusPanel1.SelectedObject IsNot Nothing Then
                If TypeOf (scrHome.CtlHomeScreenStatusPanel1.SelectedObject) Is ACCController Then
                  _frmModeAlarms.Controller = scrHome.CtlHomeScreenStatusPanel1.SelectedObject
                  If _frmModeAlarms.Controller.ModeAlarms IsNot Nothing Then
                    _frmModeAlarms.StartPosition = FormStartPosition.CenterScreen
                    _frmModeAlarms.ShowDialog()
                  Else
                    ' A controller without mode alarms gets an information box instead of an empty
                    ' dialog.
                    MessageBox.Show(I18n.GetString("FRMG_NOMODEA_962"), I18n.GetString("FRMG_MODEALA_963"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                  End If
                End If
              End If
            Else
              If ltvLeftTree.IMMSSelected IsNot Nothing AndAlso ltvLeftTree.IMMSSelected.IMMSItem IsNot Nothing Then
                If TypeOf (ltvLeftTree.IMMSSelected.IMMSItem) Is ACCController Then
                  _frmModeAlarms.Controller = ltvLeftTree.IMMSSelected.IMMSItem
                  If _frmModeAlarms.Controller.ModeAlarms IsNot Nothing Then
                    _frmModeAlarms.StartPosition = FormStartPosition.CenterScreen
                    _frmModeAlarms.ShowDialog()
                  Else
                    MessageBox.Show(I18n.GetString("FRMG_NOMODEA_962"), I18n.GetString("FRMG_MODEALA_963"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                  End If
                Else
                  Try
                    ' When the tree selection is not a controller, the click only refreshes the
                    ' alarm panel. Its image follows HasActiveAlarms, and it is enabled in both
                    ' branches.
                    If HasActiveAlarms() Then
                      SetAlarmPanelImage(True)
                      SetAlarmPanelEnabled(True)
                    Else
                      SetAlarmPanelImage(False)
                      SetAlarmPanelEnabled(True)
                    End If
                  Catch ex As Exception
                    _exceptionHandler.HandleException(ex, True)
                  End Try
                End If
              End If
            End If
          End If
        End If
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub


    ''' <summary>
    ''' Displays the emulation results of the controller being programmed.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayEmulationGraph()
      Try

        ' The graph needs an Emulator, which DoEmulationInBackground creates. Before any emulation
        ' has run, the click does nothing.
        If CtlProgramming1.Controller IsNot Nothing Then
          If CtlProgramming1.Controller.Emulator IsNot Nothing Then
            Dim myIrrGraphing As New ControllerEmulation.frmEmuDisplay(CtlProgramming1.Controller.Emulator)


            myIrrGraphing.ShowDialog()
            Try
              ' The modal dialog is disposed once closed, and any error from disposing is ignored.
              myIrrGraphing.Dispose()
            Catch
            End Try
          End If
        End If
      Catch ex As Exception

        _exceptionHandler.HandleException(ex, True)
      End Try

    End Sub

    ''' <summary>
    ''' Because the field is WithEvents, assigning a new worker moves the DoWork and
    ''' RunWorkerCompleted handlers from the old worker to the new one. A previous worker that is
    ''' still running then no longer reports completion here.
    ''' </summary>
    Private WithEvents _emuWorker As EmulationWorker

    Private Sub DoEmulationInBackground(ByVal controller As ControllerBase)
      Try
        ' The argument is overwritten. `_selectedController` is used when set; otherwise the
        ' programming control's controller is used.
        If _selectedController IsNot Nothing Then
          controller = _selectedController
        Else
          controller = CtlProgramming1.Controller
        End If
        If controller IsNot Nothing Then


          UpdateStatusBar(GuiStatus.ProcessingAlerts)
          ' A fresh Emulator replaces any previous one, so DisplayEmulationGraph shows only the
          ' latest run.
          controller.Emulator = New ControllerEmulation.Emulator(controller)
          controller.Emulator.RunEmulator(Nothing, EmulationOptions_e.Generic, "", "")

        End If
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub RunControllerEmulation(ByVal controllerToRun As ControllerBase)
      Try
        _emuWorker = New EmulationWorker(controllerToRun)
        _emuWorker.WorkerReportsProgress = True
        _emuWorker.WorkerSupportsCancellation = True
        _emuWorker.RunWorkerAsync()
      Catch ex As Exception
        ' No RunWorkerCompleted will follow a failed start, so the status bar is reset here.
        UpdateStatusBar(GuiStatus.Idle)
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub _emuWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _emuWorker.DoWork
      Try
        ' The sender is the worker itself, so PerformEmulation reads the controller from the
        ' worker rather than from form state.
        Dim bw As EmulationWorker = CType(sender, EmulationWorker)

        PerformEmulation(bw)

      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub PerformEmulation(ByVal worker As EmulationWorker)


      'run the emulation in the background
      'call it back on the foreground
      Dim Controller As ControllerBase
      Try
        ' On the worker thread the method re-invokes itself on the UI thread and waits for it. The
        ' emulation, including the culture change below, therefore runs on the UI thread.
        If Me.InvokeRequired Then
          Me.Invoke(New EmulationCallback(AddressOf PerformEmulation), worker)
          Exit Sub
        End If

        Controller = worker.Controller
        If Controller Is Nothing Then
          Exit Sub
        End If

        ' "usewindows", compared ignoring case, keeps the thread's existing cultures. Any other
        ' value is taken as a culture name.
        If String.Compare(ApplicationFeaturesManager.Culture, "usewindows", True) = 0 Then


        Else

          Try
            ' An unknown culture name throws here and is ignored, leaving that culture unchanged.
            ' UI and formatting cultures are set separately, so one can succeed without the other.
            Thread.CurrentThread.CurrentUICulture = New CultureInfo( _
              ApplicationFeaturesManager.Culture, False)
          Catch ex As Exception
          End Try
          Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo( _
              ApplicationFeaturesManager.Culture, False)
          Catch ex As Exception
          End Try
        End If

        DoEmulationInBackground(Controller)
        ' Called only after the Emulator has been rebuilt, so whatever reacts to it sees the new
        ' run.
        Controller.CallForEmulatorRan()
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub HandleEmulationCompletion(ByVal controller As ControllerBase)
      Try
        ' RunWorkerCompleted may arrive off the UI thread, so the method re-invokes itself before
        ' touching any controls.
        If Me.InvokeRequired Then
          Me.Invoke(New HandleEmuCompletionDelegate(AddressOf HandleEmulationCompletion), controller)
          Exit Sub
        End If

        If controller Is Nothing Then Exit Sub

        controller.HasRunEmulator = True

        For Each p As ProgramBase In controller.ProgramsList
          ' A program whose next water date, searched from 1/1/1900, comes back as "NONE" never
          ' waters, so its totals are cleared.
          If p.NextWaterDate("1/1/1900") = "NONE" Then
            p.ClearProgramTotals()
          End If
        Next

        ' In retrieve mode the retrieved-info control is refreshed; otherwise only the runtime
        ' grid of the programming control is repopulated.
        If ApplicationFeaturesManager.RetrieveMode Then
          CtlRetrievedControllerInfo1.UpdateAll()
        Else
          CtlProgramming1.Populate(PopulateOptions_e.RuntimeGridOnly)
        End If

        scrHome.RefreshGannt(controller)

        ' This resets the ProcessingAlerts status set by DoEmulationInBackground.
        UpdateStatusBar(GuiStatus.Idle)

      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub _emuWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles _emuWorker.RunWorkerCompleted
      Try
        Dim controller As ControllerBase = CType(sender, EmulationWorker).Controller
        HandleEmulationCompletion(controller)

      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub mnuIrrigationSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIrrigationSummary.Click
      Try
        ' SummaryReport is cleared before the commands run. The overview command is selected first
        ' and the report command second.
        ovwOverview.SummaryReport = False
        DoSelectMenuCommand(GUIMainToolBar_gui.overviewbutton)
        DoSelectMenuCommand(GUIMainToolBar_gui.reportbutton)

        UpdateToolsMenu(mnuOverview)
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub DisplayFlowSummaryReport()


      Try

        ' The programming tabs and the left panel are hidden, so the flow summary fills the main
        ' client panel.
        tabControllerProgramming.Visible = False
        tabSiteProgramming.Visible = False
        tabSystemProgramming.Visible = False
        pnlLeftClient.Visible = False
        pnlClientMain.Visible = True

        ' The system object is bound before the control is shown, and the print button state is
        ' updated only after binding.
        ctlACCFlowSummaryReport1.SystemObject = _Priam
        ctlACCFlowSummaryReport1.BringToFront()
        ctlACCFlowSummaryReport1.Enabled = True
        ctlACCFlowSummaryReport1.Visible = True

        ctlACCFlowSummaryReport1.UpdatePrintButtonStatus()
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try

    End Sub

#End Region

#Region "ACCemu interface"

    Private Sub mnuFlowHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFlowHistory.Click
      Try
        DisplayFlowSummaryReport()
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub


    Private Sub DoSwitchPMVaction(ByVal settingType As IMSCore.IMMSEnums.ACCPMVSettingType_e) Handles setControllerSettings.PumpMasterValveData1Changed
      ' Assumes the settings screen's controller is an ACCController. Only pump/master valve 1 is
      ' set here; the handler below sets valve 2.
      CType(setControllerSettings.Controller, ACCController).PMV1SettingType = settingType

    End Sub

    Private Sub DoSwitchPMVaction2(ByVal settingType As IMSCore.IMMSEnums.ACCPMVSettingType_e) Handles setControllerSettings.PumpMasterValveData2Changed
      CType(setControllerSettings.Controller, ACCController).PMV2SettingType = settingType

    End Sub

#End Region

#Region " Backup Manager Code "


    Private Sub RefreshRuntimesGrid(ByVal sender As Object) Handles ctlProgramHeader1.GlobalSeasonAdjustChanged
      Try
        ' A global season-adjust change alters runtimes, so the grid is redrawn from the
        ' programming control.
        CtlProgramming1.RefreshRuntimesGrid()
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    ''' <summary>
    ''' Creates or releases the backup manager.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub HandleBackupMGR(ByVal enable As Boolean) Handles sysSystemInfo.CheckBackupManager
      Try
        ' The screen wrote the box to Settings.xml from its own copy; the main form's copy, which
        ' File>Save writes, takes it too.
        _settings.EnableScheduledBackups = enable
        ' Repeated enables keep the existing manager, and a disable with no manager does nothing.
        ' At most one BackupManager exists at a time.
        If enable And BackupManager Is Nothing Then
          BackupManager = New IMSCore.BackupManager(_Priam)

        ElseIf Not enable And Not BackupManager Is Nothing Then
          BackupManager = Nothing
        End If

      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try

    End Sub
#End Region

    Private Sub ReloadDatabaseDelegate(ByVal sender As Object) Handles sysSystemInfo.ReloadDatabasae
      Try
        ' Runs when the system-info screen raises ReloadDatabasae. Errors go to the form's
        ' handler, so the event source never sees them.
        LoadDatabase()
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub SaveCustomXMLDelegate(ByVal sender As Object) Handles sysSystemInfo.SaveCustomSyncMGRXML
      Try


        ' Writes the custom sync-manager XML on request from the system-info screen.
        SaveCustomSyncMGRXML()
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub SystemDataChangedDelegate(ByVal sender As Object) Handles sysSystemInfo.SystemDataChanged
      Try
        ' Forwards system-data changes to RefreshSystemOnUiThread, which the method name ties to
        ' the UI thread.
        RefreshSystemOnUiThread()
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

#Region "Shutdown"

    Private Function IMMSExit() As Boolean
      Dim result As Boolean
      Try


        ' The save prompt appears only when a database is loaded. Without one, the form moves
        ' straight to selecting a database.
        If _Priam.IsLoaded Then
          Select Case MessageBox.Show(I18n.GetString("FRMG_DOYOUWA_964"), I18n.GetString("FRMG_SAVEDAT_965"), _
        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            ' OK is treated like Yes. A save that returns False or throws skips SelectAccessDatabase,
            ' as Cancel does, so the unsaved data stays open.
            Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
              Me.Cursor = Cursors.WaitCursor
              Try
                If SaveDatabase() Then
                  GoTo Exit_
                End If
              Catch ex As Exception
                ' Could not Save
              End Try
              ' GoTo Cancel leaves the Try block, so the Finally still resets the wait cursor set
              ' above.
              GoTo Cancel
Exit_:
              SelectAccessDatabase()
              Me.Cursor = Cursors.Default
            Case Windows.Forms.DialogResult.Cancel
              GoTo Cancel
            ' No skips saving and moves on to database selection directly.
            Case Windows.Forms.DialogResult.No

              Me.Cursor = Cursors.WaitCursor
              SelectAccessDatabase()
              Me.Cursor = Cursors.Default
          End Select
        Else
          Me.Cursor = Cursors.WaitCursor
          SelectAccessDatabase()
          Me.Cursor = Cursors.Default
        End If
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)

      Finally
        ' Resets the cursor on every path, including errors thrown by SaveDatabase or
        ' SelectAccessDatabase.
        Me.Cursor = Cursors.Default

      End Try
Cancel:
      Return result

    End Function

    ''' <summary>
    ''' Mono's close validates every box of the window, also those the user never touched, so a box
    ''' still showing an old value stored it back. As on Windows, only the box being left is
    ''' validated: the focus moves off it, as the toolbar commands do.
    ''' </summary>
    Public Overrides Function ValidateChildren() As Boolean
      txtBoxForFocus.Focus()
      ' Always reports success, so validation never blocks the form from closing.
      Return True
    End Function

    Private Sub IMMSShutDown(ByVal sender As System.Object, _
                             ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
      Try
        ' The second button, No, is the default, so pressing Enter keeps the application open.
        If MessageBox.Show(I18n.GetString("FRMG_AREYOUS_966"), I18n.GetString("FRMG_EXITAPP_967"), _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                        MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then


          ' The window state is always saved. When the window is not in the Normal state,
          ' RestoreBounds supplies the size and location it returns to on restore.
          My.Settings.MainFormState = WindowState
          If WindowState = FormWindowState.Normal Then
            My.Settings.MainFormSize = Size
            My.Settings.MainFormLocation = Location
          Else
            My.Settings.MainFormSize = RestoreBounds.Size
            My.Settings.MainFormLocation = RestoreBounds.Location
          End If

          ' Column visibility comes from the feature manager, so the save below persists it
          ' together with the window layout.
          My.Settings.ETSettingsColumnVisibility = ApplicationFeaturesManager.ETSettingsColumnVisibility

          My.Settings.Save()

          ' The save prompt appears only when the data status is Modified; unmodified data closes
          ' without asking.
          If _Priam.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified Then
            If MessageBox.Show(I18n.GetString("FRMG_DOYOUWA_968"), I18n.GetString("FRMG_SAVEDAT_965"), _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                        MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = Windows.Forms.DialogResult.Yes Then

              ' The extension check ignores case. SQL databases are saved first, and the settings
              ' XML is saved for every database type. A failed SQL save keeps the program open,
              ' so its unsaved data is not lost.
              If String.Compare(Path.GetExtension(_settings.ActiveDatabasePath), ".mdf", True) = 0 Then
                If Not SaveSQLDB(_settings, _Priam) Then e.Cancel = True : Return
              End If

              SaveSettingsXML(_settings, _Priam)
            End If
          End If
        Else
          e.Cancel = True
        End If
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      Finally
        Try
          ' Runs whether or not closing was confirmed, and its errors are ignored so the exit step
          ' below still runs.
          SaveCustomSyncMGRXML()
        Catch
        Finally
          ' The application exits only when the user confirmed closing. Under Mono Application.Exit
          ' raises Closing again, so this handler is taken off first and asks only once.
          If Not e.Cancel Then RemoveHandler Me.Closing, AddressOf IMMSShutDown : Application.Exit()
        End Try

      End Try

    End Sub
#End Region

    Private Sub ovwOverview_FiltersChanged(ByVal sender As Object, ByVal filters As IMSCore.OverviewFilters) Handles ovwOverview.FiltersChanged
      Try
        ' Keeps the overview's filters so form code can reuse them.
        _overviewFilters = filters
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub ovwOverview_PrintRaised(ByVal sender As Object) Handles ovwOverview.PrintRaised
      Try

        ' Shows a wait cursor and the RunningOverview status while printing; the Finally restores
        ' both.
        Me.Cursor = Cursors.WaitCursor
        Dim myStatus As GuiStatus = GuiStatus.RunningOverview
        UpdateStatusBar(myStatus)
        ' Invoke runs the print command synchronously, so the Finally resets the status only after
        ' printing returns.
        Invoke(New PrintButtonDelegate(AddressOf DoSelectMenuCommand), GUIMainToolBar_gui.printbutton)

      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)

      Finally
        Try
          Me.Cursor = Cursors.Default

          UpdateStatusBar(GuiStatus.Idle)
        Catch ex As Exception
          _exceptionHandler.HandleException(ex, True)
        End Try
      End Try
    End Sub

    Private Sub OnAlertArchivalManagerComplete(ByVal sender As Object, ByVal e As ControllerEmulation.EmulatorStatus_e)
      Try
        Select Case e
          ' Only EmulatorRunning shows ProcessingAlerts. Every other status value resets the bar
          ' to Idle.
          Case ControllerEmulation.EmulatorStatus_e.EmulatorRunning
            UpdateStatusBar(GuiStatus.ProcessingAlerts)

          Case Else
            'its done reset the gui
            UpdateStatusBar(GuiStatus.Idle)

        End Select
      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub



    Private Sub FilterChangedDelegate(ByVal sender As Object, ByVal e As IMSCore.OverviewFilters) Handles _toolbarmgr.FilterChanged
      Try
        ' The toolbar's filters go to the overview and to the form's copy, keeping both in step.
        ovwOverview.Filters = e
        _overviewFilters = e
        ' The overview is recomputed only if no analysis has run. A report view is then redrawn
        ' with the new filters.
        If Not ovwOverview.AnalysisRun Then
          ovwOverview.UpdateOverview()
        End If
        If ovwOverview.IsReport Then
          ovwOverview.DisplayReport()
        End If

        ovwOverview.Refresh()

      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

    Private Sub ctlProgramHeader1_SmartStackValueChanged(ByVal sender As Object) Handles ctlProgramHeader1.SmartStackValueChanged
      Try
        ' A smart-stack change re-runs the emulation so the runtimes and Gantt view reflect the
        ' new value.
        RunControllerEmulation(_selectedController)

      Catch ex As Exception
        _exceptionHandler.HandleException(ex, True)
      End Try
    End Sub

End Class
