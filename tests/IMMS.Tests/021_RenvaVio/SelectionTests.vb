Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit
Imports B = App.Irrigation.SiteControllerBuilder

' The programming screen's panels show the item picked and store back only what the user typed.
Public Class SelectionTests

    ''' <summary>
    ''' Find searches the whole control tree, nested panels included, and takes the first match; if
    ''' no control has that name, indexing the empty result throws, so a renamed control fails the
    ''' test with an exception rather than an assertion.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub SiteNameBoxHoldsTheNameItStoresSoLeavingItChangesNothing()
        ' The site points back to the system and is listed in it, with an empty controller list,
        ' so the panel sees a fully linked model holding nothing but the name.
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim site As New SiteConventional With {.System = sys, .SiteControllers = New Controllers, .SiteName = "North", .LocalID = 1}
        sys.SystemSites.Add(site)
        Using panel As New RenvaVio.ctlSiteGlobals
            panel.SystemReference = sys
            panel.SiteReference = site
            Dim box As TextBox = Find(Of TextBox)(panel, "txtSiteName")
            ' The box is filled from the site as soon as SiteReference is set, before any user
            ' input.
            Assert.Equal("North", box.Text)
            ' as the close validates the box under Mono, the user having typed nothing
            GetType(Control).GetMethod("OnValidated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, New Object() {EventArgs.Empty})
            ' OnValidated is protected, so it is reached through reflection; raising it with the
            ' text untouched must leave the stored name exactly as loaded.
            Assert.Equal("North", site.SiteName)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheMainWindowKeepsASiteRenamedOnTheSitesTabThoughTheSidePanelShowsTheOldName()
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim site As New SiteConventional With {.System = sys, .SiteControllers = New Controllers, .SiteName = "Site 02", .LocalID = 2}
        sys.SystemSites.Add(site)
        Using main As New IMMSGUI.frmMainGUI
            ' The side panel and the sites tab below are both given the same site object, so a
            ' rename through either one lands on the one instance.
            main.ctlSelectedObjectContainer1.SystemReference = sys
            main.ctlSelectedObjectContainer1.SelectedObject = site
            main.sitSiteInfo.SiteData = site
            Dim box As TextBox = Find(Of TextBox)(main.sitSiteInfo, "txtSiteName")
            box.Text = "North"
            ' Raising Validating on the sites tab's box commits "North" to the site, while the
            ' side panel still holds the name it was given before the rename.
            GetType(Control).GetMethod("OnValidating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, New Object() {New ComponentModel.CancelEventArgs})
            ' what the window's close calls under Mono
            main.ValidateChildren()
            ' ValidateChildren validates the side panel as well; the assertion fails if that panel
            ' writes its older text back over "North".
            Assert.Equal("North", site.SiteName)
        End Using
    End Sub

    <Fact>
    Public Sub SchedulingTabShowsTheProgramsOfTheControllerPickedWhileItIsOpen()
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        B.AddSite(sys, SiteType_e.ConventionalSite_e)
        ' The site is taken back from the builder after AddSite rather than made by hand, so it is
        ' built the way the application builds it.
        Dim site As SiteBase = CType(B.NewItem, SiteBase)
        Dim ctlrs As New List(Of ControllerBase)
        For Each ct As ControllerType_e In New ControllerType_e() {ControllerType_e.ICC, ControllerType_e.SRC}
            Dim data As New IMMSAddData(IMMSAddType.AddController_e) With {.ControllerData = New IMSCore.IMMSStructures.ControllerData_Add(ct, 4, "", 1)}
            ' Passing ctlrs.Count + 1 numbers the controllers 1 and 2 in loop order, so ctlrs(0)
            ' is the ICC one and ctlrs(1) the SRC one.
            ctlrs.Add(B.CreateController(sys, site, ct, B.ControllerDesignation_e.Standard, data, ctlrs.Count + 1))
        Next
        ' The current screen and sub-screen are shared by every test, so they are saved here and
        ' put back in Finally even if an assertion fails.
        Dim screen As ApplicationScreen_e = ApplicationFeaturesManager.ApplicationScreen
        Dim subScreen As ApplicationSubScreen_e = ApplicationFeaturesManager.ApplicationSubScreen
        Try
            ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.Programming
            ' These two settings make the panel act as if the scheduling tab is the one open.
            ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.Scheduling
            Using programming As New RenvaVio.ctlProgramming
                programming.Controller = ctlrs(0)
                ' The controller is switched while the panel is open; the slots must follow the
                ' second controller and not keep the programs of the first.
                programming.Controller = ctlrs(1)
                ' Assert.Same requires ctlSlot1's program to belong to the very same controller
                ' object, not merely an equal one.
                Assert.Same(ctlrs(1), Find(Of RenvaVio.ctlProgramSlot)(programming, "ctlSlot1").Program.Controller)
            End Using
        Finally
            ApplicationFeaturesManager.ApplicationScreen = screen
            ApplicationFeaturesManager.ApplicationSubScreen = subScreen
        End Try
    End Sub

End Class
