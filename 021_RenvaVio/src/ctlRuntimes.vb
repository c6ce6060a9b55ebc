' Shows and edits the runtimes of programs A to F, plus cycle and soak times, for every station
' and SSG of the current controller in grdStationEvents. Populate builds a DataTable from the
' controller's ProgramsList and tags each grid row with its station device; row and cell styling
' then marks SSG, member and ET cells. Single-cell edits cancel the grid's own editor and overlay
' ctlTimeEntry or ctlCycleSoak. Multi-cell edits and copy, cut and paste use the two multi editors
' plus shared flags, row arrays and value lists, and write the model before RunEmulator. Option
' Compare Text makes every =, <>, Like and Select Case string test here case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports GenericCommManager.mdlShared
Imports System
Imports IMSCore
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports IMSCore.IMMSTools
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures


Public Class ctlRuntimes
    Inherits UserControl

    ''' <summary>
    ''' Every handler reports its exceptions through ueh with True instead of letting them escape. A
    ''' failure partway through a handler therefore abandons that handler's remaining steps while
    ''' the control keeps running. Functions that catch an exception this way return their type's
    ''' default, such as False or Nothing.
    ''' </summary>
    Private ueh As New L337Toolkit.UnexpectedExceptionHandler("ctlRuntimes")
    ''' <summary>
    ''' WithEvents so that the controller's RefreshGui event reaches RefreshDataDisplay. It is
    ''' assigned either through the Controller property, which also repopulates the grid, or through
    ''' SetControllerRef, which does not.
    ''' </summary>
    Private WithEvents _controller As ControllerBase
    ''' <summary>
    ''' Raised by ctlTimeEntry's Edit event and consumed in grdStationEvents_AfterExitEditMode. That
    ''' handler runs the emulator once when the flag is set and then clears it.
    ''' </summary>
    Private ETSourceIsDisplaying As Boolean

    ''' <summary>
    ''' Station or SSG whose cycle, soak or runtimes are being written. runtimedeselect takes it
    ''' from the active row's Tag, and SetCellValue and UpdateDataForEditOperationNOnProgramGrid
    ''' reassign it per row. ctlCycleSoak_Change writes straight into it when the last mouse button
    ''' was Left.
    ''' </summary>
    Private sdCurrentlyEditing As ControllerEmulation.IStationDevice

    ''' <summary>
    ''' Runtime handed to ctlTimeEntry when a program cell opens for editing. runtimedeselect takes
    ''' it from Runtimes, or from RuntimesSSGs for SSG rows of an ACC controller in UNIT_TYPE mode,
    ''' and hands it over only after ValidateRuntimeIsEditable accepts it.
    ''' </summary>
    Private rtCurrentlyEditing As RuntimeBase
    ''' <summary>
    ''' Backing field of ShowCycleAndSoak. It is read when the grid layout is initialised, so a
    ''' change takes effect at the next Populate.
    ''' </summary>
    Private ShowMCAS As Boolean = True

    ''' <summary>
    ''' Last integer produced by an editor's CvtTimeToInt. Program writes treat it as seconds: for
    ''' BController it is divided by 60 and the scale factor, otherwise only by the scale factor.
    ''' Cycle and soak writes store it unchanged in CycleTime or SoakTime, which the grid displays
    ''' through TimeSpan.FromMinutes.
    ''' </summary>
    Private MultipleCellTotalSecs As Integer

    ''' <summary>
    ''' Multi-cell editors, shown over the last selected cell: the first for program columns, the
    ''' second for Cycle or Soak. Their Edit events recollect the selected rows, and their Change
    ''' events write one value to every selected row.
    ''' </summary>
    Private WithEvents _ctlMultipleCellsEdit As New ctlMMHHSS
    Private WithEvents _ctlMultiCycleSoakEdit As New ctlCycleSoakEditor

    ''' <summary>
    ''' Single-cell editors that runtimedeselect overlays on the active cell. ctlTimeEntry edits a
    ''' program runtime through its Runtime property; ctlCycleSoak edits the cycle or soak of its
    ''' StationDevice.
    ''' </summary>
    Private WithEvents ctlTimeEntry As New ctlMMHHSS
    Private WithEvents ctlCycleSoak As New ctlCycleSoakEditor

    ''' <summary>
    ''' One-based program number of the last program cell clicked, from sdLastDoubleClicked_PrgNo.
    ''' The ET check in grdStationEvents_MouseUp compares it with ProgramIndex values.
    ''' </summary>
    Private ProgramChanged As Integer
    Private stationDeviceCount As Integer
    ''' <summary>
    ''' Number of entries in StationList. Grid rows at or past this index are SSG rows, and
    ''' subtracting it gives the RuntimesSSGs index. For example, with 10 stations, row 12 uses SSG
    ''' runtime 2.
    ''' </summary>
    Private stationIndexForSSG As Integer
    ''' <summary>
    ''' Row indexes that the next model write targets. While it is not Nothing,
    ''' UpdateDataForPasteOperationNOnProgramGrid hands the write to
    ''' UpdateDataForEditOperationNOnProgramGrid. That method's Finally block resets it to Nothing,
    ''' so each collection serves one write only.
    ''' </summary>
    Private SelectedCellArrayLastUsed() As Integer

    ''' <summary>
    ''' Column key of the column being written. UpdateDataForEditOperationNOnProgramGrid maps it to
    ''' 0 to 7: Program_A to Program_F give 0 to 5, Cycle gives 6 and Soak gives 7.
    ''' </summary>
    Private ProgramIndexChanging As String

    ''' <summary>
    ''' Single value written to every target row when MultipleCellsEditOperationFlag is False. The
    ''' multi editors store their converted value here. Cut stores 0, so the cut cells are zeroed in
    ''' the model.
    ''' </summary>
    Private HistoryChange As Decimal

    ''' <summary>
    ''' Left marks a single-cell edit and Right a multi-cell one. ctlCycleSoak_Change uses it to
    ''' choose between writing to sdCurrentlyEditing and writing to every selected cell.
    ''' grdStationEvents_KeyPress uses it to pick its branch.
    ''' </summary>
    Private LastUsedMouseButton As MouseButtons

    ''' <summary>
    ''' Target row index for each copied or cut value, in the same order as the value lists.
    ''' ShowCellsPerRowAfterMouseOrKeyStrokeOccurredOnMultipleSelect fills it and copies it into
    ''' SelectedCellArrayLastUsed.
    ''' </summary>
    Private rowLocationBeforeMouseOrKeyStrokeOcccurred() As Integer

    ''' <summary>
    ''' grdStationEvents_KeyDown clears both flags on every key before ProcessClipboardKeyDown may
    ''' set one, so a flag survives only until the KeyPress of the same keystroke. After Ctrl+C the
    ''' copy flag makes that KeyPress capture the copied values. After a grid Paste the edit flag
    ''' makes it apply them per row. The edit flag also tells
    ''' UpdateDataForEditOperationNOnProgramGrid to read per-row values instead of HistoryChange.
    ''' </summary>
    Private MultipleCellsEditOperationFlag As Boolean = False
    Private MultipleCellsCopyPasteOperationFlag As Boolean = False
    ''' <summary>
    ''' True after an edit through an editor, and Ctrl+V is refused while it is set. Copy, cut and
    ''' UpdateControllerProgramWithMultipleStationsCellArray clear it.
    ''' </summary>
    Private ActionIndicator As Boolean = False

    ''' <summary>
    ''' Values captured from the copied cells, one per selected cell in selection order. The first
    ''' list holds the program editor's conversion of each cell's text and the second the cycle/soak
    ''' editor's conversion, so the target column can choose. The dictionary maps each target row
    ''' index to the value for that row.
    ''' </summary>
    Private MultipleCellsEditVal_PerRowLocation As New List(Of Integer)
    Private MultipleCellsCopyPasteValue_PerRowLocation As New List(Of Integer)
    Private MultipleCellsEditVal_PerStationIndex As New Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Column keys of the copy source and the paste target. Both are compared with Station_Name so
    ''' that copying from the name column and pasting into it are refused.
    ''' </summary>
    Private CopyFromCellColumnKey As String
    Private PasteToCellColumnKey As String

    ''' <summary>
    ''' Number of cells copied by the last single-column Ctrl+C. Paste is refused when fewer visible
    ''' rows remain from the paste start than this.
    ''' </summary>
    Private globalTotalSelectedCells As Integer
    ''' <summary>
    ''' True when the last copy spanned more than one column. Ctrl+V is then refused until a
    ''' single-column copy clears it.
    ''' </summary>
    Private CopyInProgress As Boolean = False

    Private VisibleRowsCount As Integer

    ''' <summary>
    ''' Values captured at Ctrl+X, converted by both editors like the copy lists. Capturing a cut
    ''' empties the copy list and capturing a copy empties this list, so whichever happened last
    ''' decides the branch a paste applies.
    ''' </summary>
    Private MultipleCellsEditCycleSoakValue_PerRowLocation As New List(Of Integer)
    Private MultipleCellsCopyPasteCycleSoakValue_PerRowLocation As New List(Of Integer)

    ''' <summary>
    ''' Number of cells captured at the last Ctrl+X. It sizes the target arrays when the cut values
    ''' are applied.
    ''' </summary>
    Private GlobalEntryToTimeConversion As Integer

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' Hides the four overlay editors before they are attached, so the grid opens with no
            ' editor showing.
            setupstategridtimeedit()

            ' The editors become child controls of the grid. The cell rectangles from GetUIElement
            ' are in grid coordinates, so they can be used directly as an editor's Location.
            Me.grdStationEvents.Controls.Add(Me.ctlTimeEntry)
            Me.grdStationEvents.Controls.Add(Me.ctlCycleSoak)
            Me.grdStationEvents.Controls.Add(_ctlMultipleCellsEdit)
            Me.grdStationEvents.Controls.Add(_ctlMultiCycleSoakEdit)
            StyleUltraGrid(grdStationEvents)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region " Code added to sync runtimes "

    ''' <summary>
    ''' Whether the Cycle and Soak columns are shown. grdStationEvents_InitializeLayout reads it to
    ''' hide or show them, and SetupColumnWidths sizes them only when it is True.
    ''' </summary>
    Public Property ShowCycleAndSoak() As Boolean
        Get
            Return ShowMCAS
        End Get
        Set(ByVal value As Boolean)
            ShowMCAS = value
        End Set
    End Property

    ''' <summary>
    ''' Points this control and its four editors at a controller without calling Populate, unlike
    ''' the Controller property setter. The grid keeps its current rows until something repopulates
    ''' it.
    ''' </summary>
    Public Sub SetControllerRef(ByVal ctlr As ControllerBase)
        Try
            Me._controller = ctlr
            Me.ctlCycleSoak.Controller = ctlr
            Me.ctlTimeEntry.Controller = ctlr
            Me._ctlMultipleCellsEdit.Controller = ctlr
            Me._ctlMultiCycleSoakEdit.Controller = ctlr

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Setting it passes the controller to all four editors and rebuilds the grid with Populate.
    ''' Setting Nothing empties the grid.
    ''' </summary>
    Public Property Controller() As ControllerBase
        Get
            Return _controller
        End Get
        Set(ByVal Value As ControllerBase)

            Me._controller = Value

            Try
                Me.ctlCycleSoak.Controller = Value
                Me.ctlTimeEntry.Controller = Value
                Me._ctlMultipleCellsEdit.Controller = Value
                Me._ctlMultiCycleSoakEdit.Controller = Value
                Populate()
            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Decides whether a runtime may be opened in ctlTimeEntry. Nothing, or a runtime without a
    ''' station device, gives False. Only on an ACCController in UNIT_TYPE mode is anything else
    ''' refused: a StationACC whose SSGID is not -1 belongs to an SSG, and
    ''' UpdateRuntimeGridAppearance hides its row. Every other case gives True, and an exception
    ''' gives the default False.
    ''' </summary>
    Private Function ValidateRuntimeIsEditable(ByVal rtinput As RuntimeBase) As Boolean
        Try
            If rtinput Is Nothing Then
                Return False
            End If

            If Not (rtinput.StationDevice Is Nothing) Then
                ' check to see if there is a withheld
                If TypeOf (Me.Controller) Is ACCController Then
                    Select Case Me.Controller.ControllerMode
                        Case ControllerMode_e.UNIT_TYPE
                            If TypeOf rtinput.StationDevice Is StationACC Then
                                If rtinput.StationDevice.SSGID <> -1 Then
                                    Return False
                                End If
                                Return True
                            Else
                                Return True
                            End If
                        Case Else
                            Return True
                    End Select
                Else
                    Return True
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Gives every column a width of 91 with centred text, then widens Station_Name to 107. Cycle
    ''' and Soak are narrowed to 45 in RetrieveMode and to 62 otherwise, but only when
    ''' ShowCycleAndSoak is True. The Exists checks cover controllers whose tables have no such
    ''' columns.
    ''' </summary>
    Private Sub SetupColumnWidths()
        Try

            For i As Integer = 0 To grdStationEvents.DisplayLayout.Bands(0).Columns.Count - 1
                grdStationEvents.DisplayLayout.Bands(0).Columns(i).Width = 91
                grdStationEvents.DisplayLayout.Bands(0).Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            Next

            grdStationEvents.DisplayLayout.Bands(0).Columns("Station_Name").Width = 107

            If ShowCycleAndSoak Then

                If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.RetrieveMode Then

                    If grdStationEvents.DisplayLayout.Bands(0).Columns.Exists("Cycle") Then
                        grdStationEvents.DisplayLayout.Bands(0).Columns("Cycle").Width = 45
                    End If

                    If grdStationEvents.DisplayLayout.Bands(0).Columns.Exists("Soak") Then
                        grdStationEvents.DisplayLayout.Bands(0).Columns("Soak").Width = 45
                    End If

                Else

                    If grdStationEvents.DisplayLayout.Bands(0).Columns.Exists("Cycle") Then
                        grdStationEvents.DisplayLayout.Bands(0).Columns("Cycle").Width = 62
                    End If

                    If grdStationEvents.DisplayLayout.Bands(0).Columns.Exists("Soak") Then
                        grdStationEvents.DisplayLayout.Bands(0).Columns("Soak").Width = 62
                    End If
                End If

            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hides any overlay editor before the active cell changes. Each overlay sits over one cell's
    ''' rectangle and would otherwise stay over the old cell.
    ''' </summary>
    Private Sub grdStationEvents_BeforeCellDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdStationEvents.BeforeCellDeactivate
        Try
            setupstategridtimeedit()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the grid binds a new layout. With no columns there is nothing to arrange, and with
    ''' no controller the unbound columns are removed. Otherwise it enables multi-cell selection and
    ''' clipboard actions, orders the columns, shows or hides cycle and soak, and sets widths and
    ''' spinner formatting.
    ''' </summary>
    Private Sub grdStationEvents_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdStationEvents.InitializeLayout
        Try
            If grdStationEvents.DisplayLayout.Bands(0).Columns.Count = 0 Then
                Exit Sub
            End If

            If Controller Is Nothing Then
                grdStationEvents.DisplayLayout.Bands(0).Columns.ClearUnbound()
                Exit Sub
            End If
            e.Layout.Override.AllowMultiCellOperations = Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.All
            e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect

            ' Visible order is the name, then A to C, then D, E and F when present. BController
            ' tables have no E or F, so Cycle and Soak take positions 6 and 7 there and 8 and 9
            ' otherwise.
            grdStationEvents.DisplayLayout.Bands(0).Columns("Station_Name").Header.VisiblePosition = 1
            grdStationEvents.DisplayLayout.Bands(0).Columns("Program_A").Header.VisiblePosition = 2
            grdStationEvents.DisplayLayout.Bands(0).Columns("Program_B").Header.VisiblePosition = 3
            grdStationEvents.DisplayLayout.Bands(0).Columns("Program_C").Header.VisiblePosition = 4

            If grdStationEvents.DisplayLayout.Bands(0).Columns.Exists("Program_D") Then
                grdStationEvents.DisplayLayout.Bands(0).Columns("Program_D").Header.VisiblePosition = 5
            End If

            If grdStationEvents.DisplayLayout.Bands(0).Columns.Exists("Program_E") Then
                grdStationEvents.DisplayLayout.Bands(0).Columns("Program_E").Header.VisiblePosition = 6
                grdStationEvents.DisplayLayout.Bands(0).Columns("Program_F").Header.VisiblePosition = 7
            End If

            If grdStationEvents.DisplayLayout.Bands(0).Columns.Exists("Cycle") Then
                If TypeOf Controller Is BController Then
                    grdStationEvents.DisplayLayout.Bands(0).Columns("Cycle").Header.VisiblePosition = 6
                    grdStationEvents.DisplayLayout.Bands(0).Columns("Soak").Header.VisiblePosition = 7
                Else
                    grdStationEvents.DisplayLayout.Bands(0).Columns("Cycle").Header.VisiblePosition = 8
                    grdStationEvents.DisplayLayout.Bands(0).Columns("Soak").Header.VisiblePosition = 9
                End If

                ' An error while toggling Cycle and Soak visibility is ignored, so widths and
                ' spinner formatting still run.
                Try
                    If Me.ShowCycleAndSoak Then
                        grdStationEvents.DisplayLayout.Bands(0).Columns("Cycle").Hidden = False
                        grdStationEvents.DisplayLayout.Bands(0).Columns("Soak").Hidden = False
                    Else
                        grdStationEvents.DisplayLayout.Bands(0).Columns("Cycle").Hidden = True
                        grdStationEvents.DisplayLayout.Bands(0).Columns("Soak").Hidden = True
                    End If

                Catch ex As Exception

                End Try
            End If

            SetupColumnWidths()
            FormatUltraGridSpinners(Me.grdStationEvents)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hides all four overlay editors. It is called at construction, before each Populate, on cell
    ''' and row deactivation and when focus leaves the grid, so no editor outlives the cell it was
    ''' placed over.
    ''' </summary>
    Private Sub setupstategridtimeedit()

        Try
            If Me.ctlTimeEntry.Visible = True Then
                Me.ctlTimeEntry.Visible = False
            End If

            If Me.ctlCycleSoak.Visible = True Then
                Me.ctlCycleSoak.Visible = False
            End If

            If Me._ctlMultipleCellsEdit.Visible = True Then
                Me._ctlMultipleCellsEdit.Visible = False
            End If

            If Me._ctlMultiCycleSoakEdit.Visible = True Then
                Me._ctlMultiCycleSoakEdit.Visible = False
            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens in-place editing for a single selected cell, seeding the editor with the typed digit
    ''' as minutes. It is refused for ET program columns when ET is enabled, and for LightGray cells
    ''' on ICC. It sets LastUsedMouseButton to Left so ctlCycleSoak_Change writes to one device. It
    ''' also raises ActionIndicator, which refuses paste until the next copy or cut.
    ''' </summary>
    Private Sub SelectAllRowCellsAndShowMultiCellEditSpinner(ByVal KeyChar As String, ByVal ColumnKey As String)
        Try

            LastUsedMouseButton = MouseButtons.Left

            ' Only a single selected cell opens here; with more cells nothing happens.
            ' grdStationEvents_KeyPress opens the multi editors for those cases.
            If grdStationEvents.Selected.Cells.Count = 1 Then

                If Not Controller Is Nothing Then

                    'This function checks to see if the ET program is set for the active column
                    If EnableOrDisableETButtons() = True Then

                        ' Refusal needs both conditions: the column's program is ET and the ET
                        ' feature is on. An ET program column with the feature off is still
                        ' editable.
                        If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = True Then
                            Exit Sub
                        End If

                    End If

                    If Controller.ControllerType = IMMSEnums.ControllerType_e.ICC Then

                        ' UpdateRowCellStyle sets LightGray on ICC program cells excluded by the
                        ' A-to-C versus D rule and on SSG member rows, so such cells never open
                        ' here.
                        If grdStationEvents.Selected.Cells(0).Appearance.BackColor = Color.LightGray Then Exit Sub

                        ' Entering edit mode raises BeforeEnterEditMode. runtimedeselect handles
                        ' it by placing ctlTimeEntry or ctlCycleSoak over the cell and cancelling
                        ' the grid's editor. SetMinutes then seeds the typed digit, so typing 7
                        ' starts the entry at 7 minutes.
                        grdStationEvents.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditModeAndSelectText)

                        If Len(ColumnKey) > 0 Then

                            Select Case ColumnKey.ToLower

                                ' Option Compare Text makes these cases ignore case, so the
                                ' lower-cased key still matches "Soak".
                                Case "cycle", "Soak"

                                    If Len(KeyChar) > 0 Then
                                        Me.ctlCycleSoak.SetMinutes(CInt(Val(KeyChar)), False)
                                    End If
                                Case Else
                                    If ColumnKey Like "Program*" Then
                                        If Len(KeyChar) > 0 Then
                                            Me.ctlTimeEntry.SetMinutes(CInt(Val(KeyChar)), False)
                                        End If
                                    End If
                            End Select

                        End If

                    Else

                        grdStationEvents.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditModeAndSelectText)

                        If Len(ColumnKey) > 0 Then

                            Select Case ColumnKey.ToLower

                                Case "cycle", "soak"

                                    If Len(KeyChar) > 0 Then
                                        Me.ctlCycleSoak.SetMinutes(CInt(Val(KeyChar)), False)
                                    End If
                                Case Else
                                    If ColumnKey Like "Program*" Then
                                        If Len(KeyChar) > 0 Then
                                            Me.ctlTimeEntry.SetMinutes(CInt(Val(KeyChar)), False)
                                        End If
                                    End If
                            End Select

                        End If

                    End If
                End If

                ' The edit flag is cleared so that the edit that follows is not taken for a
                ' per-row paste.
                MultipleCellsEditOperationFlag = False
                ActionIndicator = True

            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the single-cell editor for the active cell with no seed digit, so the editor starts
    ''' from the cell's current value.
    ''' </summary>
    Private Sub grdStationEvents_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdStationEvents.DoubleClick
        Try
            SelectAllRowCellsAndShowMultiCellEditSpinner("", grdStationEvents.ActiveCell.Column.Key)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A click while whole columns are selected only drops the column selection and leaves the
    ''' editors as they are. Any other click hides both multi-cell editors, and
    ''' grdStationEvents_MouseUp may show one again.
    ''' </summary>
    Private Sub grdStationEvents_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdStationEvents.MouseDown
        Try
            'If a column is selected then deselect it when the mouse is clicked
            If grdStationEvents.Selected.Columns.Count > 0 Then
                grdStationEvents.Selected.Columns.Clear()
                Exit Sub
            End If
            Me._ctlMultiCycleSoakEdit.Visible = False
            Me._ctlMultipleCellsEdit.Visible = False

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the editors and clears any column selection when focus leaves. The loop runs backwards
    ''' because unselecting a column removes it from Selected.Columns.
    ''' </summary>
    Private Sub grdStationEvents_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdStationEvents.Leave

        Try
            setupstategridtimeedit()

            'Deselect all columns
            If grdStationEvents.Selected.Columns.Count > 0 Then
                Dim i As Integer

                For i = grdStationEvents.Selected.Columns.Count - 1 To 0 Step -1
                    If grdStationEvents.Selected.Columns(i).Selected Then
                        grdStationEvents.Selected.Columns(i).Selected = False
                    End If

                Next
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Handles Ctrl+C, Ctrl+V and Ctrl+X for grdStationEvents_KeyDown; any other key with cells
    ''' selected only leaves edit mode and is marked handled. Copy and paste only set flags and let
    ''' the grid move the text. The values reach the model in grdStationEvents_KeyPress for the same
    ''' keystroke, through UpdateControllerProgramWithMultipleStationsCellArray. Cut writes zeros to
    ''' the model at once.
    ''' </summary>
    Private Sub ProcessClipboardKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim ColumnKey As String
        Try

            If grdStationEvents.Selected.Cells.Count > 0 Then

                If e.Control = True AndAlso e.KeyCode = Keys.C Then

                    'Added for CMS8M-1753 starts here
                    CopyFromCellColumnKey = grdStationEvents.Selected.Cells(0).Column.Key
                    ' The copy runs only when the first selected cell is outside Station_Name. A
                    ' copy from the name column leaves edit mode and sets no flags.
                    If String.Compare(CopyFromCellColumnKey, "Station_Name", True) <> 0 Then

                        grdStationEvents.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.Copy)

                        MultipleCellsCopyPasteOperationFlag = True
                        MultipleCellsEditOperationFlag = False

                        ' A single-column selection records how many cells were copied, for the
                        ' visible-row check at paste time. A copy across columns sets
                        ' CopyInProgress instead, which makes the next Ctrl+V do nothing.
                        If IsMultiCellSelectOperation(ColumnKey) Then
                            CopyInProgress = False
                            globalTotalSelectedCells = grdStationEvents.Selected.Cells.Count
                        Else
                            CopyInProgress = True
                        End If

                    Else
                        CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        e.Handled = True
                    End If
                    'Added for CMS8M-1753 ends here

                    ActionIndicator = False

                ElseIf e.Control = True AndAlso e.KeyCode = Keys.V Then

                    MultipleCellsCopyPasteOperationFlag = False
                    MultipleCellsEditOperationFlag = False
                    PasteToCellColumnKey = grdStationEvents.Selected.Cells(0).Column.Key

                    ' Paste is refused, in this order, when: the target column's program is ET;
                    ' the copy spanned several columns; the copy came from Station_Name or the
                    ' target is Station_Name; an edit has raised ActionIndicator; or no values
                    ' were captured. Each refusal only leaves edit mode and marks the key handled.
                    If PasteOperationMultipleCellsAllowed() = True Then

                        CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        e.Handled = True

                    ElseIf CopyInProgress = True Then
                        'If copy in progress then don't allow the cells to be pasted
                        CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        e.Handled = True

                    ElseIf String.Compare(CopyFromCellColumnKey, "Station_Name", True) <> 0 Then

                        'If cell is being pasted to the station_name cell then don't allow Paste operation
                        If String.Compare(PasteToCellColumnKey, "Station_Name", True) <> 0 Then

                            If ActionIndicator = True Then

                                CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                                e.Handled = True

                            ElseIf MultipleCellsEditVal_PerRowLocation.Count > 0 OrElse MultipleCellsCopyPasteValue_PerRowLocation.Count > 0 OrElse MultipleCellsEditCycleSoakValue_PerRowLocation.Count > 0 Then

                                Dim iSelectIndex As Integer = grdStationEvents.Selected.Cells(0).Row.Index

                                ' Counts the rows that are not hidden from the first target row to
                                ' the end of the grid, because applying a paste skips hidden rows.
                                ' For example, 4 copied cells with a start at row 7 and only rows
                                ' 7, 9 and 10 visible give a count of 3, so the paste is refused
                                ' with a message.
                                VisibleRowsCount = 0

                                'Get the actual number of rows displayed in the grid
                                For idxVisibleRow As Integer = iSelectIndex To grdStationEvents.Rows.Count - 1
                                    If grdStationEvents.Rows(idxVisibleRow).Hidden = False Then
                                        VisibleRowsCount += 1
                                    End If
                                Next

                                If globalTotalSelectedCells <= VisibleRowsCount Then

                                    'Allow paste as number of rows to copy is less than or equal to the number of visible rows
                                    grdStationEvents.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.Paste)

                                    ' Tells the KeyPress of this same keystroke to write the
                                    ' pasted values into the model row by row.
                                    MultipleCellsEditOperationFlag = True

                                Else

                                    'Don't allow the paste as there is not enough number of rows to paste data
                                    Dim strMsg As String = String.Format(I18n.GetString("CTLR_PASTECO_2100"), globalTotalSelectedCells, VisibleRowsCount)
                                    MessageBox.Show(strMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                                    e.Handled = True

                                End If

                            Else

                                CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                                e.Handled = True

                            End If

                        Else
                            CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                            e.Handled = True
                        End If

                    Else
                        'If copy from cell column key is Station_Name do not allow user to paste value
                        CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        e.Handled = True
                    End If

                ElseIf e.Control = True AndAlso e.KeyCode = Keys.X Then

                    ' Captures the cut cells' values before the grid clears them, keeping them for
                    ' a later paste. It also empties the copy list, so the next paste uses the cut
                    ' branch.
                    ShowCellsPerRowBeforeMouseOrKeyStrokeOccurredOnMultipleSelect()

                    MultipleCellsEditOperationFlag = False
                    MultipleCellsCopyPasteOperationFlag = False

                    If PasteOperationMultipleCellsAllowed() = True Then

                        CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        e.Handled = True
                    Else

                        ' The cut runs only on columns whose program is not ET. The selected rows
                        ' become the targets. HistoryChange 0 with the edit flag off makes
                        ' UpdateDataForEditOperationNOnProgramGrid write zero to each row and then
                        ' repopulate.
                        ProgramIndexChanging = grdStationEvents.Selected.Cells(0).Column.Key
                        grdStationEvents.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.Cut)
                        SelectedCellArrayLastUsed = Nothing

                        GetMultiSelectCellArrayLocations()
                        HistoryChange = 0D

                        UpdateDataForEditOperationNOnProgramGrid()

                        e.Handled = True

                        ActionIndicator = False

                    End If

                Else
                    ' Any other key with cells selected leaves edit mode and is marked handled.
                    ' SuppressKeyPress is not set, so KeyPress still runs, and that is where
                    ' digits open the editors.
                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' True only on an ICC controller whose active cell is LightGray. Every other case, and an
    ''' exception, gives False.
    ''' </summary>
    Private Function CycleSoakDisabledAndETEnabled() As Boolean
        Try
            If Controller.ControllerType = IMMSEnums.ControllerType_e.ICC AndAlso grdStationEvents.ActiveCell.Appearance.BackColor = Color.LightGray Then

                Return True

            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Clears both operation flags first, so no flag from an earlier keystroke survives into this
    ''' one. Up and Down leave edit mode and move by row, and Enter acts like Down. Right and Tab
    ''' move to the next cell, and Left and Shift+Tab to the previous one. Every other key goes to
    ''' ProcessClipboardKeyDown.
    ''' </summary>
    Private Sub grdStationEvents_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdStationEvents.KeyDown
        Try
            MultipleCellsCopyPasteOperationFlag = False
            MultipleCellsEditOperationFlag = False

            Select Case e.KeyValue

                Case Keys.Up

                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
                    e.Handled = True

                Case Keys.Down, Keys.Enter
                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
                    e.Handled = True

                Case Keys.Right
                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
                    e.Handled = True
                Case Keys.Left
                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab, False, False)
                    e.Handled = True
                Case Keys.Tab

                    If e.Shift = False Then
                        CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
                        e.Handled = True
                    Else
                        CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab, False, False)
                        e.Handled = True
                    End If
                Case Else
                    ProcessClipboardKeyDown(sender, e)

            End Select
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first selected cell's column and returns that program's IsETProgram flag. True
    ''' therefore means the column is ET-driven, and paste or cut there is refused. Cycle, Soak,
    ''' unknown keys and a missing controller all give False.
    ''' </summary>
    Private Function PasteOperationMultipleCellsAllowed() As Boolean
        PasteOperationMultipleCellsAllowed = False
        Dim ColumnKeyOfCopiedCell As String
        Dim PasteToProgCellColIndex As Integer

        Try
            If grdStationEvents.Selected.Cells.Count > 0 Then
                ColumnKeyOfCopiedCell = grdStationEvents.Selected.Cells(0).Column.Key
                PasteToProgCellColIndex = -1

                Select Case ColumnKeyOfCopiedCell

                    Case "Program_A"
                        PasteToProgCellColIndex = 0
                    Case "Program_B"
                        PasteToProgCellColIndex = 1
                    Case "Program_C"
                        PasteToProgCellColIndex = 2
                    Case "Program_D"
                        PasteToProgCellColIndex = 3
                    Case "Program_E"
                        PasteToProgCellColIndex = 4
                    Case "Program_F"
                        PasteToProgCellColIndex = 5
                    Case "Cycle"
                        PasteToProgCellColIndex = 6
                    Case "Soak"
                        PasteToProgCellColIndex = 7
                End Select

                If PasteToProgCellColIndex > 5 Then
                    Return False
                Else
                    If _controller IsNot Nothing AndAlso PasteToProgCellColIndex <> -1 Then
                        Return _controller.ProgramsList.Item(PasteToProgCellColIndex).IsETProgram
                    End If

                End If
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' True when every selected cell is in the same column, or when nothing is selected. The first
    ''' key found is returned through columnkey, and it is empty when nothing is selected. Under
    ''' Option Compare Text, keys that differ only in case count as the same column.
    ''' </summary>
    Private Function IsMultiCellSelectOperation(ByRef columnkey As String) As Boolean
        Dim bTotalCopiedCells As Boolean

        Try

            bTotalCopiedCells = True
            columnkey = String.Empty
            If grdStationEvents.Selected.Cells.Count > 0 Then
                For Each ugc As Infragistics.Win.UltraWinGrid.UltraGridCell In grdStationEvents.Selected.Cells
                    If columnkey.Length = 0 Then
                        columnkey = ugc.Column.Key
                    Else
                        If columnkey <> ugc.Column.Key Then
                            bTotalCopiedCells = False
                            Exit For
                        End If
                    End If

                Next
            End If

            Return bTotalCopiedCells
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Decides what a mouse release does. With ET on, it stops when the clicked program column is
    ''' an ET program having any runtime whose station's ProgramIndex is not 0. A right-click on a
    ''' single-column selection activates the last selected cell and overlays the matching multi
    ''' editor there, seeded with that cell's text. Any other release hides both multi editors.
    ''' </summary>
    Private Sub grdStationEvents_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdStationEvents.MouseUp

        If Not grdStationEvents.ActiveCell Is Nothing Then

            Dim columnkey As String
            Dim selectedColumnKey As String
            Dim prgIndex As Integer
            Dim blnShowMultiEdit As Boolean = True
            Dim idx As Integer
            Dim pgBase As ProgramBase
            Dim rtBase As RuntimeBase
            Dim elem As Infragistics.Win.UIElement

            Try

                columnkey = grdStationEvents.ActiveCell.Column.Key

                ' sdLastDoubleClicked_PrgNo gives 1 to 6, the same numbering as ProgramIndex,
                ' which the ET loop below compares against.
                If columnkey Like "Program*" Then
                    ProgramChanged = sdLastDoubleClicked_PrgNo(columnkey)
                End If

                'Code added to restrict runtimes MMHHSS entries based on ET runtime programs
                If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled = True Then

                    For Each pgBase In _controller.ProgramsList

                        If pgBase.IsETProgram Then
                            If Me.ProgramChanged = pgBase.ProgramIndex Then

                                For Each rtBase In pgBase.Runtimes

                                    'Do not allow the user to make entries in the grid when an ET station is selected
                                    If CType(rtBase.StationDevice, Station).ProgramIndex <> 0 AndAlso columnkey Like "Program*" Then Exit Sub
                                Next
                            End If

                        End If
                    Next

                End If

                blnShowMultiEdit = IsMultiCellSelectOperation(selectedColumnKey)

                If grdStationEvents.Selected.Cells.Count > 0 Then

                    If blnShowMultiEdit = True Then

                        If e.Button = MouseButtons.Right Then

                            LastUsedMouseButton = e.Button

                            'Changes for ticket 281 
                            idx = grdStationEvents.Selected.Cells.Count - 1
                            ' Activating the last selected cell makes it the ActiveCell, whose
                            ' on-screen rectangle then places the editor.
                            grdStationEvents.Selected.Cells(idx).Activated = True

                            'Do not allow the user to make Entries in the grid when enabled station is selected 
                            If grdStationEvents.Selected.Cells(idx).Appearance.BackColor = Color.LightGray Then Exit Sub

                            elem = (grdStationEvents.ActiveCell).GetUIElement

                            ' The editor is not shown when the active cell has no on-screen
                            ' element.
                            If elem Is Nothing Then Exit Sub

                            Select Case selectedColumnKey
                                Case "Program_A"
                                    prgIndex = 0
                                    ' ProgIndex tells the multi editor which program it edits. The
                                    ' Program_B to Program_F cases differ only in this index.
                                    Me._ctlMultipleCellsEdit.ProgIndex = prgIndex

                                    Me._ctlMultipleCellsEdit.Location = New Point(elem.RectInsideBorders.Left, elem.RectInsideBorders.Top)
                                    Me._ctlMultipleCellsEdit.Width = elem.RectInsideBorders.Width
                                    Me._ctlMultipleCellsEdit.Height = elem.RectInsideBorders.Height
                                    Me._ctlMultipleCellsEdit.Text = grdStationEvents.ActiveCell.Value.ToString

                                    Me._ctlMultipleCellsEdit.Visible = True
                                    Me._ctlMultipleCellsEdit.SelectAll()

                                Case "Program_B"
                                    prgIndex = 1
                                    Me._ctlMultipleCellsEdit.ProgIndex = prgIndex
                                    Me._ctlMultipleCellsEdit.Location = New Point(elem.RectInsideBorders.Left, elem.RectInsideBorders.Top)
                                    Me._ctlMultipleCellsEdit.Width = elem.RectInsideBorders.Width
                                    Me._ctlMultipleCellsEdit.Height = elem.RectInsideBorders.Height
                                    Me._ctlMultipleCellsEdit.Text = grdStationEvents.ActiveCell.Value.ToString

                                    Me._ctlMultipleCellsEdit.Visible = True
                                    Me._ctlMultipleCellsEdit.SelectAll()

                                Case "Program_C"
                                    prgIndex = 2
                                    Me._ctlMultipleCellsEdit.ProgIndex = prgIndex
                                    Me._ctlMultipleCellsEdit.Location = New Point(elem.RectInsideBorders.Left, elem.RectInsideBorders.Top)
                                    Me._ctlMultipleCellsEdit.Width = elem.RectInsideBorders.Width
                                    Me._ctlMultipleCellsEdit.Height = elem.RectInsideBorders.Height
                                    Me._ctlMultipleCellsEdit.Text = grdStationEvents.ActiveCell.Value.ToString

                                    Me._ctlMultipleCellsEdit.Visible = True
                                    Me._ctlMultipleCellsEdit.SelectAll()

                                Case "Program_D"
                                    prgIndex = 3
                                    Me._ctlMultipleCellsEdit.ProgIndex = prgIndex
                                    Me._ctlMultipleCellsEdit.Location = New Point(elem.RectInsideBorders.Left, elem.RectInsideBorders.Top)
                                    Me._ctlMultipleCellsEdit.Width = elem.RectInsideBorders.Width
                                    Me._ctlMultipleCellsEdit.Height = elem.RectInsideBorders.Height
                                    Me._ctlMultipleCellsEdit.Text = grdStationEvents.ActiveCell.Value.ToString

                                    Me._ctlMultipleCellsEdit.Visible = True
                                    Me._ctlMultipleCellsEdit.SelectAll()

                                Case "Program_E"
                                    prgIndex = 4
                                    Me._ctlMultipleCellsEdit.ProgIndex = prgIndex
                                    Me._ctlMultipleCellsEdit.Location = New Point(elem.RectInsideBorders.Left, elem.RectInsideBorders.Top)
                                    Me._ctlMultipleCellsEdit.Width = elem.RectInsideBorders.Width
                                    Me._ctlMultipleCellsEdit.Height = elem.RectInsideBorders.Height
                                    Me._ctlMultipleCellsEdit.Text = grdStationEvents.ActiveCell.Value.ToString

                                    Me._ctlMultipleCellsEdit.Visible = True
                                    Me._ctlMultipleCellsEdit.SelectAll()

                                Case "Program_F"
                                    prgIndex = 5
                                    Me._ctlMultipleCellsEdit.ProgIndex = prgIndex
                                    Me._ctlMultipleCellsEdit.Location = New Point(elem.RectInsideBorders.Left, elem.RectInsideBorders.Top)
                                    Me._ctlMultipleCellsEdit.Width = elem.RectInsideBorders.Width
                                    Me._ctlMultipleCellsEdit.Height = elem.RectInsideBorders.Height
                                    Me._ctlMultipleCellsEdit.Text = grdStationEvents.ActiveCell.Value.ToString

                                    Me._ctlMultipleCellsEdit.Visible = True
                                    Me._ctlMultipleCellsEdit.SelectAll()

                                Case "Cycle"
                                    Dim sd As IStationDevice = CType(grdStationEvents.ActiveRow.Tag, IStationDevice)
                                    ' Same rule as elsewhere: cycle and soak are editable in
                                    ' FENLAZO_MODE or without an ET source. Otherwise the disabled
                                    ' message is shown.
                                    If (sd IsNot Nothing AndAlso sd.CycleSoadMode = SharedLib.CycleSoakMode.Manual) Or _controller.ETSource Is Nothing Then
                                        Me._ctlMultiCycleSoakEdit.Location = New Point(elem.RectInsideBorders.Left, elem.RectInsideBorders.Top)
                                        Me._ctlMultiCycleSoakEdit.Width = elem.RectInsideBorders.Width
                                        Me._ctlMultiCycleSoakEdit.Height = elem.RectInsideBorders.Height
                                        ' ControlType switches the shared multi cycle/soak editor
                                        ' between cycle and soak, so one instance serves both
                                        ' columns.
                                        Me._ctlMultiCycleSoakEdit.ControlType = ctlCycleSoakEditor.EditorType.Cycle

                                        Me._ctlMultiCycleSoakEdit.Text = grdStationEvents.ActiveCell.Value.ToString

                                        Me._ctlMultiCycleSoakEdit.Visible = True
                                        Me._ctlMultiCycleSoakEdit.SelectAll()
                                    ElseIf _controller.ETSource IsNot Nothing Then
                                        IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                                    End If

                                Case "Soak"
                                    Dim sd As IStationDevice = CType(grdStationEvents.ActiveRow.Tag, IStationDevice)
                                    If (sd IsNot Nothing AndAlso sd.CycleSoadMode = SharedLib.CycleSoakMode.Manual) Or _controller.ETSource Is Nothing Then

                                        Me._ctlMultiCycleSoakEdit.Location = New Point(elem.RectInsideBorders.Left, elem.RectInsideBorders.Top)
                                        Me._ctlMultiCycleSoakEdit.Width = elem.RectInsideBorders.Width
                                        Me._ctlMultiCycleSoakEdit.Height = elem.RectInsideBorders.Height
                                        Me._ctlMultiCycleSoakEdit.ControlType = ctlCycleSoakEditor.EditorType.Soak
                                        Me._ctlMultiCycleSoakEdit.Text = grdStationEvents.ActiveCell.Value.ToString
                                        Me._ctlMultiCycleSoakEdit.Visible = True
                                        Me._ctlMultiCycleSoakEdit.SelectAll()
                                    ElseIf _controller.ETSource IsNot Nothing Then
                                        IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                                    End If

                                Case Else
                                    Exit Sub
                            End Select
                            ' Reached only after a program, Cycle or Soak column. The edit flag is
                            ' cleared so the next write uses HistoryChange, and ActionIndicator
                            ' blocks paste until the next copy or cut. For Cycle and Soak,
                            ' prgIndex is still 0 at this point.
                            MultipleCellsEditOperationFlag = False
                            ActionIndicator = True

                            'Store the column index, as when editing is done the value is used to post back
                            _ctlMultipleCellsEdit.ProgIndex = prgIndex
                            Exit Sub

                        Else

                            ' A left-click on a single-column selection leaves here without
                            ' touching the multi editors; grdStationEvents_MouseDown has already
                            ' hidden them.
                            Exit Sub

                        End If
                    End If
                End If
                'Close the multi edit spinner controls once another cell has been selected
                _ctlMultipleCellsEdit.Visible = False
                _ctlMultiCycleSoakEdit.Visible = False

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Records each selected cell's row index in selection order and makes the active column the
    ''' target column. With no selection the array becomes Nothing, so the next write goes through
    ''' the selected cells instead.
    ''' </summary>
    Private Sub GetMultiSelectCellArrayLocations()
        Dim ugc As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim i As Integer = 0
        Dim RowPosition As Integer
        Try
            If grdStationEvents.ActiveCell IsNot Nothing Then
                ProgramIndexChanging = grdStationEvents.ActiveCell.Column.Key

            End If
            If grdStationEvents.Selected.Cells.Count > 0 Then

                ReDim SelectedCellArrayLastUsed(grdStationEvents.Selected.Cells.Count - 1)

                For Each ugc In grdStationEvents.Selected.Cells

                    RowPosition = ugc.Row.Index

                    SelectedCellArrayLastUsed(i) = RowPosition
                    i = i + 1

                Next
            Else
                SelectedCellArrayLastUsed = Nothing

            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the multi program editor's Edit event by recollecting the selected rows. The Change
    ''' that follows then finds SelectedCellArrayLastUsed set, and HistoryChange is written to those
    ''' rows through UpdateDataForEditOperationNOnProgramGrid.
    ''' </summary>
    Private Sub ResetCellArrayToZero(ByVal DoubleClickedSSG As Boolean) Handles _ctlMultipleCellsEdit.Edit
        Try
            SelectedCellArrayLastUsed = Nothing

            GetMultiSelectCellArrayLocations()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the editor text with CvtTimeToInt and stores it in HistoryChange before writing.
    ''' The write to the collected rows reads HistoryChange rather than the argument. On an ACC
    ''' controller, SynchStatus.SetFieldControllerProgramStationSSGRuntimeData is also raised after
    ''' the emulator runs.
    ''' </summary>
    Private Sub _ctlMultipleCellsEdit_Change(ByVal newValue As String) Handles _ctlMultipleCellsEdit.Change

        Try
            If Not Controller Is Nothing Then

                MultipleCellTotalSecs = _ctlMultipleCellsEdit.CvtTimeToInt(newValue)
                HistoryChange = MultipleCellTotalSecs
                UpdateDataForPasteOperationNOnProgramGrid(CStr(MultipleCellTotalSecs))

                ActionIndicator = True

                Controller.RunEmulator(True)

                If TypeOf Controller Is ACCController Then

                    CType(Controller, ACCController).SynchStatus.SetFieldControllerProgramStationSSGRuntimeData = True
                End If

            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the program editor's Change, but for Cycle and Soak. The value is stored as
    ''' given, and the Manual-or-no-ET-source rule decides which rows take it.
    ''' </summary>
    Private Sub _ctlMultiCycleSoakEdit_Change(ByVal newValue As String) Handles _ctlMultiCycleSoakEdit.Change
        Try
            If Controller IsNot Nothing Then
                MultipleCellTotalSecs = _ctlMultiCycleSoakEdit.CvtTimeToInt(newValue)
                HistoryChange = MultipleCellTotalSecs

                UpdateDataForPasteOperationNOnProgramGrid(CStr(MultipleCellTotalSecs))

                ActionIndicator = True

                Controller.RunEmulator(True)

                If TypeOf Controller Is ACCController Then

                    CType(Controller, ACCController).SynchStatus.SetFieldControllerProgramStationSSGRuntimeData = True
                End If

            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Captures each selected cell's value at Ctrl+X, before the grid empties the cells. Each value
    ''' is converted by both the program editor and the cycle/soak editor, so applying it can use
    ''' the form that fits the target column. The copy value list is cleared so that a later apply
    ''' takes the cut branch.
    ''' </summary>
    Private Sub ShowCellsPerRowBeforeMouseOrKeyStrokeOccurredOnMultipleSelect()
        Dim strValue As String
        Dim iCnt As Integer
        Try

            If MultipleCellsEditCycleSoakValue_PerRowLocation.Count > 0 Then
                MultipleCellsEditCycleSoakValue_PerRowLocation.RemoveRange(0, MultipleCellsEditCycleSoakValue_PerRowLocation.Count)
            End If

            If MultipleCellsCopyPasteCycleSoakValue_PerRowLocation.Count > 0 Then
                MultipleCellsCopyPasteCycleSoakValue_PerRowLocation.RemoveRange(0, MultipleCellsCopyPasteCycleSoakValue_PerRowLocation.Count)
            End If

            GlobalEntryToTimeConversion = grdStationEvents.Selected.Cells.Count
            For iCnt = 0 To grdStationEvents.Selected.Cells.Count - 1

                'Store the value of each selected cell per row location
                strValue = grdStationEvents.Selected.Cells(iCnt).Value

                MultipleCellsEditCycleSoakValue_PerRowLocation.Add(_ctlMultipleCellsEdit.CvtTimeToInt(strValue))
                MultipleCellsCopyPasteCycleSoakValue_PerRowLocation.Add(_ctlMultiCycleSoakEdit.CvtTimeToInt(strValue))
            Next
            MultipleCellsEditVal_PerRowLocation.Clear()

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Copy counterpart of the cut capture. It records the selection size in
    ''' globalTotalSelectedCells, converts each cell both ways, and clears the cut list so that a
    ''' later apply takes the copy branch.
    ''' </summary>
    Private Sub ShowCellsPerRowBeforeCopyPasteOccurredOnMultipleSelect()
        Dim strValue As String
        Dim iCnt As Integer
        Try

            If MultipleCellsEditVal_PerRowLocation.Count > 0 Then
                MultipleCellsEditVal_PerRowLocation.RemoveRange(0, MultipleCellsEditVal_PerRowLocation.Count)
            End If

            If MultipleCellsCopyPasteValue_PerRowLocation.Count > 0 Then
                MultipleCellsCopyPasteValue_PerRowLocation.RemoveRange(0, MultipleCellsCopyPasteValue_PerRowLocation.Count)
            End If

            globalTotalSelectedCells = grdStationEvents.Selected.Cells.Count
            For iCnt = 0 To grdStationEvents.Selected.Cells.Count - 1

                'Store the value of each selected cell per row location
                strValue = grdStationEvents.Selected.Cells(iCnt).Value

                MultipleCellsEditVal_PerRowLocation.Add(_ctlMultipleCellsEdit.CvtTimeToInt(strValue))
                MultipleCellsCopyPasteValue_PerRowLocation.Add(_ctlMultiCycleSoakEdit.CvtTimeToInt(strValue))
            Next
            MultipleCellsEditCycleSoakValue_PerRowLocation.Clear()

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies captured values after a paste, using the copy lists when they hold values and the
    ''' cut lists otherwise. Each captured value gets a target row, and the row-to-value dictionary
    ''' is filled from the list that suits the target column.
    ''' UpdateDataForEditOperationNOnProgramGrid then writes them with
    ''' MultipleCellsEditOperationFlag still set.
    ''' </summary>
    Private Sub ShowCellsPerRowAfterMouseOrKeyStrokeOccurredOnMultipleSelect()
        Dim RowLocationByIndexCellValue As Integer
        Dim iCnt As Integer
        Dim iIdx As Integer
        Try

            If MultipleCellsEditVal_PerRowLocation.Count > 0 Then

                MultipleCellsEditVal_PerStationIndex.Clear()

                ProgramIndexChanging = grdStationEvents.Selected.Cells(0).Column.Key

                'If more cells were copied than are selected now then use the number of copied cells
                If globalTotalSelectedCells > grdStationEvents.Selected.Cells.Count Then
                    ' When fewer cells are selected than were copied, the paste runs down
                    ' the visible rows from the first selected row. 4 copied cells with row
                    ' 7 selected go to rows 7, 8, 9 and 10 when none of them is hidden.
                    ReDim rowLocationBeforeMouseOrKeyStrokeOcccurred(globalTotalSelectedCells - 1)
                    ReDim SelectedCellArrayLastUsed(globalTotalSelectedCells - 1)

                    'The paste to row location starts at the row of the first selected cell
                    RowLocationByIndexCellValue = grdStationEvents.Selected.Cells(0).Row.Index

                    For iCnt = 0 To globalTotalSelectedCells - 1
                        Do While grdStationEvents.Rows(RowLocationByIndexCellValue).Hidden
                            RowLocationByIndexCellValue = RowLocationByIndexCellValue + 1
                        Loop
                        rowLocationBeforeMouseOrKeyStrokeOcccurred(iCnt) = RowLocationByIndexCellValue
                        RowLocationByIndexCellValue = RowLocationByIndexCellValue + 1
                    Next

                Else
                    ' When at least as many cells are selected as were copied, the rows of the
                    ' first selected cells are used in selection order. With 2 copied and 5
                    ' selected, only the first 2 selected rows change.
                    ReDim rowLocationBeforeMouseOrKeyStrokeOcccurred(globalTotalSelectedCells - 1)
                    ReDim SelectedCellArrayLastUsed(globalTotalSelectedCells - 1)
                    For iCnt = 0 To globalTotalSelectedCells - 1
                        rowLocationBeforeMouseOrKeyStrokeOcccurred(iCnt) = grdStationEvents.Selected.Cells(iCnt).Row.Index

                    Next
                End If

                Select Case ProgramIndexChanging

                    ' Program targets take the program editor's conversion and Cycle or Soak
                    ' targets take the cycle/soak editor's conversion, each keyed by target row.
                    Case "Program_A", "Program_B", "Program_C", "Program_D", "Program_E", "Program_F"

                        For iIdx = 0 To rowLocationBeforeMouseOrKeyStrokeOcccurred.GetUpperBound(0)
                            SelectedCellArrayLastUsed(iIdx) = rowLocationBeforeMouseOrKeyStrokeOcccurred(iIdx)
                            MultipleCellsEditVal_PerStationIndex.Add(rowLocationBeforeMouseOrKeyStrokeOcccurred(iIdx), MultipleCellsEditVal_PerRowLocation.Item(iIdx))
                        Next

                    Case "Cycle", "Soak"
                        For iIdx = 0 To rowLocationBeforeMouseOrKeyStrokeOcccurred.GetUpperBound(0)
                            SelectedCellArrayLastUsed(iIdx) = rowLocationBeforeMouseOrKeyStrokeOcccurred(iIdx)
                            MultipleCellsEditVal_PerStationIndex.Add(rowLocationBeforeMouseOrKeyStrokeOcccurred(iIdx), MultipleCellsCopyPasteValue_PerRowLocation.Item(iIdx))

                        Next
                End Select
                UpdateDataForEditOperationNOnProgramGrid()

            ElseIf MultipleCellsEditCycleSoakValue_PerRowLocation.Count > 0 Then

                MultipleCellsEditVal_PerStationIndex.Clear()

                ProgramIndexChanging = grdStationEvents.Selected.Cells(0).Column.Key

                'If more cells were cut than are selected now then use the number of cut cells
                If GlobalEntryToTimeConversion > grdStationEvents.Selected.Cells.Count Then
                    ' Same row placement as the copy branch, sized by the number of cut cells
                    ' instead of copied ones.
                    ReDim rowLocationBeforeMouseOrKeyStrokeOcccurred(GlobalEntryToTimeConversion - 1)
                    ReDim SelectedCellArrayLastUsed(GlobalEntryToTimeConversion - 1)

                    'The paste to row location starts at the row of the first selected cell
                    RowLocationByIndexCellValue = grdStationEvents.Selected.Cells(0).Row.Index

                    For iCnt = 0 To GlobalEntryToTimeConversion - 1
                        Do While grdStationEvents.Rows(RowLocationByIndexCellValue).Hidden
                            RowLocationByIndexCellValue = RowLocationByIndexCellValue + 1
                        Loop
                        rowLocationBeforeMouseOrKeyStrokeOcccurred(iCnt) = RowLocationByIndexCellValue
                        RowLocationByIndexCellValue = RowLocationByIndexCellValue + 1
                    Next

                Else
                    ReDim rowLocationBeforeMouseOrKeyStrokeOcccurred(GlobalEntryToTimeConversion - 1)
                    ReDim SelectedCellArrayLastUsed(GlobalEntryToTimeConversion - 1)
                    For iCnt = 0 To GlobalEntryToTimeConversion - 1
                        rowLocationBeforeMouseOrKeyStrokeOcccurred(iCnt) = grdStationEvents.Selected.Cells(iCnt).Row.Index

                    Next
                End If

                Select Case ProgramIndexChanging

                    Case "Program_A", "Program_B", "Program_C", "Program_D", "Program_E", "Program_F"

                        For iIdx = 0 To rowLocationBeforeMouseOrKeyStrokeOcccurred.GetUpperBound(0)
                            SelectedCellArrayLastUsed(iIdx) = rowLocationBeforeMouseOrKeyStrokeOcccurred(iIdx)
                            MultipleCellsEditVal_PerStationIndex.Add(rowLocationBeforeMouseOrKeyStrokeOcccurred(iIdx), MultipleCellsEditCycleSoakValue_PerRowLocation.Item(iIdx))
                        Next

                    Case "Cycle", "Soak"
                        For iIdx = 0 To rowLocationBeforeMouseOrKeyStrokeOcccurred.GetUpperBound(0)
                            SelectedCellArrayLastUsed(iIdx) = rowLocationBeforeMouseOrKeyStrokeOcccurred(iIdx)
                            MultipleCellsEditVal_PerStationIndex.Add(rowLocationBeforeMouseOrKeyStrokeOcccurred(iIdx), MultipleCellsCopyPasteCycleSoakValue_PerRowLocation.Item(iIdx))

                        Next
                End Select
                UpdateDataForEditOperationNOnProgramGrid()

            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Called from KeyPress when a copy or paste flag is set. It resets the row arrays and sizes
    ''' them to the selection. It then captures values after a copy or applies them after a paste.
    ''' Finally it clears ActionIndicator, so a further paste is allowed.
    ''' </summary>
    Private Sub UpdateControllerProgramWithMultipleStationsCellArray()
        Try
            Dim TotalStationCount As Integer

            If _controller.ControllerMode = ControllerMode_e.UNIT_TYPE Then
                TotalStationCount = _controller.StationDevices.Count - 1

            Else
                TotalStationCount = _controller.StationList.Count - 1
            End If

            SelectedCellArrayLastUsed = Nothing
            rowLocationBeforeMouseOrKeyStrokeOcccurred = Nothing

            If grdStationEvents.Selected.Cells.Count > 0 Then
                Dim iUpperBound As Integer = grdStationEvents.Selected.Cells.Count - 1
                ReDim rowLocationBeforeMouseOrKeyStrokeOcccurred(iUpperBound)
                ReDim SelectedCellArrayLastUsed(iUpperBound)
                If MultipleCellsCopyPasteOperationFlag Then
                    ShowCellsPerRowBeforeCopyPasteOccurredOnMultipleSelect()

                ElseIf MultipleCellsEditOperationFlag Then
                    ShowCellsPerRowAfterMouseOrKeyStrokeOccurredOnMultipleSelect()
                End If

            End If
            ActionIndicator = False
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Routes typed keys. The first branch covers a single-column selection when the last mouse
    ''' button was not Right. It consumes the copy or paste flags, and for a digit it opens the
    ''' multi editor for several cells or the single-cell editor for one. The Enter branch and the
    ''' last branch are reached only after a right-click or with cells from several columns.
    ''' </summary>
    Private Sub grdStationEvents_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdStationEvents.KeyPress

        Dim ColumnKey As String
        Dim reu As Infragistics.Win.UIElement
        Try

            If Me.LastUsedMouseButton <> MouseButtons.Right AndAlso IsMultiCellSelectOperation(ColumnKey) = True Then

                ' Consumes the flag set by this keystroke's KeyDown. After Ctrl+C this captures
                ' the copied values, and after a grid Paste it writes them to the model.
                If MultipleCellsCopyPasteOperationFlag OrElse MultipleCellsEditOperationFlag Then
                    UpdateControllerProgramWithMultipleStationsCellArray()
                End If

                If IsNumeric(e.KeyChar) Then

                    If grdStationEvents.Selected.Cells.Count > 1 Then

                        ' Multi-cell entry does not open on ET program columns. The editor sits
                        ' over the last selected cell and SetMinutes seeds it with the typed
                        ' digit, so pressing 5 opens it at 5 minutes.
                        If Not EnableOrDisableETButtons() Then

                            If (grdStationEvents.ActiveCell.Column.Key Like "Program*") Then
                                reu = (grdStationEvents.Selected.Cells(grdStationEvents.Selected.Cells.Count - 1)).GetUIElement
                                Me._ctlMultipleCellsEdit.Location = New Point(reu.RectInsideBorders.Left, reu.RectInsideBorders.Top)
                                Me._ctlMultipleCellsEdit.Width = reu.RectInsideBorders.Width
                                Me._ctlMultipleCellsEdit.Height = reu.RectInsideBorders.Height
                                Me._ctlMultipleCellsEdit.Visible = True
                                Me._ctlMultipleCellsEdit.SetMinutes(CInt(Val(e.KeyChar.ToString)), True)
                                Me._ctlMultipleCellsEdit.SelectMinutes()
                            ElseIf grdStationEvents.ActiveCell.Column.Key = "Cycle" Then
                                reu = (grdStationEvents.Selected.Cells(grdStationEvents.Selected.Cells.Count - 1)).GetUIElement
                                Me._ctlMultiCycleSoakEdit.Location = New Point(reu.RectInsideBorders.Left, reu.RectInsideBorders.Top)
                                Me._ctlMultiCycleSoakEdit.Width = reu.RectInsideBorders.Width
                                Me._ctlMultiCycleSoakEdit.Height = reu.RectInsideBorders.Height

                                Me._ctlMultiCycleSoakEdit.Visible = True
                                Me._ctlMultiCycleSoakEdit.SetMinutes(CInt(Val(e.KeyChar.ToString)), True)
                                Me._ctlMultiCycleSoakEdit.SelectMinutes()
                            ElseIf grdStationEvents.ActiveCell.Column.Key = "Soak" Then
                                reu = (grdStationEvents.Selected.Cells(grdStationEvents.Selected.Cells.Count - 1)).GetUIElement
                                Me._ctlMultiCycleSoakEdit.Location = New Point(reu.RectInsideBorders.Left, reu.RectInsideBorders.Top)
                                Me._ctlMultiCycleSoakEdit.Width = reu.RectInsideBorders.Width
                                Me._ctlMultiCycleSoakEdit.Height = reu.RectInsideBorders.Height

                                Me._ctlMultiCycleSoakEdit.Visible = True
                                Me._ctlMultiCycleSoakEdit.SetMinutes(CInt(Val(e.KeyChar.ToString)), True)
                                Me._ctlMultiCycleSoakEdit.SelectMinutes()
                            End If
                        End If
                    Else
                        ' A single selected cell takes the single-cell path, which enters edit
                        ' mode and seeds the overlay with the digit.
                        Me.SelectAllRowCellsAndShowMultiCellEditSpinner(e.KeyChar.ToString, grdStationEvents.ActiveCell.Column.Key)
                        Me.ctlTimeEntry.SelectMinutes()

                    End If

                    Exit Sub

                End If

            ElseIf e.KeyChar = Chr(Keys.Enter) Then
                'User presses Enter key on the multi-cell select spinner control for PrgA, PrgB, PrgC, PrgD, PrgE, PrgF, Cycle and Soak
                If grdStationEvents.Selected.Cells.Count = 0 Then
                    ' Enter with nothing selected only leaves edit mode.
                    grdStationEvents.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    Exit Sub
                End If

                ColumnKey = grdStationEvents.ActiveCell.Column.Key

                Select Case ColumnKey
                    Case "Program_A", "Program_B", "Program_C", "Program_D", "Program_E", "Program_F"
                        'Cell is a program cell
                        MultipleCellTotalSecs = _ctlMultipleCellsEdit.CvtTimeToInt(_ctlMultipleCellsEdit.Text)
                        ' Writes the multi editor's current text to every selected cell through
                        ' the paste path, then hides the editor.
                        UpdateDataForPasteOperationNOnProgramGrid(CStr(MultipleCellTotalSecs))
                        Me._ctlMultipleCellsEdit.Visible = False

                    Case "Cycle", "Soak"
                        'This is for the cycle and soak multi-cell edit
                        MultipleCellTotalSecs = _ctlMultiCycleSoakEdit.CvtTimeToInt(_ctlMultiCycleSoakEdit.Text)
                        UpdateDataForPasteOperationNOnProgramGrid(CStr(MultipleCellTotalSecs))
                        Me._ctlMultiCycleSoakEdit.Visible = False
                End Select

                e.Handled = True

                ActionIndicator = True

            ElseIf IsNumeric(e.KeyChar) AndAlso IsMultiCellSelectOperation(ColumnKey) = True Then

                ' Same digit handling as the first branch, used after a right-click or with a
                ' mixed selection that still shares one column.
                If grdStationEvents.Selected.Cells.Count > 1 Then

                    If Not EnableOrDisableETButtons() Then

                        If (grdStationEvents.ActiveCell.Column.Key Like "Program*") Then
                            reu = (grdStationEvents.Selected.Cells(grdStationEvents.Selected.Cells.Count - 1)).GetUIElement
                            Me._ctlMultipleCellsEdit.Location = New Point(reu.RectInsideBorders.Left, reu.RectInsideBorders.Top)
                            Me._ctlMultipleCellsEdit.Width = reu.RectInsideBorders.Width
                            Me._ctlMultipleCellsEdit.Height = reu.RectInsideBorders.Height
                            Me._ctlMultipleCellsEdit.Visible = True
                            Me._ctlMultipleCellsEdit.SetMinutes(CInt(Val(e.KeyChar.ToString)), True)
                            Me._ctlMultipleCellsEdit.SelectMinutes()
                        ElseIf grdStationEvents.ActiveCell.Column.Key = "Cycle" Then
                            reu = (grdStationEvents.Selected.Cells(grdStationEvents.Selected.Cells.Count - 1)).GetUIElement
                            Me._ctlMultiCycleSoakEdit.Location = New Point(reu.RectInsideBorders.Left, reu.RectInsideBorders.Top)
                            Me._ctlMultiCycleSoakEdit.Width = reu.RectInsideBorders.Width
                            Me._ctlMultiCycleSoakEdit.Height = reu.RectInsideBorders.Height

                            Me._ctlMultiCycleSoakEdit.Visible = True
                            Me._ctlMultiCycleSoakEdit.SetMinutes(CInt(Val(e.KeyChar.ToString)), True)
                            Me._ctlMultiCycleSoakEdit.SelectMinutes()
                        ElseIf grdStationEvents.ActiveCell.Column.Key = "Soak" Then
                            reu = (grdStationEvents.Selected.Cells(grdStationEvents.Selected.Cells.Count - 1)).GetUIElement
                            Me._ctlMultiCycleSoakEdit.Location = New Point(reu.RectInsideBorders.Left, reu.RectInsideBorders.Top)
                            Me._ctlMultiCycleSoakEdit.Width = reu.RectInsideBorders.Width
                            Me._ctlMultiCycleSoakEdit.Height = reu.RectInsideBorders.Height

                            Me._ctlMultiCycleSoakEdit.Visible = True
                            Me._ctlMultiCycleSoakEdit.SetMinutes(CInt(Val(e.KeyChar.ToString)), True)
                            Me._ctlMultiCycleSoakEdit.SelectMinutes()
                        End If
                    End If
                Else
                    Me.SelectAllRowCellsAndShowMultiCellEditSpinner(e.KeyChar.ToString, grdStationEvents.ActiveCell.Column.Key)
                    Me.ctlTimeEntry.SelectMinutes()

                End If

            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes model values for the rows in SelectedCellArrayLastUsed, in the column named by
    ''' ProgramIndexChanging. With MultipleCellsEditOperationFlag set, each row gets its own value
    ''' from MultipleCellsEditVal_PerStationIndex. Otherwise every row gets HistoryChange and
    ''' ActionIndicator is raised. Program values are divided by the runtime scale factor, and on
    ''' BController also by 60, which reverses the conversion Populate displays.
    ''' </summary>
    Private Sub UpdateDataForEditOperationNOnProgramGrid()
        'Validate data
        Dim CurrentProgramIndexChanging As Integer

        Try
            Dim endPos As Integer
            Dim CurrentRunTime As Integer
            Dim lstunitsbase As ProgramBase
            Dim scaleFactor As Double

            Select Case ProgramIndexChanging
                Case "Program_A"
                    CurrentProgramIndexChanging = 0
                Case "Program_B"
                    CurrentProgramIndexChanging = 1
                Case "Program_C"
                    CurrentProgramIndexChanging = 2
                Case "Program_D"
                    CurrentProgramIndexChanging = 3
                Case "Program_E"
                    CurrentProgramIndexChanging = 4
                Case "Program_F"
                    CurrentProgramIndexChanging = 5
                Case "Cycle"
                    CurrentProgramIndexChanging = 6
                Case "Soak"
                    CurrentProgramIndexChanging = 7
            End Select

            ' Rows past the last station are SSG rows. Their runtimes sit in the ACCProgram's
            ' RuntimesSSGs at the row index minus the station count.
            stationIndexForSSG = _controller.StationList.Count

            Select Case ProgramIndexChanging
                Case "Program_A", "Program_B", "Program_C", "Program_D", "Program_E", "Program_F"

                    For i As Integer = 0 To SelectedCellArrayLastUsed.GetUpperBound(0)

                        CurrentRunTime = SelectedCellArrayLastUsed(i)
                        lstunitsbase = Controller.ProgramsList.Item(CurrentProgramIndexChanging)

                        If CurrentRunTime > (stationIndexForSSG - 1) Then

                            ' SSG durations are rounded with CInt. For example, 100 at scale 3
                            ' gives 33.33, stored as 33.
                            scaleFactor = CType(lstunitsbase, ACCProgram).RuntimesSSGs.Item(CurrentRunTime - stationIndexForSSG).GetRuntimeScaleFactor()
                            If MultipleCellsEditOperationFlag Then
                                endPos = MultipleCellsEditVal_PerStationIndex.Item(CurrentRunTime)
                                CType(lstunitsbase, ACCProgram).RuntimesSSGs.Item(CurrentRunTime - stationIndexForSSG).Duration = CInt(endPos / scaleFactor)

                            Else
                                ActionIndicator = True
                                CType(lstunitsbase, ACCProgram).RuntimesSSGs.Item(CurrentRunTime - stationIndexForSSG).Duration = CInt(Me.HistoryChange / scaleFactor)
                            End If

                        ElseIf TypeOf Controller Is BController Then

                            If Controller.ControllerType = IMMSEnums.ControllerType_e.ICC Then
                                Select Case ProgramIndexChanging

                                    ' ICC rule: A to C are written only while D is zero for that
                                    ' row. Rows that have a D time are skipped.
                                    Case "Program_A", "Program_B", "Program_C"
                                        If Controller.ProgramsList.Item(3).Runtimes(CurrentRunTime).Duration <> 0.0 Then
                                            Continue For
                                        Else
                                            scaleFactor = lstunitsbase.Runtimes.Item(CurrentRunTime).GetRuntimeScaleFactor()
                                            If MultipleCellsEditOperationFlag Then
                                                endPos = MultipleCellsEditVal_PerStationIndex.Item(CurrentRunTime)
                                                lstunitsbase.Runtimes.Item(CurrentRunTime).Duration = endPos / 60 / scaleFactor
                                            Else
                                                ActionIndicator = True
                                                lstunitsbase.Runtimes.Item(CurrentRunTime).Duration = Me.HistoryChange / 60 / scaleFactor
                                            End If
                                        End If

                                    ' Program D is written only when A, B and C are all zero for
                                    ' that row. This is the other half of the ICC rule.
                                    Case "Program_D"
                                        If Controller.ProgramsList.Item(0).Runtimes(CurrentRunTime).Duration = 0.0 AndAlso _
                                           Controller.ProgramsList.Item(1).Runtimes(CurrentRunTime).Duration = 0.0 AndAlso _
                                           Controller.ProgramsList.Item(2).Runtimes(CurrentRunTime).Duration = 0.0 Then

                                            scaleFactor = lstunitsbase.Runtimes.Item(CurrentRunTime).GetRuntimeScaleFactor()
                                            If MultipleCellsEditOperationFlag Then
                                                endPos = MultipleCellsEditVal_PerStationIndex.Item(CurrentRunTime)
                                                lstunitsbase.Runtimes.Item(CurrentRunTime).Duration = endPos / 60 / scaleFactor
                                            Else
                                                ActionIndicator = True
                                                lstunitsbase.Runtimes.Item(CurrentRunTime).Duration = Me.HistoryChange / 60 / scaleFactor
                                            End If
                                        End If
                                End Select
                            Else
                                ' On other BController types the value is in seconds and Duration
                                ' is in minutes, so 900 at scale 1 stores 15.
                                scaleFactor = lstunitsbase.Runtimes.Item(CurrentRunTime).GetRuntimeScaleFactor()
                                If MultipleCellsEditOperationFlag Then
                                    endPos = MultipleCellsEditVal_PerStationIndex.Item(CurrentRunTime)
                                    lstunitsbase.Runtimes.Item(CurrentRunTime).Duration = endPos / 60 / scaleFactor
                                Else
                                    ActionIndicator = True
                                    lstunitsbase.Runtimes.Item(CurrentRunTime).Duration = Me.HistoryChange / 60 / scaleFactor

                                End If
                            End If
                        Else
                            ' Controllers that are not BController store the value divided by the
                            ' scale factor only, so 900 at scale 1 stays 900.
                            scaleFactor = lstunitsbase.Runtimes.Item(CurrentRunTime).GetRuntimeScaleFactor()
                            If MultipleCellsEditOperationFlag Then
                                endPos = MultipleCellsEditVal_PerStationIndex.Item(CurrentRunTime)
                                lstunitsbase.Runtimes.Item(CurrentRunTime).Duration = endPos / scaleFactor
                            Else
                                ActionIndicator = True
                                lstunitsbase.Runtimes.Item(CurrentRunTime).Duration = Me.HistoryChange / scaleFactor
                            End If

                        End If

                    Next

                Case "Cycle", "Soak"
                    For i As Integer = 0 To SelectedCellArrayLastUsed.GetUpperBound(0)

                        CurrentRunTime = SelectedCellArrayLastUsed(i)

                        ' The device comes from StationDevices at the grid row index, not from the
                        ' row's Tag.
                        Me.sdCurrentlyEditing = Controller.StationDevices.Item(CurrentRunTime)
                        If Not Me.sdCurrentlyEditing Is Nothing Then

                            ' Cycle and soak are writable only in FENLAZO_MODE or when the
                            ' controller has no ET source. Other rows keep their values without
                            ' any message.
                            If Me.sdCurrentlyEditing.CycleSoadMode = SharedLib.CycleSoakMode.Manual Or _controller.ETSource Is Nothing Then

                                ' Index 6 writes CycleTime and 7 writes SoakTime, each as the raw
                                ' integer without scaling.
                                If CurrentProgramIndexChanging = 6 Then
                                    'This is the cycle
                                    If MultipleCellsEditOperationFlag Then
                                        endPos = MultipleCellsEditVal_PerStationIndex.Item(CurrentRunTime)
                                        Me.sdCurrentlyEditing.CycleTime = endPos
                                    Else
                                        ActionIndicator = True
                                        Me.sdCurrentlyEditing.CycleTime = CInt(HistoryChange)

                                    End If
                                ElseIf CurrentProgramIndexChanging = 7 Then
                                    If MultipleCellsEditOperationFlag Then
                                        endPos = MultipleCellsEditVal_PerStationIndex.Item(CurrentRunTime)
                                        Me.sdCurrentlyEditing.SoakTime = endPos
                                    Else
                                        ActionIndicator = True
                                        Me.sdCurrentlyEditing.SoakTime = CInt(HistoryChange)
                                    End If
                                End If
                            End If

                        End If

                    Next

            End Select

            ' Repopulates so the grid shows the stored values after scaling and rounding, such as
            ' the BController minute rounding.
            Populate()

        Catch ex As Exception
            ueh.HandleException(ex, True)
        Finally
            SelectedCellArrayLastUsed = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes one value to every selected cell. If a row collection is pending, the write goes to
    ''' those rows through UpdateDataForEditOperationNOnProgramGrid instead. Otherwise each cell's
    ''' text is set from CvtIntToTime, and SetCellValue updates the model for the device in the
    ''' row's Tag, at index LocalID minus 1.
    ''' </summary>
    Private Sub UpdateDataForPasteOperationNOnProgramGrid(ByVal newValue As String)
        Dim ugc As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim i As Integer
        Dim columnKey As String
        Dim sdx As IStationDevice

        Try
            If SelectedCellArrayLastUsed IsNot Nothing Then
                UpdateDataForEditOperationNOnProgramGrid()
                Exit Sub
            End If

            If grdStationEvents.ActiveCell Is Nothing Then
                Exit Sub
            End If

            If grdStationEvents.ActiveCell.Column.Key IsNot Nothing Then
                columnKey = grdStationEvents.ActiveCell.Column.Key

                Select Case columnKey

                    Case "Program_A", "Program_B", "Program_C", "Program_D", "Program_E", "Program_F"
                        For Each ugc In grdStationEvents.Selected.Cells

                            ' LightGray program cells, meaning ICC programs excluded by the A-to-C
                            ' versus D rule and SSG member rows, are skipped.
                            If ugc.Appearance.BackColor <> Color.LightGray Then
                                'Set selected cell value to the value in the spinner control
                                ugc.Value = _ctlMultipleCellsEdit.CvtIntToTime(CInt(newValue))

                                sdx = CType(ugc.Row.Tag, IStationDevice)
                                If sdx IsNot Nothing Then
                                    i = sdx.LocalID - 1
                                    SetCellValue(sdx, i, columnKey, newValue)
                                End If
                            End If
                        Next

                    Case "Cycle", "Soak"
                        For Each ugc In grdStationEvents.Selected.Cells

                            sdx = CType(ugc.Row.Tag, IStationDevice)
                            If sdx IsNot Nothing Then
                                If TypeOf sdx Is Station Then
                                    ' Cycle and Soak follow the same Manual-or-no-ET-source rule
                                    ' for stations and for SSGs. Cells failing the rule keep their
                                    ' value, and no message is shown.
                                    If CType(sdx, Station).CycleSoadMode = SharedLib.CycleSoakMode.Manual Or _controller.ETSource Is Nothing Then
                                        ugc.Value = _ctlMultiCycleSoakEdit.CvtIntToTime(CInt(newValue))
                                        i = sdx.LocalID - 1
                                        SetCellValue(sdx, i, columnKey, newValue)
                                    End If
                                ElseIf TypeOf sdx Is SSG AndAlso (CType(sdx, SSG).CycleSoadMode = SharedLib.CycleSoakMode.Manual Or _controller.ETSource Is Nothing) Then
                                    ugc.Value = _ctlMultiCycleSoakEdit.CvtIntToTime(CInt(newValue))
                                    i = sdx.LocalID - 1
                                    SetCellValue(sdx, i, columnKey, newValue)
                                End If
                            End If
                        Next

                End Select
            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one value for one device into the model. prgNo selects program 0 to 5, Cycle (6) or
    ''' Soak (7), and idx is the device's runtime index. Stations belonging to an SSG in UNIT_TYPE
    ''' mode are skipped. On BController runtimes get value/60/scale, so "1800" at scale 1 gives 30.
    ''' Elsewhere, stations get value/scale, and SSGs get CInt(value/scale) in RuntimesSSGs at
    ''' LocalID minus 1.
    ''' </summary>
    Private Sub SetCellValue(ByVal sd As IStationDevice, ByVal idx As Integer, ByVal prgNo As String, ByVal val As String)
        Dim pr As ProgramBase
        Dim cellIndex As Integer
        Dim scaleFactor As Double
        Try
            Select Case prgNo
                Case "Program_A"
                    cellIndex = 0
                Case "Program_B"
                    cellIndex = 1
                Case "Program_C"
                    cellIndex = 2
                Case "Program_D"
                    cellIndex = 3
                Case "Program_E"
                    cellIndex = 4
                Case "Program_F"
                    cellIndex = 5
                Case "Cycle"
                    cellIndex = 6
                Case "Soak"
                    cellIndex = 7
            End Select

            If (Not Controller Is Nothing) Then
                Me.sdCurrentlyEditing = sd
                If Me.sdCurrentlyEditing Is Nothing Then Exit Sub
                If (TypeOf Me.sdCurrentlyEditing Is Station) AndAlso
                   (Controller.ControllerMode = ControllerMode_e.UNIT_TYPE) AndAlso
                   (Me.sdCurrentlyEditing.SSGID <> -1) Then
                    Exit Sub
                End If

                If (TypeOf Me.Controller Is BController) Then
                    If (cellIndex < 6) Then

                        pr = Controller.ProgramsList.Item(cellIndex)
                        scaleFactor = pr.Runtimes.Item(idx).GetRuntimeScaleFactor()
                        pr.Runtimes.Item(idx).Duration = CDbl(val) / 60 / scaleFactor

                    ElseIf (cellIndex = 6) Then
                        Me.sdCurrentlyEditing.CycleTime = CInt(val)
                    ElseIf (cellIndex = 7) Then
                        Me.sdCurrentlyEditing.SoakTime = CInt(val)
                    End If
                Else

                    If (cellIndex < 6) Then

                        pr = Controller.ProgramsList.Item(cellIndex)

                        If TypeOf Me.sdCurrentlyEditing Is Station Then
                            scaleFactor = pr.Runtimes.Item(idx).GetRuntimeScaleFactor()
                            pr.Runtimes.Item(idx).Duration = CDbl(val) / scaleFactor
                        ElseIf TypeOf Me.sdCurrentlyEditing Is SSG Then
                            Try
                                scaleFactor = CType(pr, ACCProgram).RuntimesSSGs.Item(Me.sdCurrentlyEditing.LocalID - 1).GetRuntimeScaleFactor()
                                CType(pr, ACCProgram).RuntimesSSGs.Item(Me.sdCurrentlyEditing.LocalID - 1).Duration = CInt(CDbl(val) / scaleFactor)
                            Catch ex As Exception

                            End Try
                        End If
                        'Cycle and soak times are stored on the station or SSG being edited
                    ElseIf (cellIndex = 6) Then
                        ' Cycle and soak are stored on the device unchanged, in the same integer
                        ' form the editor produced.
                        Me.sdCurrentlyEditing.CycleTime = CInt(val)
                    ElseIf (cellIndex = 7) Then
                        Me.sdCurrentlyEditing.SoakTime = CInt(val)
                    End If
                End If
            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Utility Functions Condtional "

    ''' <summary>
    ''' Maps Program_A to Program_F to 1 to 6, the numbering used by ProgramIndex. Any other key
    ''' leaves the default result of 0.
    ''' </summary>
    Private Function sdLastDoubleClicked_PrgNo(ByVal k As String) As Integer

        Try
            Select Case k
                Case "Program_A"
                    sdLastDoubleClicked_PrgNo = 1
                Case "Program_B"
                    sdLastDoubleClicked_PrgNo = 2
                Case "Program_C"
                    sdLastDoubleClicked_PrgNo = 3
                Case "Program_D"
                    sdLastDoubleClicked_PrgNo = 4
                Case "Program_E"
                    sdLastDoubleClicked_PrgNo = 5
                Case "Program_F"
                    sdLastDoubleClicked_PrgNo = 6
            End Select
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Changes no buttons. It returns the IsETProgram flag of the program behind the active cell's
    ''' column. Cycle and Soak return False, and no active cell or no controller also gives False.
    ''' </summary>
    Private Function EnableOrDisableETButtons() As Boolean
        Dim progIndex As Integer
        Dim colKey As String
        Try
            If grdStationEvents.ActiveCell Is Nothing Then
                Exit Function
            End If
            colKey = grdStationEvents.ActiveCell.Column.Key
            progIndex = 0

            Select Case colKey
                Case "Program_A"
                    progIndex = 0
                Case "Program_B"
                    progIndex = 1
                Case "Program_C"
                    progIndex = 2
                Case "Program_D"
                    progIndex = 3
                Case "Program_E"
                    progIndex = 4
                Case "Program_F"
                    progIndex = 5
                Case "Cycle"
                    progIndex = 6
                Case "Soak"
                    progIndex = 7

            End Select

            If Not _controller Is Nothing Then
                If progIndex <= 5 Then
                    Return _controller.ProgramsList.Item(progIndex).IsETProgram
                End If
                Return False
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Builds a zeroed display item for one station or SSG. SRC and PROC items have Program_A to
    ''' Program_C, and ICC adds Program_D, Cycle and Soak; other BController types return Nothing.
    ''' Controllers that are not BController get the six-program ACC item. Cycle and soak are
    ''' minutes shown as h:mm, so 75 gives 1:15 and 5 gives 0:05.
    ''' </summary>
    Private Function GetRuntimeDataItemSRCBasedOnSharedStation(ByVal selectedstation As ControllerEmulation.IStationDeviceIMMS,
                                                               ByVal ctlr As ControllerBase) As BasicRuntimeEventItem

        Try
            If TypeOf ctlr Is BController Then

                Select Case ctlr.ControllerType()
                    Case IMMSEnums.ControllerType_e.SRC
                        Dim pgitsrc As New SRCRuntimeEventTime
                        pgitsrc.StationID = selectedstation.StationID
                        pgitsrc.Station_Name = selectedstation.NumberAndName
                        pgitsrc.Safe_Name = selectedstation.SafeName
                        pgitsrc.Program_A = TimeSpan.Parse("0").ToString
                        pgitsrc.Program_B = TimeSpan.Parse("0").ToString
                        pgitsrc.Program_C = TimeSpan.Parse("0").ToString
                        Return pgitsrc

                    Case IMMSEnums.ControllerType_e.PROC
                        Dim pgitpro As New ProCRuntimeEventItem
                        pgitpro.StationID = selectedstation.StationID
                        pgitpro.Station_Name = selectedstation.NumberAndName
                        pgitpro.Safe_Name = selectedstation.SafeName
                        pgitpro.Program_A = TimeSpan.Parse("0").ToString
                        pgitpro.Program_B = TimeSpan.Parse("0").ToString
                        pgitpro.Program_C = TimeSpan.Parse("0").ToString
                        Return pgitpro

                    Case IMMSEnums.ControllerType_e.ICC
                        Dim pgiticc As New ICCRuntimeEventItem
                        pgiticc.StationID = selectedstation.StationID
                        pgiticc.Station_Name = selectedstation.NumberAndName
                        pgiticc.Safe_Name = selectedstation.SafeName
                        pgiticc.Program_A = TimeSpan.Parse("0").ToString
                        pgiticc.Program_B = TimeSpan.Parse("0").ToString
                        pgiticc.Program_C = TimeSpan.Parse("0").ToString
                        pgiticc.Program_D = TimeSpan.Parse("0").ToString
                        Dim c As TimeSpan = TimeSpan.FromMinutes(selectedstation.CycleTime)
                        Dim s As TimeSpan = TimeSpan.FromMinutes(selectedstation.SoakTime)
                        pgiticc.Cycle = String.Format("{0:0}:{1:0#}", c.Hours, c.Minutes)
                        pgiticc.Soak = String.Format("{0:0}:{1:0#}", s.Hours, s.Minutes)

                        Return pgiticc

                    Case Else
                        Exit Function

                End Select

            End If
            Dim pgit As New ACCRuntimeEventItem

            pgit.StationID = selectedstation.StationID

            pgit.Station_Name = selectedstation.NumberAndName
            pgit.Safe_Name = selectedstation.SafeName
            pgit.Program_A = TimeSpan.Parse("0").ToString
            pgit.Program_B = TimeSpan.Parse("0").ToString
            pgit.Program_C = TimeSpan.Parse("0").ToString
            pgit.Program_D = TimeSpan.Parse("0").ToString
            pgit.Program_E = TimeSpan.Parse("0").ToString
            pgit.Program_F = TimeSpan.Parse("0").ToString

            Dim cy As TimeSpan = TimeSpan.FromMinutes(selectedstation.CycleTime)
            Dim so As TimeSpan = TimeSpan.FromMinutes(selectedstation.SoakTime)
            pgit.Cycle = String.Format("{0:0}:{1:0#}", cy.Hours, cy.Minutes)
            pgit.Soak = String.Format("{0:0}:{1:0#}", so.Hours, so.Minutes)
            Return pgit

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns the localised caption for a program column key, and Nothing for any other key.
    ''' </summary>
    Private Function GetProgramCaption(ByVal columnKey As String) As String
        Select Case columnKey
            Case "Program_A"
                Return I18n.GetString("SYNC_PROGRAM_698")
            Case "Program_B"
                Return I18n.GetString("SYNC_PROGRAM_699")
            Case "Program_C"
                Return I18n.GetString("SYNC_PROGRAM_700")
            Case "Program_D"
                Return I18n.GetString("SYNC_PROGRAM_701")
            Case "Program_E"
                Return I18n.GetString("SYNC_PROGRAM_702")
            Case "Program_F"
                Return I18n.GetString("SYNC_PROGRAM_703")
        End Select
    End Function
#End Region

#Region " Grid Population, Caption, Properties, Edits "

    ''' <summary>
    ''' Rebuilds the grid from the controller. It moves to the UI thread when called from another
    ''' thread, hides the editors and clears the data source. When the controller asks for it, it
    ''' refreshes ET-derived cycle, soak and program values once. It then builds a string DataTable
    ''' with one row per station and then per SSG, binds it, tags each row with its device and
    ''' reapplies row appearance.
    ''' </summary>
    Public Sub Populate()

        Dim i As Integer
        Dim ssgIndex As Integer
        Dim stationCount As Integer
        Dim stnDev As ControllerEmulation.IStationDevice
        Dim rtmFound As RuntimeBase

        Dim ProgBase As ProgramBase

        Dim rtminutes As Double
        Dim rtseconds As Integer
        'Added for the time conversion value
        Dim rtspan As TimeSpan

        Dim progIsDisabled As Boolean

        Try
            ' Controller events can arrive on another thread. Invoke reruns this method on the
            ' thread that owns the control, and the original call then returns.
            If Me.InvokeRequired Then
                Me.Invoke(New PopulateDelegate(AddressOf Populate))
                Exit Sub
            End If
            Me.setupstategridtimeedit()
            Me.grdStationEvents.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect

            If _controller Is Nothing Then
                Me.grdStationEvents.DataSource = Nothing
                Exit Sub
            End If

            If _controller.ControllerType = IMMSEnums.ControllerType_e.NONE Then
                Me.grdStationEvents.DataSource = Nothing
                Exit Sub
            Else
                Me.grdStationEvents.DataSource = Nothing
                If Me.Controller.ETSource IsNot Nothing Then
                    If mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled Then
                        ' RefreshRuntimesCycleAndSoaks makes this ET update run once, since it is
                        ' cleared afterwards. ACCControllerRetrieved controllers keep their
                        ' values.
                        If Me.Controller.RefreshRuntimesCycleAndSoaks Then

                            If Not TypeOf Me.Controller Is ACCControllerRetrieved Then

                                ControllerBase.UpdateControllerCycleAndSoakForET(Me.Controller)
                                ControllerBase.UpdateControllerProgramsForET(Me.Controller)
                            End If

                            Me.Controller.RefreshRuntimesCycleAndSoaks = False

                        End If
                    End If
                End If

            End If

            ' In UNIT_TYPE mode the row count is StationDevices.Count, which covers the SSG rows
            ' after the stations; in other modes only StationList rows are built.
            If _controller.ControllerMode = ControllerMode_e.UNIT_TYPE Then
                stationCount = _controller.StationDevices.Count
                Me.stationDeviceCount = _controller.StationDevices.Count
            Else
                stationCount = _controller.StationList.Count
                Me.stationIndexForSSG = _controller.StationList.Count
            End If

            Me.stationIndexForSSG = _controller.StationList.Count

            Dim dt As New System.Data.DataTable("Runtimes")
            Dim dc As DataColumn
            With dt
                dc = New DataColumn("Station_Name", GetType(System.String))
                dc.Caption = I18n.GetString("CTLR_STATION_2200")
                dt.Columns.Add(dc)

                dc = New DataColumn("Program_A", GetType(System.String))
                dc.Caption = I18n.GetString("IMMS_PROGRAM_1979")
                dt.Columns.Add(dc)

                dc = New DataColumn("Program_B", GetType(System.String))
                dc.Caption = I18n.GetString("IMMS_PROGRAM_1980")
                dt.Columns.Add(dc)

                dc = New DataColumn("Program_C", GetType(System.String))
                dc.Caption = I18n.GetString("IMMS_PROGRAM_1981")
                dt.Columns.Add(dc)

                ' Column sets: every controller has the name and A to C. ICC adds D, Cycle and
                ' Soak, and ACC and ACCDecoder add D to F, Cycle and Soak. Other BController types
                ' stop at C.
                If TypeOf Controller Is BController Then
                    If Controller.ControllerType() = IMMSEnums.ControllerType_e.ICC Then
                        dc = New DataColumn("Program_D", GetType(System.String))
                        dc.Caption = I18n.GetString("IMMS_PROGRAM_1982")
                        dt.Columns.Add(dc)

                        dc = New DataColumn("Cycle", GetType(System.String))
                        dc.Caption = I18n.GetString("CTLE_CYCLE_2090")
                        dt.Columns.Add(dc)

                        dc = New DataColumn("Soak", GetType(System.String))
                        dc.Caption = I18n.GetString("CTLE_SOAK_2091")
                        dt.Columns.Add(dc)
                    End If
                ElseIf Controller.ControllerType() = IMMSEnums.ControllerType_e.ACC OrElse Controller.ControllerType() = IMMSEnums.ControllerType_e.ACCDecoder Then
                    dc = New DataColumn("Program_D", GetType(System.String))
                    dc.Caption = I18n.GetString("IMMS_PROGRAM_1982")
                    dt.Columns.Add(dc)

                    dc = New DataColumn("Program_E", GetType(System.String))
                    dc.Caption = I18n.GetString("IMMS_PROGRAM_1983")
                    dt.Columns.Add(dc)

                    dc = New DataColumn("Program_F", GetType(System.String))
                    dc.Caption = I18n.GetString("IMMS_PROGRAM_1984")
                    dt.Columns.Add(dc)

                    dc = New DataColumn("Cycle", GetType(System.String))
                    dc.Caption = I18n.GetString("CTLE_CYCLE_2090")
                    dt.Columns.Add(dc)

                    dc = New DataColumn("Soak", GetType(System.String))
                    dc.Caption = I18n.GetString("CTLE_SOAK_2091")
                    dt.Columns.Add(dc)
                End If

            End With

            For Each ProgBase In _controller.ProgramsList
                dt.Columns(ProgBase.ProgramIndex).Caption = dt.Columns(ProgBase.ProgramIndex).Caption
            Next

            Dim dr As System.Data.DataRow
            For i = 0 To stationCount - 1

                progIsDisabled = False

                dr = dt.NewRow()
                'grab the runtimes for each unit
                Try

                    ' Rows past StationList come from the ACCController's SSGList. progIsDisabled
                    ' makes the runtime loop read RuntimesSSGs instead of Runtimes. The
                    ' surrounding Try leaves stnDev Nothing on any failure, and a Nothing device
                    ' adds no row.
                    If i + 1 <= _controller.StationList.Count Then

                        stnDev = _controller.StationList.Item(i)
                    Else
                        If TypeOf _controller Is ACCController Then

                            stnDev = CType(_controller, ACCController).SSGList(i - _controller.StationList.Count)
                            progIsDisabled = True

                        End If

                    End If

                Catch ex As Exception

                End Try

                If Not (stnDev Is Nothing) Then

                    Dim ritd As BasicRuntimeEventItem = GetRuntimeDataItemSRCBasedOnSharedStation(CType(stnDev, ControllerEmulation.IStationDeviceIMMS), Controller)

                    dr("Station_Name") = ritd.Station_Name

                    ' Program cells start at zero in the controller's format: h:mm:ss for ACC
                    ' items and h:mm for ICC items. The loop below overwrites them with the
                    ' runtimes.
                    If (TypeOf ritd Is ACCRuntimeEventItem) Then
                        dr("Program_A") = "0:00:00"
                        dr("Program_B") = "0:00:00"
                        dr("Program_C") = "0:00:00"
                        dr("Program_D") = "0:00:00"
                        dr("Program_E") = "0:00:00"
                        dr("Program_F") = "0:00:00"
                        dr("Cycle") = CType(ritd, ACCRuntimeEventItem).Cycle
                        dr("Soak") = CType(ritd, ACCRuntimeEventItem).Soak

                    ElseIf (TypeOf ritd Is ICCRuntimeEventItem) Then
                        dr("Program_A") = "0:00"
                        dr("Program_B") = "0:00"
                        dr("Program_C") = "0:00"
                        dr("Program_D") = "0:00"
                        dr("Cycle") = CType(ritd, ICCRuntimeEventItem).Cycle
                        dr("Soak") = CType(ritd, ICCRuntimeEventItem).Soak

                    End If

                    For Each pg As ProgramBase In _controller.ProgramsList
                        If progIsDisabled Then
                            rtmFound = CType(pg, ACCProgram).RuntimesSSGs(i - _controller.StationList.Count)

                        Else
                            rtmFound = pg.Runtimes.Item(i)
                        End If

                        If i + 1 <= stationCount Then
                            ' Duration times the scale factor is minutes on BController and
                            ' seconds elsewhere. The factor of 60 brings both to seconds before
                            ' ValidateTimeInt.
                            rtminutes = (rtmFound.Duration * rtmFound.GetRuntimeScaleFactor()) * IIf(TypeOf Controller Is BController, 60, 1)
                            rtseconds = ValidateTimeInt(Controller, pg.ProgramIndex - 1, rtminutes)
                            'Converted to TimeSpan value for displaying in the station and Runtimes module
                            rtminutes = rtseconds

                            Try

                                Dim rtstr As String = "0"
                                If (TypeOf Controller Is BController) Then

                                    ' BController cells show h:mm, with seconds rounded to the
                                    ' nearest minute. For example, 150 seconds is 2:30, which
                                    ' becomes 3 minutes and shows as 0:03, while 89 seconds shows
                                    ' as 0:01.
                                    rtspan = TimeSpan.FromSeconds(rtminutes)
                                    Dim SecondToMinConversion As Integer

                                    ' 30 seconds or more are rounded up to the next minute
                                    If rtspan.Seconds < 30 Then

                                        SecondToMinConversion = 0
                                    Else
                                        SecondToMinConversion = 1
                                    End If

                                    rtspan = rtspan.Add(TimeSpan.FromMinutes(SecondToMinConversion))
                                    rtstr = String.Format("{0:0}:{1:0#}", rtspan.Hours, rtspan.Minutes)
                                Else
                                    ' Other controllers show h:mm:ss, so 3725 seconds shows as
                                    ' 1:02:05.
                                    rtspan = TimeSpan.FromSeconds(rtminutes)
                                    rtstr = String.Format("{0:0}:{1:0#}:{2:0#}", rtspan.Hours, rtspan.Minutes, rtspan.Seconds)
                                End If

                                ' ProgramIndex is 1-based, so 1 fills Program_A, and an index
                                ' outside 1 to 6 fills nothing.
                                Select Case pg.ProgramIndex

                                    Case 1
                                        dr("Program_A") = rtstr
                                    Case 2
                                        dr("Program_B") = rtstr
                                    Case 3
                                        dr("Program_C") = rtstr
                                    Case 4
                                        dr("Program_D") = rtstr
                                    Case 5
                                        dr("Program_E") = rtstr
                                    Case 6
                                        dr("Program_F") = rtstr

                                End Select
                            Catch ex As Exception
                            End Try

                        End If

                    Next
                    dt.Rows.Add(dr)

                End If
                stnDev = Nothing
            Next
            Me.grdStationEvents.DataSource = dt
            i = 0

            Dim r As Infragistics.Win.UltraWinGrid.UltraGridRow
            ' Rows are tagged in the order they were added: stations first, then SSGList in order.
            ' Editing and styling read the row's device from this Tag.
            For Each r In Me.grdStationEvents.Rows

                ' Assign the station or SSG as the tag property of the row
                If i <= Controller.StationList.Count - 1 Then

                    r.Tag = Controller.StationList.Item(i)
                Else

                    r.Tag = CType(Controller, ACCController).SSGList(ssgIndex)
                    ssgIndex = ssgIndex + 1
                End If

                i = i + 1
            Next

            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sets row colour and visibility. In UNIT_TYPE mode, SSG rows are LightBlue and hidden when
    ''' the SSG's Count is 0. Stations belonging to an SSG (SSGID not -1) are LightGray and hidden,
    ''' and other stations are White and shown. In other modes, rows past StationList are hidden.
    ''' Paste skips hidden rows and leaves them out of its visible-row count.
    ''' </summary>
    Public Sub UpdateRuntimeGridAppearance()
        Dim rtm As RuntimeBase
        Dim iProg As Integer
        Dim prog As ProgramBase
        Dim iRow As Short
        Dim dt As System.Data.DataTable

        Try
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateRuntimeGridAppearanceDelegate(AddressOf UpdateRuntimeGridAppearance))
                Exit Sub
            End If

            If Controller Is Nothing Then Exit Sub

            If grdStationEvents.DataSource Is Nothing Then Exit Sub

            dt = CType(grdStationEvents.DataSource, System.Data.DataTable)

            If Controller.ControllerMode = ControllerMode_e.UNIT_TYPE Then
                For iProg = 0 To Controller.ProgramsList.Count - 1
                    prog = Controller.ProgramsList.Item(iProg)
                    For iRow = 0 To dt.Rows.Count - 1
                        Try
                            If iRow + 1 > Controller.StationList.Count Then
                                If TypeOf Controller Is ACCController Then
                                    rtm = CType(prog, ACCProgram).RuntimesSSGs(iRow - Controller.StationList.Count)
                                Else
                                    rtm = prog.Runtimes(iRow)
                                End If
                            Else
                                rtm = prog.Runtimes(iRow)
                            End If
                        Catch ex As Exception
                        End Try

                        If rtm IsNot Nothing Then
                            If TypeOf rtm.StationDevice Is SSG Then
                                grdStationEvents.Rows(iRow).Appearance.BackColor = Color.LightBlue
                                If CType(rtm.StationDevice, SSG).Count = 0 Then
                                    grdStationEvents.Rows(iRow).Hidden = True
                                Else
                                    grdStationEvents.Rows(iRow).Hidden = False
                                End If
                            ElseIf rtm.StationDevice.SSGID <> -1 Then
                                grdStationEvents.Rows(iRow).Appearance.BackColor = Color.LightGray
                                grdStationEvents.Rows(iRow).Hidden = True
                            Else
                                grdStationEvents.Rows(iRow).Appearance.BackColor = Color.White
                                grdStationEvents.Rows(iRow).Hidden = False
                            End If
                        End If
                    Next
                Next
            Else
                For iProg = 0 To Controller.ProgramsList.Count - 1
                    prog = Controller.ProgramsList.Item(iProg)
                    For iRow = 0 To dt.Rows.Count - 1
                        If iRow + 1 > Controller.StationList.Count Then
                            grdStationEvents.Rows(iRow).Hidden = True
                        Else
                            grdStationEvents.Rows(iRow).Hidden = False
                            grdStationEvents.Rows(iRow).Appearance.BackColor = Color.White
                            rtm = prog.Runtimes(iRow)
                        End If
                    Next
                Next
            End If

            ' RefreshDisplay repaints the rows without rebinding the data.
            grdStationEvents.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.RefreshDisplay)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Styles every cell of one row from its value and the row's device. Non-zero cells are bold.
    ''' Non-zero Cycle and Soak cells are LemonChiffon; other cells are LightBlue on SSG rows,
    ''' LightGray on SSG members and White otherwise. With ET on, a program cell turns LightGreen
    ''' when its program is ET and matches the device's ProgramIndex. On ICC, the row's program
    ''' times then gray out either A to C or D.
    ''' </summary>
    Private Sub UpdateRowCellStyle(ByVal rowIndex As Integer)
        Dim ETColor As Color = Color.LightGreen
        Dim bABCProgram As Boolean
        Dim bICCController As Boolean
        Dim bOtherProgramSet As Boolean
        Dim bABCProgramSet As Boolean
        Dim bIsProgramColumn As Boolean
        Dim sd As IStationDevice
        Dim ugc As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim progNo As Integer
        Dim keyParts() As String
        Dim columnKey As String
        Dim cellTime As TimeSpan
        Dim etProgNo As Integer
        Dim pg As ProgramBase

        Try
            If Controller IsNot Nothing AndAlso TypeOf Controller Is BController AndAlso Controller.ControllerType = IMMSEnums.ControllerType_e.ICC Then
                bICCController = True
            End If

            For Each ugc In grdStationEvents.Rows(rowIndex).Cells
                If ugc.Column.Key <> "Station_Name" Then
                    Try
                        If ugc.Value IsNot Nothing Then
                            columnKey = ugc.Column.Key
                            progNo = -1
                            ' Cell text must parse as a TimeSpan, which both h:mm and h:mm:ss do.
                            ' A parse failure is reported, and that cell is left unstyled.
                            cellTime = TimeSpan.Parse(CStr(ugc.Value))

                            If columnKey Like "Program*" Then
                                keyParts = Split(columnKey, "_")
                                ' The program letter gives its number: "Program_C" has 'C', code
                                ' 67, and 67 minus 64 gives 3.
                                progNo = Asc(keyParts(1).ToUpper()) - 64
                                If progNo = 1 Or progNo = 2 Or progNo = 3 Then
                                    bABCProgram = True
                                Else
                                    bABCProgram = False
                                End If
                                bIsProgramColumn = True
                            Else
                                bIsProgramColumn = False
                            End If

                            ' bOtherProgramSet is raised only when no A-to-C time has been met
                            ' earlier in the cell loop. A row with times in both groups therefore
                            ' takes the A-to-C branch below.
                            If cellTime.TotalSeconds <> 0 Then
                                If bABCProgram Then
                                    If bIsProgramColumn Then
                                        bABCProgramSet = True
                                    End If
                                ElseIf bIsProgramColumn AndAlso Not bABCProgramSet Then
                                    bOtherProgramSet = True
                                End If

                                ugc.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True

                                If ugc.Column.Key = "Cycle" Or ugc.Column.Key = "Soak" Then
                                    ugc.Appearance.BackColor = Color.White
                                    ugc.Appearance.BackColor = Color.LemonChiffon
                                ElseIf rowIndex + 1 > Controller.StationList.Count Then
                                    ugc.Appearance.BackColor = Color.LightBlue
                                Else
                                    sd = CType(grdStationEvents.Rows(rowIndex).Tag, IStationDevice)
                                    If sd IsNot Nothing Then
                                        If Controller.ControllerMode = ControllerMode_e.UNIT_TYPE Then
                                            If sd.SSGID <> -1 Then
                                                ugc.Appearance.BackColor = Color.LightGray
                                            Else
                                                ugc.Appearance.BackColor = Color.White
                                            End If
                                        Else
                                            ugc.Appearance.BackColor = Color.White
                                        End If
                                    End If
                                End If
                            Else
                                ugc.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False

                                ' Zero cells are White on any controller that is not an
                                ' ACCController. ACC rows follow the same SSG and member colouring
                                ' as non-zero cells.
                                If Not TypeOf Controller Is ACCController Then
                                    ugc.Appearance.BackColor = Color.White
                                ElseIf rowIndex + 1 > Controller.StationList.Count Then
                                    ugc.Appearance.BackColor = Color.LightBlue
                                Else
                                    sd = CType(grdStationEvents.Rows(rowIndex).Tag, IStationDevice)
                                    If sd IsNot Nothing Then
                                        If Controller.ControllerMode = ControllerMode_e.UNIT_TYPE Then
                                            If sd.SSGID <> -1 Then
                                                ugc.Appearance.BackColor = Color.LightGray
                                            Else
                                                ugc.Appearance.BackColor = Color.White
                                            End If
                                        Else
                                            ugc.Appearance.BackColor = Color.White
                                        End If
                                    End If
                                End If
                            End If

                            'Mark the program cells that are run by ET
                            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled AndAlso columnKey Like "Program*" Then
                                etProgNo = sdLastDoubleClicked_PrgNo(columnKey)
                                sd = CType(grdStationEvents.Rows(rowIndex).Tag, IStationDevice)
                                If sd IsNot Nothing Then
                                    If TypeOf sd Is Station Then
                                        If CType(sd, Station).Controller IsNot Nothing Then
                                            For Each pg In CType(sd, Station).Controller.ProgramsList
                                                If pg.IsETProgram AndAlso pg.ProgramIndex = etProgNo AndAlso CType(sd, Station).ProgramIndex = pg.ProgramIndex Then
                                                    ugc.Appearance.BackColor = ETColor
                                                End If
                                            Next
                                        End If
                                    ElseIf CType(sd, SSG).Controller IsNot Nothing Then
                                        For Each pg In CType(CType(sd, SSG).Controller, ControllerBase).ProgramsList
                                            If pg.IsETProgram AndAlso pg.ProgramIndex = etProgNo AndAlso CType(sd, SSG).ProgramIndex = pg.ProgramIndex Then
                                                ugc.Appearance.BackColor = ETColor
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                    End Try
                Else
                    ' The Station_Name cell takes the row's colour: LightBlue on SSG rows,
                    ' LightGray on SSG members in UNIT_TYPE mode, and White otherwise.
                    If rowIndex + 1 > Controller.StationList.Count Then
                        ugc.Appearance.BackColor = Color.LightBlue
                    Else
                        sd = CType(grdStationEvents.Rows(rowIndex).Tag, IStationDevice)
                        If sd IsNot Nothing Then
                            If Controller.ControllerMode = ControllerMode_e.UNIT_TYPE Then
                                If sd.SSGID <> -1 Then
                                    ugc.Appearance.BackColor = Color.LightGray
                                Else
                                    ugc.Appearance.BackColor = Color.White
                                End If
                            Else
                                ugc.Appearance.BackColor = Color.White
                            End If
                        End If
                    End If
                End If
            Next

            ' On ICC a row uses either A to C or D. A time in D grays A to C, and a time in any
            ' of A to C grays D; green ET cells keep their colour.
            ' UpdateDataForEditOperationNOnProgramGrid applies the same rule to the model.
            If bOtherProgramSet AndAlso bICCController Then
                grdStationEvents.Rows(rowIndex).Cells("Program_A").Appearance.BackColor = Color.LightGray
                grdStationEvents.Rows(rowIndex).Cells("Program_B").Appearance.BackColor = Color.LightGray
                grdStationEvents.Rows(rowIndex).Cells("Program_C").Appearance.BackColor = Color.LightGray
                If grdStationEvents.Rows(rowIndex).Cells("Program_D").Appearance.BackColor <> ETColor Then
                    grdStationEvents.Rows(rowIndex).Cells("Program_D").Appearance.BackColor = Color.White
                End If
            ElseIf bABCProgramSet Then
                If bICCController Then
                    If grdStationEvents.Rows(rowIndex).Cells("Program_A").Appearance.BackColor <> ETColor Then
                        grdStationEvents.Rows(rowIndex).Cells("Program_A").Appearance.BackColor = Color.White
                    End If
                    If grdStationEvents.Rows(rowIndex).Cells("Program_B").Appearance.BackColor <> ETColor Then
                        grdStationEvents.Rows(rowIndex).Cells("Program_B").Appearance.BackColor = Color.White
                    End If
                    If grdStationEvents.Rows(rowIndex).Cells("Program_C").Appearance.BackColor <> ETColor Then
                        grdStationEvents.Rows(rowIndex).Cells("Program_C").Appearance.BackColor = Color.White
                    End If
                    grdStationEvents.Rows(rowIndex).Cells("Program_D").Appearance.BackColor = Color.LightGray
                End If
            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Handles the controller's RefreshGui. It acts only when the controller has an ET source and
    ''' the stations subscreen of the configuration screen is showing. With ET enabled, the ET
    ''' cycle, soak and program values are recomputed before Populate.
    ''' </summary>
    Private Sub RefreshDataDisplay() Handles _controller.RefreshGui
        Try
            If _controller.ETSource Is Nothing Then Exit Sub

            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationScreen = ApplicationScreen_e.CONFIGURATION_SCREEN Then

                If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = ApplicationSubScreen_e.STATIONS Then

                    If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled Then

                        ControllerBase.UpdateControllerCycleAndSoakForET(Me._controller)
                        ControllerBase.UpdateControllerProgramsForET(Me._controller)
                    End If

                    Me.Populate()

                End If

            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Restyles each row as the grid initialises it, which happens at binding and again when a
    ''' row's values change.
    ''' </summary>
    Private Sub UpdateCellApperace(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) _
                    Handles grdStationEvents.InitializeRow
        Try
            If _controller Is Nothing Then Exit Sub

            If grdStationEvents.DataSource Is Nothing Then Exit Sub

            UpdateRowCellStyle(e.Row.Index)

        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Vertical scrolling is cancelled while any overlay is showing. The overlays sit at fixed cell
    ''' rectangles and would no longer line up with their cells.
    ''' </summary>
    Private Sub grdStationEvents_BeforeRowRegionScroll(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowRegionScrollEventArgs) Handles grdStationEvents.BeforeRowRegionScroll
        Try
            If Me._ctlMultipleCellsEdit.Visible Or Me.ctlTimeEntry.Visible Or Me._ctlMultiCycleSoakEdit.Visible Or Me.ctlCycleSoak.Visible Then
                e.Cancel = True
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same rule to horizontal scrolling.
    ''' </summary>
    Private Sub grdStationEvents_BeforeColRegionScroll(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeColRegionScrollEventArgs) Handles grdStationEvents.BeforeColRegionScroll
        Try

            If Me._ctlMultipleCellsEdit.Visible Or Me.ctlTimeEntry.Visible Or Me._ctlMultiCycleSoakEdit.Visible Or Me.ctlCycleSoak.Visible Then
                e.Cancel = True
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the overlays before another row becomes active.
    ''' </summary>
    Private Sub grdStationEvents_BeforeRowDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdStationEvents.BeforeRowDeactivate
        Try

            setupstategridtimeedit()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the next cell when ctlTimeEntry asks for it; deactivation hides the overlay on the
    ''' way.
    ''' </summary>
    Private Sub ctlTimeEntry_NextCellAcross(ByVal sender As Object) Handles ctlTimeEntry.NextCellAcross
        Try
            grdStationEvents.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Moves one row down when ctlTimeEntry asks for it.
    ''' </summary>
    Private Sub ctlTimeEntry_NextCellDown(ByVal sender As Object) Handles ctlTimeEntry.NextCellDown
        Try
            grdStationEvents.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Once the grid is in edit mode, gives keyboard focus and a full text selection to the overlay
    ''' that matches the column.
    ''' </summary>
    Private Sub runtimefocusposition(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdStationEvents.AfterEnterEditMode
        If grdStationEvents.ActiveCell.Column.Key = "Cycle" Then
            ctlCycleSoak.Focus()
            ctlCycleSoak.Select()
            ctlCycleSoak.SelectAll()

        ElseIf grdStationEvents.ActiveCell.Column.Key = "Soak" Then
            ctlCycleSoak.Focus()
            ctlCycleSoak.Select()
            ctlCycleSoak.SelectAll()

        ElseIf grdStationEvents.ActiveCell.Column.Key Like "Program*" Then
            ctlTimeEntry.Focus()
            ctlTimeEntry.Select()
            ctlTimeEntry.SelectAll()

        End If
    End Sub

    ''' <summary>
    ''' Handles BeforeEnterEditMode and usually replaces the grid's editor with an overlay. It
    ''' places ctlTimeEntry or ctlCycleSoak over the cell, loads the cell's text and sets e.Cancel,
    ''' so the grid's own editor never opens. Edit mode is cancelled with no overlay for:
    ''' Station_Name; rows without a device; SSG member stations in UNIT_TYPE mode; runtimes that
    ''' fail ValidateRuntimeIsEditable; and Auto cycle/soak devices while an ET source exists.
    ''' </summary>
    Private Sub runtimedeselect(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdStationEvents.BeforeEnterEditMode
        Dim prgBase As ProgramBase
        Dim prgIndex As Integer
        Dim reu As Infragistics.Win.UIElement
        reu = (grdStationEvents.ActiveCell).GetUIElement
        Dim mainindx As Integer
        Dim rtIndex As Integer
        Dim columnkey As String

        Try

            If grdStationEvents.ActiveCell.Column.Key.ToLower() = "station_name" Then
                e.Cancel = True
                Exit Sub
            Else

                columnkey = grdStationEvents.ActiveCell.Column.Key

                Select Case columnkey
                    Case "Program_A"
                        prgIndex = 0
                    Case "Program_B"
                        prgIndex = 1
                    Case "Program_C"
                        prgIndex = 2
                    Case "Program_D"
                        prgIndex = 3
                    Case "Program_E"
                        prgIndex = 4
                    Case "Program_F"
                        prgIndex = 5
                    Case "Cycle"
                        prgIndex = 6
                    Case "Soak"
                        prgIndex = 7

                End Select

                rtIndex = grdStationEvents.ActiveCell.Row.Index

                Try
                    prgBase = Controller.ProgramsList.Item(prgIndex)
                Catch ex As Exception

                End Try

                Me.sdCurrentlyEditing = Nothing

                Me.sdCurrentlyEditing = CType(grdStationEvents.ActiveRow.Tag, IStationDevice)

                'Get the index of the selected station or SSG (numbered from 1)
                mainindx = Me.sdCurrentlyEditing.LocalID - 1

                If Me.sdCurrentlyEditing Is Nothing Then
                    e.Cancel = True
                    Exit Sub
                End If

                If (TypeOf Me.sdCurrentlyEditing Is Station) AndAlso
                        (Controller.ControllerMode = ControllerMode_e.UNIT_TYPE) AndAlso
                        (Me.sdCurrentlyEditing.SSGID <> -1) Then
                    e.Cancel = True
                    Exit Sub

                End If

                ' For program columns, the runtime comes from Runtimes, or from RuntimesSSGs for
                ' SSGs on an ACC controller in UNIT_TYPE mode. A missing program returns without
                ' cancelling edit mode.
                If prgIndex <= 5 Then

                    If prgBase Is Nothing Then

                        Exit Sub

                    Else

                        If Not Controller Is Nothing Then

                            If Not (TypeOf Controller Is ACCController) Then
                                rtCurrentlyEditing = prgBase.Runtimes.Item(mainindx)
                            Else

                                Try

                                    If Controller.ControllerMode = ControllerMode_e.UNIT_TYPE Then

                                        If TypeOf Me.sdCurrentlyEditing Is SSG Then
                                            rtCurrentlyEditing = CType(prgBase, ACCProgram).RuntimesSSGs.Item(mainindx)
                                        Else
                                            rtCurrentlyEditing = prgBase.Runtimes.Item(mainindx)
                                        End If

                                    Else
                                        rtCurrentlyEditing = prgBase.Runtimes.Item(mainindx)
                                    End If

                                Catch ex As Exception

                                End Try

                            End If

                            If rtCurrentlyEditing Is Nothing Then
                                e.Cancel = True
                                Exit Sub
                            Else

                                If ValidateRuntimeIsEditable(rtCurrentlyEditing) Then
                                    ctlTimeEntry.Runtime = rtCurrentlyEditing
                                Else
                                    e.Cancel = True
                                    Exit Sub
                                End If

                            End If
                        End If
                    End If

                    'Disable Runtimes for programs in A,B,C,D,E,F where ET=enabled
                    If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled Then
                        ' On an ET program with ET enabled, the method returns after the runtime
                        ' check, without placing the overlay and without cancelling.
                        If columnkey Like "Program*" Then
                            If prgBase.IsETProgram Then
                                Exit Sub
                            End If

                        End If
                    End If

                    ctlTimeEntry.Location = New Point(reu.RectInsideBorders.Left, reu.RectInsideBorders.Top)
                    ctlTimeEntry.Width = reu.RectInsideBorders.Width - 1
                    ctlTimeEntry.Height = reu.RectInsideBorders.Height
                    ctlTimeEntry.BringToFront()

                    ctlTimeEntry.Visible = True
                    ctlTimeEntry.Text = grdStationEvents.ActiveCell.Value

                    ctlTimeEntry.SelectAll()
                    ' Cancelling keeps the grid out of edit mode. The overlay does the editing,
                    ' and its Change event writes the value.
                    e.Cancel = True
                    Exit Sub

                Else

                    '  Cycle & Soak Disable Option.
                    Try
                        If TypeOf Me.sdCurrentlyEditing Is Station Then

                            If CType(Me.sdCurrentlyEditing, Station).CycleSoadMode = SharedLib.CycleSoakMode.Auto Then

                                If Not _controller.ETSource Is Nothing Then
                                    IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                                    e.Cancel = True
                                    Exit Sub
                                End If

                            End If

                        ElseIf TypeOf Me.sdCurrentlyEditing Is SSG Then

                            If CType(Me.sdCurrentlyEditing, SSG).CycleSoadMode = SharedLib.CycleSoakMode.Auto Then
                                If Not _controller.ETSource Is Nothing Then

                                    IMMSControlsSupport.ShowCycleSoakDisabledMessage()
                                    e.Cancel = True
                                    Exit Sub
                                End If

                            End If
                        End If

                        ' The cycle/soak editor's device comes from StationDevices at the grid row
                        ' index. Errors in this block are swallowed, and the editor still opens.
                        ctlCycleSoak.StationDevice = Controller.StationDevices.Item(rtIndex)

                        ctlCycleSoak.Location = New Point(reu.RectInsideBorders.Left, reu.RectInsideBorders.Top)
                        ctlCycleSoak.Width = reu.RectInsideBorders.Width - 1
                        ctlCycleSoak.Height = reu.RectInsideBorders.Height
                    Catch ex As Exception

                    End Try

                    ' Index 6 selects cycle editing; the only other index reaching here, 7,
                    ' selects soak.
                    If prgIndex = 6 Then

                        ctlCycleSoak.ControlType = ctlCycleSoakEditor.EditorType.Cycle
                    Else

                        ctlCycleSoak.ControlType = ctlCycleSoakEditor.EditorType.Soak
                    End If

                    ctlCycleSoak.BringToFront()
                    ctlCycleSoak.Visible = True
                    ctlCycleSoak.Text = grdStationEvents.ActiveCell.Value

                    ctlCycleSoak.SelectAll()

                    e.Cancel = True

                End If
            End If

        Catch ex As Exception
            ueh.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Hides the overlay for the column being left. For program columns, the cell takes
    ''' ctlTimeEntry's formatted runtime unless the column's program is ET. The emulator runs only
    ''' if ctlTimeEntry raised Edit during this edit.
    ''' </summary>
    Private Sub grdStationEvents_AfterExitEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdStationEvents.AfterExitEditMode
        Try
            If grdStationEvents.ActiveCell.Column.Key = "Cycle" Then
                Me.ctlCycleSoak.Visible = False

            ElseIf grdStationEvents.ActiveCell.Column.Key = "Soak" Then
                Me.ctlCycleSoak.Visible = False

            ElseIf grdStationEvents.ActiveCell.Column.Key Like "Program*" Then

                Me.ctlTimeEntry.Visible = False
                If Not EnableOrDisableETButtons() Then
                    grdStationEvents.ActiveCell.Value = Me.ctlTimeEntry.GetFormattedRuntime
                End If

                If ETSourceIsDisplaying Then
                    Me.Controller.RunEmulator(True)
                End If
                Me.ETSourceIsDisplaying = False

            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each change is shown at once, restyled (bold, ICC A-C/D graying) and run through the
    ''' emulator.
    ''' </summary>
    Private Sub ctlTimeEntry_Change(ByVal newValue As String) Handles ctlTimeEntry.Change
        Try

            If grdStationEvents.ActiveCell Is Nothing Then
                Exit Sub

            End If

            ' Only program columns are handled here; ctlCycleSoak's own Change handler covers
            ' Cycle and Soak.
            If grdStationEvents.ActiveCell.Column.Key Like "Program*" Then

                grdStationEvents.ActiveCell.Value = ctlTimeEntry.GetFormattedRuntime
                Dim irow As Integer = grdStationEvents.ActiveRow.Index

                UpdateRowCellStyle(irow)
                Controller.RunEmulator(True)

            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Recollects the selected rows when the multi cycle/soak editor raises Edit, as
    ''' ResetCellArrayToZero does for the program editor.
    ''' </summary>
    Private Sub ResetCycleSoakCellArrayToZero(ByVal DoubleClickedSSG As Boolean) Handles _ctlMultiCycleSoakEdit.Edit
        Try
            SelectedCellArrayLastUsed = Nothing

            GetMultiSelectCellArrayLocations()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the cycle/soak editor's value. After a Left click it goes to sdCurrentlyEditing only,
    ''' under the Manual-or-no-ET-source rule, and the cell shows it as h:mm from minutes, so 90
    ''' shows as 1:30. After a Right click it goes to every selected cell through the paste path.
    ''' The emulator runs in both cases unless the rule refused the value.
    ''' </summary>
    Private Sub ctlCycleSoak_Change(ByVal newValue As String) Handles ctlCycleSoak.Change

        Try
            If _controller Is Nothing Then
                Exit Sub
            End If

            MultipleCellTotalSecs = ctlCycleSoak.CvtTimeToInt(newValue)

            Dim colKey As String
            If grdStationEvents.ActiveCell IsNot Nothing Then
                colKey = grdStationEvents.ActiveCell.Column.Key
            Else

                Exit Sub
            End If

            If Me.LastUsedMouseButton = MouseButtons.Left Then

                If colKey = "Cycle" Then
                    If Me.sdCurrentlyEditing.CycleSoadMode = SharedLib.CycleSoakMode.Manual Or _controller.ETSource Is Nothing Then

                        Me.sdCurrentlyEditing.CycleTime = MultipleCellTotalSecs
                        'Changes added for Cycle and soak time entry format ticket 15
                        Dim x As TimeSpan = TimeSpan.FromMinutes(Me.sdCurrentlyEditing.CycleTime)
                        Dim value As String = String.Format("{0:0}:{1:0#}", x.Hours, x.Minutes)
                        grdStationEvents.ActiveCell.Value = value

                    Else

                        Exit Sub

                    End If

                ElseIf colKey = "Soak" Then
                    If Me.sdCurrentlyEditing.CycleSoadMode = SharedLib.CycleSoakMode.Manual Or _controller.ETSource Is Nothing Then

                        Me.sdCurrentlyEditing.SoakTime = MultipleCellTotalSecs
                        'Changes added for Cycle and soak time entry format ticket 15
                        Dim x As TimeSpan = TimeSpan.FromMinutes(Me.sdCurrentlyEditing.SoakTime)
                        Dim value As String = String.Format("{0:0}:{1:0#}", x.Hours, x.Minutes)
                        grdStationEvents.ActiveCell.Value = value

                    Else

                        Exit Sub

                    End If

                End If

            ElseIf LastUsedMouseButton = MouseButtons.Right Then

                HistoryChange = CDec(MultipleCellTotalSecs)
                UpdateDataForPasteOperationNOnProgramGrid(CStr(MultipleCellTotalSecs))
            End If

            _controller.RunEmulator(True)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Records that the time entry was edited, so that leaving edit mode runs the emulator once.
    ''' </summary>
    Private Sub ctlTimeEntry_Edit(ByVal IsChanged As Boolean) Handles ctlTimeEntry.Edit

        Try
            ETSourceIsDisplaying = True
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Delegates used with Invoke, so that Populate and UpdateRuntimeGridAppearance can rerun
    ''' themselves on the UI thread.
    ''' </summary>
    Private Delegate Sub UpdateRuntimeGridAppearanceDelegate()
    Private Delegate Sub PopulateDelegate()
End Class
