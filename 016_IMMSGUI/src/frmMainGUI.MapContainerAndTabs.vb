' Handles the main form's events for the shared map container, the system, site and controller
' programming tabs, the main toolbar, language changes, backup restore and archival alerts.
' Selecting a device through _Priam.SelectionChanged moves the single ctlMapContainer1 between the
' three programming tab controls or the home screen, so that it shows only on that level's map
' tab. Commands raised from the map are matched to a left-tree node and passed to the
' GUICommCommands handler for their level. Map selections made in navigation mode go the other
' way: they drive the tree, the application screen and the active map tab. Every handler reports
' its own exceptions through _exceptionHandler instead of letting them reach the caller.
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports ValviRex.mdlDeclarations
Imports ValviRex
Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics
Imports GenericCommManager
Imports ControllerEmulation
Imports IMSCore.CoreFramework
Imports Infragistics.Win.UltraWinToolbars
Imports System.ComponentModel

Imports System.ComponentModel.Design
Imports BellaNia
Imports GenericCommManager.CustomEventArgs
Imports System.IO
Imports Infragistics.Win.UltraWinGrid
Imports System.Data.SqlClient
Imports IMSCore

Imports IMSGUI.GUICommCommands
Imports ACCCommLib
Imports DraraRen.GlobalUtility
Imports RenvaVio
Imports Skydda.IMMS.SecurityFoundations.SecurityUtilities
Imports Skydda.IMMS.SecurityFoundations.IMMS_Authenticator
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports IMSGUI.ACC.GUI.Zones
Imports IMSGUI.GUI_Custom_Form
Imports IMMSACCComm.ACC_Supporting_Code
Imports IMSCore.ACC.GUI.ctlACCEmulator
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports IMMSGUIEnumerations
Imports IMSGUI.SelectionObjects
Imports IMSGUI.HelpSupport
Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form

#Region "Private Loading Methods"
    ''' <summary>
    ''' Reads the language from ApplicationFeaturesManager rather than from the event, and stores a
    ''' display name and culture code for it. A language not listed leaves _settings as it was, but
    ''' both saves still run.
    ''' </summary>
    Private Sub SaveLanguageSettings(ByVal This As Object) Handles _Priam.LanguageChanged
        Try

            Select Case ApplicationFeaturesManager.Language
                Case ITranslation.translationLanguage.english
                    _settings.Language = "English"
                    _settings.Culture = "en-US"
                Case ITranslation.translationLanguage.spanish
                    _settings.Language = "Spanish"
                    _settings.Culture = "es-MX"
                Case ITranslation.translationLanguage.chinese
                    _settings.Language = "Chinese"
                    _settings.Culture = "zh-CN"
                Case ITranslation.translationLanguage.italian
                    _settings.Language = "Italian"
                    _settings.Culture = "it-IT"
                Case ITranslation.translationLanguage.german
                    _settings.Language = "German"
                    _settings.Culture = "de-DE"
                Case ITranslation.translationLanguage.french
                    _settings.Language = "French"
                    _settings.Culture = "fr-FR"
            End Select
            ' The database is saved before the settings XML is written, and both run whichever
            ' case matched.
            SaveDatabase()
            DatabaseFunctions.SaveSettingsXML(_settings, _Priam)

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Shows a wait cursor and Printing status, then runs the ordinary print toolbar command for
    ''' the flow summary report. The Finally block restores the cursor and Ready status even when
    ''' the command throws. Its own Try lets a failure there be reported as well.
    ''' </summary>
    Private Sub InvokePrintButton(ByVal This As Object) Handles ctlACCFlowSummaryReport1.PrintReport

        Try

            Me.Cursor = Cursors.WaitCursor
            UpdateStatusBar(GuiStatus.Printing)
            ' Invoke runs DoSelectMenuCommand synchronously on the form's thread, so the Finally
            ' reset happens only after the print command has returned.
            Me.Invoke(New PrintButtonDelegate(AddressOf DoSelectMenuCommand), GUIMainToolBar_gui.printbutton)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            Try
                Me.Cursor = Cursors.Default
                UpdateStatusBar(GuiStatus.Ready)
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a restore file only when it lies directly in the Data\Bak folder under the common
    ''' application data path. Both sides have backslashes turned into forward slashes before the
    ''' compare. For example, a file at &lt;common&gt;\Data\Bak\backup1.bak gives the directory
    ''' "&lt;common&gt;/Data/Bak", which matches. A file that does not exist skips the check
    ''' entirely.
    ''' </summary>
    Private Sub ValidateRestoreFile(ByVal sender As Object, ByVal e As CancelEventArgs) Handles RestoreFileDialog.FileOk
        Try
            Dim restoreFile As New FileInfo(RestoreFileDialog.FileName)
            If restoreFile.Exists AndAlso restoreFile.Directory.FullName.Replace("\", "/") <> (ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak").Replace("\", "/") Then
                MessageBox.Show(String.Format(I18n.GetString("FRMG_INVALID_977"), ApplicationFeaturesManager.CommonApplicationDataFolderPath), I18n.GetString("FRMG_RESTORE_978"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Cancelling FileOk keeps the dialog open so the user can pick another file.
                e.Cancel = True
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only "System Map View" has an effect. "SystemHardware" and any other key do nothing.
    ''' </summary>
    Private Sub HandleSystemTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles tabSystemProgramming.ActiveTabChanged
        Try
            If e.Tab.Key.Length > 0 Then
                Select Case e.Tab.Key
                    Case "SystemHardware"
                    Case "System Map View"
                        ' Shows the map panel, then switches the controller and site tab controls
                        ' to their map tabs too, so all three levels show the map view together.
                        SplitContainer1.Panel2Collapsed = False
                        Try
                            If ApplicationFeaturesManager.GraphicsEnabled Then
                                tabControllerProgramming.SelectedTab = tabControllerProgramming.Tabs("Controller Map View")
                                tabSiteProgramming.SelectedTab = tabSiteProgramming.Tabs("Site Map View")
                            End If
                        Catch ex As Exception
                            _exceptionHandler.HandleException(ex, True)
                        End Try
                End Select
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Routes a controller command raised from the map. A command with no ObjectRef is ignored.
    ''' Otherwise the tree node for the object is found and selected, and it goes to
    ''' HandleControllerCommand. ObjectRef must be castable to ISystemDevice and IIMMSCommander; a
    ''' failed cast lands in the catch.
    ''' </summary>
    Private Sub HandleControllerCommandEvent(ByVal sender As Object, ByVal command As IMMSCommand) Handles ctlMapContainer1.DoControllerMapComm
        Dim node As CommanderTreenode
        Try
            If command.ObjectRef Is Nothing Then
                Return
            End If
            node = ltvLeftTree.GetNodeByDevice(DirectCast(command.ObjectRef, ISystemDevice))
            If node IsNot Nothing Then
                ltvLeftTree.SetSelectedObject(node)
                GUICommCommands.HandleControllerCommand(command, node, _Priam, Nothing, 0, False)
                Return
            End If
            ' When the tree has no node for the object, the object itself is selected and wrapped
            ' in a new CommanderTreenode. The command handler therefore always receives a node.
            ltvLeftTree.SetSelectedObject(command.ObjectRef)
            node = New CommanderTreenode(command.ObjectRef)
            node.IMMSItem = DirectCast(command.ObjectRef, IIMMSCommander)
            GUICommCommands.HandleControllerCommand(command, node, _Priam, Nothing, 0, False)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same lookup-or-wrap steps as the controller handler, but dispatches to
    ''' HandleSiteCommand.
    ''' </summary>
    Private Sub HandleSiteCommandEvent(ByVal sender As Object, ByVal command As IMMSCommand) Handles ctlMapContainer1.DoSiteMapComm
        Dim node As CommanderTreenode
        Try
            If command.ObjectRef Is Nothing Then
                Return
            End If
            node = ltvLeftTree.GetNodeByDevice(DirectCast(command.ObjectRef, ISystemDevice))
            If node IsNot Nothing Then
                ltvLeftTree.SetSelectedObject(node)
                GUICommCommands.HandleSiteCommand(command, node, _Priam, Nothing, 0, False)
                Return
            End If
            ltvLeftTree.SetSelectedObject(command.ObjectRef)
            node = New CommanderTreenode(command.ObjectRef)
            node.IMMSItem = DirectCast(command.ObjectRef, IIMMSCommander)
            GUICommCommands.HandleSiteCommand(command, node, _Priam, Nothing, 0, False)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same lookup-or-wrap steps as the controller handler, but dispatches to
    ''' HandleSystemCommand.
    ''' </summary>
    Private Sub HandleSystemCommandEvent(ByVal sender As Object, ByVal command As IMMSCommand) Handles ctlMapContainer1.DoSystemMapComm
        Dim node As CommanderTreenode
        Try
            If command.ObjectRef Is Nothing Then
                Return
            End If
            node = ltvLeftTree.GetNodeByDevice(DirectCast(command.ObjectRef, ISystemDevice))
            If node IsNot Nothing Then
                ltvLeftTree.SetSelectedObject(node)
                GUICommCommands.HandleSystemCommand(command, node, _Priam, Nothing, 0, False)
                Return
            End If
            ltvLeftTree.SetSelectedObject(command.ObjectRef)
            node = New CommanderTreenode(command.ObjectRef)
            node.IMMSItem = DirectCast(command.ObjectRef, IIMMSCommander)
            GUICommCommands.HandleSystemCommand(command, node, _Priam, Nothing, 0, False)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' After the system is saved under a new name, copies its map folder under Data\Maps to the new
    ''' folder name, then points every map reference at the new folder. Copying is done with
    ''' overwrite set to False.
    ''' </summary>
    Private Sub _Priam_SavedAs(ByVal System As Object, ByVal strSourceDirectory As String, ByVal strDestinationDirectory As String) Handles _Priam.SavedAs
        Try
            Dim sourcePath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & strSourceDirectory
            ' Stays empty when the source folder is missing. Directory.Exists then returns False
            ' for it, and no reference is rewritten.
            Dim destinationPath As String = ""
            If Directory.Exists(sourcePath) Then
                destinationPath = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & strDestinationDirectory
                Try
                    My.Computer.FileSystem.CopyDirectory(sourcePath, destinationPath, False)
                Catch ex As Exception
                    _exceptionHandler.HandleException(ex, True)
                End Try
            End If
            ' This also runs when the copy failed but the destination folder already existed.
            If Directory.Exists(destinationPath) Then
                Dim bMapRefchanged As Boolean = False
                For Each _ref As SMMapReference In _Priam.Maps
                    ' Only the file name of the old URI is kept. For example,
                    ' "<common>\Data\Maps\A\plant.map" saved as "B" becomes
                    ' "<common>\Data\Maps\B\plant.map", whatever folder it pointed to before.
                    Dim newURI As String = destinationPath & "\" & Path.GetFileName(_ref.MapURI)
                    _ref.MapURI = newURI
                    bMapRefchanged = True
                Next
                Using _conn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    ' Writes back only when at least one map reference was rewritten. The
                    ' connection is disposed when the Using block ends.
                    If bMapRefchanged Then _Priam.WriteToDB(_conn)
                End Using

            End If


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Passes the map reference raised by the map container to the selected-object panel so its
    ''' properties are shown again.
    ''' </summary>
    Private Sub ctlMapContainer1_RefreshMapProps(ByVal System As Object, ByVal mapReference As SMMapReference) Handles ctlMapContainer1.RefreshMapProps

        Try
            ctlSelectedObjectContainer1.PopulateMapRef(mapReference)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the clicked graphic is linked to an ILinkableClientObject and the map was
    ''' last published in Navigation mode. The selection then moves the tree, and for controllers
    ''' and location groups it also moves the matching map tab. Other linkable objects only select
    ''' their tree node. The object must also be an ISystemDevice for SelectNode.
    ''' </summary>
    Private Sub ctlMapContainer1_SelectionChanged(ByVal sender As Object, ByVal graphicObject As SMGraphicObject) Handles ctlMapContainer1.SelectionChanged
        Try
            If graphicObject.ClientObjectRef IsNot Nothing AndAlso TypeOf graphicObject.ClientObjectRef Is ILinkableClientObject Then
                Dim clientObject As ILinkableClientObject = DirectCast(graphicObject.ClientObjectRef, ILinkableClientObject)
                Dim selectMapTab As Boolean = False
                If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.Navigation Then
                    If TypeOf clientObject Is ILinkableControllerObject Then
                        ' A controller takes the tree out of home mode. If the screen is not
                        ' already Programming, the tree gets _Priam as its system before the
                        ' screen changes.
                        ltvLeftTree.HomeMode = False
                        If ApplicationFeaturesManager.ApplicationScreen <> ApplicationScreen_e.Programming Then
                            ltvLeftTree.System_IMMS = _Priam
                            ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.Programming
                        End If
                        selectMapTab = True
                    ElseIf TypeOf clientObject Is ILinkableLocationGroupObject Then
                        selectMapTab = True
                    End If
                    ltvLeftTree.SelectNode(DirectCast(clientObject, ISystemDevice))
                    ' Controllers open "Controller Map View" and location groups open "Site Map
                    ' View".
                    If selectMapTab Then
                        If TypeOf clientObject Is ILinkableControllerObject Then
                            tabControllerProgramming.SelectedTab = tabControllerProgramming.Tabs("Controller Map View")
                        ElseIf TypeOf clientObject Is ILinkableLocationGroupObject Then
                            tabSiteProgramming.SelectedTab = tabSiteProgramming.Tabs("Site Map View")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the analysis control when it asks for the flow reporting screen.
    ''' </summary>
    Private Sub RunDeferredTask(ByVal This As Object) Handles anaAnalysis.SwitchToFlowReportingScreen
        Try
            DisplayFlowSummaryReport()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the system tab handler: choosing "Site Map View" shows the map panel and, when
    ''' graphics are enabled, moves the controller and system tab controls to their map tabs.
    ''' </summary>
    Private Sub HandleSiteTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles tabSiteProgramming.ActiveTabChanged
        Try
            If e.Tab.Key.Length > 0 AndAlso e.Tab.Key = "Site Map View" Then
                SplitContainer1.Panel2Collapsed = False
                Try
                    If ApplicationFeaturesManager.GraphicsEnabled Then
                        tabControllerProgramming.SelectedTab = tabControllerProgramming.Tabs("Controller Map View")
                        tabSystemProgramming.SelectedTab = tabSystemProgramming.Tabs("System Map View")
                    End If
                Catch ex As Exception
                    _exceptionHandler.HandleException(ex, True)
                End Try
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling here means the toolbar customize dialog is never shown.
    ''' </summary>
    Private Sub UltraToolbarsManager1_BeforeDisplayCustomizeDialog(ByVal sender As Object, ByVal e As BeforeDisplayCustomizeDialogEventArgs) Handles UltraToolbarsManager1.BeforeDisplayCustomizeDialog
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Each tool's Tag holds its GUIMainToolBar_gui value. Any click leaves retrieve mode and shows
    ''' the normal panel before the command runs.
    ''' </summary>
    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Try
            Dim button As GUIMainToolBar_gui = CType(e.Tool.Tag, GUIMainToolBar_gui)
            ' Moves focus to txtBoxForFocus before the command runs, taking it from whichever
            ' control held it.
            txtBoxForFocus.Focus()
            ApplicationFeaturesManager.RetrieveMode = False
            pnlRetrieveMode.Visible = False
            pnlNormalMode.Visible = True
            If button = GUIMainToolBar_gui.monthbutton Or button = GUIMainToolBar_gui.reportbutton Then
                If TypeOf e.Tool Is StateButtonTool Then
                    ' Unchecking a Month or Report state button does nothing. Only the click that
                    ' checks it runs a command.
                    If Not DirectCast(e.Tool, StateButtonTool).Checked Then
                        Return
                    End If
                    ' Past the early return, Checked is always True, so reportbutton stays
                    ' reportbutton and monthbutton stays monthbutton.
                    If button = GUIMainToolBar_gui.reportbutton Then
                        If DirectCast(e.Tool, StateButtonTool).Checked Then
                            button = GUIMainToolBar_gui.reportbutton
                        Else
                            button = GUIMainToolBar_gui.monthbutton
                        End If
                    ElseIf DirectCast(e.Tool, StateButtonTool).Checked Then
                        button = GUIMainToolBar_gui.monthbutton
                    Else
                        button = GUIMainToolBar_gui.reportbutton
                    End If
                End If
                DoSelectMenuCommand(button)
                Return
            End If
            DoSelectMenuCommand(button)
            ' After the overview command runs, the "Month" state button on the first toolbar is
            ' set checked.
            If button = GUIMainToolBar_gui.overviewbutton Then
                DirectCast(UltraToolbarsManager1.Toolbars(0).Tools("Month"), StateButtonTool).Checked = True
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Holds the controller most recently selected while graphics are enabled. It is declared
    ''' WithEvents so this form can handle its events.
    ''' </summary>
    Private WithEvents ActiveController As ControllerBase
    ''' <summary>
    ''' Runs on every device selection. Nothing, or graphics being disabled, leaves the map where it
    ''' is. The first TypeOf test that matches picks the level. A device that is none of the three
    ''' types is ignored.
    ''' </summary>
    Private Sub MoveMapContainer(ByVal _device As ISystemDevice) Handles _Priam.SelectionChanged

        Try
            'The logic here is that the map view can be shared by all controller level tabs
            If Not _device Is Nothing Then
                If Not ApplicationFeaturesManager.GraphicsEnabled Then Return
                If TypeOf (_device) Is ControllerBase Then
                    ActiveController = DirectCast(_device, ControllerBase)
                    ' The emulator is started only once for each controller, guarded by
                    ' HasRunEmulator, before the map is moved to the controller level.
                    If (Not ActiveController.HasRunEmulator) Then
                        ActiveController.RunEmulator(True)
                    End If
                    MoveMapContainer(CommandLevel_e.ControllerLevel)
                ElseIf TypeOf (_device) Is SiteBase Then
                    MoveMapContainer(CommandLevel_e.SiteLevel)
                ElseIf TypeOf (_device) Is ISystem Then
                    MoveMapContainer(CommandLevel_e.SystemLevel)
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Makes ctlMapContainer1 a shared control of exactly one place: the home screen, or the tab
    ''' control for the given level. On the home screen it returns early if the home tabs already
    ''' hold it, whatever the level. On other screens it returns if the target level's tab control
    ''' already holds it.
    ''' </summary>
    Public Sub MoveMapContainer(ByVal level As CommandLevel_e)

        Try
            'The logic here is that the map view can be shared by all controller level tabs
            If ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.Home Then
                'If map is a child of the home screen tabs then return
                If scrHome.UltraTabControl1.SharedControls.Contains(Me.ctlMapContainer1) Then
                    Return
                End If
            Else
                Select Case level
                    Case CommandLevel_e.SystemLevel
                        If tabSystemProgramming.SharedControls.Contains(Me.ctlMapContainer1) Then
                            Return
                        End If
                    Case CommandLevel_e.SiteLevel
                        If tabSiteProgramming.SharedControls.Contains(Me.ctlMapContainer1) Then
                            Return
                        End If
                    Case CommandLevel_e.ControllerLevel
                        If tabControllerProgramming.SharedControls.Contains(Me.ctlMapContainer1) Then
                            Return
                        End If
                End Select
            End If
            'remove shared control from all objects
            If tabSiteProgramming.SharedControls.Contains(Me.ctlMapContainer1) Then tabSiteProgramming.SharedControls.Remove(Me.ctlMapContainer1)
            If tabControllerProgramming.SharedControls.Contains(Me.ctlMapContainer1) Then tabControllerProgramming.SharedControls.Remove(Me.ctlMapContainer1)
            If tabSystemProgramming.SharedControls.Contains(Me.ctlMapContainer1) Then tabSystemProgramming.SharedControls.Remove(Me.ctlMapContainer1)


            ' The map has already been detached from all three programming tab controls, so in
            ' home mode it ends up only on the home screen.
            If Me.ltvLeftTree.HomeMode Then
                scrHome.AddMapContainer(Me.ctlMapContainer1)
                Return
            End If


            ' The map is added as a shared control of the level's tab control and excluded from
            ' every tab except that level's map tab. For example, selecting a site while the map
            ' sat on the controller tabs removes it there and adds it to the site tabs. It is
            ' excluded from every site tab except "Site Map View", so it shows only there.
            Select Case level
                Case CommandLevel_e.SystemLevel

                    tabSystemProgramming.SharedControls.Add(Me.ctlMapContainer1)
                    'This will remove the map view from all other tabs
                    Dim enu = tabSystemProgramming.Tabs.GetEnumerator
                    While enu.MoveNext
                        Dim _tab As Infragistics.Win.UltraWinTabControl.UltraTab = enu.Current
                        If _tab.Key <> "System Map View" Then
                            _tab.ExcludedSharedControls.Add(Me.ctlMapContainer1)
                        End If
                    End While
                Case CommandLevel_e.SiteLevel
                    tabSiteProgramming.SharedControls.Add(Me.ctlMapContainer1)
                    'This will remove the map view from all other tabs
                    Dim enu = tabSiteProgramming.Tabs.GetEnumerator
                    While enu.MoveNext
                        Dim _tab As Infragistics.Win.UltraWinTabControl.UltraTab = enu.Current
                        If _tab.Key <> "Site Map View" Then
                            _tab.ExcludedSharedControls.Add(Me.ctlMapContainer1)
                        End If
                    End While
                Case CommandLevel_e.ControllerLevel
                    tabControllerProgramming.SharedControls.Add(Me.ctlMapContainer1)
                    'This will remove the map view from all other tabs
                    Dim enu = tabControllerProgramming.Tabs.GetEnumerator
                    While enu.MoveNext
                        Dim _tab As Infragistics.Win.UltraWinTabControl.UltraTab = enu.Current
                        If _tab.Key <> "Controller Map View" Then
                            _tab.ExcludedSharedControls.Add(Me.ctlMapContainer1)
                        End If
                    End While

            End Select
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the archival manager. It removes the archival alerts from the system's alert list,
    ''' then redraws the alerts panel.
    ''' </summary>
    Private Sub ClearArchivalAlerts(ByVal This As Object) Handles _DatabaseArchivalMGR.ClearAlert

        Try
            _Priam.Alerts.RemoveArchivalAlerts()
            UpdateAlertsPanel()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Raised when archival is due. It adds an Archival alert with empty text, stamped with the
    ''' current time, and redraws the alerts panel so it shows.
    ''' </summary>
    Private Sub AddAlert(ByVal This As Object) Handles _DatabaseArchivalMGR.PerformArchival

        Try
            Dim archivalAlert As New Alert("", AlertType.Archival, Now)
            _Priam.Alerts.Add(archivalAlert)
            UpdateAlertsPanel()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
