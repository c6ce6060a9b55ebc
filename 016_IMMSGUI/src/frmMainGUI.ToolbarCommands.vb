' Handles the main form's toolbar and menu commands. The tlbMain click handler reads the command
' from the button's Tag, leaves retrieve mode and passes the command to DoSelectMenuCommand. That
' method runs on the UI thread and records navigation in _screenManager. It then handles back,
' help, print, verify, add/delete, program and home, and finishes with the shared toolbar, view
' and menu updates. Add and delete go through processControllerAddorDelete, which asks the user
' through choice dialogs, builds an IMMSCommand and runs it with CommandHandlers.ExecuteCommand; a
' confirmed delete ends in DeleteDevice. The system object _Priam is shared state that the refresh
' methods push into the tree, home screen, system info and non-water-window controls.
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports L337Toolkit
Imports ControllerEmulation
Imports App.Irrigation
Imports IMMSGUIEnumerations

Partial Public Class frmMainGUI
	Inherits System.Windows.Forms.Form

        '    VB COMMENT SETUP TOOL
        '****************************************************************************
        'Routine Name: SetWindowTitle(a_strText as string)
        'User Comment: SetWindowTitle from main gui
        'Incomming Parameters: a_strtext as string
        'Return Values:
        '****************************************************************************
    Private Sub SetWindowTitle(ByVal a_strText As String)
        Try

            ' When called from a worker thread, the method calls itself again through Invoke on
            ' the UI thread with the same text and waits for it to finish. Only the Else branch
            ' touches the form, so the title is only set from the thread that owns the form.
            If Me.InvokeRequired Then
                Dim d As SetStatusTextCallback = New SetStatusTextCallback(AddressOf SetWindowTitle)
                Me.Invoke(d, New Object() {a_strText})
            Else
                ' One of four localized format strings is chosen from two flags, demo and ET, and
                ' the caller's text is placed into it with String.Format. Example: not demo and ET
                ' off uses FRMG_IMMS0_925. The caller never sets the bare title directly.
                If (ApplicationFeaturesManager.IsDemo) Then
                    If ApplicationFeaturesManager.ETEnabled Then
                        a_strText = String.Format(I18n.GetString("FRMG_IMMSET0_922"), a_strText)
                    Else
                        a_strText = String.Format(I18n.GetString("FRMG_IMMS0_923"), a_strText)
                    End If
                Else
                    If ApplicationFeaturesManager.ETEnabled Then
                        a_strText = String.Format(I18n.GetString("FRMG_IMMSET0_924"), a_strText)
                    Else
                        a_strText = String.Format(I18n.GetString("FRMG_IMMS0_925"), a_strText)
                    End If
                End If
                Me.Text = a_strText
            End If

        Catch ex As Exception

            ' Exceptions go to the shared handler instead of being rethrown, so a failure while
            ' building the title does not reach the caller.
            _exceptionHandler.HandleException(ex, True) ' This is a fail safe function

        End Try

    End Sub


        '    VB COMMENT SETUP TOOL
        '****************************************************************************
        'Routine Name: RefreshSystem()
        'User Comment: RefreshSystem from main gui
        'Incomming Parameters:
        'Return Values:
        '****************************************************************************
    Private Sub RefreshSystem()
        Try

            ' The home list is rebuilt from the tree's current selection, then the same _Priam is
            ' given to the system info and non-water-window controls. There is no InvokeRequired
            ' check here, so callers must already be on the UI thread. Unlike
            ' RefreshSystemOnUiThread, it does not reassign the system object to the tree or home
            ' screen.
            scrHome.List(ltvLeftTree.IMMSSelected, _Priam)
            sysSystemInfo.SystemData = _Priam
            nwwSystemNWW.NonWWindows = _Priam.NonWaterWindows
            nwwSystemNWW.SystemDevice = _Priam

        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True) ' This is a fail safe function

        End Try
    End Sub

        '    VB COMMENT SETUP TOOL
        '****************************************************************************
        'Routine Name: RefreshSystemOnUiThread()
        'User Comment: RefreshSystemOnUiThread from main gui
        'Incomming Parameters:
        'Return Values:
        '****************************************************************************
    Private Sub RefreshSystemOnUiThread() Handles mnuIrrigationSummary.Click
        Try

            ' Worker-thread calls are marshalled through Invoke with a parameterless delegate, so
            ' all control updates below run on the UI thread.
            If Me.InvokeRequired Then
                Me.Invoke(New ReloadCallback(AddressOf RefreshSystemOnUiThread))
            Else
                ' The tree and home screen receive _Priam before List runs, so the list is built
                ' against the same system object that the tree now holds.
                ltvLeftTree.System_IMMS = _Priam
                scrHome.SystemObject = _Priam

                Call scrHome.List(ltvLeftTree.IMMSSelected, _Priam)

                sysSystemInfo.SystemData = _Priam
                nwwSystemNWW.NonWWindows = _Priam.NonWaterWindows
                nwwSystemNWW.SystemDevice = _Priam
            End If
        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True) ' This is a fail safe function

        End Try
    End Sub

    Private Sub OnExitClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ' Close raises the form's closing events synchronously, so an exception thrown by
            ' those handlers lands in the Catch below.
            Me.Close()

        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True) ' This is a fail safe function

        End Try

    End Sub


        '    VB COMMENT SETUP TOOL
        '****************************************************************************
        'Routine Name: DoSelectMenuCommand(ByVal a_Command As GUIMainToolBar_gui)
        'User Comment: DoSelectMenuCommand from main gui
        'Incomming Parameters: ByVal a_Command As GUIMainToolBar_gui
        'Return Values:
        '****************************************************************************
    Private Sub DoSelectMenuCommand(ByVal a_Command As GUIMainToolBar_gui)
        Try

            ' Calls from other threads are sent back through Invoke with the same command, so the
            ' whole dispatch below runs on the UI thread.
            If Me.InvokeRequired Then
                Dim d As SetToolBarCallback = New SetToolBarCallback(AddressOf DoSelectMenuCommand)
                Me.Invoke(d, New Object() {a_Command})
            Else
                Dim l_objClickedNode As CommanderTreenode
                ' The tree selection is captured before any navigation below changes it. The
                ' add/delete, program and home branches all work from this captured node.
                l_objClickedNode = Me.ltvLeftTree.IMMSSelected

                ' Back is replaced by the screen that _screenManager steps back to, so the rest of
                ' the method treats it as if that screen's button had been pressed. Only analysis,
                ' home, overview and program are pushed onto the history. Print, report, verify,
                ' add, delete and help are not recorded.
                If (a_Command = GUIMainToolBar_gui.backbutton) Then
                    a_Command = Me._screenManager.BackScreen()
                ElseIf a_Command = GUIMainToolBar_gui.analysisbutton OrElse a_Command = GUIMainToolBar_gui.homebutton OrElse a_Command = GUIMainToolBar_gui.overviewbutton OrElse a_Command = GUIMainToolBar_gui.programbutton Then
                    Me._screenManager.Add(a_Command)

                End If

                ' Only analysis, report and month set ApplicationScreen here. Program and home set
                ' it in their own branches further down, and all other commands leave it
                ' unchanged.
                Select Case a_Command
                    Case GUIMainToolBar_gui.analysisbutton
                        ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.Analysis
                    Case GUIMainToolBar_gui.reportbutton
                        ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.Report
                    Case GUIMainToolBar_gui.monthbutton
                        ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.Month
                End Select
                ' Help returns before the toolbar customisation and view refresh, so the visible
                ' screen stays as it was.
                If (a_Command = GUIMainToolBar_gui.helpbutton) Then
                    Me.ShowHelpManual()
                    Exit Sub
                End If
                ' The current screen is read after any Add or BackScreen above, so a print command
                ' picks its report from the screen being shown.
                Dim l_objItem As GUIMainToolBar_gui = Me._screenManager.CurrentScreen()
                ' Printing while the flow summary report control is visible takes priority over
                ' printing by screen. It builds a preview and exits without the toolbar and menu
                ' updates. Every other path clears PrintFlowReport.
                If Me.ctlACCFlowSummaryReport1.Visible AndAlso a_Command = GUIMainToolBar_gui.printbutton Then
                    Me.ctlACCFlowSummaryReport1.PrintFlowReport = True
                    Me.ovwOverview.SummaryReport = False

                    Dim l_objMyDataSet As IList
                    ' The data comes from the system's database path. If it returns Nothing, no
                    ' preview is shown, but the method still exits at the Exit Sub below.
                    l_objMyDataSet = Me.ctlACCFlowSummaryReport1.GetACCFlowSummaryReportDataSource(_Priam.DatabasePath)
                    If Not l_objMyDataSet Is Nothing Then
                        Dim l_objColInfoCollection As New ColInfoCollection
                        ' Column keys and captions are paired by index. Both arrays have ten
                        ' entries to match the loop from 0 to 9.
                        Dim l_arrayColumns As String() = New String() {"Site", "Controller", "Today", "Yesterday", "ThisWeek", "LastWeek", "ThisMonth", "LastMonth", "ThisYear", "LastYear"}

                        Dim l_arrayCaption As String() = New String() {I18n.GetString("CTLL_SITE_271"), _
                           I18n.GetString("CTLL_CONTROL_272"), I18n.GetString("CTLM_TODAY_135"), _
                           I18n.GetString("FRMG_YESTERD_926"), I18n.GetString("FRMG_THISWEE_927"), I18n.GetString("FRMG_LASTWEE_928"), _
                           I18n.GetString("FRMG_THISMON_929"), I18n.GetString("FRMG_LASTMON_930"), I18n.GetString("FRMG_THISYEA_931"), _
                           I18n.GetString("FRMG_LASTYEA_932")}
                        ' Width example: 970 / 10 gives 97 for every column except index 1
                        ' (Controller), which gets 97 + 70 = 167. That totals 9 × 97 + 167 = 1040
                        ' before AutoFitColumns is applied.
                        Dim MaxCol As Int16 = 970
                        Dim col2 As Single = MaxCol / 10
                        For i As Integer = 0 To 9
                            Dim l_objColInfo As New ColInfoForPrinting
                            ' The array is passed to Choose as its ParamArray, and Choose is
                            ' 1-based, so Choose(i + 1, array) returns element i of the array.
                            l_objColInfo.ColumnKey = Choose(i + 1, l_arrayColumns)
                            l_objColInfo.Caption = Choose(i + 1, l_arrayCaption)
                            Try
                                Select Case i
                                    Case 0
                                        col2 = MaxCol / 10
                                    Case 1
                                        col2 = (MaxCol / 10) + 70
                                    Case Else
                                        col2 = MaxCol / 10
                                End Select
                                l_objColInfo.ColumnWidth = col2
                            Catch ex As Exception

                            End Try
                            ' The visible position equals the loop index, so the printed column
                            ' order matches the array order.
                            l_objColInfo.VisiblePosition = i
                            l_objColInfoCollection.Add(l_objColInfo)
                        Next
                        l_objColInfoCollection.AutoFitColumns = True
                        ' The preview dialog opens modally, owned by this form, only when the
                        ' printer accepts the data and column set.
                        If (Me._ctlUltraReportPrinter.CanShowPreview(l_objMyDataSet, l_objColInfoCollection)) Then
                            Me._ctlUltraReportPrinter.UltraPrintPreviewDialog1.ShowDialog(Me)
                        End If
                    End If
                    Exit Sub
                Else
                    Me.ctlACCFlowSummaryReport1.PrintFlowReport = False
                End If
                ' Printing by screen works as follows. Overview prints the irrigation summary.
                ' Program opens the station events report only while the tab at index 3 is
                ' selected. Analysis and accflowsummary intentionally do nothing. Any other screen
                ' clears SummaryReport.
                If a_Command = GUIMainToolBar_gui.printbutton Then
                    Select Case l_objItem
                        Case GUIMainToolBar_gui.overviewbutton
                            Me.ovwOverview.SummaryReport = True
                            Me.ovwOverview.IrrigationSummaryReport(_Priam.DatabasePath)
                        Case GUIMainToolBar_gui.programbutton
                            If Me.tabControllerProgramming.Tabs(3).Selected Then
                                Dim l_dlgStationReport As New frmStationEventsReport
                                Dim l_controller As ControllerBase
                                ' Assigning the item to a ControllerBase requires the selected
                                ' tree node to hold a controller. Any cast failure goes to the
                                ' outer handler.
                                l_controller = Me.ltvLeftTree.IMMSSelected.IMMSItem
                                l_dlgStationReport.Controller = l_controller
                                l_dlgStationReport.ShowDialog()

                                Try
                                    ' A form shown with ShowDialog is not disposed when it closes,
                                    ' so it is disposed explicitly here.
                                    l_dlgStationReport.Dispose()
                                Catch ex As Exception

                                End Try
                            End If

                        Case GUIMainToolBar_gui.analysisbutton, GUIMainToolBar_gui.accflowsummary

                        Case Else
                            Me.ovwOverview.SummaryReport = False
                    End Select
                End If
                If a_Command = GUIMainToolBar_gui.addbutton OrElse _
                 a_Command = GUIMainToolBar_gui.deletebutton Then
                    ' The node captured before navigation is passed on, so add and delete act on
                    ' what was selected when the button was pressed.
                    Me.processControllerAddorDelete(a_Command, l_objClickedNode)
                ElseIf a_Command = GUIMainToolBar_gui.verifybutton Then
                    Try
                        ' Any earlier verification form is disposed and replaced, so each verify
                        ' run starts with a new form. That form is initialised with _Priam before
                        ' it is shown modally.
                        If _frmVerfification Is Nothing Then
                            _frmVerfification = New frmVerResults
                        Else
                            _frmVerfification.Dispose()
                            _frmVerfification = New frmVerResults
                        End If

                    Catch ex As Exception

                    End Try
                    _frmVerfification.Init(_Priam)
                    _frmVerfification.ShowDialog()
                    _frmVerfification.Dispose()

                ElseIf a_Command = GUIMainToolBar_gui.programbutton Then

                    ' Only a command given on the home screen follows the home screen's selection.
                    Dim l_blnFromHome As Boolean = ltvLeftTree.HomeMode
                    ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.program
                    ' HomeMode was read into l_blnFromHome before this line clears it. Reversing
                    ' the two lines would lose whether the command came from the home screen.
                    ltvLeftTree.HomeMode = False
                    ltvLeftTree.System_IMMS = _Priam

                    ' With no tree selection, the system node is selected as a fallback. If even
                    ' that is missing, the method exits before the toolbar and menu updates.
                    If l_objClickedNode Is Nothing Then
                        l_objClickedNode = ltvLeftTree.GetAndSelectSystemNode
                        ltvLeftTree.tvwMain.SelectedNode = l_objClickedNode

                        If l_objClickedNode Is Nothing Then
                            Exit Sub
                        End If
                    End If
                    ' Example: the home list has controller A selected while the tree shows site
                    ' S. The tree is moved to A and the method exits before the switch and refresh
                    ' steps below. It exits only when both objects exist and differ.
                    If l_blnFromHome AndAlso Not scrHome.SelectedObject Is Nothing AndAlso Not l_objClickedNode.IMMSItem Is Nothing AndAlso (Not l_objClickedNode.IMMSItem Is scrHome.SelectedObject) Then
                        ltvLeftTree.SelectNode(scrHome.SelectedObject)
                        Exit Sub
                    End If

                    ltvLeftTree.IMMSSelected = l_objClickedNode
                    ' The tree switches mode according to the item's type. Items of any other type
                    ' get no switch, but the common updates below still run.
                    If l_objClickedNode.IMMSItem.IMMSType = IMMSCommandType_e.STSystem Then
                        ltvLeftTree.SelectItemSwitchMode(l_objClickedNode, IMMSCommandType_e.STSystem)
                    ElseIf l_objClickedNode.IMMSItem.IMMSType = IMMSCommandType_e.Site Then
                        ltvLeftTree.SelectItemSwitchMode(l_objClickedNode, IMMSCommandType_e.Site)
                    ElseIf l_objClickedNode.IMMSItem.IMMSType = IMMSCommandType_e.Controller Then
                        ltvLeftTree.SelectItemSwitchMode(l_objClickedNode, IMMSCommandType_e.Controller)
                    End If

                ElseIf a_Command = GUIMainToolBar_gui.homebutton Then
                    ' Home follows the same steps as program, but sets HomeMode to True and has no
                    ' redirect based on the home screen's selection.
                    ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.home
                    ltvLeftTree.HomeMode = True
                    ltvLeftTree.System_IMMS = _Priam

                    If l_objClickedNode Is Nothing Then
                        l_objClickedNode = ltvLeftTree.GetAndSelectSystemNode
                        ltvLeftTree.tvwMain.SelectedNode = l_objClickedNode

                        If l_objClickedNode Is Nothing Then
                            Exit Sub
                        End If
                    End If


                    ' A system or site node switches directly. For a controller node, home shows
                    ' its site: the tree selection moves to the parent node, _commandType becomes
                    ' Site, and the switch uses Site mode.
                    If l_objClickedNode.IMMSItem.IMMSType = IMMSCommandType_e.STSystem Then
                        ltvLeftTree.SelectItemSwitchMode(l_objClickedNode, IMMSCommandType_e.STSystem)
                    ElseIf l_objClickedNode.IMMSItem.IMMSType = IMMSCommandType_e.Site Then
                        ltvLeftTree.SelectItemSwitchMode(l_objClickedNode, IMMSCommandType_e.Site)
                    ElseIf l_objClickedNode.IMMSItem.IMMSType = IMMSCommandType_e.Controller Then
                        ltvLeftTree.IMMSSelected = l_objClickedNode.Parent

                        _commandType = IMMSCommandType_e.Site
                        Call ltvLeftTree.SelectItemSwitchMode(l_objClickedNode, IMMSCommandType_e.Site)

                        ' IMMSSelected is read after the parent assignment and the switch.
                        ' _Priam.SelectedObject then takes the parent's item, and the home list is
                        ' rebuilt from the controller node with the extra True flag.
                        _Priam.SelectedObject = ltvLeftTree.IMMSSelected.IMMSItem
                        scrHome.List(l_objClickedNode, _Priam, True)
                    End If

                End If

                ' Shared tail, in order: the screen-specific click handling, then the toolbar
                ' customised for the command, then the main view refresh. The tools menu is
                ' updated only for program, overview and analysis. Because back was translated
                ' above, back lands here as its target screen.
                Call Me.HandleToolBarClick(a_Command)
                Me._toolbarmgr.CustomizeMainToolbar(a_Command)


                Call RefreshMainView()
                If a_Command = GUIMainToolBar_gui.programbutton Then
                    Call UpdateToolsMenu(mnuProgramming)
                ElseIf a_Command = GUIMainToolBar_gui.overviewbutton Then
                    Call UpdateToolsMenu(mnuOverview)
                ElseIf a_Command = GUIMainToolBar_gui.analysisbutton Then
                    Call UpdateToolsMenu(mnuAnalysis)

                End If
            End If
        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True) ' This is a fail safe function

        End Try

    End Sub


        '    VB COMMENT SETUP TOOL
        '****************************************************************************
        'Routine Name: DoSelectMenuCommand(ByVal sender As System.Object, ByVal e As ToolBarButtonClickEventArgs)
        'User Comment: DoSelectMenuCommand from main gui
        'Incomming Parameters: ByVal sender As System.Object
        '                      ByVal e As ToolBarButtonClickEventArgs
        'Return Values:
        '****************************************************************************
    Private Sub DoSelectMenuCommand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbMain.ButtonClick
        Try
            ' Focus is moved to txtBoxForFocus before the command runs.
            txtBoxForFocus.Focus()
            ' The button's Tag must hold a GUIMainToolBar_gui value. Any other Tag makes CType
            ' throw, and the exception goes to the handler below.
            Dim l_UIcmdSelected As GUIMainToolBar_gui = CType(e.Button.Tag, GUIMainToolBar_gui)
            ' Any toolbar click leaves retrieve mode: the flag is cleared and the normal panel
            ' replaces the retrieve panel before the command is dispatched.
            ApplicationFeaturesManager.RetrieveMode = False
            pnlRetrieveMode.Visible = False
            pnlNormalMode.Visible = True
            DoSelectMenuCommand(l_UIcmdSelected)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True) ' This is a fail safe function
        End Try
    End Sub


        '    VB COMMENT SETUP TOOL
        '****************************************************************************
        'Routine Name: processControllerAddorDelete(ByVal a_Command As GUIMainToolBar_gui, ByVal l_objClickedNode As CommanderTreenode)
        'User Comment: processControllerAddorDelete from main gui
        'Incomming Parameters: ByVal a_Command As GUIMainToolBar_gui
        '                      ByVal l_objClickedNode As CommanderTreenode
        'Return Values:
        '****************************************************************************
    Private Sub processControllerAddorDelete(ByVal a_Command As GUIMainToolBar_gui, ByVal l_objClickedNode As CommanderTreenode)
        ' The dialogs are declared outside the Try so the Finally block can dispose them on every
        ' exit path, including each Exit Sub.
        Dim l_dlgDeleteDevice As frmDeleteDevice
        Dim l_dlgAddDevice As frmAddDevice
        Dim l_newImmsCommand As IMMSCommand
        Try
            If (a_Command = GUIMainToolBar_gui.addbutton) Then
                Dim l_objAddSubMenuCommand As IMMSCommand
                Dim l_frmAdd As frmAdd
                ' The selected node's type chooses the add dialog: a system node offers a site, a
                ' site node a controller, and a controller node a station. The radio button the
                ' user checks then picks the IMMSCommand.
                If Not l_objClickedNode Is Nothing Then
                    Select Case l_objClickedNode.IMMSItem.IMMSType
                        Case IMMSCommandType_e.STSystem
                            l_dlgAddDevice = New frmAddDevice(IMMSAddType.siteAdd, l_objClickedNode)

                        Case IMMSCommandType_e.Site
                            l_dlgAddDevice = New frmAddDevice(IMMSAddType.controllerAdd, l_objClickedNode)

                        Case IMMSCommandType_e.Controller
                            l_dlgAddDevice = New frmAddDevice(IMMSAddType.stationAdd, l_objClickedNode)

                    End Select
                    l_dlgAddDevice.StartPosition = FormStartPosition.CenterScreen
                    l_dlgAddDevice.ShowDialog()
                    If l_dlgAddDevice.radSite.Checked Then
                        l_frmAdd = New frmAdd(IMMSAddType.siteAdd, l_objClickedNode)
                        l_objAddSubMenuCommand = New IMMSCommand(IMMSCommandType_e.STSystem, IMMSMenuCommand_e.Add_Site, "")
                    ElseIf l_dlgAddDevice.radController.Checked Then
                        l_frmAdd = New frmAdd(IMMSAddType.controllerAdd, l_objClickedNode)
                        l_objAddSubMenuCommand = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.Add_Controller, "")
                    ElseIf l_dlgAddDevice.radStation.Checked Then
                        If TypeOf l_objClickedNode.IMMSItem Is ACCController Then
                            ' Remaining capacity is MaxStations minus the current station count,
                            ' and only exactly zero blocks the add. Example: with MaxStations 48,
                            ' a count of 48 gives 0 and shows the warning; a count of 47 gives 1
                            ' and the add proceeds.
                            If CType(CType(l_objClickedNode.IMMSItem, ACCController).Rules.MaxStations - CType(l_objClickedNode.IMMSItem, ControllerBase).GetStationCount(), Int32) = 0 Then
                                ' max point addresses have been set.. can't add more 
                                MessageBox.Show(I18n.GetString("FRMG_THISCON_933"), I18n.GetString("FRMG_MAXIMUM_934"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit Sub
                            End If
                            l_frmAdd = New frmAdd(IMMSAddType.stationAdd, l_objClickedNode)
                            l_objAddSubMenuCommand = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Add_Station, "")
                        ElseIf TypeOf l_objClickedNode.IMMSItem Is BController Then
                            If CType(CType(l_objClickedNode.IMMSItem, BController).Rules.MaxStations - CType(l_objClickedNode.IMMSItem, ControllerBase).GetStationCount(), Int32) = 0 Then
                                ' max point addresses have been set.. can't add more 
                                MessageBox.Show(I18n.GetString("FRMG_THISCON_933"), I18n.GetString("FRMG_MAXIMUM_934"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit Sub
                            End If
                            l_frmAdd = New frmAdd(IMMSAddType.stationAdd, l_objClickedNode)
                            l_objAddSubMenuCommand = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Add_Station, "")
                        End If
                    ElseIf (l_dlgAddDevice.result = System.Windows.Forms.DialogResult.Yes) Then
                        l_frmAdd = New frmAdd(IMMSAddType.siteAdd, l_objClickedNode)
                        l_objAddSubMenuCommand = New IMMSCommand(IMMSCommandType_e.STSystem, IMMSMenuCommand_e.Add_Site, "")
                        Call CommandHandlers.ExecuteCommand(l_objAddSubMenuCommand, _Priam, l_objClickedNode, AddressOf HandleMenuToolbarCommand_, True, Nothing, "", 0)
                    End If
                    ' The command runs only when the dialog was not cancelled. Add_Station exits
                    ' here, so only site and controller adds go on to select the new item in the
                    ' tree.
                    If Not l_dlgAddDevice.Cancelled Then
                        Call CommandHandlers.ExecuteCommand(l_objAddSubMenuCommand, _Priam, l_objClickedNode, AddressOf HandleMenuToolbarCommand_, True, Nothing, "", 0)
                        If l_objAddSubMenuCommand.Command = IMMSMenuCommand_e.Add_Station Then
                            Exit Sub
                        End If
                    End If
                End If
                Dim l_NewItem
                ' The new item is read from SiteControllerBuilder. When it is set, the tree
                ' selects it. This step is also reached when no node was selected.
                l_NewItem = SiteControllerBuilder.NewItem
                If Not l_NewItem Is Nothing Then
                    ltvLeftTree.SelectNewAddedItem(SiteControllerBuilder.NewItem)
                End If
            ElseIf (a_Command = GUIMainToolBar_gui.deletebutton) Then
                ' Delete works by node type. A system node is refused with a warning. A site node
                ' runs Delete_site directly. A controller node opens a dialog where the user
                ' chooses between deleting the controller and deleting a station.
                If Not l_objClickedNode Is Nothing Then
                    Select Case l_objClickedNode.IMMSItem.IMMSType
                        Case IMMSCommandType_e.STSystem
                            MessageBox.Show(I18n.GetString("FRMG_UNABLET_935"), I18n.GetString("FRMD_DELETED_880"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Case IMMSCommandType_e.Site
                            l_newImmsCommand = New IMMSCommand(IMMSCommandType_e.Site, IMMSMenuCommand_e.Delete_site, "")
                            Call CommandHandlers.ExecuteCommand(l_newImmsCommand, _Priam, l_objClickedNode, AddressOf HandleMenuToolbarCommand_, True, Nothing, "", 0)
                        Case IMMSCommandType_e.Controller
                            l_dlgDeleteDevice = New frmDeleteDevice(l_newImmsCommand)
                            l_dlgDeleteDevice.StartPosition = FormStartPosition.CenterScreen
                            Dim msg As String
                            If (TypeOf l_objClickedNode.IMMSItem Is BController) Then

                                ' The label has the form "[name (address) ] on [site]". Example:
                                ' controller North at address 5 on site Park gives "[North (5) ]
                                ' on [Park]". The same text is used in the dialog title and both
                                ' radio captions.
                                msg = "[" & CType(l_objClickedNode.IMMSItem, BController).ControllerName _
                                   & " (" & CType(l_objClickedNode.IMMSItem, BController).ControllerAddress _
                                   & ") ] on [" & CType(l_objClickedNode.IMMSItem, BController).Site.SiteName & "]" ' for now all of these deletes will be the same


                            ElseIf (TypeOf l_objClickedNode.IMMSItem Is ACCController) Then

                                msg = "[" & CType(l_objClickedNode.IMMSItem, ACCController).ControllerName _
                                   & " (" & CType(l_objClickedNode.IMMSItem, ACCController).ControllerAddress _
                                   & ") ] on [" & CType(l_objClickedNode.IMMSItem, ACCController).Site.SiteName & "]" ' for now all of these deletes will be the same

                            End If
                            l_dlgDeleteDevice.Text = String.Format(I18n.GetString("FRMG_DELETED_936"), msg)
                            l_dlgDeleteDevice.radStation.Text = String.Format(I18n.GetString("FRMG_STATION_937"), msg)
                            l_dlgDeleteDevice.radController.Text = String.Format(I18n.GetString("FRMG_CONTROL_938"), msg)

                            l_dlgDeleteDevice.ShowDialog()
                            If (l_dlgDeleteDevice.radController.Checked) Then
                                l_newImmsCommand = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Delete_Controller, "")
                            ElseIf (l_dlgDeleteDevice.radStation.Checked) Then
                                l_newImmsCommand = New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Delete_Station, "")
                            End If
                            If Not l_dlgDeleteDevice.Cancelled Then
                                Call CommandHandlers.ExecuteCommand(l_newImmsCommand, _Priam, l_objClickedNode, AddressOf HandleMenuToolbarCommand_, True, Nothing, "", 0)
                                ' A station delete exits here, so the tree selection is not moved
                                ' to the parent.
                                If (l_newImmsCommand.Command = IMMSMenuCommand_e.Delete_Station) Then
                                    Exit Sub
                                End If
                            End If
                    End Select
                    ' After a site or controller delete, the tree moves to the parent only when
                    ' CommandHandlers reports Yes as its last dialog result. Any other result
                    ' leaves the selection unchanged.
                    If CommandHandlers.LastDialogResult = System.Windows.Forms.DialogResult.Yes Then
                        DeleteDevice(l_objClickedNode)
                    Else
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True) ' This is a fail safe function

        Finally
            ' The dialogs are disposed whether the method finished, exited early or failed.
            If Not l_dlgAddDevice Is Nothing Then
                l_dlgAddDevice.Dispose()
            End If

            If Not l_dlgDeleteDevice Is Nothing Then
                l_dlgDeleteDevice.Dispose()
            End If


        End Try

    End Sub

        '    VB COMMENT SETUP TOOL
        '****************************************************************************
        'Routine Name: DeleteDevice(ByVal l_objClickedNode As CommanderTreenode)
        'User Comment: DeleteDevice from main gui
        'Incomming Parameters: ByVal l_objClickedNode As CommanderTreenode
        'Return Values:
        '****************************************************************************
    Private Sub DeleteDevice(ByVal l_objClickedNode As CommanderTreenode)
        Dim l_SelectedType As IMMSCommandType_e
        Try
            ' The item's type is copied into l_SelectedType for the three known types. Any other
            ' type leaves the enum's default value. SelectParent then receives both the node and
            ' that type.
            If l_objClickedNode.IMMSItem.IMMSType = IMMSCommandType_e.Site Then
                l_SelectedType = IMMSCommandType_e.Site

            ElseIf l_objClickedNode.IMMSItem.IMMSType = IMMSCommandType_e.STSystem Then
                l_SelectedType = IMMSCommandType_e.STSystem

            ElseIf l_objClickedNode.IMMSItem.IMMSType = IMMSCommandType_e.Controller Then
                l_SelectedType = IMMSCommandType_e.Controller
            End If
            ltvLeftTree.SelectParent(l_objClickedNode, l_SelectedType)

        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True) ' This is a fail safe function

        End Try

    End Sub


End Class
