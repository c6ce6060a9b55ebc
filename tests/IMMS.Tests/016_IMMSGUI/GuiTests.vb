Imports ControllerEmulation
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Xunit
Imports B = App.Irrigation.SiteControllerBuilder

' The main form's parts, behind the licence check: its toolbar manager, its smart menu and the
' builder that the Add dialog's data goes to. A system is built in memory; no database is reached.
Public Class GuiTests

    ''' <summary>
    ''' Each test builds its own bare system: no sites, gallons as the flow unit. State that does
    ''' outlive a test lives in ApplicationFeaturesManager's shared settings, so the tests that
    ''' change those settings put them back.
    ''' </summary>
    Private Shared Function NewSystem() As IMMSSystem
        Return New IMMSSystem With {.SystemName = "Sys", .SystemSites = New Sites, .WaterFlowUnit = FlowUnit_e.Gallons}
    End Function

    ''' <summary>A new ACC site in sys with a four-station ACC master controller, as the Add dialog makes them.</summary>
    Friend Shared Function NewAccController(ByVal sys As IMMSSystem) As ControllerBase
        ' AddSite leaves the site it made in the builder's NewItem, as the builder test further
        ' down asserts. CreateController below takes its site from there, so no other builder call
        ' may come between the two.
        App.Irrigation.SiteControllerBuilder.AddSite(sys, SiteType_e.AccSite_e)
        Dim data As New IMMSAddData(IMMSAddType.AddController_e)
        ' The ACC type and the 4 are the controller type and the station count the Add dialog
        ' would pass; the other two arguments are passed on as they stand.
        data.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ACC, 4, "", 1)
        ' The ACCMaster designation and the site from NewItem make this the site's master
        ' controller. ControllerFormTests and MapToolsTests call this helper too, so a change here
        ' changes their starting data.
        Return App.Irrigation.SiteControllerBuilder.CreateController(sys, CType(App.Irrigation.SiteControllerBuilder.NewItem, SiteBase), ControllerType_e.ACC, App.Irrigation.SiteControllerBuilder.ControllerDesignation_e.ACCMaster, data, 1)
    End Function

    ' The main toolbar as the designer builds it: the keys ToolbarMGR tags, Report, Month and the
    ' four filters as state buttons, docked on a form so that its buttons can be clicked.
    Private Shared Function NewToolbarManager(ByVal host As Form) As UltraToolbarsManager
        ' The manager is built in code instead of by the designer, so only the tools added here
        ' exist and the tests can look them up by key.
        Dim mgr As New UltraToolbarsManager
        Dim bar As New UltraToolbar("UltraToolbarMain")
        ' Fifteen plain buttons, whose visibility ToolbarMGR decides from the user type, the
        ' screen and the layout.
        For Each key As String In "Home Back Print SyncAll Save Program Overview Analysis Login Settings Help Add Delete Verify Export".Split(" "c)
            bar.Tools.Add(New ButtonTool(key))
        Next
        ' The report, month and four filter keys are state buttons because they stay pressed.
        ' Water is among them, and its click is what publishes the overview filters.
        For Each key As String In "Report Month Water Alarms Notes NonWW".Split(" "c)
            bar.Tools.Add(New StateButtonTool(key))
        Next
        mgr.Toolbars.AddRange(New UltraToolbar() {bar})
        ' Without a dock area on a form, the tools get no ToolStrip items. The filter test finds
        ' the Water item under this dock area, through the item's Tag, and clicks it there.
        host.Controls.Add(New UltraToolbarsDockArea With {.ToolbarsManager = mgr, .DockedPosition = DockedPosition.Top})
        Return mgr
    End Function

    ' The toolbar manager of the main form on that toolbar, with a legacy bar of the 13 buttons it tags.
    Private Shared Function NewToolbarMGR(ByVal mgr As UltraToolbarsManager) As IMMSGUI.ToolbarMGR
        Dim legacyBar As New ToolBar
        For i As Integer = 0 To 12
            legacyBar.Buttons.Add(New ToolBarButton)
        Next
        ' Each manager gets fresh OverviewFilters, so the filters that FilterChanged publishes
        ' start from their defaults and not from another test's.
        Return New IMMSGUI.ToolbarMGR(legacyBar, mgr, New IMSCore.OverviewFilters)
    End Function

    <Fact>
    Public Sub MainFormOpensWithItsToolbarMenusTreeAndHomeScreenAndItsToolsReachTheirHandler()
        Using main As New IMMSGUI.frmMainGUI
            ' The main menu has five top-level menus.
            Assert.Equal(5, main.Menu.MenuItems.Count)
            Assert.NotNull(main.ltvLeftTree)
            Assert.NotNull(main.scrHome)
            ' Single fails the test unless exactly one dock area sits at the top, so a second top
            ' toolbar area would break this lookup.
            Dim top As UltraToolbarsDockArea = main.Controls.OfType(Of UltraToolbarsDockArea)().Single(Function(a) a.DockedPosition = DockedPosition.Top)
            ' Each ToolStrip item carries its ToolBase in Tag; the Analysis item is found by the
            ' tool's key, not by its text.
            Dim analysis As ToolStripItem = top.Controls.OfType(Of ToolStrip)().SelectMany(Function(t) t.Items.Cast(Of ToolStripItem)()).Single(Function(it) CType(it.Tag, ToolBase).Key = "Analysis")
            ' ApplicationScreen is shared by every test. Setting it to Home first means that
            ' Analysis afterwards can only come from the click.
            ApplicationFeaturesManager.ApplicationScreen = GenericCommManager.mdlDeclarations.ApplicationScreen_e.Home
            analysis.PerformClick()
            Assert.Equal(GenericCommManager.mdlDeclarations.ApplicationScreen_e.Analysis, ApplicationFeaturesManager.ApplicationScreen)
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarShowsSettingsOnlyToTheAdministratorAndItsFilterKeysReachTheOverview()
        Using host As New Form
            Dim mgr As UltraToolbarsManager = NewToolbarManager(host)
            Dim toolbar As IMMSGUI.ToolbarMGR = NewToolbarMGR(mgr)
            toolbar.ScreenManager = New IMMSGUI.ScreenMGR
            Dim settings As ToolBase = mgr.Toolbars(0).Tools("Settings")
            Dim add As ToolBase = mgr.Toolbars(0).Tools("Add")
            Try
                ' RefreshToolBar recomputes the visibility from the current UserType, so each
                ' change of user is followed by a refresh before anything is checked.
                ApplicationFeaturesManager.UserType = EnumUserType.ProgramUser
                toolbar.RefreshToolBar()
                Assert.Equal(DefaultableBoolean.False, settings.InstanceProps.Visible)

                ApplicationFeaturesManager.UserType = EnumUserType.Administrator
                toolbar.RefreshToolBar()
                Assert.Equal(DefaultableBoolean.True, settings.InstanceProps.Visible)
                ' Add and Delete wait for a screen other than home.
                Assert.Equal(DefaultableBoolean.False, add.InstanceProps.Visible)
                ' Adding the program screen to the ScreenManager takes the toolbar off the home
                ' screen; only then may Add show.
                toolbar.ScreenManager.Add(IMMSGUI.IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton)
                toolbar.RefreshToolBar()
                Assert.Equal(DefaultableBoolean.True, add.InstanceProps.Visible)
            Finally
                ' UserType is shared by all the tests, so it goes back to eNormalUser even when an
                ' assertion above fails.
                ApplicationFeaturesManager.UserType = EnumUserType.eNormalUser
            End Try

            ' A click on the Water key turns the water filter on and hands the filters on.
            Dim published As IMSCore.OverviewFilters = Nothing
            ' The handler keeps the last filters published. Nothing is published before the click,
            ' so Nothing afterwards means the click did not reach the event.
            AddHandler toolbar.FilterChanged, Sub(s, f) published = f
            ' The host holds one dock area with one toolbar, which makes each Single here exact.
            Dim water As ToolStripItem = host.Controls.OfType(Of UltraToolbarsDockArea)().Single().Controls.OfType(Of ToolStrip)().Single().Items.Cast(Of ToolStripItem)().Single(Function(it) CType(it.Tag, ToolBase).Key = "Water")
            water.PerformClick()
            Assert.NotNull(published)
            Assert.True(published.WaterFilter)
        End Using
    End Sub

    <Fact>
    Public Sub PrintShowsOnTheLayoutsWhosePrintDoesSomething()
        Using host As New Form
            Dim mgr As UltraToolbarsManager = NewToolbarManager(host)
            Dim toolbar As IMMSGUI.ToolbarMGR = NewToolbarMGR(mgr)
            Dim print As ToolBase = mgr.Toolbars(0).Tools("Print")
            For Each layout As IMMSGUI.IMMSGUIEnumerations.GUIMainToolBar_gui In New IMMSGUI.IMMSGUIEnumerations.GUIMainToolBar_gui() {IMMSGUI.IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton, IMMSGUI.IMMSGUIEnumerations.GUIMainToolBar_gui.overviewbutton, IMMSGUI.IMMSGUIEnumerations.GUIMainToolBar_gui.reportbutton}
                ' Print must be visible after each of the three layouts is applied in turn. The
                ' home layout applied last must hide it again, whatever state the earlier layouts
                ' left.
                toolbar.ReorderMainToolbarButtons(layout)
                Assert.Equal(DefaultableBoolean.True, print.InstanceProps.Visible)
            Next
            toolbar.ReorderMainToolbarButtons(IMMSGUI.IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton)
            Assert.Equal(DefaultableBoolean.False, print.InstanceProps.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SmartMenuPublishesTheCommandOfTheClickedItemAndHidesAddSiteOnTheHomeScreen()
        Dim sys As IMMSSystem = NewSystem()
        Dim menu As New IMMSGUI.IMMSSmartMenu(SystemFonts.DefaultFont)
        ' HomeMode is set before CommanderNode. The test relies on the assignment of the node to
        ' build the items for the mode in force at that moment.
        menu.HomeMode = True
        menu.CommanderNode = New CommanderTreenode(sys) With {.IMMSItem = sys}
        ' Only items carrying a command are looked at; items without one, such as separators, are
        ' passed over.
        Dim items = menu.Menu.MenuItems.OfType(Of ExtendedMenuItem)().Where(Function(m) m.Command IsNot Nothing)
        Assert.DoesNotContain(items, Function(m) m.Command.Command = IMMSMenuCommand_e.AddSite)

        ' The node is assigned again after HomeMode changes, so the items read next are the ones
        ' built for the non-home mode.
        menu.HomeMode = False
        menu.CommanderNode = New CommanderTreenode(sys) With {.IMMSItem = sys}
        Dim addSite As ExtendedMenuItem = menu.Menu.MenuItems.OfType(Of ExtendedMenuItem)().Single(Function(m) m.Command IsNot Nothing AndAlso m.Command.Command = IMMSMenuCommand_e.AddSite)
        Dim published As IMMSCommand = Nothing
        AddHandler menu.PublishMenuCommand, Sub(c) published = c
        addSite.PerformClick()
        ' Same checks identity: the event hands on the clicked item's own command object, not a
        ' copy built for the event.
        Assert.Same(addSite.Command, published)
    End Sub

    <Fact>
    Public Sub SmartMenuRefusesAReadOnlyUserTheCommandsThatChangeTheSystemWhateverTheirLabelsRead()
        Dim sys As IMMSSystem = NewSystem()
        Dim menu As New IMMSGUI.IMMSSmartMenu(SystemFonts.DefaultFont)
        menu.CommanderNode = New CommanderTreenode(sys) With {.IMMSItem = sys}
        Dim published As IMMSCommand = Nothing
        AddHandler menu.PublishMenuCommand, Sub(c) published = c
        ' Single makes each command appear on exactly one item; a missing or doubled command fails
        ' the test.
        Dim item = Function(cmd As IMMSMenuCommand_e) menu.Menu.MenuItems.OfType(Of ExtendedMenuItem)().Single(Function(m) m.Command IsNot Nothing AndAlso m.Command.Command = cmd)
        ' answers the refusal
        Dim t As New Timer With {.Interval = 100}
        ' A modal dialog runs its own message loop, so this timer still ticks on the UI thread
        ' while the refusal is shown. Each tick closes every modal form that is open with OK,
        ' which lets PerformClick return.
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                                   f.DialogResult = DialogResult.OK
                               Next
                           End Sub
        Try
            ApplicationFeaturesManager.UserType = EnumUserType.ReadOnlyUser
            t.Start()
            ' Both clicks are refused for the read-only user, so nothing reaches
            ' PublishMenuCommand and published stays Nothing.
            item(IMMSMenuCommand_e.SystemSetDateTime).PerformClick()
            item(IMMSMenuCommand_e.SystemSynchronize).PerformClick()
            t.Stop()
            Assert.Null(published)
            ' Overview changes nothing in the system, so even the read-only user's click publishes
            ' it.
            item(IMMSMenuCommand_e.Overview).PerformClick()
            Assert.Equal(IMMSMenuCommand_e.Overview, published.Command)
        Finally
            ' This is stopped again here because an assertion may throw before the Stop in the Try
            ' runs, and a live timer would go on closing later tests' dialogs.
            t.Stop()
            ApplicationFeaturesManager.UserType = EnumUserType.eNormalUser
        End Try
    End Sub

    <Fact>
    Public Sub BuilderAddsASiteAControllerAndItsStationsAsTheAddDialogAsks()
        Dim sys As IMMSSystem = NewSystem()
        App.Irrigation.SiteControllerBuilder.AddSite(sys, SiteType_e.ConventionalSite_e)
        Assert.Equal(1, sys.SystemSites.Count)
        Dim site As SiteBase = sys.SystemSites(0)
        ' NewItem is the very site object stored in SystemSites; the other helpers that read
        ' NewItem rely on this.
        Assert.Same(site, App.Irrigation.SiteControllerBuilder.NewItem)

        Dim data As New IMMSAddData(IMMSAddType.AddController_e)
        data.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ICC, 8, "", 1)
        Dim ctlr As ControllerBase = App.Irrigation.SiteControllerBuilder.CreateController(sys, site, ControllerType_e.ICC, App.Irrigation.SiteControllerBuilder.ControllerDesignation_e.Standard, data, 1)
        Assert.NotNull(ctlr)
        Assert.Contains(ctlr, site.SiteControllers.Cast(Of ControllerBase)())
        ' The new controller already comes with its stations, so the count is taken here and the
        ' check below adds 4 to it.
        Dim before As Integer = ctlr.StationList.Count

        App.Irrigation.SiteControllerBuilder.AddStations(ctlr, 4, sys, ctlr.WaterFlowUnits)
        Assert.Equal(before + 4, ctlr.StationList.Count)
        ' Each new station is numbered on from the controller's last one.
        Assert.Equal(before + 4, ctlr.StationList.Cast(Of Station)().Select(Function(s) s.LocalID).Max())
    End Sub

    <Fact>
    Public Sub ANewConventionalControllerStartsAtTheSeasonAdjustALoadedOneGets()
        Dim sys As IMMSSystem = NewSystem()
        App.Irrigation.SiteControllerBuilder.AddSite(sys, SiteType_e.ConventionalSite_e)
        Dim data As New IMMSAddData(IMMSAddType.AddController_e)
        data.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.PROC, 8, "", 2)
        Dim ctlr As ControllerBase = App.Irrigation.SiteControllerBuilder.CreateController(sys, sys.SystemSites(0), ControllerType_e.PROC, App.Irrigation.SiteControllerBuilder.ControllerDesignation_e.Standard, data, 2)
        ' 10, as SeasonAdjust makes of the 0 a new one would otherwise store, so the screens take it.
        Assert.Equal(10, ctlr.SeasonAdjust)
    End Sub

    ''' <summary>
    ''' 600 seconds is ten minutes, and ten minutes at 10 gpm is 100 gallons a day.
    ''' </summary>
    <Fact>
    Public Sub AnalysisUpdateFillsTheReportGridWithEachDaysFlowOfTheScheduledProgram()
        Dim sys As IMMSSystem = NewSystem()
        Dim ctlr As ControllerBase = NewAccController(sys)
        ' program A waters station 1 for ten minutes at 10 gpm from 6 AM
        Dim prog As ProgramBase = ctlr.ProgramsList(0)
        prog.ProgramStartTimes(0).StartTime = "6:00 AM"
        prog.Runtimes(0).Duration = 600
        ctlr.StationList(0).WaterFlow = 10

        Using host As New Form, screen As New RenvaVio.ctlAnalysis
            host.Controls.Add(screen)
            ' The form is shown so that the screen's controls exist before they are searched and
            ' clicked.
            host.Show()
            screen.SystemObject = sys
            ' An end three days on gives today, tomorrow and the day after, so 3 rows.
            CType(screen.Controls.Find("dteEndDate", True)(0), Infragistics.Win.UltraWinEditors.UltraDateTimeEditor).Value = Date.Today.AddDays(3)
            CType(screen.Controls.Find("btnRunAnalysis", True)(0), Button).PerformClick()
            ' one row a day from today, the end day left out
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = CType(screen.Controls.Find("UltraGrid1", True)(0), Infragistics.Win.UltraWinGrid.UltraGrid)
            Assert.Equal(3, grid.Rows.Count)
            ' Row 2 is the third day, two days from now. The same start time repeats each day, so
            ' that day too totals 10 min × 10 gpm = 100.
            Assert.Equal(100.0F, CSng(grid.Rows(2).Cells("TotalFlow").Value))
        End Using
    End Sub

    ' The controller Hardware tab as large as the main form gives it: the settings panel takes the room
    ' beside the sensors, so the settings group shows down to its last row (the contact lines), and the
    ' flow sensor group shows down to its Send button, uncut by any panel that holds it.
    <Fact>
    Public Sub ControllerHardwareTabShowsTheWholeSettingsGroup()
        ' 792 × 621 is the client size the test gives the tab as the main form's room for it.
        Using main As New IMMSGUI.frmMainGUI, host As New Form With {.ClientSize = New Size(792, 621)}
            Dim tab As Control = CType(GetType(IMMSGUI.frmMainGUI).GetProperty("pnlController", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main), Control)
            ' A control has one parent, so adding the tab to the host takes it off the main form;
            ' its layout is then measured at the host's size.
            host.Controls.Add(tab)
            host.Show()
            Dim panel As Control = tab.Controls("pnlControllerSettings")
            Dim lastRow As Control = panel.Controls.Find("pnlContactInfo", True)(0)
            ' The settings panel's screen rectangle must hold the contact row's whole rectangle.
            ' On failure, the message shows the panel's size.
            Assert.True(panel.RectangleToScreen(panel.ClientRectangle).Contains(lastRow.RectangleToScreen(lastRow.ClientRectangle)), panel.Size.ToString())
            Dim send As Control = tab.Controls("pnlControllerSensors").Controls.Find("btnSend", True)(0), holder As Control = send
            ' The loop climbs from the button through each parent up to the tab. Each holder's
            ' client area must hold the whole button, so a clipping container at any level is
            ' named in the message.
            Do Until holder Is tab
                holder = holder.Parent
                Assert.True(holder.RectangleToScreen(holder.ClientRectangle).Contains(send.RectangleToScreen(send.ClientRectangle)), holder.Name & holder.Size.ToString())
            Loop
        End Using
    End Sub

    <Fact>
    Public Sub ASiteInterfaceTakesOverTheSitesFirstControllerOnceWithTheStationsAsked()
        Dim sys As IMMSSystem = NewSystem()
        B.AddSite(sys, SiteType_e.ConventionalSite_e)
        Dim site As SiteBase = sys.SystemSites(0)
        Dim first As ControllerBase = site.SiteControllers(0)
        ' An ICC site-interface controller of 3 stations is added first. The CreateController call
        ' below, with 5 stations, must then reuse that same controller instead of adding a second
        ' one.
        B.AddController(sys, site, first, B.ControllerDesignation_e.SiteInterface, New IMMSAddData(IMMSAddType.AddController_e) With {.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ICC, 3, "", 1)}, 1, ControllerType_e.ICC)
        Dim id As Integer = first.ControllerID

        ' Yes to "is this the site interface": the site's first controller is made the new one.
        Dim ctlr As ControllerBase = B.CreateController(sys, site, ControllerType_e.ICC, B.ControllerDesignation_e.SiteInterface, New IMMSAddData(IMMSAddType.AddController_e) With {.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ICC, 5, "", 1)}, 1)
        Assert.Same(first, ctlr)
        Assert.Equal(1, site.SiteControllers.Count)
        ' The ID is unchanged, so anything keyed on the first controller's ID still points at it.
        Assert.Equal(id, ctlr.ControllerID)
        Assert.Equal(5, ctlr.StationList.Count)
    End Sub

    <Fact>
    Public Sub AnACCControllerAddedOnA3200KeepsARuntimeForEachOfItsStationGroups()
        Dim sys As IMMSSystem = NewSystem()
        B.AddSite(sys, SiteType_e.AccSite_e)
        Dim site As SiteBase = CType(B.NewItem, SiteBase)
        ' a 3200 with its station groups, as a loaded ACC site holds it
        Dim c As New ACCController(ControllerType_e.None) With {.Site = site}
        site.SiteControllers.Add(c)
        c.CreateDefaultSSGs()

        B.AddController(sys, site, c, B.ControllerDesignation_e.ACCMaster, New IMMSAddData(IMMSAddType.AddController_e) With {.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ControllerType_e.ACC, 4, "", 1)}, 1, ControllerType_e.ACC)
        For Each program As IMSCore.CoreFramework.ACCProgram In c.ProgramsList
            ' Each program keeps one runtime for each of the 4 stations asked, and one SSG runtime
            ' for each of the controller's station groups.
            Assert.Equal(4, program.Runtimes.Count)
            Assert.Equal(c.SSGList.Count, program.RuntimesSSGs.Count)
        Next
    End Sub

    <Fact>
    Public Sub SwitchingToGPMScalesMaximumFlowsKeptInGallonsPerHour()
        Dim sys As IMMSSystem = NewSystem()
        B.AddSite(sys, SiteType_e.ConventionalSite_e)
        Dim site As SiteBase = sys.SystemSites(0)
        Dim ctlr As ControllerBase = site.SiteControllers(0)
        site.WaterFlowUnits = WaterFlowSetting_e.GPH
        site.MaxWaterFlow = 600
        ctlr.WaterFlowUnits = WaterFlowSetting_e.GPH
        ctlr.MaxWaterFlow = 120

        Using analysis As New RenvaVio.ctlAnalysis
            ' The change to GPM scales the stored maxima from gallons per hour: 600 / 60 = 10 for
            ' the site and 120 / 60 = 2 for the controller.
            IMMSGUI.IMMSTabNavmaster.DoUnitsChange(sys, analysis, FlowUnit_e.GPM)
        End Using
        Assert.Equal(10.0F, site.MaxWaterFlow)
        Assert.Equal(2.0F, ctlr.MaxWaterFlow)
    End Sub

    <Fact>
    Public Sub MainFormStatusBarShowsEachOfItsPanelsOnce()
        Using main As New IMMSGUI.frmMainGUI
            Dim bar As Infragistics.Win.UltraWinStatusBar.UltraStatusBar = CType(MapToolsTests.Member(main, "UltraStatusBar1"), Infragistics.Win.UltraWinStatusBar.UltraStatusBar)
            ' Equal on the arrays checks both the order and that each key appears once, so a panel
            ' added twice fails here.
            Assert.Equal(New String() {"Status", "CommHistory", "EmulationGraph", "Alarms", "Alerts", "Time", "DatePanel"}, bar.Panels.Cast(Of Infragistics.Win.UltraWinStatusBar.UltraStatusPanel)().Select(Function(p) p.Key).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ControllerReportListsAProgramsStartsAfterAnOffOne()
        Dim sys As IMMSSystem = NewSystem()
        Dim ctlr As ControllerBase = NewAccController(sys)
        ' program A: its first start left OFF, its second at 6 AM
        Dim prog As ProgramBase = ctlr.ProgramsList(0)
        ' Only the second start is set; the first keeps the default a new program gives it, the
        ' OFF start.
        prog.ProgramStartTimes(1).StartTime = "6:00 AM"
        Dim report As New Infragistics.Documents.Report.Report()
        Dim file As String = IO.Path.GetTempFileName()
        Using main As New IMMSGUI.frmMainGUI
            ' AddProgramScheduleGrid is private and is invoked by reflection. The main form only
            ' lends the method, and the controller passed in need not belong to its system.
            GetType(IMMSGUI.frmMainGUI).GetMethod("AddProgramScheduleGrid", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, New Object() {ctlr, report.AddSection().AddBand()})
        End Using
        report.Publish(file, Infragistics.Documents.Report.FileFormat.Text)
        ' The text output puts the row label, then a tab, then one cell per listed start. The row
        ' is found by its localized label, and Single fails if the label appears on more than one
        ' line.
        Dim starts As String() = IO.File.ReadAllLines(file).Single(Function(l) l.StartsWith(GenericCommManager.I18n.GetString("FRMG_STARTS_959") & vbTab)).Split(ControlChars.Tab)
        ' The temp file, which GetTempFileName created, is removed before the assertion, so a
        ' failure does not leave it behind.
        IO.File.Delete(file)
        ' The 6 AM start stands in the first cell after the label, so the OFF start before it is
        ' not listed.
        Assert.Equal(prog.ProgramStartTimes(1).StartTime, starts(1))
    End Sub

End Class
