' Drives in-cell editing of the ET settings grid by laying a separate editor control over the
' active cell. BeforeEnterEditMode picks the editor by column key, sizes it to the cell's inner
' rectangle, fills it with the cell value and shows it. AfterExitEditMode later copies that
' editor's value back into the same active cell and hides it, so the two handlers pair up on
' whichever cell is active. Column widths are captured after a user resize, and plants can be
' looked up by name. Option Compare Text makes every string = test here case-insensitive, column
' keys and plant names alike.
Option Compare Text

Imports System.ComponentModel
Imports L337Toolkit
Imports IMSCore
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win


Partial Public Class ctlETSettings
    Inherits UserControl

    ''' <summary>
    ''' Created with the control name; every handler below passes caught exceptions to it through
    ''' HandleException(ex, True) instead of letting them escape a grid event.
    ''' </summary>
    Private mExceptionHandler As New UnexpectedExceptionHandler("ctlETSettings")
    ''' <summary>
    ''' When True, the resize and exit-edit handlers return without touching the grid or the
    ''' editors.
    ''' </summary>
    Private mDisposing As Boolean
    ''' <summary>
    ''' Row index of the cell last entered for editing; indexes below mNumStations are station rows,
    ''' and the rest map to group rows.
    ''' </summary>
    Private mActiveCellRow As Integer
    ''' <summary>
    ''' Collection scanned by GetPlant; when it is Nothing, every lookup yields Nothing.
    ''' </summary>
    Private mPlants As CoreFramework.Plants
    ''' <summary>
    ''' Editor control most recently laid over a cell by the enter-edit handler.
    ''' </summary>
    Private mCurrentControl As Control
    ''' <summary>
    ''' Count of station rows at the top of the grid; it is the split point between station rows and
    ''' group rows in the enter-edit checks.
    ''' </summary>
    Private mNumStations As Integer
    ''' <summary>
    ''' Maps each visible column key to its width, rebuilt after every user resize.
    ''' </summary>
    Private mColumnWidthTable As New Hashtable

    ''' <summary>
    ''' Processes the before enter edit mode event for the grid to handle displaying our custom drop-downs.
    ''' </summary>
    Private Sub _grid_BeforeEnterEditMode(sender As Object, e As CancelEventArgs) Handles grdETSettings.BeforeEnterEditMode
        Dim oCellInfo As UIElement
        Dim sColumnKey As String

        Try
            ' With no selected cells, grdETSettingsInitializeActiveCellRow is called before any of
            ' the ActiveCell reads below.
            If grdETSettings.Selected.Cells.Count = 0 Then
                grdETSettingsInitializeActiveCellRow()
            End If

            ' The Name column is never edited; this check runs before any row state is recorded,
            ' so entering Name leaves mActiveCellRow unchanged.
            If grdETSettings.ActiveCell.Column.Key = "Name" Then
                e.Cancel = True
                Exit Sub
            End If

            ' The cell's on-screen element supplies RectInsideBorders, which every editor case
            ' below uses so the editor covers the cell exactly inside its borders.
            oCellInfo = grdETSettings.ActiveCell.GetUIElement
            sColumnKey = grdETSettings.ActiveCell.Column.Key
            ' The row index is copied into three fields before the remaining checks, so even a
            ' cancelled DeficitPercentage, Cycle or Soak edit still updates them.
            mActiveCellRow = grdETSettings.ActiveCell.Row.Index
            _editRowIndex = mActiveCellRow
            mSelectedCellRow = mActiveCellRow

            ' DeficitPercentage is never edited either; unlike Name, it is cancelled only after
            ' the row fields have been set.
            If sColumnKey = "DeficitPercentage" Then
                e.Cancel = True
                Exit Sub
            End If

            ' Check for Cycle and Soak disabled.
            If mActiveCellRow > mNumStations - 1 Then
                ' For group rows, only ACC and ACCDecoder controllers are checked for disabled
                ' cycle and soak. Other controller types fall through to the editors.
                If _controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACC OrElse _controller.ControllerType = IMSCore.IMMSEnums.ControllerType_e.ACCDecoder Then
                    ' Group rows index SSGList by their offset from the station count: with
                    ' mNumStations = 8, row 10 reads SSGList(2). An empty group skips the check,
                    ' so its Cycle and Soak cells stay editable.
                    If DirectCast(_controller, CoreFramework.ACCController).SSGList(mActiveCellRow - mNumStations).Count > 0 Then
                        ' The edit is blocked only when all three hold: the group mode is Auto, an
                        ' ETSource is set, and the column is Cycle or Soak; then the disabled
                        ' message is shown and edit mode is cancelled.
                        If DirectCast(_controller, CoreFramework.ACCController).SSGList(mActiveCellRow - mNumStations).CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto Then
                            If _controller.ETSource IsNot Nothing Then
                                If sColumnKey = "Cycle" OrElse sColumnKey = "Soak" Then
                                    IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Station rows index StationList directly by row, with the same Auto, Cycle/Soak
                ' and ETSource conditions; the tests are nested in a different order but give the
                ' same result.
                If _controller.StationList(mActiveCellRow).CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto Then
                    If sColumnKey = "Cycle" OrElse sColumnKey = "Soak" Then
                        If _controller.ETSource IsNot Nothing Then
                            IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' Each case places, sizes and fills one editor with the current cell value, shows it,
            ' and records it in mCurrentControl. A column with no case gets no editor laid over it
            ' and e.Cancel stays False.
            Select Case sColumnKey
                Case "PlantType"
                    _plantType.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _plantType.Height = oCellInfo.RectInsideBorders.Height
                    _plantType.Width = oCellInfo.RectInsideBorders.Width
                    _plantType.Text = grdETSettings.ActiveCell.Value.ToString
                    _plantType.Visible = True
                    mCurrentControl = _plantType
                Case "Soil"
                    _soilType.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _soilType.Height = oCellInfo.RectInsideBorders.Height
                    _soilType.Width = oCellInfo.RectInsideBorders.Width
                    _soilType.Text = grdETSettings.ActiveCell.Value.ToString
                    _soilType.Visible = True
                    mCurrentControl = _soilType
                Case "SlopePct"
                    _nudSlopePct.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _nudSlopePct.Height = oCellInfo.RectInsideBorders.Height
                    _nudSlopePct.Width = oCellInfo.RectInsideBorders.Width
                    _nudSlopePct.Text = grdETSettings.ActiveCell.Value.ToString
                    _nudSlopePct.Visible = True
                    mCurrentControl = _nudSlopePct
                Case "Sun"
                    _sunType.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _sunType.Height = oCellInfo.RectInsideBorders.Height
                    _sunType.Width = oCellInfo.RectInsideBorders.Width
                    _sunType.Text = grdETSettings.ActiveCell.Value.ToString
                    _sunType.Visible = True
                    mCurrentControl = _sunType
                Case "Maturity"
                    _maturityType.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _maturityType.Height = oCellInfo.RectInsideBorders.Height
                    _maturityType.Width = oCellInfo.RectInsideBorders.Width
                    _maturityType.Text = grdETSettings.ActiveCell.Value.ToString
                    _maturityType.Visible = True
                    mCurrentControl = _maturityType
                Case "SprinklerType"
                    _sprinklerType.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _sprinklerType.Height = oCellInfo.RectInsideBorders.Height
                    _sprinklerType.Width = oCellInfo.RectInsideBorders.Width
                    _sprinklerType.Text = grdETSettings.ActiveCell.Value.ToString
                    _sprinklerType.Visible = True
                    mCurrentControl = _sprinklerType
                Case "Program"
                    _ETProg.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _ETProg.Height = oCellInfo.RectInsideBorders.Height
                    _ETProg.Width = oCellInfo.RectInsideBorders.Width
                    _ETProg.Text = grdETSettings.ActiveCell.Value.ToString
                    _ETProg.Visible = True
                    mCurrentControl = _ETProg
                Case "Deficit"
                    _nudDeficit.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _nudDeficit.Height = oCellInfo.RectInsideBorders.Height
                    _nudDeficit.Width = oCellInfo.RectInsideBorders.Width
                    _nudDeficit.Text = grdETSettings.ActiveCell.Value.ToString
                    _nudDeficit.Visible = True
                    mCurrentControl = _nudDeficit
                Case "Precip"
                    _nudPrecip.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _nudPrecip.Height = oCellInfo.RectInsideBorders.Height
                    _nudPrecip.Width = oCellInfo.RectInsideBorders.Width
                    _nudPrecip.Text = grdETSettings.ActiveCell.Value.ToString
                    _nudPrecip.Visible = True
                    mCurrentControl = _nudPrecip
                Case "Pct"
                    _nudETPct.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _nudETPct.Height = oCellInfo.RectInsideBorders.Height
                    _nudETPct.Width = oCellInfo.RectInsideBorders.Width
                    _nudETPct.Text = grdETSettings.ActiveCell.Value.ToString
                    _nudETPct.Visible = True
                    mCurrentControl = _nudETPct
                Case "Cycle"
                    _cycleSoakEditor.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _cycleSoakEditor.Height = oCellInfo.RectInsideBorders.Height
                    _cycleSoakEditor.Width = oCellInfo.RectInsideBorders.Width
                    ' Cycle and Soak share one editor; ControlType tells it which value it is
                    ' editing, and its Text comes from the cell through CType rather than
                    ' ToString.
                    _cycleSoakEditor.ControlType = ctlCycleSoakEditor.EditorType.Cycle
                    _cycleSoakEditor.Text = CType(grdETSettings.ActiveCell.Value, String)
                    _cycleSoakEditor.Visible = True
                    mCurrentControl = _cycleSoakEditor
                Case "Soak"
                    _cycleSoakEditor.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _cycleSoakEditor.Height = oCellInfo.RectInsideBorders.Height
                    _cycleSoakEditor.Width = oCellInfo.RectInsideBorders.Width
                    _cycleSoakEditor.ControlType = ctlCycleSoakEditor.EditorType.Soak
                    _cycleSoakEditor.Text = CType(grdETSettings.ActiveCell.Value, String)
                    _cycleSoakEditor.Visible = True
                    mCurrentControl = _cycleSoakEditor
                Case "CycleSoakMode"
                    _cboCSMode.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _cboCSMode.Height = oCellInfo.RectInsideBorders.Height
                    _cboCSMode.Width = oCellInfo.RectInsideBorders.Width
                    _cboCSMode.Text = grdETSettings.ActiveCell.Value.ToString
                    _cboCSMode.Visible = True
                    mCurrentControl = _cboCSMode
                Case "Efficiency"
                    _nudEfficy.Location = New Point(oCellInfo.RectInsideBorders.Left, oCellInfo.RectInsideBorders.Top)
                    _nudEfficy.Height = oCellInfo.RectInsideBorders.Height
                    _nudEfficy.Width = oCellInfo.RectInsideBorders.Width
                    _nudEfficy.Text = grdETSettings.ActiveCell.Value.ToString
                    _nudEfficy.Visible = True
                    mCurrentControl = _nudEfficy
            End Select

        Catch ex As Exception
            ' Any exception in the checks or the placement lands here, and e.Cancel keeps whatever
            ' value it had when the error occurred.
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handle any columns that are resized by the user and save the widths so that we can reset
    ''' them the next time they display the program data.
    ''' </summary>
    Private Sub _grid_AfterColPosChanged(sender As Object, _
                                         e As AfterColPosChangedEventArgs) Handles grdETSettings.AfterColPosChanged
        ' Only a column resize is acted on.
        Dim i As Integer
        Dim col As UltraGridColumn

        Try
            ' Only a size change is acted on; moving or swapping columns leaves the stored widths
            ' alone, and nothing runs while the control is disposing.
            If mDisposing = False AndAlso e.PosChanged = PosChanged.Sized Then
                ' The table is cleared first, so after each resize it holds widths only for the
                ' columns visible at that moment; a hidden column loses any earlier entry.
                Me.mColumnWidthTable.Clear()
                ' Only band 0, the top-level rows, is scanned.
                For i = 0 To grdETSettings.DisplayLayout.Bands(0).Columns.Count - 1
                    If grdETSettings.DisplayLayout.Bands(0).Columns(i).Hidden = False Then
                        col = grdETSettings.DisplayLayout.Bands(0).Columns(i)
                        If mColumnWidthTable.ContainsKey(col.Key) Then
                            mColumnWidthTable(col.Key) = col.Width
                        Else
                            Me.mColumnWidthTable.Add(col.Key, col.Width)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles when our custom editors are exiting edit mode to save the value of the cell.
    ''' </summary>
    Private Sub _grid_AfterExitEditMode(sender As Object, e As EventArgs) Handles grdETSettings.AfterExitEditMode
        Dim sKey As String
        Dim sTime As String
        Dim ts As TimeSpan

        Try
            If mDisposing Then Exit Sub
            ' The active cell must still be the one the enter-edit handler covered, because its
            ' column key decides which editor's value is copied back and which editor is hidden.
            sKey = grdETSettings.ActiveCell.Column.Key
            Select Case sKey
                Case "Soil"
                    ' Drop-down editors write the text of their SelectedItem; the numeric editors
                    ' in later cases write their Value directly.
                    grdETSettings.ActiveCell.Value = _soilType.SelectedItem.ToString
                    _soilType.Visible = False
                    Return
                Case "SlopePct"
                    grdETSettings.ActiveCell.Value = _nudSlopePct.Value
                    _nudSlopePct.Visible = False
                    Return
                Case "Sun"
                    grdETSettings.ActiveCell.Value = _sunType.SelectedItem.ToString
                    _sunType.Visible = False
                    Return
                Case "PlantType"
                    grdETSettings.ActiveCell.Value = _plantType.SelectedItem.ToString
                    _plantType.Visible = False
                    Return
                Case "Maturity"
                    grdETSettings.ActiveCell.Value = _maturityType.SelectedItem.ToString
                    _maturityType.Visible = False
                    Return
                Case "SprinklerType"
                    grdETSettings.ActiveCell.Value = _sprinklerType.SelectedItem.ToString
                    _sprinklerType.Visible = False
                    Return
                Case "Program"
                    grdETSettings.ActiveCell.Value = _ETProg.SelectedItem.ToString
                    _ETProg.Visible = False
                    Return
                Case "Deficit"
                    grdETSettings.ActiveCell.Value = _nudDeficit.Value
                    _nudDeficit.Visible = False
                    Return
                Case "Precip"
                    grdETSettings.ActiveCell.Value = _nudPrecip.Value
                    _nudPrecip.Visible = False
                    Return
                Case "Pct"
                    grdETSettings.ActiveCell.Value = _nudETPct.Value
                    _nudETPct.Visible = False
                    Return
                Case "Cycle"
                    ts = _cycleSoakEditor.Time
                    ' Only the hours and minutes components of the editor's TimeSpan are stored,
                    ' with minutes padded to two digits: 1 h 5 min gives "1:05" and 0 h 45 min
                    ' gives "0:45"; seconds are dropped.
                    sTime = String.Format("{0:0}:{1:0#}", ts.Hours, ts.Minutes)
                    grdETSettings.ActiveCell.Value = sTime
                    _cycleSoakEditor.Visible = False
                    Return
                Case "Soak"
                    ts = _cycleSoakEditor.Time
                    ' Soak reads the same shared editor and uses the same h:mm format as Cycle.
                    sTime = String.Format("{0:0}:{1:0#}", ts.Hours, ts.Minutes)
                    grdETSettings.ActiveCell.Value = sTime
                    _cycleSoakEditor.Visible = False
                    Return
                Case "CycleSoakMode"
                    grdETSettings.ActiveCell.Value = _cboCSMode.SelectedItem.ToString
                    _cboCSMode.Visible = False
                    Return
                Case "Efficiency"
                    grdETSettings.ActiveCell.Value = _nudEfficy.Value
                    _nudEfficy.Visible = False
                    Return
            End Select
        Catch ex As Exception
            ' A column key with no case falls through the Select without writing anything;
            ' exceptions raised while writing back are handled here.
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the plant that matches the given name.
    ''' </summary>
    Private Function GetPlant(ByVal vName As String) As CoreFramework.Plant
        Dim p As CoreFramework.Plant

        Try
            ' Returns Nothing without scanning when mPlants is Nothing or empty.
            If Not mPlants Is Nothing AndAlso mPlants.Count > 0 Then
                For Each p In mPlants
                    ' A linear scan in which the first plant whose Name matches wins; under Option
                    ' Compare Text, "rose" matches "Rose".
                    If p.Name = vName Then
                        Return p
                    End If
                Next
            End If
            ' Reached when no plant matches; the catch path also returns Nothing, so a caller
            ' cannot tell a miss from an error.
            Return Nothing
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
            Return Nothing
        End Try
    End Function

End Class
