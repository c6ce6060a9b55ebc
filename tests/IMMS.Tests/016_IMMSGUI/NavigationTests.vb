Imports System.Reflection
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit
Imports B = App.Irrigation.SiteControllerBuilder

' Where the main form's commands land: a right-click menu of the tree or of the home list, the Home
' key after it, the login dialog's Cancel. The system is the main form's own, built in memory.
Public Class NavigationTests

    ''' <summary>Shows the main window, then runs showDialog with the dialog's button clicked once it shows; a dialog still open after 10 s is ended.</summary>
    Private Shared Sub ClickOnShown(ByVal main As Form, ByVal dialog As Form, ByVal button As String, ByVal showDialog As Action)
        ' The main window is shown first so that ShowDialog(main) has a visible owner that it
        ' disables and then re-enables, which the tests check through main.Enabled.
        main.Show()
        ' The click is made from the dialog's Shown handler, which runs inside ShowDialog's modal
        ' loop, so the button is pressed on the live dialog. Controls.Find searches nested
        ' containers, and (0) takes the first match or throws if no control has that name.
        AddHandler dialog.Shown, Sub() CType(dialog.Controls.Find(button, True)(0), Button).PerformClick()
        ' A Windows Forms Timer ticks on the UI thread, and the modal loop keeps pumping messages,
        ' so the tick can still run while ShowDialog blocks.
        Dim timeout As New Timer With {.Interval = 10000}
        AddHandler timeout.Tick, Sub()
                                     timeout.Stop()
                                     ' Setting DialogResult on a modal form closes it, so a dialog
                                     ' that its button did not end returns Abort instead of
                                     ' blocking the test run.
                                     dialog.DialogResult = DialogResult.Abort
                                 End Sub
        ' The timer is started just before the dialog and stopped right after it returns, so the
        ' timeout only covers the time the dialog is open.
        timeout.Start()
        showDialog()
        timeout.Stop()
    End Sub

    ''' <summary>
    ''' Calls a non-public instance method of the main form by reflection. A method qualifies when
    ''' its name and parameter count match and, if any arguments are given, its first parameter's
    ''' type accepts the first argument. Only the first parameter is checked. First takes the
    ''' earliest match in GetMethods order and throws if none fits. Invoke returns the method's
    ''' result, or Nothing for a Sub.
    ''' </summary>
    Private Shared Function [Call](ByVal main As IMMSGUI.frmMainGUI, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return GetType(IMMSGUI.frmMainGUI).GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length AndAlso (args.Length = 0 OrElse m.GetParameters()(0).ParameterType.IsInstanceOfType(args(0)))).Invoke(main, args)
    End Function

    ' A conventional site with two controllers in the main form's system, the tree built on it.
    Private Shared Function Build(ByVal main As IMMSGUI.frmMainGUI, ByVal homeMode As Boolean, ByRef site As SiteBase) As RenvaVio.ctlLeftTreeview
        ' The form's private _Priam field holds the system the form works on. A new Sites
        ' collection replaces the sites it already had.
        Dim sys As IMMSSystem = CType(MapToolsTests.Member(main, "_Priam"), IMMSSystem)
        sys.SystemSites = New Sites
        B.AddSite(sys, SiteType_e.ConventionalSite_e)
        ' B.NewItem is read right after AddSite and is taken as the site just added.
        site = CType(B.NewItem, SiteBase)
        For i As Integer = 1 To 2
            ' The 4 is the station count, the same argument that SaveLoadTests' Data helper fills
            ' with its stations parameter.
            Dim data As New IMMSAddData(IMMSAddType.AddController_e) With {.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ICC, 4, "", 1)}
            ' The controllers are added as numbers 1 and 2. The tests below reach them as the
            ' site's SiteControllers and as children of the site's tree node.
            B.CreateController(sys, site, ControllerType_e.ICC, B.ControllerDesignation_e.Standard, data, i)
        Next
        Dim tree As RenvaVio.ctlLeftTreeview = CType(MapToolsTests.Member(main, "ltvLeftTree"), RenvaVio.ctlLeftTreeview)
        ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False
        ' The caller chooses the mode: False for the tree's own menu, True for the home list.
        tree.HomeMode = homeMode
        ' System_IMMS is assigned last, after the mode and the loading flag are set. The tests
        ' index tvwMain's nodes as soon as Build returns, so this assignment must fill the tree.
        tree.System_IMMS = sys
        Return tree
    End Function

    <Fact>
    Public Sub TreeProgrammingOnAControllerShowsThatControllerNotTheHomeScreensSite()
        Using main As New IMMSGUI.frmMainGUI
            Dim site As SiteBase = Nothing
            Dim tree As RenvaVio.ctlLeftTreeview = Build(main, False, site)
            ' the home screen still holds the site it showed last
            CType(MapToolsTests.Member(main, "scrHome"), RenvaVio.ctlHomeScreen).SelectedObject = site
            ' The feature manager's screen is set to Programming, the screen that the menu command
            ' asks for.
            ApplicationFeaturesManager.ApplicationScreen = GenericCommManager.mdlDeclarations.ApplicationScreen_e.Programming
            ' This is the second node two levels below the root, where Build's two controllers
            ' sit. The assertion below confirms that its item is a ControllerBase.
            Dim node As CommanderTreenode = CType(tree.tvwMain.Nodes(0).Nodes(0).Nodes(1), CommanderTreenode)
            tree.tvwMain.SelectedNode = node
            ' The control's selection and the tree's IMMSSelected both point at the node, as a
            ' right-click on it leaves them.
            tree.IMMSSelected = node
            ' This resolves to the two-parameter HandleMenuCommand whose first parameter accepts
            ' an IMMSCommand.
            [Call](main, "HandleMenuCommand", New IMMSCommand(IMMSCommandType_e.Controller, IMMSMenuCommand_e.Programming, ""), node)
            Assert.IsAssignableFrom(Of ControllerBase)(node.IMMSItem)
            ' After the command, the tree must still be selected on the controller's item, not on
            ' the site that the home screen held.
            Assert.Same(node.IMMSItem, CType(tree.tvwMain.SelectedNode, CommanderTreenode).IMMSItem)
        End Using
    End Sub

    <Fact>
    Public Sub HomeAfterAHomeListControllersMenuSelectsItsSite()
        Using main As New IMMSGUI.frmMainGUI
            Dim site As SiteBase = Nothing
            Dim tree As RenvaVio.ctlLeftTreeview = Build(main, True, site)
            ' the home list's row menu hands its own node, which is in no tree, as the selection
            Dim ctlr As ControllerEmulation.SharedLib.IIMMSCommander = site.SiteControllers(1)
            ' The node wraps the site's second controller and is never added to tvwMain.
            tree.IMMSSelected = New CommanderTreenode(ctlr) With {.IMMSItem = ctlr}
            ' The home toolbar button is passed, as pressing Home does.
            [Call](main, "DoSelectMenuCommand", IMMSGUI.IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton)
            Assert.NotNull(tree.IMMSSelected)
            Assert.Same(site, tree.IMMSSelected.IMMSItem)
            ' Home resolves the controller to its owning site. Both the tree's selection and the
            ' system's SelectedObject must end on that site.
            Assert.Same(site, CType(MapToolsTests.Member(main, "_Priam"), IMMSSystem).SelectedObject)
        End Using
    End Sub

    <Fact>
    Public Sub AControllerPickedWithTheHardwareTabOpenShowsItsOwnSettings()
        ' The host form lets the tab control be shown on its own.
        Using main As New IMMSGUI.frmMainGUI, host As New Form
            Dim site As SiteBase = Nothing
            Dim tree As RenvaVio.ctlLeftTreeview = Build(main, False, site)
            ' The site's system gets a communication manager before the Hardware tab opens. Its
            ' third argument is Nothing.
            site.System.ComMGR = New GenericCommManager.CommunicationManager(New ValviRex.LegacyCommManager, New IMMSACCComm.ACCComManager, Nothing)
            Dim nodes As TreeNodeCollection = tree.tvwMain.Nodes(0).Nodes(0).Nodes
            ' The two descriptions differ so the final assertion can tell which controller's
            ' settings are shown.
            CType(CType(nodes(0), CommanderTreenode).IMMSItem, ControllerBase).Description = "first"
            CType(CType(nodes(1), CommanderTreenode).IMMSItem, ControllerBase).Description = "second"
            ' the controller tabs shown, so that picking a tab activates it
            Dim tabs As Infragistics.Win.UltraWinTabControl.UltraTabControl = CType(MapToolsTests.Member(main, "tabControllerProgramming"), Infragistics.Win.UltraWinTabControl.UltraTabControl)
            ' A control has a single parent, so adding the tabs to host moves them off the main
            ' form.
            host.Controls.Add(tabs)
            host.Show()
            ' the first controller's Hardware tab opened, then the second controller picked in the tree
            For i As Integer = 0 To 1
                tree.tvwMain.SelectedNode = nodes(i)
                main.HandleTreeViewSelect(IMMSCommandType_e.mController)
                ' On the second pass, the Hardware tab is picked again while it is already open
                ' from the first controller.
                tabs.Tabs("Controller Hardware").Selected = True
            Next
            ' The settings screen's txtDescription must show "second". Showing "first" would mean
            ' the tab kept the earlier controller.
            Assert.Equal("second", CType(MapToolsTests.Member(main, "setControllerSettings"), Control).Controls.Find("txtDescription", True)(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub LoginCancelEndsTheDialogSoTheMainWindowIsEnabledAgain()
        Using main As New Form, login As New IMMSGUI.frmLoginMonsta
            ' The login form is given a LoginMGR before it is shown.
            login.LoginManager = New IMMSGUI.LoginMGR()
            Dim result As DialogResult
            ClickOnShown(main, login, "btnCancel", Sub() result = login.ShowDialog(main))
            Assert.Equal(DialogResult.Cancel, result)
            ' The owner is re-enabled only when the modal dialog has ended.
            Assert.True(main.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ProgramSelectorOKEndsTheDialogSoTheMainWindowIsEnabledAgain()
        ' The system is built in memory with no database, for the ACC controller that
        ' GuiTests.NewAccController makes.
        Dim sys As New IMMSSystem With {.SystemName = "Sys", .SystemSites = New Sites, .WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons}
        Dim ctlr As ControllerBase = GuiTests.NewAccController(sys)
        Using main As New Form, sel As New IMMSGUI.frmProgramSel
            ' This is frmProgramSel's own ShowDialog overload, taking the controller and 1. OK is
            ' clicked once the dialog shows.
            ClickOnShown(main, sel, "btnOK", Sub() sel.ShowDialog(ctlr, 1))
            Assert.False(sel.Cancelled)
            ' SelectedProgram is the same object as ProgramsList(1), matching the 1 passed to
            ' ShowDialog.
            Assert.Same(ctlr.ProgramsList(1), sel.SelectedProgram)
            Assert.True(main.Enabled)
        End Using
    End Sub

End Class
