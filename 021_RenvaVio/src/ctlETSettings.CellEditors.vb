' Provides the grid cell editors of the ET settings control: hidden combo boxes, numeric editors
' and a cycle/soak editor whose values are written back to the controller's stations or, on ACC
' and ACCDecoder controllers, to the SSG groups listed after the station rows. Each value handler
' picks its target from mSelectedCellRow and _numStations. It then writes a single item on a left
' click, or passes the value to SetMassiveCellValue on a right click. KeyPress and Edit handlers
' refresh _selectedRowIndexes and _findString from the grid before a value change arrives. Option
' Compare Text makes every string Select Case and column-key test here case-insensitive.
Option Compare Text

#Region "Imports"
Imports Infragistics.Win.UltraWinGrid
Imports L337Toolkit
Imports RenvaVio.idx_ctlETSettings
Imports IMMSControlsSupport
Imports System.Drawing
Imports IMSCore.CoreFramework
Imports RenvaVio.modConversion
Imports IMSCore.IMMSEnums
#End Region

Partial Public Class ctlETSettings
  Inherits System.Windows.Forms.UserControl

#Region "Resources"

  Dim mobjETSettingsItems As new ETSettingsItems
  ''' <summary>
  ''' Turns the sprinkler combo text into the enum value that indexes the coverage and efficiency
  ''' tables below.
  ''' </summary>
  Dim mobjEnumStringConversion As New ETEnumStringConversion
  Dim objETCalc As New ETCalc.ETCalc
#End Region

#Region "Members"

  ''' <summary>
  ''' Every handler in this file catches its exceptions and passes them here instead of letting them
  ''' escape the event.
  ''' </summary>
  Private mobjErrorHandler As New UnexpectedExceptionHandler("ctlETSettings")

  ''' <summary>
  ''' These editors are created by field initializers, which in VB run before the constructor body,
  ''' so InitializeEditors can already configure them. WithEvents lets the Handles clauses below
  ''' attach to them.
  ''' </summary>
  Private WithEvents _soilType As New System.Windows.Forms.ComboBox
  Private WithEvents _sunType As New System.Windows.Forms.ComboBox
  Private WithEvents _maturityType As New System.Windows.Forms.ComboBox
  Private WithEvents _plantType As New System.Windows.Forms.ComboBox
  Private WithEvents _sprinklerType As New System.Windows.Forms.ComboBox
  Private WithEvents _ETProg As New System.Windows.Forms.ComboBox
  Private WithEvents _nudDeficit As New System.Windows.Forms.NumericUpDown
  Private WithEvents _nudPrecip As New System.Windows.Forms.NumericUpDown
  Private WithEvents _nudETPct As New System.Windows.Forms.NumericUpDown
  Private WithEvents _nudEfficy As New System.Windows.Forms.NumericUpDown
  Private WithEvents _cycleSoakEditor As New ctlCycleSoakEditor
  Private WithEvents _nudSlopePct As New System.Windows.Forms.NumericUpDown
  Private WithEvents _cboCSMode As New System.Windows.Forms.ComboBox

  ''' <summary>
  ''' While True, the deficit and precipitation handlers ignore value changes. The other editors do
  ''' not check this flag.
  ''' </summary>
  Private mIsStateRemoved As Boolean
  ''' <summary>
  ''' Grid row being edited. Rows 0 to _numStations - 1 are stations, and any higher row is an SSG
  ''' whose SSGList index is mSelectedCellRow - _numStations. For example, with 12 stations, row 14
  ''' maps to SSGList(2).
  ''' </summary>
  Private mSelectedCellRow As Integer
  ''' <summary>
  ''' Decides how a value is applied. Left writes only the edited row, Right hands the value to
  ''' SetMassiveCellValue, and any other button leaves the model unchanged.
  ''' </summary>
  Private mMouseButton As MouseButtons
  Private mblnLeftClick As Boolean = False
  Private mblnRightClick As Boolean = False

  'Precipitation accounting for coverage
  Private dblCoverageRatio() As Double = _
      {0.5, 0.45, 1.6, 0.33, 1.16, 0}

  ' ********************************************************************************
  '   Sprinkler Type
  '   0 Rotors
  '   1 MP Rotator
  '   2 Spray Heads
  '   3 Drip Emitters
  '   4 Bubblers
  '   5 Custom
  ' ********************************************************************************

  Private dblPrecipRate() As Double = _
      {0.6, 1.4, 0.55, 0.9, 0.6, 0.6, 0.6}

  ''' <summary>
  ''' Indexed by the sprinkler enum's integer value, the same index the sprinkler handler uses for
  ''' dblCoverageRatio. Its six entries cover indexes 0 to 5. A larger index throws
  ''' IndexOutOfRangeException, which the handler's Catch passes to the error handler.
  ''' </summary>
  Private dblEfficiency() As Double = _
      {0.9, 0.8, 0.8, 0.65, 0.98, 0.9}

  Private CanBuildChart As Boolean = False
  ''' <summary>
  ''' Number of station rows at the top of the grid, and the boundary above which a row is treated
  ''' as an SSG.
  ''' </summary>
  Private _numStations As Integer
  ''' <summary>
  ''' Last cycle or soak time produced by CvtTimeToInt, kept as an integer.
  ''' </summary>
  Private _intertemValue As Integer
  ''' <summary>
  ''' One entry per selected cell, holding that cell's row index in selection order. It holds
  ''' Nothing when no cell is selected.
  ''' </summary>
  Private _selectedRowIndexes() As Integer
  ''' <summary>
  ''' Key of the column that was active at the last selection refresh.
  ''' </summary>
  Private _findString As String

  ''' <summary>
  ''' Last value handed to SetMassiveCellValue, kept as a Decimal whatever editor produced it.
  ''' </summary>
  Private _trivalue As Decimal
  private csModeDictionary as Hashtable = new Hashtable()
  private mobjETSettingsColVisibilty As New ETSettingsColumnVisibility()

#End Region

#Region "Events"

  ''' <summary>
  ''' Runs once the user commits a combo choice. It resolves the enum and updates the row's
  ''' sprinkler type, precipitation rate and efficiency together, or sends the text to the bulk
  ''' setter.
  ''' </summary>
  Private Sub _sprinklerType_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sprinklerType.SelectionChangeCommitted
    Try
      If _controller Is Nothing Then
        Exit Sub
      End If

      Dim sprinklerType As ETCalc.ETCalc.eSprinklerType
      ' If nothing is selected, SelectedItem is Nothing and the resulting exception goes to the
      ' error handler, so no row is changed.
      Dim controllerSprinkler As String = _sprinklerType.SelectedItem.ToString()
      sprinklerType = mobjEnumStringConversion.GetSelectedSprinklerType(controllerSprinkler)

      'To Set a particular value for multiple SSGs for "MainSite"
      If mSelectedCellRow > Me._numStations - 1 Then
        If _controller.ControllerType = ControllerType_e.ACC OrElse _
           _controller.ControllerType = ControllerType_e.ACCDecoder Then

          ' A group with no members is skipped, so an edit on an empty SSG changes nothing.
          If CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Count > 0 Then
            If mMouseButton = MouseButtons.Left Then
              CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).SprinklerType = sprinklerType
              ' Both lookups use the enum's integer value as the array index, so the enum order
              ' must match the order of dblCoverageRatio and dblEfficiency.
              CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).PrecipRate = dblCoverageRatio(sprinklerType)
              CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Efficiency = dblEfficiency(sprinklerType)
            ElseIf mMouseButton = MouseButtons.Right Then
              SetMassiveCellValue(controllerSprinkler)
              _sprinklerType.Visible = False
            End If
          End If
        End If
      Else
        'To Set a particular value for multiple stations
        If mMouseButton = MouseButtons.Left Then
          _controller.StationList.Item(mSelectedCellRow).SprinklerType = sprinklerType
          _controller.StationList.Item(mSelectedCellRow).PrecipRate = dblCoverageRatio(sprinklerType)
          _controller.StationList.Item(mSelectedCellRow).Efficiency = dblEfficiency(sprinklerType)
        ElseIf mMouseButton = MouseButtons.Right Then
          SetMassiveCellValue(controllerSprinkler)
          _sprinklerType.Visible = False
        End If
      End If

      ' Hides the combo after every commit, whatever branch ran. This includes a non-ACC
      ' controller with a row past the stations, where nothing is written.
      _sprinklerType.Visible = False
      ' Called after each commit, so the grid's error state reflects the row just changed.
      GridDataErrors()
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

#Region "NumericUpDowns"

  ''' <summary>
  ''' Typing in the editor rebuilds the selected-row list from the grid first, so it matches the
  ''' cells selected at the time of the edit.
  ''' </summary>
  Private Sub _nudDeficit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _nudDeficit.KeyPress
    Try
      _selectedRowIndexes = Nothing
      SelectedRowIndex()

    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' Hiding the editor when focus leaves also makes ValueChanged ignore any later change to its
  ''' value, through the Visible guard there.
  ''' </summary>
  Private Sub _nudDeficit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _nudDeficit.Leave
    Try
      _nudDeficit.Visible = False
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' Writes the deficit for the edited row, or for the selection on a right click. It exits early
  ''' when there is no controller, when the state-removed flag is set, or when the editor is hidden.
  ''' </summary>
  Private Sub _nudDeficit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _nudDeficit.ValueChanged
    Try
      If _controller Is Nothing Then
        Exit Sub
      End If

      If mIsStateRemoved = True Then
        Exit Sub
      End If

      ' NumericUpDown raises ValueChanged for programmatic changes too. This guard keeps values
      ' set while the editor is hidden from being written to the model.
      If _nudDeficit.Visible = False Then
        Exit Sub
      End If

      'To Set a particular value for multiple SSGs for "MainSite"
      If mSelectedCellRow > Me._numStations - 1 Then
        If _controller.ControllerType = ControllerType_e.ACC OrElse _
           _controller.ControllerType = ControllerType_e.ACCDecoder Then

          If CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Count > 0 Then
            If mMouseButton = MouseButtons.Left Then
              ' On a Gallons site the editor value is in inches and stored unchanged. In every other
              ' case it is stored as MillimetersToInches of the editor value.
              If Controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
                CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Deficit = Convert.ToDouble(_nudDeficit.Value)
              Else
                CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Deficit = ControllerBase.MillimetersToInches(Convert.ToDouble(_nudDeficit.Value))
              End If

            ElseIf mMouseButton = MouseButtons.Right Then
              ' The bulk path passes the raw editor value with no unit conversion. The single-row
              ' path above converts for metric sites.
              _trivalue = _nudDeficit.Value
              ' The same value is kept in _trivalue before the bulk call, so both see the
              ' unconverted editor value.
              SetMassiveCellValue(_nudDeficit.Value)
            End If
          End If
        End If
      Else
        'To Set a particular value for multiple stations
        If mMouseButton = MouseButtons.Left Then
          If Controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
            _controller.StationList.Item(mSelectedCellRow).Deficit = Convert.ToDouble(_nudDeficit.Value)
          Else
            _controller.StationList.Item(mSelectedCellRow).Deficit = ControllerBase.MillimetersToInches(Convert.ToDouble(_nudDeficit.Value))
          End If

        ElseIf mMouseButton = MouseButtons.Right Then
          _trivalue = _nudDeficit.Value
          SetMassiveCellValue(_nudDeficit.Value)
        End If
      End If
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' Same refresh of selection state as the deficit editor, done before the precipitation value
  ''' changes.
  ''' </summary>
  Private Sub _nudPrecip_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _nudPrecip.KeyPress
    Try
      _selectedRowIndexes = Nothing
      SelectedRowIndex()

    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' Follows the deficit handler step for step. On a single write, a Gallons site stores the editor
  ''' value as is, and any other unit stores MillimetersToInches of it.
  ''' </summary>
  Private Sub _nudPrecip_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _nudPrecip.ValueChanged
    Try
      If _controller Is Nothing Then
        Exit Sub
      End If

      If mIsStateRemoved = True Then
        Exit Sub
      End If

      If _nudPrecip.Visible = False Then
        Exit Sub
      End If

      'To Set a particular value for multiple SSGs for "MainSite"
      If mSelectedCellRow > Me._numStations - 1 Then
        If _controller.ControllerType = ControllerType_e.ACC OrElse _
           _controller.ControllerType = ControllerType_e.ACCDecoder Then

          If CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Count > 0 Then
            If mMouseButton = MouseButtons.Left Then
              If Controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
                CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).PrecipRate = Convert.ToDouble(_nudPrecip.Value)
              Else
                CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).PrecipRate = ControllerBase.MillimetersToInches(Convert.ToDouble(_nudPrecip.Value))
              End If

            ElseIf mMouseButton = MouseButtons.Right Then
              _trivalue = _nudPrecip.Value
              SetMassiveCellValue(_nudPrecip.Value)
            End If
          End If
        End If
      Else
        'To Set a particular value for multiple stations
        If mMouseButton = MouseButtons.Left Then
          If Controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
            _controller.StationList.Item(mSelectedCellRow).PrecipRate = Convert.ToDouble(_nudPrecip.Value)
          Else
            _controller.StationList.Item(mSelectedCellRow).PrecipRate = ControllerBase.MillimetersToInches(Convert.ToDouble(_nudPrecip.Value))
          End If

        ElseIf mMouseButton = MouseButtons.Right Then
          _trivalue = _nudPrecip.Value
          SetMassiveCellValue(_nudPrecip.Value)
        End If
      End If

    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  Private Sub _nudEfficy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _nudEfficy.KeyPress
    Try
      _selectedRowIndexes = Nothing
      SelectedRowIndex()

    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' Efficiency is stored as the raw editor value with no unit conversion. Unlike deficit and
  ''' precipitation, it has no mIsStateRemoved check.
  ''' </summary>
  Private Sub _nudEfficy_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _nudEfficy.ValueChanged
    Try
      If _controller Is Nothing Then
        Exit Sub
      End If

      If _nudEfficy.Visible = False Then
        Exit Sub
      End If

      'To Set a particular value for multiple SSGs for "MainSite"
      If mSelectedCellRow > Me._numStations - 1 Then
        If _controller.ControllerType = ControllerType_e.ACC OrElse _
           _controller.ControllerType = ControllerType_e.ACCDecoder Then

          If CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Count > 0 Then
            If mMouseButton = MouseButtons.Left Then
              CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Efficiency = Convert.ToDouble(_nudEfficy.Value)
            ElseIf mMouseButton = MouseButtons.Right Then
              _trivalue = _nudEfficy.Value
              SetMassiveCellValue(_nudEfficy.Value)
            End If
          End If
        End If
      Else
        'To Set a particular value for multiple stations
        If mMouseButton = MouseButtons.Left Then
          _controller.StationList.Item(mSelectedCellRow).Efficiency = Convert.ToDouble(_nudEfficy.Value)
        ElseIf mMouseButton = MouseButtons.Right Then
          _trivalue = _nudEfficy.Value
          SetMassiveCellValue(_nudEfficy.Value)
        End If
      End If
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' Records the active column key in _findString and copies the grid's row index for every
  ''' selected cell into _selectedRowIndexes.
  ''' </summary>
  Private Sub SelectedRowIndex()
    Dim ctr As Integer = 0
    Dim cell As UltraGridCell
    Dim rowIndex As Integer
    Try
      'check the grid current position
      If (Not grdETSettings.ActiveCell Is Nothing) Then
        ' When no cell is active, _findString keeps the key from the previous call.
        _findString = grdETSettings.ActiveCell.Column.Key
      End If

      'check the multiple selection
      If grdETSettings.Selected.Cells.Count > 0 Then

        ' The array holds one slot per selected cell, not per row. Selecting two cells in row 3
        ' and one in row 5 gives {3, 3, 5}, so repeats are possible.
        ReDim _selectedRowIndexes(grdETSettings.Selected.Cells.Count - 1)

        For Each cell In grdETSettings.Selected.Cells

          rowIndex = cell.Row.Index

          _selectedRowIndexes(ctr) = rowIndex
          ctr += 1
        Next

      Else
        _selectedRowIndexes = Nothing
      End If

    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  Private Sub _nudETPct_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _nudETPct.KeyPress
    Try
      _selectedRowIndexes = Nothing
      SelectedRowIndex()

    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' Convert.ToInt32 on a Decimal rounds half to even, so 2.5 is stored as 2 and 3.5 as 4. The
  ''' right-click path passes the unrounded Decimal instead.
  ''' </summary>
  Private Sub _nudETPct_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _nudETPct.ValueChanged
    Try
      If _controller Is Nothing Then
        Exit Sub
      End If

      If _nudETPct.Visible = False Then
        Exit Sub
      End If

      'To Set a particular value for multiple SSGs for "MainSite"
      If mSelectedCellRow > Me._numStations - 1 Then
        If _controller.ControllerType = ControllerType_e.ACC OrElse _
           _controller.ControllerType = ControllerType_e.ACCDecoder Then

          If CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Count > 0 Then
            If mMouseButton = MouseButtons.Left Then
              CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).PctETAdjustment = Convert.ToInt32(_nudETPct.Value)
            ElseIf mMouseButton = MouseButtons.Right Then
              _trivalue = _nudETPct.Value
              SetMassiveCellValue(_nudETPct.Value)
            End If
          End If
        End If
      Else
        'To Set a particular value for multiple stations
        If mMouseButton = MouseButtons.Left Then
          _controller.StationList.Item(mSelectedCellRow).PctETAdjustment = Convert.ToInt32(_nudETPct.Value)
        ElseIf mMouseButton = MouseButtons.Right Then
          _trivalue = _nudETPct.Value
          SetMassiveCellValue(_nudETPct.Value)
        End If
      End If
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  Private Sub _nudSlopePct_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _nudSlopePct.KeyPress
    Try
      _selectedRowIndexes = Nothing
      SelectedRowIndex()

    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' Slope is stored as an integer. Unlike the ET percentage, the bulk path also passes the rounded
  ''' value, converted back to Decimal.
  ''' </summary>
  Private Sub _nudSlopePct_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _nudSlopePct.ValueChanged
    Try
      If _controller Is Nothing Then
        Exit Sub
      End If

      If _nudSlopePct.Visible = False Then
        Exit Sub
      End If

      'To Set a particular value for multiple SSGs for "MainSite"
      If mSelectedCellRow > Me._numStations - 1 Then
        If _controller.ControllerType = ControllerType_e.ACC OrElse _
           _controller.ControllerType = ControllerType_e.ACCDecoder Then

          If CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Count > 0 Then
            If mMouseButton = MouseButtons.Left Then
              CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).SlopePct = Convert.ToInt32(_nudSlopePct.Value)
            ElseIf mMouseButton = MouseButtons.Right Then
              _trivalue = CDec(Convert.ToInt32(_nudSlopePct.Value))
              SetMassiveCellValue(CDec(Convert.ToInt32(_nudSlopePct.Value)))
            End If
          End If
        End If
      Else
        'To Set a particular value for multiple stations
        If mMouseButton = MouseButtons.Left Then
          _controller.StationList.Item(mSelectedCellRow).SlopePct = Convert.ToInt32(_nudSlopePct.Value)
        ElseIf mMouseButton = MouseButtons.Right Then
          _trivalue = CDec(Convert.ToInt32(_nudSlopePct.Value))
          SetMassiveCellValue(CDec(Convert.ToInt32(_nudSlopePct.Value)))
        End If
      End If
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' The cycle/soak editor raises Edit with its visibility. Only when it opens is the selection
  ''' snapshot refreshed.
  ''' </summary>
  Private Sub _cycleSoakEditor_Edit(ByVal visible As Boolean) Handles _cycleSoakEditor.Edit
    Try
      If visible = True Then
        _selectedRowIndexes = Nothing
        SelectedRowIndex()
      End If

    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

  ''' <summary>
  ''' Applies a cycle/soak text change. The text is converted to an integer time, and the active
  ''' column decides whether CycleTime or SoakTime receives it.
  ''' </summary>
  Private Sub SetSlopePertoGrid(ByVal selectedText As String) Handles _cycleSoakEditor.Change
    Try
      If _controller Is Nothing Then
        Exit Sub
      End If

      ' Set before the active-cell check, so _intertemValue changes even when the next line exits
      ' without writing anything.
      _intertemValue = _cycleSoakEditor.CvtTimeToInt(selectedText)

      Dim strCurrentCol As String
      If Not grdETSettings.ActiveCell Is Nothing Then strCurrentCol = grdETSettings.ActiveCell.Column.Key Else Exit Sub

      'To Set a particular value for multiple SSGs for "MainSite"
      If mSelectedCellRow > Me._numStations - 1 Then
        If _controller.ControllerType = ControllerType_e.ACC OrElse _
           _controller.ControllerType = ControllerType_e.ACCDecoder Then

          If CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).Count > 0 Then
            If mMouseButton = MouseButtons.Left Then
              ' Comparison is case-insensitive under Option Compare Text. A column key other than
              ' Cycle or Soak writes nothing on a left click.
              If strCurrentCol = "Cycle" Then
                CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).CycleTime = _intertemValue
              ElseIf strCurrentCol = "Soak" Then
                CType(_controller, ACCController).SSGList(mSelectedCellRow - Me._numStations).SoakTime = _intertemValue
              End If
            ElseIf mMouseButton = MouseButtons.Right Then
              ' The right-click path passes the time without checking the column, so the bulk
              ' setter receives it whichever column is active.
              _trivalue = _intertemValue
              SetMassiveCellValue(CDec(_intertemValue))
            End If
          End If
        End If
      Else
        'To Set a particular value for multiple stations
        If mMouseButton = MouseButtons.Left Then
          If strCurrentCol = "Cycle" Then
            _controller.StationList.Item(mSelectedCellRow).CycleTime = _intertemValue
          ElseIf strCurrentCol = "Soak" Then
            _controller.StationList.Item(mSelectedCellRow).SoakTime = _intertemValue
          End If
        ElseIf mMouseButton = MouseButtons.Right Then
          _trivalue = _intertemValue
          SetMassiveCellValue(CDec(_intertemValue))
        End If
      End If

    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Sub

#End Region

#End Region

  ''' <summary>
  ''' Editor setup runs before the designer's InitializeComponent, on controls already created by
  ''' the field initializers.
  ''' </summary>
  Public Sub New()
    InitializeEditors()
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Maps combo text to the sprinkler enum, ignoring case. Text that matches no case returns the
  ''' enum's default value rather than failing.
  ''' </summary>
  Private Function GetSprinklerType(ByVal sprinklerText As String) As ETCalc.ETCalc.eSprinklerType
    Dim sprinklerType As ETCalc.ETCalc.eSprinklerType
    Try
      Select Case sprinklerText
        Case "Bubbler"
          sprinklerType = ETCalc.ETCalc.eSprinklerType.Bubbler
        Case "MP Rotator"
          sprinklerType = ETCalc.ETCalc.eSprinklerType.MP_ROTATOR
        Case "Custom"
          sprinklerType = ETCalc.ETCalc.eSprinklerType.Custom
        Case "Drip"
          sprinklerType = ETCalc.ETCalc.eSprinklerType.Drip
        Case "Rotor"
          sprinklerType = ETCalc.ETCalc.eSprinklerType.Rotor
        Case "Spray"
          sprinklerType = ETCalc.ETCalc.eSprinklerType.Spray
      End Select
      Return sprinklerType
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Function

  ''' <summary>
  ''' Produces the display name for a soil type. A value with no case returns Nothing.
  ''' </summary>
  Private Function GetSoilTypeText(ByVal soilType As ETCalc.ETCalc.eSoilType) As String
    Dim soilText As String = Nothing
    Try
      Select Case soilType
        Case ETCalc.ETCalc.eSoilType.SOIL_SAND
          soilText = "Sand"
        Case ETCalc.ETCalc.eSoilType.SOIL_LOAMSAND
          soilText = "Loam Sand"
        Case ETCalc.ETCalc.eSoilType.SOIL_SANDLOAM
          soilText = "Sand Loam"
        Case ETCalc.ETCalc.eSoilType.SOIL_LOAM
          soilText = "Loam"
        Case ETCalc.ETCalc.eSoilType.SOIL_CLAYLOAM
          soilText = "Clay Loam"
        Case ETCalc.ETCalc.eSoilType.SOIL_SILT
          soilText = "Silt"
        Case ETCalc.ETCalc.eSoilType.SOIL_SILTCLAY
          soilText = "Silt Clay"
        Case ETCalc.ETCalc.eSoilType.SOIL_CLAY
          soilText = "Clay"
      End Select
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
    Return soilText
  End Function

  ''' <summary>
  ''' Inverse of GetSoilTypeText, so each name it produces maps back to the same enum. Unknown text,
  ''' or an exception after the handler runs, yields the enum's default value.
  ''' </summary>
  Private Function GetSoilType(ByVal soilText As String) As ETCalc.ETCalc.eSoilType
    Dim soilType As ETCalc.ETCalc.eSoilType
    Try
      Select Case soilText
        Case "Sand"
          soilType = ETCalc.ETCalc.eSoilType.SOIL_SAND
        Case "Loam Sand"
          soilType = ETCalc.ETCalc.eSoilType.SOIL_LOAMSAND
        Case "Sand Loam"
          soilType = ETCalc.ETCalc.eSoilType.SOIL_SANDLOAM
        Case "Loam"
          soilType = ETCalc.ETCalc.eSoilType.SOIL_LOAM
        Case "Clay Loam"
          soilType = ETCalc.ETCalc.eSoilType.SOIL_CLAYLOAM
        Case "Silt"
          soilType = ETCalc.ETCalc.eSoilType.SOIL_SILT
        Case "Silt Clay"
          soilType = ETCalc.ETCalc.eSoilType.SOIL_SILTCLAY
        Case "Clay"
          soilType = ETCalc.ETCalc.eSoilType.SOIL_CLAY
      End Select
      Return soilType
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Function

  ''' <summary>
  ''' Sun texts come from the localized string table, so the result follows the current language and
  ''' must match what GetSunExposure compares against.
  ''' </summary>
  Private Function GetSunExposureText(ByVal sunExposure As ETCalc.ETCalc.eSunExposure) As String
    Dim sunText As String = Nothing
    Try
      Select Case sunExposure
        Case ETCalc.ETCalc.eSunExposure.SHADE_FULL
          sunText = GenericCommManager.I18n.GetString("TEST_FULLSHA_187")
        Case ETCalc.ETCalc.eSunExposure.SHADE_PART
          sunText = GenericCommManager.I18n.GetString("IMMS_PARTSHA_2068")
        Case ETCalc.ETCalc.eSunExposure.SUN_FULL
          sunText = GenericCommManager.I18n.GetString("TEST_FULLSUN_184")
        Case ETCalc.ETCalc.eSunExposure.SUN_PART
          sunText = GenericCommManager.I18n.GetString("IMMS_PARTSUN_2069")
      End Select
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
    Return sunText
  End Function

  ''' <summary>
  ''' Each Case fetches a localized string and tests it in order until one matches. Unmatched text
  ''' returns the enum's default value.
  ''' </summary>
  Private Function GetSunExposure(ByVal sunText As String) As ETCalc.ETCalc.eSunExposure
    Dim sunExposure As ETCalc.ETCalc.eSunExposure
    Try
      Select Case sunText
        Case GenericCommManager.I18n.GetString("TEST_FULLSHA_187")
          sunExposure = ETCalc.ETCalc.eSunExposure.SHADE_FULL
        Case GenericCommManager.I18n.GetString("IMMS_PARTSHA_2068")
          sunExposure = ETCalc.ETCalc.eSunExposure.SHADE_PART
        Case GenericCommManager.I18n.GetString("TEST_FULLSUN_184")
          sunExposure = ETCalc.ETCalc.eSunExposure.SUN_FULL
        Case GenericCommManager.I18n.GetString("IMMS_PARTSUN_2069")
          sunExposure = ETCalc.ETCalc.eSunExposure.SUN_PART
      End Select
      Return sunExposure
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Function

  ''' <summary>
  ''' Only the two maturity values have text. Any other value returns Nothing.
  ''' </summary>
  Private Function GetMaturityText(ByVal maturity As ETCalc.ETCalc.eMaturity) As String
    Dim maturityText As String = Nothing
    Try
      Select Case maturity
        Case ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT
          maturityText = "Established"
        Case ETCalc.ETCalc.eMaturity.NEW_PLANT
          maturityText = "New"
      End Select
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
    Return maturityText
  End Function

  ''' <summary>
  ''' Inverse of GetMaturityText. Text other than Established or New, in any letter case, returns
  ''' the enum's default value.
  ''' </summary>
  Private Function GetMaturity(ByVal maturityText As String) As ETCalc.ETCalc.eMaturity
    Dim maturity As ETCalc.ETCalc.eMaturity
    Try
      Select Case maturityText
        Case "Established"
          maturity = ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT
        Case "New"
          maturity = ETCalc.ETCalc.eMaturity.NEW_PLANT
      End Select
      Return maturity
    Catch exp As Exception
      mobjErrorHandler.HandleException(exp, True)
    End Try
  End Function

End Class
