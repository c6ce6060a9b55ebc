' Option Compare Text makes every string comparison in this file case-insensitive, including the
' column-key Select Cases, the "SSG " name checks and the matching of localized names. The code
' runs in-place and multi-cell editing of the station grid. PreSetup runs before a cell enters
' edit mode: it either cancels the edit or places an overlay editor over the cell and records the
' row's device in _activeDevice. AfterExitEditMode hides that overlay again. For multi-cell edits,
' an editor event first captures the selected rows through MLCGetSelectedCells. UpdateCells or
' UpdateCell then write the new value into each selected cell and into the Controller.StationList
' entry at the same row index.
Option Compare Text

Imports Microsoft.Win32
Imports System.ComponentModel
Imports ControllerEmulation.SharedLib
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports IMSCore
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures
Imports L337Toolkit
Imports BellaNia
Imports ControllerEmulation
Imports DraraRen
Imports ControllerEmulation.StationList
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinEditors

Partial Public Class ctlStationSettings
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Device taken from the active row's Tag each time PreSetup runs. AfterCellUpdate reads it to
    ''' apply master valve changes, so it must belong to the row being edited.
    ''' </summary>
    Dim _activeDevice As IStationDevice
    ''' <summary>
    ''' Overlay control that PreSetup last placed over a cell.
    ''' </summary>
    Dim _activeEditorControl As Control
    ''' <summary>
    ''' Last integer converted from the multi-cell editor's text, passed on to UpdateCells.
    ''' </summary>
    Dim _tmpFlowAmount As Integer
    ''' <summary>
    ''' Text of the last flow designation chosen in the multi-cell combo.
    ''' </summary>
    Dim _tmpFormulaID As String
    ''' <summary>
    ''' While True, selection changes in the designation combo are ignored.
    ''' </summary>
    Dim _tmpEnabled As Boolean
    ''' <summary>
    ''' A designation combo selection is applied to the grid only while this is True.
    ''' </summary>
    Dim _multipleCellEdit As Boolean
    ''' <summary>
    ''' With an ACC controller, True cancels edits of Flow, FlowDesignation, FlowLimit and
    ''' AlarmDelay, and makes UpdateCell send SendUnitID with 1 instead of 0.
    ''' </summary>
    Dim isSyncOn As Boolean
    ''' <summary>
    ''' Row index of each selected cell, in selection order, filled by MLCGetSelectedCells. It is
    ''' Nothing when no cells are selected. UpdateCells only checks that it exists, then walks the
    ''' live selection.
    ''' </summary>
    Dim _intSelectedCells() As Integer
    ''' <summary>
    ''' Key of the column that was active when the selection was captured.
    ''' </summary>
    Dim _tmpActiveCellColumn As String
    ''' <summary>
    ''' Row index of the cell that last entered edit mode through PreSetup.
    ''' </summary>
    Dim _activeRowIdx As Integer

    ''' <summary>
    ''' Writes one integer to every selected cell of the active column and to the StationList entry
    ''' with the same index as the cell's row. This assumes grid rows are in StationList order.
    ''' Column keys not listed here are left unchanged. With isSSGCell True, only grdSSGs cells are
    ''' written and no device is touched.
    ''' </summary>
    Private Sub UpdateCells(ByVal timeValue As Integer, Optional ByVal isSSGCell As Boolean = False)
        Try
            ' Needs a selection captured first by MLCGetSelectedCells; without one, nothing is
            ' written.
            If _intSelectedCells Is Nothing Then Exit Sub
            Dim row As Integer = 0
            Dim s As String

            'Implementation started 05/03/2007
            AllowMultiCellOperations = False
            ' AllowMultiCellOperations has already been set to False at this point, even when this
            ' check exits.
            If gridStations.ActiveCell Is Nothing Then Exit Sub
            If isSSGCell = False Then
                s = gridStations.ActiveCell.Column.Key

                Select Case s
                    Case "Cycle"
                        For Each id As UltraGridCell In gridStations.Selected.Cells
                            row = id.Row.Index
                            ' Rows in Auto cycle-soak mode are skipped. For example, with rows 0,
                            ' 1 and 2 selected and row 1 in Auto, only rows 0 and 2 get the new
                            ' cycle time. The cell shows the value formatted as time, while the
                            ' device stores the raw integer.
                            If Controller.StationList(row).CycleSoadMode = CycleSoakMode.Manual Then
                                id.Value = _cycleSoakEditor.CvtIntToTime(timeValue)
                                Me.Controller.StationList(row).CycleTime = timeValue
                            End If
                        Next
                        Exit Sub
                    Case "Soak"
                        For Each id As UltraGridCell In gridStations.Selected.Cells
                            row = id.Row.Index
                            If Controller.StationList(row).CycleSoadMode = CycleSoakMode.Manual Then
                                id.Value = _cycleSoakEditor.CvtIntToTime(timeValue)
                                Me.Controller.StationList(row).SoakTime = timeValue
                            End If
                        Next
                        Exit Sub
                    Case "FlowLimit"
                        For Each id As UltraGridCell In gridStations.Selected.Cells
                            row = id.Row.Index
                            id.Value = timeValue
                            ' Every selected row must hold a StationACC, or the cast throws. Cells
                            ' already processed keep their new values, and the rest are skipped
                            ' through the handler below.
                            CType(Controller.StationList(row), StationACC).FlowLimitPercentage = timeValue
                        Next
                        Exit Sub
                    Case "AlarmDelay"
                        For Each id As UltraGridCell In gridStations.Selected.Cells
                            row = id.Row.Index
                            ' The cell shows the formatted time, while the device's FlowAlarmDelay
                            ' gets the raw integer.
                            id.Value = _ctlMultipleCellsEdit.CvtIntToTime(timeValue)
                            CType(Controller.StationList(row), StationACC).FlowAlarmDelay = timeValue
                        Next
                        Exit Sub
                End Select
            Else
                s = grdSSGs.ActiveCell.Column.Key
                Select Case s
                    ' In the SSG grid, Cycle and Soak cells receive the raw integer, not formatted
                    ' time.
                    Case "Cycle", "Soak"
                        For Each ic As UltraGridCell In grdSSGs.Selected.Cells
                            ic.Value = timeValue
                        Next
                        Exit Sub
                End Select
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Applies a display name to all selected cells of the active column, either a flow designation
    ''' or a flow unit depending on that column. Each name is converted to its enum once per row.
    ''' Flow capacity is then recomputed and, for ACC controllers, the unit ID command is sent. Both
    ''' of these happen whatever the column.
    ''' </summary>
    Private Sub UpdateCell(ByVal flowUnit As String)
        Try
            Dim row As Integer

            ' ActiveCell is dereferenced here, so callers must make sure a cell is active.
            If Not gridStations.ActiveCell.Column.Key Is Nothing Then
                Select Case gridStations.ActiveCell.Column.Key
                    Case Is = "FlowDesignation"
                        For Each ic As UltraGridCell In gridStations.Selected.Cells
                            row = ic.Row.Index
                            ic.Value = flowUnit.ToString
                            ' Cells keep the display text, while the device gets the enum parsed
                            ' by FlowDesignationEnumWrapper.
                            CType(Me.Controller.StationList(row), StationACC).FlowDesignation = CvtFlowDesignationNameToEnum(flowUnit)
                        Next
                        Exit Select
                    Case "FlowUnits"
                        For Each ic As UltraGridCell In gridStations.Selected.Cells
                            row = ic.Row.Index
                            ic.Value = flowUnit.ToString
                            ' A name that matches no localized unit string gives the enum's
                            ' default value.
                            Me.Controller.StationList(row).WaterFlowSetting = CvtFlowUnitNameToEnum(flowUnit)
                        Next
                        Exit Select
                End Select
            End If
            UpdateFlowCapacity()

            ' LW-172: update station unit if ACC; this works better at lower protocol layer but
            ' there is not enough communication with SSG devices at that level. At the higher level,
            ' it is possible to send to all ACC devices
            '
            If TypeOf Controller Is ACCController Then
                ' The command's second argument is 1 while sync is on and 0 otherwise.
                If isSyncOn Then
                    sendDeviceCommand(DeviceCommands_e.SendUnitID, 1) 'SU
                Else
                    sendDeviceCommand(DeviceCommands_e.SendUnitID, 0)
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before a station grid cell enters edit mode and acts as the gate for editing. The
    ''' checks run in this order: FormattedID is never editable; regular users cannot edit the name
    ''' and flow columns; then each column applies its own rules. Setting e.Cancel stops the edit.
    ''' Otherwise the column's overlay is sized to the cell's inner rectangle, seeded with the cell
    ''' value and shown.
    ''' </summary>
    Private Sub PreSetup(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gridStations.BeforeEnterEditMode
        Try
            Dim rowId As Integer
            Dim columnkey As String
            Dim cellElement As UIElement

            ' Clears any device left from an earlier edit; only the Flow case sets the tag again.
            Me._flowEditor.Tag = Nothing
            ' With nothing selected, the multi-cell editors are hidden.
            If Me.gridStations.Selected.Cells.Count = 0 Then
                _ctlMultipleCellsEdit.Visible = False
                Me._cboDesigMulticellsEdit.Visible = False
                _cboUnitMulticellEdit.Visible = False
            End If

            If gridStations.ActiveCell.Column.Key = "FormattedID" Then
                e.Cancel = True
                Exit Sub
            End If
            cellElement = gridStations.ActiveCell.GetUIElement
            _activeDevice = Nothing
            ' The row Tag must hold an IStationDevice or the cast throws. If it is Nothing, the
            ' method exits without cancelling, so the grid's own editor is used.
            _activeDevice = CType(gridStations.ActiveRow.Tag, IStationDevice)
            Me._activeRowIdx = gridStations.ActiveCell.Row.Index

            rowId = gridStations.ActiveRow.Index
            If _activeDevice Is Nothing Then Exit Sub
            columnkey = gridStations.ActiveCell.Column.Key

            If ApplicationFeaturesManager.UserType = EnumUserType.ctUsrRegular Then
                Select Case columnkey
                    Case "Name", "Flow", "FlowUnits", "FlowDesignation", "FlowLimit", "AlarmDelay"
                        e.Cancel = True
                        Exit Sub
                End Select

            End If
            ' Keys are compared in upper case. Option Compare Text already ignores case, so
            ' ToUpper only normalizes the key.
            Select Case columnkey.ToUpper

                ' Master valve cells open only when SetMVAttributes returns True. No overlay is
                ' shown; AfterCellUpdate applies the committed value to the device.
                Case "MASTERVALVE", "MASTERVALVE2"

                    If SetMVAttributes(_activeDevice, rowId) = False Then

                        e.Cancel = True
                        Exit Sub

                    End If


                Case "CYCLE"
                    If TypeOf _activeDevice Is Station Then
                        ' Station and SSG are checked separately because they are different types.
                        ' Any other device type skips the Auto check.
                        If CType(_activeDevice, Station).CycleSoadMode = CycleSoakMode.Auto Then

                            IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                            e.Cancel = True
                            Exit Sub
                        End If
                    ElseIf TypeOf _activeDevice Is SSG Then
                        If CType(_activeDevice, SSG).CycleSoadMode = CycleSoakMode.Auto Then
                            IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If

                    ' The overlay covers exactly the area inside the cell's borders.
                    _cycleSoakEditor.Location = New Point(cellElement.RectInsideBorders.Left, cellElement.RectInsideBorders.Top)
                    _cycleSoakEditor.Height = cellElement.RectInsideBorders.Height
                    _cycleSoakEditor.Width = cellElement.RectInsideBorders.Width
                    _cycleSoakEditor.ControlType = ctlCycleSoakEditor.EditorType.Cycle
                    _cycleSoakEditor.Text = gridStations.ActiveCell.Value
                    _cycleSoakEditor.Visible = True
                    ' The device is also stored in _stationDevice for code outside this method.
                    _cycleSoakEditor.StationDevice = _activeDevice
                    _stationDevice = _activeDevice
                    _activeEditorControl = _cycleSoakEditor
                    Exit Sub


                ' Same rules as the Cycle case; only the editor type differs.
                Case "SOAK"
                    If TypeOf _activeDevice Is Station Then
                        If CType(_activeDevice, Station).CycleSoadMode = CycleSoakMode.Auto Then

                            IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                            e.Cancel = True
                            Exit Sub
                        End If
                    ElseIf TypeOf _activeDevice Is SSG Then
                        If CType(_activeDevice, SSG).CycleSoadMode = CycleSoakMode.Auto Then

                            IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If

                    _cycleSoakEditor.Location = New Point(cellElement.RectInsideBorders.Left, cellElement.RectInsideBorders.Top)
                    _cycleSoakEditor.Height = cellElement.RectInsideBorders.Height
                    _cycleSoakEditor.Width = cellElement.RectInsideBorders.Width
                    _cycleSoakEditor.ControlType = ctlCycleSoakEditor.EditorType.Soak
                    _cycleSoakEditor.Text = gridStations.ActiveCell.Value
                    _cycleSoakEditor.Visible = True
                    _cycleSoakEditor.StationDevice = _activeDevice
                    _stationDevice = _activeDevice
                    _activeEditorControl = _cycleSoakEditor

                    Exit Sub

                Case "FLOW"
                    '810 LW-108: don't allow editing FLOW if ACC and SyncOn (disallow SU) 
                    If TypeOf Controller Is ACCController Then
                        If isSyncOn Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                    ' Rows named "SSG " (with the trailing space) cannot edit flow. The edit is
                    ' cancelled, and the Exit Sub after the If ends the method.
                    If gridStations.ActiveRow.Cells("Name").Text = "SSG " Then
                        e.Cancel = True
                    Else
                        If SetMVAttributes(_activeDevice, rowId) = False Then
                            e.Cancel = True
                            Exit Sub
                        End If

                        _flowEditor.Location = New Point(cellElement.RectInsideBorders.Left, cellElement.RectInsideBorders.Top)
                        _flowEditor.Height = cellElement.RectInsideBorders.Height
                        _flowEditor.Width = cellElement.RectInsideBorders.Width

                        _flowEditor.Text = gridStations.ActiveCell.Value
                        _flowEditor.Visible = True
                        _flowEditor.Tag = Me._activeDevice
                        ' ACC stations with a nonzero flow designation get 0 as the editor's lower
                        ' bound.
                        If TypeOf _activeDevice Is StationACC AndAlso CType(_activeDevice, StationACC).FlowDesignation <> 0 Then
                            _flowEditor.Minimum = 0.0
                        End If
                        _activeEditorControl = _flowEditor
                    End If

                    Exit Sub

                Case "FLOWDESIGNATION"
                    '810 LW-108: don't allow editing FLOW DESIG if ACC and SyncOn (disallow SU) 
                    If TypeOf Controller Is ACCController Then
                        If isSyncOn Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If

                    ' The same "SSG " row name rule as for Flow.
                    If gridStations.ActiveRow.Cells("Name").Text = "SSG " Then
                        e.Cancel = True
                    Else
                        If SetMVAttributes(_activeDevice, rowId) = False Then
                            e.Cancel = True
                            Exit Sub
                        End If

                        _flowDesignation.Location = New Point(cellElement.RectInsideBorders.Left, cellElement.RectInsideBorders.Top)
                        _flowDesignation.Height = cellElement.RectInsideBorders.Height
                        _flowDesignation.Width = cellElement.RectInsideBorders.Width

                        _flowDesignation.Text = gridStations.ActiveCell.Value
                        _flowDesignation.Visible = True
                        _activeEditorControl = _flowDesignation
                    End If

                    Exit Sub

                Case "FLOWLIMIT"
                    '810 LW-108: don't allow editing FLOW LIMIT if ACC and SyncOn (disallow SU) 
                    If TypeOf Controller Is ACCController Then
                        If isSyncOn Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If

                    If SetMVAttributes(_activeDevice, rowId) = False Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    _limit.Location = New Point(cellElement.RectInsideBorders.Left, cellElement.RectInsideBorders.Top)
                    _limit.Height = cellElement.RectInsideBorders.Height
                    _limit.Width = cellElement.RectInsideBorders.Width
                    ' Flow limit input is bounded to 110 through 300.
                    _limit.Minimum = 110
                    _limit.Maximum = 300

                    _limit.Text = gridStations.ActiveCell.Value

                    _limit.Visible = True
                    _activeEditorControl = _limit
                    Exit Sub

                Case "ALARMDELAY"
                    '810 LW-108: don't allow editing ALARM DELAY if ACC and SyncOn (disallow SU) 
                    If TypeOf Controller Is ACCController Then
                        If isSyncOn Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If

                    ' Alarm delay follows the same permission check as the other ACC columns.
                    If SetMVAttributes(_activeDevice, rowId) = False Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    _delay.Location = New Point(cellElement.RectInsideBorders.Left, cellElement.RectInsideBorders.Top)
                    _delay.Height = cellElement.RectInsideBorders.Height
                    _delay.Width = cellElement.RectInsideBorders.Width

                    _delay.Text = gridStations.ActiveCell.Value.ToString

                    _delay.Visible = True
                    _activeEditorControl = _delay
                    Exit Sub

                Case "FLOWUNITS"

                    If SetMVAttributes(_activeDevice, rowId) = False Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' The unit overlay is used only when the site-wide water flow unit is 0.
                    ' Otherwise the method exits without cancelling, and the grid edits the cell
                    ' itself.
                    If Controller.Site.System.WaterFlowUnit <> 0 Then Exit Sub

                    _flowUnit.Location = New Point(cellElement.RectInsideBorders.Left, cellElement.RectInsideBorders.Top)
                    _flowUnit.Height = cellElement.RectInsideBorders.Height
                    _flowUnit.Width = cellElement.RectInsideBorders.Width

                    _flowUnit.Text = gridStations.ActiveCell.Value.ToString
                    _flowUnit.Visible = True
                    _activeEditorControl = _flowUnit

                    Exit Sub
            End Select

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Hides the overlay that belongs to the active cell's column once editing ends. Only FlowLimit
    ''' copies its overlay value back into the cell here.
    ''' </summary>
    Private Sub gridStations_AfterExitEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridStations.AfterExitEditMode
        'Implementation started 05/02/2007
        Try
            If gridStations.ActiveCell Is Nothing Then Exit Sub
            If gridStations.ActiveCell.Column.Key = "Cycle" Then
                _cycleSoakEditor.Visible = False
            ElseIf gridStations.ActiveCell.Column.Key = "Soak" Then
                _cycleSoakEditor.Visible = False
            ElseIf gridStations.ActiveCell.Column.Key = "Flow" Then
                _flowEditor.Visible = False
                _flowEditor.ToString()
            ElseIf gridStations.ActiveCell.Column.Key = "FlowDesignation" Then
                _flowDesignation.Visible = False
            ElseIf gridStations.ActiveCell.Column.Key = "FlowLimit" Then
                _limit.Visible = False
                _limit.ToString()
                gridStations.ActiveCell.Value = _limit.Value
            ElseIf gridStations.ActiveCell.Column.Key = "AlarmDelay" Then
                _delay.Visible = False
            ElseIf gridStations.ActiveCell.Column.Key = "FlowUnits" Then
                _flowUnit.Visible = False
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Matches a localized display name against the four unit strings; case is ignored because of
    ''' Option Compare Text. An unmatched name returns the enum's default value.
    ''' </summary>
    Private Function CvtFlowUnitNameToEnum(ByVal name As String) As ControllerEmulation.WaterFlowSetting_e
        Try
            Dim retVal As WaterFlowSetting_e
            Select Case name
                Case I18n.GetString("FRMD_GPM_333")
                    retVal = WaterFlowSetting_e.GPM
                Case I18n.GetString("CTLC_GPH_2147")
                    retVal = WaterFlowSetting_e.GPH
                Case I18n.GetString("MDLD_LPM_382")
                    retVal = WaterFlowSetting_e.LPM
                Case I18n.GetString("CTLC_M3PH_2148")
                    retVal = WaterFlowSetting_e.M3PH
            End Select
            Return retVal
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Inverse of CvtFlowUnitNameToEnum. An unlisted value returns Nothing.
    ''' </summary>
    Private Function CvtFlowUnitEnumToName(ByVal val As WaterFlowSetting_e) As String
        Try
            Dim retVal As String
            Select Case val
                Case WaterFlowSetting_e.GPM
                    retVal = I18n.GetString("FRMD_GPM_333")
                Case WaterFlowSetting_e.GPH
                    retVal = I18n.GetString("CTLC_GPH_2147")
                Case WaterFlowSetting_e.LPM
                    retVal = I18n.GetString("MDLD_LPM_382")
                Case WaterFlowSetting_e.M3PH
                    retVal = I18n.GetString("CTLC_M3PH_2148")
            End Select
            Return retVal
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' The display name comes from FlowDesignationEnumWrapper's ToString.
    ''' </summary>
    Private Function CvtFlowDesignationEnumToName(ByVal val As IMSCore.IMMSEnums.ACCFlowDesignation_e) As String
        Try
            Dim tmpACCFlowDesignationEnumWrapper As New FlowDesignationEnumWrapper(val)
            Return tmpACCFlowDesignationEnumWrapper.ToString
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' FlowDesignationEnumWrapper parses the name, and its Value is returned.
    ''' </summary>
    Private Function CvtFlowDesignationNameToEnum(ByVal name As String) As IMSCore.IMMSEnums.ACCFlowDesignation_e
        Try
            Dim tmpACCFlowDesignationEnumWrapper As New FlowDesignationEnumWrapper(name)
            Return tmpACCFlowDesignationEnumWrapper.Value
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Each call also hides all multi-cell editors.
    ''' </summary>
    Private Sub AfterRowUpdate(ByVal sender As Object, ByVal arg As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles gridStations.AfterRowUpdate

        Try
            ' Every committed row notifies listeners and then checks for duplicate names.
            RaiseEvent ValueChanged(Me)
            CheckDupStnOnNameChange()
            Me._nudMultipleCellsEditor.Visible = False
            Me._cboDesigMulticellsEdit.Visible = False
            _cboUnitMulticellEdit.Visible = False
            Me._ctlMultipleCellsEdit.Visible = False
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a committed cell value to _activeDevice, so it relies on PreSetup having run for
    ''' this row. For ACC controllers, a name change runs the duplicate-name check only for SSGs or
    ''' for stations whose SSGID is not -1. Any other non-SSG device must be a StationACC for the
    ''' cast to succeed.
    ''' </summary>
    Private Sub AfterCellUpdate(ByVal sender As Object, ByVal arg As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridStations.AfterCellUpdate
        Try
            Select Case arg.Cell.Column.Key
                Case "Name"
                    If TypeOf _Controller Is ACCController Then
                        If TypeOf _activeDevice Is SSG Then
                            CheckDupStnOnNameChange()
                        ElseIf CType(_activeDevice, StationACC).SSGID <> -1 Then
                            CheckDupStnOnNameChange()
                        End If
                    End If
                Case "MasterValve"
                    _activeDevice.MasterValve = CBool(arg.Cell.Value)
                Case "MasterValve2"
                    ' Only StationACC devices have a second master valve; other devices ignore
                    ' this column.
                    If TypeOf _activeDevice Is StationACC Then
                        CType(_activeDevice, StationACC).MasterValve2 = CBool(arg.Cell.Value)
                    End If

            End Select

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' For Name cells, a key press forces edit mode and then reads the current text length.
    ''' </summary>
    Private Sub gridStations_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles gridStations.KeyPress
        'resolve case to make sure MaxLength 12 
        Dim length As Integer
        Try

            If gridStations.ActiveCell Is Nothing Then Exit Sub
            If gridStations.ActiveCell.Column.Key = "Name" Then
                Me.gridStations.PerformAction(UltraGridAction.EnterEditMode)
                length = gridStations.ActiveCell.Text.Length
            End If
            If Me.gridStations.ActiveCell.Column.Key = "Name" Then
                ' Chr(8) is Backspace.
                If length >= 12 AndAlso e.KeyChar = Chr(8) Then
                    gridStations.ActiveCell.Text.Remove(length - 1, 1)
                ElseIf Me.gridStations.ActiveCell.SelText.Length Then
                    If Char.IsControl(e.KeyChar) = False Then
                        If length Then
                            Me.gridStations.ActiveCell.Text.Replace(Me.gridStations.ActiveCell.Text, e.KeyChar)
                        Else
                            Me.gridStations.ActiveCell.Text.StartsWith(e.KeyChar)
                        End If

                    End If
                ElseIf length >= 12 Then
                    MsgBox(I18n.GetString("CTLS_THEMAXI_1714"), MsgBoxStyle.Information)
                    e.Handled = True
                End If
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Each key press in the numeric multi-cell editor recaptures the current selection.
    ''' </summary>
    Private Sub _nudMultipleCellsEditor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _nudMultipleCellsEditor.KeyPress
        Try
            _intSelectedCells = Nothing
            MLCGetSelectedCells()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Each change in the multi-cell time editor recaptures the selection, so UpdateCells sees the
    ''' current rows.
    ''' </summary>
    Private Sub _ctlMultipleCellsEdit_Change(ByVal isEnable As Boolean) Handles _ctlMultipleCellsEdit.Change
        Try
            _intSelectedCells = Nothing
            MLCGetSelectedCells()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Records the active column key and one row index per selected cell. Several selected cells in
    ''' one row give repeated indexes: cells in rows 2, 5 and 5 give {2, 5, 5}. With no selection,
    ''' the array is set to Nothing.
    ''' </summary>
    Private Sub MLCGetSelectedCells()
        Try
            Dim ic As UltraGridCell
            Dim i As Integer = 0
            Dim row As Integer
            If Not Me.gridStations.ActiveCell Is Nothing Then
                Me._tmpActiveCellColumn = Me.gridStations.ActiveCell.Column.Key
            End If

            If Me.gridStations.Selected.Cells.Count > 0 Then

                ' The upper bound is count minus one because arrays are zero-based.
                ReDim _intSelectedCells(gridStations.Selected.Cells.Count - 1)
                For Each ic In gridStations.Selected.Cells
                    row = ic.Row.Index
                    _intSelectedCells(i) = row
                    i += 1
                Next
            Else
                _intSelectedCells = Nothing
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub _ctlMultipleCellsEdit_Edit(ByVal text As String) Handles _ctlMultipleCellsEdit.Edit
        Try
            ' The editor's time text is converted to an integer and written to the station grid.
            _tmpFlowAmount = _ctlMultipleCellsEdit.CvtTimeToInt(text)
            UpdateCells(_tmpFlowAmount, False)


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Applies a designation chosen in the multi-cell combo to all selected cells through
    ''' UpdateCell, then hides the combo. It does nothing while _tmpEnabled is True, when no cell is
    ''' active, when no item is selected, or when multi-cell editing is off.
    ''' </summary>
    Private Sub _cboDesigMulticellsEdit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cboDesigMulticellsEdit.SelectedIndexChanged
        Try
            If Me._tmpEnabled = True Then Exit Sub
            If gridStations.ActiveCell Is Nothing Then Exit Sub
            If _cboDesigMulticellsEdit.SelectedItem Is Nothing Then Exit Sub
            If _multipleCellEdit = True Then
                _tmpFormulaID = _cboDesigMulticellsEdit.SelectedItem.ToString
                UpdateCell(_tmpFormulaID)
                _cboDesigMulticellsEdit.Visible = False
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
