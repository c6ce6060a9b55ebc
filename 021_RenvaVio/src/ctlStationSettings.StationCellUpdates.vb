' Handles the station settings control's grid and list interactions: removing members from the
' active station group, filling the member list from a group, keyboard moves in the stations grid,
' and editing several cells of one column at once. A mouse-up on gridStations calls the
' MouseButtons overload of gridStations_AfterCellUpdate. That overload uses CanBeginNumericEdit to
' check that all selected cells share one column, then places an editor control for that column
' over the active cell and records it in aCell. MsgBxForMultpleCells1 writes the staged values
' (iInitCycle, dInitFlow) into each device whose index is in aSameColCells, refreshes the grid,
' commits on ACC controllers and always clears aSameColCells. Option Compare Text makes every
' string comparison here ignore case, including the Select Case statements on column keys.
Option Compare Text

Imports IMSCore.CoreFramework

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Imports ControllerEmulation.SharedLib

Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures

Partial Public Class ctlStationSettings
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Device behind the row being edited, read from the active row's Tag. MsgBxForMultpleCells1
    ''' also uses it as its loop variable, so after a bulk write it holds the last device processed.
    ''' </summary>
    Private sTag As ControllerEmulation.IStationDevice
    ''' <summary>
    ''' Editor control most recently placed over a grid cell. When the ACC level-2 flag keeps the
    ''' Flow editor hidden, it is still set to the numeric editor.
    ''' </summary>
    Private aCell As Control
    ''' <summary>
    ''' One integer shared by the Cycle, Soak, FlowLimit and AlarmDelay columns:
    ''' MsgBxForMultpleCells1 writes this same value to every targeted device, whichever of those
    ''' columns _key2 names.
    ''' </summary>
    Private iInitCycle As Integer
    ''' <summary>
    ''' Staged value for the Flow column. Before it is stored it is scaled by a factor chosen from
    ''' the controller type and the site's flow unit.
    ''' </summary>
    Private dInitFlow As Decimal
    ''' <summary>
    ''' False only while the designation combo's Text is being loaded from the active cell, and True
    ''' otherwise after that point.
    ''' </summary>
    Private BDesignationValue As Boolean
    ''' <summary>
    ''' When True, the FlowLimit, AlarmDelay and FlowDesignation editors are not shown, and neither
    ''' is the Flow editor on ACC controllers. MsgBxForMultpleCells1 then commits with argument 1
    ''' instead of 0.
    ''' </summary>
    Private bInitFlowAccLevel2 As Boolean

    ''' <summary>
    ''' The FlowUnits editor is opened only when this equals Gallons.
    ''' </summary>
    Private BFlowUnits As ControllerEmulation.FlowUnit_e

    ''' <summary>
    ''' Set from StationDevices.Count in single-cell mode only; nothing in this file reads it.
    ''' </summary>
    Private ActualRowCount As Integer
    ''' <summary>
    ''' Upper bound for bulk writes: only indexes 0 to this count minus one receive a value.
    ''' </summary>
    Private ActualStationListCount As Integer
    ''' <summary>
    ''' Row indexes into Controller.StationDevices staged for a bulk write. While this is not
    ''' Nothing, the Decimal overload of gridStations_AfterCellUpdate passes the work to
    ''' MsgBxForMultpleCells1, whose Finally sets it back to Nothing.
    ''' </summary>
    Private aSameColCells() As Integer
    ''' <summary>
    ''' Column key that chooses which property MsgBxForMultpleCells1 writes. A key matching none of
    ''' its cases writes nothing, but the grid is still refreshed and the ACC commit still runs.
    ''' </summary>
    Private _key2 As String

    ''' <summary>
    ''' Button that opened the most recent multi-cell editor; it is stored only when that editor is
    ''' set up.
    ''' </summary>
    Private MouseButton As MouseButtons
    Private UnhandledExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlStationSettings")

#Region " My Private Variables "

#End Region

#Region "Form Events"
    ' Events we need to handle at the form level

    Private Sub btnRemoveStation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveStation.Click

        Try

            ' The role check runs before the selection is looked at, so an Operator gets the
            ' permission warning even with nothing selected, and nothing is removed.
            If ApplicationFeaturesManager.UserType = EnumUserType.Operator Then
                Call MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            'remove checked stations from SSG
            If lvwSSGMembers.SelectedItems.Count > 0 Then
                Dim msg As String
                msg = I18n.GetString("CTLS_AREYOUS_1712")
                ' Removal runs only when the user answers Ok; Cancel leaves the list unchanged.
                If MsgBox(msg, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    RemoveSelectedSSGMembers()
                Else
                    Exit Sub
                End If

            Else
                Call MessageBox.Show(I18n.GetString("CTLS_SELECTE_1713"))
                Exit Sub
            End If

            ' The first remaining member is reselected and the change is raised after removal. A
            ' cancel or an empty selection leaves through an Exit above without raising it.
            If lvwSSGMembers.Items.Count > 0 Then
                lvwSSGMembers.Items(0).Selected = True
            End If


            OnStationMembersModified()
        Catch ex As Exception

            UnhandledExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Gives the SSG held in the Tag of grdSSGs' active row. It returns Nothing when no controller
    ''' is loaded, no row is active or the Tag is Nothing.
    ''' </summary>
    Private Function ActiveSSG() As SSG
        Try
            If _Controller Is Nothing Then Return Nothing
            ' With no active row there is no group, so Nothing is returned.
            If grdSSGs.ActiveRow Is Nothing Then Return Nothing
            ' A Tag of another type makes CType throw; the exception goes to the handler and the
            ' function falls through to Return Nothing.
            Dim s As SSG = CType(grdSSGs.ActiveRow.Tag, SSG)
            If Not s Is Nothing Then Return s

        Catch ex As Exception
            UnhandledExceptionHandler.HandleException(ex, True)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the member list from group e, one item per station in index order, with each item's
    ''' Tag holding its Station.
    ''' </summary>
    Private Sub grdSSGs_AfterSelectChange(ByVal e As SSG)
        Try
            ' Clearing first means a Nothing or empty group leaves the list empty, and then no
            ' item is selected.
            lvwSSGMembers.Items.Clear()

            If Not e Is Nothing Then

                If e.Count > 0 Then

                    Dim i As Integer
                    Dim li As ListViewItem
                    Dim smore As String
                    Dim sta As Station
                    For i = 0 To e.Count - 1
                        sta = e(i)
                        ' An unnamed station is shown through the localized format with the
                        ' parentheses stripped from FullName; for example "(12)" becomes "12".
                        If sta.Name = "" Then
                            smore = sta.FullName.Replace("(", "")
                            smore = smore.Replace(")", "")
                            li = New ListViewItem(String.Format(I18n.GetString("CTLS_STA0_1703"), smore))
                        Else
                            li = New ListViewItem(sta.NumberAndName)
                        End If

                        li.Tag = sta
                        lvwSSGMembers.Items.Add(li)
                    Next i

                End If
            End If

            ' The first member is selected after every rebuild, so a selection always exists when
            ' the group has members.
            If lvwSSGMembers.Items.Count > 0 Then
                lvwSSGMembers.Items(0).Selected = True
            End If

        Catch ex As Exception
            UnhandledExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Try block is empty, so resizing the panel runs no code here.
    ''' </summary>
    Private Sub pnlLeft_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlLeft.Resize
        Try
        Catch ex As Exception
            'handle the invalid sub scripts that the purily managed control does not

        End Try
    End Sub

#End Region

#Region "Table Events"

    ''' <summary>
    ''' Scans the selected cells of gridStations, or of grdSSGs when fromActiveCell is True. The
    ''' ByRef key is cleared, then set to the first selected cell's column, and the result turns
    ''' False at the first cell from another column. Two Flow cells give key "Flow" and True; Flow
    ''' then Soak gives key "Flow" and False; no selection gives an empty key and True. If an
    ''' exception occurs, the handler runs and the function ends without a Return, yielding False.
    ''' </summary>
    Private Function CanBeginNumericEdit(ByRef key As String, Optional ByVal fromActiveCell As Boolean = False) As Boolean
        Try
            Dim bReturn As Boolean = True
            Dim unibaseGridCell As UltraGridCell
            Dim unibaseSSGsGridCell As UltraGridCell
            key = String.Empty
            ' fromActiveCell only chooses which grid's selection is scanned; the active cell
            ' itself is never read.
            If Not fromActiveCell Then
                'determine column for selected cell in gridStations
                If (gridStations.Selected.Cells.Count > 0) Then
                    For Each unibaseGridCell In gridStations.Selected.Cells
                        If (key.Length = 0) Then
                            key = unibaseGridCell.Column.Key
                        Else
                            ' Because of Option Compare Text, keys that differ only in case count
                            ' as the same column.
                            If (key <> unibaseGridCell.Column.Key) Then
                                bReturn = False
                                Exit For
                            End If
                        End If
                    Next unibaseGridCell
                End If
            Else
                'determine column for selected cell in grdSSGs
                If (grdSSGs.Selected.Cells.Count > 0) Then
                    For Each unibaseSSGsGridCell In grdSSGs.Selected.Cells
                        If (key.Length = 0) Then
                            key = unibaseSSGsGridCell.Column.Key
                        Else
                            If (key <> unibaseSSGsGridCell.Column.Key) Then
                                bReturn = False
                                Exit For
                            End If
                        End If
                    Next unibaseSSGsGridCell
                End If
            End If
            Return bReturn
        Catch ex As Exception
            UnhandledExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Only gridStations' keys reach this handler (lvwSSGMembers has its own KeyDown in piece
    ''' 6), and it always moves within gridStations.
    ''' </summary>
    Private Sub gridStations_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridStations.KeyDown
        ' key stays Nothing when no cell is active. String.Compare then differs from "Name", so
        ' Right and Left still move the cell.
        Dim key As String = Nothing
        Try
            If Not gridStations.ActiveCell Is Nothing Then
                key = gridStations.ActiveCell.Column.Key

            End If


            ' Each handled key wraps the move in EnterEditMode and ExitEditMode and sets Handled,
            ' so the key is not processed further by the grid. Keys not listed here pass through
            ' untouched.
            Select Case e.KeyValue
                Case Keys.Up
                    gridStations.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    gridStations.PerformAction(UltraGridAction.AboveCell, False, False)
                    e.Handled = True
                    gridStations.PerformAction(UltraGridAction.ExitEditMode, False, False)


                Case Keys.Enter, Keys.Down
                    gridStations.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    gridStations.PerformAction(UltraGridAction.BelowCell, False, False)
                    e.Handled = True
                    gridStations.PerformAction(UltraGridAction.ExitEditMode, False, False)


                Case Keys.Right

                    ' In the Name column, Right and Left are left unhandled and get the grid's own
                    ' behaviour instead of moving to another cell.
                    If String.Compare(key, "Name", True) <> 0 Then
                        gridStations.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        gridStations.PerformAction(UltraGridAction.NextCellByTab, False, False)
                        e.Handled = True
                        gridStations.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    End If

                Case Keys.Left

                    If String.Compare(key, "Name", True) <> 0 Then
                        gridStations.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        gridStations.PerformAction(UltraGridAction.PrevCellByTab, False, False)
                        e.Handled = True
                        gridStations.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    End If

                Case Keys.Tab

                    ' Shift+Tab moves back one cell and plain Tab moves forward, both in tab
                    ' order.
                    If Not e.Shift Then
                        gridStations.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        gridStations.PerformAction(UltraGridAction.NextCellByTab, False, False)
                        e.Handled = True
                        gridStations.PerformAction(UltraGridAction.ExitEditMode, False, False)

                    Else
                        gridStations.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        gridStations.PerformAction(UltraGridAction.PrevCellByTab, False, False)
                        gridStations.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        e.Handled = True

                    End If

            End Select

        Catch ex As Exception
            UnhandledExceptionHandler.HandleException(ex, True)
        End Try


    End Sub


    ''' <summary>
    ''' Opens the editor matching the column of a multi-cell selection. It needs a single-column
    ''' selection (see CanBeginNumericEdit) and either the right button or fromActiveCell True;
    ''' otherwise it returns after reading the row's device. Operator users never reach the editor
    ''' for the six protected columns.
    ''' </summary>
    Private Sub gridStations_AfterCellUpdate(ByVal e As System.Windows.Forms.MouseButtons, Optional ByVal fromActiveCell As Boolean = False)
        Try

            Dim iindex As Integer

            If gridStations.Selected.Cells.Count > 0 Then
                ' With cells selected but none active, the last selected cell becomes active; for
                ' three selected cells that is index 2.
                If gridStations.ActiveCell Is Nothing Then
                    iindex = gridStations.Selected.Cells.Count - 1
                    gridStations.ActiveCell = gridStations.Selected.Cells(iindex)
                End If
            Else
                If gridStations.ActiveCell Is Nothing Then Exit Sub
            End If

            Dim key As String = gridStations.ActiveCell.Column.Key
            ' CanBeginNumericEdit takes key ByRef and overwrites it with the column of the first
            ' selected cell, so the role check and the Select below follow the selection's column,
            ' not the active cell's. It is empty when nothing is selected.
            Dim bResult As Boolean = CanBeginNumericEdit(key, False)

            '***Fix for calling secure information from non secure user
            If ApplicationFeaturesManager.UserType = EnumUserType.Operator Then
                ' For Operator users, these six columns end the method before any editor opens;
                ' Cycle and Soak continue, as does any other key.
                Select Case key
                    Case "Name"
                        Exit Sub
                    Case "Flow"
                        Exit Sub
                    Case "FlowUnits"
                        Exit Sub
                    Case "FlowDesignation"
                        Exit Sub
                    Case "FlowLimit"
                        Exit Sub
                    Case "AlarmDelay"
                        Exit Sub
                End Select

            End If
            '*********************************

            sTag = Nothing

            ' ActiveRow is read without a Nothing check, and a Tag that is not an IStationDevice
            ' makes CType throw; both cases end in the handler.
            sTag = CType(gridStations.ActiveRow.Tag, ControllerEmulation.IStationDevice)

            If sTag Is Nothing Then Exit Sub
            Dim cellElement As Infragistics.Win.UIElement


            If gridStations.Selected.Cells.Count > 0 Then
                ' A left-button mouse-up from gridStations_MouseUp never gets past this test,
                ' because fromActiveCell is False there.
                If bResult AndAlso (e = Windows.Forms.MouseButtons.Right Or fromActiveCell) Then
                    MouseButton = e
                    _buttonDown = e
                    iindex = gridStations.Selected.Cells.Count - 1
                    ' Activating the last selected cell makes it the active cell, so the editor is
                    ' placed over that cell and loaded with its value.
                    gridStations.Selected.Cells(iindex).Activated = True
                    cellElement = gridStations.ActiveCell.GetUIElement

                    ' A cell with no UI element gets no editor.
                    If Not cellElement Is Nothing Then
                        'we want to arrange the edit box so it matches the selected cell
                        ' Position the editor on the actual cell
                        _nudMultipleCellsEditor.Location = New System.Drawing.Point(cellElement.RectInsideBorders.Left, _
                                cellElement.RectInsideBorders.Top)
                        _nudMultipleCellsEditor.Width = cellElement.RectInsideBorders.Width
                        _nudMultipleCellsEditor.Height = cellElement.RectInsideBorders.Height

                        ' Configure range limits.
                        ' Since the formats of the rows may not be the same as another,
                        ' may have to set ranges for each row.
                        _nudMultipleCellsEditor.Minimum = 0
                        ' These defaults are reset on every call. Only the Flow branches change
                        ' Increment (0.4 for LPM, 0.1 outside ACC) and DecimalPlaces.
                        _nudMultipleCellsEditor.Increment = 1
                        _nudMultipleCellsEditor.DecimalPlaces = 0

                        ' Set up the control based on the current active cell.
                        Select Case key
                            Case "Cycle"
                                ' Devices in Auto cycle-soak mode get the disabled message and no
                                ' editor. Device types other than Station or SSG skip this check
                                ' and open the editor.
                                If TypeOf sTag Is Station Then
                                    If CType(sTag, Station).CycleSoadMode = CycleSoakMode.Auto Then
                                        Call IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                                        Exit Sub
                                    End If
                                ElseIf TypeOf sTag Is SSG Then
                                    If CType(sTag, SSG).CycleSoadMode = CycleSoakMode.Auto Then
                                        Call IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                                        Exit Sub
                                    End If
                                End If

                                _cycleSoakEditor.Location = New System.Drawing.Point(cellElement.RectInsideBorders.Left, _
                                                                                     cellElement.RectInsideBorders.Top)
                                _cycleSoakEditor.Height = cellElement.RectInsideBorders.Height
                                ' The cycle/soak editor is made 10 pixels wider than the cell.
                                _cycleSoakEditor.Width = cellElement.RectInsideBorders.Width + 10
                                _cycleSoakEditor.ControlType = ctlCycleSoakEditor.EditorType.Cycle
                                _cycleSoakEditor.Text = CStr(gridStations.ActiveCell.Value)
                                _cycleSoakEditor.Visible = True
                                _cycleSoakEditor.StationDevice = sTag
                                aCell = _cycleSoakEditor

                            Case "Soak"
                                If TypeOf sTag Is Station Then
                                    If CType(sTag, Station).CycleSoadMode = CycleSoakMode.Auto Then
                                        Call IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                                        Exit Sub
                                    End If
                                ElseIf TypeOf sTag Is SSG Then
                                    If CType(sTag, SSG).CycleSoadMode = CycleSoakMode.Auto Then
                                        Call IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                                        Exit Sub
                                    End If
                                End If

                                _cycleSoakEditor.Location = New System.Drawing.Point(cellElement.RectInsideBorders.Left, _
                                                                                     cellElement.RectInsideBorders.Top)
                                _cycleSoakEditor.Height = cellElement.RectInsideBorders.Height
                                _cycleSoakEditor.Width = cellElement.RectInsideBorders.Width + 10
                                _cycleSoakEditor.ControlType = ctlCycleSoakEditor.EditorType.Soak
                                _cycleSoakEditor.Text = CStr(gridStations.ActiveCell.Value)
                                _cycleSoakEditor.Visible = True
                                _cycleSoakEditor.StationDevice = sTag
                                aCell = _cycleSoakEditor

                            Case "Flow"

                                ' On ACC controllers the editor is set up only when the level-2
                                ' flag is off; other controllers always get it. A flow unit not
                                ' listed keeps the previous Maximum. Inside the ACC branch the
                                ' inner type check already holds, so Increment stays as the unit
                                ' case left it.
                                If TypeOf Controller Is ACCController Then
                                    If Not bInitFlowAccLevel2 Then
                                        Select Case _Controller.WaterFlowUnits
                                            Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                                _nudMultipleCellsEditor.Minimum = 0
                                                _nudMultipleCellsEditor.Maximum = 1487.666831112D
                                            Case ControllerEmulation.WaterFlowSetting_e.GPM, ControllerEmulation.WaterFlowSetting_e.GPH
                                                _nudMultipleCellsEditor.Minimum = 0
                                                _nudMultipleCellsEditor.Maximum = 393000
                                            Case ControllerEmulation.WaterFlowSetting_e.LPM
                                                _nudMultipleCellsEditor.Minimum = 0
                                                _nudMultipleCellsEditor.Increment = 0.4D
                                                _nudMultipleCellsEditor.Maximum = 24791.8D
                                        End Select
                                        If TypeOf Controller Is ACCController Then
                                            _nudMultipleCellsEditor.DecimalPlaces = 1
                                        Else
                                            _nudMultipleCellsEditor.Minimum = 0
                                            _nudMultipleCellsEditor.Increment = 0.1D
                                            _nudMultipleCellsEditor.DecimalPlaces = 1
                                        End If
                                        ' CDec throws for a value that cannot convert, and so does
                                        ' a value outside Minimum..Maximum. The handler then runs
                                        ' before Visible is set, so the editor stays hidden.
                                        _nudMultipleCellsEditor.Value = CDec(gridStations.ActiveCell.Value)
                                        _nudMultipleCellsEditor.Visible = True
                                    End If
                                Else

                                    Select Case _Controller.WaterFlowUnits
                                        Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                            _nudMultipleCellsEditor.Minimum = 0
                                            _nudMultipleCellsEditor.Maximum = 1487.666831112D
                                        Case ControllerEmulation.WaterFlowSetting_e.GPM, ControllerEmulation.WaterFlowSetting_e.GPH
                                            _nudMultipleCellsEditor.Minimum = 0
                                            _nudMultipleCellsEditor.Maximum = 393000
                                        Case ControllerEmulation.WaterFlowSetting_e.LPM
                                            _nudMultipleCellsEditor.Minimum = 0
                                            _nudMultipleCellsEditor.Increment = 0.4D
                                            _nudMultipleCellsEditor.Maximum = 24791.8D
                                    End Select

                                    If TypeOf Controller Is ACCController Then
                                        _nudMultipleCellsEditor.DecimalPlaces = 1
                                    Else
                                        ' Outside ACC, Increment becomes 0.1 even for LPM,
                                        ' overriding the 0.4 set above.
                                        _nudMultipleCellsEditor.Minimum = 0
                                        _nudMultipleCellsEditor.Increment = 0.1D
                                        _nudMultipleCellsEditor.DecimalPlaces = 1
                                    End If

                                    _nudMultipleCellsEditor.Value = CDec(gridStations.ActiveCell.Value)

                                    _nudMultipleCellsEditor.Visible = True
                                End If

                                aCell = _nudMultipleCellsEditor

                            Case "FlowLimit"
                                If Not bInitFlowAccLevel2 Then
                                    ' The allowed range is 110 to 300 in whole steps; a cell value
                                    ' outside it makes the Value assignment throw, so no editor is
                                    ' shown.
                                    _nudMultipleCellsEditor.Minimum = 110
                                    _nudMultipleCellsEditor.Maximum = 300
                                    _nudMultipleCellsEditor.Value = CDec(gridStations.ActiveCell.Value)
                                    _nudMultipleCellsEditor.Visible = True
                                    aCell = _nudMultipleCellsEditor
                                End If

                            Case "AlarmDelay"
                                If Not bInitFlowAccLevel2 Then
                                    ' AlarmDelay uses a text editor that takes the cell's value as
                                    ' a string, so it has no numeric range here.
                                    _ctlMultipleCellsEdit.Location = New System.Drawing.Point(cellElement.RectInsideBorders.Left, _
                                                    cellElement.RectInsideBorders.Top)
                                    _ctlMultipleCellsEdit.Width = cellElement.RectInsideBorders.Width
                                    _ctlMultipleCellsEdit.Height = cellElement.RectInsideBorders.Height

                                    Me._ctlMultipleCellsEdit.Text = gridStations.ActiveCell.Value.ToString

                                    _ctlMultipleCellsEdit.Visible = True
                                    aCell = _ctlMultipleCellsEdit

                                End If

                            Case "FlowDesignation"
                                If Not bInitFlowAccLevel2 Then
                                    _cboDesigMulticellsEdit.Location = New System.Drawing.Point(cellElement.RectInsideBorders.Left, _
                                                    cellElement.RectInsideBorders.Top)
                                    _cboDesigMulticellsEdit.Width = cellElement.RectInsideBorders.Width
                                    _cboDesigMulticellsEdit.Height = cellElement.RectInsideBorders.Height

                                    BDesignationValue = False
                                    _cboDesigMulticellsEdit.Text = gridStations.ActiveCell.Value.ToString()
                                    BDesignationValue = True

                                    _cboDesigMulticellsEdit.Visible = True
                                    aCell = _cboDesigMulticellsEdit
                                End If

                            Case "FlowUnits"
                                ' FlowUnits gets an editor only when BFlowUnits is Gallons; for
                                ' other units nothing opens.
                                If BFlowUnits = ControllerEmulation.FlowUnit_e.Gallons Then

                                    _cboUnitMulticellEdit.Location = New System.Drawing.Point(cellElement.RectInsideBorders.Left, _
                                                    cellElement.RectInsideBorders.Top)
                                    _cboUnitMulticellEdit.Height = cellElement.RectInsideBorders.Height
                                    _cboUnitMulticellEdit.Width = cellElement.RectInsideBorders.Width
                                    _cboUnitMulticellEdit.Text = gridStations.ActiveCell.Value.ToString()

                                    _cboUnitMulticellEdit.Visible = True
                                    aCell = _cboUnitMulticellEdit


                                End If

                        End Select


                        ' Focus returns False for a control that cannot take focus, such as one
                        ' left hidden, so each of these three editors not opened above is hidden
                        ' again. The cycle/soak editor and the text editor are not part of this
                        ' check.
                        If Not _nudMultipleCellsEditor.Focus() Then
                            _nudMultipleCellsEditor.Visible = False
                        End If

                        If Not _cboDesigMulticellsEdit.Focus Then
                            _cboDesigMulticellsEdit.Visible = False
                        End If

                        If Not _cboUnitMulticellEdit.Focus Then
                            _cboUnitMulticellEdit.Visible = False
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            UnhandledExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub gridStations_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridStations.MouseUp
        Try
            ' Passes fromActiveCell False, so only a right-button release can open an editor.
            gridStations_AfterCellUpdate(e.Button, False)
        Catch ex As Exception
            UnhandledExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Commits a value from the multi-cell editor. If indexes are staged in aSameColCells, the bulk
    ''' write in MsgBxForMultpleCells1 is used instead. Otherwise, for the Flow column only, each
    ''' selected cell's row index picks the station in StationList, the value is stored there, and
    ''' it is read back into the cell.
    ''' </summary>
    Private Sub gridStations_AfterCellUpdate(ByVal value As Decimal)
        Dim ucell As UltraGridCell
        Dim key As String
        Dim iIndex As Integer

        Try

            If Not aSameColCells Is Nothing Then
                MsgBxForMultpleCells1()
                Exit Sub
            End If


            ' An ActiveCell of Nothing throws here and goes to the handler.
            If gridStations.ActiveCell.Column.Key Is Nothing Then Exit Sub

            key = gridStations.ActiveCell.Column.Key
            Select Case key
                Case "Flow"
                    'Cycle thru selected rows
                    For Each ucell In gridStations.Selected.Cells
                        iIndex = ucell.Row.Index
                        ' CSng narrows the Decimal to Single. Reading WaterFlow back makes the
                        ' cell show the value as the station holds it rather than as typed.
                        _Controller.StationList.Item(iIndex).WaterFlow = CSng(value)
                        ucell.Value = _Controller.StationList.Item(iIndex).WaterFlow
                    Next ucell

            End Select

        Catch ex As Exception
            UnhandledExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' For each index k in aSameColCells it takes the device from Controller.StationDevices and
    ''' writes the staged value into the property named by _key2. It then refreshes the grid and, on
    ''' ACC controllers, commits. The Finally clears aSameColCells even after an error, so a staged
    ''' batch is applied at most once.
    ''' </summary>
    Private Sub MsgBxForMultpleCells1()
        Try
            Dim i, k As Integer

            Try

                If _Controller.ControllerMode = ControllerEmulation.ControllerMode_e.SingleCell Then
                    ActualRowCount = _Controller.StationDevices.Count
                Else
                    ActualStationListCount = _Controller.StationList.Count
                End If

                ' This assignment runs in every mode, so the bound always comes from StationList.
                ' With 20 stations, indexes 0 to 19 are written and index 20 is skipped.
                ActualStationListCount = _Controller.StationList.Count

                Select Case _key2
                    Case "Cycle"
                        For i = 0 To aSameColCells.GetUpperBound(0)
                            k = aSameColCells(i)
                            sTag = Controller.StationDevices.Item(k)
                            If k <= ActualStationListCount - 1 Then

                                If TypeOf sTag Is Station Then
                                    ' Only Manual-mode devices take the value; Auto-mode devices
                                    ' keep their old time without a message.
                                    If CType(sTag, Station).CycleSoadMode = CycleSoakMode.Manual Then
                                        sTag.CycleTime = iInitCycle
                                    End If
                                ElseIf TypeOf sTag Is SSG Then
                                    If CType(sTag, SSG).CycleSoadMode = CycleSoakMode.Manual Then
                                        sTag.CycleTime = iInitCycle
                                    End If
                                End If
                            End If
                        Next i


                    Case "Soak"
                        For i = 0 To aSameColCells.GetUpperBound(0)
                            k = aSameColCells(i)
                            sTag = Controller.StationDevices.Item(k)
                            If k <= ActualStationListCount - 1 Then
                                If TypeOf sTag Is Station Then
                                    If CType(sTag, Station).CycleSoadMode = CycleSoakMode.Manual Then
                                        ' SoakTime also takes iInitCycle, the same field that
                                        ' Cycle uses.
                                        sTag.SoakTime = iInitCycle
                                    End If
                                ElseIf TypeOf sTag Is SSG Then
                                    If CType(sTag, SSG).CycleSoadMode = CycleSoakMode.Manual Then
                                        sTag.SoakTime = iInitCycle
                                    End If
                                End If

                            End If
                        Next i

                    Case "FlowLimit"
                        For i = 0 To aSameColCells.GetUpperBound(0)
                            k = aSameColCells(i)
                            sTag = Controller.StationDevices.Item(k)
                            If k <= ActualStationListCount - 1 Then
                                ' A device that is not a StationACC makes CType throw. The
                                ' remaining indexes and the refresh are skipped, the handler runs,
                                ' and the Finally still clears the batch.
                                CType(sTag, StationACC).FlowLimitPercentage = iInitCycle

                            End If
                        Next i


                    Case "AlarmDelay"
                        For i = 0 To aSameColCells.GetUpperBound(0)
                            k = aSameColCells(i)
                            sTag = Controller.StationDevices.Item(k)
                            If k <= ActualStationListCount - 1 Then
                                CType(sTag, StationACC).FlowAlarmDelay = iInitCycle
                            End If
                        Next i

                    Case "Flow"

                        For i = 0 To aSameColCells.GetUpperBound(0)
                            k = aSameColCells(i)
                            sTag = Controller.StationDevices.Item(k)
                            If k <= ActualStationListCount - 1 Then
                                ' BController and sites using gallons store dInitFlow unchanged.
                                ' Liters scales it by the first factor (100 gives about 26.42);
                                ' any other unit uses the second (10 gives about 44.03).
                                If TypeOf _Controller Is BController Then
                                    sTag.WaterFlow = CSng(dInitFlow)
                                Else
                                    If _Controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Gallons Then
                                        sTag.WaterFlow = CSng(dInitFlow)
                                    Else
                                        If _Controller.Site.System.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Liters Then
                                            sTag.WaterFlow = CSng(CDbl(dInitFlow) * 0.2642007926023778)
                                        Else
                                            sTag.WaterFlow = CSng(CDbl(dInitFlow) * 4.40286753930247)
                                        End If
                                    End If
                                End If

                            End If
                        Next i


                End Select

                '-----------------------------------------------Update the controller with the new value---------------------------------------

                UpdateGridManager()

                ' The commit runs only on ACC controllers. Its argument is 1 when the level-2 flag
                ' is set and 0 otherwise.
                If TypeOf Controller Is ACCController Then
                    If bInitFlowAccLevel2 Then
                        CommitDeviceNumericSetting(CByte(1))
                    Else
                        CommitDeviceNumericSetting(CByte(0))
                    End If
                End If

            Catch ex As Exception
                UnhandledExceptionHandler.HandleException(ex, True)
            End Try


        Finally
            ' Clearing here lets the next Decimal commit take the single-column path again.
            aSameColCells = Nothing
        End Try

    End Sub

#End Region


End Class
