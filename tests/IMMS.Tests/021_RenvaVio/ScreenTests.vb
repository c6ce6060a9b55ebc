Imports ControllerEmulation
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit

' The screens of RenvaVio on a system built in memory: what they show is computed from its
' controllers. No database is reached (the connection string is left unset, so each read fails
' at once and the screen shows what the objects hold).
Public Class ScreenTests

    ''' <summary>
    ''' Builds a system named Sys in the given flow unit with one ACC site, North, and
    ''' controllerCount ACC controllers named C1, C2 and so on, with IDs from 1 upward. Each
    ''' controller sits at index ID - 1 of the site's list. A count of 0 leaves the site with no
    ''' controllers.
    ''' </summary>
    Private Shared Function BuildAccSystem(ByVal unit As FlowUnit_e, ByVal controllerCount As Integer) As IMMSSystem
        Dim sys As New IMMSSystem With {.WaterFlowUnit = unit, .SystemName = "Sys", .SystemSites = New Sites}
        ' The site points back to the system and each controller points back to the site, so
        ' screens can walk up from a controller to its system's unit, communication manager and
        ' site settings.
        Dim site As New SiteACC With {.System = sys, .SiteControllers = New Controllers, .SiteName = "North"}
        sys.SystemSites.Add(site)
        For i As Integer = 1 To controllerCount
            ' Each controller gets empty station, program and group lists, so tests can add to
            ' StationList, ProgramsList and SSGList directly.
            Dim ctlr As New ACCController With {.Site = site, .ControllerType = ControllerType_e.ACC, .StationList = New Stations, _
                .ProgramsList = New Programs, .SSGList = New SSGs, .ControllerID = i, .ControllerName = "C" & i}
            site.SiteControllers.Add(ctlr)
        Next
        Return sys
    End Function

    ' Gives the system one plant, Turf (grass), and returns it.
    Private Shared Function AddTurf(ByVal sys As IMMSSystem) As Plant
        ' The plant list is replaced rather than appended to, so Turf, with PlantID 1, Kc 0.8 and
        ' root depth 6, is the system's only plant. The returned plant is taken from index 0.
        sys.PlantsObj = New Plants
        sys.PlantsObj.Add(New Plant With {.SystemObj = sys, .PlantID = 1, .Name = "Turf", .Type = ETCalc.ETCalc.ePlantType.GRASS, .CustomKc = 0.8, .RootDepth = 6})
        Return CType(sys.PlantsObj(0), Plant)
    End Function

    ''' <summary>
    ''' Finds the first control with the given name anywhere below parent. A missing name makes the
    ''' (0) index throw, and a control of the wrong type makes CType throw.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ' A timer that, once started, hands every open form to act each 100 ms, as a user answering it would.
    Private Shared Function EachOpenForm(ByVal act As Action(Of Form)) As Timer
        ' A Windows Forms timer ticks through the message loop on the UI thread, so its ticks
        ' still arrive while a modal dialog's loop or DoEvents is running. That is how the handler
        ' reaches a dialog that a click opened and is waiting on.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The open forms are copied to an array first, because act can
                               ' close forms, and closing a form changes Application.OpenForms
                               ' during the loop.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   act(f)
                               Next
                           End Sub
        ' The timer is returned unstarted; each caller starts it just before the step that can
        ' open a dialog and stops it afterwards.
        Return t
    End Function

    <Fact>
    Public Sub FlowDetailOfAControllerSendsItsRetrieveToThatControllersSite()
        ' The system has two controllers, so that the command can be checked against the second
        ' one rather than whichever controller comes first.
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 2)
        Dim site As SiteBase = sys.SystemSites(0)
        ' The site is set to TCP/IP on port 4100. That port turning up in the command's port
        ' settings shows the command was addressed through c2's site.
        site.CommType = CommType_e.TCPIP : site.IPAddress = "127.0.0.1" : site.IPPort = 4100
        Dim c2 As ACCController = CType(site.SiteControllers(1), ACCController)
        sys.ComMGR = New GenericCommManager.CommunicationManager(Nothing, New IMMSACCComm.ACCComManager, Nothing)
        ' A manager that is busy takes the command as its active one and starts no worker.
        sys.ComMGR.IsCommunicating = True

        ' as the controller's Flow Detail shows the screen and sets it up for the controller
        Using f As New Form, report As New RenvaVio.ctlACCFlowSummaryReport
            f.Controls.Add(report)
            report.SystemObject = sys
            f.Show()
            ' The screen is shown before it is set up for c2, in the same order the controller's
            ' Flow Detail uses, and only then is the retrieve button clicked.
            report.InitializeForFlowDetail(c2)
            Find(Of Button)(report, "btnRetrieveFlowDetailData").PerformClick()
        End Using

        ' The command is read after the screen has been disposed; the busy manager kept it as its
        ' active command when the click queued it.
        Dim action As GenericCommManager.mdlDeclarations.CommAction = sys.ComMGR.ActiveCommand
        Assert.Equal(GenericCommManager.mdlDeclarations.CommActionType_e.AccDetailFlow, action.Action)
        Assert.Same(c2, action.DevRef)
        Assert.Equal(4100, action.PortSettings.IpPort)
    End Sub

    <Fact>
    Public Sub GetStatusOfAControllerAsksItsStatus()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 1)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        sys.ComMGR = New GenericCommManager.CommunicationManager(Nothing, New IMMSACCComm.ACCComManager, Nothing)
        ' A manager that is busy takes the command as its active one and starts no worker.
        sys.ComMGR.IsCommunicating = True
        Using f As New Form, globals As New RenvaVio.ctlControllerGlobals
            f.Controls.Add(globals)
            f.Show()
            ' The controller is assigned after the form is shown, so the screen reads it with its
            ' handles already created.
            globals.Controller = ctlr
            Find(Of Button)(globals, "btnGetStatus").PerformClick()
        End Using
        ' The status button must queue a request for both the controller's alarms and its status,
        ' aimed at that controller.
        Assert.Equal(GenericCommManager.mdlDeclarations.CommActionType_e.ControllerGetAlarmsAndStatus, sys.ComMGR.ActiveCommand.Action)
        Assert.Same(ctlr, sys.ComMGR.ActiveCommand.DevRef)
    End Sub

    <Fact>
    Public Sub FlowSummaryTotalsAreTheMarkedControllersInTheSystemUnit()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Liters, 2)
        Dim c1 As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        Dim c2 As ACCController = CType(sys.SystemSites(0).SiteControllers(1), ACCController)
        ' Eight totals per controller, with the first entry read as Today and the last as
        ' LastYear. The second controller's totals are a tenth of the first's, so any sum shows
        ' which controllers were counted.
        c1.FlowTotalsOtherDay = New Single() {100, 200, 300, 400, 500, 600, 700, 800}
        c2.FlowTotalsOtherDay = New Single() {10, 20, 30, 40, 50, 60, 70, 80}

        Using report As New RenvaVio.ctlACCFlowSummaryReport
            report.SystemObject = sys
            Dim tree As TreeView = Find(Of TreeView)(report, "tvwSystem")
            Dim update As Button = Find(Of Button)(report, "btnUpdate")
            ' The grid is the screen's flow totals grid; each press of update replaces its data
            ' source, so the rows are read from it again after every press.
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(report, "gridACCFlowTotals")

            ' Checking the system checks every controller below it.
            update.PerformClick()
            Dim rows As RenvaVio.ACCFlowSummaryItems = CType(grid.DataSource, RenvaVio.ACCFlowSummaryItems)
            ' Today sums both controllers' first entries, 100 + 10 = 110 gallons, and 110 x 3.785
            ' gives 416.35 litres. So the totals are held in gallons and converted to the system's
            ' unit, compared to two decimal places.
            Assert.Equal(110 * 3.785, rows(0).Today, 2)
            ' LastYear sums the last entries, 800 + 80 = 880 gallons, which is 3330.8 litres.
            Assert.Equal(880 * 3.785, rows(0).LastYear, 2)

            ' An unchecked controller drops out of the totals.
            tree.Nodes(0).Nodes(0).Nodes(1).Checked = False
            ' The unchecked node is the system's first site's second controller. The tree writes
            ' the check onto that controller's MarkedForFlowSummary flag, so the next update
            ' leaves it out.
            update.PerformClick()
            rows = CType(grid.DataSource, RenvaVio.ACCFlowSummaryItems)
            ' With only C1 marked, today's total falls to 100 gallons, which is 378.5 litres.
            Assert.Equal(100 * 3.785, rows(0).Today, 2)
            Assert.False(c2.MarkedForFlowSummary)
        End Using
    End Sub

    <Fact>
    Public Sub ETValuesShowTheControllersETInTheSystemUnitAndItsSource()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Liters, 1)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        ' 0.5 in of accumulated ET is 12.7 mm at 25.4 mm to the inch, which is what the label must
        ' show in this litre system.
        ctlr.ETandRainRetrievalPoint = New SharedLib.ACCETandRainRetrievalPoint With {.LastETAccumulation = 0.5}
        ' 0.2 in over 24 hours is 5.08 mm, the value the manual rate box must hold.
        ctlr.ETRate24Hour = 0.2

        Using screen As New RenvaVio.ctlETandRainValues
            screen.Controller = ctlr
            ' Populate reads the controller already assigned, so Controller must be set before it
            ' is called.
            screen.Populate()
            ' Inches are shown as millimetres; the translation table is not loaded, so unit texts
            ' show as their keys.
            Assert.Equal("12.7 CTLE_MM_1410", Find(Of Label)(screen, "lblLastETAccumulationValue").Text)
            Assert.Equal(5.08D, Find(Of NumericUpDown)(screen, "ud24ManualETRate").Value)
            ' A controller without an ET source says so, and takes no values of its own.
            Assert.Equal("CTLE_THISCON_1425", Find(Of Label)(screen, "lblAssignmentMessage").Text)
            ' The controller has no ET source, so the values panel is disabled and the
            ' controller's values cannot be edited here.
            Assert.False(Find(Of Control)(screen, "pnlValues").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ETMinMaxRatesShowInTheSystemUnitAndAnEditIsStoredInInches()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Liters, 1)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        ctlr.ETandRainRetrievalPoint = New SharedLib.ACCETandRainRetrievalPoint
        ' The controller is its own ET source in calculated mode, so its minimum and maximum rate
        ' boxes apply and can be edited.
        ctlr.ETSource = ctlr
        ctlr.ETMode = SharedLib.ETMode.Calculated
        ctlr.ETRateMin = 0.05 : ctlr.ETRateMax = 0.3
        ' a min-above-max message is counted and closed
        Dim prompts As Integer
        ' The screen is not hosted on a form, so any form the timer sees is one the screen opened.
        ' Each such form is counted and then closed.
        Dim t As Timer = EachOpenForm(Sub(f)
                                          prompts += 1
                                          f.Close()
                                      End Sub)
        Using screen As New RenvaVio.ctlETandRainValues
            ' The timer runs from before Populate, so a prompt raised while the boxes are filled
            ' is counted too.
            t.Start()
            screen.Controller = ctlr
            screen.Populate()
            ' 0.05 in is shown as 0.05 x 25.4 = 1.27 mm.
            Assert.Equal(1.27D, Find(Of NumericUpDown)(screen, "udMinRate").Value)
            ' 0.3 in is shown as 0.3 x 25.4 = 7.62 mm.
            Assert.Equal(7.62D, Find(Of NumericUpDown)(screen, "udMaxRate").Value)
            ' Both stored rates are unchanged to six places, so filling the boxes in millimetres
            ' writes no rounded value back into the controller.
            Assert.Equal(0.05, ctlr.ETRateMin, 6)
            Assert.Equal(0.3, ctlr.ETRateMax, 6)
            ' 5.08 mm typed as the maximum is stored as 0.2 in
            Find(Of NumericUpDown)(screen, "udMaxRate").Value = 5.08D
            t.Stop()
            ' 5.08 mm typed as the maximum is stored as 5.08 / 25.4 = 0.2 in. Because it is still
            ' above the 1.27 mm minimum, no prompt appears.
            Assert.Equal(0.2, ctlr.ETRateMax, 6)
            Assert.Equal(0, prompts)
        End Using
    End Sub

    <Fact>
    Public Sub ETSettingsShowEachStationsPrecipAndDeficitInTheSystemUnit()
        ' Each unit builds a fresh system, so nothing from the gallon pass carries into the litre
        ' pass.
        For Each unit As FlowUnit_e In New FlowUnit_e() {FlowUnit_e.Gallons, FlowUnit_e.Liters}
            Dim sys As IMMSSystem = BuildAccSystem(unit, 1)
            Dim plant As Plant = AddTurf(sys)
            Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
            ' The station's precipitation of 1.5 and deficit of 0.25 are held in inches. The grid
            ' shows them unchanged in a gallon system and multiplied by 25.4 in a litre system.
            Dim sta As New Station With {.Controller = ctlr, .LocalID = 1, .Plant = plant, .PrecipRate = 1.5, .Deficit = 0.25, .Efficiency = 0.7, .PctETAdjustment = 100}
            ctlr.StationList.Add(sta)

            Using screen As New RenvaVio.ctlETSettings
                screen.Controller = ctlr
                screen.Populate()
                ' The grid's data source is the list of settings items, with the one station in
                ' row 0.
                Dim row As ETSettingsItem = CType(screen.grdETSettings.DataSource, ETSettingsItems)(0)
                If unit = FlowUnit_e.Gallons Then
                    Assert.Equal("1.5", row.Precip)
                    Assert.Equal("0.25", row.Deficit)
                Else
                    ' Metric systems show inches as millimetres.
                    Assert.Equal("38.1", row.Precip)
                    ' 1.5 x 25.4 = 38.1 and 0.25 x 25.4 = 6.35.
                    Assert.Equal("6.35", row.Deficit)
                End If
                ' The plant column shows the station's plant by name.
                Assert.Equal("Turf", row.PlantType)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub ETSettingsRainfallAdjustMovesEachStationFromItsOwnDeficitAndCancelKeepsIt()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 1)
        Dim plant As Plant = AddTurf(sys)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        Dim sta As New Station With {.Controller = ctlr, .LocalID = 1, .Plant = plant, .PrecipRate = 1.5, .Deficit = 0.1, .Efficiency = 0.7, .PctETAdjustment = 100}
        ctlr.StationList.Add(sta)
        ' the rainfall dialog takes 0.25 of ET and 0.10 of rain and is adjusted, or is cancelled
        Dim button As String = "btnAdjust"
        Dim t As Timer = EachOpenForm(Sub(f)
                                          ' Only the rainfall dialog is acted on; the host form is
                                          ' open too and is left alone.
                                          If TypeOf f Is RenvaVio.frmRainfallET Then
                                              ' Every tick fills both amounts and presses the
                                              ' chosen button. Pressing the rainfall button is
                                              ' expected to return only once the timer has
                                              ' answered the dialog.
                                              Find(Of NumericUpDown)(f, "nudETAmount").Value = 0.25D
                                              Find(Of NumericUpDown)(f, "nudRainAmount").Value = 0.1D
                                              Find(Of Button)(f, button).PerformClick()
                                          End If
                                      End Sub)
        Using host As New Form, screen As New RenvaVio.ctlETSettings
            host.Controls.Add(screen)
            host.Show()
            screen.Controller = ctlr
            screen.Populate()
            ' The timer starts only after Populate, so it acts on the dialog the rainfall button
            ' opens and on no earlier form.
            t.Start()
            Find(Of Button)(screen, "btnRainfall").PerformClick()
            ' 0.10 plus 0.25 of ET less 80 % of 0.10 of rain
            Assert.Equal(0.27, sta.Deficit, 6)
            ' The grid row shows the new deficit as 0.27, so an adjust refreshes the grid as well
            ' as the station.
            Assert.Equal("0.27", CType(screen.grdETSettings.DataSource, ETSettingsItems)(0).Deficit)
            ' The cancel pass enters the same amounts and then cancels, so the deficit must stay
            ' at 0.27 from the earlier adjust.
            button = "btnCancel"
            Find(Of Button)(screen, "btnRainfall").PerformClick()
            t.Stop()
            Assert.Equal(0.27, sta.Deficit, 6)
        End Using
    End Sub

    <Fact>
    Public Sub ControllerSettingsFilledForAnETSourceAsksNothingAndKeepsIt()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 1)
        sys.ComMGR = New GenericCommManager.CommunicationManager(Nothing, New IMMSACCComm.ACCComManager, Nothing)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        ' The controller is ET-connected and is its own source, which is the state a filled-in
        ' screen should show without asking anything.
        ctlr.IsETConnected = True
        ctlr.ETSource = ctlr
        ' a prompt is counted and closed, which answers it No
        Dim prompts As Integer
        Dim t As Timer = EachOpenForm(Sub(f)
                                          ' Only modal forms are counted. The host form is not
                                          ' modal, so it stays open.
                                          If f.Modal Then
                                              prompts += 1
                                              f.Close()
                                          End If
                                      End Sub)
        Using host As New Form, screen As New RenvaVio.ctlControllerSettings
            host.Controls.Add(screen)
            host.Show()
            screen.Controller = ctlr
            ' The timer runs only around Populate, so every prompt it counts is one that filling
            ' the screen raised.
            t.Start()
            screen.Populate()
            t.Stop()
            Assert.Equal(0, prompts)
            ' The ET checkbox must come up ticked, and the controller must still be its own ET
            ' source afterwards.
            Assert.True(Find(Of CheckBox)(screen, "chkETInstalled").Checked)
            Assert.Same(ctlr, ctlr.ETSource)
        End Using
    End Sub

    <Fact>
    Public Sub ControllerSettingsOnAMetricSiteKeepsThresholdsRaisedToTheBoxesLeastInImperialUnits()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Liters, 1)
        sys.ComMGR = New GenericCommManager.CommunicationManager(Nothing, New IMMSACCComm.ACCComManager, Nothing)
        ' a new controller: no rain, wind or temperature threshold, each below its metric box's least
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        Using host As New Form, screen As New RenvaVio.ctlControllerSettings
            host.Controls.Add(screen)
            host.Show()
            screen.Controller = ctlr
            ' Populate raises each threshold to its box's least value and stores it back in
            ' imperial units.
            screen.Populate()
            ' 0.25 mm, 1.609 km/h and -3.9 °C, kept in inches, mph and °F
            Assert.Equal(ControllerBase.MillimetersToInches(0.25), ctlr.Rainthreshold, 6)
            Assert.Equal(ControllerBase.KphToMph(1.609), ctlr.Windthreshold, 6)
            ' 25 °F is -3.89 °C, which the box shows as -3.9.
            Assert.Equal(25.0, ctlr.Tempthreshold, 3)
            ' shown again, the rain box still shows 0.25 mm
            screen.Populate()
            Assert.Equal(0.25D, Find(Of NumericUpDown)(screen, "udMaxRainMetric").Value)
        End Using
    End Sub

    <Fact>
    Public Sub ControllerSettingsOffersNoAddressAnotherControllerOfTheSiteHolds()
        ' Three controllers are used so that two of them hold addresses the first controller must
        ' not be offered.
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 3)
        sys.ComMGR = New GenericCommManager.CommunicationManager(Nothing, New IMMSACCComm.ACCComManager, Nothing)
        Dim site As SiteBase = sys.SystemSites(0)
        ' the site's other controllers listed with the higher address first
        site.SiteControllers(1).ControllerAddress = 3
        site.SiteControllers(2).ControllerAddress = 2
        Using host As New Form, screen As New RenvaVio.ctlControllerSettings
            host.Controls.Add(screen)
            host.Show()
            screen.Controller = site.SiteControllers(0)
            screen.Populate()
            ' The first three addresses offered are 1, 4 and 5, because 2 and 3 are taken. Only
            ' the first three items are compared, and the items are expected to be boxed integers.
            Assert.Equal({1, 4, 5}, Find(Of ComboBox)(screen, "cboAddresses").Items.Cast(Of Integer)().Take(3))
        End Using
    End Sub

    <Fact>
    Public Sub ControllerSettingsETSensorTickedOnAConventionalControllerMakesItASourceAndRefreshes()
        Dim sys As New IMMSSystem With {.WaterFlowUnit = FlowUnit_e.Gallons, .SystemName = "Sys", .SystemSites = New Sites}
        ' A conventional site and ICC controller are built by hand here, because BuildAccSystem
        ' only builds ACC sites.
        Dim site As New SiteConventional With {.System = sys, .SiteControllers = New Controllers, .SiteName = "South"}
        sys.SystemSites.Add(site)
        Dim ctlr As New BController(ControllerType_e.ICC) With {.Site = site, .StationList = New Stations, .ProgramsList = New Programs, _
            .ControllerID = 1, .ControllerName = "C1"}
        ctlr.CreateEmptySensors()
        site.SiteControllers.Add(ctlr)
        Dim refreshed As Integer
        ' The lambda counts every RefreshGui the controller raises after the screen is given it.
        AddHandler ctlr.RefreshGui, Sub() refreshed += 1
        Using host As New Form, screen As New RenvaVio.ctlControllerSettings
            host.Controls.Add(screen)
            host.Show()
            ' Populate is not called. Ticking the checkbox right after the controller is assigned
            ' must be enough to make the controller its own ET source.
            screen.Controller = ctlr
            Find(Of CheckBox)(screen, "chkETInstalled").Checked = True
            Assert.Same(ctlr, ctlr.ETSource)
            ' the source list is filled again, with this controller, and the screens are refreshed
            Assert.Equal(2, Find(Of ComboBox)(screen, "cboETSource").Items.Count)
            Assert.Equal(1, refreshed)
        End Using
    End Sub

    <Fact>
    Public Sub ETSettingsPickInACellChangesThatCellsStationAndStaysPicked()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 1)
        Dim plant As Plant = AddTurf(sys)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        For i As Integer = 1 To 2
            ' Both stations start identical, with loam, rotor, established and manual settings, so
            ' any change shows up as a difference between them.
            ctlr.StationList.Add(New Station With {.Controller = ctlr, .LocalID = i, .Plant = plant, .PrecipRate = 1.5, .Deficit = 0.1, .Efficiency = 0.7, _
                .PctETAdjustment = 100, .Maturity = ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT, .SprinklerType = ETCalc.ETCalc.eSprinklerType.ROTOR, _
                .Soil = ETCalc.ETCalc.eSoilType.SOIL_LOAM, .CycleSoadMode = SharedLib.CycleSoakMode.Manual})
        Next
        Dim first As Station = ctlr.StationList(0), second As Station = ctlr.StationList(1)
        Dim names As New ETEnumStringConversion
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' OnSelectionChangeCommitted is protected, and setting SelectedItem in code does not raise
        ' SelectionChangeCommitted, so it is invoked to raise the event a user's pick would.
        Dim commit As Reflection.MethodInfo = GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", flags)
        Using host As New Form With {.Width = 1200}, screen As New RenvaVio.ctlETSettings With {.Dock = DockStyle.Fill}
            host.Controls.Add(screen)
            host.Show()
            screen.Controller = ctlr
            screen.Populate()
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = screen.grdETSettings
            ' The grid hosts its cell editors as child combo boxes. Each one is identified by an
            ' entry that only it contains, because Single throws if no list or several lists
            ' contain it.
            Dim lists As ComboBox() = grid.Controls.OfType(Of ComboBox).ToArray()
            Dim soil As ComboBox = lists.Single(Function(c) c.Items.Contains(names.GetSoilTypeString(ETCalc.ETCalc.eSoilType.SOIL_CLAY)))
            Dim sprinkler As ComboBox = lists.Single(Function(c) c.Items.Contains(names.GetSprinklerString(ETCalc.ETCalc.eSprinklerType.DRIP)))
            Dim maturity As ComboBox = lists.Single(Function(c) c.Items.Contains(names.GetMaturiyTypeString(ETCalc.ETCalc.eMaturity.NEW_PLANT)))
            Dim mode As ComboBox = lists.Single(Function(c) c.Items.Contains(names.GetCycleSoakString(SharedLib.CycleSoakMode.Auto)))
            ' a cell double-clicked (left) or right-clicked, and a value picked in its list
            Dim pickIn = Sub(row As Integer, key As String, list As ComboBox, item As String, button As MouseButtons)
                             grid.ActiveCell = grid.Rows(row).Cells(key)
                             If button = MouseButtons.Left Then
                                 GetType(Control).GetMethod("OnDoubleClick", flags).Invoke(grid, {EventArgs.Empty})
                             Else
                                 GetType(Control).GetMethod("OnMouseUp", flags).Invoke(grid, {New MouseEventArgs(button, 1, 0, 0, 0)})
                             End If
                             list.SelectedItem = item
                             commit.Invoke(list, {EventArgs.Empty})
                         End Sub
            pickIn(1, "Soil", soil, names.GetSoilTypeString(ETCalc.ETCalc.eSoilType.SOIL_CLAY), MouseButtons.Left)
            ' Picking clay in row 1 changes only the second station; the first keeps loam.
            Assert.Equal({ETCalc.ETCalc.eSoilType.SOIL_LOAM, ETCalc.ETCalc.eSoilType.SOIL_CLAY}, {first.Soil, second.Soil})
            pickIn(1, "SprinklerType", sprinkler, names.GetSprinklerString(ETCalc.ETCalc.eSprinklerType.DRIP), MouseButtons.Left)
            Assert.Equal({ETCalc.ETCalc.eSprinklerType.ROTOR, ETCalc.ETCalc.eSprinklerType.DRIP}, {first.SprinklerType, second.SprinklerType})
            pickIn(1, "CycleSoakMode", mode, names.GetCycleSoakString(SharedLib.CycleSoakMode.Auto), MouseButtons.Left)
            Assert.Equal({SharedLib.CycleSoakMode.Manual, SharedLib.CycleSoakMode.Auto}, {first.CycleSoadMode, second.CycleSoadMode})
            ' The mode list must go on showing the picked item after the commit.
            Assert.Equal(names.GetCycleSoakString(SharedLib.CycleSoakMode.Auto), mode.SelectedItem)
            ' Maturity is opened by a right click on row 0, so only the first station changes.
            pickIn(0, "Maturity", maturity, names.GetMaturiyTypeString(ETCalc.ETCalc.eMaturity.NEW_PLANT), MouseButtons.Right)
            Assert.Equal({ETCalc.ETCalc.eMaturity.NEW_PLANT, ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT}, {first.Maturity, second.Maturity})
            ' a right-click sprinkler pick takes the type's precipitation and efficiency, as a double-click one does
            pickIn(0, "SprinklerType", sprinkler, names.GetSprinklerString(ETCalc.ETCalc.eSprinklerType.DRIP), MouseButtons.Right)
            ' A right-click pick of drip on the first station must give it the same precipitation
            ' rate and efficiency that the second station took from its double-click drip pick.
            Assert.Equal({second.PrecipRate, second.Efficiency}, {first.PrecipRate, first.Efficiency})
            Assert.Equal(ETCalc.ETCalc.eSprinklerType.DRIP, first.SprinklerType)
        End Using
    End Sub

    <Fact>
    Public Sub OverviewReportListsNonWaterWindowsOnlyWhenTheirFilterIsOn()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 1)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        ' Built as a load from the database builds it, so no change is flagged.
        SharedLib.LoadStatusManager.IsLoading = True
        ' The loading flag is reset in Finally, because it is shared static state and must not
        ' stay on for later code if building the program throws.
        Try
            Dim prog As New IMSCore.CoreFramework.ACCProgram(ctlr, 1)
            ' The window runs from 6:00 to 8:00 today, which lies inside the report's range of
            ' three days before to three days after today.
            prog.NonWaterWindowACC = New NonWaterWindowACC With {.Program = prog, .InUse = True, .ReferenceDate = Today, _
                .StartTime = Today.AddHours(6), .EndTime = Today.AddHours(8), .Note = "mowing"}
            ctlr.ProgramsList.Add(prog)
        Finally
            SharedLib.LoadStatusManager.IsLoading = False
        End Try

        Using overview As New RenvaVio.ctlOverviewCalendar
            overview.IsReport = True
            overview.System_IMMS = sys
            ' The nodes are the system, its site and the site's first controller, so the report
            ' covers that one controller.
            Find(Of TreeView)(overview, "tvwOverview").Nodes(0).Nodes(0).Nodes(0).Checked = True
            Find(Of DateTimePicker)(overview, "dtpEnddate").Value = Today.AddDays(3)
            Find(Of DateTimePicker)(overview, "dtpStartDate").Value = Today.AddDays(-3)
            Dim report As ListView = Find(Of ListView)(overview, "lvwReport")

            overview.Filters = New IMSCore.OverviewFilters With {.WaterFilter = False, .AlarmFilter = False, .NotesFilter = False, .NonWaterWindowFilter = True}
            overview.DisplayReport()
            ' With only the non-water window filter on, the report lists exactly the one window.
            Assert.Equal(1, report.Items.Count)

            overview.Filters.NonWaterWindowFilter = False
            overview.DisplayReport()
            ' With the filter off the list is empty again, so DisplayReport rebuilds the list
            ' rather than adding to it.
            Assert.Equal(0, report.Items.Count)
        End Using
    End Sub

    ' A conventional controller on its own site in a system of the unit, with one station of the
    ' flow setting and flow, which program A waters for an hour each day from 6:00.
    Private Shared Function BuildConventionalSystemWateringAnHour(ByVal unit As FlowUnit_e, ByVal setting As WaterFlowSetting_e, ByVal flow As Single) As IMMSSystem
        Dim sys As New IMMSSystem With {.WaterFlowUnit = unit, .SystemName = "Sys", .SystemSites = New Sites}
        Dim site As New SiteConventional With {.System = sys, .SiteControllers = New Controllers, .SiteName = "South"}
        sys.SystemSites.Add(site)
        Dim ctlr As New BController(ControllerType_e.ICC_Controller) With {.Site = site, .StationList = New Stations, .ProgramsList = New Programs, .ControllerName = "C1"}
        site.SiteControllers.Add(ctlr)
        ' CreateEmptyPrograms fills the program list, and its first entry is the program watered
        ' here.
        ctlr.CreateEmptyPrograms(sys)
        ctlr.ControllerMode = ControllerMode_e.ES_SCHEDULES_MODE
        ' A season adjust of 100 runs each runtime at its full length, so the hour stays an hour.
        ctlr.SeasonAdjust = 100
        Dim sta As New Station With {.Controller = ctlr, .LocalID = 1, .Name = "S1", .WaterFlowSetting = setting, .WaterFlow = flow}
        ctlr.StationList.Add(sta)
        Dim prog As ProgramBase = ctlr.ProgramsList(0)
        ' The runtime of 60 stands for an hour here, while the ACC program below uses 3600 for the
        ' same hour.
        prog.AddRuntime(New RuntimeBase(1, 60, prog, sta))
        prog.ProgramStartTimes(0).StartTime = "6:00 AM"
        prog.ProgramSchedule.SchedMode = ScheduleMode.weekday_sm
        ' Every weekday is on, so the first run from tomorrow onward falls tomorrow whatever day
        ' the test runs.
        prog.ProgramSchedule.dayOfWeek = {True, True, True, True, True, True, True}
        Return sys
    End Function

    ' The estimated flow the overview report shows for the first run from tomorrow on, the system's
    ' first controller ticked.
    Private Shared Function OverviewReportsEstimatedFlow(ByVal sys As IMMSSystem) As String
        Using overview As New RenvaVio.ctlOverviewCalendar
            overview.IsReport = True
            overview.System_IMMS = sys
            Find(Of TreeView)(overview, "tvwOverview").Nodes(0).Nodes(0).Nodes(0).Checked = True
            Find(Of DateTimePicker)(overview, "dtpEnddate").Value = Today.AddDays(3)
            ' The range starts tomorrow, so the first row is the same run whatever the time of
            ' day, rather than depending on whether today's 6:00 has already passed.
            Find(Of DateTimePicker)(overview, "dtpStartDate").Value = Today.AddDays(1)
            overview.Filters = New IMSCore.OverviewFilters With {.WaterFilter = True, .AlarmFilter = False, .NotesFilter = False, .NonWaterWindowFilter = False}
            overview.GenerateAndDisplay()
            ' The tenth column of the first row holds the estimated flow as a number followed by
            ' its unit's translated name.
            Return Find(Of ListView)(overview, "lvwReport").Items(0).SubItems(9).Text
        End Using
    End Function

    <Fact>
    Public Sub OverviewReportEstimatesAConventionalStationsHourAtItsGallonsPerHour()
        ' a conventional station keeps its flow in the unit it is set to: 120 gallons an hour
        Dim sys As IMMSSystem = BuildConventionalSystemWateringAnHour(FlowUnit_e.Gallons, WaterFlowSetting_e.GPH, 120)
        ' The expected unit name is fetched through the same translation lookup the screen uses,
        ' so it matches whether or not the table is loaded.
        Assert.Equal("120 " & GenericCommManager.I18n.GetString("EMUD_GALLONS_140"), OverviewReportsEstimatedFlow(sys))
    End Sub

    <Fact>
    Public Sub OverviewReportEstimatesAConventionalStationsHourAtItsCubicMetresPerHour()
        ' 2 m3 an hour for an hour
        Dim sys As IMMSSystem = BuildConventionalSystemWateringAnHour(FlowUnit_e.CubicMeters, WaterFlowSetting_e.M3PH, 2)
        ' 2 m3 an hour for one hour is shown as 2, with the cubic metre unit.
        Assert.Equal("2 " & GenericCommManager.I18n.GetString("CTLA_CUBICME_1214"), OverviewReportsEstimatedFlow(sys))
    End Sub

    <Fact>
    Public Sub OverviewReportEstimatesAnACCStationsHourInCubicMetres()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.CubicMeters, 1)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        ' an ACC station keeps its flow in gpm: 10 gpm is 2.27 m3 an hour
        Dim sta As New StationACC With {.Controller = ctlr, .LocalID = 1, .StationID = 7, .Name = "S1", .WaterFlowSetting = WaterFlowSetting_e.M3PH, .WaterFlow = 10}
        ctlr.StationList.Add(sta)
        Dim prog As New IMSCore.CoreFramework.ACCProgram(ctlr, 1)
        ctlr.ProgramsList.Add(prog)
        ' 3600 is one hour: 10 gpm x 60 min = 600 gallons, which is 2.27 m3 and is shown to one
        ' decimal as 2.3.
        prog.AddRuntime(New RuntimeBase(1, 3600, prog, sta))
        ' The ACC program is built with no start times, so its 6:00 start is added here, whereas
        ' the conventional programs already had a first start time to set.
        prog.ProgramStartTimes.Add(New StartTimeIMMS With {.ParentProgram = prog, .LocalID = 1, .ID = 1, .StartTime = "6:00 AM"})
        prog.ProgramSchedule.SchedMode = ScheduleMode.weekday_sm
        prog.ProgramSchedule.dayOfWeek = {True, True, True, True, True, True, True}
        Assert.Equal("2.3 " & GenericCommManager.I18n.GetString("CTLA_CUBICME_1214"), OverviewReportsEstimatedFlow(sys))
    End Sub

    <Fact>
    Public Sub DayListEstimatesAConventionalStationsHourAtItsGallonsPerHour()
        Dim sys As IMMSSystem = BuildConventionalSystemWateringAnHour(FlowUnit_e.Gallons, WaterFlowSetting_e.GPH, 120)
        Dim ctlr As ControllerBase = sys.SystemSites(0).SiteControllers(0)
        Dim day As Date = Today.AddDays(1)
        ' the list a click on the day's irrigation opens, after the day's analysis
        Dim mgr As New IMSCore.AnalysisManager(sys, Nothing)
        ' The analysis covers only tomorrow and only this controller, so the first day's bands
        ' hold its single run.
        mgr.RunAnalysisForSelectedControllers(day, day, EmulationOptions_e.WateringWindow, New ArrayList From {ctlr})
        Using list As New RenvaVio.frmDisplayList(mgr, day)
            list.DataSource = ctlr.Emulator.BandCollectionsByDay(0)
            list.Show()
            ' The eighth column of the list's first line shows the run's volume: 120 gallons an
            ' hour for an hour is 120, with no unit.
            Assert.Equal("120", Find(Of ListView)(list, "lvwInformation").Items(0).SubItems(7).Text)
        End Using
    End Sub

    <Fact>
    Public Sub DayListCountsOnlyTheEventsItListsForItsDay()
        Dim sys As IMMSSystem = BuildConventionalSystemWateringAnHour(FlowUnit_e.Gallons, WaterFlowSetting_e.GPH, 120)
        Dim ctlr As ControllerBase = sys.SystemSites(0).SiteControllers(0)
        Dim day As Date = Today.AddDays(1)
        ' two days' runs, the list opened for the first day
        Dim mgr As New IMSCore.AnalysisManager(sys, Nothing)
        ' The analysis spans tomorrow and the day after, and both days' bands are merged into one
        ' list, so the data source holds two runs.
        mgr.RunAnalysisForSelectedControllers(day, day.AddDays(1), EmulationOptions_e.WateringWindow, New ArrayList From {ctlr})
        Dim bands As New StartTimeProgramBands
        For Each band As StartTimeProgramBand In ctlr.Emulator.BandCollectionsByDay(0)
            bands.Add(band)
        Next
        For Each band As StartTimeProgramBand In ctlr.Emulator.BandCollectionsByDay(1)
            bands.Add(band)
        Next
        Using list As New RenvaVio.frmDisplayList(mgr, day)
            list.DataSource = bands
            list.Show()
            Assert.Equal(1, Find(Of ListView)(list, "lvwInformation").Items.Count)
            ' Only tomorrow's run is listed, and the event count label must match the listed line
            ' rather than the two runs in the source.
            Assert.Equal("1", Find(Of Label)(list, "lblIrrEventCount").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ListSortedOnADateColumnSortsAsDatesAndRanksABlankCellTheSameWayRoundEitherWay()
        ' The comparer type is not public, so it is fetched by name from the screen's assembly and
        ' created through its parameterless constructor. An unknown name makes GetType return
        ' Nothing, and CreateInstance then throws.
        Dim sorter As IComparer = CType(Activator.CreateInstance(GetType(RenvaVio.ctlOverviewCalendar).Assembly.GetType("RenvaVio.ListViewItemComparer")), IComparer)
        ' CallByName sets the properties late-bound, because the type cannot be named at compile
        ' time.
        CallByName(sorter, "ObjectIsDate", CallType.Let, True)
        Dim blank As New ListViewItem(""), dated As New ListViewItem("2024-01-05")
        For Each order As SortOrder In New SortOrder() {SortOrder.Ascending, SortOrder.Descending}
            CallByName(sorter, "SortOrder", CallType.Let, order)
            ' A blank cell must never compare equal to a date.
            Assert.NotEqual(0, sorter.Compare(blank, dated))
            ' Swapping the operands must flip the sign, so a blank ranks on the same side
            ' whichever pair order the sort uses, in both ascending and descending order.
            Assert.Equal(-Math.Sign(sorter.Compare(dated, blank)), Math.Sign(sorter.Compare(blank, dated)))
        Next
        ' the overview report's Start Time column, whatever its caption reads, sorts as times: clicked twice, ascending
        Using host As New Form, overview As New RenvaVio.ctlOverviewCalendar
            overview.IsReport = True
            host.Controls.Add(overview)
            host.Show()
            Dim report As ListView = Find(Of ListView)(overview, "lvwReport")
            ' The two times are added in this order on purpose: as text, 10:20 AM sorts before
            ' 9:00 AM because 1 comes before 9. Only a sort by time puts 9:00 AM first.
            For Each time As String In {"10:20 AM", "9:00 AM"}
                report.Items.Add(New ListViewItem({"Site", "C1", "1", "1/5/2024", time, "", "", "", "", ""}))
            Next
            Dim click As Reflection.MethodInfo = GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' OnColumnClick is protected and is invoked to raise the header click for the fifth
            ' column; two clicks leave that column sorted ascending.
            click.Invoke(report, {New ColumnClickEventArgs(4)})
            click.Invoke(report, {New ColumnClickEventArgs(4)})
            Assert.Equal("9:00 AM", report.Items(0).SubItems(4).Text)
        End Using
    End Sub

    <Fact>
    Public Sub OverviewTickingTheSystemTicksItsSitesAndControllers()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 2)
        Using overview As New RenvaVio.ctlOverviewCalendar
            overview.System_IMMS = sys
            Dim tree As TreeView = Find(Of TreeView)(overview, "tvwOverview")
            ' Ticking the system's node must tick its site and, through the site, the second
            ' controller as well.
            tree.Nodes(0).Checked = True
            Assert.True(tree.Nodes(0).Nodes(0).Checked)
            Assert.True(tree.Nodes(0).Nodes(0).Nodes(1).Checked)
        End Using
    End Sub

    <Fact>
    Public Sub OverviewTreeOfASystemLoadedAfterNoneIsDrawn()
        Using host As New Form, overview As New RenvaVio.ctlOverviewCalendar
            ' no system yet, as the main form's designer sets it
            overview.System_IMMS = Nothing
            host.Controls.Add(overview)
            host.Show()
            ' The system arrives only after the control is shown, and the tree must still draw its
            ' top node where it can be seen.
            overview.System_IMMS = BuildAccSystem(FlowUnit_e.Gallons, 1)
            Assert.True(Find(Of TreeView)(overview, "tvwOverview").Nodes(0).IsVisible)
        End Using
    End Sub

    <Fact>
    Public Sub FlowAnalysisChartTableHoldsTotalFlow()
        ' the type the analysis screen's Flow choice sets (ctlAnalysis.optEvalType)
        Dim dt As DataTable = New RenvaVio.AnalysisChartDataSource().CreateDataTable(AnalysisType_e.FLOW_TOTALS)
        ' The flow totals table must have exactly these two columns, in this order.
        Assert.Equal({"TotalFlow", "DateValue"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
    End Sub

    <Fact>
    Public Sub AnalysisHistoryInCubicMetresIsTheVolumeOfEachRun()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.CubicMeters, 1)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        ctlr.StationList.Add(New StationACC With {.Controller = ctlr, .LocalID = 1, .StationID = 7, .Name = "S1"})
        ' history rows as a past day's read gives them (LocalID holds the controller's ID)
        Dim dt As New DataTable
        ' The integer columns come first, in the order the row values are given below.
        For Each c As String In New String() {"HistID", "LocalID", "ProgramLocalID", "StationID", "Duration", "WaterFlowSetting", "SSGID"}
            dt.Columns.Add(c, GetType(Integer))
        Next
        dt.Columns.Add("WaterFlow", GetType(Single))
        dt.Columns.Add("StartTime", GetType(Date))
        dt.Columns.Add("EventDate", GetType(Date))
        For Each c As String In New String() {"SiteName", "ControllerName", "StationName", "ProgramName", "SafeName"}
            dt.Columns.Add(c, GetType(String))
        Next
        ' AccumulateTotalFlow is found by reflection. Its third argument is passed by reference,
        ' and Invoke copies the updated total back into the args array, which is where the result
        ' is read.
        Dim accumulate As Reflection.MethodInfo = GetType(RenvaVio.AnalysisChartDataSource).GetMethod("AccumulateTotalFlow", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' half an hour at 10 gpm on the ACC station: 300 gallons; an hour at 2 m3/h of a controller
        ' no longer in the system: 2 m3
        For Each run As Object() In New Object()() {New Object() {1, 1800, 10.0F, 1.1F}, New Object() {99, 3600, 2.0F, 2.0F}}
            ' The values follow the column order. Station 7 matches the ACC station's StationID,
            ' and the start time is 6:00 yesterday.
            Dim row As DataRow = dt.Rows.Add(1, run(0), 1, 7, run(1), 0, -1, run(2), Today.AddDays(-1).AddHours(6), Today.AddDays(-1), "North", "C", "S1", "A", "A")
            ' The total starts at 0 for each run, so each assertion checks a single run's volume.
            Dim args As Object() = {row, New IMSCore.AnalysisManager(sys), 0.0F, 0}
            accumulate.Invoke(New RenvaVio.AnalysisChartDataSource, args)
            Assert.Equal(CSng(run(3)), CSng(args(2)))
        Next
    End Sub

    <Fact>
    Public Sub AnalysisOfAConventionalStationsHourAtItsGallonsPerHourIsItsVolume()
        Dim sys As IMMSSystem = BuildConventionalSystemWateringAnHour(FlowUnit_e.Gallons, WaterFlowSetting_e.GPH, 120)
        Dim ctlr As ControllerBase = sys.SystemSites(0).SiteControllers(0)
        Dim day As Date = Today.AddDays(1)
        Dim mgr As New IMSCore.AnalysisManager(sys, Nothing)
        mgr.RunAnalysisForSelectedControllers(day, day, EmulationOptions_e.WateringWindow, New ArrayList From {ctlr})
        ' The first sub-event of the first band of the first day is the station's single hour of
        ' watering.
        Dim run As ControllerEmulation.EMUSubEvent = CType(ctlr.Emulator.BandCollectionsByDay(0)(0), StartTimeProgramBand).SubEvents(0)
        Dim calculate As Reflection.MethodInfo = GetType(RenvaVio.AnalysisChartDataSource).GetMethod("CalculateWaterFlow", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' an hour at 120 gallons an hour: 120 gallons
        Assert.Equal(120.0F, CSng(calculate.Invoke(New RenvaVio.AnalysisChartDataSource, {run, FlowUnit_e.Gallons})))
    End Sub

    ' The tool bars the toolbar stand-in draws inside a control.
    Private Shared Function Bars(ByVal c As Control) As IEnumerable(Of ToolStrip)
        ' Collects the ToolStrips directly under c and then recurses into every child control, so
        ' bars nested at any depth are found.
        Return c.Controls.OfType(Of ToolStrip).Concat(c.Controls.Cast(Of Control).SelectMany(Function(x) Bars(x)))
    End Function

    <Fact>
    Public Sub PlantsToolOfTheETTabEditsTheSystemsPlants()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 1)
        AddTurf(sys)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        ' The count starts at -1, so if the plant editor never opens the count stays -1 and fails
        ' the check for one row.
        Dim rows As Integer = -1
        ' reads the plant editor's grid as it opens, then closes it as the user would
        Dim t As Timer = EachOpenForm(Sub(f)
                                          If TypeOf f Is RenvaVio.frmEditPlantTypes Then
                                              rows = Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "grdPlants").Rows.Count
                                              f.Close()
                                          End If
                                      End Sub)
        Using screen As New RenvaVio.ctlETSettings
            screen.Controller = ctlr
            ' The Plants item is found among every bar of the ET values panel by its tag's Key,
            ' read late-bound. First throws if no item carries that key.
            Dim plantsTool As ToolStripItem = Bars(Find(Of Control)(screen, "CtlETandRainValues1")).SelectMany(Function(b) b.Items.Cast(Of ToolStripItem)) _
                .First(Function(i) i.Tag IsNot Nothing AndAlso CStr(CallByName(i.Tag, "Key", CallType.Get)) = "Plants")
            t.Start()
            plantsTool.PerformClick()
            t.Stop()
        End Using
        Assert.Equal(1, rows)
    End Sub

    <Fact>
    Public Sub StationSettingsAddsTheSelectedStationsToTheGroupClickedInTheGrid()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 1)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        For i As Integer = 1 To 3
            ctlr.SSGList.Add(New SSG With {.Controller = ctlr, .LocalID = i, .SSGID = i, .Name = "G" & i})
            ctlr.StationList.Add(New StationACC With {.Controller = ctlr, .LocalID = i, .StationID = i, .Name = "S" & i})
        Next
        ' a message box the screen puts up (an error, or no group selected) is closed, so that it fails the test
        Dim t As Timer = EachOpenForm(Sub(f)
                                          ' Setting DialogResult on a modal form closes it, so a
                                          ' message box cannot block the click.
                                          If f.Modal Then f.DialogResult = DialogResult.OK
                                      End Sub)
        Using host As New Form, screen As New RenvaVio.ctlStationSettings
            host.Controls.Add(screen)
            host.Show()
            t.Start()
            screen.Controller = ctlr
            screen.Populate()
            ' the group of the row the user clicks takes the station picked from the list
            screen.grdSSGs.Rows(1).Activate()
            Dim stations As ListView = Find(Of ListView)(screen, "lvwStations")
            ' The selection is cleared first so that the third station, S3, is the only one
            ' selected.
            stations.SelectedItems.Clear()
            stations.Items(2).Selected = True
            Find(Of Button)(screen, "btnAddStation").PerformClick()
            t.Stop()
            ' G2 must hold exactly the one station, and it must be S3 itself.
            Assert.Equal(1, ctlr.SSGList(1).Count)
            Assert.Same(ctlr.StationList(2), ctlr.SSGList(1).Item(0))
        End Using
    End Sub

    <Fact>
    Public Sub StationSettingsFlowLimitEditedAfterAGroupCellChangesTheEditedRowsStation()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 1)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        For i As Integer = 1 To 3
            ctlr.SSGList.Add(New SSG With {.Controller = ctlr, .LocalID = i, .SSGID = i, .Name = "G" & i})
            ctlr.StationList.Add(New StationACC With {.Controller = ctlr, .LocalID = i, .StationID = i, .Name = "S" & i, .FlowLimitPercentage = 120})
        Next
        ' The flow limit column is edited as an administrator. The previous user type is restored
        ' afterwards.
        AsAdministrator(Sub()
                            Using host As New Form, screen As RenvaVio.ctlStationSettings = ShownStationSettings(host, ctlr)
                                ' the user edits the second group's name, then the third station's flow limit
                                EditCell(screen.grdSSGs, 1, "Name")
                                ' The group name edit is closed before the station grid is edited,
                                ' so an editor left from the group grid could point at the wrong
                                ' row.
                                screen.grdSSGs.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                                EditCell(screen.gridStations, 2, "FlowLimit")
                                ' The visible spin box is the one opened for the edited cell, and
                                ' Single throws if no spin box or more than one is showing.
                                Dim limit As NumericUpDown = screen.gridStations.Controls.OfType(Of NumericUpDown).Single(Function(c) c.Visible)
                                limit.Value = 150
                                ' The third station takes 150, and the second station keeps its
                                ' 120.
                                Assert.Equal(150, CType(ctlr.StationList(2), StationACC).FlowLimitPercentage)
                                Assert.Equal(120, CType(ctlr.StationList(1), StationACC).FlowLimitPercentage)
                            End Using
                        End Sub)
    End Sub

    ' An ACC decoder controller with two stations on manual cycle and soak, 10 minutes each.
    Private Shared Function DecoderWithTwoManualStations() As ACCController
        ' The controller is switched to the decoder type after the system is built, so that its
        ' stations show cycle and soak cells.
        Dim ctlr As ACCController = CType(BuildAccSystem(FlowUnit_e.Gallons, 1).SystemSites(0).SiteControllers(0), ACCController)
        ctlr.ControllerType = ControllerType_e.ACCDecoder
        For i As Integer = 1 To 2
            ctlr.StationList.Add(New StationACC With {.Controller = ctlr, .LocalID = i, .StationID = i, .Name = "S" & i, _
                .CycleSoadMode = SharedLib.CycleSoakMode.Manual, .CycleTime = 10, .SoakTime = 10})
        Next
        Return ctlr
    End Function

    ' The station settings screen of the controller, shown on the host form.
    Private Shared Function ShownStationSettings(ByVal host As Form, ByVal ctlr As ControllerBase) As RenvaVio.ctlStationSettings
        ' The host is shown before the controller is assigned and Populate runs, so the grids are
        ' built on handled controls.
        Dim screen As New RenvaVio.ctlStationSettings
        host.Controls.Add(screen)
        host.Show()
        screen.Controller = ctlr
        screen.Populate()
        Return screen
    End Function

    ' A key released in the cycle/soak editor's time box.
    Private Shared Sub KeyUp(ByVal editor As RenvaVio.ctlCycleSoakEditor, ByVal key As Keys)
        ' The handler is not public and is invoked with the editor as its sender, as the time
        ' box's own KeyUp would call it.
        editor.GetType().GetMethod("txtTime_Keyup", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Invoke(editor, New Object() {editor, New KeyEventArgs(key)})
    End Sub

    ' The user opens a cell of one of the screen's grids for editing.
    Private Shared Sub EditCell(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal row As Integer, ByVal column As String)
        ' Activating the cell first makes EnterEditMode open that cell and not whichever cell was
        ' active before.
        grid.Rows(row).Cells(column).Activate()
        grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
    End Sub

    ' Runs the body as an administrator, who edits the flow columns, and restores the user type.
    Private Shared Sub AsAdministrator(ByVal body As Action)
        ' The user type is shared static state, so the Finally restores it even if the body
        ' throws, and later tests then run as the user they expect.
        Dim userType As GenericCommManager.EnumUserType = GenericCommManager.ApplicationFeaturesManager.UserType
        GenericCommManager.ApplicationFeaturesManager.UserType = GenericCommManager.EnumUserType.eAdminUser
        Try
            body()
        Finally
            GenericCommManager.ApplicationFeaturesManager.UserType = userType
        End Try
    End Sub

    ' An ACC controller with two groups, G1 and G2, in the given cycle/soak mode.
    Private Shared Function AccControllerWithTwoGroups(ByVal mode As SharedLib.CycleSoakMode) As ACCController
        Dim ctlr As ACCController = CType(BuildAccSystem(FlowUnit_e.Gallons, 1).SystemSites(0).SiteControllers(0), ACCController)
        For i As Integer = 1 To 2
            ' The groups get SSGIDs 1 and 2 and a cycle time of 10, in the mode given.
            ctlr.SSGList.Add(New SSG With {.Controller = ctlr, .SSGID = i, .Name = "G" & i, .CycleSoadMode = mode, .CycleTime = 10})
        Next
        Return ctlr
    End Function

    <Fact>
    Public Sub StationSettingsSoakEditedAfterACycleOnAnotherRowChangesTheEditedRowsStation()
        Dim ctlr As ACCController = DecoderWithTwoManualStations()
        Using host As New Form, screen As RenvaVio.ctlStationSettings = ShownStationSettings(host, ctlr)
            ' the user opens the first station's cycle, then the second station's soak, and steps it up
            For Each cell As String() In {({"0", "Cycle"}), ({"1", "Soak"})}
                EditCell(screen.gridStations, CInt(cell(0)), cell(1))
            Next
            ' The grid hosts a single cycle/soak editor, and Single throws if there are none or
            ' several.
            Dim editor As RenvaVio.ctlCycleSoakEditor = screen.gridStations.Controls.OfType(Of RenvaVio.ctlCycleSoakEditor).Single()
            KeyUp(editor, Keys.Up)
            ' Up steps the edited value by one minute, so the second station's soak goes from 10
            ' to 11 and the first station's stays at 10.
            Assert.Equal({10, 11}, ctlr.StationList.Cast(Of Station).Select(Function(s) CInt(s.SoakTime)))
        End Using
    End Sub

    <Fact>
    Public Sub StationSettingsGroupCycleEditedOnTheSecondRowChangesTheSecondGroup()
        Dim ctlr As ACCController = AccControllerWithTwoGroups(SharedLib.CycleSoakMode.Manual)
        Using host As New Form, screen As RenvaVio.ctlStationSettings = ShownStationSettings(host, ctlr)
            ' the user opens the second group's cycle and steps it up
            EditCell(screen.grdSSGs, 1, "Cycle")
            Dim editor As RenvaVio.ctlCycleSoakEditor = screen.grdSSGs.Controls.OfType(Of RenvaVio.ctlCycleSoakEditor).Single()
            KeyUp(editor, Keys.Up)
            ' Only the second group's cycle moves, from 10 to 11.
            Assert.Equal({10, 11}, ctlr.SSGList.Cast(Of SSG).Select(Function(g) CInt(g.CycleTime)))
        End Using
    End Sub

    <Fact>
    Public Sub StationSettingsGroupModeChosenInTheGridChangesThatGroup()
        Dim ctlr As ACCController = AccControllerWithTwoGroups(SharedLib.CycleSoakMode.Auto)
        Using host As New Form, screen As RenvaVio.ctlStationSettings = ShownStationSettings(host, ctlr)
            ' the user picks Manual in the second group's mode cell
            EditCell(screen.grdSSGs, 1, "CycleSoakMode")
            ' The translated Manual text is typed into the editing control of the grid's hosted
            ' list. EditingControl is Nothing unless the cell is in edit mode, so EditCell must
            ' have opened it.
            screen.grdSSGs.Controls.OfType(Of DataGridView).Single().EditingControl.Text = GenericCommManager.I18n.GetString("CTLS_MANUAL_1661")
            ' Leaving edit mode commits the typed mode to the second group only.
            screen.grdSSGs.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
            Assert.Equal({SharedLib.CycleSoakMode.Auto, SharedLib.CycleSoakMode.Manual}, ctlr.SSGList.Cast(Of SSG).Select(Function(g) g.CycleSoadMode).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub StationSettingsCycleOpenedByARightClickChangesTheClickedRowsStation()
        Dim ctlr As ACCController = DecoderWithTwoManualStations()
        Using host As New Form, screen As RenvaVio.ctlStationSettings = ShownStationSettings(host, ctlr)
            ' the user opens the first station's cycle, then right-clicks the second station's cycle and steps it up
            EditCell(screen.gridStations, 0, "Cycle")
            ' The first station's cycle is closed again before the right click, so the editor is
            ' left bound to row 0 when the click arrives.
            screen.gridStations.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
            screen.gridStations.Rows(1).Cells("Cycle").Activate()
            screen.gridStations.Rows(1).Cells("Cycle").Selected = True
            screen.GetType().GetMethod("gridStations_MouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                .Invoke(screen, New Object() {screen.gridStations, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)})
            Dim editor As RenvaVio.ctlCycleSoakEditor = screen.gridStations.Controls.OfType(Of RenvaVio.ctlCycleSoakEditor).Single()
            Assert.True(editor.Visible)
            KeyUp(editor, Keys.Up)
            ' The step lands on the clicked second row, so cycles read 10 and 11.
            Assert.Equal({10, 11}, ctlr.StationList.Cast(Of Station).Select(Function(s) CInt(s.CycleTime)))
        End Using
    End Sub

    <Fact>
    Public Sub StationSettingsCycleTypedAfterADoubleClickChangesThatRowsStation()
        Dim ctlr As ACCController = DecoderWithTwoManualStations()
        Using host As New Form, screen As RenvaVio.ctlStationSettings = ShownStationSettings(host, ctlr)
            ' the user double-clicks the second station's cycle, types 0:20 and presses Enter
            screen.gridStations.Rows(1).Cells("Cycle").Activate()
            screen.gridStations.Rows(1).Cells("Cycle").Selected = True
            screen.GetType().GetMethod("gridStations_DoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                .Invoke(screen, New Object() {screen.gridStations, EventArgs.Empty})
            Dim editor As RenvaVio.ctlCycleSoakEditor = screen.gridStations.Controls.OfType(Of RenvaVio.ctlCycleSoakEditor).Single()
            editor.Text = "0:20"
            editor.GetType().GetMethod("txtTime_KeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                .Invoke(editor, New Object() {editor, New KeyPressEventArgs("0"c)})
            KeyUp(editor, Keys.Enter)
            Assert.Equal({10, 20}, ctlr.StationList.Cast(Of Station).Select(Function(s) CInt(s.CycleTime)))
        End Using
    End Sub

    <Fact>
    Public Sub StationSettingsAlarmDelayEditorIsHiddenWhenTheUserMovesToAnotherCell()
        Dim ctlr As ACCController = DecoderWithTwoManualStations()
        AsAdministrator(Sub()
                            Using host As New Form, screen As RenvaVio.ctlStationSettings = ShownStationSettings(host, ctlr)
                                ' the user opens the first station's alarm delay, then moves to the second station's name
                                EditCell(screen.gridStations, 0, "AlarmDelay")
                                ' Single with the Visible filter picks the delay editor opened for
                                ' the first station; other hidden delay editors are ignored.
                                Dim delay As RenvaVio.ctlMMHHSS = screen.gridStations.Controls.OfType(Of RenvaVio.ctlMMHHSS).Single(Function(c) c.Visible)
                                screen.gridStations.Rows(1).Cells("Name").Activate()
                                ' Activating another cell must hide the delay editor without
                                ' waiting for an explicit exit from edit mode.
                                Assert.False(delay.Visible)
                            End Using
                        End Sub)
    End Sub

    <Fact>
    Public Sub StationSettingsOfAControllerWithNoGroupsShowsItsStations()
        Dim sys As IMMSSystem = BuildAccSystem(FlowUnit_e.Gallons, 1)
        Dim ctlr As ACCController = CType(sys.SystemSites(0).SiteControllers(0), ACCController)
        For i As Integer = 1 To 3
            ctlr.StationList.Add(New StationACC With {.Controller = ctlr, .LocalID = i, .StationID = i, .Name = "S" & i})
        Next
        Using host As New Form, screen As New RenvaVio.ctlStationSettings
            host.Controls.Add(screen)
            host.Show()
            screen.Controller = ctlr
            screen.Populate()
            ' With no groups, the count box must still show all three stations.
            Assert.Equal("3", Find(Of TextBox)(screen, "txtStationCount").Text)
        End Using
    End Sub

    <Fact>
    Public Sub WaterDayScheduleNamesTheWeekdayOfADateWhereWeeksStartOnMonday()
        Dim before As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' In the German culture weeks start on Monday and dates are written day first, so a
        ' day-number or date-order slip would name the wrong day.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using frm As New RenvaVio.frmWaterdaySchedule
                ' 7 January 2024 is a Sunday
                Dim name As Object = frm.GetType().GetMethod("GetWeekdayFromDate", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                    .Invoke(frm, New Object() {New Date(2024, 1, 7).ToShortDateString()})
                ' The expected name is the current culture's name for Sunday, so the check holds
                ' in any language the culture uses.
                Assert.Equal(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetDayName(DayOfWeek.Sunday), name)
            End Using
        Finally
            ' The culture is set per thread, so it is restored in Finally for later code on this
            ' thread.
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

End Class
