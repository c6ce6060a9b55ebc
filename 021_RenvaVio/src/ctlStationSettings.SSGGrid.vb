Option Compare Text

Imports IMSCore
Imports RenvaVio.IMMSControlsSupport
Imports ControllerEmulation.SharedLib
Imports GenericCommManager
Imports L337Toolkit

Partial Public Class ctlStationSettings
    Inherits System.Windows.Forms.UserControl

    ' Station device we are working with
    Private _stationDevice As ControllerEmulation.IStationDevice

    ' The editor control that is currently used to modify the values of the grid
    Private _deviceToModify As System.Windows.Forms.Control

    ' Generic value that the station/SSG's property will be changed to
    Private _generalValue As Integer

    ' General value used to set a decimal 
    Private _decimalValue As Decimal

    ' The current row that was selected
    Private _rowIndex As Integer

    ' This event is used to notify the parent that necessary changes have been made

    ' Flag that is used when the flow unit changes
    Private _multipleCellsChanged As Boolean

    ' used to store the active SSG on the grid
    Private _activeSSG As IMSCore.CoreFramework.SSG

    ' Stores the values of the multiple cell selection in an array
    Private _ssgDeviceIdAndName As Integer()

    ' Used to store values for multiple cells and then set them in an array that will be 
    ' utilized for that station/sgg
    Private _multipleStationsValue As Decimal

    ' Value entered for multiple SSG cells
    Private _multipleRowIndex As Integer

    '' The button that has been pressed, in the case of multiple cells this will be our left mouse button selection
    Private _buttonDown As MouseButtons

    '' A integer value that stores the initial SSG row selected for later resetting active row
    Private _ssgInitialDeviceId As Integer

    ' Unexpected error handler
    Private _errorHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlStationSettings")

    Private _mode As SSGViewMode


#Region " form and collection editor and multiselecting grid code"
    ' Function will display the cycle/soak editor for an SSG
    Private Sub grdSSGs_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdSSGs.BeforeEnterEditMode

        ' The u_iElement is the UI element of the active cell
        Dim u_iElement As Infragistics.Win.UIElement
        Dim col As String

        Try
            ' First get the active SSG object from the grid
            _activeSSG = getSSGFromGrid()
            ' The mode cell (grdSSGs_CellChange) and the cycle/soak editor
            ' (_cycleSoakEditorSSG_Change) write the group through these names.
            Spot = _activeSSG

            ' Show the members of the active SSG, if there is one
            If _activeSSG IsNot Nothing Then
                populateSSGMembersFromDeviceId(_activeSSG)
                SSGNumber = _activeSSG.LocalID - 1
            Else
                lvwSSGMembers.Items.Clear()
            End If

            'Get the column Header and save the row Index
            u_iElement = Me.grdSSGs.ActiveCell.GetUIElement()
            ' The flow unit, delay and limit handlers pick their station by the station grid's
            ' row (_activeRowIdx), not by this SSG row.
            _rowIndex = Me.grdSSGs.ActiveCell.Row.Index

            col = grdSSGs.ActiveCell.Column.Key

            Select Case col.ToUpper

                Case "CYCLESOAKMODE"
                    ' CycleSoakMode is not cancelled, so the grid's own dropdown list edits it.
                    ' Name and Flow also fall through to the built-in editor.
                    Exit Select

                Case "CYCLE"
                    If (_activeSSG.CycleSoadMode = CycleSoakMode.Auto) Then
                        ShowCycleSoakDisabledMessage()
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' If the active SSG has been found, set the editor and then continue
                    Me._cycleSoakEditorSSG.Location = New Point(u_iElement.RectInsideBorders.Left, u_iElement.RectInsideBorders.Top)
                    ' The editor is sized to the cell's inner rectangle so it covers exactly the
                    ' cell being edited.
                    Me._cycleSoakEditorSSG.Height = u_iElement.RectInsideBorders.Height
                    Me._cycleSoakEditorSSG.Width = u_iElement.RectInsideBorders.Width
                    Me._cycleSoakEditorSSG.ControlType = ctlCycleSoakEditor.EditorType.Cycle
                    ' The cell's current text becomes the editor's starting value.
                    Me._cycleSoakEditorSSG.Text = CType(grdSSGs.ActiveCell.Value, String)
                    Me._cycleSoakEditorSSG.Visible = True
                    Me._deviceToModify = Me._cycleSoakEditorSSG
                    ' Cancelling the grid's own edit mode keeps the cell's built-in editor closed,
                    ' so the cycle/soak editor laid over the cell is the only editor, and its
                    ' Change event applies the value.
                    e.Cancel = True
                    Exit Sub

                Case "SOAK"
                    If (_activeSSG.CycleSoadMode = CycleSoakMode.Auto) Then
                        ShowCycleSoakDisabledMessage()
                        e.Cancel = True
                        Exit Sub
                    End If

                    'If the active SSG exists, run the following
                    Me._cycleSoakEditorSSG.Location = New Point(u_iElement.RectInsideBorders.Left, u_iElement.RectInsideBorders.Top)
                    Me._cycleSoakEditorSSG.Height = u_iElement.RectInsideBorders.Height
                    Me._cycleSoakEditorSSG.Width = u_iElement.RectInsideBorders.Width
                    Me._cycleSoakEditorSSG.ControlType = ctlCycleSoakEditor.EditorType.Soak
                    Me._cycleSoakEditorSSG.Text = CType(grdSSGs.ActiveCell.Value, String)
                    Me._cycleSoakEditorSSG.Visible = True
                    Me._deviceToModify = Me._cycleSoakEditorSSG
                    e.Cancel = True
                    Exit Sub
            End Select

        Catch err As Exception

            ' Handle the exception
            _errorHandler.HandleException(err, True)
        End Try

    End Sub

    '' Function when the layout is initialized, will ensure that after returning to a specific screen view
    '' correct values are displayed
    Private Sub grdSSGs_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdSSGs.InitializeLayout

        Try
            ' Select cells when they are clicked
            e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect

            ' Ensure that there is a controller on which we have to bind to the SSG grid
            If (Me.Controller IsNot Nothing) Then
                ' Check to make sure that we have the SSGs gridbox that is populated
                If (grdSSGs.DisplayLayout.Bands(0).Columns.Count = 0) Then Exit Sub

                ' If there is no valid data source yet value is still 0 and condition will return 
                If (Me.grdSSGs.DataSource Is Nothing) Then
                    ' Without a data source, unbound columns are removed so no stale columns stay
                    ' visible.
                    e.Layout.Bands(0).Columns.ClearUnbound()
                    Exit Sub
                End If

                ' Set all column elements to be centered
                Dim i As Integer
                For i = 0 To Me.grdSSGs.DisplayLayout.Bands(0).Columns.Count() - 1 Step 1
                    ' Every column is centred first, and Name is switched to left alignment below
                    ' for ACC controllers.
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
                Next

                ' Only ACC controllers get the SSG columns named, placed and shown.
                If (TypeOf (Me.Controller) Is IMSCore.CoreFramework.ACCController) Then
                    ' Make sure SSGs Name is visible
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Name").Header.VisiblePosition = 1
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Name").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Name").Width = 90
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Name").Hidden = False
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Name").Header.Caption = I18n.GetString("FRMC_NAME_294")

                    'Also make sure SSG's are allowed to be changed with Cycle/Soak Settings
                    'Set Cycle to the Correct Position
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Cycle").Header.VisiblePosition = 2
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Cycle").Hidden = False
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Cycle").Width = 52
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Cycle").Header.Caption = I18n.GetString("CTLE_CYCLE_2090")

                    'Set Soak to the Correct Position
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Soak").Header.VisiblePosition = 3
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Soak").Hidden = False
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Soak").Header.Caption = I18n.GetString("CTLE_SOAK_2091")
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Soak").Width = 52

                    ' Build ValueList for dropdown
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("CycleSoakMode").Header.VisiblePosition = 4
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("CycleSoakMode").Header.Caption = I18n.GetString("CTLE_CYCLESO_1464")
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("CycleSoakMode").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("CycleSoakMode").ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.OnCellActivate
                    Dim dropDownItems As New Infragistics.Win.ValueList
                    Dim modes As ControllerEmulation.SharedLib.CycleSoakMode() = CType([Enum].GetValues(GetType(ControllerEmulation.SharedLib.CycleSoakMode)), ControllerEmulation.SharedLib.CycleSoakMode())

                    Dim sMode As String

                    ' Disabled gets one caption and every other mode gets a second one, so several
                    ' modes can share a caption. Items store the enum value, not the text.
                    For Each mode As ControllerEmulation.SharedLib.CycleSoakMode In modes
                        If (mode = CycleSoakMode.Auto) Then
                            sMode = I18n.GetString("IMMS_AUTO_2063")
                        Else
                            sMode = I18n.GetString("CTLS_MANUAL_1661")
                        End If
                        dropDownItems.ValueListItems.Add(mode, sMode)
                    Next

                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("CycleSoakMode").ValueList = dropDownItems
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("CycleSoakMode").Hidden = False
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("CycleSoakMode").Width = 95

                    'Set Flow to the Correct Position
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Flow").Header.VisiblePosition = 5
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Flow").Hidden = False
                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Flow").Header.Caption = I18n.GetString("FRMD_FLOW_332")

                    Me.grdSSGs.DisplayLayout.Bands(0).Columns.Item("Name").Nullable = Infragistics.Win.UltraWinGrid.Nullable.EmptyString
                    ' _ssgInitialDeviceId is used as a row position in the grid, not looked up as
                    ' a device ID.
                    Me.grdSSGs.ActiveRowScrollRegion.FirstRow = Me.grdSSGs.Rows(_ssgInitialDeviceId)

                End If
            End If
        Catch nullE As System.NullReferenceException
            'Do nothing because this will not be a problem for us 

        Catch ex As Exception

            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cmbFlowDesignation_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _flowDesignation.SelectionChangeCommitted
        ' Since this dropdown is modified not via the grid data source, I have to update the 
        ' station object manually.
        Try
            If (Me._Controller IsNot Nothing) Then
                If (TypeOf (Me.Controller) Is IMSCore.CoreFramework.ACCController) Then
                    ' The combo box is not bound, so its text is written into the row, and the
                    ' update routine is then called directly with that row to push the row into
                    ' the station.
                    Me.gridStations.ActiveRow.Cells.Item("FlowDesignation").Value = Me._flowDesignation.SelectedItem.ToString
                    gridStations_AfterCellUpdate(Me.gridStations.ActiveRow)
                End If
            End If
        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub cmbFlowUnit_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles _flowUnit.SelectionChangeCommitted
        ' Since this dropdown is modified not via the grid data source, I have to update the 
        ' station object manually.
        Try
            If (Me._Controller IsNot Nothing) Then

                ' _activeRowIdx indexes StationList directly. It is the station grid row that last
                ' entered edit mode, and the grid's rows are in station list order.
                Me._Controller.StationList(_activeRowIdx).WaterFlowSetting = Me.getIntFlowUnits(Me._flowUnit.SelectedItem.ToString)
                UpdateUnitInColumnHeader()
                ' Or evaluates both comparisons. Only these two controller types get their flow
                ' values rechecked after a unit change.
                If Me._Controller.ControllerType = IMMSEnums.ControllerType_e.PROC Or Me._Controller.ControllerType = IMMSEnums.ControllerType_e.ICC Then
                    ' 1 is passed after a multi-cell change, 0 otherwise.
                    If _multipleCellsChanged = True Then
                        setCheckTheCorrectFlowValueBasedOnUnit(1)
                    Else
                        setCheckTheCorrectFlowValueBasedOnUnit(0)
                    End If
                End If

            End If
        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    '' Whenever the selection in the SSG grid changes, show the members of the active SSG
    Private Sub grdSSGs_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles grdSSGs.AfterSelectChange
        Try
            If Me.Controller IsNot Nothing Then

                ' Capture grid row and get activeSSG if it exists
                ' If value is nothing then no SSG was found
                _activeSSG = CType(grdSSGs.ActiveRow.Tag, IMSCore.CoreFramework.SSG)
                ' An active row with no SSG in its Tag clears the member list.
                If _activeSSG IsNot Nothing Then
                    populateSSGMembersFromDeviceId(_activeSSG)
                Else
                    lvwSSGMembers.Items.Clear()
                End If
            End If

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    '' Whenever the ssg grid is double clicked, it will select all the cells with the same Column Key
    '' if none are selected, it will let the user select and then double click again to select all cells
    '' with the same key. 
    Private Sub grdSSGs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSSGs.DoubleClick


        Try
            If grdSSGs.Selected.Cells.Count >= 1 Then
                ' Double-click extends the selection across a range in every column except Flow.
                If Not grdSSGs.ActiveCell.Column.Key = "Flow" Then
                    grdSSGs.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.SelectCellRange)
                End If
            End If


        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "Device List Handlers "
    '' While we are interacting with the SSG grid, we have to ensure that the name is not longer
    '' than allowed and that the parent is notified of the change.
    Private Sub grdSSGs_BeforeExitEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventArgs) Handles grdSSGs.BeforeExitEditMode
        Try

            If (Me.Controller IsNot Nothing) Then

                ' Only when no cells are multi-selected
                If (Me.grdSSGs.Selected.Cells.Count = 0) Then

                    Dim key As String = Me.grdSSGs.ActiveCell.Column.Key
                    If (key = "Cycle") Then
                        ' Cycle values are applied by the cycle/soak editor
                    ElseIf (key = "Soak") Then
                        ' Soak values are applied by the cycle/soak editor

                    Else

                        If (key = "Name") Then
                            If (Len(Me.grdSSGs.ActiveCell.Text) > 0) Then
                                ' Names are cut to 12 characters, so a 15-character name keeps its
                                ' first 12. Empty text is stored as an empty string, which matches
                                ' the Name column's Nullable.EmptyString setting.
                                Me.grdSSGs.ActiveCell.Value = Strings.Left(Me.grdSSGs.ActiveCell.Text, 12)
                            Else
                                Me.grdSSGs.ActiveCell.Value = ""
                            End If

                        End If

                    End If


                    ' The parent is notified on every single-cell exit, including Cycle and Soak,
                    ' whether or not the value changed.
                    RaiseEvent ValueChanged(Me)
                End If

            End If
        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try

    End Sub
#End Region


#Region "Grid Tranformation logic "
    '' This function will enable the use to perform cell selects on multiple cells
    Private Sub grdSSGs_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdSSGs.MouseUp
        Dim ssgName As String = Nothing
        Dim boolAlerted As Boolean = True
        Try

            If (Me.grdSSGs.ActiveCell Is Nothing) Then Exit Sub

            Dim key As String = Me.grdSSGs.ActiveCell.Column.Key

            ' Clearing the field first means that if the Tag cast throws, the field is left as
            ' Nothing and no earlier SSG is kept.
            _activeSSG = Nothing

            '' Capture grid row and get activeSSG if it exists
            '' If value is nothing then no SSG was found
            _activeSSG = CType(grdSSGs.ActiveRow.Tag, IMSCore.CoreFramework.SSG)

            If _activeSSG Is Nothing Then Exit Sub

            boolAlerted = ValidateSelectedSSGCells(ssgName, True)

            ' And evaluates both operands. The block runs only when cells are selected and
            ' validation did not return False.
            If (grdSSGs.Selected.Cells.Count > 0 And boolAlerted <> False) Then
                If (e.Button = MouseButtons.Right) Then

                    ' Find the last cell that has been selected on the grid and activate it
                    Dim i As Integer = grdSSGs.Selected.Cells.Count - 1
                    ' The last selected cell is made active so its UI element, and the range
                    ' selection that follows, start from it.
                    grdSSGs.Selected.Cells(i).Activated = True
                    ' get ui element of the active cell
                    Dim u_iElement As Infragistics.Win.UIElement = Me.grdSSGs.ActiveCell.GetUIElement()
                    If u_iElement Is Nothing Then Exit Sub

                    If grdSSGs.Selected.Cells.Count >= 1 Then
                        If Not grdSSGs.ActiveCell.Column.Key = "Flow" Then
                            grdSSGs.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.SelectCellRange)
                        End If
                    End If

                End If


            Else
                ' The multi-cell editor is hidden whenever there is no selection or validation
                ' fails.
                Me._nudMultipleCellsEdit_ForSSGs.Visible = False
            End If

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    ' Function will lazily remove the value clicked element once the cell is deactivated
    Private Sub grdSSGs_AfterExitEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSSGs.AfterExitEditMode
        Try
            ' The SSG multi-cell editor is hidden on every exit from edit mode, not only after
            ' Enter.
            If (Me._nudMultipleCellsEdit_ForSSGs.Visible) Then
                Me._nudMultipleCellsEdit_ForSSGs.Visible = False
            End If
            Dim value As String = ""
            If (Me.grdSSGs.ActiveCell Is Nothing) Then Exit Sub

            Dim key As String = Me.grdSSGs.ActiveCell.Column.Key

            If (key = "Cycle") Then
                ' This call is necessary for clicking cycle and going to the next cell
                ' Same should happen for soak
                Me._cycleSoakEditorSSG.Visible = False
            ElseIf (key = "Soak") Then
                Me._cycleSoakEditorSSG.Visible = False
            End If
        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    '' This function will check if the value is changed and if it is, it will allow the parent to 
    '' begin a commit changes/ allow the connect button be enabled
    Private Sub nudMultipleCells_ForSSGs_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _nudMultipleCellsEdit_ForSSGs.KeyPress
        Try
            ' ChrW(Keys.Enter) is the carriage return character, 13.
            If (e.KeyChar = ChrW(Keys.Enter)) Then
                ' Check to make sure that the active cell is cycle or soak
                If (grdSSGs.ActiveCell.Column.Key = "Cycle" Or grdSSGs.ActiveCell.Column.Key = "Soak") Then
                    ' Get the value
                    _multipleRowIndex = Convert.ToInt32(_nudMultipleCellsEdit_ForSSGs.Value)
                    ' Batch Update the underlying Device with this value
                    BatchUpdate(_multipleRowIndex, True)
                End If

                ' This causes the dirty value of the grid cell to change to false, which allows the panel to close
                grdSSGs.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                Me._nudMultipleCellsEdit_ForSSGs.Visible = False
                e.Handled = True

                ' Update labels if necessary
                UpdateUnitInColumnHeader()
                UpdateFlowRelatedColumns(False)
            End If
        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    '' This function will be called when a multi select of cells on the grid, set the value of the Flow, Soaktime, Cycletime
    '' and will ensure that their object values are sent to the controller
    Private Sub nudMultipleCellsEdit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _nudMultipleCellsEditor.ValueChanged
        Try
            If Me._Controller Is Nothing Then Exit Sub
            ' Flow keeps its decimal value through the Decimal overload. Every other column is
            ' rounded to an integer and goes through the overload that takes a flag.
            If (gridStations.ActiveCell.Column.Key = "Flow") Then
                ' ValueChanged fires on every change of the control, including each arrow step, so
                ' every step runs a batch update.
                Me._decimalValue = CType(Me._nudMultipleCellsEditor.Value, Decimal)

                ' Batch Update the StaTION  with this value
                BatchUpdate(Me._decimalValue)
            Else
                Me._generalValue = Convert.ToInt32(_nudMultipleCellsEditor.Value)

                ' Batch Update the Station with this value
                BatchUpdate(Me._generalValue, False)
            End If

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

    Private Sub UserControlResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' With no controller, or a BController, the station panel fills the control and the
            ' SSG mode is ignored.
            If (Me.Controller Is Nothing) Then
                Me.pnlStationDevices.Height = Me.Height
                Exit Sub
            End If
            If (TypeOf Me.Controller Is IMSCore.CoreFramework.BController) Then
                Me.pnlStationDevices.Height = Me.Height
                Exit Sub
            End If

            ' The current mode is applied again so the panel heights follow the new size.
            If (Me._mode = SSGViewMode.HideSSGs) Then
                HideSSGs_Local()
            Else
                ShowSSGs_Local()
            End If

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub gridStations_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridStations.CellChange
        Try
            If (Me.gridStations.ActiveCell.Column.Key = "Name") Then
                ' Cleared text is stored as an empty string rather than a null value.
                If (e.Cell.Text = "") Then
                    e.Cell.Value = ""
                End If
                ' The station gets the trimmed text while the cell keeps what was typed. The grid
                ' row index must line up with StationList.
                Me._Controller.StationList.Item(e.Cell.Row.Index).Name = Trim(e.Cell.Text)
            End If

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub pnlStationDevices_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlStationDevices.Resize

        Try
            If Me._mode = SSGViewMode.ShowSSGs Then
                ' While SSGs are shown, the station panel is kept at least 120 pixels high.
                ' Setting Height here raises Resize once more, and that second pass changes
                ' nothing.
                If (Me.pnlStationDevices.Height < 120) Then
                    Me.pnlStationDevices.Height = 120
                End If
            End If
        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HideSSGs_Local()
        Try
            Me.pnlSSGGroup.Visible = False
            Me._mode = SSGViewMode.HideSSGs
            Me.btnHideShowSSGs.Text = I18n.GetString("CTLS_SHOWSSG_1719")
            ' With SSGs hidden, the station panel takes the whole height of the control.
            Me.pnlStationDevices.Height = Me.Height
            ToolTip1.SetToolTip(btnHideShowSSGs, I18n.GetString("CTLS_CLICKTO_1720"))
        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ShowSSGs_Local()
        Try
            ' CType from Double to Int32 rounds half to even, so a height of 401 gives 200.5 and a
            ' panel of 200, and a height of 403 gives 201.5 and a panel of 202.
            Me.pnlStationDevices.Height = CType(Me.Height / 2, Int32)
            ' The SSG panel becomes visible only for ACC controllers, but the mode and button
            ' still switch to the shown state for every controller.
            If (Me._Controller IsNot Nothing) Then
                If TypeOf (Me._Controller) Is IMSCore.CoreFramework.ACCController Then
                    Me.pnlSSGGroup.Visible = True
                End If
            End If
            Me._mode = SSGViewMode.ShowSSGs
            Me.btnHideShowSSGs.Text = I18n.GetString("CTLS_HIDESSG_1696")

            ToolTip1.SetToolTip(btnHideShowSSGs, I18n.GetString("CTLS_CLICKTO_1721"))

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnHideShowSSGs_Click(sender As Object, e As EventArgs) Handles btnHideShowSSGs.Click
        Try
            If (Me._mode = SSGViewMode.ShowSSGs) Then
                HideSSGs_Local()
            Else
                ShowSSGs_Local()
            End If

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "NumericUpDown Handlers "
    '' This delegate will handle setting the cycle time of the underlying StationBase
    '' device back to the controller if a valid value has been entered
    Private Sub _cycleSoakEditor_Change(ByVal time As String) Handles _cycleSoakEditor.Change
        Dim result As System.TimeSpan
        Dim cycleEditor As String
        Try
            If (_Controller Is Nothing) Then Exit Sub

            Me._generalValue = Me._cycleSoakEditor.CvtTimeToInt(time)

            ' The last mouse button decides the path. Left writes the single active cell, right
            ' batch-updates the selection, and any other button changes nothing.
            Dim mouseClick As System.Windows.Forms.MouseButtons = Me._buttonDown

            If (Me.gridStations.ActiveCell IsNot Nothing) Then
                cycleEditor = Me.gridStations.ActiveCell.Column.Key
            Else
                Exit Sub
            End If

            ' If the button that was pressed was the mouse, then this update takes place
            ' to the grid in the appropriate row/column, otherwise batchUpdate will take
            ' care of populating the grid cell 
            If (mouseClick = Windows.Forms.MouseButtons.Left) Then

                ' Because the column key could be the flow key, we have to directly modify the underlying
                ' StationBase object with a value
                If (cycleEditor = "Cycle") Then

                    ' Check to make sure that the cycle soak mode is not disabled
                    If (TypeOf (_stationDevice) Is IMSCore.CoreFramework.Station) Then
                        ' The disabled check runs before the assignment, so a device with
                        ' cycle/soak disabled keeps its old value. Here it exits without the
                        ' message the SSG grid shows.
                        If (CType(_stationDevice, IMSCore.CoreFramework.Station).CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto) Then
                            Exit Sub
                        End If
                    ElseIf (TypeOf _stationDevice Is IMSCore.CoreFramework.SSG) Then
                        If (CType(_stationDevice, IMSCore.CoreFramework.SSG).CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto) Then
                            Exit Sub
                        End If
                    End If

                    _stationDevice.CycleTime = Me._generalValue

                    ' The stored time counts minutes and is shown as h:mm, so 75 is shown as
                    ' "1:15".
                    result = TimeSpan.FromMinutes(CDbl(_stationDevice.CycleTime))

                ElseIf (cycleEditor = "Soak") Then

                    ' Check to make sure that the cycle soak mode is not disabled
                    If (TypeOf (_stationDevice) Is IMSCore.CoreFramework.Station) Then
                        If (CType(_stationDevice, IMSCore.CoreFramework.Station).CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto) Then
                            Exit Sub
                        End If
                    ElseIf (TypeOf _stationDevice Is IMSCore.CoreFramework.SSG) Then
                        If (CType(_stationDevice, IMSCore.CoreFramework.SSG).CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto) Then
                            Exit Sub
                        End If
                    End If


                    _stationDevice.SoakTime = Me._generalValue

                    result = TimeSpan.FromMinutes(CDbl(_stationDevice.SoakTime))

                End If

                ' Minutes are padded to two digits, so 5 minutes reads "0:05".
                Dim strTime As String = String.Format("{0:0}:{1:0#}", result.Hours, result.Minutes)
                Me.gridStations.ActiveCell.Value = strTime

            ElseIf mouseClick = Windows.Forms.MouseButtons.Right Then
                ' Set value so that we can pass it in properly
                Me._multipleStationsValue = CType(Me._generalValue, Decimal)

                ' Batch update the selected cells with this value
                BatchUpdate(Me._generalValue, False)
            End If

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)

        End Try
    End Sub

    '' This delegate will handle setting the delay time of the underlying Station object
    Private Sub _delay_Change(ByVal time As String) Handles _delay.Change
        Try
            Dim result As System.TimeSpan
            Dim resultString As String
            If (Me._Controller Is Nothing) Then
                Exit Sub
            End If
            Me._generalValue = _delay.CvtTimeToInt(time)

            ' Sanity Check
            If (Me._generalValue < 15) Then Me._generalValue = 15
            If (Me._generalValue > 5999) Then Me._generalValue = 5999
            ' The station at _activeRowIdx must be a StationACC. Any other type makes the cast throw,
            ' which goes to the error handler.
            CType(Me._Controller.StationList.Item(Me._activeRowIdx), IMSCore.CoreFramework.StationACC).FlowAlarmDelay = Me._generalValue

            result = TimeSpan.FromSeconds(CDbl(Me._generalValue))
            ' Hours are folded into minutes so the cell always reads m:ss. For example, 3725
            ' seconds is 1 h 2 min 5 s and shows as "62:05".
            If (result.Hours > 0) Then
                resultString = String.Format("{0:0}:{1:0#}", (result.Hours * 60) + result.Minutes, result.Seconds)
            Else
                resultString = String.Format("{0:0}:{1:0#}", result.Minutes, result.Seconds)
            End If

            Me.gridStations.ActiveCell.Value = resultString

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)

        End Try
    End Sub

    '' When the cycle/soak editor starts editing, the stored multiple cell values are cleared
    Private Sub _cycleSoakEditor_Edit(ByVal edit As Boolean) Handles _cycleSoakEditor.Edit
        Try
            If (edit = True) Then
                ' Starting a single edit drops any stored SSG selection values so that a later
                ' batch update starts clean.
                Me._ssgDeviceIdAndName = Nothing

                ' Clear out the value stored
                ResetMultipleCellsEditor()
            End If
        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub


    '' This function is very similar to the cycle/soak editor's edit method, it will 
    '' clear the stored multiple cell values if a key is pressed in the limit editor
    Private Sub _limit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _limit.KeyPress
        Try


            ' Any key in the limit editor clears the stored selection, the same as starting a
            ' cycle/soak edit.
            Me._ssgDeviceIdAndName = Nothing

            ' Clear out the value stored
            ResetMultipleCellsEditor()

        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    '' This delegate will handle setting the flow limit of the underlying Station object
    Private Sub _limit_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _limit.ValueChanged
        Try
            If (Me._Controller Is Nothing) Then
                Exit Sub
            End If
            Me._generalValue = Convert.ToInt32(Me._limit.Value)
            ' The control's Decimal value is rounded half to even before it is stored as the
            ' percentage.
            CType(Me._Controller.StationList.Item(Me._activeRowIdx), IMSCore.CoreFramework.StationACC).FlowLimitPercentage = Convert.ToInt32(Me._limit.Value)
        Catch ex As Exception
            ' Handle the exception
            _errorHandler.HandleException(ex, True)
        End Try

    End Sub
#End Region

End Class
