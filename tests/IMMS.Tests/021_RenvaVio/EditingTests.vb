Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit

' Edits on the programming screen for conventional controllers, on objects built in memory.
Public Class EditingTests

    ''' <summary>
    ''' Adds the new site to the system's site list at once. The change-site dialog and the
    ''' placeholder logic work from sites that belong to the system.
    ''' </summary>
    Private Shared Function ConventionalSite(ByVal sys As IMMSSystem, ByVal name As String) As SiteConventional
        Dim site As New SiteConventional With {.System = sys, .SiteControllers = New Controllers, .SiteName = name}
        sys.SystemSites.Add(site)
        Return site
    End Function

    Private Shared Function Conventional(ByVal site As SiteBase, ByVal type As ControllerType_e, ByVal localId As Integer) As BController
        ' The type is passed to the constructor and also assigned to ControllerType. Each
        ' controller gets its own empty Stations list and is added to its site's controller list.
        Dim ctlr As New BController(type) With {.Site = site, .ControllerType = type, .LocalID = localId, .StationList = New Stations}
        site.SiteControllers.Add(ctlr)
        Return ctlr
    End Function

    ' The controller moved to that site in the change-site dialog: the sites picked in turn, then OK.
    Private Shared Sub MoveToSite(ByVal moving As BController, ByVal ParamArray picked As SiteBase())
        ' Populate fills cboSites before any site is picked. The dialog is never shown, so it is
        ' driven entirely through its private members.
        Using dlg As New RenvaVio.frmChangeControllerParentSite With {.Controller = moving}
            dlg.Populate()
            Dim sites As ComboBox = CType(dlg.Controls.Find("cboSites", True)(0), ComboBox)
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
            For Each site As SiteBase In picked
                ' After each selection the private ParentSite_SelectedIndexChanged handler is
                ' called directly, rather than relying on the combo box to raise the event.
                sites.SelectedItem = site
                dlg.GetType().GetMethod("ParentSite_SelectedIndexChanged", flags).Invoke(dlg, New Object() {sites, EventArgs.Empty})
            Next
            ' Ok_Click is called with a Nothing sender, so the handler must not depend on its
            ' sender.
            dlg.GetType().GetMethod("Ok_Click", flags).Invoke(dlg, New Object() {Nothing, EventArgs.Empty})
        End Using
    End Sub

    <Fact>
    Public Sub StationDelayRoundsToTheControllersOwnStepAndFormat()
        Dim site As SiteConventional = ConventionalSite(New IMMSSystem With {.SystemSites = New Sites}, "North")
        Using input As New RenvaVio.ctlStationDelayInput With {.RoundToIncrement = True}
            ' ICC: 5-second steps shown as minutes:seconds below 600 seconds.
            input.Controller = Conventional(site, ControllerType_e.ICC, 2)
            ' For ICC, 437 seconds rounds to the nearest 5-second step, 435 seconds, which is
            ' shown as 07:15.
            input.Value = New TimeSpan(0, 0, 437)
            Assert.Equal("07:15", input.Text)
            ' PROC: whole minutes shown as hours:minutes above one minute.
            input.Controller = Conventional(site, ControllerType_e.PROC, 3)
            ' For PROC, the same 437 seconds (about 7.3 minutes) becomes 7 whole minutes, shown as
            ' 00:07 in hours:minutes.
            input.Value = New TimeSpan(0, 0, 437)
            Assert.Equal("00:07", input.Text)
        End Using
    End Sub

    <Fact>
    Public Sub StationDelayTypedWithHoursMinutesAndSecondsIsReadInEachFormat()
        Dim site As SiteConventional = ConventionalSite(New IMMSSystem With {.SystemSites = New Sites}, "North")
        Using input As New RenvaVio.ctlStationDelayInput With {.RoundToIncrement = True}
            Dim box As TextBox = CType(input.Controls.Find("txtBoxDelay", True)(0), TextBox)
            Dim enter As Reflection.MethodInfo = input.GetType().GetMethod("txtBoxDelay_KeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            ' PROC shows hours:minutes; the delay typed as h:mm:ss, then entered
            input.Controller = Conventional(site, ControllerType_e.PROC, 3)
            ' Value is set first so that the controller's format applies before any text is
            ' parsed.
            input.Value = New TimeSpan(0, 0, 437)
            ' Setting Text parses it directly: 1:30:00 is 1 × 3600 + 30 × 60 = 5400 seconds.
            input.Text = "1:30:00"
            Assert.Equal(5400.0, input.Value.TotalSeconds)
            box.Text = "0:45:00"
            ' Text typed into the inner box is taken only when Enter reaches the private
            ' txtBoxDelay_KeyDown handler: 0:45:00 becomes 2700 seconds.
            enter.Invoke(input, New Object() {box, New KeyEventArgs(Keys.Enter)})
            Assert.Equal(2700.0, input.Value.TotalSeconds)
            ' ICC shows minutes:seconds below 600 seconds
            input.Controller = Conventional(site, ControllerType_e.ICC, 2)
            input.Value = New TimeSpan(0, 0, 60)
            ' Although ICC displays minutes:seconds, typed h:mm:ss text is still read: 0:05:30 is
            ' 330 seconds.
            input.Text = "0:05:30"
            Assert.Equal(330.0, input.Value.TotalSeconds)
        End Using
    End Sub

    <Fact>
    Public Sub StationDelayEnteredOrSteppedStaysWithinTheControllersRange()
        Dim site As SiteConventional = ConventionalSite(New IMMSSystem With {.SystemSites = New Sites}, "North")
        Using input As New RenvaVio.ctlStationDelayInput With {.RoundToIncrement = True}
            Dim box As TextBox = CType(input.Controls.Find("txtBoxDelay", True)(0), TextBox)
            Dim keyDown As Reflection.MethodInfo = input.GetType().GetMethod("txtBoxDelay_KeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            ' ICC takes 0 to 10 hours: 12 hours typed and entered, then the Down arrow at zero
            input.Controller = Conventional(site, ControllerType_e.ICC, 2)
            input.Value = New TimeSpan(0, 0, 3600)
            ' 12 hours is 43200 seconds, above ICC's 10-hour limit, so after Enter the value is
            ' expected to be 36000 seconds.
            box.Text = "12:00:00"
            keyDown.Invoke(input, New Object() {box, New KeyEventArgs(Keys.Enter)})
            Assert.Equal(36000.0, input.Value.TotalSeconds)
            input.Value = New TimeSpan(0, 0, 0)
            ' The Down key steps the value down, and at zero it must stay at zero rather than go
            ' negative.
            keyDown.Invoke(input, New Object() {box, New KeyEventArgs(Keys.Down)})
            Assert.Equal(0.0, input.Value.TotalSeconds)
        End Using
    End Sub

    <Fact>
    Public Sub ConventionalCycleTimeIsShownAndKeptWithinAnHour()
        Dim site As SiteConventional = ConventionalSite(New IMMSSystem With {.SystemSites = New Sites}, "North")
        Using editor As New RenvaVio.ctlCycleSoakEditor
            editor.Controller = Conventional(site, ControllerType_e.ICC, 2)
            ' 45 minutes is shown as 0:45 in hours:minutes.
            editor.Time = TimeSpan.FromMinutes(45)
            Assert.Equal("0:45", editor.Text)
            ' 90 minutes exceeds the one-hour limit for a conventional controller, so it is shown
            ' as 1:00.
            editor.Time = TimeSpan.FromMinutes(90)
            Assert.Equal("1:00", editor.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DecoderTimeBoxReadsTheTextInTheFormItShows()
        Dim site As New SiteACC With {.System = New IMMSSystem With {.SystemSites = New Sites}, .SiteControllers = New Controllers}
        ' An ACCDecoder controller on an ACC site, used to select the decoder's time format in
        ' ctlBasicHMS.
        Dim decoder As New ACCController With {.Site = site, .ControllerType = ControllerType_e.ACCDecoder, .StationList = New Stations, .ProgramsList = New Programs}
        Using box As New RenvaVio.ctlBasicHMS
            box.Controller = decoder
            Dim enter As Reflection.MethodInfo = box.GetType().GetMethod("txtTime_KeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            ' a run time typed as h:mm:ss, then Enter
            box.Time = TimeSpan.FromMinutes(1)
            ' One minute is shown as 0:01:00, the h:mm:ss form.
            Assert.Equal("0:01:00", box.Text)
            box.Text = "0:01:30"
            ' The sender is the control itself, not an inner text box. Enter sets Time to 90
            ' seconds and the text is redrawn in the same form.
            enter.Invoke(box, New Object() {box, New KeyEventArgs(Keys.Enter)})
            Assert.Equal(90.0, box.Time.TotalSeconds)
            Assert.Equal("0:01:30", box.Text)
            ' an alarm delay typed as mm:ss
            box.AlarmDelay = True
            box.Text = "01:30"
            enter.Invoke(box, New Object() {box, New KeyEventArgs(Keys.Enter)})
            Assert.Equal(90.0, box.Time.TotalSeconds)
            Assert.Equal("01:30", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HeaderMovedFromAnACCToAnICCKeepsTheICCsSeasonAdjust()
        Dim site As SiteConventional = ConventionalSite(New IMMSSystem With {.SystemSites = New Sites}, "North")
        Dim acc As New ACCController With {.Site = site, .ControllerType = ControllerType_e.ACC, .StationList = New Stations, .ProgramsList = New Programs}
        acc.SeasonAdjust = 5
        Dim icc As BController = Conventional(site, ControllerType_e.ICC, 2)
        icc.SeasonAdjust = 100
        Using header As New RenvaVio.ctlProgramHeader
            ' The header is first given the ACC, whose SeasonAdjust is 5, and then the ICC. The
            ' check is that switching controllers does not write the ACC's value into the ICC.
            header.Controller = acc
            header.Controller = icc
            Assert.Equal(100, icc.SeasonAdjust)
        End Using
        ' The side panel's controller globals switch the same way.
        Using globals As New RenvaVio.ctlControllerGlobals
            ' The same ACC-then-ICC sequence on the side panel, with the same expectation that the
            ' ICC's SeasonAdjust stays 100.
            globals.Controller = acc
            globals.Controller = icc
            Assert.Equal(100, icc.SeasonAdjust)
        End Using
    End Sub

    <Fact>
    Public Sub MovingFromAnSRCToAnOtherControllerLetsItsSeasonAdjustAndStationDelayBeEdited()
        Dim site As SiteConventional = ConventionalSite(New IMMSSystem With {.SystemSites = New Sites}, "North")
        Dim src As BController = Conventional(site, ControllerType_e.SRC, 1)
        Dim other As BController = Conventional(site, ControllerType_e.Other, 2)
        Using globals As New RenvaVio.ctlControllerGlobals
            globals.Controller = src
            ' After switching from the SRC to an Other controller, both the season adjust field
            ' and the station delay input are expected to be enabled.
            globals.Controller = other
            Assert.True(globals.Controls.Find("udSeasonAdjust", True)(0).Enabled)
            Assert.True(globals.Controls.Find("CtlStationDelayInput2", True)(0).Enabled)
        End Using
        ' The program screen's header switches the same way.
        Using header As New RenvaVio.ctlProgramHeader
            header.Controller = src
            ' The header's controls have different names from the globals panel's
            ' (ctlStationDelayInput1 there, CtlStationDelayInput2 here), but they are checked the
            ' same way.
            header.Controller = other
            Assert.True(header.Controls.Find("udSeasonAdjust", True)(0).Enabled)
            Assert.True(header.Controls.Find("ctlStationDelayInput1", True)(0).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub MovingAControllerOntoASitesPlaceholderKeepsTheControllersAlreadyThere()
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim moving As BController = Conventional(ConventionalSite(sys, "North"), ControllerType_e.ICC, 1)
        Dim south As SiteConventional = ConventionalSite(sys, "South")
        ' South starts with a NullEntry placeholder at LocalID 1 as well as a real ICC at LocalID
        ' 2.
        Conventional(south, ControllerType_e.NullEntry, 1)
        Dim staying As BController = Conventional(south, ControllerType_e.ICC, 2)

        MoveToSite(moving, south)

        ' Ordering by LocalID and comparing the whole array checks that south ends with exactly
        ' the moved controller and the one already there. The placeholder must be gone and staying
        ' must be kept.
        Assert.Equal(New ControllerBase() {moving, staying}, south.SiteControllers.Cast(Of ControllerBase)().OrderBy(Function(c) c.LocalID).ToArray())
        Assert.Same(south, moving.Site)
    End Sub

    <Fact>
    Public Sub ASiteLeftWithNoControllersKeepsAPlaceholderThatSaves()
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim north As SiteConventional = ConventionalSite(sys, "North")
        Dim moving As BController = Conventional(north, ControllerType_e.ICC, 1)
        ' The moving controller is given its sensors before the move, so the placeholder left
        ' behind can be compared with a saved controller row.
        moving.CreateEmptySensors()
        Dim south As SiteConventional = ConventionalSite(sys, "South")

        MoveToSite(moving, south)

        ' a new placeholder with the sensors the controller row is written with
        Dim placeholder As ControllerBase = north.SiteControllers.Cast(Of ControllerBase)().Single()
        Assert.Equal(ControllerType_e.NullEntry, placeholder.ControllerType)
        Assert.Equal(1, placeholder.LocalID)
        ' The placeholder is marked Added, with LocalID 1 and 3 sensors, so that it is written as
        ' a new row when the site is saved.
        Assert.Equal(ControllerEmulation.SharedLib.DataStatus_e.Added, placeholder.DataStatus)
        Assert.Equal(3, placeholder.Sensors.Count)
    End Sub

    <Fact>
    Public Sub PickingAnotherSiteThenItsOwnAgainLeavesTheControllerWhereItWas()
        Dim sys As New IMMSSystem With {.SystemSites = New Sites}
        Dim north As SiteConventional = ConventionalSite(sys, "North")
        Dim moving As BController = Conventional(north, ControllerType_e.ICC, 2)
        Dim south As SiteConventional = ConventionalSite(sys, "South")
        ' answers any warning the dialog puts up, as the user would
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                                   f.DialogResult = DialogResult.OK
                               Next
                           End Sub
        t.Start()
        ' The site is picked twice, first south and then north, the controller's own site, before
        ' OK.
        MoveToSite(moving, south, north)
        t.Stop()

        ' After the round trip the controller must be back on north, listed among north's
        ' controllers and absent from south's.
        Assert.Same(north, moving.Site)
        Assert.Contains(moving, north.SiteControllers.Cast(Of ControllerBase)())
        Assert.DoesNotContain(moving, south.SiteControllers.Cast(Of ControllerBase)())
    End Sub

End Class
