' Adds and removes the sites, controllers and stations of an irrigation model in response to
' tree-view menu commands. ExecuteCommand is the entry point: it first routes communication-only
' commands to HandleCommunicationCommand, and handles add commands through AddToSystem and delete
' commands in place. The small lookup functions work out how a new controller should be designated
' (standard, site interface or ACC master) from the controllers a site already has. After a change
' to the model, the CommandCallback the caller supplied is invoked with the command so the caller
' can refresh. LastDialogResult is module state that records the answer to the most recent delete
' confirmation.
Imports IMMSGUI
Imports L337Toolkit
Imports GenericCommManager

Imports IMMSGUI.GUICommCommands

Imports IMSCore
Imports IMSCore.IMMSEnums
Imports IMSCore.CoreFramework

Namespace Global.App.Irrigation
''' <summary>
''' Every routine catches its own exceptions and passes them to the shared module-level handler. A
''' Function that fails this way returns the default value of its type, which is Nothing or False.
''' </summary>
Module CommandHandlers

#Region "Private Module Level Objects"

    ' private module level variable that object that handles unexpected
    ' errors
    Private _handler As New UnexpectedExceptionHandler("GUICommands")

    ' used to store value from msgbox if the user is prompted to delete an object
    Public LastDialogResult As System.Windows.Forms.DialogResult

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Returns the treenode for a SiteBase or ControllerBase object from the derived CommanderTreenode that represents it
    ''' </summary>
    ''' <param name="ctn">CommanderTreenode object whose IMMSItem we want to determine</param>
    ''' <returns>CommanderTreenode object</returns>
    ''' <remarks></remarks>
    Private Function GetTreeNode(ByVal ctn As CoreFramework.CommanderTreenode) As CoreFramework.CommanderTreenode
        ' A site node resolves to itself and a controller node resolves to its parent, so the
        ' caller always receives the node of the owning site. Any other item, a missing item, or a
        ' controller with no parent gives Nothing.
        Try
            If ctn.IMMSItem IsNot Nothing Then
                If TypeOf (ctn.IMMSItem) Is SiteBase Then
                    Return ctn
                ElseIf (TypeOf (ctn.IMMSItem) Is ControllerBase) AndAlso (ctn.Parent IsNot Nothing) Then
                    Return ctn.Parent
                End If
            End If
            Return Nothing
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Gets the next controller number of a particular site in order to
    ''' automatically generate a default name when adding new controllers
    ''' (ex: Controller 34)
    ''' </summary>
    ''' <param name="site">Site whose controller number we want</param>
    ''' <returns>String represented by pattern Controller xx (where xx is the number)</returns>
    Public Function GetControllerCountText(ByVal site As SiteBase) As String
        ' NextControllerLocalId is called with False on the site's current controller list to get
        ' the number the next controller would receive.
        Try
            Dim ctlrTotal As Integer = SiteControllerBuilder.NextControllerLocalId(site.SiteControllers, False)
            ' The number is padded to at least two digits, and three-digit numbers keep all their
            ' digits. For example, 7 formats as "07" and 123 formats as "123", and the result is
            ' inserted into the localized name template.
            If ctlrTotal > 99 Then
                Return String.Format(I18n.GetString("FRMG_CONTROL_938"), Format(ctlrTotal, "000"))
            Else
                Return String.Format(I18n.GetString("FRMG_CONTROL_938"), Format(ctlrTotal, "00"))
            End If

        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Brings up a Program Select form for the given controller
    ''' </summary>
    ''' <returns>frmProgramSel object</returns>
    ''' <remarks></remarks>
    Public Function ShowProgramSelector(ByVal ctn As CoreFramework.CommanderTreenode) As Form

        ' The item on the node is cast directly to ControllerBase, so the node must represent a
        ' controller or the cast throws. This function has no local exception handling.
        Dim ctlr As ControllerBase
        Dim frmPrgSel As New IMMSGUI.frmProgramSel
        ctlr = CType(ctn.IMMSItem, ControllerBase)
        ' The form is shown modally for the controller with 0 as the second argument and is
        ' returned to the caller undisposed. The caller reads the result from it and owns its
        ' disposal.
        frmPrgSel.ShowDialog(ctlr, 0)
        Return frmPrgSel

    End Function

    ''' <summary>
    ''' Brings up a Station Select form for the given controller
    ''' </summary>
    ''' <param name="ctn">CommanderTreenode representing the controller</param>
    ''' <returns>frmStationSel object</returns>
    ''' <remarks></remarks>
    Public Function ShowStationSelector(ByVal ctn As CoreFramework.CommanderTreenode) As IMMSGUI.frmStationSel
        ' Runs two dialogs one after the other: station selection first, and then a runtime input.
        ' The station form is returned with its DialogResult and, on success, its Runtime set, so
        ' the caller checks one object. The runtime form is only used locally and is disposed on
        ' every path.
        Dim ctlr As ControllerBase
        Dim frmStaSel As New IMMSGUI.frmStationSel
        Dim frmTime As New IMMSGUI.frmInputSetting

        ctlr = CType(ctn.IMMSItem, ControllerBase)
        ' The input form is given the controller before either dialog is shown.
        frmTime.Controller = ctlr
        If frmStaSel.ShowDialog(ctlr) = System.Windows.Forms.DialogResult.OK Then
            ' When the user presses OK without picking a station, the result is changed to Cancel
            ' so the caller does not go on with a null station.
            If frmStaSel.SelectedStation Is Nothing Then
                frmStaSel.DialogResult = DialogResult.Cancel
                frmTime.Dispose()
                Return frmStaSel
            Else
                ' The accepted runtime range depends on the controller class: ACC controllers
                ' allow 1 to 360 and every other controller allows 1 to 30.
                If TypeOf (ctlr) Is ACCController Then
                    frmTime.Min = 1
                    frmTime.Max = 360
                Else
                    frmTime.Min = 1
                    frmTime.Max = 30
                End If
                If frmTime.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    frmStaSel.Runtime = frmTime.Runtime
                Else
                    ' Cancelling the runtime prompt also cancels the station selection, even
                    ' though a station was chosen.
                    frmStaSel.DialogResult = DialogResult.Cancel
                End If
            End If
        End If
        frmTime.Dispose()
        Return frmStaSel
    End Function

    ''' <summary>
    ''' Gets the first 3200 found or nothing if none exists
    ''' </summary>
    ''' <param name="site">Site to search in</param>
    ''' <returns>3200 Controller object</returns>
    ''' <remarks></remarks>
    Private Function Get3200Controller(ByVal site As SiteBase) As ControllerBase
        ' Returns the first controller in list order whose ControllerType is None, or Nothing for
        ' a null site, an empty list or no match.
        Try
            If (site IsNot Nothing) AndAlso (site.SiteControllers.Count > 0) Then
                For Each Controller As ControllerBase In site.SiteControllers
                    If Controller.ControllerType = ControllerType_e.None Then
                        Return Controller
                    End If
                Next
            End If
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Gets whether or not the site has a 3200 controller as one of the main controllers
    ''' </summary>
    ''' <param name="site">Site to check</param>
    ''' <returns>True if one is found, false if otherwise</returns>
    ''' <remarks></remarks>
    Private Function HasThreeTwoHundredController(ByVal site As SiteBase) As Boolean
        ' Uses the same test as Get3200Controller, which is a ControllerType of None, but answers
        ' only whether such a controller exists.
        Try
            If (site IsNot Nothing) AndAlso (site.SiteControllers.Count > 0) Then
                For Each Controller As ControllerBase In site.SiteControllers
                    If Controller.ControllerType = ControllerType_e.None Then
                        Return True
                    End If
                Next
            End If
            Return False
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Gets whether the ACC site being checked has a master controller
    ''' </summary>
    ''' <param name="ACCSite">Site object that is an ACC</param>
    ''' <returns>True if it has a master controller, false if otherwise</returns>
    ''' <remarks></remarks>
    Private Function IsFirstACCNode(ByVal ACCSite As SiteACC) As Boolean
        ' The For Each loop casts every controller in the site to ACCController, so the list is
        ' expected to hold only that type. The function answers True as soon as any controller is
        ' flagged as master.
        Try
            If (ACCSite IsNot Nothing) AndAlso (ACCSite.SiteControllers.Count > 0) Then
                For Each ctlr As ACCController In ACCSite.SiteControllers
                    If ctlr.IsMasterController Then
                        Return True
                    End If
                Next
            End If
            Return False
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Used when adding an object to the system through a frmAdd object
    ''' </summary>
    ''' <param name="AddMenuCmd">Command from the IMMSMenu that we want to use to add an object</param>
    ''' <param name="ctn">Treenode selected in the commander</param>
    ''' <param name="ims">System object</param>
    ''' <remarks></remarks>
    Private Sub AddToSystem(ByVal AddMenuCmd As CoreFramework.IMMSCommand, ByVal ctn As CoreFramework.CommanderTreenode, ByVal ims As CoreFramework.IMMSSystem, ByVal TreeInvalidator As CommandCallback, Optional ByVal ShowDialogPrompt As Boolean = True, Optional ByVal CtlrTyp As ControllerType_e = ControllerType_e.None, Optional ByVal CtlrAdd As String = "", Optional ByVal CtlrAddNum As Integer = 0)

        ' Builds the frmAdd form for the requested add type and either shows it or fills it in
        ' code, then applies the result to the model through SiteControllerBuilder. Adding a
        ' controller also picks its designation from the controllers the parent site already has.
        ' TreeInvalidator is called after each branch that changes the model, and the form is
        ' disposed in Finally.
        Dim addForm As IMMSGUI.frmAdd = Nothing
        ' Stays -1 unless the menu command's Tag holds a number. It is passed as the last argument
        ' of CreateController.
        Dim ControllerAddress As Integer = -1
        Dim ImportedTreeNode As CoreFramework.CommanderTreenode

        Try

            ' A node that is not attached to a tree stops the add at once. When the tree has no
            ' selected node, a message is shown, but the add still goes on with no site node
            ' resolved.
            If ctn.TreeView Is Nothing Then
                MsgBox(I18n.GetString("GUIC_PLEASES_1085"), MsgBoxStyle.Information)
                Exit Sub
            Else
                If ctn.TreeView.SelectedNode IsNot Nothing Then
                    ' The selected node is reduced to the node of its owning site, so a controller
                    ' add works with either a site or a controller selected.
                    ImportedTreeNode = GetTreeNode(CType(ctn.TreeView.SelectedNode, CoreFramework.CommanderTreenode))
                Else
                    MsgBox(I18n.GetString("GUIC_PLEASES_1086"), MsgBoxStyle.Information)
                End If
            End If

            If AddMenuCmd.Command = IMMSMenuCommand_e.AddSite Then
                addForm = New IMMSGUI.frmAdd(IMMSAddType.Site, ctn)
            ElseIf AddMenuCmd.Command = IMMSMenuCommand_e.AddController Then
                addForm = New IMMSGUI.frmAdd(IMMSAddType.Controller, ctn)

                Try
                    ' Set the passed controller on the form so we can add it by default to the address field
                    addForm.Controller = CType(ctn.IMMSItem, ControllerBase)
                Catch ex As Exception
                End Try
            ElseIf AddMenuCmd.Command = IMMSMenuCommand_e.AddStation Then
                addForm = New IMMSGUI.frmAdd(IMMSAddType.Station, ctn)

                Try
                    addForm.Controller = CType(ctn.IMMSItem, ControllerBase)
                Catch ex As Exception
                End Try

            End If

            ' When no prompt is wanted, the form is driven in code: the controller type is set,
            ' the form is marked as not cancelled, items are added with the given name and number,
            ' and the address is set, so the result checks below pass without any user input.
            If ShowDialogPrompt Then
                addForm.StartPosition = FormStartPosition.CenterScreen
                addForm.ShowDialog()
            Else
                addForm.ControllerT = CtlrTyp
                addForm.SetSelectedControllerType(CtlrTyp, False)
                addForm.Cancelled = False
                addForm.AddItems(False, CtlrAdd, CtlrAddNum)
                addForm.ControllerAddress = CtlrAddNum
            End If

            ' Nothing changes when the user cancelled or the form produced no data.
            If (addForm IsNot Nothing) AndAlso (Not addForm.Cancelled) AndAlso (addForm.AddData IsNot Nothing) Then
                Select Case addForm.AddData.AddType
                    Case IMMSAddType.Site
                        SiteControllerBuilder.AddSite(ims, addForm.AddData.SiteData.siteType)
                        TreeInvalidator(AddMenuCmd)
                        Exit Sub
                    Case IMMSAddType.Controller
                        ' A numeric Tag on the menu command supplies an explicit controller
                        ' address. For example, a Tag of 5 sets ControllerAddress to 5.
                        If (AddMenuCmd.Tag IsNot Nothing) AndAlso IsNumeric(AddMenuCmd.Tag) Then
                            ControllerAddress = CInt(AddMenuCmd.Tag)
                        End If
                        ' Controller adds need a resolved site node. Without one the sub exits and
                        ' TreeInvalidator is not called.
                        If ImportedTreeNode Is Nothing Then Exit Sub
                        If (ImportedTreeNode.IMMSItem IsNot Nothing) AndAlso TypeOf ImportedTreeNode.IMMSItem Is SiteBase Then
                            Dim parentSite As SiteBase = CType(ImportedTreeNode.IMMSItem, SiteBase)
                            Dim masterDesignation As Boolean
                            Dim promptForDesignation As Boolean
                            Dim frstCtlrDesignation As SiteControllerBuilder.ControllerDesignation_e
                            Dim promptString As String
                            ' ACC sites are designated as master. The rules are: an empty site
                            ' prompts; a site that has a controller of type None has that
                            ' controller filled in as ACCMaster with no prompt; a site that
                            ' already has a master adds a Standard controller with no prompt; any
                            ' other site prompts, with ACCMaster as the default.
                            If TypeOf (parentSite) Is SiteACC Then
                                promptString = "master"
                                masterDesignation = True

                                ' If no controller exists yet, the user is asked for the designation
                                If parentSite.SiteControllers.Count = 0 Then
                                    promptForDesignation = True
                                Else
                                    If HasThreeTwoHundredController(parentSite) Then

                                        ' AddController fills an existing controller instead of
                                        ' creating one, so here the type-None controller becomes
                                        ' the ACC master.
                                        If Get3200Controller(parentSite) IsNot Nothing Then
                                            frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.ACCMaster
                                            SiteControllerBuilder.AddController(ims, parentSite, CType(Get3200Controller(parentSite), ACCController), frstCtlrDesignation, addForm.AddData, addForm.ControllerAddress, addForm.AddData.ControllerData.ctlrType)
                                        End If
                                        TreeInvalidator(AddMenuCmd)
                                        Exit Sub
                                    Else
                                        If IsFirstACCNode(CType(parentSite, SiteACC)) Then
                                            promptForDesignation = False
                                            frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.Standard
                                        Else
                                            promptForDesignation = True
                                            frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.ACCMaster
                                        End If
                                    End If
                                End If
                            Else
                                ' Other site types are designated as site interface. The list is
                                ' sorted before the scan that follows.
                                masterDesignation = False   ' Only for SiteACCs do we ever want any master designations
                                promptString = "site interface"
                                parentSite.SiteControllers.Sort()

                                Dim firstCtlrLoop As BController = Nothing
                                Dim foundFirst3200 As Boolean = False
                                Dim foundFirstMlb As Boolean = False
                                ' When a Tag is present, the scan runs only when Tag equals 1.
                                ' With any other Tag, such as 5, both flags stay False, and the
                                ' code falls through to the designation prompt.
                                If AddMenuCmd.Tag IsNot Nothing Then
                                    If AddMenuCmd.Tag = 1 Then
                                        For Each mlb As BController In parentSite.SiteControllers
                                            ' Looks at the controller with LocalID 1. If its type
                                            ' is None, it is kept as an existing placeholder and
                                            ' its SeasonAdjust is reset to 100; otherwise a real
                                            ' first controller already exists. The loop casts
                                            ' every controller to BController.
                                            If mlb.LocalID = 1 Then
                                                If mlb.ControllerType = ControllerType_e.None Then
                                                    firstCtlrLoop = mlb
                                                    firstCtlrLoop.SeasonAdjust = 100
                                                    foundFirst3200 = True
                                                Else
                                                    foundFirstMlb = True
                                                End If
                                            End If
                                        Next
                                    End If
                                Else
                                    For Each mlb As BController In parentSite.SiteControllers
                                        If mlb.LocalID = 1 Then
                                            If mlb.ControllerType = ControllerType_e.None Then
                                                firstCtlrLoop = mlb
                                                firstCtlrLoop.SeasonAdjust = 100
                                                foundFirst3200 = True
                                            Else
                                                foundFirstMlb = True
                                            End If
                                        End If
                                    Next
                                End If

                                ' When a real controller already holds LocalID 1, the new
                                ' controller is added as Standard with no prompt.
                                If foundFirstMlb Then
                                    promptForDesignation = False
                                Else
                                    ' When LocalID 1 is a placeholder, the user decides the
                                    ' outcome. Yes fills the placeholder as the site interface; No
                                    ' leaves the placeholder alone and creates a new Standard
                                    ' controller. Without a prompt, the placeholder is filled as
                                    ' Standard. Every one of these paths invalidates the tree and
                                    ' exits here.
                                    If foundFirst3200 Then
                                        ' Ask whether the first controller is the site interface
                                        If ShowDialogPrompt Then
                                            If MsgBox(String.Format(I18n.GetString("GUIC_ISTHIST_1088"), promptString), vbYesNo) = vbYes Then
                                                frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.SiteInterface
                                                SiteControllerBuilder.AddController(ims, parentSite, firstCtlrLoop, frstCtlrDesignation, addForm.AddData, addForm.ControllerAddress, addForm.AddData.ControllerData.ctlrType)
                                            Else
                                                frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.Standard
                                                SiteControllerBuilder.CreateController(ims, parentSite, addForm.AddData.ControllerData.ctlrType, frstCtlrDesignation, addForm.AddData, addForm.ControllerAddress, "", ControllerAddress)
                                            End If
                                        Else
                                            frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.Standard
                                            SiteControllerBuilder.AddController(ims, parentSite, firstCtlrLoop, frstCtlrDesignation, addForm.AddData, addForm.ControllerAddress, addForm.AddData.ControllerData.ctlrType)
                                        End If
                                        TreeInvalidator(AddMenuCmd)
                                        Exit Sub
                                    Else
                                        promptForDesignation = True
                                    End If
                                End If
                            End If

                            ' This is the common path for a site with no usable first controller.
                            ' Yes gives ACCMaster for ACC sites and SiteInterface for the rest;
                            ' No, no prompt needed, or prompts turned off all give Standard.
                            If ShowDialogPrompt Then
                                If promptForDesignation Then
                                    If MsgBox(String.Format(I18n.GetString("GUIC_ISTHIST_1089"), promptString), vbYesNo) = vbYes Then
                                        If masterDesignation Then
                                            frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.ACCMaster
                                        Else
                                            frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.SiteInterface
                                        End If
                                        SiteControllerBuilder.CreateController(ims, parentSite, addForm.AddData.ControllerData.ctlrType, frstCtlrDesignation, addForm.AddData, addForm.ControllerAddress, "", ControllerAddress)
                                    Else
                                        frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.Standard
                                        SiteControllerBuilder.CreateController(ims, parentSite, addForm.AddData.ControllerData.ctlrType, frstCtlrDesignation, addForm.AddData, addForm.ControllerAddress, "", ControllerAddress)
                                    End If
                                Else
                                    frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.Standard
                                    SiteControllerBuilder.CreateController(ims, parentSite, addForm.AddData.ControllerData.ctlrType, frstCtlrDesignation, addForm.AddData, addForm.ControllerAddress, "", ControllerAddress)
                                End If
                            Else
                                frstCtlrDesignation = SiteControllerBuilder.ControllerDesignation_e.Standard
                                ' Only the path without a prompt passes the caller's CtlrAdd name
                                ' to CreateController. The prompted paths pass an empty name.
                                SiteControllerBuilder.CreateController(ims, parentSite, addForm.AddData.ControllerData.ctlrType, frstCtlrDesignation, addForm.AddData, addForm.ControllerAddress, CtlrAdd, ControllerAddress)
                            End If

                            TreeInvalidator(AddMenuCmd)
                        End If
                    Case IMMSAddType.Station
                        ' The selected node's item must be the controller that receives the new
                        ' stations. Zero stations skips both the model change and the tree
                        ' refresh.
                        Dim ctlr As ControllerBase = CType(ctn.IMMSItem, ControllerBase)
                        If ctlr IsNot Nothing Then
                            Dim numStations As Integer = addForm.AddData.StationData.stationsToAdd
                            If numStations > 0 Then
                                SiteControllerBuilder.AddStations(ctlr, numStations, ims, ctlr.WaterFlowUnits)
                                ' Stations that were just added have no runtime entries yet, and
                                ' program 0's runtime count is taken as the number of stations
                                ' that already have them. For example, with 8 runtimes and 12
                                ' stations after the add, the loop covers 4 stations at zero-based
                                ' indexes 8 to 11 and gives each one runtimes.
                                Dim totalProgramAmt As Integer = ctlr.StationList.Count - ctlr.ProgramsList.Item(0).Runtimes.Count
                                Dim numProgramsOne As Integer = ctlr.ProgramsList.Item(0).Runtimes.Count - 1
                                For idx As Integer = 1 To totalProgramAmt
                                    Dim stationObj As Station = ctlr.StationList.Item(idx + numProgramsOne)
                                    ControllerBase.AddStationRuntimes(ims, ctlr, stationObj)
                                Next
                                TreeInvalidator(AddMenuCmd)
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            _handler.HandleException(ex, True)
        Finally
            ' Disposal has its own Try so that a failure while disposing the form is reported too,
            ' and does not escape the Finally.
            Try
                If addForm IsNot Nothing Then
                    addForm.Dispose()
                End If
            Catch ex As Exception
                _handler.HandleException(ex, True)
            End Try
        End Try


    End Sub

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Handles all commands that used to change the underlying model for the commander
    ''' </summary>
    ''' <param name="DeleteMenuCmd">Command from the IMMSMenu associated with a node</param>
    ''' <param name="ims">IMMSSystem object</param>
    ''' <param name="ctn">CommanderTreenode node that is being used</param>
    ''' <remarks></remarks>
    Public Sub ExecuteCommand(ByVal DeleteMenuCmd As CoreFramework.IMMSCommand, ByVal ims As CoreFramework.IMMSSystem, ByVal ctn As CoreFramework.CommanderTreenode, ByVal SystemDataChangeDel As CommandCallback, Optional ByVal showDialogPrompt As Boolean = True, Optional ByVal ctlrD As ControllerType_e = ControllerType_e.None, Optional ByVal name As String = "", Optional ByVal ctlrNum As Integer = 0)

        ' Only model-changing commands are handled here: adds go to AddToSystem, and deletes are
        ' handled in this method. Each change is reported through SystemDataChangeDel. The
        ' optional arguments are passed through to AddToSystem for adds without a prompt, and
        ' showDialogPrompt also controls whether a controller delete is confirmed.
        Dim CtlrBase As ControllerBase
        Dim SiteBse As SiteBase
        Dim ctlrForStas As ControllerBase
        Dim frmdelUs As IMMSGUI.frmDeleteStations

        Try
            ' Ignore a null function object on the menu for safety (may never happen)
            If DeleteMenuCmd Is Nothing Then Exit Sub

            ' Sends communication commands to gui comm command handler, all else
            ' intended to update model
            If IsInformationOnlyCommand(DeleteMenuCmd) Then
                ' Communication commands leave the model unchanged, so neither the callback nor
                ' LastDialogResult is touched here.
                HandleCommunicationCommand(DeleteMenuCmd, ctn, ims, Nothing, 0, False)

                Exit Sub
            End If

            Select Case DeleteMenuCmd.Command
                Case IMMSMenuCommand_e.AddSite, IMMSMenuCommand_e.AddController, IMMSMenuCommand_e.AddStation
                    AddToSystem(DeleteMenuCmd, ctn, ims, SystemDataChangeDel, showDialogPrompt, ctlrD, name, ctlrNum)
                Case IMMSMenuCommand_e.DeleteController
                    ' Prompt the user to make sure that they want to delete this controller
                    If showDialogPrompt Then
                        ' The confirmation title uses the item's DisplayText before the item is
                        ' checked for Nothing. LastDialogResult records Yes or No so the caller
                        ' can see the user's choice.
                        If (MsgBox(I18n.GetString("GUIC_AREYOUS_1090"), MsgBoxStyle.YesNo, String.Format(I18n.GetString("GUIC_DELETEC_1091"), ctn.IMMSItem.DisplayText)) = MsgBoxResult.Yes) Then
                            LastDialogResult = DialogResult.Yes
                            If ctn.IMMSItem IsNot Nothing AndAlso TypeOf ctn.IMMSItem Is ControllerBase Then
                                ' Cast treeview node to controller object for deletion
                                CtlrBase = CType(ctn.IMMSItem, ControllerBase)
                                ' ACC controllers are always removed from their site. Any other
                                ' controller with LocalID 1 is reset instead, so the site keeps
                                ' its first controller; controllers with any other LocalID are
                                ' removed.
                                If TypeOf CtlrBase Is ACCController Then
                                    SiteControllerBuilder.RemoveControllerFromSite(CtlrBase, CtlrBase.Site, ims)
                                Else
                                    If CtlrBase.LocalID = 1 Then
                                        CtlrBase.ResetController(ims)
                                    Else
                                        SiteControllerBuilder.RemoveControllerFromSite(CtlrBase, CtlrBase.Site, ims)
                                    End If
                                End If
                            End If
                            ' The callback runs after a confirmed delete, even when the item was
                            ' not a controller and nothing was removed.
                            SystemDataChangeDel(DeleteMenuCmd)
                        Else
                            LastDialogResult = DialogResult.No
                            Exit Sub
                        End If
                    Else
                        ' This delete has no prompt and follows the same reset-or-remove rule as
                        ' the prompted delete. On this path the callback is not invoked and
                        ' LastDialogResult is not updated.
                        If ctn.IMMSItem IsNot Nothing AndAlso TypeOf ctn.IMMSItem Is ControllerBase Then
                            ' Cast treeview node to controller object for deletion
                            CtlrBase = CType(ctn.IMMSItem, ControllerBase)
                            If TypeOf CtlrBase Is ACCController Then
                                SiteControllerBuilder.RemoveControllerFromSite(CtlrBase, CtlrBase.Site, ims)
                            Else
                                If CtlrBase.LocalID = 1 Then
                                    CtlrBase.ResetController(ims)
                                Else
                                    SiteControllerBuilder.RemoveControllerFromSite(CtlrBase, CtlrBase.Site, ims)
                                End If
                            End If
                        End If
                    End If
                Case IMMSMenuCommand_e.DeleteSite
                    ' Site deletion always asks for confirmation, whatever showDialogPrompt says.
                    ' LastDialogResult becomes Yes only when the item really is a site and its
                    ' controllers were removed.
                    If (MsgBox(I18n.GetString("GUIC_DOYOUWA_1092"), MsgBoxStyle.YesNo, String.Format(I18n.GetString("GUIC_DELETES_1093"), ctn.IMMSItem.DisplayText)) = MsgBoxResult.Yes) Then
                        If ctn.IMMSItem IsNot Nothing AndAlso TypeOf ctn.IMMSItem Is SiteBase Then
                            SiteBse = CType(ctn.IMMSItem, SiteBase)
                            SiteControllerBuilder.RemoveSiteControllers(SiteBse, ims)
                            SystemDataChangeDel(DeleteMenuCmd)
                            LastDialogResult = DialogResult.Yes
                        End If
                    Else
                        LastDialogResult = DialogResult.No
                        Exit Sub
                    End If
                Case IMMSMenuCommand_e.DeleteStation

                    If ctn.IMMSItem IsNot Nothing AndAlso TypeOf ctn.IMMSItem Is ControllerBase Then
                        ctlrForStas = CType(ctn.IMMSItem, ControllerBase)

                        ' Stations are never deleted from a controller whose type is None.
                        If (ctlrForStas.ControllerType = ControllerType_e.None) Then Exit Sub

                        'code added to disable last station from being deleted
                        If (ctlrForStas.StationList IsNot Nothing) Then
                            ' The delete is refused when the controller already has its minimum
                            ' number of stations or fewer. For example, with a minimum of 1 and 1
                            ' station, the message is shown and nothing is deleted. An empty list
                            ' does not trigger the refusal.
                            If ctlrForStas.StationList.Count > 0 AndAlso ctlrForStas.StationList.Count <= ctlrForStas.MinStationCount Then
                                MsgBox(I18n.GetString("GUIC_NOMORES_1094"), MsgBoxStyle.Exclamation)
                                Exit Sub
                            End If
                        End If

                        frmdelUs = New IMMSGUI.frmDeleteStations(ctn)
                        frmdelUs.StartPosition = FormStartPosition.CenterScreen
                        frmdelUs.ShowDialog()

                        ' The stations are removed only when the dialog was not cancelled and a
                        ' positive count was chosen. The count is narrowed to Short for
                        ' RemoveStations.
                        If Not frmdelUs.Cancelled AndAlso frmdelUs.StationsToDel > 0 Then
                            SiteControllerBuilder.RemoveStations(CType(ctn.IMMSItem, ControllerBase), CShort(frmdelUs.StationsToDel), ims)
                            SystemDataChangeDel(DeleteMenuCmd)
                        End If
                        ' On the refusal and type-None exits the form is never created, so Dispose
                        ' is needed only on this path.
                        frmdelUs.Dispose()
                    End If
            End Select
        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Finds whether a command is handled by the communication command handler
    ''' instead of changing the model (used mostly so that the command can be done
    ''' from any level of the tree)
    ''' </summary>
    ''' <param name="CMD">IMMSMenuCommand object from the right-click menu</param>
    ''' <returns>True if this command goes to the communication command handler,
    ''' False if it adds or deletes an item</returns>
    ''' <remarks></remarks>
    Private Function IsInformationOnlyCommand(ByVal CMD As CoreFramework.IMMSCommand) As Boolean
        ' The result starts as True, and every command in the Case list below keeps it. The list
        ' includes whole enum ranges written with To, so adding a member inside the
        ' CommSystemDateTime_e to CommControllerRetrieveAll range makes it a communication command
        ' too.
        Dim result As Boolean = True

        Try
            Select Case CMD.Command

                Case IMMSMenuCommand_e.ImportConfig, IMMSMenuCommand_e.ExportConfig, IMMSMenuCommand_e.PrintConfig, IMMSMenuCommand_e.StartNewController, IMMSMenuCommand_e.GetNewStation, IMMSMenuCommand_e.GetNewStationExpert, _
                     IMMSMenuCommand_e.StartNewSite, IMMSMenuCommand_e.RepeatLastCommand, IMMSMenuCommand_e.SetDeviceTiming, IMMSMenuCommand_e.Sync_Now, IMMSMenuCommand_e.PreExpertStationCmd, IMMSMenuCommand_e.PreExpertControllerCmd, _
                     IMMSMenuCommand_e.StationAdjCmd, IMMSMenuCommand_e.TestValve, IMMSMenuCommand_e.MasterValveCancel, IMMSMenuCommand_e.ProgramValveCancel, IMMSMenuCommand_e.OneValveNormalCancel, IMMSMenuCommand_e.OneValveMonitorCancel, _
                     IMMSMenuCommand_e.PumpStartCancel, IMMSMenuCommand_e.PumpStopCancel, IMMSMenuCommand_e.MoistureSensorOverrideCancel, IMMSMenuCommand_e.Flow_Override, IMMSMenuCommand_e.FlowConfig, IMMSMenuCommand_e.Add_Flow_Alarm, _
                     IMMSMenuCommand_e.SmartFlow, IMMSMenuCommand_e.SuppressRainShutdown, IMMSMenuCommand_e.ReturnToService, IMMSMenuCommand_e.SetReleaseSWFW, IMMSMenuCommand_e.SetContrast, IMMSMenuCommand_e.AddEquipment, IMMSMenuCommand_e.DeleteEquipment, _
                     IMMSMenuCommand_e.CutTraffic, IMMSMenuCommand_e.CutTrafficWithExceptions, IMMSMenuCommand_e.RestoreTraffic, IMMSMenuCommand_e.Signature, IMMSMenuCommand_e.Advance, _
                     IMMSMenuCommand_e.ReadStationType, IMMSMenuCommand_e.ReadFuseStatus, IMMSMenuCommand_e.Calibration, IMMSMenuCommand_e.AWT, IMMSMenuCommand_e.SensorInput, IMMSMenuCommand_e.WaterBudget, IMMSMenuCommand_e.RainStatus, _
                     IMMSMenuCommand_e.ReadDeviceTiming, IMMSMenuCommand_e.ReadProgramStepTiming, IMMSMenuCommand_e.DisplayStationTiming, IMMSMenuCommand_e.DisplayChannelTiming, IMMSMenuCommand_e.ReadWhoHasSWFW, _
                     IMMSMenuCommand_e.DisplayRationData, IMMSMenuCommand_e.FlowCmd, IMMSMenuCommand_e.ReadStatus, IMMSMenuCommand_e.ReadStationTiming, IMMSMenuCommand_e.ReadDynamicStatus2, IMMSMenuCommand_e.RetrieveHistoricalData, _
                     IMMSMenuCommand_e.RetrieveHistoricalData_FirstPass, IMMSMenuCommand_e.RetrieveHistoricalData_SecondPass, IMMSMenuCommand_e.RetrieveHistoricalAlarms, IMMSMenuCommand_e.RetrieveHistoricalEventData, IMMSMenuCommand_e.ReadSiteFlow, IMMSMenuCommand_e.BypassPoint, _
                     IMMSMenuCommand_e.ClearField, IMMSMenuCommand_e.CommSystemDateTime_e To IMMSMenuCommand_e.CommControllerRetrieveAll, IMMSMenuCommand_e.CommControllerSendCustomManuals_e, _
                     IMMSMenuCommand_e.CommAutoSync_e, IMMSMenuCommand_e.WeatherSenDayOff
                    ' communication command
                Case Else
                    ' Every command not listed, such as the add and delete commands, is treated as
                    ' one that changes the model.
                    result = False
            End Select

        Catch ex As Exception
            _handler.HandleException(ex, True)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' The signature of the callbacks used to report a model change. They receive the command that
    ''' caused the change so the caller can decide what to refresh.
    ''' </summary>
    Public Delegate Sub CommandCallback(ByVal cmd As CoreFramework.IMMSCommand)

#End Region

End Module
End Namespace
