' Applies one value, either chosen in a selector or typed, to many rows of the ET settings grid at
' once, writing the grid cell as well as the controller model behind it. Grid rows below
' _devicelistRowOffset map to StationList by row index. Rows at or above it map to
' ACCController.SSGList at row index minus the offset, and are written only on ACC or ACCDecoder
' controllers and only when the group has members. The String overload of UpdateAllSelectedCells
' serves selector columns such as soil, sun or program. The Decimal overload serves numeric
' columns and hands the work to UpdateMultiSelectCells whenever _selectedRows has been filled, and
' that path clears _selectedRows when it is done. With Option Compare Text, every column key and
' action name is matched without regard to case.
Option Compare Text

Imports System.Text
Imports L337Toolkit
Imports BellaNia
Imports IMSCore.CoreFramework
Imports ETCalc.ETCalc
Imports IMSCore.IMMSEnums
Imports ControllerEmulation
Imports GenericCommManager
Imports Infragistics.Win
Imports DraraRen.FormatUtility
Imports Infragistics.Win.UltraWinGrid

Partial Public Class ctlETSettings
    Inherits System.Windows.Forms.UserControl

#Region " Field Members "

    ''' <summary>
    ''' Each handler below catches Exception and passes it here with True. Processing stops at the
    ''' failing row, so rows handled before it keep their new values and later rows keep their old
    ''' ones.
    ''' </summary>
    Private _log As New UnexpectedExceptionHandler("ctlETSettings")
    ''' <summary>
    ''' Turns the display strings from the selectors into the Soil, CycleSoakMode, Sun, Maturity and
    ''' SprinklerType values that are written to stations and SSGs.
    ''' </summary>
    Private _enumStringConversion As New ETEnumStringConversion


    ' Track the editing row and column 
    Private _editingRow As Integer
    ''' <summary>
    ''' Read by SunTypesSelectedValueChangedEvent. Left writes only the row in _editingRow, Right
    ''' applies the choice to every selected cell, and any other button writes nothing before the
    ''' selector is hidden.
    ''' </summary>
    Private _mouseButton As MouseButtons
    ''' <summary>
    ''' Indexed by the integer value of eSprinklerType. The SprinklerType case reads the same
    ''' table under its other name, dblCoverageRatio, and dblEfficiency for _etEfficiency.
    ''' </summary>
    Private _etRate As Double()

    '7/8/09
    ' add membert for reading from the table fields 
    Private _etEfficiency As Double()
    ''' <summary>
    ''' First grid row that holds an SSG rather than a station. With an offset of 12, row 11 is
    ''' StationList(11) and row 14 is SSGList(2). The test rowIndex &gt; offset - 1 used throughout
    ''' is the same as rowIndex &gt;= offset.
    ''' </summary>
    Private _devicelistRowOffset As Integer

    'Support for multi-select
    Private _selectedRows() As Integer
    ''' <summary>
    ''' Together with _selectedRows and _newValue, names the change that UpdateMultiSelectCells
    ''' applies: Pct, Cycle, Soak, Deficit, SlopePct, Precip or Efficiency. Any other text writes
    ''' nothing, but the grid is still refreshed.
    ''' </summary>
    Private _selectChangeAction As String      'Select column name
    ''' <summary>
    ''' Value applied to every row in _selectedRows. Integer properties take Convert.ToInt32 of it,
    ''' which rounds halves to the even integer, so 2.5 stores 2 and 3.5 stores 4. Efficiency keeps
    ''' it as a Double.
    ''' </summary>
    Private _newValue As Decimal

#End Region

#Region " Controls "


#End Region

#Region "Documentation Header"
    ''' <summary>
    ''' Update all selected cells in ETSettings grid
    ''' </summary>
    ''' <param name="selectedValue"></param>
    ''' <remarks></remarks>
#End Region
    ''' <summary>
    ''' Writes a selector choice to every selected cell and to the station or SSG behind each cell's
    ''' row. The active cell's column decides which property is written for all selected cells,
    ''' whatever column each selected cell sits in; only the row of each selected cell is used. No
    ''' grid refresh follows, so the model is the only other thing changed.
    ''' </summary>
    Private Sub UpdateAllSelectedCells(ByVal selectedValue As String)

        ' An exception from any lookup or setter ends the loop. Cells handled earlier stay
        ' updated, and later ones keep their old values.
        Try

            Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell
            Dim columnKey As String

            Dim program As Integer
            Dim newProgram As Integer
            Dim oldIProgram As ProgramBase
            Dim runtime As RuntimeBase
            Dim rowIndex As Integer
            Dim selectedSprinkType As eSprinklerType
            Dim ssg As SSG
            Dim station As Station
            Dim plantType As Plant

            ' With no active cell or no column key, neither the grid nor the model is changed.
            If grdETSettings.ActiveCell IsNot Nothing Then
                If grdETSettings.ActiveCell.Column.Key IsNot Nothing Then
                    columnKey = grdETSettings.ActiveCell.Column.Key

                    ' Option Compare Text makes these key matches case-insensitive. A key that
                    ' matches no case leaves the grid and the model untouched.
                    Select Case columnKey
                        Case "Soil"
                            For Each cell In grdETSettings.Selected.Cells
                                rowIndex = cell.Row.Index
                                ' The cell is updated before the model. For an SSG row on a
                                ' controller that is neither ACC nor ACCDecoder, or for a group
                                ' with no members, the grid shows a value the model does not
                                ' hold.
                                cell.Value = selectedValue

                                If rowIndex > _devicelistRowOffset - 1 Then
                                    If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                        'If ACCSSIU2 then update SSG profile values for all selected
                                        If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then _
                                            CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).Soil = _enumStringConversion.GetSelectedSoilType(selectedValue)

                                    End If

                                Else
                                    ' Station rows index StationList directly with the grid row
                                    ' index, so the first _devicelistRowOffset grid rows must line
                                    ' up one to one with StationList.
                                    _controller.StationList(rowIndex).Soil = _enumStringConversion.GetSelectedSoilType(selectedValue)
                                End If


                            Next cell

                        ' Same routing as Soil. The converted CycleSoakMode is written to the
                        ' CycleSoadMode property of the station or SSG.
                        Case "CycleSoakMode"

                            For Each cell In grdETSettings.Selected.Cells
                                rowIndex = cell.Row.Index
                                cell.Value = selectedValue

                                If rowIndex > _devicelistRowOffset - 1 Then


                                    If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                        'If ACCSSIU2 then update SSG profile values for all selected
                                        If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then _
                                            CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).CycleSoadMode = _enumStringConversion.GetSelectedCycleSoakMode(selectedValue)


                                    End If

                                Else
                                    Controller.StationList(rowIndex).CycleSoadMode = _enumStringConversion.GetSelectedCycleSoakMode(selectedValue)
                                End If

                            Next cell

                        ' Also reached by a right-click pick in SunTypesSelectedValueChangedEvent,
                        ' which passes in the selector's item text.
                        Case "Sun"

                            For Each cell In grdETSettings.Selected.Cells
                                rowIndex = cell.Row.Index
                                cell.Value = selectedValue

                                If rowIndex > _devicelistRowOffset - 1 Then


                                    If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                        'If ACCSSIU2 then update SSG profile values for all selected
                                        If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then _
                                            CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).Sun = _enumStringConversion.GetSelectedSunType(selectedValue)

                                    End If

                                Else
                                    Controller.StationList(rowIndex).Sun = _enumStringConversion.GetSelectedSunType(selectedValue)
                                End If

                            Next cell

                        Case "PlantType"

                            For Each cell In grdETSettings.Selected.Cells

                                rowIndex = cell.Row.Index
                                cell.Value = selectedValue

                                ' The plant is looked up from the text once for each selected
                                ' cell. When the lookup returns Nothing, the cell still shows the
                                ' text and the device keeps its old plant. The message box then
                                ' appears once for each selected station row, and once for each
                                ' selected SSG row on an ACC or ACCDecoder controller whose group
                                ' has members.
                                plantType = GetPlantByIDDescription(selectedValue)


                                If rowIndex > _devicelistRowOffset - 1 Then


                                    If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                        'If ACCSSIU2 then update SSG profile values for all selected
                                        If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then
                                            If plantType IsNot Nothing Then
                                                ' IsInUse is set after the assignment, through the
                                                ' Plant property just written, so the flag lands on
                                                ' the newly chosen plant.
                                                CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).Plant = plantType
                                                CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).Plant.IsInUse = True
                                            Else
                                                MessageBox.Show(I18n.GetString("CTLE_NOPLANT_1469"), I18n.GetString("CTLE_NOPLANT_1470"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If
                                        End If

                                    End If

                                Else
                                    If plantType IsNot Nothing Then
                                        ' Station rows follow the same order as SSG rows: the
                                        ' plant is assigned first, then IsInUse is set through the
                                        ' station's Plant property.
                                        _controller.StationList(rowIndex).Plant = plantType
                                        _controller.StationList(rowIndex).Plant.IsInUse = True
                                    Else
                                        MessageBox.Show(I18n.GetString("CTLE_NOPLANT_1469"), I18n.GetString("CTLE_NOPLANT_1470"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If


                            Next cell

                        Case "Maturity"

                            For Each cell In grdETSettings.Selected.Cells
                                rowIndex = cell.Row.Index
                                cell.Value = selectedValue

                                If rowIndex > _devicelistRowOffset - 1 Then


                                    If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                        'If ACCSSIU2 then update SSG profile values for all selected
                                        If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then _
                                            CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).Maturity = _enumStringConversion.GetSelectedMaturityType(selectedValue)

                                    End If

                                Else
                                    Controller.StationList(rowIndex).Maturity = _enumStringConversion.GetSelectedMaturityType(selectedValue)
                                End If

                            Next cell

                        Case "SprinklerType"


                            ' Converted once before the loop, since every selected cell gets the
                            ' same sprinkler type.
                            selectedSprinkType = _enumStringConversion.GetSelectedSprinklerType(selectedValue)

                            For Each cell In grdETSettings.Selected.Cells
                                rowIndex = cell.Row.Index
                                cell.Value = selectedValue

                                If rowIndex > _devicelistRowOffset - 1 Then

                                    If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                        'If ACCSSIU2 then update SSG profile values for all selected
                                        If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then
                                            CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).SprinklerType = selectedSprinkType

                                            ' Changing sprinkler type resets precipitation and
                                            ' efficiency from the tables. Any value typed in by
                                            ' hand is overwritten. A type whose integer value is
                                            ' 3 takes dblCoverageRatio(3) and dblEfficiency(3), as a one-cell pick does.
                                            CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).PrecipRate = dblCoverageRatio(CInt(selectedSprinkType))
                                            CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).Efficiency = dblEfficiency(CInt(selectedSprinkType))

                                        End If

                                    End If


                                Else
                                    ' Both tables are indexed by CInt of the type, so every
                                    ' eSprinklerType value that can be chosen must be a valid
                                    ' index into dblCoverageRatio and dblEfficiency.
                                    Controller.StationList(rowIndex).SprinklerType = selectedSprinkType
                                    Controller.StationList(rowIndex).PrecipRate = dblCoverageRatio(CInt(selectedSprinkType))
                                    Controller.StationList(rowIndex).Efficiency = dblEfficiency(CInt(selectedSprinkType))

                                End If


                            Next cell

                        ' Moving a device to a different program zeroes its runtime duration in
                        ' the program it leaves, and only then changes ProgramIndex, so the old
                        ' program no longer holds a run time for it. A device whose ProgramIndex
                        ' is 0 has nothing cleared. Picking the program the device already has
                        ' leaves the runtime untouched.
                        Case "Program"

                            For Each cell In grdETSettings.Selected.Cells
                                rowIndex = cell.Row.Index
                                cell.Value = selectedValue


                                If rowIndex > _devicelistRowOffset - 1 Then

                                    If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                        'If ACCSSIU2 then update SSG profile values for all selected
                                        If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then


                                            'Get the Program from the devices
                                            If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).ProgramIndex <> 0 Then

                                                ' For an SSG on program 2 moved to the text of
                                                ' program 3, program is 2 and newProgram is 3. The
                                                ' runtime of program 2 for that SSG is set to 0, and
                                                ' ProgramIndex then becomes 3.
                                                program = (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).ProgramIndex

                                                'Get the program Index 
                                                newProgram = GetProgramIndex(selectedValue)

                                                'if the selected program is different 
                                                If program <> newProgram Then

                                                    ' GetProgramIndex is called here with the old index.
                                                    ' Its result, held as a ProgramBase, is passed with
                                                    ' the SSG to ControllerBase.GetRuntime to find the
                                                    ' runtime to clear.
                                                    oldIProgram = GetProgramIndex(CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).ProgramIndex)

                                                    'Clear Duration
                                                    ssg = CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset)
                                                    runtime = ControllerBase.GetRuntime(oldIProgram, ssg)

                                                    ' Duration is written only when it is not already
                                                    ' zero.
                                                    If runtime.Duration <> 0 Then runtime.Duration = 0

                                                End If

                                            End If

                                            ' Set in every case, including when the SSG had no
                                            ' program (index 0), so such an SSG simply gains the
                                            ' chosen program.
                                            CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).ProgramIndex = GetProgramIndex(selectedValue)


                                        End If

                                    End If

                                Else
                                    'station
                                    'Get the Program from the devices
                                    If Controller.StationList(rowIndex).ProgramIndex <> 0 Then

                                        ' Same trace as for SSGs. A station on program 2 switched
                                        ' to program 3 has its program-2 runtime zeroed before its
                                        ' index changes to 3.
                                        program = Controller.StationList(rowIndex).ProgramIndex

                                        'Get the program Index 
                                        newProgram = GetProgramIndex(selectedValue)

                                        'if the selected program is different 
                                        If program <> newProgram Then

                                            oldIProgram = GetProgramIndex(Controller.StationList(rowIndex).ProgramIndex)

                                            'Clear Duration
                                            station = Controller.StationList(rowIndex)
                                            runtime = ControllerBase.GetRuntime(oldIProgram, station)

                                            If runtime.Duration <> 0 Then runtime.Duration = 0

                                        End If

                                    End If

                                    ' Written for each station row whether or not a runtime was
                                    ' cleared above.
                                    Controller.StationList(rowIndex).ProgramIndex = GetProgramIndex(selectedValue)

                                End If
                            Next
                    End Select
                End If
            End If
        Catch ex As Exception
            _log.HandleException(ex, True)
        End Try
    End Sub

#Region "Documentation Header"
    ''' <summary>
    ''' Check the current change action 
    ''' </summary>
    ''' <remarks></remarks>
#End Region
    ''' <summary>
    ''' Applies _newValue to every row listed in _selectedRows; _selectChangeAction chooses which
    ''' property is written. No grid cell is written here, so UpdateGrid redraws the grid from the
    ''' model afterwards. It is reached through the Decimal UpdateAllSelectedCells when
    ''' _selectedRows is set. It clears _selectedRows on the way out, so each filled selection is
    ''' applied once.
    ''' </summary>
    Private Sub UpdateMultiSelectCells()
        Try

            Dim x As Integer
            Dim rowIndex As Integer

            Dim time As Double

            ' Number of decimal places kept for deficit and precipitation values converted from
            ' millimetres.
            Const dprecision As Integer = 2
            Dim deficitValue As Double


            ' Matched without regard to case under Option Compare Text, so "pct" selects the Pct
            ' branch.
            Select Case _selectChangeAction
                Case "Pct"
                    ' Rows are taken in array order. A row listed twice is written twice with the
                    ' same value, which has the same result.
                    For x = 0 To _selectedRows.GetUpperBound(0)
                        rowIndex = _selectedRows(x)
                        If rowIndex > _devicelistRowOffset - 1 Then
                            If _controller.ControllerType = ControllerType_e.ACC _
                               OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                ' SSGs with no members are skipped without notice, as are SSG rows
                                ' on controllers that are neither ACC nor ACCDecoder. Station rows
                                ' are written on any controller type.
                                If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then


                                    'pct
                                    CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).PctETAdjustment = Convert.ToInt32(_newValue)

                                End If

                            End If
                        Else

                            'Update the station value 
                            Controller.StationList(rowIndex).PctETAdjustment = Convert.ToInt32(_newValue)
                        End If

                    Next x

                ' In the Decimal overload's cell path, the shown value is formatted with
                ' CvtIntToTime. Here only the integer reaches the model, and UpdateGrid does the
                ' redrawing.
                Case "Cycle"
                    For x = 0 To _selectedRows.GetUpperBound(0)
                        'Update the cycle soak for the selected rows 
                        rowIndex = _selectedRows(x)
                        If rowIndex > _devicelistRowOffset - 1 Then
                            If _controller.ControllerType = ControllerType_e.ACC _
                                  OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then

                                    CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).CycleTime = Convert.ToInt32(_newValue)

                                End If

                            End If
                        Else
                            'Update the station value 
                            _controller.StationList(rowIndex).CycleTime = Convert.ToInt32(_newValue)
                        End If

                    Next x
                ' Same routing as Cycle, writing SoakTime instead.
                Case "Soak"

                    For x = 0 To _selectedRows.GetUpperBound(0)
                        rowIndex = _selectedRows(x)
                        If rowIndex > _devicelistRowOffset - 1 Then
                            If _controller.ControllerType = ControllerType_e.ACC _
                                OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then
                                    CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).SoakTime = Convert.ToInt32(_newValue)
                                End If
                            End If
                        Else

                            _controller.StationList(rowIndex).SoakTime = Convert.ToInt32(_newValue)

                        End If

                    Next x

                Case "Deficit"

                    For x = 0 To _selectedRows.GetUpperBound(0)

                        rowIndex = _selectedRows(x)

                        'Deficit
                        If Controller.Site.System.WaterFlowUnit <> FlowUnit_e.Gallons Then
                            ' When the site's flow unit is anything but Gallons, _newValue goes
                            ' through ControllerBase.MillimetersToInches and is rounded to two
                            ' places; a converted 1.2345, for example, is stored as 1.23. With
                            ' Gallons, the value is stored unchanged.
                            deficitValue = Math.Round(ControllerBase.MillimetersToInches(Convert.ToDouble(_newValue)), dprecision)
                        Else
                            deficitValue = CDbl(_newValue)
                        End If

                        If rowIndex > _devicelistRowOffset - 1 Then
                            If _controller.ControllerType = ControllerType_e.ACC _
                                OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                                If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then
                                    CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).Deficit = deficitValue
                                End If
                            End If

                        Else
                            ' Deficit is written as a Double, not rounded to an integer as Pct,
                            ' Cycle, Soak and SlopePct are.
                            Controller.StationList(rowIndex).Deficit = deficitValue
                        End If

                    Next x

                ' A _newValue too large for Int32 makes Convert.ToInt32 throw OverflowException.
                ' That ends the loop, and rows earlier in _selectedRows are already written.
                Case "SlopePct"


                    For x = 0 To _selectedRows.GetUpperBound(0)
                        rowIndex = _selectedRows(x)
                        If rowIndex > _devicelistRowOffset - 1 Then
                            If _controller.ControllerType = ControllerType_e.ACC _
                                    OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                                If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then
                                    CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).SlopePct = Convert.ToInt32(_newValue)

                                End If
                            End If

                        Else
                            _controller.StationList(rowIndex).SlopePct = Convert.ToInt32(_newValue)
                        End If


                    Next x

                Case "Precip"

                    For x = 0 To _selectedRows.GetUpperBound(0)

                        rowIndex = _selectedRows(x)

                        'Precip
                        If Controller.Site.System.WaterFlowUnit <> FlowUnit_e.Gallons Then
                            ' Precipitation follows the same unit rule as Deficit. The time
                            ' variable holds the rate that is stored in PrecipRate.
                            time = Math.Round(ControllerBase.MillimetersToInches(Convert.ToDouble(_newValue)), dprecision)
                        Else
                            time = CDbl(_newValue)
                        End If

                        If rowIndex > _devicelistRowOffset - 1 Then
                            If _controller.ControllerType = ControllerType_e.ACC _
                                OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                                If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then
                                    CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).PrecipRate = time
                                End If
                            End If
                        Else
                            Controller.StationList(rowIndex).PrecipRate = time
                        End If


                    Next x

                Case "Efficiency"

                    For x = 0 To _selectedRows.GetUpperBound(0)
                        rowIndex = _selectedRows(x)
                        If rowIndex > _devicelistRowOffset - 1 Then

                            If _controller.ControllerType = ControllerType_e.ACC _
                                OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                If (CType(_controller, ACCController)).SSGList(rowIndex - _devicelistRowOffset).Count > 0 Then
                                    ' Efficiency is converted to Double with no rounding and no
                                    ' unit change.
                                    CType(_controller, ACCController).SSGList(rowIndex - _devicelistRowOffset).Efficiency = Convert.ToDouble(_newValue)
                                End If

                            End If
                        Else
                            'Update the station value 
                            Controller.StationList(rowIndex).Efficiency = Convert.ToDouble(_newValue)
                        End If


                    Next x

            End Select

            'Populate the display 
            UpdateGrid()


        Catch ex As Exception
            ' When an exception is handled here, UpdateGrid is not reached, so rows written before
            ' the failure are not redrawn.
            _log.HandleException(ex, True)
        Finally
            ' Cleared in Finally, even after an exception. The next Decimal update therefore works
            ' from the grid's selected cells unless _selectedRows is filled again.
            _selectedRows = Nothing
        End Try
    End Sub
#Region "Documentation Header"
    ''' <summary>
    ''' Update all selected cells in ETSettings grid
    ''' </summary>
    ''' <param name="newValue"></param>
    ''' <remarks></remarks>
#End Region
    ''' <summary>
    ''' Applies a typed numeric value to the selected cells. When _selectedRows has been filled, it
    ''' hands the whole job to UpdateMultiSelectCells and returns, ignoring the grid selection.
    ''' Otherwise it uses the active cell's column for every selected cell, as the String overload
    ''' does, and writes each cell and its device without calling UpdateGrid.
    ''' </summary>
    Private Sub UpdateAllSelectedCells(ByVal newValue As Decimal)

        Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim columnKey As String

        Dim selectedIndex As Integer

        Try

            If _selectedRows IsNot Nothing Then
                UpdateMultiSelectCells()
                Return
            End If


            ' Nothing to do without an active cell. A Nothing column key also ends the update
            ' below without changes.
            If grdETSettings.ActiveCell Is Nothing Then Return


            If grdETSettings.ActiveCell.Column.Key IsNot Nothing Then

                columnKey = grdETSettings.ActiveCell.Column.Key

                Select Case columnKey

                    Case "Deficit"

                        For Each cell In grdETSettings.Selected.Cells
                            selectedIndex = cell.Row.Index
                            ' The grid cell keeps the value as typed. On sites whose flow unit is
                            ' not Gallons, the device instead stores the converted two-place value
                            ' computed next, so the cell text and the stored Deficit are in
                            ' different units.
                            cell.Value = newValue

                            Dim deficitValue As Double

                            If Controller.Site.System.WaterFlowUnit <> FlowUnit_e.Gallons Then
                                deficitValue = Math.Round(ControllerBase.MillimetersToInches(Convert.ToDouble(newValue)), 2)
                            Else
                                deficitValue = CDbl(newValue)
                            End If


                            If selectedIndex > _devicelistRowOffset - 1 Then
                                If _controller.ControllerType = ControllerType_e.ACC _
                                    OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                                    If (CType(_controller, ACCController)).SSGList(selectedIndex - _devicelistRowOffset).Count > 0 Then
                                        CType(_controller, ACCController).SSGList(selectedIndex - _devicelistRowOffset).Deficit = deficitValue

                                    End If
                                End If
                            Else
                                Controller.StationList(selectedIndex).Deficit = deficitValue
                            End If

                        Next cell

                    Case "Precip"   'Precip


                        For Each cell In grdETSettings.Selected.Cells
                            selectedIndex = cell.Row.Index
                            cell.Value = newValue

                            Dim time As Double

                            If Controller.Site.System.WaterFlowUnit <> FlowUnit_e.Gallons Then
                                ' Precipitation follows the same rule. The typed value stays in
                                ' the cell, and the device gets it converted from millimetres and
                                ' rounded to two places unless the site uses Gallons.
                                time = Math.Round(ControllerBase.MillimetersToInches(Convert.ToDouble(newValue)), 2)
                            Else
                                time = CDbl(newValue)
                            End If

                            If selectedIndex > _devicelistRowOffset - 1 Then
                                If _controller.ControllerType = ControllerType_e.ACC _
                                     OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                                    If (CType(_controller, ACCController)).SSGList(selectedIndex - _devicelistRowOffset).Count > 0 Then

                                        CType(_controller, ACCController).SSGList(selectedIndex - _devicelistRowOffset).PrecipRate = time

                                    End If
                                End If

                            Else
                                Controller.StationList(selectedIndex).PrecipRate = time
                            End If

                        Next cell

                    Case "Pct" ' 9/23/09

                        For Each cell In grdETSettings.Selected.Cells
                            selectedIndex = cell.Row.Index
                            cell.Value = newValue

                            If selectedIndex > _devicelistRowOffset - 1 Then

                                If _controller.ControllerType = ControllerType_e.ACC _
                                   OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                                    'pct
                                    If (CType(_controller, ACCController)).SSGList(selectedIndex - _devicelistRowOffset).Count > 0 Then
                                        ' Pct, SlopePct, Cycle and Soak store
                                        ' Convert.ToInt32(newValue), which rounds halves to even,
                                        ' while the cell shows the Decimal as given. For example,
                                        ' 7.5 is stored as 8 and 6.5 as 6.
                                        CType(_controller, ACCController).SSGList(selectedIndex - _devicelistRowOffset).PctETAdjustment = Convert.ToInt32(newValue)

                                    End If

                                End If
                            Else
                                Controller.StationList(selectedIndex).PctETAdjustment = Convert.ToInt32(newValue)
                            End If

                        Next cell

                    Case "Efficiency"

                        For Each cell In grdETSettings.Selected.Cells
                            selectedIndex = cell.Row.Index
                            cell.Value = newValue

                            If selectedIndex > _devicelistRowOffset - 1 Then
                                If _controller.ControllerType = ControllerType_e.ACC _
                                    OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                                    If (CType(_controller, ACCController)).SSGList(selectedIndex - _devicelistRowOffset).Count > 0 Then _
                                        CType(_controller, ACCController).SSGList(selectedIndex - _devicelistRowOffset).Efficiency = Convert.ToDouble(newValue)
                                End If
                            Else
                                ' Station rows are written whatever the controller type. Only SSG
                                ' rows depend on the controller being ACC or ACCDecoder.
                                Controller.StationList(selectedIndex).Efficiency = Convert.ToDouble(newValue)
                            End If


                        Next cell
                    Case "SlopePct"

                        For Each cell In grdETSettings.Selected.Cells
                            selectedIndex = cell.Row.Index
                            cell.Value = newValue

                            If selectedIndex > _devicelistRowOffset - 1 Then
                                If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                                    If (CType(_controller, ACCController)).SSGList(selectedIndex - _devicelistRowOffset).Count > 0 Then
                                        ' The cell has already been set when this conversion runs.
                                        ' A value outside Int32 range throws here, leaving that
                                        ' cell changed while its device is not, and the handler
                                        ' ends the loop.
                                        CType(_controller, ACCController).SSGList(selectedIndex - _devicelistRowOffset).SlopePct = Convert.ToInt32(newValue)

                                    End If
                                End If

                            Else
                                _controller.StationList(selectedIndex).SlopePct = Convert.ToInt32(newValue)
                            End If

                        Next cell

                    Case "Cycle"

                        For Each cell In grdETSettings.Selected.Cells
                            selectedIndex = cell.Row.Index
                            ' The cell shows _cycleSoakEditor.CvtIntToTime of the rounded integer,
                            ' while the device stores the integer itself. Both come from the same
                            ' Convert.ToInt32 result.
                            cell.Value = _cycleSoakEditor.CvtIntToTime(Convert.ToInt32(newValue))

                            If selectedIndex > _devicelistRowOffset - 1 Then
                                If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                                    If (CType(_controller, ACCController)).SSGList(selectedIndex - _devicelistRowOffset).Count > 0 Then _
                                            CType(_controller, ACCController).SSGList(selectedIndex - _devicelistRowOffset).CycleTime = Convert.ToInt32(newValue)

                                End If
                            Else
                                _controller.StationList(selectedIndex).CycleTime = Convert.ToInt32(newValue)
                            End If


                        Next cell

                    Case "Soak"


                        For Each cell In grdETSettings.Selected.Cells
                            selectedIndex = cell.Row.Index
                            ' Soak is shown and stored the same way as Cycle, with SoakTime as the
                            ' target property.
                            cell.Value = _cycleSoakEditor.CvtIntToTime(Convert.ToInt32(newValue))

                            If selectedIndex > _devicelistRowOffset - 1 Then
                                If _controller.ControllerType = ControllerType_e.ACC _
                                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then

                                    If (CType(_controller, ACCController)).SSGList(selectedIndex - _devicelistRowOffset).Count > 0 Then _
                                        CType(_controller, ACCController).SSGList(selectedIndex - _devicelistRowOffset).SoakTime = Convert.ToInt32(newValue)
                                End If
                            Else
                                _controller.StationList(selectedIndex).SoakTime = Convert.ToInt32(newValue)
                            End If

                        Next cell

                End Select
            End If

        Catch ex As Exception
            _log.HandleException(ex, True)
        End Try
    End Sub

    '7/31/09
#Region "Documentation Header"
    ''' <summary>
    ''' If "Sun" is being used for the guideline change update the Controller or SSG values for the
    ''' selected row belonging to the Device
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
#End Region
    ''' <summary>
    ''' Handles a pick in the sun selector for the row in _editingRow. A left click writes only that
    ''' row's station or SSG and does not touch the grid cell. A right click sends the item text to
    ''' the String UpdateAllSelectedCells, which updates every selected cell and its device. For SSG
    ''' rows, both paths run only on ACC or ACCDecoder controllers with a non-empty group; otherwise
    ''' the pick is dropped and the selector is just hidden.
    ''' </summary>
    Private Sub SunTypesSelectedValueChangedEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sunType.SelectedValueChanged
        Try
            ' With no controller loaded, nothing is written and the selector is not hidden.
            If _controller Is Nothing Then Return

            ' Same split as in the grid updates: at or above _devicelistRowOffset, _editingRow
            ' names an SSG once the offset is subtracted.
            If _editingRow > _devicelistRowOffset - 1 Then
                If _controller.ControllerType = ControllerType_e.ACC _
                        OrElse _controller.ControllerType = ControllerType_e.ACCDecoder Then
                    If (CType(_controller, ACCController)).SSGList(_editingRow - _devicelistRowOffset).Count > 0 Then
                        'if the left bt (first button in mt) is clicked , set for single ass, uncommited 
                        If _mouseButton = MouseButtons.Left Then

                            CType(_controller, ACCController).SSGList(_editingRow - _devicelistRowOffset).Sun = _enumStringConversion.GetSelectedSunType(_sunType.SelectedItem.ToString)
                        ElseIf _mouseButton = MouseButtons.Right Then

                            UpdateAllSelectedCells(_sunType.SelectedItem.ToString)
                            _sunType.Visible = False
                        End If

                    End If
                End If
            Else

                If _mouseButton = MouseButtons.Left Then

                    ' Station rows are written on any controller type, using _editingRow directly
                    ' as the StationList index.
                    _controller.StationList(_editingRow).Sun = _enumStringConversion.GetSelectedSunType(_sunType.SelectedItem.ToString)

                ElseIf _mouseButton = MouseButtons.Right Then

                    UpdateAllSelectedCells(_sunType.SelectedItem.ToString)
                    _sunType.Visible = False
                End If

            End If

            ' Reached for every mouse button and row kind once a controller exists, unless an
            ' exception is thrown first, so the selector closes after a pick.
            _sunType.Visible = False
        Catch ex As Exception
            _log.HandleException(ex, True)
        End Try

    End Sub

#Region "Documentation Header"
    ''' <summary>
    ''' Hide the sprinkler type selector when it loses focus
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
#End Region
    ''' <summary>
    ''' Hides the sprinkler type selector as soon as focus leaves it, whether or not a value was
    ''' chosen.
    ''' </summary>
    Private Sub SprinklerTypeLeaveEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sprinklerType.Leave
        Try
            _sprinklerType.Visible = False
        Catch ex As Exception
            _log.HandleException(ex, True)
        End Try
    End Sub

End Class
