' Fills an ET settings grid with one row per station, plus, in virtual mode on ACC controllers,
' one row per extra SSG, and sets up the editor controls hosted in that grid. Assigning Controller
' caches the site's plants, sets spinner limits for the site's flow unit and, on the ET settings
' screen, calls Populate. Populate hosts and configures the editors, fills the program and plant
' combos, and rebuilds _gridItems through the AddETSettingsItem overloads. Those overloads format
' each device's values and call SetDeficitPercentage; Populate then rebinds the grid and restores
' column widths, scroll position and active row. Committing a soil choice updates the controller's
' ET programs and repopulates, and the program helpers map between indices, names and the
' not-assigned text; Option Compare Text makes string = comparisons here case-insensitive.
Option Compare Text

Imports System.Data
Imports GenericCommManager
Imports IMSCore
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Collections.Generic

Partial Public Class ctlETSettings
    Inherits System.Windows.Forms.UserControl

#Region "Member Variables"
    ''' <summary>
    ''' Every method here catches its own exceptions and hands them to this handler with True.
    ''' </summary>
    Private _errorHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlETSettings")

    ''' <summary>
    ''' One ETSettingsItem per grid row, rebuilt from scratch on every Populate and bound to
    ''' grdETSettings.
    ''' </summary>
    Private _gridItems As New CoreFramework.ETSettingsItems
    ''' <summary>
    ''' Converts ETCalc and cycle/soak enum values to display strings for both the combo lists and
    ''' the grid cells, so a cell's text is built by the same conversion as the matching list entry.
    ''' </summary>
    Private _enumStrings As New CoreFramework.ETEnumStringConversion
    ''' <summary>
    ''' Set True at the end of each HostEditors run that completes, and reset in Populate's Finally;
    ''' while True, Populate moves the program and plant combos to their first entry.
    ''' </summary>
    Private _editorsJustAdded As Boolean
    ''' <summary>
    ''' True while Populate rebuilds the grid; the Finally block clears it even when an exception
    ''' occurs.
    ''' </summary>
    Private _populating As Boolean

    Private _sitePlants As CoreFramework.Plants

    ''' <summary>
    ''' Number of rows to build: the station-device count in virtual mode, otherwise the station
    ''' count.
    ''' </summary>
    Private _gridRowCount As Integer
    Private _stationCount As Integer
    ''' <summary>
    ''' False until a Populate finishes and again after each new Controller; while False, Populate
    ''' neither captures nor restores the scroll position, and HostEditors refills the drop-down
    ''' lists.
    ''' </summary>
    Private _populatedBefore As Boolean

    ''' <summary>
    ''' Column widths keyed by column Key; Populate reapplies any stored width to the matching
    ''' column after each rebind.
    ''' </summary>
    Private _columnWidths As New Hashtable

#End Region

#Region "Properties"

    ''' <summary>
    ''' Setting the controller resets editor limits and, only on the ET settings screen, rebuilds
    ''' the grid at once; on other screens the grid keeps its old rows until Populate is next
    ''' called.
    ''' </summary>
    Public Overloads Property Controller() As CoreFramework.ControllerBase
        Get
            Return _controller
        End Get
        Set(ByVal value As CoreFramework.ControllerBase)
            _controller = value

            Try
                If Not value Is Nothing Then
                    ' The site's plant list is cached in _sitePlants for filling the plant combo in
                    ' Populate.
                    _sitePlants = _controller.Site.System.PlantsObj
                    _plants = _sitePlants

                    ' The deficit and precipitation spinners allow up to 5 when the site uses
                    ' gallons, otherwise 5 inches converted to millimetres, the same conversion
                    ' AddETSettingsItem applies to displayed values.
                    If value.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
                        _nudDeficit.Maximum = 5
                        _nudPrecip.Maximum = 5
                    Else
                        _nudDeficit.Maximum = CType(5 * CoreFramework.ControllerBase.InchesToMillimeters(1), Decimal)
                        _nudPrecip.Maximum = CType(5 * CoreFramework.ControllerBase.InchesToMillimeters(1), Decimal)
                    End If
                End If

                ' The cycle/soak editor receives the controller even when it is Nothing.
                _cycleSoakEditor.Controller = value

                _populatedBefore = False

                ' Populate runs here only when the irrigation programs screen is showing its ET
                ' settings sub-screen.
                If ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.IrrigProgs AndAlso ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.ETSettings Then
                    Populate()
                End If

                ' The ET and rain values control gets the same controller last, whether or not
                ' Populate ran.
                CtlETandRainValues1.Controller = value

            Catch ex As Exception
                _errorHandler.HandleException(ex, True)
            End Try
        End Set
    End Property

#End Region

#Region "Private Methods"

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Adding Items to the Grid at Runtime
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	1/16/2006	Created  - SWMD-1652
    ''' </history>
    ''' --------------------------------------------------------------------------------
    Private Sub HostEditors()
        ' Called at the start of every Populate, so the spinner ranges below are reapplied and the
        ' combos restyled on each pass, while FillDropDownLists runs only while _populatedBefore
        ' is False.
        Try
            With Me.grdETSettings
                ' Each editor becomes a child control of the grid.
                .Controls.Add(_soilType) 'SWMD-1651
                .Controls.Add(_nudSlopePct)
                .Controls.Add(_sunType)
                .Controls.Add(_maturityType)
                .Controls.Add(_plantType)
                .Controls.Add(_sprinklerType)
                .Controls.Add(_ETProg)
                .Controls.Add(_nudDeficit)
                .Controls.Add(_nudPrecip)
                .Controls.Add(_nudETPct)

                .Controls.Add(_cycleSoakEditor)
                .Controls.Add(_nudEfficy)
                .Controls.Add(_cboCSMode)

                'Setting Nud ranges
                _nudDeficit.Minimum = 0
                _nudDeficit.Maximum = 1 'SWMD-2110: Changed the maximum value as 1
                ' Deficit: 0 to 1 in steps of 0.01, shown with three decimals to match the
                ' three-place rounding of the Deficit column.
                _nudDeficit.Increment = 0.01
                _nudDeficit.DecimalPlaces = 3
                ' Precipitation: 0 to 10 in steps of 0.01 with two decimals, matching the
                ' two-place rounding of the Precip column.
                _nudPrecip.Minimum = 0
                _nudPrecip.Maximum = 10
                _nudPrecip.Increment = 0.01
                _nudPrecip.DecimalPlaces = 2
                ' ET percentage: whole numbers from 10 to 150.
                _nudETPct.Minimum = 10
                _nudETPct.Maximum = 150
                _nudETPct.Increment = 1
                _nudETPct.DecimalPlaces = 0
                ' Efficiency: 0 to 1 in steps of 0.01.
                _nudEfficy.Minimum = 0
                _nudEfficy.Maximum = 1
                _nudEfficy.Increment = 0.01
                _nudEfficy.DecimalPlaces = 2
                ' Slope percentage: whole numbers from 0 to 50.
                _nudSlopePct.Minimum = 0
                _nudSlopePct.Maximum = 50
                _nudSlopePct.Increment = 1
                _nudSlopePct.DecimalPlaces = 0

                ' All hosted editors start hidden once added.
                _soilType.Visible = False
                _nudSlopePct.Visible = False
                _sunType.Visible = False
                _plantType.Visible = False
                _maturityType.Visible = False
                _sprinklerType.Visible = False
                _ETProg.Visible = False
                _nudDeficit.Visible = False
                _nudPrecip.Visible = False
                _nudETPct.Visible = False
                _nudEfficy.Visible = False
                _cboCSMode.Visible = False
                _cycleSoakEditor.Visible = False

                ' The lists are filled only after the editors are hidden and added to the grid, so
                ' the selections set there apply to the hosted controls. They are filled on the
                ' first Populate for a controller only: a later one runs while a choice is committed
                ' and must leave that choice in its list.
                If Not _populatedBefore Then FillDropDownLists() 'SWMD-1651

                ' Every ComboBox among the grid's children, not only those added above, is set to
                ' DropDownList, so the user can pick an existing entry but cannot type free text.
                For Each c As Control In grdETSettings.Controls
                    If TypeOf c Is ComboBox Then
                        CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList
                    End If
                Next

            End With
            ' Reached only when nothing above threw; Populate reads this flag to reset the program
            ' and plant selections.
            _editorsJustAdded = True
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Binds drop dowm of PlantType, Soil, Sun, Maturity and Sprinkler types to its corresponding values.
    ''' And Cycle/Soak mode to its corresponding strings from resource files. 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	1/16/2006	Created  - SWMD-1652
    '''     06-Feb-2006 Modified to remove the use of year comparision methods
    ''' </history>
    ''' --------------------------------------------------------------------------------
    Private Sub FillDropDownLists()
        ' Each list is cleared first, so repeated calls don't duplicate entries, then gets one
        ' entry per enum value in the order Enum.GetValues returns them, converted through
        ' _enumStrings.
        Try

            Dim CycleSoakdrpDwnVal As String
            Dim maturity As String
            Dim soil As String
            Dim sprinkler As String
            Dim sun As String

            _soilType.Items.Clear()

            For Each so As ETCalc.ETCalc.eSoilType In [Enum].GetValues(GetType(ETCalc.ETCalc.eSoilType))
                soil = _enumStrings.GetSoilTypeString(so)
                _soilType.Items.Add(soil)
            Next
            ' The first entry is the default selection for soil, and likewise for sun, maturity
            ' and sprinkler below.
            _soilType.SelectedIndex = 0 'SWMD-1651

            _sunType.Items.Clear()
            For Each su As ETCalc.ETCalc.eSunExposure In [Enum].GetValues(GetType(ETCalc.ETCalc.eSunExposure))
                sun = _enumStrings.GetSunTypeString(su)
                _sunType.Items.Add(sun)
            Next
            _sunType.SelectedIndex = 0 'SWMD-1651

            _maturityType.Items.Clear()
            For Each ma As ETCalc.ETCalc.eMaturity In [Enum].GetValues(GetType(ETCalc.ETCalc.eMaturity))
                maturity = _enumStrings.GetMaturiyTypeString(ma)
                _maturityType.Items.Add(maturity)
            Next
            _maturityType.SelectedIndex = 0 'SWMD-1651

            _sprinklerType.Items.Clear()
            For Each sp As ETCalc.ETCalc.eSprinklerType In [Enum].GetValues(GetType(ETCalc.ETCalc.eSprinklerType))
                sprinkler = _enumStrings.GetSprinklerString(sp)
                _sprinklerType.Items.Add(sprinkler)
            Next
            _sprinklerType.SelectedIndex = 0 'SWMD -1658

            _cboCSMode.Items.Clear()
            ' Index 1 is selected after this loop, so the cycle/soak enum must have at least two
            ' values or setting SelectedIndex throws and the method ends in the handler.
            For Each cs As ControllerEmulation.SharedLib.CycleSoakMode In [Enum].GetValues(GetType(ControllerEmulation.SharedLib.CycleSoakMode))
                CycleSoakdrpDwnVal = _enumStrings.GetCycleSoakString(cs)
                _cboCSMode.Items.Add(CycleSoakdrpDwnVal)
            Next

            'set the default value of Cycle/Soak mode
            _cboCSMode.SelectedIndex = 1 'Cycle/Soak Normal - SWMD-2017


        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub FillPlantList(ByVal plants As CoreFramework.Plants)
        ' The plant combo is cleared first, so a Nothing list leaves it empty; plants whose
        ' DataStatus is Deleted are skipped and the rest are added by Name in collection order.
        Try
            _plantType.Items.Clear()

            If plants Is Nothing Then Exit Sub

            For Each Plant As CoreFramework.Plant In plants
                If Plant.DataStatus <> ControllerEmulation.SharedLib.DataStatus_e.Deleted Then
                    _plantType.Items.Add(Plant.Name)
                End If
            Next
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub RefreshProgramComboBox()
        ' Rebuilds the program combo with the not-assigned text at index 0 and then each ET
        ' program's name from GetProgramName, in the same ProgramsList order that Populate uses.
        Try
            'clear
            _ETProg.Items.Clear()
            _ETProg.Items.Add(I18n.GetString("CTLC_NOTASSI_1297"))


            For Each progbase As CoreFramework.ProgramBase In _controller.ProgramsList
                If progbase.IsETProgram Then
                    _ETProg.Items.Add(GetProgramName(progbase))
                End If
            Next
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub


#End Region

#Region "Public methods"

    Public Sub Populate() 'SWMD-1651
        ' A call from another thread is re-issued on the control's UI thread through Invoke, which
        ' waits for that run; the Finally block then also runs on the calling thread.
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New PopulateDelegate(AddressOf Populate))
            Else
                ' Exit Sub still runs the Finally block, so _populatedBefore becomes True even
                ' when there is no controller.
                If _controller Is Nothing Then Exit Sub

                HostEditors()
                ' Set only after HostEditors has run, and held until the Finally block.
                _populating = True

                _ETProg.Items.Clear()
                ' Index 0 is the not-assigned text; ET programs follow in ProgramsList order,
                ' shown by LetterandName, the same text GetProgramText produces for a row's
                ' Program column.
                _ETProg.Items.Add(I18n.GetString("CTLC_NOTASSI_1297"))

                Dim progCount As Integer = 0
                For Each progbase As CoreFramework.ProgramBase In _controller.ProgramsList
                    If progbase.IsETProgram Then
                        _ETProg.Items.Add(progbase.LetterandName)
                        progCount += 1
                    End If
                Next

                ' The plant combo is filled from the list cached by the Controller setter, without
                ' deleted plants.
                FillPlantList(_sitePlants)

                ' Because HostEditors sets _editorsJustAdded on each completed run, the program
                ' and plant combos return to their first entry on every such Populate.
                If _editorsJustAdded = True Then
                    If _ETProg.Items.Count > 0 Then
                        _ETProg.SelectedIndex = 0
                    End If

                    If _plantType.Items.Count > 0 Then
                        _plantType.SelectedIndex = 0 'SWMD-1651
                    End If
                End If

                Dim firstRowIndex As Integer
                Dim activeRowIndex As Integer

                ' Before rebinding, the index of the first visible row and of the active row are
                ' remembered; either stays 0 when the grid has no such row.
                If _populatedBefore = True Then
                    If grdETSettings.ActiveRowScrollRegion.FirstRow IsNot Nothing Then
                        firstRowIndex = grdETSettings.ActiveRowScrollRegion.FirstRow.Index
                    End If

                    If grdETSettings.ActiveRow IsNot Nothing Then
                        activeRowIndex = grdETSettings.ActiveRow.Index
                    End If
                End If

                ' The grid is detached while _gridItems is cleared and refilled, and rebound only after
                ' every row has been added.
                grdETSettings.DataSource = Nothing 'clear datasource
                _gridItems.Clear()

                ' In virtual mode the row count comes from StationDevices, which can exceed
                ' StationList; otherwise it equals the station count and every index below maps to
                ' a station.
                If _controller.ControllerMode = ControllerEmulation.ControllerMode_e.Virtual Then
                    _gridRowCount = _controller.StationDevices.Count
                Else
                    _gridRowCount = _controller.StationList.Count
                End If

                ' _stationCount is the station count, the offset at which SSG indices begin.
                _stationCount = _controller.StationList.Count
                ' The station count is copied into the other station-count fields the class keeps.
                mNumStations = _stationCount
                _devicelistRowOffset = _stationCount
                _numStations = _stationCount
                _stationRowCount = _stationCount

                ' When StationDevices outnumbers StationList (virtual mode), indices past the last
                ' station map to SSGList(ind - _stationCount). Example: 10 stations and 14 devices gives ind
                ' 10..13, which reads SSGs 0..3. Only ACC and ACCDecoder controllers add rows
                ' for those indices.
                For ind As Integer = 0 To _gridRowCount - 1

                    If ind > _controller.StationList.Count - 1 Then
                        'get ssg object from its link list
                        Select Case _controller.ControllerType 'PAO.0
                            Case IMSCore.IMMSEnums.ControllerType_e.ACC, IMSCore.IMMSEnums.ControllerType_e.ACCDecoder
                                ' The controller is cast to ACCController to reach its SSG list;
                                ' other controller types add no row for these indices, so the grid
                                ' then has fewer rows than _gridRowCount.
                                Dim ssg As IMSCore.CoreFramework.SSG = CType(_controller, CoreFramework.ACCController).SSGList(ind - _stationCount)
                                AddETSettingsItem(ssg, _gridItems)
                        End Select
                    Else
                        'stationmodule or station if its single stationmodule controller
                        Dim station As CoreFramework.Station = _controller.StationList.Item(ind)
                        ' Stations fill indices 0 to StationList.Count - 1 in list order.
                        AddETSettingsItem(station, _gridItems)
                    End If
                Next

                ' The grid is bound once, after all rows have been added.
                grdETSettings.DataSource = _gridItems

                'SWMD-4480
                For i As Integer = 0 To Me.grdETSettings.DisplayLayout.Bands(0).Columns.Count - 1 'SWMD-42139, SWMD-42153
                    ' Widths are applied after binding and only to columns whose Key is stored in
                    ' _columnWidths; other columns keep their current width.
                    If _columnWidths.Count > 0 AndAlso _columnWidths.ContainsKey(Me.grdETSettings.DisplayLayout.Bands(0).Columns(i).Key) Then
                        Me.grdETSettings.DisplayLayout.Bands(0).Columns(i).Width = CInt(_columnWidths.Item(Me.grdETSettings.DisplayLayout.Bands(0).Columns(i).Key))
                    End If
                Next

                If _populatedBefore = True Then
                    ' Restoring is skipped when the first visible row lies below the active row,
                    ' e.g. first visible 12 with active row 5; equal indices, including both 0,
                    ' still restore.
                    If firstRowIndex > activeRowIndex Then Exit Sub

                    Try
                        ' Failures here, such as an index past the end of the rebuilt rows, are
                        ' swallowed so Populate still finishes normally.
                        Me.grdETSettings.DisplayLayout.RowScrollRegions(0).FirstRow = Me.grdETSettings.Rows(firstRowIndex)
                    Catch ex As Exception
                    End Try


                    ' The active row is restored only if the rebound grid already has an active
                    ' row.
                    If grdETSettings.ActiveRow IsNot Nothing Then
                        Try
                            Me.grdETSettings.ActiveRow = Me.grdETSettings.Rows(activeRowIndex)
                        Catch ex As Exception
                        End Try

                    End If
                End If
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        Finally
            ' _editorsJustAdded is set by HostEditors(), so only the first Populate after building the editors resets the
            ' program and plant lists to their first entry.
            _editorsJustAdded = False
            _populating = False
            ' _populatedBefore becomes True after the first pass, so later calls keep the user's scroll
            ' position and active row. The Controller setter clears it so a new controller starts
            ' at the top.
            _populatedBefore = True
        End Try
    End Sub

#End Region

#Region "ETSetting code"

    'PAO.0a
    Private Sub AddETSettingsItem(ByVal ssg As CoreFramework.SSG, ByRef etlist As CoreFramework.ETSettingsItems)
        ' Turns one SSG into a grid row: enum values become display strings, times become h:mm
        ' text, the plant is defaulted, and precipitation and deficit are scaled to the site's
        ' units before the deficit percentage is added and the item appended to etlist.
        Try

            Dim item As New CoreFramework.ETSettingsItem
            item.StationDevice = ssg
            item.Name = ssg.NumberAndName

            item.CycleSoakMode = _enumStrings.GetCycleSoakString(ssg.CycleSoadMode)

            Dim time As TimeSpan = TimeSpan.FromMinutes(CType(ssg.CycleTime, Double))
            ' Cycle and soak minutes are shown as hours and two-digit minutes, e.g. 95 minutes
            ' gives 1:35 and 5 minutes gives 0:05.
            item.Cycle = String.Format("{0:0}:{1:0#}", time.Hours, time.Minutes)

            Dim soaktime As TimeSpan = TimeSpan.FromMinutes(CType(ssg.SoakTime, Double))
            item.Soak = String.Format("{0:0}:{1:0#}", soaktime.Hours, soaktime.Minutes)

            ' An SSG with no plant or with PlantID 0 is given the site's first plant, written back
            ' to the SSG itself, so SetDeficitPercentage has a plant to read; the station overload
            ' prefers the full-ET plant instead.
            If Not ssg.Plant Is Nothing Then
                If ssg.Plant.PlantID = 0 Then ssg.Plant = _controller.Site.System.PlantsObj(0)
            Else
                ssg.Plant = _controller.Site.System.PlantsObj(0)
            End If

            item.PlantType = ssg.Plant.Name
            item.Maturity = _enumStrings.GetMaturiyTypeString(ssg.Maturity)
            item.SlopePct = CStr(ssg.SlopePct)
            item.Soil = _enumStrings.GetSoilTypeString(ssg.Soil)
            item.Sun = _enumStrings.GetSunTypeString(ssg.Sun)
            item.SprinklerType = _enumStrings.GetSprinklerString(ssg.SprinklerType)

            ' Precipitation and deficit are shown as stored under gallons and multiplied by
            ' InchesToMillimeters(1) for any other flow unit; precipitation is then rounded to two
            ' places and deficit to three, e.g. a deficit of 0.12345 under gallons shows as 0.123.
            Dim mm As Double = 1
            If Not Controller Is Nothing AndAlso Controller.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons Then
                mm = CoreFramework.ControllerBase.InchesToMillimeters(1)
            End If
            item.Precip = CStr(Math.Round(ssg.PrecipRate * mm, 2))
            item.Deficit = CStr(Math.Round(ssg.Deficit * mm, 3))

            ''overall mad improvement display
            SetDeficitPercentage(ssg, item)

            ' Program index 0 shows the not-assigned text; any other index shows that program's
            ' LetterandName.
            item.Program = GetProgramText(ssg.ProgramIndex)
            item.Pct = String.Format(ssg.PctETAdjustment, " ##%")

            item.Efficiency = CType(ssg.Efficiency, String)

            ' If any step above throws, the handler is called and no item is added, so this SSG
            ' gets no row.
            etlist.Add(item)
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub AddETSettingsItem(ByVal station As CoreFramework.Station, ByRef etlist As CoreFramework.ETSettingsItems)
        ' Builds a station's row the same way as the SSG overload; the two differ only in how a
        ' missing or zero-ID plant is replaced.
        Try

            Dim item As New CoreFramework.ETSettingsItem

            item.StationDevice = station
            item.Name = station.NumberAndName

            item.CycleSoakMode = _enumStrings.GetCycleSoakString(station.CycleSoadMode)

            Dim time As TimeSpan = TimeSpan.FromMinutes(CType(station.CycleTime, Double))
            item.Cycle = String.Format("{0:0}:{1:0#}", time.Hours, time.Minutes)

            Dim soaktime As TimeSpan = TimeSpan.FromMinutes(CType(station.SoakTime, Double))
            item.Soak = String.Format("{0:0}:{1:0#}", soaktime.Hours, soaktime.Minutes)

            ' Stations without a plant, or with PlantID 0, get the full-ET plant. If the site has
            ' none, the first site plant is used. station.Plant is therefore non-null before
            ' SetDeficitPercentage(station, item) reads it.
            If station.Plant IsNot Nothing Then
                If station.Plant.PlantID = 0 Then
                    station.Plant = _controller.Site.System.GetFULLETPlant 'SWMD-1900
                End If
            Else
                station.Plant = _controller.Site.System.GetFULLETPlant 'SWMD-1900
            End If
            If station.Plant Is Nothing Then
                station.Plant = _controller.Site.System.PlantsObj(0)
            End If
            item.PlantType = station.Plant.Name
            item.Maturity = _enumStrings.GetMaturiyTypeString(station.Maturity)
            item.SlopePct = CStr(station.SlopePct)
            item.Soil = _enumStrings.GetSoilTypeString(station.Soil)
            item.Sun = _enumStrings.GetSunTypeString(station.Sun)
            item.SprinklerType = _enumStrings.GetSprinklerString(station.SprinklerType)
            Dim mm As Double = 1
            If Not Controller Is Nothing AndAlso Controller.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons Then
                mm = CoreFramework.ControllerBase.InchesToMillimeters(1)
            End If
            item.Precip = CStr(Math.Round(station.PrecipRate * mm, 2))
            item.Deficit = CStr(Math.Round(station.Deficit * mm, 3))

            ''overall mad improvement display
            SetDeficitPercentage(station, item)

            item.Program = GetProgramText(station.ProgramIndex)
            item.Pct = String.Format(station.PctETAdjustment, " ##%")

            item.Efficiency = CType(station.Efficiency, String)

            ' An exception anywhere above leaves this station without a row, so every later row
            ' moves up one place in the grid.
            etlist.Add(item)
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SetDeficitPercentage(ByVal station As CoreFramework.Station, ByVal item As CoreFramework.ETSettingsItem)
        ' Builds a fresh ETCalc from the station's plant, slope, sun, soil, maturity,
        ' precipitation, efficiency and ET adjustment, sets the stored deficit, and writes
        ' WaterDeficitAsPercentageOfTAW rounded to one decimal into the item.
        Try

            Dim curEtCalc As New ETCalc.ETCalc
            curEtCalc.PlantType = station.Plant.Type

            'manage feature crash. Plant variety is not a part of IMMS application.
            If station.Plant.Type = ETCalc.ETCalc.ePlantType.GRASS Then
                curEtCalc.Variety = ETCalc.ETCalc.eVariety.GRASS_CUSTOM
            Else
                curEtCalc.Variety = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
            End If

            curEtCalc.Slope = station.Slope
            curEtCalc.SunExposure = station.Sun
            curEtCalc.CustomKc = station.Plant.CustomKc
            curEtCalc.SoilType = station.Soil
            ' The sprinkler type passed to the calculation is always MP_ROTATOR, whatever
            ' the station's own setting.
            curEtCalc.SprinklerType = ETCalc.ETCalc.eSprinklerType.MP_ROTATOR
            curEtCalc.Maturity = station.Maturity
            curEtCalc.CustomPrecipRate = station.PrecipRate
            curEtCalc.CustomRootDepth = CSng(station.Plant.RootDepth)
            curEtCalc.CustomEfficiency = station.Efficiency
            ' PctETAdjustment is a percentage turned into a fraction, e.g. 80 gives a scaling
            ' factor of 0.8.
            curEtCalc.ScalingFactor = CSng(station.PctETAdjustment / 100)

            ' The calculation receives the stored deficit, not the unit-converted text shown in
            ' the Deficit column.
            curEtCalc.WaterDeficit = station.Deficit
            Dim deficitDisplay As Double
            deficitDisplay = curEtCalc.WaterDeficitAsPercentageOfTAW
            ' If the calculation throws, DeficitPercentage is left unset and the caller still adds
            ' the row.
            item.DeficitPercentage = CStr(Math.Round(deficitDisplay, 1))

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub SetDeficitPercentage(ByVal ssg As CoreFramework.SSG, ByVal item As CoreFramework.ETSettingsItem)
        ' Same calculation as the station overload, fed from the SSG's settings and with the same
        ' fixed MP_ROTATOR sprinkler type.
        Try
            'Validation for overall mad/deficit
            'variables regarding overall mad water deficit display.
            Dim curEtCalc As New ETCalc.ETCalc
            curEtCalc.PlantType = ssg.Plant.Type

            'manage feature crash. Plant variety is not a part of IMMS application.
            If ssg.Plant.Type = ETCalc.ETCalc.ePlantType.GRASS Then
                curEtCalc.Variety = ETCalc.ETCalc.eVariety.GRASS_CUSTOM
            Else
                curEtCalc.Variety = ETCalc.ETCalc.eVariety.PLANT_CUSTOM
            End If

            curEtCalc.Slope = ssg.Slope
            curEtCalc.SunExposure = ssg.Sun
            curEtCalc.CustomKc = ssg.Plant.CustomKc
            curEtCalc.SoilType = ssg.Soil
            curEtCalc.SprinklerType = ETCalc.ETCalc.eSprinklerType.MP_ROTATOR
            curEtCalc.Maturity = ssg.Maturity
            curEtCalc.CustomPrecipRate = ssg.PrecipRate
            curEtCalc.CustomRootDepth = CSng(ssg.Plant.RootDepth)
            curEtCalc.CustomEfficiency = ssg.Efficiency
            curEtCalc.ScalingFactor = CSng(ssg.PctETAdjustment / 100)

            curEtCalc.WaterDeficit = ssg.Deficit
            Dim deficitDisplay As Double
            deficitDisplay = curEtCalc.WaterDeficitAsPercentageOfTAW
            item.DeficitPercentage = CStr(Math.Round(deficitDisplay, 1))

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    'set controller ET master programs
    Private Sub UpdateControllerForET() Handles _soilType.SelectionChangeCommitted
        ' Runs when the user commits a soil choice: the controller's cycle/soak values and ET
        ' programs are updated first, then the grid is repopulated from the result, and the
        ' emulator runs last; since _populatedBefore is True by then, the scroll position and
        ' active row are kept.
        Try
            If _controller Is Nothing Then Exit Sub
            CoreFramework.ControllerBase.UpdateControllerCycleAndSoakForET(Controller)
            CoreFramework.ControllerBase.UpdateControllerProgramsForET(Controller)
            Populate()
            _controller.RunEmulator(True)
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Function GetProgramName(ByVal program As CoreFramework.ProgramBase) As String
        ' Returns LetterandName for a program with a non-zero ProgramIndex, and Nothing for a
        ' Nothing program or index 0.
        Try
            If Not program Is Nothing Then
                Dim index As Integer = program.ProgramIndex
                If index <> 0 Then
                    Return program.LetterandName
                End If
            End If
            Return Nothing
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Function
    Private Function GetProgramText(ByVal programNumber As Integer) As String
        ' Index 0 maps to the not-assigned text, matching the combo's first entry; any other index
        ' is resolved through GetProgramByIndex.
        Try
            If programNumber = 0 Then
                Return I18n.GetString("CTLC_NOTASSI_1297")
            Else
                Dim program As CoreFramework.ProgramBase
                program = GetProgramByIndex(programNumber)
                Return program.LetterandName
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Function

    Private Function GetProgramByIndex(ByVal id As Integer) As CoreFramework.ProgramBase
        ' Linear search of ProgramsList that returns the first program with the given index, or
        ' Nothing when none matches.
        Try
            For Each program As CoreFramework.ProgramBase In _controller.ProgramsList
                If program.ProgramIndex = id Then
                    Return program
                End If
            Next
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
            Return Nothing
        End Try
    End Function

    Private Function FindProgramByName(ByVal programname As Object) As CoreFramework.ProgramBase
        ' Compares each LetterandName with the given name; under Option Compare Text the
        ' comparison ignores case, and the first match is returned.
        Try
            For Each program As CoreFramework.ProgramBase In _controller.ProgramsList
                If program.LetterandName = programname Then
                    Return program
                End If
            Next
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
            Return Nothing
        End Try
    End Function

    Private Function FromETProgString(ByVal name As String) As Integer
        ' Inverse of GetProgramText: the not-assigned text, compared ignoring case, gives 0, and
        ' any other name gives the ProgramIndex of the program that FindProgramByName finds.
        Try
            If String.Compare(name, I18n.GetString("CTLC_NOTASSI_1297"), True) = 0 Then
                Return 0
            Else
                Dim program As CoreFramework.ProgramBase = FindProgramByName(CObj(name))
                Return program.ProgramIndex
            End If
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try

    End Function

#End Region

End Class
