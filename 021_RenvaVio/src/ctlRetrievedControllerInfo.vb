' Runs the retrieve-mode screen. The user picks a controller, an ACC site or the whole system in
' the left tree and sends a retrieve command through the system's comm manager. The screen then
' shows either the live controller or its retrieved copy, and enables Save and Clear whenever any
' controller holds retrieved data. Init must run first, because it assigns the system, hooks its
' CommStarting and CommFinished events and restores the tree selection. Completion comes back
' through RetrieveComplete and RetrieveUpdater on the UI thread, which reselect the target, switch
' to the retrieve view and recount retrieved controllers. Option Compare Text makes string
' comparisons in this file case-insensitive.
Option Compare Text
Imports ControllerEmulation.SharedLib
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports IMSCore.IMMSTools
Imports GenericCommManager
Imports GenericCommManager.I18n
Imports GenericCommManager.mdlApplicationFeatures
Public Class ctlRetrievedControllerInfo
    Inherits UserControl


    ''' <summary>
    ''' WithEvents ties CommStarting and CommFinished to whichever system is currently assigned, so
    ''' reassigning through SystemObject moves both handlers to the new object.
    ''' </summary>
    Private WithEvents _systemObj As IMMSSystem
    Private WithEvents _mv1CheckBox As New Infragistics.Win.CheckEditor

    'Events
    Public Event ExecuteFullControllerRetrieve(targObj As Object)
    Public Event ExitRetrieveMode(sender As Object)
    ''' <summary>
    ''' Raised by ToggleView after the display has been refreshed, carrying the new mode.
    ''' </summary>
    Public Event ViewModeToggled(sender As Object, vm As RetrieveViewMode_e)
    ''' <summary>
    ''' Raised only when the tree selection is an ACCController, never for sites, the system or
    ''' empty selections.
    ''' </summary>
    Public Event SelectionChanged(sender As Object, selected As GenericCommManager.mdlDeclarations.ISystemDevice)

    'Locals
    Private _SelectedCont As ACCController
    ''' <summary>
    ''' Init also resets this to CurrentOnly, so the first finished retrieve always flips the screen
    ''' into the retrieve view.
    ''' </summary>
    Private _currentRetrieveViewType As RetrieveViewMode_e = RetrieveViewMode_e.CurrentOnly
    ''' <summary>
    ''' Holds either the selected controller itself or its RetrievedController, depending on the
    ''' view, and is what both child displays are bound to.
    ''' </summary>
    Private _activeCont As ACCController
    Private _activeRt As Boolean
    ''' <summary>
    ''' Rebuilt from scratch by MassageSaveButtonStatus and handed to the import dialog by Save and
    ''' Clear.
    ''' </summary>
    Private _RetrievedControllers As New List(Of ACCController)()
    ''' <summary>
    ''' True only after a single-controller retrieve is requested, so that RetrieveUpdater reselects
    ''' that controller once communication finishes.
    ''' </summary>
    Private _RetrieveActionRequested As Boolean
    ''' <summary>
    ''' Last tree item selected or targeted, possibly Nothing; used to reselect the same node after
    ''' a retrieve or a clear.
    ''' </summary>
    Private _devSRef As GenericCommManager.mdlDeclarations.ISystemDevice
    Private WithEvents ctlRetrieveContainer1 As New ctlRetrieveContainer
    Private CIexceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlRetrievedControllerInfo")

    Public Property ViewMode() As RetrieveViewMode_e
        Get
            Return _currentRetrieveViewType
        End Get
        Set(ByVal value As RetrieveViewMode_e)
            ' The setter only swaps which mode icon is visible and does not refresh the display,
            ' so callers such as ToggleView must call DimUpdateControllerDisplay themselves.
            _currentRetrieveViewType = value
            Select Case value
                Case RetrieveViewMode_e.CurrentOnly
                    pbxRetrieveMode.Visible = False
                    pbxNormalMode.Visible = True
                Case RetrieveViewMode_e.RetrieveView
                    pbxRetrieveMode.Visible = True
                    pbxNormalMode.Visible = False
            End Select
        End Set
    End Property


    ''' <summary>
    ''' Scans every ACC site's controllers and keeps those with a retrieved copy, a successful
    ''' retrieve and a status other than DeviceSkipped. Example: a site with three controllers, two
    ''' retrieved and one skipped, gives retcount 2, a list of two and both buttons enabled. If an
    ''' exception occurs, the handler reports it and the function returns its default False without
    ''' touching the buttons.
    ''' </summary>
    Private Function MassageSaveButtonStatus() As Boolean
        Try
            Dim retcount As Integer
            _RetrievedControllers.Clear()
            If Not SystemObject Is Nothing Then
                For Each s As SiteBase In SystemObject.SystemSites
                    If TypeOf s Is SiteACC Then
                        For Each c As ControllerBase In s.SiteControllers

                            ' DirectCast assumes every controller under a SiteACC is an
                            ' ACCController; anything else throws and lands in the handler.
                            Dim o As ACCController = DirectCast(c, ACCController)
                            ' All three conditions must hold before a controller counts as
                            ' retrieved.
                            If Not o.RetrievedController Is Nothing And o.RetrieveSucceed = True And Not o.DataStatus = DataStatus_e.DeviceSkipped Then
                                retcount += 1

                                ' The list was just cleared, so this guard only stops the same
                                ' object from being added twice within one scan.
                                If Not _RetrievedControllers.Contains(o) Then
                                    _RetrievedControllers.Add(o)
                                End If
                            End If

                        Next
                    End If
                Next

            End If
            ' retcount counts every qualifying entry visited, including duplicates, but only its
            ' being non-zero matters here.
            If retcount > 0 Then
                btnClear.Enabled = True
                btnSave.Enabled = True
                Return True
            Else
                btnClear.Enabled = False
                btnSave.Enabled = False
                Return False

            End If
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Sets up the control for retrieve mode. Layout is suspended for the whole setup and resumed
    ''' in Finally, so it resumes even when a step fails.
    ''' </summary>
    Public Sub Init(ByVal priam As IMMSSystem)
        Try
            Me.SuspendLayout()

            CtlLeftTreeview1.HomeMode = False
            CtlLeftTreeview1.RetrieveMode = True

            CtlNoDataToDisplay1.Text = I18n.GetString("CTLN_NODATAT_137")

            ViewMode = RetrieveViewMode_e.CurrentOnly
            btnSave.Enabled = False
            btnExit.Enabled = True

            CtlControllerGlobals1.btnChangeSite.Enabled = False
            ' Going through the property also hands the system to the tree before the SelectNode
            ' calls below need it.
            SystemObject = priam

            ' With no tree selection, nothing is selected and the branch is empty.
            If priam.TreeviewSelection Is Nothing Then
            Else
                ' The system's SelectedObject wins when it differs from the tree's current item;
                ' each SelectNode is wrapped so a failure still lets setup continue.
                If Not priam.SelectedObject Is Nothing Then
                    If Not priam.TreeviewSelection.IMMSItem Is priam.SelectedObject Then
                        Try
                            CtlLeftTreeview1.SelectNode(priam.SelectedObject)
                        Catch ex As Exception
                            CIexceptionHandler.HandleException(ex, True)
                        End Try

                    Else
                        Try
                            CtlLeftTreeview1.SelectNode(priam.TreeviewSelection.IMMSItem)
                        Catch ex As Exception
                            CIexceptionHandler.HandleException(ex, True)
                        End Try

                    End If
                Else
                    ' Unlike the calls above, this one has no inner Try, so a failure skips
                    ' HideAllDisplayPanels and MassageSaveButtonStatus.
                    CtlLeftTreeview1.SelectNode(priam.TreeviewSelection.IMMSItem)

                End If
            End If

            HideAllDisplayPanels()
            ' Enables Save and Clear straight away if controllers already hold retrieved data.
            MassageSaveButtonStatus()
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        Finally
            Me.ResumeLayout()

        End Try


    End Sub

    Private Property SystemObject() As IMMSSystem
        Get
            Return _systemObj
        End Get
        Set(ByVal value As IMMSSystem)
            _systemObj = value
            ' The tree is rebound on every assignment, so it always reflects the current system
            ' object.
            CtlLeftTreeview1.System_IMMS = value
        End Set
    End Property
    Public Property SelectedController() As ACCController
        Get
            Return _SelectedCont
        End Get
        Set(ByVal value As ACCController)
            ' Every assignment refreshes the displays, even when the value is unchanged or
            ' Nothing.
            _SelectedCont = value

            DimUpdateControllerDisplay()

        End Set
    End Property


    ''' <summary>
    ''' In CurrentOnly the live selected controller is shown; in RetrieveView its
    ''' RetrievedController is shown. With no selection, both child displays are cleared and keep
    ''' the current view mode.
    ''' </summary>
    Private Sub DimUpdateControllerDisplay()
        Try
            If SelectedController Is Nothing Then
                ctlRetrieveContainer1.Controller = Nothing
                ctlRetrieveContainer1.ControllerView = _currentRetrieveViewType
                CtlControllerGlobals1.Controller = Nothing
                _activeCont = Nothing
            Else
                If _currentRetrieveViewType = RetrieveViewMode_e.CurrentOnly Then
                    _activeCont = SelectedController
                Else
                    ' If the controller was never retrieved this is Nothing, so both child
                    ' displays receive Nothing.
                    _activeCont = SelectedController.RetrievedController

                End If
                ctlRetrieveContainer1.Controller = _activeCont
                ctlRetrieveContainer1.ControllerView = _currentRetrieveViewType

                CtlControllerGlobals1.Controller = _activeCont
            End If
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#Region "retrieve"

    Private Sub btnPerformRetrieve_Click(sender As Object, e As EventArgs) Handles btnPerformRetrieve.Click
        Try
            ' A click during communication is ignored; SystemObject must already be set by Init,
            ' or the resulting exception goes to the handler.
            If SystemObject.IsCommunicating Then
                Exit Sub
            End If

            RetrieveType()
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        Finally


        End Try

    End Sub
    ''' <summary>
    ''' Builds a CommAction from the tree selection, where the item's type picks the device type and
    ''' action, stores it as the manager's active command and executes it. The retrieve button is
    ''' disabled first and re-enabled by RetrieveComplete or by the next tree selection. No path
    ''' assigns True, so the function returns False.
    ''' </summary>
    Private Function RetrieveType() As Boolean
        Try

            btnPerformRetrieve.Enabled = False
            ' Reset so that only a single-controller request makes RetrieveUpdater reselect
            ' afterwards.
            _RetrieveActionRequested = False

            If Not _systemObj Is Nothing Then
                Dim rc As New GenericCommManager.mdlDeclarations.CommAction
                If CtlLeftTreeview1.IMMSSelected Is Nothing Then
                    MsgBox(GenericCommManager.I18n.GetString("CTLR_PLEASES_1629"), MsgBoxStyle.Exclamation, Nothing)
                    RetrieveType = False
                    Exit Function
                ElseIf CtlLeftTreeview1.IMMSSelected.IMMSItem Is Nothing Then
                    Exit Function
                End If
                _devSRef = CtlLeftTreeview1.IMMSSelected.IMMSItem
                ' Items that are not ISystemDevice produce no command at all.
                If (TypeOf CtlLeftTreeview1.IMMSSelected.IMMSItem Is GenericCommManager.mdlDeclarations.ISystemDevice) Then
                    rc.DevRef = CtlLeftTreeview1.IMMSSelected.IMMSItem

                    ' An ISystemDevice matching none of the three types still gets DevRef but
                    ' keeps the default DevType and Action.
                    If TypeOf CtlLeftTreeview1.IMMSSelected.IMMSItem Is ACCController Then
                        rc.DevType = GenericCommManager.mdlDeclarations.DeviceType_e.Fenlazo_ACC
                        rc.Action = GenericCommManager.mdlDeclarations.CommActionType_e.CIAct_RetrieveSingleController
                        _RetrieveActionRequested = True
                    ElseIf TypeOf CtlLeftTreeview1.IMMSSelected.IMMSItem Is SiteACC Then
                        rc.DevType = GenericCommManager.mdlDeclarations.DeviceType_e.Fenlazo_ACC_SitePro
                        rc.Action = GenericCommManager.mdlDeclarations.CommActionType_e.CIAct_RetrieveControllersAtSite
                    ElseIf TypeOf CtlLeftTreeview1.IMMSSelected.IMMSItem Is IMMSSystem Then
                        rc.DevType = GenericCommManager.mdlDeclarations.DeviceType_e.PrimaryIMMS
                        rc.Action = GenericCommManager.mdlDeclarations.CommActionType_e.CIAct_RetrieveAllControllers

                    End If

                    ' An empty target list is sent as the command data.
                    Dim colTargets As New ArrayList
                    rc.CmdData = colTargets
                    ' The command must be active on the manager before executing, because
                    ' RetrieveUpdater later reads ActiveCommand.IsRetrieveCommand.
                    _systemObj.ComMGR.ActiveCommand = rc

                    Dim commSucceeded As Boolean
                    Select Case _systemObj.ComMGR.ExecuteCommCommand
                        Case GenericCommManager.mdlDeclarations.CommActionResult_e.Comm_Success
                            commSucceeded = True
                        Case Else
                            commSucceeded = False
                    End Select

                End If

            End If
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Refreshes the screen after communication ends. If the active command is not a retrieve
    ''' command, only the single-controller reselect happens. Otherwise the tree is rebound and the
    ''' target reselected. In CurrentOnly, PerformClick routes through ToggleView, which switches to
    ''' RetrieveView and refreshes. Either branch then recounts retrieved controllers.
    ''' </summary>
    Private Sub RetrieveUpdater()
        Try
            If Me.InvokeRequired Then
                ' Invoke blocks until the call re-enters on the UI thread; Exit Sub then keeps the
                ' body from running twice.
                Me.Invoke(New UIUpdater(AddressOf RetrieveUpdater))
                Exit Sub
            End If
            If _RetrieveActionRequested Then

                ' TryCast yields Nothing if the tree now shows a non-controller item, which clears
                ' the display.
                SelectedController = TryCast(CtlLeftTreeview1.IMMSSelected.IMMSItem, ACCController)
            End If

            If Not SystemObject.ComMGR.ActiveCommand.IsRetrieveCommand Then Exit Sub

            ' Rebinding the tree before reselecting lets it pick up the newly retrieved items.
            CtlLeftTreeview1.System_IMMS = SystemObject
            CtlLeftTreeview1.SelectNode(_devSRef)
            CtlLeftTreeview1.EnsureSelectedIsVisible()

            If ViewMode = RetrieveViewMode_e.CurrentOnly Then
                btnToggleView.PerformClick()

                MassageSaveButtonStatus()
            Else
                DimUpdateControllerDisplay()
                MassageSaveButtonStatus()

            End If

        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Refreshes the programming view inside the retrieve container, marshalling itself onto the UI
    ''' thread first.
    ''' </summary>
    Public Sub UpdateAll()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateAllDelegate(AddressOf UpdateAll))
                Exit Sub
            End If
            ctlRetrieveContainer1.CtlProgramming1.Populate(ctlProgramming.PopulateOptions_e.StartTimeList)
            ctlRetrieveContainer1.CtlProgramming1.RefreshProgramSummary()

        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Delegate Sub UpdateAllDelegate()
    Private Delegate Sub RetrieveUpdaterDelegate()
    Public Delegate Sub UIUpdater()

    ''' <summary>
    ''' Key filter for the four contact boxes. Characters that fail IsACCCharacterValid are
    ''' swallowed. For any key other than backspace (code 8), if the text plus the key would exceed
    ''' 20 characters, the text is cut to 19 before the key is inserted. Example: 20 characters plus
    ''' a key gives 21, the text is cut to 19 and the key makes 20.
    ''' </summary>
    Private Sub _valueChanged(sender As Object, e As KeyPressEventArgs) Handles txtContactInfo4.KeyPress, txtContactInfo3.KeyPress, txtContactInfo2.KeyPress, txtContactInfo1.KeyPress
        Try
            If Not IsACCCharacterValid(e.KeyChar) Then
                e.Handled = True
                Exit Sub
            End If

            If Asc(e.KeyChar) <> 8 Then
                ' sender is used late-bound here, relying on its Text and SelectionStart members
                ' at run time.
                If Len(sender.Text & e.KeyChar) > 20 Then
                    Dim pos As Integer = sender.selectionstart
                    sender.text = Strings.Left(sender.text, 19)
                    sender.selectionstart = pos
                End If
            End If

        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Save: users of the Etech type get a message and stop. Others see the import dialog modally
    ''' with the retrieved list and False, whereas Clear passes True. The count is rebuilt
    ''' afterwards, because the dialog works on those same controllers.
    ''' </summary>
    Private Sub btnImportController_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.UserType = GenericCommManager.mdlApplicationFeatures.EnumUserType.Etech Then
                MessageBox.Show(GenericCommManager.I18n.GetString("GUIS_USERDOE_1111"), GenericCommManager.I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            Dim _dataTarget As New frmImportRetrievedControllers

            _dataTarget.Init(_RetrievedControllers, False)

            _dataTarget.ShowDialog()
            ' Any failure while disposing the dialog is deliberately ignored.
            Try
                If (_dataTarget) IsNot Nothing Then
                    _dataTarget.Dispose()

                End If
            Catch ex As Exception

            End Try


            MassageSaveButtonStatus()
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Reacts to tree selection by item type, setting the header, the retrieve button's text and
    ''' enabled state, and SelectedController. _devSRef follows every selection, including an empty
    ''' one.
    ''' </summary>
    Private Sub CtlLeftTreeview1_SelectedTypeChanged(sender As Object, n As IMSCore.IMMSEnums.IMMSCommandType_e) Handles CtlLeftTreeview1.SelectedTypeChanged
        Dim tv As ctlLeftTreeview

        Try
            If sender Is Nothing Then Exit Sub
            If Not TypeOf sender Is ctlLeftTreeview Then Exit Sub

            tv = DirectCast(sender, ctlLeftTreeview)
            If Not tv.IMMSSelected Is Nothing Then
                _devSRef = tv.IMMSSelected.IMMSItem

                ' A node without an item shows the N/A header and disables retrieving.
                If tv.IMMSSelected.IMMSItem Is Nothing Then
                    lblSelectedObjectHeader.Text = GenericCommManager.I18n.GetString("CTLR_SELECTE_1630") & GenericCommManager.I18n.GetString("CTLC_NA_2149")
                    SelectedController = Nothing
                    btnPerformRetrieve.Enabled = False
                ElseIf TypeOf tv.IMMSSelected.IMMSItem Is SiteACC Then
                    btnPerformRetrieve.Text = GenericCommManager.I18n.GetString("CTLR_RETRIEV_1631")
                    lblSelectedObjectHeader.Text = GenericCommManager.I18n.GetString("CTLR_SELECTE_1630") & tv.IMMSSelected.IMMSItem.DisplayText
                    btnPerformRetrieve.Enabled = True
                    SelectedController = Nothing

                ElseIf TypeOf tv.IMMSSelected.IMMSItem Is ACCController Then
                    btnPerformRetrieve.Text = GenericCommManager.I18n.GetString("MDLD_RETRIEV_428")
                    lblSelectedObjectHeader.Text = GenericCommManager.I18n.GetString("CTLR_SELECTE_1630") & tv.IMMSSelected.IMMSItem.DisplayText
                    btnPerformRetrieve.Enabled = True
                    SelectedController = DirectCast(tv.IMMSSelected.IMMSItem, ACCController)
                    RaiseEvent SelectionChanged(Me, SelectedController)

                ElseIf TypeOf tv.IMMSSelected.IMMSItem Is IMMSSystem Then
                    btnPerformRetrieve.Text = GenericCommManager.I18n.GetString("CTLR_RETRIEV_1633")
                    lblSelectedObjectHeader.Text = GenericCommManager.I18n.GetString("CTLR_SELECTE_1630") & tv.IMMSSelected.IMMSItem.DisplayText
                    btnPerformRetrieve.Enabled = True
                    SelectedController = Nothing
                Else
                    ' Other item types only disable retrieving and leave the header and
                    ' SelectedController as they were.
                    btnPerformRetrieve.Enabled = False
                End If
            Else
                ' With no selection, the button's state is left unchanged.
                lblSelectedObjectHeader.Text = GenericCommManager.I18n.GetString("CTLR_SELECTE_1630") & GenericCommManager.I18n.GetString("CTLC_NA_2149")
                SelectedController = Nothing
            End If
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Called on CommFinished and acts only while ApplicationFeaturesManager.RetrieveMode is True,
    ''' re-enabling the buttons that RetrieveType and CommStarting disabled.
    ''' </summary>
    Private Sub RetrieveComplete()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New RetrieveCompleteDelegate(AddressOf RetrieveComplete))
                Exit Sub
            End If
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.RetrieveMode = True Then
                RetrieveUpdater()
                btnPerformRetrieve.Enabled = True
                btnExit.Enabled = True

            End If
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)

        End Try
    End Sub
    Private Delegate Sub RetrieveCompleteDelegate()
    ''' <summary>
    ''' The handler only forwards to RetrieveComplete, which moves itself onto the UI thread if
    ''' needed.
    ''' </summary>
    Private Sub _RetrieveComplete(m As Object) Handles _systemObj.CommFinished
        Try
            RetrieveComplete()
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)

        End Try
    End Sub


    ''' <summary>
    ''' Exit stays disabled until RetrieveComplete re-enables it, which happens only while
    ''' RetrieveMode is True.
    ''' </summary>
    Private Sub CommStarting()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New CommStartingDelegate(AddressOf CommStarting))
                Exit Sub
            End If
            btnExit.Enabled = False
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    Private Delegate Sub CommStartingDelegate()
    Private Sub _CommStarted(m As Object) Handles _systemObj.CommStarting
        Try
            CommStarting()
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Exceptions from ExitRetrieveMode handlers are swallowed. Finally clears the backing field
    ''' directly, bypassing the setter's display refresh, and clears the tree selection.
    ''' </summary>
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Try
            RaiseEvent ExitRetrieveMode(Me)
        Catch ex As Exception

        Finally
            _SelectedCont = Nothing
            CtlLeftTreeview1.IMMSSelected = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Hides every detail panel; only Init calls this.
    ''' </summary>
    Private Sub HideAllDisplayPanels()
        Try

            pnlContactInfo.Visible = False
            pnlProgramNames.Visible = False
            pnlStationParameters.Visible = False
            pnlSSGParameters.Visible = False
            pnlPMVOperation.Visible = False
            pnlFlowAndClickSensors.Visible = False
            pnlProgramHeader.Visible = False
            pnlRuntimes.Visible = False
            pnlCustomManuals.Visible = False
            pnlEmptyController.Visible = False
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Flips the mode and its label, then refreshes the display before announcing the new mode, so
    ''' listeners see the refreshed state.
    ''' </summary>
    Private Sub ToggleView()
        Try
            If ViewMode = RetrieveViewMode_e.CurrentOnly Then
                ViewMode = RetrieveViewMode_e.RetrieveView
                lblCurrentViewValue.Text = I18n.GetString("FRMR_RETRIEV_1026")
            Else
                ViewMode = RetrieveViewMode_e.CurrentOnly
                lblCurrentViewValue.Text = I18n.GetString("CTLR_ACTIVEC_1606")
            End If
            DimUpdateControllerDisplay()
            RaiseEvent ViewModeToggled(Me, ViewMode)
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' The button and both mode icons all toggle; RetrieveUpdater triggers the same path through
    ''' btnToggleView.PerformClick.
    ''' </summary>
    Private Sub pbxIcons_Click(sender As Object, e As EventArgs) Handles btnToggleView.Click, pbxRetrieveMode.Click, pbxNormalMode.Click
        Try
            ToggleView()

        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Clear opens the same dialog centered and with True. The count is rebuilt, the tree is
    ''' rebound and the previous node reselected, and the display is refreshed, since the dialog
    ''' works on the retrieved controllers.
    ''' </summary>
    Private Sub btnClearController_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Try

            Dim _dataTarget As New frmImportRetrievedControllers

            _dataTarget.StartPosition = FormStartPosition.CenterScreen

            _dataTarget.Init(_RetrievedControllers, True)
            _dataTarget.ShowDialog()
            _dataTarget.Dispose()
            MassageSaveButtonStatus()
            CtlLeftTreeview1.System_IMMS = SystemObject
            CtlLeftTreeview1.SelectNode(_devSRef)
            CtlLeftTreeview1.EnsureSelectedIsVisible()
            DimUpdateControllerDisplay()
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)

        End Try
    End Sub


    Private Sub ctlRetrievedControllerInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Puts the splitter at 65% of the height; for example, 400 pixels gives 260.
            SplitContainer1.SplitterDistance = CInt(SplitContainer1.Height * 0.65)
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' After the designer setup, hides the empty-controller, top-right and controller-info panels
    ''' and docks the retrieve container to fill pnlRight.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Try


            _mv1CheckBox.CheckAlign = ContentAlignment.MiddleCenter
            _mv1CheckBox.Text = ""

            Me.pnlEmptyController.Visible = False
            _RetrievedControllers = New List(Of ACCController)()
            Me.pnlTopRight.Visible = False
            Me.pnlControllerInfo.Visible = False
            Me.ctlRetrieveContainer1.Dock = DockStyle.Fill
            pnlRight.Controls.Add(ctlRetrieveContainer1)
            ' Add any initialization after the InitializeComponent() call.
        Catch ex As Exception
            CIexceptionHandler.HandleException(ex, True)
        End Try

    End Sub
End Class
