' Handles editing of the station and SSG grids on the station settings control, centred on the
' flow columns. A flow edit starts in the flow editor overlay. Flow_ValueChanged copies each
' change into the grid's Flow cell, and SaveFlowEditor runs on Enter or when the editor loses
' focus, writes the value to iStation.WaterFlow after any unit conversion, then hides the editor.
' For an ACC controller, the lock toggle flips UnitMulticellChangeCanceled, which
' ResetFlowColumnViews and UpdateFlowRelatedColumns read to style the Flow, FlowDesignation,
' FlowLimit and AlarmDelay cells as locked or by each station's flow designation. SSG grid rows
' carry their group in Tag, set in grdSSGs_InitializeRow, and a flow change to a station found in
' any group triggers a full grid refresh.
Option Compare Text

Imports ControllerEmulation
Imports GenericCommManager.I18n
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports L337Toolkit

Partial Public Class ctlStationSettings
    Inherits System.Windows.Forms.UserControl

#Region " Private Components "
    '
    ' Station interface.
    '
    Private iStation As IStationDevice

    '
    ' Unit multicell value edit management.  
    ' Added 13 December 2004
    '
    Private ActiveEditControl As Control
    ''' <summary>
    ''' Holds the text of the multicell combo's selected item, written just before it is passed to
    ''' SaveUnitMulticellSettings.
    ''' </summary>
    Private ActiveGridControlCellValue As String ' Holds value of the active cell in the grid, i.e., the unit multicell string.
    ''' <summary>
    ''' While True, the multicell combo's SelectedIndexChanged handler returns at once, so a
    ''' selection is not saved twice.
    ''' </summary>
    Private UnitMulticellChangeHasBeenCommitted As Boolean
    ''' <summary>
    ''' Doubles as the flow column lock flag: ResetFlowColumnViews sets it to True when locking, and
    ''' UpdateFlowRelatedColumns then paints the flow cells gray instead of styling them by
    ''' designation.
    ''' </summary>
    Private UnitMulticellChangeCanceled As Boolean
    '
    ' Used to handle/ignore mouse up event.
    '
    Private mMouseButtonUsed As MouseButtons
    '
    ' Top row in the grid.
    '
    Private miTopGridRow As Integer
    '
    ' Handles unexpected exceptions.
    '
    Private exceptionHandler As New UnexpectedExceptionHandler("ctlStationSettings")
#End Region

#Region "Properties "
    '
    ' Controller property (the property is actually defined in another part of the partial class.  Here we need to
    ' declare a class level variable for use in this part of the class.
    '

#End Region  ' Properties

#Region " Private Events "

    ''' <summary>
    ''' Commits a multicell choice from the overlay combo. The handler only proceeds when no commit
    ''' is flagged, a grid cell is active and an item is selected; it then saves the item's text and
    ''' hides the combo.
    ''' </summary>
    Private Sub cboUnitMulticellEdit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cboUnitMulticellEdit.SelectedIndexChanged

        Try

            '
            ' Avoid running this twice.
            '
            If UnitMulticellChangeHasBeenCommitted Then Exit Sub

            If Me.gridStations.ActiveCell Is Nothing Then Exit Sub

            '
            ' Don't save if the user decided to cancel the edit.
            '
            If _cboUnitMulticellEdit.SelectedItem Is Nothing Then
                ' Leaving here keeps the combo visible and saves nothing, because SelectedItem is
                ' Nothing when the edit was abandoned.
                Exit Sub
            End If

            ActiveGridControlCellValue = _cboUnitMulticellEdit.SelectedItem.ToString()

            ' If the save throws, the catch block is reached before the next line, so the combo
            ' stays visible.
            SaveUnitMulticellSettings(ActiveGridControlCellValue)

            ' The combo is hidden only after a successful save, so its dropdown closes once the
            ' value has been written.
            _cboUnitMulticellEdit.Visible = False

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub
    '
    ' Handles key press on the list view.
    '
    ' Added 13 December 2004
    '
    Private Sub ssgListViewMembers_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwSSGMembers.KeyDown

        ' Delete with a selection asks for confirmation and removes the chosen members on OK.
        ' Delete with nothing selected shows a prompt and leaves without reselecting, and other
        ' keys do nothing.
        Try

            If lvwSSGMembers.SelectedItems Is Nothing Then
                Exit Sub
            End If

            If e.KeyCode = Keys.Delete Then
                ' Checks the count separately, because SelectedItems can be an empty collection
                ' rather than Nothing.
                If lvwSSGMembers.SelectedItems.Count > 0 Then

                    '
                    ' At least one item is selected.
                    '
                    Select Case MsgBox(GetString("CTLS_AREYOUS_1712"), MsgBoxStyle.OkCancel)

                        Case MsgBoxResult.Ok

                            ' REMOVE SELECTED ITEMS FROM GROUP.

                            RemoveSelectedItemsFromSSGMemberListView()

                    End Select

                Else   ' 0 = lvwSSGMembers.SelectedItems.Count

                    ' MESSAGE SELECT ITEMS TO REMOVE.'
                    MessageBox.Show(GetString("CTLS_SELECTE_1713"))

                    ' Returning here skips the reselection below, so with no selection the list is
                    ' left as it was.
                    Exit Sub

                End If

            End If


            ' This runs after a cancelled or completed removal, so the first member is
            ' selected again.
            If e.KeyCode = Keys.Delete AndAlso lvwSSGMembers.Items.Count > 0 Then
                lvwSSGMembers.Items(0).Selected = True
            End If

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    ''' <summary>
    ''' A double-click on a single selected cell is treated as a left click. FlowDesignation cells
    ''' go through the custom editor setup, and any other column uses the grid's own edit mode.
    ''' </summary>
    Private Sub gridStations_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridStations.DoubleClick

        Try

            '
            ' Check for controller.
            '
            If Not (_Controller Is Nothing) Then

                '
                ' We just act as if the left mouse button had been clicked.
                '
                mMouseButtonUsed = Windows.Forms.MouseButtons.Left
                ' _buttonDown is set together with mMouseButtonUsed so that handlers in other
                ' parts of the class see the same button as for a real left click.
                _buttonDown = Windows.Forms.MouseButtons.Left

                If Me.gridStations.Selected.Cells.Count = 1 Then
                    If gridStations.Selected.Cells.Count = 1 Then

                        '
                        ' Open the flow edit control for flows, and default editor for all other cells.
                        '
                        If gridStations.ActiveCell.Column.Key = "FlowDesignation" Then
                            ' Passing the right button with True asks
                            ' gridStations_InitializeEditorValue to open the flow designation
                            ' editor for the active cell.
                            gridStations_InitializeEditorValue(Windows.Forms.MouseButtons.Right, True)
                        Else
                            ' For other cells the sender grid is told to enter its built-in edit
                            ' mode on the active cell.
                            CType(sender, UltraGrid).PerformAction(UltraGridAction.EnterEditMode)

                        End If


                    End If  ' 1 = grdStations.Selected.Cells.Count
                End If  ' 1 = grdStations.Selected.Cells.Count

            End If  ' Not (_Controller Is Nothing)
        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub
    ''' <summary>
    ''' Hides whatever overlay editor is registered in ActiveEditControl. A Nothing reference means
    ''' no overlay is open, and the method does nothing.
    ''' </summary>
    Private Sub ResetActiveEditControl()

        Try

            If Not (ActiveEditControl Is Nothing) Then
                ActiveEditControl.Visible = False
            End If

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub
    ''' <summary>
    ''' Each mouse press first hides any open overlay editor. MasterValve, MasterValve2 and Name
    ''' cells then enter edit mode at once, so one click starts editing them, while other columns
    ''' keep the grid's default behaviour.
    ''' </summary>
    Private Sub gridStations_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridStations.MouseDown

        Try

            ResetActiveEditControl()

            If gridStations.ActiveCell Is Nothing Then Exit Sub

            Select Case gridStations.ActiveCell.Column.Key
                Case "MasterValve", "MasterValve2", "Name"
                    CType(sender, UltraGrid).PerformAction(UltraGridAction.EnterEditMode)
            End Select

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub
    ''' <summary>
    ''' Enter commits the flow editor through SaveFlowEditor, and any other key is left to the
    ''' editor.
    ''' </summary>
    Private Sub FlowEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _flowEditor.KeyDown

        Try

            If e.KeyCode = Keys.Enter Then
                ' SAVE FLOW EDITOR.
                SaveFlowEditor()

            End If

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    '
    ' Saves flow editor.
    '
    ' Added 14 December 2004
    '
    Private Sub FlowEditor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _flowEditor.Leave

        ' Leaving the editor saves too. Because SaveFlowEditor hides the editor, a Leave that
        ' follows an Enter save finds it invisible and writes nothing again.
        Try

            SaveFlowEditor()

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    '
    ' Saves flow editor.
    '
    ' Added 14 December 2004
    '
    Private Sub SaveFlowEditor()

        ' Writes the edited flow to the station, refreshes the grid if the station belongs to an
        ' SSG, mirrors the value into the Flow cell, and hides the editor. Work is done only when
        ' a controller exists and the editor is visible, so a repeated call is harmless.
        Try

            '
            ' Check for controller.
            '
            If Not (_Controller Is Nothing) Then

                '
                ' Only if the flow editor is visible.
                '
                If _flowEditor.Visible Then
                    Dim strFlow As String = Me._flowEditor.ToString

                    '
                    ' UPDATED 6 June 2005.  Handles Flows displayed in Gallons/min and Liters/Min.
                    ' 1 gallon = 3.785411784 Liters
                    '
                    Dim stationWithFlowChange As Station = DirectCast(gridStations.ActiveRow.Tag, Station)

                    If Not stationWithFlowChange Is Nothing Then

                        ' For a BController, the editor value is stored as entered, whatever the
                        ' site's flow unit.
                        If TypeOf _Controller Is BController Then
                            iStation.WaterFlow = Convert.ToSingle(_flowEditor.Value)
                        Else
                            '
                            ' Note that the control edits the values in the selected display mode.
                            '
                            If _Controller.Site.System.WaterFlowUnit = FlowUnit_e.Gallons Then
                                iStation.WaterFlow = Convert.ToSingle(_flowEditor.Value)
                            ElseIf _Controller.Site.System.WaterFlowUnit = FlowUnit_e.Liters Then
                                ' The editor holds liters, and this factor converts them to the
                                ' gallons WaterFlow is stored in. For example, 10 in the editor
                                ' stores 10 × 0.2642007926023778 ≈ 2.642.
                                iStation.WaterFlow = Convert.ToDouble(_flowEditor.Value) * 0.2642007926023778
                            Else
                                ' Any unit other than gallons or liters is scaled by this fixed
                                ' factor, so for example 10 in the editor stores 10 ×
                                ' 4.40286753930247 ≈ 44.03.
                                iStation.WaterFlow = Convert.ToDouble(_flowEditor.Value) * 4.40286753930247
                            End If
                        End If


                        ' Starts as False and becomes True at the first group found to contain the
                        ' station.
                        Dim bInSSG As Boolean

                        ' An SSGID of -1 marks a station outside every group, so the scan of the
                        ' SSG grid is skipped for it.
                        If Not stationWithFlowChange.SSGID = -1 Then

                            ' Each SSG grid row carries its group in Tag (set in
                            ' grdSSGs_InitializeRow), and stations are matched by StationID rather
                            ' than by reference.
                            For Each gridSSGRow As UltraGridRow In grdSSGs.Rows
                                Dim c As SSG = DirectCast(gridSSGRow.Tag, SSG)
                                If Not c Is Nothing Then

                                    If c.Count > 0 Then

                                        For Each s As Station In c

                                            If stationWithFlowChange.StationID = s.StationID Then
                                                bInSSG = True
                                                Exit For
                                            End If
                                        Next

                                    End If

                                    ' The first group containing the station triggers one full
                                    ' refresh, and the outer loop stops, so further groups are not
                                    ' scanned.
                                    If bInSSG Then
                                        FullRefreshGrid()
                                        Exit For
                                    End If
                                    
                                End If  ' Not c Is Nothing

                            Next  ' gridSSGRow     

                        End If  ' Not stationWithFlowChange.SSGID = -1

                    End If  ' Not stationWithFlowChange Is Nothing

                    ' The cell shows the value as typed in the display unit, not the converted
                    ' stored value. With liters selected, typing 10 shows 10 in the cell while
                    ' WaterFlow gets about 2.642.
                    Me.gridStations.ActiveRow.Cells("Flow").Value = Me._flowEditor.Value

                End If  '  _flowEditor.Visible

            End If  ' Not _Controller Is Nothing

            '
            ' Make flow editor invisible.
            '
            Me._flowEditor.Visible = False

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub
    ''' <summary>
    ''' Mirrors each change in the visible flow editor into the active row's Flow cell and refreshes
    ''' the grid when the station is in an SSG. The station's WaterFlow is not written here; that
    ''' happens only in SaveFlowEditor.
    ''' </summary>
    Private Sub Flow_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _flowEditor.ValueChanged

        Try

            If Not _Controller Is Nothing Then

                If Me._flowEditor.Visible Then
                    Dim strFlow As String = Me._flowEditor.ToString

                    ' The cell is updated before the SSG scan, so a full refresh triggered below
                    ' already sees the new value.
                    Me.gridStations.ActiveRow.Cells("Flow").Value = Me._flowEditor.Value

                    Dim stationWithFlowChange As Station = DirectCast(gridStations.ActiveRow.Tag, Station)

                    If Not stationWithFlowChange Is Nothing Then

                        Dim bInSSG As Boolean

                        ' The same SSG membership scan as in SaveFlowEditor: skipped for SSGID -1,
                        ' and stopping at the first group that lists the station's StationID.
                        If Not stationWithFlowChange.SSGID = -1 Then

                            For Each gridSSGRow As UltraGridRow In grdSSGs.Rows

                                Dim c As SSG = DirectCast(gridSSGRow.Tag, SSG)
                                If Not c Is Nothing Then

                                    If c.Count > 0 Then

                                        For Each s As Station In c

                                            If stationWithFlowChange.StationID = s.StationID Then
                                                bInSSG = True
                                                Exit For
                                            End If
                                        Next

                                    End If

                                    If bInSSG Then
                                        FullRefreshGrid()
                                        Exit For
                                    End If


                                End If

                            Next

                        End If

                    End If  ' Not stationWithFlowChange Is Nothing

                End If

            End If

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub
    Private Sub btnGetStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetStatus.Click

        Try

            ' DoWork carries out the status request; any exception it raises goes to the control's
            ' handler.
            DoWork()

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub
    ''' <summary>
    ''' Sets a control's Text from any thread. Off the UI thread, the call is wrapped in an
    ''' UpdateTextDelegate that points back to this method and run through Invoke, which waits until
    ''' the UI thread re-enters here with InvokeRequired False and sets the text directly.
    ''' </summary>
    Private Sub UpdateText(ByVal ctl As Control, ByVal Text As String)

        Try

            If Me.InvokeRequired Then
                Dim updt As New UpdateTextDelegate(AddressOf UpdateText)
                ' objArray(1) declares two slots, indices 0 and 1, matching the two parameters of
                ' UpdateText in order.
                Dim objArray(1) As Object

                '
                ' Copy parameters.
                ' 
                objArray(0) = ctl
                objArray(1) = Text

                '
                ' Invoke
                '
                Invoke(updt, objArray)
            Else
                ctl.Text = Text
            End If

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    '
    ' Represents the method that will be called when the 
    ' ACC controller property changes.
    '
    ' Added 18 May 2007
    '
    Private Sub updateacclabels() Handles _Controller.RefreshGui

        ' Runs on the controller's RefreshGui event and goes through UpdateText, so the label
        ' update works whichever thread raises the event. Controllers that are not ACCController
        ' leave the label unchanged.
        Try

            ' Before doing anything update true count.
            If TypeOf Controller Is ACCController Then
                Me.UpdateText(Me.lblTrueCountValue, (DirectCast(Controller, ACCController)).TrueStationSize)
            End If

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    '
    ' Toggles the flow column views between locked and unlocked.
    '
    Private Sub ResetFlowColumnViews(ByVal imageIndex As Integer)

        ' Flips the lock state from the button's current image index. Index 0 switches to 1 and
        ' unlocks (flag False); any other index switches to 0 and locks (flag True). So clicking a
        ' button that shows image 0 unlocks the columns, and clicking again locks them.
        Try

            If imageIndex = 0 Then
                btnToggleFlowColumns.ImageIndex = 1
                imageIndex = 1
                UnitMulticellChangeCanceled = False
            Else
                btnToggleFlowColumns.ImageIndex = 0
                imageIndex = 0
                UnitMulticellChangeCanceled = True
            End If

            ' The new lock state is also pushed into the ACC controller, so the controller's
            ' FlowColumnLocked always matches UnitMulticellChangeCanceled after a toggle.
            If TypeOf Controller Is ACCController Then
                DirectCast(Controller, ACCController).FlowColumnLocked = UnitMulticellChangeCanceled
            End If

            ' Locked shows the locked texts and hides the message icon; unlocked shows the other
            ' texts with the icon at the left. Both branches restyle every row with icons shown
            ' (blastIcon False).
            If UnitMulticellChangeCanceled Then
                lblFlowColumnsStatus.Text = GetString("CTLS_FLOWCOL_1697")
                lblFlowColumnStatusMessage.Text = GetString("CTLS_FLOWVAL_1715")
                lblMessageIcon.Visible = False
                UpdateFlowRelatedColumns(False)
            Else
                lblFlowColumnsStatus.Text = GetString("CTLS_FLOWCOL_1716")
                lblFlowColumnStatusMessage.Text = GetString("CTLS_FLOWVAL_1717")
                lblMessageIcon.Visible = True
                lblFlowColumnStatusMessage.ImageAlign = ContentAlignment.MiddleLeft
                UpdateFlowRelatedColumns(False)
            End If

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    '
    ' Sets the appearance of the flow cells of a single station row.
    '
    Private Sub UpdateRowFlowCells(ByVal row As UltraGridRow)

        ' Restyles the Flow and FlowDesignation cells of one row. Unlike UpdateFlowRelatedColumns,
        ' it does not check the lock flag, so a locked row restyled here loses its gray lock look.
        Dim rowStation As Station

        Try

            If Controller Is Nothing Then Exit Sub

            ' For ACC, both cells are first reset to white, black, plain text with no image, so a
            ' designation change never leaves the previous highlight behind.
            If TypeOf Controller Is ACCController Then

                row.Cells("Flow").Appearance.BackColor = Color.White
                row.Cells("FlowDesignation").Appearance.BackColor = Color.White
                row.Cells("Flow").Appearance.ForeColor = Color.Black
                row.Cells("FlowDesignation").Appearance.ForeColor = Color.Black
                row.Cells("Flow").Appearance.Image = Nothing
                row.Cells("Flow").Appearance.FontData.Bold = DefaultableBoolean.False
                row.Cells("FlowDesignation").Appearance.Image = Nothing
                row.Cells("FlowDesignation").Appearance.FontData.Bold = DefaultableBoolean.False

                rowStation = DirectCast(row.Tag, Station)

                If Not rowStation Is Nothing Then
                    If TypeOf rowStation Is StationACC Then

                        ' UseLearnedFlow and FlowNotMonitored mark the FlowDesignation cell in
                        ' bold with image 2, in steel blue or rosy brown. IgnoreFlowData marks the
                        ' Flow cell instead, in dark blue, and FlowNotLearned keeps the reset
                        ' look.
                        Select Case DirectCast(rowStation, StationACC).FlowDesignation
                            Case ACCFlowDesignation_e.UseLearnedFlow
                                row.Cells("FlowDesignation").Appearance.Image = ImageList1.Images(2)
                                row.Cells("FlowDesignation").Appearance.FontData.Bold = DefaultableBoolean.True
                                row.Cells("FlowDesignation").Appearance.ForeColor = Color.SteelBlue
                            Case ACCFlowDesignation_e.FlowNotMonitored
                                row.Cells("FlowDesignation").Appearance.Image = ImageList1.Images(2)
                                row.Cells("FlowDesignation").Appearance.FontData.Bold = DefaultableBoolean.True
                                row.Cells("FlowDesignation").Appearance.ForeColor = Color.RosyBrown
                            Case ACCFlowDesignation_e.IgnoreFlowData
                                row.Cells("Flow").Appearance.Image = ImageList1.Images(2)
                                row.Cells("Flow").Appearance.FontData.Bold = DefaultableBoolean.True
                                row.Cells("Flow").Appearance.ForeColor = Color.DarkBlue
                            Case ACCFlowDesignation_e.FlowNotLearned
                        End Select

                    End If
                End If

            ElseIf row.Index > _Controller.StationList.Count - 1 Then
                row.Cells("Flow").Appearance.BackColor = Color.Gainsboro
            Else
                row.Cells("Flow").Appearance.BackColor = Color.White
                row.Cells("Flow").Appearance.Image = Nothing
                row.Cells("Flow").Appearance.FontData.Bold = DefaultableBoolean.False
                row.Cells("Flow").Appearance.ForeColor = Color.Black
            End If

            ' Empty rows at the bottom of the grid get the same Gainsboro as rows past the station
            ' count.
            gridStations.DisplayLayout.EmptyRowSettings.CellAppearance.BackColor = Color.Gainsboro

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    '
    ' Sets the appearance of the flow related columns of all station rows.
    '
    Public Sub UpdateFlowRelatedColumns(Optional ByVal blastIcon As Boolean = False)

        ' Restyles the flow-related cells of every station row. For ACC the lock flag picks
        ' between designation styling and the gray locked look, and blastIcon True drops the
        ' images while keeping colours and boldness. For other controllers only the Flow cell is
        ' styled, graying rows past the station count.
        Try

            If Controller Is Nothing Then Exit Sub

            If TypeOf Controller Is ACCController Then

                ' Column-level images are cleared first, so only the per-cell images set below are
                ' shown.
                gridStations.DisplayLayout.Bands(0).Columns("FlowDesignation").Layout.Appearance.Image = Nothing
                gridStations.DisplayLayout.Bands(0).Columns("Flow").Layout.Appearance.Image = Nothing

                If Not UnitMulticellChangeCanceled Then

                    ' Each row's four flow cells are reset to white, black, plain text with no
                    ' image before any highlight is applied, so highlights from an earlier
                    ' designation or lock state are removed.
                    For Each gridRow As UltraGridRow In gridStations.Rows

                        gridRow.Cells("Flow").Appearance.BackColor = Color.White
                        gridRow.Cells("FlowDesignation").Appearance.BackColor = Color.White
                        gridRow.Cells("FlowLimit").Appearance.BackColor = Color.White
                        gridRow.Cells("AlarmDelay").Appearance.BackColor = Color.White

                        gridRow.Cells("Flow").Appearance.Image = Nothing
                        gridRow.Cells("Flow").Appearance.FontData.Bold = DefaultableBoolean.False
                        gridRow.Cells("Flow").Appearance.ForeColor = Color.Black
                        gridRow.Cells("FlowDesignation").Appearance.Image = Nothing
                        gridRow.Cells("FlowDesignation").Appearance.FontData.Bold = DefaultableBoolean.False
                        gridRow.Cells("FlowDesignation").Appearance.ForeColor = Color.Black
                        gridRow.Cells("FlowLimit").Appearance.Image = Nothing
                        gridRow.Cells("FlowLimit").Appearance.FontData.Bold = DefaultableBoolean.False
                        gridRow.Cells("FlowLimit").Appearance.ForeColor = Color.Black
                        gridRow.Cells("AlarmDelay").Appearance.Image = Nothing
                        gridRow.Cells("AlarmDelay").Appearance.FontData.Bold = DefaultableBoolean.False
                        gridRow.Cells("AlarmDelay").Appearance.ForeColor = Color.Black

                        Dim rowStation As Station = DirectCast(gridRow.Tag, Station)

                        ' Rows without a Station tag, or with a non-ACC station, keep the reset
                        ' look.
                        If Not rowStation Is Nothing AndAlso TypeOf rowStation Is StationACC Then

                            Select Case DirectCast(rowStation, StationACC).FlowDesignation
                                Case ACCFlowDesignation_e.UseLearnedFlow
                                    If blastIcon Then
                                        gridRow.Cells("FlowDesignation").Appearance.Image = Nothing
                                    Else
                                        gridRow.Cells("FlowDesignation").Appearance.Image = ImageList1.Images(2)
                                    End If
                                    gridRow.Cells("FlowDesignation").Appearance.FontData.Bold = DefaultableBoolean.True
                                    gridRow.Cells("FlowDesignation").Appearance.ForeColor = Color.SteelBlue
                                Case ACCFlowDesignation_e.FlowNotMonitored
                                    If blastIcon Then
                                        gridRow.Cells("FlowDesignation").Appearance.Image = Nothing
                                    Else
                                        gridRow.Cells("FlowDesignation").Appearance.Image = ImageList1.Images(2)
                                    End If
                                    gridRow.Cells("FlowDesignation").Appearance.FontData.Bold = DefaultableBoolean.True
                                    gridRow.Cells("FlowDesignation").Appearance.ForeColor = Color.RosyBrown
                                Case ACCFlowDesignation_e.IgnoreFlowData
                                    If blastIcon Then
                                        gridRow.Cells("Flow").Appearance.Image = Nothing
                                    Else
                                        gridRow.Cells("Flow").Appearance.Image = ImageList1.Images(2)
                                    End If
                                    gridRow.Cells("Flow").Appearance.FontData.Bold = DefaultableBoolean.True
                                    gridRow.Cells("Flow").Appearance.ForeColor = Color.DarkBlue
                                Case ACCFlowDesignation_e.FlowNotLearned
                            End Select

                        End If

                    Next

                Else

                    ' Locked: all four flow cells of every row turn gray with plain black text,
                    ' and with image 0 unless blastIcon is True, whatever each station's
                    ' designation.
                    For Each lockedRow As UltraGridRow In gridStations.Rows

                        If blastIcon Then
                            lockedRow.Cells("Flow").Appearance.Image = Nothing
                            lockedRow.Cells("FlowDesignation").Appearance.Image = Nothing
                            lockedRow.Cells("FlowLimit").Appearance.Image = Nothing
                            lockedRow.Cells("AlarmDelay").Appearance.Image = Nothing
                        Else
                            lockedRow.Cells("Flow").Appearance.Image = ImageList1.Images(0)
                            lockedRow.Cells("FlowDesignation").Appearance.Image = ImageList1.Images(0)
                            lockedRow.Cells("FlowLimit").Appearance.Image = ImageList1.Images(0)
                            lockedRow.Cells("AlarmDelay").Appearance.Image = ImageList1.Images(0)
                        End If

                        lockedRow.Cells("Flow").Appearance.BackColor = Color.Gray
                        lockedRow.Cells("Flow").Appearance.FontData.Bold = DefaultableBoolean.False
                        lockedRow.Cells("Flow").Appearance.ForeColor = Color.Black
                        lockedRow.Cells("FlowDesignation").Appearance.BackColor = Color.Gray
                        lockedRow.Cells("FlowDesignation").Appearance.FontData.Bold = DefaultableBoolean.False
                        lockedRow.Cells("FlowDesignation").Appearance.ForeColor = Color.Black
                        lockedRow.Cells("FlowLimit").Appearance.BackColor = Color.Gray
                        lockedRow.Cells("FlowLimit").Appearance.FontData.Bold = DefaultableBoolean.False
                        lockedRow.Cells("FlowLimit").Appearance.ForeColor = Color.Black
                        lockedRow.Cells("AlarmDelay").Appearance.BackColor = Color.Gray
                        lockedRow.Cells("AlarmDelay").Appearance.FontData.Bold = DefaultableBoolean.False
                        lockedRow.Cells("AlarmDelay").Appearance.ForeColor = Color.Black

                    Next

                End If

            Else

                For Each stationRow As UltraGridRow In gridStations.Rows

                    ' Same rule as in UpdateRowFlowCells: a row whose index is at or beyond
                    ' StationList.Count is grayed as unused.
                    If stationRow.Index > _Controller.StationList.Count - 1 Then
                        stationRow.Cells("Flow").Appearance.BackColor = Color.Gainsboro
                    Else
                        stationRow.Cells("Flow").Appearance.BackColor = Color.White
                        stationRow.Cells("Flow").Appearance.Image = Nothing
                        stationRow.Cells("Flow").Appearance.FontData.Bold = DefaultableBoolean.False
                        stationRow.Cells("Flow").Appearance.ForeColor = Color.Black
                    End If

                Next

            End If

            ' Empty rows at the bottom of the grid keep the Gainsboro background in every branch.
            gridStations.DisplayLayout.EmptyRowSettings.CellAppearance.BackColor = Color.Gainsboro

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    '
    ' Toggle ACC flow columns.
    '
    ' Added 18 May 2007
    '
    Private Sub btnToggleFlowColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToggleFlowColumns.Click

        ' Users of type Normal get a warning and nothing changes. Other users flip the lock
        ' through ResetFlowColumnViews, and every station in the controller's list then has
        ' SendStationParameters set to True.
        Try

            '
            ' Normal users may not change the flow columns.
            '
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.UserType = _
                GenericCommManager.mdlApplicationFeatures.EnumUserType.Normal Then
                MessageBox.Show(GenericCommManager.I18n.GetString("GUIS_USERDOE_1111"), _
                    GenericCommManager.I18n.GetString("GUIS_USERPER_1112"), _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If


            '
            ' Toggle form views.
            '
            ResetFlowColumnViews(btnToggleFlowColumns.ImageIndex)

            '
            ' Reset flag.
            '
            If Not (Controller Is Nothing) Then
                Dim da As Station

                ' Every station is flagged, not only those in visible rows, because the loop walks
                ' Controller.StationList itself.
                For Each da In Controller.StationList
                    da.SendStationParameters = True
                Next

            End If


        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    '
    ' Saves the top row when the SSG grid scrolls.
    '
    ' Added 23 March 2006
    '
    Private Sub grdStations_ISC(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.RowScrollRegionEventArgs) Handles grdSSGs.AfterRowRegionScroll

        ' Remembers the index of the first visible row after the SSG grid scrolls. Any exception
        ' here is discarded without going to the handler.
        Try

            '
            ' Save top row.
            '
            miTopGridRow = e.RowScrollRegion.FirstRow.Index

        Catch exc As Exception
        End Try

    End Sub

    '
    ' Changes the appearance of the row depending on whether the group has members.
    '
    ' Added 30 March 2006
    '
    Private Sub grdSSGs_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdSSGs.InitializeRow

        ' Links each SSG grid row to its group and styles it. Groups with members are bold blue
        ' and empty groups plain black, and the Flow cell is gray in both cases.
        Try

            Dim ro As UltraGridRow
            ro = e.Row
            '
            ' This tag is needed for when the SSg level is called.
            '
            ro.Tag = DirectCast(_Controller, ACCController).SSGList.Item(ro.VisibleIndex)

            If DirectCast(_Controller, ACCController).SSGList.Item(ro.VisibleIndex).Count > 0 Then
                ro.Appearance.FontData.Bold = DefaultableBoolean.True
                ro.Appearance.ForeColor = Color.Blue
                ro.Cells("Flow").Appearance.BackColor = Color.Gray
            Else
                ro.Appearance.FontData.Bold = DefaultableBoolean.False
                ro.Appearance.ForeColor = Color.Black
                ro.Cells("Flow").Appearance.BackColor = Color.Gray
            End If


        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

    '
    ' Handles key press on the SSG grid.
    '
    Private Sub grdSSGs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdSSGs.KeyDown

        ' Delete asks for confirmation and removes the selected groups on OK. Cancel returns
        ' without changes, and other keys are ignored.
        Try

            If e.KeyCode = Keys.Delete Then

                If MsgBox(GetString("CTLS_AREYOUS_1718"), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    RemoveSelectedSSGs()
                Else
                    Exit Sub
                End If

            End If

        Catch exc As Exception
            exceptionHandler.HandleException(exc, True)
        End Try

    End Sub

#End Region

End Class
