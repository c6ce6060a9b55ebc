' Provides a layer toolbar that lists the layers of the linked map surface's active site database
' in cboLayers. It lets the user add, rename, delete and show or hide layers, and move the
' selected graphics onto the picked layer. A caller must set CurrentSMapSurface (or call
' LinkToMapSurfaceControl), and usually ClientDB, before use; most actions read
' CurrentSMapSurface.ActiveSite.Database, and a missing link there ends as an exception passed to
' m_exHandler. After a change to the layer collections the code calls m_LMGR.RefreshLayers or
' refreshes the combo, and the RefreshAllLayers and cboLayers.RefreshLayers handlers rebuild the
' list through LoadComboLayers. Under Option Compare Text the = and <> tests on layer names ignore
' case, while the String.Compare calls in DeleteLayer do not.
Option Compare Text

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools.SMDeclarations
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports L337Toolkit

''' <summary>
''' Implements IMapTranslation by passing lookups to ClientDB when it is set, so the rename prompt
''' text and anything else given this control can be translated.
''' </summary>
Public Class ctlMapLayersTbar
    Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation
#Region "Private Members"

#End Region

    'Define the map surface that this control is linked to.
    'This is defined by an enclosing mapping control and must be set to allow layers combo to 
    'function properly
    Private WithEvents _mapSurface As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface
    ''' <summary>
    ''' Declared WithEvents so that its RefreshAllLayers event reaches m_LMGR_RefreshAllLayers,
    ''' which reloads the combo; each toolbar creates its own instance.
    ''' </summary>
    Private WithEvents m_LMGR As New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.LayerMGR
    Private m_eventsEnabled As Boolean = True
    ''' <summary>
    ''' Its PublishMapEditMode event drives m_MapEditModeMGR_ModeChange, which switches the add,
    ''' rename and delete buttons on or off.
    ''' </summary>
    Public WithEvents m_MapEditModeMGR As New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR

    ''' <summary>
    ''' When this is Nothing, TranslateMapItem returns keys unchanged; the add-layer dialog receives
    ''' the same reference.
    ''' </summary>
    Private m_ClientDB As Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase

    ''' <summary>
    ''' Every catch block in the class except those in TranslateMapItem and LoadComboLayers hands
    ''' its exception here, always with True as the second argument.
    ''' </summary>
    Private m_exHandler As New UnexpectedExceptionHandler("ctlMapLayersTbar")

    ''' <summary>
    ''' Button clicks are wired with AddHandler rather than Handles clauses. AddressOf DeleteLayer
    ''' binds to the Sub overload, because only that overload matches the Click event's (sender, e)
    ''' signature.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            AddHandler btnAddLayer.Click, AddressOf btnAddLayer_Click
            AddHandler btnDeleteLayer.Click, AddressOf DeleteLayer
            AddHandler btnRenameLayer.Click, AddressOf btnRenameLayer_Click
            AddHandler btnLayerState.Click, AddressOf btnLayerState_Click

        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Because _mapSurface is WithEvents, assigning a new surface moves the MapActivated and
    ''' SelectionChanged handlers from the old surface to the new one, and assigning Nothing
    ''' detaches them.
    ''' </summary>
    Public Property CurrentSMapSurface() As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface
        Get
            Return _mapSurface
        End Get
        Set(ByVal value As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface)
            _mapSurface = value
        End Set
    End Property

    ''' <summary>
    ''' Property that sets the ClienDB property
    ''' </summary>
    ''' <value>A Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase</value>
    ''' <returns>The current Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase</returns>
    ''' <remarks></remarks>
    Public Property ClientDB() As Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase
        Get
            Return m_ClientDB
        End Get
        Set(ByVal value As Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase)
            ' The setter only stores the reference; the add-layer dialog receives whatever value
            ' is current when it opens.
            m_ClientDB = value
        End Set
    End Property

    ''' <summary>
    ''' Links this control's layer combobox to the current map control
    ''' </summary>
    ''' <param name="smapctrl">The currently active map</param>
    ''' <remarks></remarks>
    Public Sub LinkToMapSurfaceControl(ByRef smapctrl As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface)

        Try
            ' Going through the property keeps the WithEvents rewiring. The combo is not reloaded
            ' here, so it shows the old layers until LoadComboLayers runs.
            CurrentSMapSurface = smapctrl
        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try

    End Sub

#Region "Map Surface Events"

#Region "Layer Manager Events"

    ''' <summary>
    ''' Declared WithEvents so that the dialog's NewLayer event reaches m_LMGR_AddLayer. Each
    ''' AddNewLayer call assigns a new form, which moves the handler onto that instance.
    ''' </summary>
    Private WithEvents m_frmAddNewLayer As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.frmAddNewLayer

    ''' <summary>
    ''' Needs a linked surface with an active site, because InitForm reads its Database; without one
    ''' the dereference throws and the exception goes to the handler.
    ''' </summary>
    Private Sub AddNewLayer()
        Try
            m_frmAddNewLayer = New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties.frmAddNewLayer
            m_frmAddNewLayer.InitForm(CurrentSMapSurface.ActiveSite.Database)
            m_frmAddNewLayer.ClientDB = ClientDB
            ' ShowDialog blocks until the dialog closes, so any NewLayer event is handled, and the
            ' layer added and saved, before Dispose runs.
            m_frmAddNewLayer.ShowDialog()
            m_frmAddNewLayer.Dispose()
        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Renames a user layer only when no user layer already has the new name; a clash, or an old
    ''' name that is not found, does nothing and shows no message.
    ''' </summary>
    Private Sub RenameLayer(ByVal oldName As String, ByVal NewName As String)

        Try
            If CurrentSMapSurface.ActiveSite.Database.UserLayers.Contains(NewName) = False Then

                ' The layer is looked up under its old name, renamed, removed under the old name
                ' and added back. For example, renaming "Trees" to "Shrubs" checks
                ' Contains("Shrubs"), fetches "Trees", sets Name to "Shrubs", removes "Trees" and
                ' adds the object again, so later lookups by "Shrubs" find it.
                Dim lnewlayer As SMLayer = CurrentSMapSurface.ActiveSite.Database.UserLayers(oldName)

                If lnewlayer IsNot Nothing Then
                    lnewlayer.Name = NewName
                    CurrentSMapSurface.ActiveSite.Database.UserLayers.Remove(oldName)
                    CurrentSMapSurface.ActiveSite.Database.UserLayers.Add(lnewlayer)

                    ' The combo is rebuilt first, then its text is set, so the renamed entry is
                    ' the one shown.
                    cboLayers.RefreshLayersCombo()
                    cboLayers.Text = NewName

                End If

            End If

        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the visibility of the layer selected in the combo. An empty selection does nothing,
    ''' and an item that is not an SMLayer makes the CType throw, which the handler catches.
    ''' </summary>
    Private Sub ChangeLayerState()


        Try

            If cboLayers.SelectedItem Is Nothing Then
                Exit Sub
            End If

            Dim layerName As String

            layerName = Trim(cboLayers.SelectedItem.ToString())

            Dim currentlayer As SMLayer

            currentlayer = CType(cboLayers.SelectedItem, SMLayer)

            ' LayerOn is read before the surface toggles it, so the icon is set for the state the
            ' layer is about to take: a layer that is on now gets image 2, and one that is off
            ' gets image 1.
            If currentlayer.LayerOn = True Then
                DisableLayerState()
            Else
                EnableLayerState()
            End If

            ' The name passed here is the trimmed ToString of the selected item, not SMLayer.Name.
            CurrentSMapSurface.ChangeLayerState(layerName)

        Catch Ex As Exception
            m_exHandler.HandleException(Ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Click handler for the delete button. It uses the combo's Text, so a typed name is checked as
    ''' well as a picked one.
    ''' </summary>
    Private Sub DeleteLayer(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim layerName As String
            Dim fValidationCode As eLayerDeletionCode

            layerName = cboLayers.Text
            ' Overload resolution picks the Function, because the argument is a single String.
            fValidationCode = DeleteLayer(layerName)

            Select Case fValidationCode
                Case eLayerDeletionCode.ExistingLayerDeleted
                    'remove the layer
                    CurrentSMapSurface.ActiveSite.Database.UserLayers.Remove(layerName)

                    'update the layer manager
                    m_LMGR.RefreshLayers(Me)

                    'reset the combo box
                    cboLayers.Text = "0"

                ' Refused deletions leave the layer and combo unchanged and show the user no
                ' message.
                Case eLayerDeletionCode.LayerCannotBeDeleted
                    Exit Sub

                Case eLayerDeletionCode.SystemLayerCannotBeDeleted
                    Exit Sub

            End Select


        Catch Ex As Exception
            m_exHandler.HandleException(Ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Attempts to delete a layer from the database
    ''' </summary>
    ''' <param name="layerName">The name of the layer to delete</param>
    ''' <returns>A Fenlazo.Surveyor.SurveyorGraphics.Tools.eLayerDeletionCode indicating the result of the deletion operation</returns>
    ''' <remarks></remarks>
    Private Function DeleteLayer(ByVal layerName As String) As Fenlazo.Surveyor.SurveyorGraphics.Tools.eLayerDeletionCode

        ' Any exception caught in this function ends it without a Return, so the caller receives
        ' the enum's zero value.
        Dim noWarn As Boolean = True

        Try

            'The string 0 is reserved
            If layerName = SYSTEM_LAYERNAME_ZERO Then
                ' The = test above ignores case under Option Compare Text.
                Return eLayerDeletionCode.SystemLayerCannotBeDeleted
            End If

            'You cannot delete a system layer
            'Deleting any other layer would be messy, much of the system assumes that primary system layers always exist and were never readily deleted
            If SMDB.SystemLayers.Contains(layerName) Then
                ' System layers are shared through SMDB.SystemLayers across databases and are
                ' never deleted here.
                Return eLayerDeletionCode.SystemLayerCannotBeDeleted
            End If

            'See if the layer exists on the current map
            Dim _currentMapSurface As MapSurface
            _currentMapSurface = CurrentSMapSurface

            Dim L As SMGraphicObject
            Dim currentDB As SMDB
            Dim bd As SMBasicBlockDefinition

            ' With no linked surface, or no database, the scans are skipped and the code falls
            ' through to report the layer as deletable.
            If Not _currentMapSurface Is Nothing Then
                currentDB = _currentMapSurface.ActiveSite.Database
                If Not currentDB Is Nothing Then
                    With currentDB

                        ' The first model-space entity whose layer name matches blocks the
                        ' deletion at once. Graphics with no layer are moved to the zero layer
                        ' along the way, even when the deletion is refused later. String.Compare
                        ' is case-sensitive, so deleting "trees" is not blocked by an entity on
                        ' "Trees".
                        For Each L In .ModelSpaceEntities.Values
                            If Not L Is Nothing Then
                                If Not L.GraphicProperties.Layer Is Nothing Then
                                    If String.Compare(L.GraphicProperties.Layer.Name, layerName) <> 0 Then Continue For
                                    Return eLayerDeletionCode.LayerCannotBeDeleted
                                Else

                                    'set the layer to zero
                                    L.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)

                                End If

                            End If
                        Next

                        ' Applies the same rule as the entity scan to model-space objects: a match
                        ' blocks the deletion, and a missing layer becomes the zero layer.
                        For Each L In .ModelSpaceObjects.Values
                            If Not L Is Nothing Then
                                If Not L.GraphicProperties.Layer Is Nothing Then
                                    If String.Compare(L.GraphicProperties.Layer.Name, layerName) <> 0 Then Continue For
                                    Return eLayerDeletionCode.LayerCannotBeDeleted
                                Else
                                    L.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)

                                End If
                            End If

                        Next

                        ' Applies the same rule to sub-group boundaries, the last collection that
                        ' can block a deletion.
                        For Each L In .ModelSpaceSubGroupBoundaries.Values
                            If Not L Is Nothing Then
                                If Not L.GraphicProperties.Layer Is Nothing Then
                                    If String.Compare(L.GraphicProperties.Layer.Name, layerName) <> 0 Then Continue For
                                    Return eLayerDeletionCode.LayerCannotBeDeleted
                                Else
                                    L.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)

                                End If
                            End If
                        Next

                        ' Items inside block definitions never block a deletion. Items on the
                        ' layer, and items with no layer, are moved to the zero layer before the
                        ' caller removes the layer from UserLayers.
                        For Each bd In .BlockLibrary.Blocks.Values
                            For Each L In bd.GraphicItems.Items
                                If Not L.GraphicProperties.Layer Is Nothing Then
                                    If String.Compare(L.GraphicProperties.Layer.Name, layerName) = 0 Then
                                        L.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)
                                    End If
                                Else
                                    L.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)
                                End If
                            Next
                        Next
                    End With
                End If
            End If

            ' Reaching this point means none of the entities, objects or sub-group boundaries
            ' scanned above uses the layer, so the deletion is reported as allowed.
            If noWarn Then
                Return eLayerDeletionCode.ExistingLayerDeleted
            Else
                Return eLayerDeletionCode.LayerCannotBeDeleted
            End If


        Catch Ex As Exception
            m_exHandler.HandleException(Ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Display mode disables rename, add and delete; every other mode enables them. The layer
    ''' visibility button is never touched here.
    ''' </summary>
    Private Sub m_MapEditModeMGR_ModeChange(ByVal m As eMapHostApplicationMode) Handles m_MapEditModeMGR.PublishMapEditMode

        Try

            If m = eMapHostApplicationMode.Display Then

                btnRenameLayer.Enabled = False
                btnAddLayer.Enabled = False
                btnDeleteLayer.Enabled = False

            Else
                btnRenameLayer.Enabled = True
                btnAddLayer.Enabled = True
                btnDeleteLayer.Enabled = True

            End If


        Catch Ex As Exception
            m_exHandler.HandleException(Ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Sets the "layer on" icon, at index 1 of the button's image list; DisableLayerState uses
    ''' index 2.
    ''' </summary>
    Private Sub EnableLayerState()


        Try
            btnLayerState.ImageIndex = 1

        Catch Ex As Exception
            m_exHandler.HandleException(Ex, True)
        End Try

    End Sub

    Private Sub DisableLayerState()


        Try
            ' Index 2 marks a hidden layer; ChangeLayerState and the combo's commit handler choose
            ' between the two indexes.
            btnLayerState.ImageIndex = 2

        Catch Ex As Exception
            m_exHandler.HandleException(Ex, True)
        End Try

    End Sub

#End Region


    Private Sub btnLayerState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' ChangeLayerState catches its own exceptions, so this outer catch only sees failures
            ' in the call itself.
            ChangeLayerState()
        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region "IMapTranslation Interface"
    ''' <summary>
    ''' Returns the key unchanged when ClientDB is not set, and an empty string when the lookup
    ''' throws.
    ''' </summary>
    Function TranslateMapItem(ByVal key As System.String) As System.String Implements IMapTranslation.TranslateMapItem
        Try
            If Not ClientDB Is Nothing Then
                Return ClientDB.TranslateMapItem(key)
            Else
                Return key
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Renames the layer selected in the combo to a name typed into an input box; nothing happens
    ''' without a selection.
    ''' </summary>
    Private Sub btnRenameLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            If cboLayers.SelectedItem Is Nothing Then
                Exit Sub
            End If

            Dim layerName As String
            Dim validationcode As eLayerValidationCode

            ' The prompt and title come from TranslateMapItem, so without ClientDB the raw keys
            ' themselves are shown.
            layerName = InputBox(TranslateMapItem("SMGP_LAYNAME_123"), _
                TranslateMapItem("SMAP_RENAME_174"))

            validationcode = CurrentSMapSurface.ActiveSite.Database.IsValidLayerName(layerName)
            ' Only the Valid code carries on to the rename; every other code, including unknown
            ' ones, leaves silently.
            Select Case validationcode
                Case eLayerValidationCode.CodeExists
                    Exit Sub
                Case eLayerValidationCode.InvalidCharacter
                    Exit Sub
                Case eLayerValidationCode.NoCode
                    Exit Sub
                Case eLayerValidationCode.Valid
                Case Else
                    Exit Sub
            End Select

            ' Only SMLayer items are renamed. RenameLayer itself then refuses names already used
            ' by a user layer.
            If TypeOf cboLayers.SelectedItem Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMLayer Then
                Dim lname As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMLayer
                lname = CType(cboLayers.SelectedItem, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMLayer)

                RenameLayer(Trim(lname.Name), layerName)
                ' The rename has already refreshed the combo; this call also tells the layer
                ' manager.
                m_LMGR.RefreshLayers(Me)

            End If

        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub btnAddLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' AddNewLayer catches its own exceptions, so this catch only sees failures in the call
            ' itself.
            AddNewLayer()
        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Handles the add-layer dialog's NewLayer event, despite the handler's name. It adds the layer
    ''' to the current user layers, saves the surface with False as the argument, then refreshes
    ''' through the layer manager.
    ''' </summary>
    Private Sub m_LMGR_AddLayer(ByVal Sender As Object, ByVal NewLayer As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMLayer) Handles m_frmAddNewLayer.NewLayer

        Try

            CurrentSMapSurface.ActiveSite.Database.UserLayers.Add(NewLayer)
            CurrentSMapSurface.SaveToFile(False)
            m_LMGR.RefreshLayers(Me)

        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the layer manager raises RefreshAllLayers and rebuilds the combo from the current
    ''' database.
    ''' </summary>
    Private Sub m_LMGR_RefreshAllLayers(ByVal Sender As Object) Handles m_LMGR.RefreshAllLayers

        Try
            LoadComboLayers()

        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Each time a map is activated while the combo already holds items, the database's active
    ''' layer is reset to "0" and that layer is selected. An empty combo is left as it is, and the
    ''' guards skip maps with no site or database.
    ''' </summary>
    Private Sub _mapSurface_MapActivated(ByVal sender As Object, ByVal mapname As String) Handles _mapSurface.MapActivated
        Try
            If cboLayers.Items.Count > 0 Then
                If CurrentSMapSurface Is Nothing Then Exit Sub
                If CurrentSMapSurface.ActiveSite Is Nothing Then Exit Sub
                If CurrentSMapSurface.ActiveSite.Database Is Nothing Then Exit Sub
                CurrentSMapSurface.ActiveSite.Database.SetActiveLayer("0")
                ' This sets SelectedItem in code, so SelectionChangeCommitted does not fire and no
                ' selected graphics change layer.
                cboLayers.SelectedItem = CurrentSMapSurface.ActiveSite.Database.ActiveLayer
            End If
        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the layer of the most recently added object in the selection; an empty selection
    ''' leaves the combo as it is.
    ''' </summary>
    Private Sub _mapSurface_SelectionChanged(ByVal sender As System.Object, ByVal e As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.SelectionChangedEventArgs) Handles _mapSurface.SelectionChanged
        Try
            Dim LastGraphicObject As SMGraphicObject
            Dim l As SMSelection

            'Retrieve the grpoup of items that are considered selected
            l = e.CurrentSelection
            If l.Count = 0 Then Exit Sub

            'get last item selected
            LastGraphicObject = l(l.Count - 1)

            'now that we probably have the item retrieve the layer for this object
            cboLayers.Text = LastGraphicObject.GraphicProperties.Layer.Name

        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fires only when the user picks an entry. It makes that layer active, updates the visibility
    ''' icon, and moves the selected graphics onto the layer where each graphic's type allows it.
    ''' </summary>
    Private Sub cboLayers_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLayers.SelectionChangeCommitted

        Dim Lio As SMGraphicObject
        Dim LayerChanged As Boolean

        Try

            If cboLayers.SelectedItem Is Nothing Then
                Exit Sub
            End If

            ' An item that is not an SMLayer makes this cast throw, which the handler catches;
            ' nothing below runs in that case.
            Dim newLayer As SMLayer = CType(cboLayers.SelectedItem, SMLayer)

            ' The picked layer becomes active here at once, selection or not; system and zero
            ' layers also become the layer of the current graphic properties. Or evaluates both sides.
            If newLayer.LayerType = eLayerType.System Or _
                newLayer.Equals(SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)) Then
                CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.Layer = CurrentSMapSurface.ActiveSite.Database.SetActiveLayer(newLayer.Name)
            Else
                CurrentSMapSurface.ActiveSite.Database.SetActiveLayer(newLayer.Name)
            End If

            ' Unlike ChangeLayerState, this shows the layer's current state: on gives image 1, off
            ' gives image 2.
            If newLayer.LayerOn Then
                EnableLayerState()
            Else
                DisableLayerState()
            End If

            ' Graphics are moved only when something is selected and the combo has a real index.
            If CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 AndAlso cboLayers.SelectedIndex <> -1 Then

                If Not CurrentSMapSurface Is Nothing Then

                    Dim newUserLayer As SMLayer

                    ' User layers are handled here; names found only among the system layers go to
                    ' the Else branch, which applies the same rules.
                    If CurrentSMapSurface.ActiveSite.Database.UserLayers.Contains(newLayer) Then
                        newUserLayer = CurrentSMapSurface.ActiveSite.Database.UserLayers(newLayer.Name)
                        If Not newUserLayer Is Nothing Then
                            ' This reads LastPublishedEditMode through the MapEditModeMGR type,
                            ' not through m_MapEditModeMGR. In Display mode no graphics are moved,
                            ' but the active layer is still set below.
                            If MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.Display Then
                                For Each Lio In CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                                    ' Graphics already on the layer are skipped. Location and
                                    ' controller boundaries are never moved. Management groups and
                                    ' sub-group boundaries move only to an SMMGRPLayer. Pipes move
                                    ' only to pipe layers, with the lateral exclusions below, and
                                    ' every other graphic moves to any layer that is neither a
                                    ' pipe nor a control zone layer. For example, picking a user
                                    ' SMPipeLayer named "Zone A Pipes" moves a mainline and a
                                    ' pressurized lateral but leaves a block reference where it
                                    ' is.
                                    If Lio.GraphicProperties.Layer.Name <> newUserLayer.Name Then
                                        If TypeOf Lio Is SMLocationBoundaryGraphic Then
                                        ElseIf TypeOf Lio Is SMControllerBoundaryGraphic Then
                                        ElseIf TypeOf Lio Is SMManagementGroupGraphic Then
                                            If TypeOf newUserLayer Is SMPipeLayer Then
                                            ElseIf TypeOf newUserLayer Is SMMGRPLayer Then
                                                Lio.GraphicProperties.Layer = newUserLayer
                                            End If
                                        ElseIf TypeOf Lio Is SMSubGroupBoundaryGraphic Then
                                            If TypeOf newUserLayer Is SMPipeLayer Then
                                            ElseIf TypeOf newUserLayer Is SMMGRPLayer Then
                                                Lio.GraphicProperties.Layer = newUserLayer
                                            End If
                                        ElseIf TypeOf Lio Is SMPipeGraphic Then
                                            ' Pipe graphics that are neither mainlines nor one of
                                            ' the two lateral types fall through this chain
                                            ' unchanged.
                                            If TypeOf Lio Is SMPipeMainlineGraphic Then
                                                If TypeOf newUserLayer Is SMPipeLayer Then
                                                    ' Mainlines go to any pipe layer except the two
                                                    ' lateral layers. That test compares names ignoring
                                                    ' case, whereas the lateral branches below compare
                                                    ' layer objects with Equals.
                                                    If Not newUserLayer.Name = SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES And _
                                                        Not newUserLayer.Name = SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES Then
                                                        Lio.GraphicProperties.Layer = newUserLayer
                                                    End If
                                                End If
                                            ElseIf TypeOf Lio Is SMPressurizedLateral Then
                                                If TypeOf newUserLayer Is SMPipeLayer Then
                                                    ' A pressurized lateral refuses the distribution and
                                                    ' non-pressurized lateral system layers. The mirror
                                                    ' rule for non-pressurized laterals follows.
                                                    Dim c1 As Boolean = newUserLayer.Equals(Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB.SystemLayers(SYSTEM_LAYERNAME_DISTRIBUTION_PIPES))
                                                    Dim c2 As Boolean = newUserLayer.Equals(Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB.SystemLayers(SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES))

                                                    If Not c1 And Not c2 Then
                                                        Lio.GraphicProperties.Layer = newUserLayer
                                                    End If
                                                End If
                                            ElseIf TypeOf Lio Is SMNonPressurizedLateral Then
                                                If TypeOf newUserLayer Is SMPipeLayer Then
                                                    Dim c1 As Boolean = newUserLayer.Equals(Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB.SystemLayers(SYSTEM_LAYERNAME_DISTRIBUTION_PIPES))
                                                    Dim c2 As Boolean = newUserLayer.Equals(Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB.SystemLayers(SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES))

                                                    If Not c1 And Not c2 Then
                                                        Lio.GraphicProperties.Layer = newUserLayer
                                                    End If
                                                End If
                                            End If
                                        ElseIf TypeOf Lio Is SMBlockReference Then

                                            ' The ElseIf order matters: a block reference that
                                            ' also matched an earlier type test would be handled
                                            ' by that earlier branch instead.
                                            If Not TypeOf newUserLayer Is SMPipeLayer And Not TypeOf newUserLayer Is SMControlZoneLayer Then
                                                Lio.GraphicProperties.Layer = newUserLayer
                                            End If
                                        Else
                                            If Not TypeOf newUserLayer Is SMPipeLayer And Not TypeOf newUserLayer Is SMControlZoneLayer Then
                                                Lio.GraphicProperties.Layer = newUserLayer
                                            End If
                                        End If
                                        LayerChanged = True
                                    End If

                                Next
                            End If
                            ' Sets the active layer a second time after the loop, so the chosen
                            ' user layer is active whether or not any graphic moved.
                            CurrentSMapSurface.ActiveSite.Database.SetActiveLayer(newUserLayer.Name)
                        End If
                    Else
                        'check if it is a system layer
                        If SMDB.SystemLayers.Contains(newLayer.Name) Then
                            newUserLayer = SMDB.SystemLayers(newLayer.Name)
                            If Not newUserLayer Is Nothing Then
                                If MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.Display Then
                                    For Each Lio In CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                                        ' Applies the same type rules as the user-layer loop
                                        ' above, but assigns the shared system layer object.
                                        If Lio.GraphicProperties.Layer.Name <> newUserLayer.Name Then
                                            If TypeOf Lio Is SMLocationBoundaryGraphic Then
                                            ElseIf TypeOf Lio Is SMControllerBoundaryGraphic Then
                                            ElseIf TypeOf Lio Is SMManagementGroupGraphic Then
                                                If TypeOf newUserLayer Is SMPipeLayer Then
                                                ElseIf TypeOf newUserLayer Is SMMGRPLayer Then
                                                    Lio.GraphicProperties.Layer = newUserLayer
                                                End If
                                            ElseIf TypeOf Lio Is SMSubGroupBoundaryGraphic Then
                                                If TypeOf newUserLayer Is SMPipeLayer Then
                                                ElseIf TypeOf newUserLayer Is SMMGRPLayer Then
                                                    Lio.GraphicProperties.Layer = newUserLayer
                                                End If
                                            ElseIf TypeOf Lio Is SMPipeGraphic Then
                                                If TypeOf Lio Is SMPipeMainlineGraphic Then
                                                    If TypeOf newUserLayer Is SMPipeLayer Then
                                                        If Not newUserLayer.Name = SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES And _
                                                            Not newUserLayer.Name = SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES Then
                                                            Lio.GraphicProperties.Layer = newUserLayer
                                                        End If
                                                    End If
                                                ElseIf TypeOf Lio Is SMPressurizedLateral Then
                                                    If TypeOf newUserLayer Is SMPipeLayer Then
                                                        Dim c1 As Boolean = newUserLayer.Equals(Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB.SystemLayers(SYSTEM_LAYERNAME_DISTRIBUTION_PIPES))
                                                        Dim c2 As Boolean = newUserLayer.Equals(Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB.SystemLayers(SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES))

                                                        If Not c1 And Not c2 Then
                                                            Lio.GraphicProperties.Layer = newUserLayer
                                                        End If
                                                    End If
                                                ElseIf TypeOf Lio Is SMNonPressurizedLateral Then
                                                    If TypeOf newUserLayer Is SMPipeLayer Then
                                                        Dim c1 As Boolean = newUserLayer.Equals(Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB.SystemLayers(SYSTEM_LAYERNAME_DISTRIBUTION_PIPES))
                                                        Dim c2 As Boolean = newUserLayer.Equals(Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB.SystemLayers(SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES))

                                                        If Not c1 And Not c2 Then
                                                            Lio.GraphicProperties.Layer = newUserLayer
                                                        End If
                                                    End If
                                                End If
                                            ElseIf TypeOf Lio Is SMBlockReference Then

                                                If Not TypeOf newUserLayer Is SMPipeLayer And Not TypeOf newUserLayer Is SMControlZoneLayer Then
                                                    Lio.GraphicProperties.Layer = newUserLayer
                                                End If
                                            Else
                                                If Not TypeOf newUserLayer Is SMPipeLayer And Not TypeOf newUserLayer Is SMControlZoneLayer Then
                                                    Lio.GraphicProperties.Layer = newUserLayer
                                                End If
                                            End If
                                            LayerChanged = True
                                        End If

                                    Next
                                End If
                                ' Sets the active layer a second time after the loop, as in the
                                ' user-layer branch.
                                CurrentSMapSurface.ActiveSite.Database.SetActiveLayer(newUserLayer.Name)
                            End If
                        End If

                    End If

                End If
            End If

            ' Redraws the map on every path that gets this far, including when nothing was
            ' selected.
            CurrentSMapSurface.Refresh()

        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' The combo's own RefreshLayers event rebuilds the list through LoadComboLayers.
    ''' </summary>
    Private Sub cboLayers_RefreshLayers() Handles cboLayers.RefreshLayers
        Try
            LoadComboLayers()
        Catch ex As Exception
            m_exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from scratch. With no surface, site or database it returns before
    ''' touching the list, so the old items stay.
    ''' </summary>
    Public Sub LoadComboLayers()

        Dim values As SMLayer

        Try
            If CurrentSMapSurface Is Nothing Then Exit Sub
            If CurrentSMapSurface.ActiveSite Is Nothing Then Exit Sub
            If CurrentSMapSurface.ActiveSite.Database Is Nothing Then Exit Sub

            Me.SuspendLayout()
            ' Sorting is turned off so the order in which items are added is kept: system layers
            ' in SortedValuesByType order first, then user layers in collection order.
            cboLayers.Sorted = False
            ' Clearing the items also drops the current selection, and nothing here restores it.
            cboLayers.Items.Clear()

            For Each values In SMDB.SystemLayers.SortedValuesByType

                cboLayers.Items.Add(values)

            Next

            For Each values In CurrentSMapSurface.ActiveSite.Database.UserLayers.Values

                cboLayers.Items.Add(values)

            Next


            ' Exceptions in this method are swallowed without reaching m_exHandler, and an
            ' exception raised after SuspendLayout skips this call.
            Me.ResumeLayout()
        Catch ex As Exception

        End Try

    End Sub

End Class
