' Keeps the graphic-objects tree view in step with selections of graphic objects from the drawing
' database, and lets callers select nodes in it. GraphicObjectHandler and
' GraphicObjectChangeHandler each walk an SMSelection and add a tree node for each object,
' choosing the parent node by the object's parent collection and type: location, controller or
' sub-group boundaries, or model space objects. Model space entities never get a node. Top-level
' nodes are found by comparing each node's MapDBObject with the collections on Me.Database, so
' those nodes must already exist. Option Compare Text makes every = between strings here
' case-insensitive, while the String.Compare calls keep their default case-sensitive comparison.
Option Compare Text

#Region "Imports"

Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Microsoft.VisualBasic
Imports L337Toolkit

#End Region

Partial Public Class ctlVerticalTabbedStrip
    Inherits System.Windows.Forms.UserControl

#Region "Fields"

    ''' <summary>
    ''' Rests at True. GraphicObjectChangeHandler sets it to False, and SelectNode sets it to the
    ''' caller's zoomOption, only for the span of a programmatic selection. Both restore it to True
    ''' afterwards, so any code reading it during that selection sees the temporary value.
    ''' </summary>
    Private mbExpandSelected As Boolean
    ''' <summary>
    ''' Receives every exception caught in these methods, always with True as the second argument.
    ''' </summary>
    Private mbUnexpectedExceptionHandler As UnexpectedExceptionHandler

#End Region

#Region "Methods"

    ''' <summary>
    ''' Adds a node for each selected object under an existing category node, using the node each
    ''' object builds through AsTreeNode. If the tree has no top-level nodes, the object loop is
    ''' skipped and nothing is added.
    ''' </summary>
    Private Sub GraphicObjectHandler(ByVal objects As SMSelection)
        Try
            Dim tvNodes As System.Windows.Forms.TreeNodeCollection = Me.mwTVGraphicObjects.Nodes
            If Not tvNodes Is Nothing Then
                If tvNodes.Count > 0 Then

                    ' Any exception stops the loop, so objects after the failing one get no node.
                    For Each o As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject In objects
                        ' Objects without a parent have one assigned from the database first. An
                        ' object whose parent is still Nothing afterwards is skipped.
                        If o.Parent Is Nothing Then
                            Fenlazo.Surveyor.SurveyorGraphics.Tools.SMDeclarations.SetGraphicObjectParent(Me.Database, o)
                        End If

                        If Not o.Parent Is Nothing Then

                            '''Handles Model Space Entities
                            If TypeOf o.Parent Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMModelSpaceEntities Then
                            Else
                                '''Handles Model Space Objects 
                                If TypeOf o.Parent Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMModelSpaceObjects Then
                                    ''Block References will be assigned to Items in the Block Category List
                                    If TypeOf o Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockReference Then
                                        ' Block references are placed by their block definition's
                                        ' category. A reference whose definition has no category
                                        ' gets no node.
                                        Dim bc As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockCategory = CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockReference).BlockDef.BlockCategory
                                        If Not bc Is Nothing Then
                                            For Each nd As SMExtendedTreeViewNode In tvNodes
                                                ' The model space objects node is found by reference
                                                ' identity with Database.ModelSpaceObjects, not by
                                                ' its text.
                                                If nd.MapDBObject Is Me.Database.ModelSpaceObjects Then
                                                    For Each ndBC As SMExtendedTreeViewNode In nd.Nodes
                                                        If Not ndBC.MapDBObject Is Nothing Then
                                                            If TypeOf ndBC.MapDBObject Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockCategory Then
                                                                ' The category match is by object identity, unlike
                                                                ' GraphicObjectChangeHandler, which matches
                                                                ' categories by name. These loops have no Exit For,
                                                                ' so every remaining node is still visited after a
                                                                ' match.
                                                                If CType(ndBC.MapDBObject, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockCategory) Is bc Then
                                                                    'Found the Node
                                                                    Dim nodeBR As SMExtendedTreeViewNode = CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockReference).AsTreeNode
                                                                    ' SetSelectTVEvent is called before the node is
                                                                    ' added to the tree, in each branch of this method.
                                                                    SetSelectTVEvent(nodeBR, o)
                                                                    ndBC.Nodes.Add(nodeBR)

                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        End If
                                    ElseIf TypeOf o Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeMainlineGraphic Then
                                        ' Distribution pipes go under the child of the model space
                                        ' objects node whose Text equals the declared constant.
                                        ' Under Option Compare Text, that match ignores case.
                                        For Each sms As SMExtendedTreeViewNode In tvNodes
                                            If sms.MapDBObject Is Me.Database.ModelSpaceObjects Then
                                                For Each sm As SMExtendedTreeViewNode In sms.Nodes
                                                    If sm.Text = SMDeclarations.SYSTEM_OBJECTMODEL_DISTRIBUTIONPIPE Then
                                                        ' The cast to SMPipeGraphic requires the mainline
                                                        ' type to derive from it. If it doesn't, the cast
                                                        ' throws and the exception handler takes over. This
                                                        ' branch leaves MapDBObject as AsTreeNode produced
                                                        ' it, while both lateral branches set it explicitly.
                                                        Dim oP As SMExtendedTreeViewNode = CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic).AsTreeNode
                                                        SetSelectTVEvent(oP, CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic))
                                                        sm.Nodes.Add(oP)
                                                        ' Exit For leaves only the inner child loop. Other
                                                        ' top-level nodes mapped to the same collection are
                                                        ' still searched.
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Next
                                    ElseIf TypeOf o Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPressurizedLateral Then
                                        For Each sms As SMExtendedTreeViewNode In tvNodes
                                            If sms.MapDBObject Is Me.Database.ModelSpaceObjects Then
                                                For Each sm As SMExtendedTreeViewNode In sms.Nodes
                                                    If sm.Text = SMDeclarations.SYSTEM_OBJECTMODEL_PRESSURIZEDLATERAL Then
                                                        Dim oPL As SMExtendedTreeViewNode = CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic).AsTreeNode
                                                        ' Maps the node back to the lateral object, so code
                                                        ' handling the node can reach the object through
                                                        ' MapDBObject.
                                                        oPL.MapDBObject = o
                                                        SetSelectTVEvent(oPL, CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic))
                                                        sm.Nodes.Add(oPL)
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Next
                                    ElseIf TypeOf o Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMNonPressurizedLateral Then
                                        For Each sms As SMExtendedTreeViewNode In tvNodes
                                            If sms.MapDBObject Is Me.Database.ModelSpaceObjects Then
                                                For Each sm As SMExtendedTreeViewNode In sms.Nodes
                                                    If sm.Text = SMDeclarations.SYSTEM_OBJECTMODEL_NONPRESSURIZEDLATERAL Then
                                                        Dim oNPL As SMExtendedTreeViewNode = CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic).AsTreeNode
                                                        oNPL.MapDBObject = o
                                                        SetSelectTVEvent(oNPL, CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic))
                                                        sm.Nodes.Add(oNPL)
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                Else
                                    ' Boundary parents are recognised by type here, but the tree
                                    ' node is still found by identity with the matching database
                                    ' collection.
                                    If TypeOf o.Parent Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMLocationBoundaries Then
                                        For Each sn As SMExtendedTreeViewNode In tvNodes
                                            If sn.MapDBObject Is Me.Database.ModelSpaceLocationBoundaries Then
                                                ' The boundary is added under the first child of the
                                                ' boundaries node only, because Exit For ends the
                                                ' loop after one pass. A boundaries node with no
                                                ' children gets nothing.
                                                For Each snSub As SMExtendedTreeViewNode In sn.Nodes
                                                    Dim oBoundary As SMExtendedTreeViewNode = CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBoundaryGraphic).AsTreeNode
                                                    SetSelectTVEvent(oBoundary, o)
                                                    snSub.Nodes.Add(oBoundary)
                                                    Exit For
                                                Next
                                            End If
                                        Next


                                    Else
                                        ' Controller boundaries follow the same first-child
                                        ' placement as location boundaries.
                                        If TypeOf o.Parent Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMControllerBoundaries Then
                                            For Each sn As SMExtendedTreeViewNode In tvNodes
                                                If sn.MapDBObject Is Me.Database.ModelSpaceControllerBoundaries Then
                                                    For Each snSub As SMExtendedTreeViewNode In sn.Nodes
                                                        Dim oBoundary As SMExtendedTreeViewNode = CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBoundaryGraphic).AsTreeNode
                                                        SetSelectTVEvent(oBoundary, o)
                                                        snSub.Nodes.Add(oBoundary)
                                                        Exit For
                                                    Next
                                                End If
                                            Next

                                        Else
                                            ' Sub-group boundaries follow the same first-child
                                            ' placement. Boundaries of any other parent type get
                                            ' no node.
                                            If TypeOf o.Parent Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMSubGroupBoundaries Then
                                                For Each sn As SMExtendedTreeViewNode In tvNodes
                                                    If sn.MapDBObject Is Me.Database.ModelSpaceSubGroupBoundaries Then
                                                        For Each snSub As SMExtendedTreeViewNode In sn.Nodes
                                                            Dim oBoundary As SMExtendedTreeViewNode = CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBoundaryGraphic).AsTreeNode
                                                            SetSelectTVEvent(oBoundary, o)
                                                            snSub.Nodes.Add(oBoundary)
                                                            Exit For
                                                        Next
                                                    End If
                                                Next

                                            End If
                                        End If
                                    End If
                                End If

                            End If


                        End If
                    Next
                End If
            Else
                ' Reached only when the node collection reference is Nothing, not when the
                ' collection is empty. The tree is then rebuilt rather than added to.
                LoadGraphicsObjectsToTreeView()
            End If

        Catch ex As Exception
            ' Control returns here from any depth of the nested loops, so a partly processed
            ' selection leaves the nodes added so far in place.
            mbUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a node through the TreeView raises its selection events. Exceptions from those
    ''' events are handled here, so callers continue after this call.
    ''' </summary>
    Private Sub LocTVRouteGraphicObjects(ByVal trv As System.Windows.Forms.TreeView, ByVal nd As System.Windows.Forms.TreeNode)
        Try
            trv.SelectedNode = nd
        Catch ex As Exception
            mbUnexpectedExceptionHandler.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds a freshly built node for each selected object, then selects the last node added. Unlike
    ''' GraphicObjectHandler, it does not assign missing parents, places boundaries directly under
    ''' the top-level node, and matches categories by name. For example, a selection of two location
    ''' boundaries followed by one block reference adds three nodes, and the block-reference node,
    ''' added last, is the one selected.
    ''' </summary>
    Private Sub GraphicObjectChangeHandler(ByVal objects As SMSelection)
        Try
            ' BeginUpdate suspends redrawing while nodes are added and the tree is collapsed.
            ' Every path out of the Try calls EndUpdate to match it.
            Me.mwTVGraphicObjects.BeginUpdate()
            ' Collapsing first means only the paths opened by the EnsureVisible calls below stay
            ' expanded.
            Me.mwTVGraphicObjects.CollapseAll()
            Dim ndLast As TreeNode = Nothing
            For Each o As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject In objects
                With o
                    If Not o.Parent Is Nothing Then
                        ' Parents are matched by reference against the database's boundary
                        ' collections. A parent of the right type but a different instance falls
                        ' through every branch and gets no node.
                        If o.Parent Is Me.Database.ModelSpaceLocationBoundaries Then
                            For Each nd As SMExtendedTreeViewNode In Me.mwTVGraphicObjects.Nodes
                                If nd.MapDBObject Is Me.Database.ModelSpaceLocationBoundaries Then
                                    'Found the Node
                                    Dim osn As SMExtendedTreeViewNode = New SMExtendedTreeViewNode
                                    ' The node text comes from the object's ToString, and
                                    ' MapDBObject links the node back to the object.
                                    osn.Text = o.ToString
                                    osn.MapDBObject = o
                                    SetSelectTVEvent(osn, o)
                                    nd.Nodes.Add(osn)
                                    ' EnsureVisible is called on the boundaries node itself, not
                                    ' on the new child, so the new child may stay hidden until it
                                    ' is selected.
                                    nd.EnsureVisible()
                                    ndLast = osn
                                    Exit For
                                End If
                            Next
                        ElseIf o.Parent Is Me.Database.ModelSpaceControllerBoundaries Then
                            For Each nd As SMExtendedTreeViewNode In Me.mwTVGraphicObjects.Nodes
                                If nd.MapDBObject Is Me.Database.ModelSpaceControllerBoundaries Then
                                    'Found the Node
                                    Dim osn As SMExtendedTreeViewNode = New SMExtendedTreeViewNode
                                    osn.Text = o.ToString
                                    osn.MapDBObject = o
                                    SetSelectTVEvent(osn, o)
                                    nd.Nodes.Add(osn)
                                    nd.EnsureVisible()
                                    ndLast = osn
                                    Exit For
                                End If
                            Next
                        ElseIf o.Parent Is Me.Database.ModelSpaceSubGroupBoundaries Then
                            For Each nd As SMExtendedTreeViewNode In Me.mwTVGraphicObjects.Nodes
                                If nd.MapDBObject Is Me.Database.ModelSpaceSubGroupBoundaries Then
                                    'Found the Node
                                    Dim osn As SMExtendedTreeViewNode = New SMExtendedTreeViewNode
                                    osn.Text = o.ToString
                                    osn.MapDBObject = o
                                    SetSelectTVEvent(osn, o)
                                    nd.Nodes.Add(osn)
                                    nd.EnsureVisible()
                                    ndLast = osn
                                    Exit For
                                End If
                            Next
                        ElseIf o.Parent Is Me.Database.ModelSpaceObjects Then
                            ' Under the model space objects node, only children mapped to an
                            ' SMBlockCategory are considered. That includes the pipe and lateral
                            ' kinds, which must be category nodes with matching names.
                            For Each sn As SMExtendedTreeViewNode In Me.mwTVGraphicObjects.Nodes
                                If sn.MapDBObject Is Me.Database.ModelSpaceObjects Then

                                    For Each snSub As SMExtendedTreeViewNode In sn.Nodes

                                        If Not snSub.MapDBObject Is Nothing AndAlso TypeOf snSub.MapDBObject Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockCategory Then
                                            If TypeOf o Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockReference Then

                                                ' The category comparison uses the Name with
                                                ' String.Compare, which is case-sensitive despite
                                                ' Option Compare Text. The null check on
                                                ' BlockCategory comes first, so a reference without
                                                ' a category is skipped rather than throwing.
                                                If Not CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockReference).BlockDef.BlockCategory Is Nothing AndAlso String.Compare(CType(snSub.MapDBObject, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockCategory).Name, CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockReference).BlockDef.BlockCategory.Name) = 0 Then
                                                    Dim osn As SMExtendedTreeViewNode = New SMExtendedTreeViewNode
                                                    ' Block reference nodes show the block definition's
                                                    ' name instead of the object's ToString.
                                                    osn.Text = CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockReference).BlockDef.BlockName
                                                    osn.MapDBObject = o
                                                    SetSelectTVEvent(osn, o)
                                                    snSub.Nodes.Add(osn)
                                                    osn.EnsureVisible()
                                                    ndLast = osn

                                                    ' Exit For ends the category search, so each object
                                                    ' gets at most one node under a given model space
                                                    ' objects node.
                                                    Exit For
                                                End If
                                            ElseIf TypeOf o Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeMainlineGraphic Then
                                                ' Distribution pipes go under the category whose
                                                ' name equals SMObjectModel.DistributionPipe. The
                                                ' node text is that same constant, so all such pipes
                                                ' show the same label.
                                                If String.Compare(CType(snSub.MapDBObject, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockCategory).Name, SMObjectModel.DistributionPipe) = 0 Then
                                                    Dim osn As SMExtendedTreeViewNode = New SMExtendedTreeViewNode
                                                    osn.Text = SMObjectModel.DistributionPipe
                                                    osn.MapDBObject = o
                                                    SetSelectTVEvent(osn, CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic))
                                                    snSub.Nodes.Add(osn)
                                                    osn.EnsureVisible()
                                                    ndLast = osn
                                                    Exit For
                                                End If

                                            ElseIf TypeOf o Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPressurizedLateral Then
                                                ' Pressurized laterals are placed the same way,
                                                ' under the category named
                                                ' SMObjectModel.PressurizedLateral.
                                                If String.Compare(CType(snSub.MapDBObject, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockCategory).Name, SMObjectModel.PressurizedLateral) = 0 Then
                                                    Dim osn As SMExtendedTreeViewNode = New SMExtendedTreeViewNode
                                                    osn.Text = SMObjectModel.PressurizedLateral
                                                    osn.MapDBObject = o
                                                    SetSelectTVEvent(osn, CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic))
                                                    snSub.Nodes.Add(osn)
                                                    osn.EnsureVisible()
                                                    ndLast = osn
                                                    Exit For
                                                End If
                                            ElseIf TypeOf o Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMNonPressurizedLateral Then
                                                ' Non-pressurized laterals are placed the same way,
                                                ' under the category named
                                                ' SMObjectModel.NonPressurizedLateral.
                                                If String.Compare(CType(snSub.MapDBObject, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockCategory).Name, SMObjectModel.NonPressurizedLateral) = 0 Then
                                                    Dim osn As SMExtendedTreeViewNode = New SMExtendedTreeViewNode
                                                    osn.Text = SMObjectModel.NonPressurizedLateral
                                                    osn.MapDBObject = o
                                                    SetSelectTVEvent(osn, CType(o, Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic))
                                                    snSub.Nodes.Add(osn)
                                                    osn.EnsureVisible()
                                                    ndLast = osn
                                                    Exit For
                                                End If
                                            End If

                                        End If
                                    Next
                                End If
                            Next
                        ElseIf o.Parent Is Me.Database.ModelSpaceEntities Then
                            ' Model space entities move straight to the next object and get no
                            ' node.
                            Continue For
                        End If

                    End If
                End With
            Next
            ' The flag is False while ndLast is selected, so code reading it during that selection
            ' sees False.
            Me.mbExpandSelected = False

            ' If no object produced a node, the current selection is left unchanged.
            If Not ndLast Is Nothing Then
                LocTVRouteGraphicObjects(mwTVGraphicObjects, ndLast)
            End If
            ' Because LocTVRouteGraphicObjects handles its own exceptions, the flag is restored to
            ' True even if that selection fails.
            Me.mbExpandSelected = True
            Me.mwTVGraphicObjects.EndUpdate()
        Catch ex As Exception
            ' Redrawing resumes even after a failure, so the tree is not left frozen.
            Me.mwTVGraphicObjects.EndUpdate()
            mbUnexpectedExceptionHandler.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Selects nd in mwTVGraphicObjects whichever of the two known trees is passed in tv; any other
    ''' tree does nothing. zoomOption becomes the flag's value while the selection runs, and the
    ''' flag is True again afterwards in every case that completes. A Nothing nd fails at
    ''' EnsureVisible and reaches the exception handler.
    ''' </summary>
    Public Sub SelectNode(ByVal tv As System.Windows.Forms.TreeView, ByVal nd As System.Windows.Forms.TreeNode, ByVal zoomOption As Boolean)
        Try

            ' Both branches behave the same except for the Exit Sub, which ends the method at the
            ' same point it would end anyway.
            If tv Is mwTVGraphicObjects Then
                Me.mbExpandSelected = zoomOption
                Me.mwTVGraphicObjects.SelectedNode = nd
                nd.EnsureVisible()
                ' A False zoomOption is undone here, so the next selection starts from True. A
                ' True zoomOption leaves the flag unchanged.
                If Not Me.mbExpandSelected Then
                    Me.mbExpandSelected = True
                    Exit Sub
                End If
            ElseIf tv Is mwtvwSurveyorObjects Then
                Me.mbExpandSelected = zoomOption
                ' The request names the surveyor objects tree, but the node is still selected in
                ' mwTVGraphicObjects.
                Me.mwTVGraphicObjects.SelectedNode = nd
                nd.EnsureVisible()
                If Not Me.mbExpandSelected Then
                    Me.mbExpandSelected = True
                End If
            End If
        Catch ex As Exception
            ' Exceptions, including one from a Nothing nd, go to the shared handler with True,
            ' just as in the other methods.
            mbUnexpectedExceptionHandler.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

#End Region

End Class
