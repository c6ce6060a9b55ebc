' Fills the graphic-objects tree and the layer list of a vertical tabbed strip, and handles its
' layer commands. On load the control calls LoadAll and then LoadLayersList.
' LoadGraphicsObjectsToTreeView rebuilds the tree from the current database: one root for each of
' three boundary collections and one for model-space objects, which are grouped by block category
' or pipe kind. Selecting a tree node records it and can raise a zoom event. The toggle, add and
' rename buttons change layers in the active site's database or SMDB, then reload the list and
' refresh the layer manager or map surface so both show the new state.
Option Strict On

Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Database

Imports L337Toolkit

Partial Public Class ctlVerticalTabbedStrip

    Inherits System.Windows.Forms.UserControl

#Region " Private Classes "

#Region " Members "

    ''' <summary>
    ''' When True, selecting a tree node that carries a MapDBObject raises ZoomToSelectedMapNode;
    ''' when False, the selection is only recorded in m_tvwNode.
    ''' </summary>
    Private m_blnZoomToSelectedMapNode As Boolean
    ''' <summary>
    ''' Last selected tree node whose MapDBObject was not Nothing; selecting a node without one
    ''' leaves the previous value in place.
    ''' </summary>
    Private m_tvwNode As SMExtendedTreeViewNode

    ''' <summary>
    ''' Image list given to the tree after a load; the fixed ImageIndex values set in
    ''' LoadGraphicsObjectsToTreeView refer to positions in it.
    ''' </summary>
    Private m_imList As ImageList

#End Region


#Region " Friends "

#End Region

#Region " Private Cons "

#End Region

#Region " Private Shared Attributes "

    ''' <summary>
    ''' Every handler in this file passes caught exceptions here with the second argument True, so a
    ''' failure ends the handler instead of reaching the caller.
    ''' </summary>
    Private m_ExceptionHandler As UnexpectedExceptionHandler

#End Region

#End Region

#Region " Friend Methods "

    ''' <summary>
    ''' Rebuilds the whole tree on each call, so nodes that earlier calls added never remain. With
    ''' no database the tree is left empty and no image list is set.
    ''' </summary>
    Private Sub LoadGraphicsObjectsToTreeView()
        Try


            Dim SMGraphicObject As SMGraphicObject
            Dim mSpace As SMExtendedTreeViewNode
            ' Layout stays suspended from here until ResumeLayout, so clearing and re-adding many
            ' nodes does not trigger repeated layout passes.
            Me.SuspendLayout()

            'Clear the tree view first.
            mwTVGraphicObjects.Nodes.Clear()

            ' Each of the three boundary roots below follows the same pattern: the root is named
            ' by the collection's ToString, it keeps the collection as its MapDBObject, and each
            ' non-null entry is cast to SMBoundaryGraphic. An entry of any other type makes CType
            ' throw, and the rest of the load stops in the Catch.
            If (Database IsNot Nothing) Then

                ' Create a project root node
                mSpace = New SMExtendedTreeViewNode(Database.ModelSpaceLocationBoundaries.ToString)
                mSpace.MapDBObject = Database.ModelSpaceLocationBoundaries
                'Iterate through tree nodes and assign their corresponding objects
                For Each SMGraphicObject In Database.ModelSpaceLocationBoundaries.Values
                    If SMGraphicObject IsNot Nothing Then
                        ' Add the node for the features
                        AddGraphicsObjectTreeProperties(CType(SMGraphicObject, SMBoundaryGraphic).AsTreeNode, SMGraphicObject)
                        mSpace.Nodes.Add(CType(SMGraphicObject, SMBoundaryGraphic).AsTreeNode)
                    End If
                Next

                mwTVGraphicObjects.Nodes.Add(mSpace)


                '' Do MS Space tree

                '' Create a project root node
                mSpace = New SMExtendedTreeViewNode(Database.ModelSpaceControllerBoundaries.ToString)
                mSpace.MapDBObject = Database.ModelSpaceControllerBoundaries
                'Iterate through tree nodes and assign their corresponding objects
                For Each SMGraphicObject In Database.ModelSpaceControllerBoundaries.Values
                    If SMGraphicObject IsNot Nothing Then
                        ' Add the node for the features
                        AddGraphicsObjectTreeProperties(CType(SMGraphicObject, SMBoundaryGraphic).AsTreeNode, SMGraphicObject)
                        mSpace.Nodes.Add(CType(SMGraphicObject, SMBoundaryGraphic).AsTreeNode)
                    End If
                Next

                mwTVGraphicObjects.Nodes.Add(mSpace)

                '' Do MS Space tree

                '' Create a project root node
                mSpace = New SMExtendedTreeViewNode(Database.ModelSpaceSubGroupBoundaries.ToString)
                mSpace.MapDBObject = Database.ModelSpaceSubGroupBoundaries
                'Iterate through tree nodes and assign their corresponding objects
                For Each SMGraphicObject In Database.ModelSpaceSubGroupBoundaries.Values
                    If SMGraphicObject IsNot Nothing Then
                        ' Add the node for the features
                        AddGraphicsObjectTreeProperties(CType(SMGraphicObject, SMBoundaryGraphic).AsTreeNode, SMGraphicObject)
                        mSpace.Nodes.Add(CType(SMGraphicObject, SMBoundaryGraphic).AsTreeNode)
                    End If
                Next

                mwTVGraphicObjects.Nodes.Add(mSpace)

                '' Do MS Space tree

                '' Create a project root node
                mSpace = New SMExtendedTreeViewNode(Database.ModelSpaceObjects.ToString)
                mSpace.MapDBObject = Database.ModelSpaceObjects
                ' The selected image is set to the same index, so the root's icon does not change
                ' when it is selected.
                mSpace.ImageIndex = 18
                mSpace.SelectedImageIndex = mSpace.ImageIndex

                ' Maps a group name to its group node, so each block category, and each pipe kind,
                ' gets one node that collects all matching objects. Pipe kinds share this table
                ' with category names, so a category whose name equals one of the
                ' Tools.SMObjectModel pipe constants also receives those pipes.
                Dim hshGrouped As New Hashtable

                ' Load block objects.
                For Each category As SMBlockCategory In Database.BlockLibrary.BlockCategories.Values
                    ' Every library category gets a group node before any objects are placed, so
                    ' categories with no references still appear, and they appear in library
                    ' order.
                    Dim node As New SMExtendedTreeViewNode
                    node.Text = category.Name
                    node.MapDBObject = category
                    AddGraphicsObjectTreeProperties(node)
                    ' If two categories share a name, both nodes are added to the root, but only
                    ' the first is registered. All references for that name are then filed under
                    ' the first node.
                    If hshGrouped.ContainsKey(category.Name) = False Then hshGrouped.Add(category.Name, node)
                    mSpace.Nodes.Add(node)
                Next

                'Iterate through tree nodes and assign their corresponding objects
                For Each SMGraphicObject In Database.ModelSpaceObjects.Values


                    ' Add the node for the features
                    If SMGraphicObject IsNot Nothing Then
                        '' This is a special block entity
                        If TypeOf (SMGraphicObject) Is SMBlockReference Then
                            Dim ndFeatureLayer As SMExtendedTreeViewNode
                            Dim ndRefs As SMExtendedTreeViewNode

                            ' References are grouped by their definition's category name. For
                            ' example, two references whose definitions are both in a category
                            ' named Valves find the node preloaded above, take the Else branch,
                            ' and are both appended under that one node.
                            Dim category As SMBlockCategory = CType(SMGraphicObject, SMBlockReference).BlockDef.BlockCategory
                            ' A reference whose definition has no category is not filed.
                            If category Is Nothing Then Continue For

                            ' This branch runs only for a category that is not in the block
                            ' library's category list, such as one reachable only through a
                            ' definition. The first such reference creates and registers the
                            ' group, and later ones take the Else branch.
                            If hshGrouped.ContainsKey(category.Name) = False Then
                                ndFeatureLayer = New SMExtendedTreeViewNode(category.Name)
                                ndFeatureLayer.MapDBObject = category
                                AddGraphicsObjectTreeProperties(ndFeatureLayer)
                                ndRefs = CType(SMGraphicObject, SMBlockReference).AsTreeNode
                                AddGraphicsObjectTreeProperties(ndRefs, SMGraphicObject)
                                ndFeatureLayer.Nodes.Add(ndRefs)
                                mSpace.Nodes.Add(ndFeatureLayer)
                                hshGrouped.Add(category.Name, ndFeatureLayer)
                            Else
                                ndFeatureLayer = CType(hshGrouped.Item(category.Name), SMExtendedTreeViewNode)
                                ndRefs = CType(SMGraphicObject, SMBlockReference).AsTreeNode
                                AddGraphicsObjectTreeProperties(ndRefs, SMGraphicObject)
                                ndFeatureLayer.Nodes.Add(ndRefs)
                            End If
                        ElseIf TypeOf (SMGraphicObject) Is SMPipeGraphic Then
                            '' Distribution Pipe
                            If TypeOf (SMGraphicObject) Is SMPipeMainlineGraphic Then
                                Dim ndFeatureLayer As SMExtendedTreeViewNode
                                Dim ndRefs As SMExtendedTreeViewNode

                                ' The first mainline pipe creates the group under the
                                ' DistributionPipe key. Each later one finds the key and is
                                ' appended to the same node. The two lateral branches below follow
                                ' the same pattern with their own keys and icons.
                                If hshGrouped.ContainsKey(Tools.SMObjectModel.DistributionPipe) = False Then
                                    ndFeatureLayer = New SMExtendedTreeViewNode(Tools.SMObjectModel.DistributionPipe)
                                    Dim category As New SMBlockCategory(Tools.SMObjectModel.DistributionPipe)
                                    ndFeatureLayer.MapDBObject = ndFeatureLayer
                                    ndFeatureLayer.ImageIndex = 20
                                    ndFeatureLayer.SelectedImageIndex = ndFeatureLayer.ImageIndex

                                    ndRefs = CType(SMGraphicObject, SMPipeGraphic).AsTreeNode
                                    AddGraphicsObjectTreeProperties(ndRefs, CType(SMGraphicObject, SMPipeGraphic))
                                    ndFeatureLayer.Nodes.Add(ndRefs)
                                    mSpace.Nodes.Add(ndFeatureLayer)
                                    hshGrouped.Add(Tools.SMObjectModel.DistributionPipe, ndFeatureLayer)
                                Else
                                    ndFeatureLayer = CType(hshGrouped.Item(Tools.SMObjectModel.DistributionPipe), SMExtendedTreeViewNode)
                                    ndRefs = CType(SMGraphicObject, SMPipeGraphic).AsTreeNode
                                    AddGraphicsObjectTreeProperties(ndRefs, CType(SMGraphicObject, SMPipeGraphic))
                                    ndFeatureLayer.Nodes.Add(ndRefs)
                                End If
                            ElseIf TypeOf (SMGraphicObject) Is SMPressurizedLateral Then
                                Dim ndFeatureLayer As SMExtendedTreeViewNode
                                Dim ndRefs As SMExtendedTreeViewNode

                                If hshGrouped.ContainsKey(Tools.SMObjectModel.PressurizedLateral) = False Then
                                    ndFeatureLayer = New SMExtendedTreeViewNode(Tools.SMObjectModel.PressurizedLateral)
                                    Dim category As New SMBlockCategory(Tools.SMObjectModel.PressurizedLateral)
                                    ndFeatureLayer.MapDBObject = ndFeatureLayer
                                    ndFeatureLayer.ImageIndex = 21
                                    ndFeatureLayer.SelectedImageIndex = ndFeatureLayer.ImageIndex

                                    ndRefs = CType(SMGraphicObject, SMPipeGraphic).AsTreeNode
                                    AddGraphicsObjectTreeProperties(ndRefs, CType(SMGraphicObject, SMPipeGraphic))
                                    ndFeatureLayer.Nodes.Add(ndRefs)
                                    mSpace.Nodes.Add(ndFeatureLayer)
                                    hshGrouped.Add(Tools.SMObjectModel.PressurizedLateral, ndFeatureLayer)
                                Else
                                    ndFeatureLayer = CType(hshGrouped.Item(Tools.SMObjectModel.PressurizedLateral), SMExtendedTreeViewNode)
                                    ndRefs = CType(SMGraphicObject, SMPipeGraphic).AsTreeNode
                                    ndRefs.MapDBObject = SMGraphicObject
                                    AddGraphicsObjectTreeProperties(ndRefs, CType(SMGraphicObject, SMPipeGraphic))
                                    ndFeatureLayer.Nodes.Add(ndRefs)
                                End If
                            ElseIf TypeOf (SMGraphicObject) Is SMNonPressurizedLateral Then
                                Dim ndFeatureLayer As SMExtendedTreeViewNode
                                Dim ndRefs As SMExtendedTreeViewNode

                                If hshGrouped.ContainsKey(Tools.SMObjectModel.NonPressurizedLateral) = False Then
                                    ndFeatureLayer = New SMExtendedTreeViewNode(Tools.SMObjectModel.NonPressurizedLateral)
                                    Dim category As New SMBlockCategory(Tools.SMObjectModel.NonPressurizedLateral)
                                    ndFeatureLayer.MapDBObject = ndFeatureLayer
                                    ndFeatureLayer.ImageIndex = 22
                                    ndFeatureLayer.SelectedImageIndex = ndFeatureLayer.ImageIndex

                                    ndRefs = CType(SMGraphicObject, SMPipeGraphic).AsTreeNode
                                    AddGraphicsObjectTreeProperties(ndRefs, CType(SMGraphicObject, SMPipeGraphic))
                                    ndFeatureLayer.Nodes.Add(ndRefs)
                                    mSpace.Nodes.Add(ndFeatureLayer)
                                    hshGrouped.Add(Tools.SMObjectModel.NonPressurizedLateral, ndFeatureLayer)
                                Else
                                    ndFeatureLayer = CType(hshGrouped.Item(Tools.SMObjectModel.NonPressurizedLateral), SMExtendedTreeViewNode)
                                    ndRefs = CType(SMGraphicObject, SMPipeGraphic).AsTreeNode
                                    AddGraphicsObjectTreeProperties(ndRefs, CType(SMGraphicObject, SMPipeGraphic))
                                    ndFeatureLayer.Nodes.Add(ndRefs)
                                End If

                            End If
                        End If

                    End If
                Next

                ' The objects root is added last, so it follows the three boundary roots in the
                ' tree.
                mwTVGraphicObjects.Nodes.Add(mSpace)
                mwTVGraphicObjects.ImageList = m_imList
            End If
            ' ResumeLayout applies the layout held back since SuspendLayout, and Refresh then
            ' forces an immediate repaint of the rebuilt tree.
            Me.ResumeLayout()
            mwTVGraphicObjects.Refresh()
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)

        End Try
    End Sub

#End Region

#Region " Private Methods "

    Private Sub lblClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblClose.Click
        ' The strip does not close itself; it passes itself to whatever handles
        ' CloseVerticalTabbedStrip.
        RaiseEvent CloseVerticalTabbedStrip(Me)

    End Sub


    'Load the layers and the objects in the layer manager
    ' when the control loads
    Private Sub ctlVerticalTabbedStrip_Load(ByVal sender As Object, ByVal e As EventArgs) _
    Handles MyBase.Load
        Try

            ' LoadAll runs before LoadLayersList, so the layer list is filled after everything
            ' LoadAll loads.
            LoadAll()
            Call LoadLayersList()

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub trvGraphicObjects_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) _
  Handles mwTVGraphicObjects.AfterSelect
        Try

            ' Nodes of a plain TreeNode type, or nodes without a mapped database object, such as
            ' those with no MapDBObject set, change neither m_tvwNode nor raise the zoom event.
            If Not (e.Node Is Nothing) AndAlso TypeOf (e.Node) Is SMExtendedTreeViewNode Then
                If (CType(e.Node, SMExtendedTreeViewNode).MapDBObject IsNot Nothing) Then
                    m_tvwNode = CType(e.Node, SMExtendedTreeViewNode)
                    If m_blnZoomToSelectedMapNode = True Then
                        RaiseEvent ZoomToSelectedMapNode(e.Node)
                    End If
                End If
            End If
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ' Will turn on and off a layer
    Private Sub btnToggleLayerState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnToggleLayerState.Click
        Dim smlyr As SMLayer
        Dim lvi As ListViewItem

        Try
            ' Every selected item is toggled independently. With two selected layers, one on and
            ' one off, one click turns the first off and the second on.
            If lvwLayers.SelectedItems.Count > 0 Then

                For Each lvi In lvwLayers.SelectedItems
                    ' Items without a tag are skipped, and so is a tagged layer found in neither
                    ' collection; the display lists are still updated afterward.
                    If Not lvi.Tag Is Nothing Then
                        smlyr = CType(lvi.Tag, SMLayer)

                        ' Adjust the layer on/off state
                        If CType(CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Contains(smlyr) = True Then
                            CType(Me.CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Item(smlyr.Name).LayerOn = _
                                    Not CType(Me.CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Item(smlyr.Name).LayerOn

                            If CType(Me.CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Item(smlyr.Name).LayerOn = True Then
                                ' Image 0 marks a layer that is now on and image 1 one that is now
                                ' off, so the icon follows the state the flag was just flipped to.
                                lvi.ImageIndex = 0
                            Else
                                lvi.ImageIndex = 1
                            End If

                            ' Update the tagged layer state
                            smlyr = CType(Me.CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Item(smlyr.Name)
                            ' The tag is replaced with the collection's instance, so later clicks
                            ' start from the stored state.
                            lvi.Tag = smlyr

                        ElseIf SMDB.SystemLayers.Contains(smlyr) = True Then
                            SMDB.SystemLayers.Item(smlyr.Name).LayerOn = Not SMDB.SystemLayers.Item(smlyr.Name).LayerOn

                            If SMDB.SystemLayers.Item(smlyr.Name).LayerOn = True Then
                                lvi.ImageIndex = 0
                            Else
                                lvi.ImageIndex = 1
                            End If

                            ' Update the tagged layer state
                            smlyr = SMDB.SystemLayers.Item(smlyr.Name)
                            lvi.Tag = smlyr

                        End If
                    End If
                Next

                ' Effective display lists are rebuilt once after the loop rather than for each
                ' layer. Invalidate then makes the map surface repaint with the new visibility.
                CType(Me.CurrentSMapSurface, MapSurface).ActiveSite.Database.UpdateEffectiveDisplayLists()

                ' Report changes
                CType(Me.CurrentSMapSurface, MapSurface).Invalidate()
            End If
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#Region " Layer Commands "

    ''' <summary>
    ''' The dialog is modal, so the list reload and the layer-manager refresh run only after it
    ''' closes, whether a layer was added or not.
    ''' </summary>
    Private Sub AddLayer()
        Try
            m_frmAddNewLayer = New frmAddNewLayer
            ' InitForm receives the active site's database before ClientDB is set and before the
            ' dialog is shown.
            m_frmAddNewLayer.InitForm(CType(CurrentSMapSurface, MapSurface).ActiveSite.Database)
            m_frmAddNewLayer.ClientDB = ClientDB
            m_frmAddNewLayer.ShowDialog()

            Call LoadLayersList()
            Me.m_LMGR.RefreshLayers(Me)

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' AddLayer already reloads the list and refreshes the layer manager; this handler does both
    ''' once more after it returns.
    ''' </summary>
    Private Sub btnLayerAdd_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnLayerAdd.Click
        Try
            Call AddLayer()

            Me.m_LMGR.RefreshLayers(Me)
            Call LoadLayersList()


        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnRenameLayer_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnRenameLayer.Click
        Dim strNewLayerName As String
        Dim eLVC As eLayerValidationCode

        Try
            ' Renaming needs exactly one selected item. With none or several selected, nothing
            ' happens and no prompt is shown.
            If lvwLayers.SelectedItems.Count = 1 Then
                ' If the user presses Cancel, InputBox returns an empty string, and
                ' IsValidLayerName judges it like any typed name.
                strNewLayerName = InputBox("Enter new layer name.", "Rename Layer")

                'Early Exit Condition(s)
                eLVC = CType(CurrentSMapSurface, MapSurface).ActiveSite.Database.IsValidLayerName(strNewLayerName)
                Select Case eLVC
                    Case eLayerValidationCode.AlreadyExists
                        MsgBox("Layer already exists!", MsgBoxStyle.Exclamation)
                        Exit Sub
                    Case eLayerValidationCode.ContainsInvalidChar
                        MsgBox("Layer names cannot contain the following characters < > / \ : ; ? * | = ` [ ] { } """, MsgBoxStyle.OkOnly)
                        Exit Sub
                    ' IsEmptyString has no statements, so it leaves the Select and reaches the
                    ' message below. Every other case exits before that message.
                    Case eLayerValidationCode.IsEmptyString
                    Case eLayerValidationCode.Valid
                        'Rename the layer.
                        RenameLayer(Trim(lvwLayers.SelectedItems(0).Text), _
                                    strNewLayerName)

                        'Re-Load the layers and the graphic objects back up
                        Me.m_LMGR.RefreshLayers(Me)
                        Call LoadLayersList()

                        Exit Sub
                    ' Any validation code not listed above exits without a message or a change.
                    Case Else
                        Exit Sub
                End Select

                MsgBox("Layer names must be at least one character in length.", MsgBoxStyle.Information)

            End If

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Renames a user layer in the active site's database only; a layer found only in system layers
    ''' is not renamed here. It returns silently if the new name is already taken or the old name
    ''' finds no layer.
    ''' </summary>
    Private Sub RenameLayer(ByVal strOldName As String, _
                            ByVal strNewName As String)
        Dim layer As SMLayer

        Try
            '1). Exit if a layer with the new name already exists
            If (CType(Me.CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Contains(strNewName) = True) Then Exit Sub

            '2). Get layer obj
            layer = CType(Me.CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Item(strOldName)

            '3). Change name
            If (layer IsNot Nothing) Then
                ' The name is changed before the layer is removed under its old key and added
                ' again, so it is stored under the new name.
                layer.Name = strNewName
                CType(Me.CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Remove(strOldName)
                CType(Me.CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Add(layer)

                ' The list is reloaded before the selected item's text is set, so that item must
                ' still be selected after the reload.
                LoadLayersList()

                ' Update the tagged layer state
                lvwLayers.SelectedItems.Item(0).Text = strNewName
            End If

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#End Region

#Region " Embedded Methods "

#End Region

End Class
