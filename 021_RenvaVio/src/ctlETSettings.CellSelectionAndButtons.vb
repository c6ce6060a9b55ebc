' Lets the user edit the ET settings grid in place and drives the buttons and dialogs around it.
' On a right-button mouse-up, a single editor control is laid over the active cell, as long as
' every selected cell is in one column. Mouse-down and leaving the grid hide that editor again, so
' _activeEditor holds at most one visible overlay at a time. The buttons set the _showRuntimes,
' _showCycleSoak and _showETAndRainValues flags before calling Repopulate. Refresh events raised
' off the UI thread are passed to it with Invoke first. Option Compare Text makes the column-key
' tests case-insensitive, so "name" matches "Name".
Option Compare Text

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports TimeSpan = System.TimeSpan
Imports RenvaVio.IMMSControlsSupport

Partial Public Class ctlETSettings
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

    ''' <summary>
    ''' Shared by every handler below, each of which passes its caught exception here with True
    ''' instead of rethrowing, so a failure in one UI event never escapes into the grid's event
    ''' dispatch.
    ''' </summary>
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlETSettings")

    'Eto calculation object

    Private _plants As IMSCore.CoreFramework.Plants

    ''' <summary>
    ''' Written only on a right-button mouse-up that opens an editor, together with _editMouseButton
    ''' and mMouseButton.
    ''' </summary>
    Private _lastMouseButton As Windows.Forms.MouseButtons

    'Used to store the control that was active when a new cell is selected
    Private _activeEditor As Windows.Forms.Control

    'Determines whether to Show Runtime portion of the grid.
    Private _showRuntimes As Boolean
    Private _showCycleSoak As Boolean

    'Showing part of the ETAndRainValues control in the grid?
    Private _showETAndRainValues As Boolean
    ''' <summary>
    ''' Set by AddRain from the calculator's deficit rounded to two places, e.g. 1.2345 becomes
    ''' 1.23, just before the one Repopulate that runs with _showETAndRainValues True.
    ''' </summary>
    Private _waterDeficit As Double

    'Number of station rows in the grid; the rows after them are SSGs
    Private _stationRowCount As Integer

#End Region

#Region " Muf_ValSelectCell "

    ''' <summary>
    ''' On mouse-up, picks the cell to edit and, for a right click on a uniform selection, places
    ''' the matching editor over it; a left click or a mixed-column selection does nothing beyond
    ''' setting the active cell.
    ''' </summary>
    Private Sub Muf_ValSelectCell(ByVal d As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdETSettings.MouseUp

        Dim strColumn As String
        Dim cell As UltraGridCell
        Dim iLast As Integer

        Dim strProtection As String = Nothing
        Dim bEnterEditMode As Boolean = True

        Try
            'first check for the active cell
            If grdETSettings.Selected.Cells.Count > 0 Then
                If grdETSettings.ActiveCell Is Nothing Then
                    iLast = grdETSettings.Selected.Cells.Count - 1
                    grdETSettings.ActiveCell = grdETSettings.Selected.Cells(iLast)
                End If
            Else
                If grdETSettings.ActiveCell Is Nothing Then
                    Exit Sub
                End If
            End If
            strColumn = grdETSettings.ActiveCell.Column.Key

            'Station and Basestation name shouldn't be editing
            If strColumn = "Name" Then
                Exit Sub
            Else
                ' strProtection comes back as the first selected cell's column key, which may
                ' differ from strColumn, the active cell's key; the Cycle/Soak check below tests
                ' strProtection.
                bEnterEditMode = MultipleCellSelection(strProtection)

                'Code has been added so that multiple cells can be selected
                If grdETSettings.Selected.Cells.Count > 0 Then

                    If bEnterEditMode Then
                        If e.Button = Windows.Forms.MouseButtons.Right Then

                            _lastMouseButton = e.Button
                            _editMouseButton = e.Button
                            mMouseButton = e.Button
                            Dim iLastSelected As Integer = grdETSettings.Selected.Cells.Count - 1
                            ' Activates the last selected cell so that ActiveCell, read again
                            ' below, is the cell the overlay is positioned on.
                            grdETSettings.Selected.Cells(iLastSelected).Activated = True

                            ' Cycle and soak can't be edited by hand for any selected row whose
                            ' cycle/soak mode is Auto while the controller has an ET source; a
                            ' single such row cancels the whole edit after the message.
                            If strProtection = "Cycle" OrElse strProtection = "Soak" Then
                                Dim cellWithCycleSoakClicked As UltraGridCell
                                For Each cellWithCycleSoakClicked In grdETSettings.Selected.Cells
                                    ' Rows past the stations are SSGs, so the SSG index is the row
                                    ' index minus the station count; with 12 station rows, row 14
                                    ' maps to SSGList item 2, while rows 0 to 11 go to
                                    ' StationList.
                                    If cellWithCycleSoakClicked.Row.Index > _stationRowCount - 1 Then
                                        Dim acccont As ACCController = CType(_controller, ACCController)

                                        If CType(acccont.SSGList.Item((cellWithCycleSoakClicked.Row.Index - _stationRowCount)), SSG).CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto Then

                                            If _controller.ETSource IsNot Nothing Then
                                                ShowCycleSoakDisabledMessage()

                                                Exit Sub
                                            End If
                                        End If
                                    ElseIf _controller.StationList(cellWithCycleSoakClicked.Row.Index).CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto Then
                                        If _controller.ETSource IsNot Nothing Then
                                            ShowCycleSoakDisabledMessage()

                                            Exit Sub
                                        End If
                                    End If

                                Next
                            End If


                            cell = grdETSettings.ActiveCell
                            'add the ui element 
                            Dim cellUI As UIElement = cell.GetUIElement
                            ' A cell with no on-screen element gives no rectangle to place the
                            ' editor on.
                            If cellUI Is Nothing Then
                                Exit Sub
                            End If

                            Dim strCell As String
                            strCell = strColumn

                            ' Each case lays its editor exactly over the cell's inner rectangle,
                            ' seeds it with the cell's text and records it as _activeEditor; a
                            ' column key not listed here leaves no editor shown and _activeEditor
                            ' unchanged.
                            Select Case strCell
                                Case "PlantType"
                                    _plantType.Location = New Point( _
                                        cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _plantType.Height = cellUI.RectInsideBorders.Height
                                    _plantType.Width = cellUI.RectInsideBorders.Width
                                    _plantType.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _plantType.Visible = True
                                    _activeEditor = _plantType

                                Case "Soil"
                                    _soilType.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _soilType.Height = cellUI.RectInsideBorders.Height
                                    _soilType.Width = cellUI.RectInsideBorders.Width
                                    _soilType.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _soilType.Visible = True
                                    _activeEditor = _soilType

                                Case "SlopePct"
                                    _nudSlopePct.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _nudSlopePct.Height = cellUI.RectInsideBorders.Height
                                    _nudSlopePct.Width = cellUI.RectInsideBorders.Width
                                    _nudSlopePct.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _nudSlopePct.Visible = True
                                    _activeEditor = _nudSlopePct

                                Case "Sun"
                                    _sunType.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _sunType.Height = cellUI.RectInsideBorders.Height
                                    _sunType.Width = cellUI.RectInsideBorders.Width
                                    _sunType.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _sunType.Visible = True
                                    _activeEditor = _sunType

                                Case "Maturity"
                                    _maturityType.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _maturityType.Height = cellUI.RectInsideBorders.Height
                                    _maturityType.Width = cellUI.RectInsideBorders.Width
                                    _maturityType.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _maturityType.Visible = True
                                    _activeEditor = _maturityType

                                Case "SprinklerType"
                                    _sprinklerType.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _sprinklerType.Height = cellUI.RectInsideBorders.Height
                                    _sprinklerType.Width = cellUI.RectInsideBorders.Width
                                    _sprinklerType.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _sprinklerType.Visible = True
                                    _activeEditor = _sprinklerType

                                Case "Program"
                                    _ETProg.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _ETProg.Height = cellUI.RectInsideBorders.Height
                                    _ETProg.Width = cellUI.RectInsideBorders.Width
                                    _ETProg.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _ETProg.Visible = True
                                    _activeEditor = _ETProg

                                Case "Deficit"
                                    _nudDeficit.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _nudDeficit.Height = cellUI.RectInsideBorders.Height
                                    _nudDeficit.Width = cellUI.RectInsideBorders.Width
                                    _nudDeficit.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _nudDeficit.Visible = True
                                    _activeEditor = _nudDeficit

                                Case "Precip"
                                    _nudPrecip.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _nudPrecip.Height = cellUI.RectInsideBorders.Height
                                    _nudPrecip.Width = cellUI.RectInsideBorders.Width
                                    _nudPrecip.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _nudPrecip.Visible = True
                                    _activeEditor = _nudPrecip

                                Case "Pct"
                                    _nudETPct.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _nudETPct.Height = cellUI.RectInsideBorders.Height
                                    _nudETPct.Width = cellUI.RectInsideBorders.Width
                                    _nudETPct.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _nudETPct.Visible = True
                                    _activeEditor = _nudETPct

                                Case "CycleSoakMode"
                                    _cboCSMode.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _cboCSMode.Height = cellUI.RectInsideBorders.Height
                                    _cboCSMode.Width = cellUI.RectInsideBorders.Width
                                    _cboCSMode.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _cboCSMode.Visible = True
                                    _activeEditor = _cboCSMode

                                Case "Cycle"
                                    ' Cycle and Soak share one editor control; ControlType is set
                                    ' before Text so the editor is already in the right mode when
                                    ' it receives the value.
                                    _cycleSoakEditor.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _cycleSoakEditor.Height = cellUI.RectInsideBorders.Height
                                    _cycleSoakEditor.Width = cellUI.RectInsideBorders.Width
                                    _cycleSoakEditor.ControlType = ctlCycleSoakEditor.EditorType.Cycle
                                    _cycleSoakEditor.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _cycleSoakEditor.Visible = True
                                    _activeEditor = _cycleSoakEditor

                                Case "Soak"
                                    _cycleSoakEditor.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _cycleSoakEditor.Height = cellUI.RectInsideBorders.Height
                                    _cycleSoakEditor.Width = cellUI.RectInsideBorders.Width
                                    _cycleSoakEditor.ControlType = ctlCycleSoakEditor.EditorType.Soak
                                    _cycleSoakEditor.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _cycleSoakEditor.Visible = True
                                    _activeEditor = _cycleSoakEditor
                                Case "Efficiency"
                                    _nudEfficy.Location = New Point(cellUI.RectInsideBorders.Left, cellUI.RectInsideBorders.Top)
                                    _nudEfficy.Height = cellUI.RectInsideBorders.Height
                                    _nudEfficy.Width = cellUI.RectInsideBorders.Width
                                    _nudEfficy.Text = CStr(grdETSettings.ActiveCell.Value)
                                    _nudEfficy.Visible = True
                                    _activeEditor = _nudEfficy

                            End Select
                        End If

                    End If
                End If


            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Returns True when every selected cell is in the same column, and passes that column's key
    ''' back through strProtection. With cells in Soil, Soil, Sun, strProtection becomes "Soil" and
    ''' the loop stops at Sun with False; the key stays "Soil" even then. An empty selection returns
    ''' True with an empty key. On an exception, result keeps its default False.
    ''' </summary>
    Private Function MultipleCellSelection(ByRef strProtection As String) As Boolean

        Dim result As Boolean
        Dim cell As UltraGridCell
        Dim bNoChildSelected As Boolean

        Try
            bNoChildSelected = True
            strProtection = String.Empty
            If grdETSettings.Selected.Cells.Count > 0 Then

                For Each cell In grdETSettings.Selected.Cells
                    If strProtection.Length = 0 Then
                        strProtection = cell.Column.Key

                    Else
                        If strProtection <> cell.Column.Key Then
                            bNoChildSelected = False
                            Exit For
                        End If

                    End If
                Next

            End If

            result = bNoChildSelected

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try
        Return result

    End Function

    ''' <summary>
    ''' Unselects any selected whole columns so that the column selection doesn't carry over once
    ''' the grid loses focus.
    ''' </summary>
    Private Sub CellReset()

        Dim iIndex As Integer
        Try

            If grdETSettings.Selected.Columns.Count > 0 Then

                ' From the last column down, as each one unselected leaves the collection.
                For iIndex = grdETSettings.Selected.Columns.Count - 1 To 0 Step -1
                    If grdETSettings.Selected.Columns(iIndex).Selected Then
                        grdETSettings.Selected.Columns(iIndex).Selected = False
                    End If

                Next

            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Runs when focus leaves the grid: clears column selection and hides the overlay editor so it
    ''' doesn't stay floating over a cell the user has left.
    ''' </summary>
    Private Sub Muf_ValLeaveCell(ByVal d As Object, ByVal e As EventArgs) Handles grdETSettings.Leave
        Try
            Call CellReset()

            If _activeEditor IsNot Nothing Then
                _activeEditor.Visible = False
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Gives arrow keys, Enter and Tab spreadsheet-style movement: each one leaves edit mode, moves
    ''' one cell and enters edit mode again, so typing continues in the new cell. Handled is set so
    ''' the grid doesn't also apply its own handling of the key.
    ''' </summary>
    Private Sub Muf_TabKeyDown(ByVal d As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdETSettings.KeyDown

        Try

            Select Case e.KeyValue

                Case 38 'Up key 
                    grdETSettings.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    grdETSettings.PerformAction(UltraGridAction.AboveCell, False, False)
                    grdETSettings.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    e.Handled = True

                Case 13, 40 'Enter or down key
                    ' d is the sender of a handler attached only to grdETSettings, so the cast
                    ' reaches the same grid the other cases use directly.
                    CType(d, UltraGrid).PerformAction(UltraGridAction.ExitEditMode, False, False)
                    CType(d, UltraGrid).PerformAction(UltraGridAction.BelowCell, False, False)
                    CType(d, UltraGrid).PerformAction(UltraGridAction.EnterEditMode, False, False)
                    e.Handled = True

                Case 39 '-> key
                    grdETSettings.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    grdETSettings.PerformAction(UltraGridAction.NextCell, False, False)
                    grdETSettings.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    e.Handled = True

                Case 37 ' <-key
                    grdETSettings.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    grdETSettings.PerformAction(UltraGridAction.PrevCell, False, False)
                    grdETSettings.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    e.Handled = True

            End Select

            ' Tab is tested by KeyCode after the Select, so Shift+Tab moves back to the previous
            ' cell and plain Tab moves on to the next.
            If e.KeyCode = Windows.Forms.Keys.Tab Then
                If e.Shift = False Then
                    grdETSettings.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    grdETSettings.PerformAction(UltraGridAction.NextCell, False, False)
                    e.Handled = True
                    grdETSettings.PerformAction(UltraGridAction.EnterEditMode, False, False)
                Else
                    grdETSettings.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    grdETSettings.PerformAction(UltraGridAction.PrevCell, False, False)
                    grdETSettings.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    e.Handled = True
                End If
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

#End Region

#Region " EtButtonEvents "

    ''' <summary>
    ''' Switches the grid to the runtime view. The two view flags are kept exclusive before
    ''' Repopulate, and the information message appears only after the grid has been rebuilt.
    ''' </summary>
    Private Sub EtRuntimes(ByVal d As Object, ByVal e As EventArgs) Handles btnETRuntimes.Click
        Try
            _showRuntimes = True
            _showCycleSoak = False
            Repopulate()

            Dim strMessage As String
            Dim messageCaption As String
            strMessage = I18n.GetString("CTLE_CALCULA_1471")
            messageCaption = I18n.GetString("CTLE_ETRUNTI_1472")
            MessageBox.Show(strMessage, messageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Switches to the cycle/soak view, clearing the runtime flag so only one of the two views is
    ''' requested at a time.
    ''' </summary>
    Private Sub cycleSoakClick(ByVal d As Object, ByVal e As EventArgs) Handles btnCycleSoak.Click

        Try
            _showCycleSoak = True

            _showRuntimes = False

            Repopulate()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try
    End Sub

#End Region

#Region " Plant Type Configuration Events "

    ''' <summary>
    ''' Opens the plant type dialog modally on the shared _plants object and the site's system when
    ''' there is one. The grid is rebuilt only when the dialog reports RefreshGrid, and the form is
    ''' disposed after the dialog closes.
    ''' </summary>
    Private Sub ConfigPlants(ByVal d As Object, ByVal e As EventArgs) Handles btnConfigPlant.Click

        Try

            _frmEditPlant = New frmEditPlantTypes

            _frmEditPlant.PlantsObj = _plants
            If _controller.Site.System IsNot Nothing Then
                _frmEditPlant.SystemObj = _controller.Site.System
            End If
            _frmEditPlant.ShowDialog()

            If _frmEditPlant.RefreshGrid Then

                Repopulate()

            End If

            _frmEditPlant.Dispose()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Mouse-down comes before mouse-up, so the overlay is hidden here and Muf_ValSelectCell can
    ''' show it again on the newly clicked cell.
    ''' </summary>
    Private Sub grdETSettings_MouseDown(ByVal d As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdETSettings.MouseDown

        Try
            If _activeEditor IsNot Nothing Then
                _activeEditor.Visible = False
            End If

            If grdETSettings.ActiveCell Is Nothing Then
                Exit Sub
            End If

            ' A Program cell whose editor list holds a single item has no program to choose, so
            ' the user is told instead; the comparison ignores case.
            If String.Compare("Program", grdETSettings.ActiveCell.Column.Key, True) = 0 AndAlso _ETProg.Items.Count = 1 Then
                MessageBox.Show(I18n.GetString("CTLE_NOPROGR_1473"), I18n.GetString("CTLE_NOETPRO_1474"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

#End Region

#Region " Rainfall ET"

    ''' <summary>
    ''' Lets the user enter ET and rainfall for the controller, then applies them to the water
    ''' deficit. The first Repopulate shows the dialog's changes. The controller's ETAmount and
    ''' Rainfall are then copied into _etCalc, the deficit is adjusted and rounded, and both
    ''' controller amounts are set back to zero.
    ''' </summary>
    Private Sub AddRain(ByVal d As Object, ByVal e As EventArgs) Handles btnRainfall.Click

        Try
            _showRuntimes = False
            _showCycleSoak = False

            Dim rainFallET As frmRainfallET = New frmRainfallET
            rainFallET.Controller = _controller

            rainFallET.ShowDialog()

            Repopulate()

            _etCalc.ETAmount = _controller.ETAmount
            _etCalc.Rainfall = _controller.Rainfall
            _etCalc.AdjustDeficit()
            _waterDeficit = System.Math.Round(_etCalc.WaterDeficit, 2)
            _controller.ETAmount = 0
            _controller.Rainfall = 0
            ' The flag is True only for this one Repopulate and is cleared straight after, so
            ' later rebuilds don't show the ET and rain values.
            _showETAndRainValues = True
            Repopulate()
            _showETAndRainValues = False


        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try


    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Handles the controller's RefreshGui event with Populate, skipping it while the communication
    ''' manager reports it is communicating.
    ''' </summary>
    Private Sub Muf_ControllerGridRowSelected() Handles _controller.RefreshGui

        Try
            If Controller Is Nothing Then
                Exit Sub
            End If

            'if we are in communication debounce mode, do not update the grid because it causes the UI freeze
            If Controller.Site.System.ComMGR.IsCommunicating = False Then
                Populate()

            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both the settings grid and the ET/rain values control. Off the UI thread it calls
    ''' itself again through Invoke, which waits until the UI thread has run it, so the controls are
    ''' only touched on the thread that owns them.
    ''' </summary>
    Private Sub RefreshETSettingsGrid()

        Try

            If Me.InvokeRequired Then
                'Some objects may only be able to be accessed on the main thread.  Invoking here performs a thread-safe call.
                Me.Invoke(New WorkingOnItDelegate(AddressOf RefreshETSettingsGrid))
            Else
                If Controller Is Nothing Then
                    Exit Sub
                End If

                Populate()
                Me.CtlETandRainValues1.Populate()
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds _columnVisibility from "key=value" lines in the application features. "Soil=0"
    ''' gives a hidden Soil column and "Pct=3" a visible one. Empty lines and lines without "=" are
    ''' skipped. In "A=1=2" only the text between the first and second "=" is read as the value. A
    ''' value CInt can't convert throws into the empty Catch, which keeps the entries added before
    ''' it and drops the rest.
    ''' </summary>
    Private Sub PopulateETSettingsColumnVisibility()

        Try

            ' The list is cleared first, so calling this again replaces the entries rather than
            ' adding duplicates.
            Dim ETSettingsColumnVisibility As System.Collections.Specialized.StringCollection = mdlApplicationFeatures.ApplicationFeaturesManager.ETSettingsColumnVisibility

            'Clear current list
            _columnVisibility.Clear()

            For Each item As String In ETSettingsColumnVisibility
                Dim line As String = item
                If Len(line) > 0 Then
                    If line.Contains("=") Then
                        Dim pars() As String = line.Split("="c)
                        Dim key As String = pars(0)
                        Dim val As String = pars(1)
                        Dim valInt As Integer
                        Dim bool As Boolean
                        Dim oETColumn As ETColumn

                        valInt = CInt(val)

                        If valInt = 0 Then
                            bool = False
                        Else
                            bool = True
                        End If

                        oETColumn = New ETColumn
                        oETColumn.Column = key
                        oETColumn.Visible = bool
                        _columnVisibility.Add(oETColumn)
                    End If
                End If

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Applies each column's Visible setting from the ET/rain control to the grid's first band.
    ''' Nothing is done before the grid has a data source, and keys with no matching column are
    ''' skipped instead of raising.
    ''' </summary>
    Private Sub ETSettings_ColumnPositionsChanged(ByVal d As Object, ByVal e As IMMSControlsSupport.ETSettingsColumnVisibility) Handles CtlETandRainValues1.ConfigureColumns
        Try


            Dim oETColumns As IMMSControlsSupport.ETSettingsColumnVisibility = e

            For Each oCol As ETColumn In oETColumns

                If grdETSettings.DataSource IsNot Nothing AndAlso _
                    grdETSettings.DisplayLayout.Bands(0).Columns.Exists(oCol.Column) Then

                    grdETSettings.DisplayLayout.Bands(0).Columns(oCol.Column).Hidden = Not oCol.Visible

                End If


            Next

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the grid and the ET/rain control when that control raises UpdateUI. Off the UI
    ''' thread, the method re-invokes itself with the same argument and returns, so the rebuild runs
    ''' once, on the UI thread.
    ''' </summary>
    Private Sub etControl_UpdateUI(ByVal d As Object) Handles CtlETandRainValues1.UpdateUI

        Try
            ' Raised also from CommFinished on the comm worker thread. A screen not shown yet has no
            ' handle to hand the call to the UI thread with; it is populated when it is shown.
            If Not IsHandleCreated Then Exit Sub
            If InvokeRequired Then
                Invoke(New SavePlantsEventHandler(AddressOf etControl_UpdateUI), d)
                Exit Sub
            End If
            Repopulate()
            CtlETandRainValues1.Populate()


        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Same dialog flow as ConfigPlants, but after a change, a controller with an ET source first
    ''' has its cycle/soak and then its programs recalculated for ET before the grid is populated.
    ''' </summary>
    Private Sub EditPlantTypesClick(ByVal d As Object) Handles CtlETandRainValues1.EditPlants

        Try

            _frmEditPlant = New frmEditPlantTypes

            _frmEditPlant.PlantsObj = _plants
            If _controller.Site.System IsNot Nothing Then
                _frmEditPlant.SystemObj = _controller.Site.System
            End If
            _frmEditPlant.ShowDialog()

            If _frmEditPlant.RefreshGrid Then
                'the user has edited plant type associations in this grid so we need to update the controller

                If Controller.ETSource IsNot Nothing Then

                    ControllerBase.UpdateControllerCycleAndSoakForET(Controller)


                    ControllerBase.UpdateControllerProgramsForET(Controller)


                End If

                Populate()

            End If

            ' A failure while disposing the form is swallowed here, so it never reaches the outer
            ' handler after the edits have already been applied.
            Try

                If _frmEditPlant IsNot Nothing Then
                    _frmEditPlant.Dispose()
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


End Class
