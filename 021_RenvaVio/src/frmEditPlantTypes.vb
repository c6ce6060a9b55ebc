' Edits a list of plant definitions in an Infragistics grid. The grid is bound to a fresh snapshot
' of the plants whose DataStatus is not Deleted, and DisplayGridData rebuilds that snapshot after
' every add, delete or reset. The selected plant is found by indexing that snapshot with the
' active row index, so grid row order and snapshot order must stay aligned. Numeric Kc and
' root-depth cells are edited through a NumericUpDown hosted in the grid: BeforeEnterEditMode
' places it over the cell, ValueChanged or BeforeCellDeactivate writes it back, and
' ChangeEditControls hides it whenever the layout may shift. Plants flagged IsFullET cannot be
' edited or deleted, no plant may be renamed to the Full ET name, and plants in use cannot be
' deleted.
Option Compare Text
Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports ETCalc.ETCalc
Imports Infragistics.Win.UltraWinGrid
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports Infragistics.Win
Imports GenericCommManager
Public Class frmEditPlantTypes
    ''' <summary>
    ''' Every handler in the form routes caught exceptions through this handler instead of letting
    ''' them escape an event.
    ''' </summary>
    Private mExceptionHandler As New UnexpectedExceptionHandler("frmEditPlantTypes")
    ''' <summary>
    ''' Converts between the plant type and variety enums and their display strings, both for the
    ''' drop-down value lists and for reading a chosen cell's text back into an enum.
    ''' </summary>
    Private mEnumConversion As New ETEnumStringConversion
    ''' <summary>
    ''' The full plant list, which also holds plants whose DataStatus is Deleted; the grid only ever
    ''' sees the filtered copy from UndeletedPlants.
    ''' </summary>
    Private mPlants As Plants
    ''' <summary>
    ''' Declared WithEvents, so only the plant currently assigned here raises Plant_DataChanged;
    ''' assigning another plant moves the subscription to it.
    ''' </summary>
    Private WithEvents _SelectedPlant As Plant
    Private mNewPlant As CustomPlant
    ''' <summary>
    ''' Column key of the cell last entered in edit mode, set in BeforeEnterEditMode; the spinner
    ''' handlers read it to decide which field they are editing.
    ''' </summary>
    Private mEditFieldName As String
    ''' <summary>
    ''' Grid row index that reset and cell-change handlers re-activate after a rebind has moved the
    ''' active row.
    ''' </summary>
    Private mSelectedRow As Integer
    Private mIsResetting As Boolean = False
    ''' <summary>
    ''' Set by a key press in the spinner, so BeforeCellDeactivate knows typed text still has to be
    ''' copied into the cell; cleared once a value is written.
    ''' </summary>
    Private mIsInEditMode As Boolean
    ''' <summary>
    ''' Name cell whose edit BeforeCellUpdate rejected; BeforeCellDeactivate uses it to keep focus
    ''' on that cell and then clears it.
    ''' </summary>
    Private mInvalidNameCell As UltraGridCell
    Private mSystem As IMMSSystem
    Private mIsLoading As Boolean = False
    ''' <summary>
    ''' Index of the row to scroll to the top when InitializeLayout runs after a rebind, so the view
    ''' does not jump back to the first row.
    ''' </summary>
    Private mFirstVisibleRow As Integer
    ''' <summary>
    ''' Set to True whenever the plant list or the selected plant's data changes; nothing in this
    ''' class clears it again.
    ''' </summary>
    Public RefreshGrid As Boolean = False
#Region "Constructor"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' The spinner starts hidden and is only shown over a numeric cell in
            ' BeforeEnterEditMode.
            Me.NumericUpDown1.Visible = False
            Me.mFirstVisibleRow = 0
            ' Making the spinner a child of the grid puts its Location in grid coordinates, which
            ' matches the cell UI element rectangles used to place it.
            Me.grdPlants.Controls.Add(Me.NumericUpDown1)
            ' Maps the Enter key to the grid action with this numeric value, with no grid-state or
            ' modifier-key conditions attached.
            Dim gridAction As New GridKeyActionMapping(Keys.Enter, CType(42, UltraGridAction), 0, 0, 0, 0, False)
            Me.grdPlants.KeyActionMappings.Add(gridAction)
        Catch ex As Exception
            Me.mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region
#Region "Properties"

    Public Property PlantsObj() As Plants
        Get
            Return Me.mPlants
        End Get
        Set(ByVal value As Plants)
            Me.mPlants = value
        End Set
    End Property
    ''' <summary>
    ''' Builds a new Plants list on each read, so callers get a snapshot. Plants added to or removed
    ''' from mPlants later only reach the grid after DisplayGridData rebinds. Returns an empty list,
    ''' not Nothing, when mPlants is unset.
    ''' </summary>
    Public ReadOnly Property UndeletedPlants() As Plants
        Get
            Dim ePlants As New Plants
            If Me.mPlants Is Nothing Then Return ePlants
            Dim ePlant As Plant

            For Each ePlant In Me.mPlants
                If ePlant.DataStatus <> DataStatus_e.Deleted Then
                    ePlants.Add(ePlant)
                End If
            Next
            Return ePlants
        End Get
    End Property

    Public Property SystemObj() As IMMSSystem
        Get
            Return Me.mSystem
        End Get
        Set(ByVal value As IMMSSystem)
            Me.mSystem = value
        End Set
    End Property
#End Region 'Properties
#Region "Methods"
#Region "Form Events"
    Private Sub frmEditPlantTypes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Try
            ' mIsLoading is True only while the initial bind and button setup run; the Finally
            ' resets it even if binding fails.
            Me.mIsLoading = True
            DisplayGridData()
            EnableButtonsBasedUponCustomOreFullET()
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        Finally
            Me.mIsLoading = False
        End Try
    End Sub
#End Region
#Region "Check for Duplicated Plant Names"
    ''' <summary>
    ''' Makes PlantName unique by renaming it in place. Every match (compared without regard to
    ''' case) increments n, rebuilds the name from a localized pattern with n, and recurses to check
    ''' the new name against the whole list. The outer loop then keeps comparing the new name with
    ''' the remaining plants. Example: if "New Plant" and the n = 1 name both exist, the first match
    ''' gives the n = 1 name, the recursive pass finds that too and gives n = 2. An empty name shows
    ''' a message and returns False. After a caught exception the function returns False.
    ''' </summary>
    Private Function CheckDuplicatePlantName(ByRef PlantName As String, ByRef n As Integer) As Boolean
        Try
            'n used to modify name 
            'look through each plant 

            If PlantName.Length > 0 Then
                Dim aPlant As Plant
                For Each aPlant In Me.mPlants
                    If String.Compare(aPlant.Name, PlantName, True) = 0 Then
                        n += 1
                        ' Each rename uses the same localized format with the current n, so n must
                        ' only grow for the names to differ.
                        PlantName = String.Format(I18n.GetString("FRME_NEWPLAN_1837"), n)
                        CheckDuplicatePlantName(PlantName, n)
                    End If
                Next
                Return True
            Else
                MessageBox.Show(I18n.GetString("FRMA_PLANTNA_1751"), I18n.GetString("FRMA_INVALID_1750"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return False
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Function
#End Region

#Region "Add/Delete Plant"
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnAdd.Click
        Try
            ' add a new plant
            'this datagrid's selected plant datasource should be updated 
            ChangeEditControls()
            ' New plants are built here with fixed defaults: grass type, custom grass variety, Kc
            ' 0.7 and root depth 0.5.
            Me.mNewPlant = New CustomPlant
            If Not Me.SystemObj Is Nothing Then
                Me.mNewPlant.SystemObj = Me.SystemObj
                ' Adding a plant marks the owning system as Modified so the change is picked up
                ' with the system's other data.
                Me.SystemObj.DataStatus = DataStatus_e.Modified
            End If
            mNewPlant.IsNewPlant = True
            mNewPlant.Name = "New Plant"
            ' Name is a property passed ByRef. VB copies the renamed value back into the property
            ' after the call, so the new plant gets the unique name. The literal 0 starts the
            ' counter through a temporary.
            CheckDuplicatePlantName(mNewPlant.Name, 0)
            mNewPlant.Type = ePlantType.GRASS
            mNewPlant.Variety = eVariety.GRASS_CUSTOM
            mNewPlant.CustomKc = 0.7
            mNewPlant.RootDepth = 0.5
            mPlants.Add(mNewPlant)

            ' The new plant is only in mPlants until this rebind puts it into the snapshot the
            ' grid shows.
            DisplayGridData()

            ' Without the guard, an empty grid after the rebind would make the index below -1.
            If Me.grdPlants.Rows.Count = 0 Then
                Exit Sub
            End If
            ' Takes the last grid row as the new plant and records it, so later resets and cell
            ' changes re-activate this row.
            Me.mSelectedRow = Me.grdPlants.Rows.Count - 1

            Me.grdPlants.Rows(Me.grdPlants.Rows.Count - 1).Selected = True
            Me.grdPlants.Rows(Me.grdPlants.Rows.Count - 1).Activate()
            'updates plant 
            Me._SelectedPlant = CType(Me.grdPlants.DataSource, Plants)(Me.mSelectedRow)
            If Not Me._SelectedPlant Is Nothing Then
                Me.EnableButtonsBasedUponCustomOreFullET()
            End If
            Me.RefreshGrid = True
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds only when at least one undeleted plant exists. With none, the grid keeps whatever it
    ''' was bound to. Clearing DataSource first forces the grid to take the new snapshot as a new
    ''' source.
    ''' </summary>
    Private Sub DisplayGridData()
        ' display edit data 
        Try
            If Me.UndeletedPlants Is Nothing Then Exit Sub
            If Me.UndeletedPlants.Count > 0 Then
                Me.grdPlants.DataSource = Nothing
                Me.grdPlants.DataSource = Me.UndeletedPlants
                Me.grdPlants.DataBind()
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Despite its name, this only reports whether the selected plant is in use and deletes
    ''' nothing. It returns True as soon as any station of any controller on any site uses the
    ''' plant, or an ACCController group with a Count above zero uses it. A group that uses the
    ''' plant but has a Count of zero is moved to the system's full-ET plant, when one exists. That
    ''' change is made even if a later item then returns True. After a caught exception the function
    ''' returns False.
    ''' </summary>
    Private Function DeletePlant() As Boolean
        Try
            ' The wait cursor covers the scan of every site and controller; the Finally restores
            ' the default cursor on every exit, including the early Returns.
            Cursor = Cursors.WaitCursor
            Dim aController As ControllerBase
            Dim aSite As SiteBase
            ' Fetched before the scan, because it becomes the replacement plant for groups that
            ' have a zero Count.
            Dim aPlant As Plant = Me.mSystem.GetFULLETPlant
            For Each aSite In Me.mSystem.SystemSites
                For Each aController In aSite.SiteControllers
                    Dim aStation As Station
                    For Each aStation In aController.StationList
                        If Not aStation.Plant Is Nothing Then
                            If aStation.Plant Is Me._SelectedPlant Then
                                Return True
                            End If
                        End If
                    Next

                    If TypeOf aController Is ACCController Then
                        Dim aSSG As SSG
                        For Each aSSG In CType(aController, ACCController).SSGList
                            'if a ssg has a different plant, it will be handled 
                            If Not aSSG.Plant Is Nothing Then
                                If aSSG.Plant Is Me._SelectedPlant Then
                                    'make sure it is for all
                                    If aSSG.Count > 0 Then
                                        Return True
                                    ElseIf Not aPlant Is Nothing Then
                                        aSSG.Plant = aPlant
                                    End If
                                End If
                            End If
                        Next

                    End If
                Next
            Next

            Return False
        Catch ex As Exception
            'log exception 
            mExceptionHandler.HandleException(ex, True)
        Finally
            Cursor = Cursors.Default
        End Try
    End Function


    ''' <summary>
    ''' Records the in-use result on the plant, then blocks deletion of the Full ET plant and of any
    ''' plant in use. Otherwise it removes the plant from mPlants and rebinds.
    ''' </summary>
    Private Sub EvaluateForDelete()
        Try
            If DeletePlant() Then
                Me._SelectedPlant.IsInUse = True
            Else
                Me._SelectedPlant.IsInUse = False
            End If

            ' The Full ET check comes after IsInUse is set, so that flag is updated even when
            ' deletion is refused.
            If Me._SelectedPlant.IsFullET Then
                MessageBox.Show(I18n.GetString("FRME_CANNOTD_2061"), I18n.GetString("FRME_ERRORIN_1838"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
            If Me._SelectedPlant.IsInUse = False Then
                ' The plant is taken out of mPlants itself instead of being given a Deleted
                ' DataStatus.
                Me.mPlants.Remove(Me._SelectedPlant)
                DisplayGridData()
                Me.RefreshGrid = True
            Else
                MessageBox.Show(String.Format(I18n.GetString("FRME_CANNOTD_1839"), Me._SelectedPlant.Name), I18n.GetString("FRME_ERRORIN_1838"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnDelete.Click
        Try
            ' Hides the spinner first, so it cannot stay floating over a row that the rebind
            ' removes or moves.
            ChangeEditControls()
            EvaluateForDelete()
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each reset button on only when the selected plant's value differs from the one
    ''' KcMacthesWucols or RootDepthMatchesWucols checks against. With no selected plant both
    ''' helpers return False, so both buttons end up enabled. For a Full ET plant the method leaves
    ''' after the button states and the cleared overridden label are set.
    ''' </summary>
    Private Sub EnableButtonsBasedUponCustomOreFullET()

        Try
            Dim aMsg As String = ""
            Dim aMatchesWucols As Boolean = True
            Dim aKcOverridden As Boolean = False
            Dim aRootOverridden As Boolean = False
            If Me.KcMacthesWucols(Me._SelectedPlant) Then
                Me.btnResetKc.Enabled = False
            Else
                aMatchesWucols = False
                aKcOverridden = True
                Me.btnResetKc.Enabled = True
            End If
            If Me.RootDepthMatchesWucols(Me._SelectedPlant) Then
                Me.btnResetRD.Enabled = False
            Else
                aRootOverridden = True
                aMatchesWucols = False
                Me.btnResetRD.Enabled = True
            End If
            Me.lblOverriden.Image = Nothing
            Me.lblOverriden.Text = ""

            ' The buttons above have already been set by this point; only the label handling is
            ' skipped for Full ET plants.
            If Not Me._SelectedPlant Is Nothing AndAlso Me._SelectedPlant.IsFullET Then
                Exit Sub
            End If
            'show reset if Kc is overridden or Rd is 
            If Not aMatchesWucols Then
                If aKcOverridden Then
                    aMsg = I18n.GetString("FRME_CUSTOMK_1840")
                    If aRootOverridden Then
                        aMsg &= I18n.GetString("FRME_CUSTOMR_1841")
                    End If
                ElseIf aRootOverridden Then
                    aMsg = I18n.GetString("FRME_CUSTOMR_1842")
                End If
            End If

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A missing plant counts as not matching, so callers never need to check for Nothing before
    ''' calling.
    ''' </summary>
    Private Function KcMacthesWucols(ByVal aPlant As Plant) As Boolean
        Return Not aPlant Is Nothing AndAlso aPlant.KcMacthesWucols
    End Function
    Private Function RootDepthMatchesWucols(ByVal aPlant As Plant) As Boolean
        Return Not aPlant Is Nothing AndAlso aPlant.RootDepthMatchesWucols
    End Function

#End Region ' Add Delete Plant

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnExit.Click
        Try
            Me.Close()

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#Region "Reset "
    ''' <summary>
    ''' Sets the selected plant's Kc to the Kc that ETCalc gives for its current type and variety,
    ''' and rebinds the grid when doRefresh is True. A Full ET plant always gets Kc 1 and no rebind.
    ''' Passing False lets a caller make several changes and rebind once.
    ''' </summary>
    Private Sub ResetKc(Optional ByVal doRefresh As Boolean = True)
        Try
            'reset back to Wucols 
            Dim aCalc As New ETCalc.ETCalc
            If Not Me._SelectedPlant Is Nothing Then
                If Me._SelectedPlant.IsFullET Then
                    Me._SelectedPlant.CustomKc = 1
                    Exit Sub
                End If
                aCalc.PlantType = Me._SelectedPlant.Type
                aCalc.Variety = Me._SelectedPlant.Variety
                ' Overwrites any custom Kc without asking; the value comes only from Type and
                ' Variety.
                Me._SelectedPlant.CustomKc = aCalc.Kc
                If doRefresh Then
                    DisplayGridData()
                End If
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        Finally
            ' Clears mIsResetting on every exit, including the early Full ET exit and after an
            ' exception.
            Me.mIsResetting = False
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as ResetKc, for root depth. A Full ET plant always gets 0.5 and no rebind;
    ''' other plants get ETCalc's RootZoneDepth for their type and variety.
    ''' </summary>
    Private Sub ResetRoot(Optional ByVal doRefresh As Boolean = True)
        Try
            'reset back to Wucols 
            Dim aCalc As New ETCalc.ETCalc
            If Not Me._SelectedPlant Is Nothing Then
                If Me._SelectedPlant.IsFullET Then
                    Me._SelectedPlant.RootDepth = 0.5
                    Exit Sub
                End If

                aCalc.PlantType = Me._SelectedPlant.Type
                aCalc.Variety = Me._SelectedPlant.Variety
                Me._SelectedPlant.RootDepth = aCalc.RootZoneDepth
                If doRefresh Then ' just in case
                    DisplayGridData()
                End If
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        Finally
            Me.mIsResetting = False
        End Try
    End Sub

#End Region

    Private Sub btnResetRD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnResetRD.Click
        Try
            ResetRoot()
            EnableButtonsBasedUponCustomOreFullET()
            ' ResetRoot rebinds the grid, so the row recorded in mSelectedRow is activated again.
            ' An index past the last row throws, and the handler catches it.
            Me.grdPlants.ActiveRow = Me.grdPlants.Rows(Me.mSelectedRow)
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Resets Kc, updates the buttons, and, if the spinner is open, reloads it with the new value.
    ''' Without that reload, the next write-back would put the old value back into the cell.
    ''' </summary>
    Private Sub btnResetKc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnResetKc.Click
        Try
            ResetKc()
            EnableButtonsBasedUponCustomOreFullET()
            If Me.NumericUpDown1.Visible Then
                ' The spinner is only visible after BeforeEnterEditMode has set mEditFieldName, so
                ' the name is set when this comparison runs.
                If Me.mEditFieldName.ToUpper = "CUSTOMKC" Then
                    Me.NumericUpDown1.Value = Me._SelectedPlant.CustomKc
                ElseIf Me.mEditFieldName.ToUpper = "ROOTDEPTH" Then
                    Me.NumericUpDown1.Value = Me._SelectedPlant.RootDepth
                End If
            End If
            Me.grdPlants.ActiveRow = Me.grdPlants.Rows(Me.mSelectedRow)
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Grid Events"
    ''' <summary>
    ''' Re-activates the recorded row after a rebind. Activation raises AfterRowActivate, which sets
    ''' _SelectedPlant again from the new snapshot.
    ''' </summary>
    Private Sub SetActiveRow()
        Try
            Me.grdPlants.Rows(Me.mSelectedRow).Activate()
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub grdPlants_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles grdPlants.AfterRowActivate
        Try
            ' Row index and list index are treated as the same. This holds because the grid is
            ' bound straight to the snapshot list.
            Me._SelectedPlant = CType(Me.grdPlants.DataSource, Plants)(Me.grdPlants.ActiveRow.Index)

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub grdPlants_AfterRowRegionScroll(ByVal sender As Object, _
                                               ByVal e As Infragistics.Win.UltraWinGrid.RowScrollRegionEventArgs) _
    Handles grdPlants.AfterRowRegionScroll
        Try
            ' The spinner is placed in pixel coordinates of one cell, so once the rows scroll it
            ' would cover the wrong cell; it is hidden instead.
            ChangeEditControls()
            ' Saved so InitializeLayout can scroll back to this row after the next rebind.
            Me.mFirstVisibleRow = e.RowScrollRegion.FirstRow.Index

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when focus leaves a cell. It hides the spinner and skips Full ET rows. If a name was
    ''' rejected, it cancels leaving the cell and puts that cell back into edit mode. Then it copies
    ''' text typed into the spinner into a numeric cell.
    ''' </summary>
    Private Sub grdPlants_BeforeCellDeactivate(ByVal sender As Object, _
                                               ByVal e As System.ComponentModel.CancelEventArgs) _
      Handles grdPlants.BeforeCellDeactivate
        Try
            ChangeEditControls()

            'Full ET cells are not editable
            If Not Me._SelectedPlant Is Nothing AndAlso Me._SelectedPlant.IsFullET Then
                Me.mIsInEditMode = False
                Exit Sub
            End If
            If Not Me.mInvalidNameCell Is Nothing Then 'invalid plant name
                ' Cancelling alone would keep the cell active but out of edit mode; re-entering
                ' edit mode lets the user correct the name at once.
                e.Cancel = True
                Me.grdPlants.ActiveCell = Me.mInvalidNameCell
                Me.grdPlants.PerformAction(UltraGridAction.EnterEditMode, False, False)
                ' Cleared after one use, so the user is not held in the cell for good; the next
                ' rejected update sets it again.
                Me.mInvalidNameCell = Nothing
            End If

            'gets called before cell changes
            If Me.mIsInEditMode Then

                ' Only the three numeric fields are edited through the spinner; other fields are
                ' committed by the grid's own editor.
                If Me.mEditFieldName.ToUpper = "CUSTOMKC" Or Me.mEditFieldName.ToUpper = "ROOTDEPTHINCHES" Or _
                 Me.mEditFieldName.ToUpper = "ROOTDEPTHMETERS" Then

                    ' Text is read instead of Value because typed digits may not have reached
                    ' Value yet. The text is read with the current culture's decimal separator,
                    ' and empty or unreadable text gives 0.
                    Dim aTypedValue As Double
                    Double.TryParse(Me.NumericUpDown1.Text, System.Globalization.NumberStyles.Number, _
                        System.Globalization.CultureInfo.CurrentCulture, aTypedValue)
                    Me.grdPlants.ActiveCell.Value = aTypedValue
                    Me.mIsInEditMode = False
                End If
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Validates edits before they reach the plant. Any change to a Full ET row is cancelled. A
    ''' name is refused when, after trimming, it equals the localized Full ET name or the name of
    ''' any plant not marked Deleted, compared without regard to case. Other columns pass through
    ''' unchanged.
    ''' </summary>
    Private Sub grdPlants_BeforeCellUpdate(ByVal sender As Object, _
                                           ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) _
    Handles grdPlants.BeforeCellUpdate
        Try
            If Me.grdPlants.ActiveCell Is Nothing Then Exit Sub
            Dim aUiElement As Infragistics.Win.UIElement = Me.grdPlants.ActiveCell.GetUIElement
            If aUiElement Is Nothing Then Exit Sub
            Dim aFieldName As String = Me.grdPlants.ActiveCell.Column.Key
            Dim aRow As Integer = Me.grdPlants.ActiveRow.Index
            ' The selected plant is taken from the row being updated, so the Full ET check applies
            ' to that row and not to an earlier selection.
            Me._SelectedPlant = CType(Me.grdPlants.DataSource, Plants)(aRow)

            If Not Me._SelectedPlant Is Nothing AndAlso Me._SelectedPlant.IsFullET Then
                e.Cancel = True
                Exit Sub
            End If
            Select Case aFieldName.ToUpper
                Case "VARIETY"
                    Exit Sub
                Case "NAME"

                    Dim aName As String = Me.grdPlants.ActiveCell.Text.Trim
                    Dim aKValid As Boolean = True
                    Dim IsFullET As Boolean
                    'check for ability to rename - Full ET always invalid 
                    If String.Compare(I18n.GetString("IMMS_FULLET_2194"), aName, True) = 0 Then
                        aKValid = False
                        IsFullET = True
                        ' else check for duplicate plant names 
                    Else
                        Dim aPlant As Plant
                        For Each aPlant In Me.mPlants
                            If aPlant.DataStatus <> DataStatus_e.Deleted Then
                                If String.Compare(aPlant.Name, aName, True) = 0 Then
                                    aKValid = False
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If aKValid Then
                        e.Cancel = False
                        Me.mInvalidNameCell = Nothing 'ensure this is nothing 
                    Else
                        e.Cancel = True
                        ' Remembered so BeforeCellDeactivate keeps the user in this cell until an
                        ' accepted name is entered.
                        Me.mInvalidNameCell = Me.grdPlants.ActiveCell
                        If IsFullET Then
                            MessageBox.Show(I18n.GetString("FRME_INVALID_1843"), I18n.GetString("FRME_PLANTNA_1844"), MessageBoxButtons.OK)
                        Else ' duplicate message 
                            MessageBox.Show(I18n.GetString("FRME_PLEASEE_1845"), I18n.GetString("FRME_PLANTNA_1844"), MessageBoxButtons.OK)
                        End If
                    End If

            End Select

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Prepares the editor for the cell about to be edited. Full ET rows are refused. A variety
    ''' cell gets a list filtered by plant type, and a numeric cell gets the spinner placed over it
    ''' with the right range and value. The Finally always recalculates the reset buttons, so their
    ''' final state comes from EnableButtonsBasedUponCustomOreFullET, while btnDelete keeps the
    ''' state set here.
    ''' </summary>
    Private Sub grdPlants_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles grdPlants.BeforeEnterEditMode
        'only change if allowed taking respnsibility for change here 
        Try

            Dim aFieldName As String
            Dim aUiElement As Infragistics.Win.UIElement

            If Me.grdPlants.ActiveCell Is Nothing Then Exit Sub
            aUiElement = Me.grdPlants.ActiveCell.GetUIElement
            If aUiElement Is Nothing Then Exit Sub
            aFieldName = Me.grdPlants.ActiveCell.Column.Key
            Me.mSelectedRow = Me.grdPlants.ActiveRow.Index
            Me._SelectedPlant = CType(Me.grdPlants.DataSource, Plants)(mSelectedRow)
            ' Makes the row being edited the top visible row after the next rebind, so it stays in
            ' view.
            Me.mFirstVisibleRow = Me.mSelectedRow
            Me.mEditFieldName = aFieldName
            If Me._SelectedPlant.IsFullET Then
                Me.btnDelete.Enabled = False
                Me.btnResetKc.Enabled = False
                Me.btnResetRD.Enabled = False
                e.Cancel = True
                Exit Sub 'don't do a thing
            Else
                Me.btnDelete.Enabled = True
                Me.btnResetKc.Enabled = True
                Me.btnResetRD.Enabled = True
            End If

            Select Case aFieldName.ToUpper
                Case "VARIETY"
                    Dim varietyValueList As New ValueList
                    Dim aText As String
                    If Me._SelectedPlant Is Nothing Then Exit Sub
                    Select Case Me._SelectedPlant.Type
                        Case ePlantType.GRASS
                            'no trees in menu 
                            For Each aVariety As eVariety In [Enum].GetValues(GetType(eVariety))
                                ' Grass plants are offered only varieties numbered below 100;
                                ' every other type gets varieties numbered 100 and up. This is the
                                ' same split that CellChange enforces when the type changes.
                                If aVariety < 100 Then
                                    aText = Me.mEnumConversion.GetVarietyTypeString(aVariety)
                                    varietyValueList.ValueListItems.Add(aVariety, aText)
                                End If
                            Next

                        Case Else
                            For Each aVariety As eVariety In [Enum].GetValues(GetType(eVariety))
                                If aVariety >= 100 Then
                                    Dim avar As String = Me.mEnumConversion.GetVarietyTypeString(aVariety)
                                    varietyValueList.ValueListItems.Add(aVariety, avar)
                                End If
                            Next
                    End Select

                    ' Set on this cell only, so it overrides the full variety list set on the
                    ' column in InitializeLayout for this edit.
                    Me.grdPlants.ActiveCell.ValueList = varietyValueList

                Case "CUSTOMKC"

                    ' The spinner goes inside the cell border but takes the cell's full outer
                    ' size, so it covers the cell's text.
                    Me.NumericUpDown1.Location = aUiElement.RectInsideBorders.Location
                    Me.NumericUpDown1.Size = aUiElement.Rect.Size
                    Me.NumericUpDown1.Visible = True
                    ' Maximum and Minimum are set before Value because NumericUpDown throws when
                    ' Value falls outside its range. For example, a stored CustomKc of 2.5 would
                    ' throw here, and the handler catches it.
                    Me.NumericUpDown1.Maximum = 2
                    Me.NumericUpDown1.Minimum = 0
                    Me.NumericUpDown1.Value = Me._SelectedPlant.CustomKc
                Case "ROOTDEPTHINCHES"

                    Me.NumericUpDown1.Location = aUiElement.RectInsideBorders.Location
                    Me.NumericUpDown1.Size = aUiElement.Rect.Size
                    Me.NumericUpDown1.Visible = True
                    ' The same upper limit is set on the RootDepthInches column in
                    ' InitializeLayout, so spinner and column agree.
                    Me.NumericUpDown1.Maximum = 119.88D
                    Me.NumericUpDown1.Minimum = 0
                    Me.NumericUpDown1.Value = Me._SelectedPlant.RootDepthInches
                Case "ROOTDEPTHMETERS"
                    Me.NumericUpDown1.Location = aUiElement.RectInsideBorders.Location
                    Me.NumericUpDown1.Size = aUiElement.Rect.Size
                    Me.NumericUpDown1.Visible = True
                    ' Matches the RootDepthMeters column maximum set in InitializeLayout.
                    Me.NumericUpDown1.Maximum = 3.044952D
                    Me.NumericUpDown1.Minimum = 0
                    Me.NumericUpDown1.Value = Me._SelectedPlant.RootDepthMeters

            End Select

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        Finally
            EnableButtonsBasedUponCustomOreFullET()
        End Try
    End Sub
    ''' <summary>
    ''' Hides the spinner, which is how a spinner edit is ended everywhere the cell layout may
    ''' change: add, delete, scroll, leaving a cell, relayout, resize and leaving the spinner.
    ''' </summary>
    Private Sub ChangeEditControls()
        Try
            If Me.NumericUpDown1.Visible Then
                Me.NumericUpDown1.Visible = False
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ' update cell when changed , for ones selected

    Private Sub grdPlants_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) _
        Handles grdPlants.CellChange
        Try
            Dim aFieldName As String
            Dim aUiElement As Infragistics.Win.UIElement
            If Me.grdPlants.ActiveCell Is Nothing Then Exit Sub
            aUiElement = Me.grdPlants.ActiveCell.GetUIElement
            If aUiElement Is Nothing Then Exit Sub
            aFieldName = Me.grdPlants.ActiveCell.Column.Key
            Dim aRow As Integer = Me.grdPlants.ActiveRow.Index
            ' Rows are resolved through the bound snapshot, as in the other grid handlers, so
            ' _SelectedPlant is the plant shown in this row.
            Me._SelectedPlant = CType(Me.grdPlants.DataSource, Plants)(aRow)
            Select Case aFieldName.ToUpper
                Case "TYPE"
                    'set the selected 's variety
                    Me._SelectedPlant.Type = mEnumConversion.GetSelectedPlantType(e.Cell.Text)
                    ' Keeps Variety inside the range of the new Type. A field plant with a variety
                    ' of 100 or more becomes GRASS_CUSTOM, and any other type with a variety from 0 to 99
                    ' becomes PLANT_CUSTOM.
                    Select Case Me._SelectedPlant.Type
                        Case ePlantType.GRASS
                            Select Case Me._SelectedPlant.Variety
                                Case 0 To 99
                                    'already a field variety
                                Case Else
                                    Me._SelectedPlant.Variety = eVariety.GRASS_CUSTOM
                            End Select
                        Case Else
                            Select Case Me._SelectedPlant.Variety
                                Case 0 To 99
                                    ' Varieties of 100 and up are left as they are here; only the
                                    ' 0 to 99 range is replaced.
                                    Me._SelectedPlant.Variety = eVariety.PLANT_CUSTOM
                            End Select

                    End Select
                    ' A new type or variety discards custom values. Kc and root depth are reset to
                    ' ETCalc's values for the new pair, and only the second call rebinds, so the
                    ' grid is refreshed once.
                    Me.ResetKc(False)
                    Me.ResetRoot(True)
                    ' The rebind in ResetRoot moves the active row, so the edited row is activated
                    ' again before the buttons are recalculated.
                    Me.SetActiveRow()
                    Me.EnableButtonsBasedUponCustomOreFullET()
                Case "VARIETY"
                    Me._SelectedPlant.Variety = mEnumConversion.GetSelectedVarietyType(e.Cell.Text)
                    Me.ResetKc(False)
                    Me.ResetRoot(True)
                    Me.SetActiveRow()
                    Me.EnableButtonsBasedUponCustomOreFullET()
                ' Name edits need nothing here; they are validated in BeforeCellUpdate.
                Case "NAME"
                Case "ROOTDEPTH"
                    Me.EnableButtonsBasedUponCustomOreFullET()
                Case "CUSTOMKC"
                    Me.EnableButtonsBasedUponCustomOreFullET()
            End Select

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub grdPlants_CellDataError(ByVal sender As Object, _
                                        ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) _
        Handles grdPlants.CellDataError
        Try
            ' A value the grid cannot convert for a cell is silently replaced by the cell's
            ' previous value, and the grid shows no error of its own.
            e.RestoreOriginalValue = True
            e.RaiseErrorEvent = False
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Configures the columns each time the grid lays out a bound list: column order, hidden
    ''' internal properties, localized captions, drop-down lists, number format, upper limits and
    ''' which root-depth unit column is shown. It then scrolls back to the saved top row.
    ''' </summary>
    Private Sub grdPlants_InitializeLayout(ByVal sender As Object, _
                                           ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) _
        Handles grdPlants.InitializeLayout
        Try

            Me.ChangeEditControls()

            If Me.PlantsObj Is Nothing Then
                Exit Sub
            End If
            If Me.grdPlants.DisplayLayout.Bands(0).Columns.Count = 0 Then Exit Sub
            If Me.grdPlants.DataSource Is Nothing Then
                ' With no data source, only unbound columns are cleared and the rest of the layout
                ' is skipped.
                e.Layout.Bands(0).Columns.ClearUnbound()
                Exit Sub
            End If

            For aColumnCount As Integer = 0 To Me.grdPlants.DisplayLayout.Bands(0).Columns.Count - 1
                Me.grdPlants.DisplayLayout.Bands(0).Columns(aColumnCount).CellAppearance.TextHAlign = _
                Infragistics.Win.HAlign.Right
            Next

            Me.grdPlants.DisplayLayout.Bands(0).Columns("Name").Header.VisiblePosition = 1
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Type").Header.VisiblePosition = 2
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Variety").Header.VisiblePosition = 3
            Me.grdPlants.DisplayLayout.Bands(0).Columns("CustomKc").Header.VisiblePosition = 4
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Rootdepth").Header.VisiblePosition = 5
            Me.grdPlants.DisplayLayout.Bands(0).Columns("PlantID").Hidden = True

            Me.grdPlants.DisplayLayout.Bands(0).Columns("IsNewPlant").Hidden = True
            Me.grdPlants.DisplayLayout.Bands(0).Columns("MatchesWucols").Hidden = True
            Me.grdPlants.DisplayLayout.Bands(0).Columns("KcMacthesWucols").Hidden = True
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthMatchesWucols").Hidden = True

            Me.grdPlants.DisplayLayout.Bands(0).Columns("DataStatus").Hidden = True
            Me.grdPlants.DisplayLayout.Bands(0).Columns("SystemObj").Hidden = True
            Me.grdPlants.DisplayLayout.Bands(0).Columns("IsInUse").Hidden = True
            Me.grdPlants.DisplayLayout.Bands(0).Columns("IsFullET").Hidden = True

            Me.grdPlants.DisplayLayout.Bands(0).Columns("Variety").Header.Caption = I18n.GetString("FRME_VARIETY_1846")
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepth").Header.Caption = I18n.GetString("FRME_ROOTDEP_1847")
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthMeters").Header.Caption = I18n.GetString("FRME_ROOTDEP_1848")
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthInches").Header.Caption = I18n.GetString("FRME_ROOTDEP_1849")
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Customkc").Header.Caption = I18n.GetString("FRME_KC_2219")

            Me.grdPlants.DisplayLayout.Bands(0).Columns("Name").Header.Caption = I18n.GetString("FRMC_NAME_294")
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Type").Header.Caption = I18n.GetString("CTLH_TYPE_1485")
            'alignment for key cells 
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Name").CellAppearance.TextHAlign = _
                       Infragistics.Win.HAlign.Left
            ' The column list holds every variety, so any stored variety shows its display text.
            ' BeforeEnterEditMode narrows what can be picked for each cell.
            Dim aVarietyListItem As ValueList = New ValueList
            For Each avariety As eVariety In [Enum].GetValues(GetType(eVariety))
                Dim aVarietyString As String = Me.mEnumConversion.GetVarietyTypeString(avariety)
                aVarietyListItem.ValueListItems.Add(avariety, aVarietyString)
            Next
            Dim aPlantTypeValueList As ValueList = New ValueList
            Dim aTypeValues As ePlantType() = CType([Enum].GetValues(GetType(ePlantType)), ePlantType())
            For Each aPlantTypeValue As ePlantType In aTypeValues
                Dim aTypeString As String = Me.mEnumConversion.GetPlantTypeString(aPlantTypeValue)
                aPlantTypeValueList.ValueListItems.Add(aPlantTypeValue, aTypeString)
            Next
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Variety").ValueList = aVarietyListItem
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Variety").Style = ColumnStyle.DropDownList

            Me.grdPlants.DisplayLayout.Bands(0).Columns("Type").ValueList = aPlantTypeValueList
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Type").Style = ColumnStyle.DropDownList
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Type").ButtonDisplayStyle = _
             Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always
            Me.grdPlants.DisplayLayout.Bands(0).Columns("Variety").ButtonDisplayStyle = _
             Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always
            Me.grdPlants.DisplayLayout.Bands(0).Columns("CustomKc").ButtonDisplayStyle = _
              Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepth").ButtonDisplayStyle = _
              Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthMeters").ButtonDisplayStyle = _
            Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always

            Me.grdPlants.DisplayLayout.Bands(0).Columns("CustomKc").PromptChar = "0"c
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepth").PromptChar = "0"c
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthMeters").PromptChar = "0"c

            ' Decimal places (format) fields 
            Me.grdPlants.DisplayLayout.Bands(0).Columns("CustomKc").Format = "N2"
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepth").Format = "N2"
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthMeters").Format = "N2"
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthInches").Format = "N2"

            ' set max values
            Me.grdPlants.DisplayLayout.Bands(0).Columns("CustomKc").MaxValue = 2.0
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepth").MaxValue = 9.99
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthInches").MaxValue = 119.88
            Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthMeters").MaxValue = 3.0449520000000003

            ' Gallons systems show root depth in inches and all others in meters, and RootDepth
            ' is hidden either way. SystemObj must be set here.
            If Me.SystemObj.WaterFlowUnit = FlowUnit_e.Gallons Then
                Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepth").Hidden = True
                Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthInches").Hidden = False
                Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthMeters").Hidden = True

            Else

                Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthInches").Hidden = True
                Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepth").Hidden = True
                Me.grdPlants.DisplayLayout.Bands(0).Columns("RootDepthMeters").Hidden = False

            End If
            ' Has its own handler so that an out-of-range saved row, for example after a delete
            ' shortened the list, does not undo the layout already applied above.
            Try
                Me.grdPlants.ActiveRowScrollRegion.FirstRow = Me.grdPlants.Rows(Me.mFirstVisibleRow)
            Catch ex As Exception
                mExceptionHandler.HandleException(ex, True)
            End Try

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Marks rows as the grid creates them. Full ET rows get an image in the Name cell. Other rows
    ''' get a marker image in CustomKc or RootDepthInches when that value does not match, and have
    ''' it cleared when it does.
    ''' </summary>
    Private Sub grdPlants_InitializeRow(ByVal sender As Object, _
                                        ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) _
    Handles grdPlants.InitializeRow
        Try

            ' Reads from a new UndeletedPlants snapshot. It is filtered the same way as the bound
            ' one, so the row index points to the same plant.
            Dim aPlant As Plant = UndeletedPlants(e.Row.Index)
            If Not aPlant Is Nothing Then
                If aPlant.IsFullET Then
                    e.Row.Cells("Name").Appearance.Image = Me.ImageList1.Images(1)
                    e.Row.Cells("Name").Appearance.ImageHAlign = HAlign.Left
                Else
                    If KcMacthesWucols(aPlant) Then
                        e.Row.Cells("CustomKc").Appearance.Image = Nothing

                    Else
                        e.Row.Cells("CustomKc").Appearance.Image = Me.ImageList1.Images(0)
                        e.Row.Cells("CustomKc").Appearance.ImageHAlign = HAlign.Left
                    End If
                    If RootDepthMatchesWucols(aPlant) Then
                        e.Row.Cells("RootDepthInches").Appearance.Image = Nothing

                    Else
                        ' The root-depth marker is placed only on the RootDepthInches cell,
                        ' whichever unit column is visible.
                        e.Row.Cells("RootDepthInches").Appearance.Image = Me.ImageList1.Images(0)
                        e.Row.Cells("RootDepthInches").Appearance.ImageHAlign = HAlign.Left
                    End If
                End If
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region " NumericUpDown Value control"
    Private Sub NumericUpDown1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles NumericUpDown1.KeyPress
        Try
            ' Any typed key marks the spinner as holding text that may not have reached Value yet,
            ' so BeforeCellDeactivate reads and commits its Text.
            Me.mIsInEditMode = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub NumericUpDown1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        NumericUpDown1.Leave
        Try
            'update values
            ChangeEditControls()
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        NumericUpDown1.ValueChanged

        Try
            ' Writes back only while the active cell is in edit mode on a numeric field. The Value
            ' set in BeforeEnterEditMode is assigned before edit mode starts, so it is not written
            ' back as a change.
            If Not Me.grdPlants.DataSource Is Nothing AndAlso _
             (Me.mEditFieldName.ToUpper = "CUSTOMKC" Or Me.mEditFieldName.ToUpper = "ROOTDEPTHINCHES" Or Me.mEditFieldName.ToUpper = "ROOTDEPTHMETERS") AndAlso _
              Me.grdPlants.ActiveCell.IsInEditMode Then
                Me.grdPlants.ActiveCell.Value = Me.NumericUpDown1.Value
                ' The value is already committed, so the Text commit in BeforeCellDeactivate is
                ' skipped.
                Me.mIsInEditMode = False
            End If
        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

    Private Sub frmEditPlantTypes_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles MyBase.Resize
        Try
            ' Resizing moves the cells, so the spinner would no longer line up with the cell it
            ' edits.
            ChangeEditControls()

        Catch ex As Exception
            mExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raised only by the plant currently held in _SelectedPlant; any data change on it sets
    ''' RefreshGrid.
    ''' </summary>
    Private Sub Plant_DataChanged(ByVal sender As Object) Handles _SelectedPlant.DataChanged
        Try
            Me.RefreshGrid = True
        Catch ex As Exception

        End Try
    End Sub

End Class
