' Sets up and maintains the grdETSettings grid of ctlETSettings and keeps it in step with the
' current _controller. Horizontal scrolling stores the column scroll position on _controller, and
' InitializeLayout reads it back after each layout so the view returns to where the user left it.
' InitializeLayout also fixes each column's order, width, caption and alignment, then applies the
' user's column visibility and hides the cycle/soak columns for one controller type.
' Double-clicking a single selected cell enters edit mode, committed row edits are followed by
' UpdateControllerForET, and committing a plant-type choice hides every cell editor control in one
' step.
Imports Infragistics.Win.UltraWinGrid
Imports IMMSControlsSupport
Imports IMSCore.CoreFramework
Imports ControllerEmulation
Imports IMSCore.IMMSEnums
Imports GenericCommManager
Imports L337Toolkit
Partial Public Class ctlETSettings
    Inherits System.Windows.Forms.UserControl

    'Private Items
#Region "PRIVATE OBJECTS FOR GRIDS"
    ''' <summary>
    ''' Set to MouseButtons.Left on each grid double-click and copied into mMouseButton at the same
    ''' time.
    ''' </summary>
    Private _editMouseButton As MouseButtons
    ''' <summary>
    ''' Only hidden at the start of each grid layout, so a pick list left open does not stay over a
    ''' grid that is being rebuilt.
    ''' </summary>
    Private _pickList As Control
#End Region

    ''' <summary>
    ''' Records the new horizontal position so that grdETSettings_InitializeLayout can put it back
    ''' on the active column scroll region after the layout is rebuilt. Nothing is stored while no
    ''' controller is loaded.
    ''' </summary>
    Private Sub grdETSettings_AfterColRegionScroll(ByVal d As Object, ByVal e As Infragistics.Win.UltraWinGrid.ColScrollRegionEventArgs) Handles grdETSettings.AfterColRegionScroll
        Try
            'Update current controller object with scroll position
            If _controller Is Nothing Then Return
            'Record the scroll position in the current controller
            _controller.ColRegionScrollPos = e.ColScrollRegion.Position
        Catch ex As Exception
            ' Every handler here sends exceptions to _errorHandler instead of letting them escape
            ' the grid's event.
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the grid commits a row's edits, so UpdateControllerForET is called once per
    ''' committed row rather than once per cell change.
    ''' </summary>
    Private Sub grdETSettings_AfterRowUpdate(ByVal d As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles grdETSettings.AfterRowUpdate
        Try
            UpdateControllerForET()
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Together with CellClickAction.CellSelect set in InitializeLayout, a single click only
    ''' selects a cell, and editing starts on a double-click.
    ''' </summary>
    Private Sub grdETSettings_DoubleClick(ByVal d As Object, ByVal e As System.EventArgs) Handles grdETSettings.DoubleClick
        Try
            _editMouseButton = MouseButtons.Left
            mMouseButton = _editMouseButton
            'Catch cases of invalid selection
            If _controller Is Nothing Then Return
            ' Zero or several selected cells leave the grid as it is, because EnterEditMode needs
            ' one clear target cell.
            If grdETSettings.Selected.Cells.Count <> 1 Then Exit Sub

            Dim gr As Infragistics.Win.UltraWinGrid.UltraGrid = grdETSettings
            'Handle double click to enter edit mode
            gr.PerformAction(UltraGridAction.EnterEditMode)

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Guard order matters here: no controller, no columns yet, or no data source each stop the
    ''' method before any named column is touched. In the last case unbound columns are also
    ''' cleared.
    ''' </summary>
    Private Sub grdETSettings_InitializeLayout(ByVal d As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdETSettings.InitializeLayout
        Try
            'hide picklist on layout load
            If _pickList IsNot Nothing Then _pickList.Hide()
            ' Clicking a cell selects it without starting an edit. The double-click handler starts
            ' the edit.
            e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
            e.Layout.UseFixedHeaders = True
            e.Layout.Override.FixedHeaderIndicator = FixedHeaderIndicator.Button

            'Set-up grid appearance
            If _controller Is Nothing Then Return
            ' Layout can fire before the band has any columns. Stopping here avoids looking up
            ' named columns that do not exist yet.
            If grdETSettings.DisplayLayout.Bands(0).Columns.Count = 0 Then Return
            If grdETSettings.DataSource Is Nothing Then
                e.Layout.Bands(0).Columns.ClearUnbound()
                Return
            End If

            'Loop to set column properties
            Dim i As Integer
            ' Every column is centred first, and Name is later set back to left alignment.
            For i = 0 To grdETSettings.DisplayLayout.Bands(0).Columns.Count - 1
                grdETSettings.DisplayLayout.Bands(0).Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            Next i

            'Name Column
            grdETSettings.DisplayLayout.Bands(0).Columns("Name").Header.VisiblePosition = 1
            ' With UseFixedHeaders on, the fixed Name column stays in view while the other columns
            ' scroll horizontally.
            grdETSettings.DisplayLayout.Bands(0).Columns("Name").Header.Fixed = True
            grdETSettings.DisplayLayout.Bands(0).Columns("Name").Width = 120
            grdETSettings.DisplayLayout.Bands(0).Columns("Name").MinWidth = 50
            grdETSettings.DisplayLayout.Bands(0).Columns("Name").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            grdETSettings.DisplayLayout.Bands(0).Columns("Name").Header.Caption = I18n.GetString("FRMC_NAME_294")
            'Program Column
            grdETSettings.DisplayLayout.Bands(0).Columns("Program").Header.VisiblePosition = 2
            grdETSettings.DisplayLayout.Bands(0).Columns("Program").Width = 120
            grdETSettings.DisplayLayout.Bands(0).Columns("Program").MinWidth = 50
            grdETSettings.DisplayLayout.Bands(0).Columns("Program").Header.Caption = I18n.GetString("CTLA_PROGRAM_1213")
            'Deficit Percentage
            Try
                grdETSettings.DisplayLayout.Bands(0).Columns("DeficitPercentage").Header.VisiblePosition = 3
                grdETSettings.DisplayLayout.Bands(0).Columns("DeficitPercentage").Header.Caption = I18n.GetString("CTLE_DEP_1462")
                grdETSettings.DisplayLayout.Bands(0).Columns("DeficitPercentage").Width = 42
                grdETSettings.DisplayLayout.Bands(0).Columns("DeficitPercentage").MaxWidth = 42
                ' Equal width, MaxWidth and MinWidth lock the column at 42 pixels, so the user
                ' cannot resize it.
                grdETSettings.DisplayLayout.Bands(0).Columns("DeficitPercentage").MinWidth = 42

                ' N1 shows one decimal place. For example, a value of 12.345 displays as 12.3.
                grdETSettings.DisplayLayout.Bands(0).Columns("DeficitPercentage").Format = "N1"
            Catch ex As Exception
                _errorHandler.HandleException(ex, True)
            End Try
            'Max Deficit
            grdETSettings.DisplayLayout.Bands(0).Columns("Deficit").Header.VisiblePosition = 4
            grdETSettings.DisplayLayout.Bands(0).Columns("Deficit").MinWidth = 50
            'ET Given Pct
            grdETSettings.DisplayLayout.Bands(0).Columns("Pct").Header.VisiblePosition = 5
            grdETSettings.DisplayLayout.Bands(0).Columns("Pct").Header.Caption = I18n.GetString("CTLE_ETPCT_1463")
            grdETSettings.DisplayLayout.Bands(0).Columns("Pct").Width = 70
            grdETSettings.DisplayLayout.Bands(0).Columns("Pct").MinWidth = 50
            'Cycle
            grdETSettings.DisplayLayout.Bands(0).Columns("Cycle").Header.VisiblePosition = 6
            grdETSettings.DisplayLayout.Bands(0).Columns("Cycle").MinWidth = 50
            grdETSettings.DisplayLayout.Bands(0).Columns("Cycle").Header.Caption = I18n.GetString("CTLE_CYCLE_2090")
            'Soak
            grdETSettings.DisplayLayout.Bands(0).Columns("Soak").Header.VisiblePosition = 7
            grdETSettings.DisplayLayout.Bands(0).Columns("Soak").MinWidth = 50
            grdETSettings.DisplayLayout.Bands(0).Columns("Soak").Header.Caption = I18n.GetString("CTLE_SOAK_2091")
            'Cycle/Soak mode
            grdETSettings.DisplayLayout.Bands(0).Columns("CycleSoakMode").Header.VisiblePosition = 8
            grdETSettings.DisplayLayout.Bands(0).Columns("CycleSoakMode").Width = 115
            grdETSettings.DisplayLayout.Bands(0).Columns("CycleSoakMode").Header.Caption = I18n.GetString("CTLE_CYCLESO_1464")
            grdETSettings.DisplayLayout.Bands(0).Columns("CycleSoakMode").MinWidth = 50
            'Plant Type
            grdETSettings.DisplayLayout.Bands(0).Columns("PlantType").Header.VisiblePosition = 9
            grdETSettings.DisplayLayout.Bands(0).Columns("PlantType").Header.Caption = I18n.GetString("CTLP_PLANTTY_1570")
            grdETSettings.DisplayLayout.Bands(0).Columns("PlantType").MinWidth = 50
            'Maturity
            grdETSettings.DisplayLayout.Bands(0).Columns("Maturity").Header.VisiblePosition = 10
            grdETSettings.DisplayLayout.Bands(0).Columns("Maturity").MinWidth = 50
            grdETSettings.DisplayLayout.Bands(0).Columns("Maturity").Header.Caption = I18n.GetString("CTLE_MATURIT_2092")
            'Slope Pct
            grdETSettings.DisplayLayout.Bands(0).Columns("SlopePct").Header.VisiblePosition = 11
            grdETSettings.DisplayLayout.Bands(0).Columns("SlopePct").Width = 70
            grdETSettings.DisplayLayout.Bands(0).Columns("SlopePct").Header.Caption = I18n.GetString("CTLE_SLOPE_1465")
            grdETSettings.DisplayLayout.Bands(0).Columns("SlopePct").MinWidth = 50
            'Soil
            grdETSettings.DisplayLayout.Bands(0).Columns("Soil").Header.VisiblePosition = 12
            grdETSettings.DisplayLayout.Bands(0).Columns("Soil").Width = 70
            grdETSettings.DisplayLayout.Bands(0).Columns("Soil").MinWidth = 50
            grdETSettings.DisplayLayout.Bands(0).Columns("Soil").Header.Caption = I18n.GetString("CTLE_SOIL_2093")
            'Sun
            grdETSettings.DisplayLayout.Bands(0).Columns("Sun").Header.VisiblePosition = 13
            grdETSettings.DisplayLayout.Bands(0).Columns("Sun").Width = 80
            grdETSettings.DisplayLayout.Bands(0).Columns("Sun").MinWidth = 50
            grdETSettings.DisplayLayout.Bands(0).Columns("Sun").Header.Caption = I18n.GetString("FORM_SUN_81")
            'Sprinkler Type
            grdETSettings.DisplayLayout.Bands(0).Columns("SprinklerType").Header.VisiblePosition = 14
            grdETSettings.DisplayLayout.Bands(0).Columns("SprinklerType").Header.Caption = I18n.GetString("CTLE_SPRINKL_1466")
            grdETSettings.DisplayLayout.Bands(0).Columns("SprinklerType").Width = 120
            grdETSettings.DisplayLayout.Bands(0).Columns("SprinklerType").MinWidth = 50
            'Precip
            grdETSettings.DisplayLayout.Bands(0).Columns("Precip").Header.VisiblePosition = 15
            grdETSettings.DisplayLayout.Bands(0).Columns("Precip").MinWidth = 50
            grdETSettings.DisplayLayout.Bands(0).Columns("Precip").Header.Caption = I18n.GetString("CTLE_PRECIP_2094")
            ' Precip and Deficit captions depend on the site's flow unit. Gallons gets one pair of
            ' captions and every other unit gets the other pair, so this replaces the Precip
            ' caption set just above. Deficit gets its only caption here.
            If (Controller.Site.System.WaterFlowUnit = FlowUnit_e.Gallons) Then
                grdETSettings.DisplayLayout.Bands(0).Columns("Precip").Header.Caption = I18n.GetString("CTLE_PRECIPI_2095")
                grdETSettings.DisplayLayout.Bands(0).Columns("Deficit").Header.Caption = I18n.GetString("CTLE_DEFICIT_1467")
            Else
                grdETSettings.DisplayLayout.Bands(0).Columns("Precip").Header.Caption = I18n.GetString("CTLE_PRECIPM_2096")
                grdETSettings.DisplayLayout.Bands(0).Columns("Deficit").Header.Caption = I18n.GetString("CTLE_DEFICIT_1468")
            End If
            'Efficiency
            grdETSettings.DisplayLayout.Bands(0).Columns("Efficiency").Header.VisiblePosition = 16
            grdETSettings.DisplayLayout.Bands(0).Columns("Efficiency").MinWidth = 50
            grdETSettings.DisplayLayout.Bands(0).Columns("Efficiency").Header.Caption = I18n.GetString("CTLE_EFFICIE_2097")
            'Column visibility
            For Each col As ETColumn In _columnVisibility
                ' Hidden is the inverse of the stored Visible flag. Names that are not columns of
                ' the band are skipped through Exists, so an entry with no matching column causes
                ' no error.
                If grdETSettings.DataSource IsNot Nothing AndAlso grdETSettings.DisplayLayout.Bands(0).Columns.Exists(col.Column) Then grdETSettings.DisplayLayout.Bands(0).Columns(col.Column).Hidden = (Not col.Visible)
            Next
            'Hide the cycle and soak columns for these controller types
            If _controller.ControllerType = ControllerType_e.None Then
                grdETSettings.DisplayLayout.Bands(0).Columns("Cycle").Hidden = True
                grdETSettings.DisplayLayout.Bands(0).Columns("Soak").Hidden = True
                grdETSettings.DisplayLayout.Bands(0).Columns("CycleSoakMode").Hidden = True
            End If

            'Restore the scroll region position
            Try

                ' Puts back the position saved by grdETSettings_AfterColRegionScroll. It has its
                ' own handler, so a failure here is reported on its own.
                grdETSettings.ActiveColScrollRegion.Position = _controller.ColRegionScrollPos
            Catch ex As Exception
                _errorHandler.HandleException(ex, True)
            End Try

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
        'End Set grid appearance

    End Sub

    ''' <summary>
    ''' Committing a plant-type choice hides all of the cell editor controls, including the
    ''' plant-type box itself, so none of them stays over the grid after the choice is made.
    ''' </summary>
    Private Sub _plantType_SelectionChangeCommitted() Handles _plantType.SelectionChangeCommitted
        Try
            'Hide all controls when not used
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
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
