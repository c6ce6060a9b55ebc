' Implements the layer-manager and unlinked-objects parts of the vertical tabbed strip. Deleting a
' layer first runs a check pass over the active site's database, then acts on the resulting code
' by removing the user layer or showing a message. Adding and deleting layers notify the shared
' layer manager, which raises RefreshAllLayers to other listeners so they reload their lists. The
' rest sizes the unlinked-view panel, starts drags from both tree views, and remembers the last
' selected map node for zooming. Option Compare Text makes the = comparisons here
' case-insensitive, while String.Compare(a, b) stays case-sensitive.
Option Compare Text

#Region " Imports "

Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Database

Imports L337Toolkit

#End Region 'Imports

Partial Public Class ctlVerticalTabbedStrip
    Inherits System.Windows.Forms.UserControl

#Region " CurrentSMapSurface  "

     ''' <summary>
     ''' Decides whether a layer may be deleted, and repairs layer references along the way. Objects
     ''' with no layer are moved to layer zero and skipped. Block-definition items on the named
     ''' layer are moved to layer zero rather than blocking deletion. This happens before the caller
     ''' removes the layer. Example: with no model-space object on "Roads" and two block items on
     ''' "Roads", both items move to layer zero and CanDeleteLayer is returned.
     ''' </summary>
     Private Function btnLayerDelete_Click(ByVal Name As String) As eLayerDeletionCode

        Dim bProceedWithDelete As Boolean = True
        
        Try
            
            ' Layer zero and every name in SMDB.SystemLayers are refused before the database is
            ' searched.
            If Name = SYSTEM_LAYERNAME_ZERO Then Return eLayerDeletionCode.SystemLayerUndeletable
            If SMDB.SystemLayers.Contains(Name) Then Return eLayerDeletionCode.SystemLayerUndeletable

            ' When there is no current surface or no database, all checks are skipped and the
            ' result is CanDeleteLayer.
            Dim mSurface As MapSurface = CType(CurrentSMapSurface, MapSurface)
            If mSurface IsNot Nothing Then

                Dim db As SMDB = mSurface.ActiveSite.Database
                If db IsNot Nothing Then

                    ' The first model-space object found on the layer ends the search. Any later
                    ' objects with no layer, in this or the following collections, are then not
                    ' moved to layer zero.
                    For Each gro As SMGraphicObject In db.ModelSpaceEntities.Values
                        If gro Is Nothing Then Continue For
                        If gro.GraphicProperties.Layer Is Nothing Then
                            gro.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)
                            Continue For
                        End If
                        ' Example: for Name "Roads", an entity whose layer is named "Roads"
                        ' returns LayerInUse at once.
                        If String.Compare(gro.GraphicProperties.Layer.Name, Name) = 0 Then Return eLayerDeletionCode.LayerInUse
                    Next

                    For Each gro As SMGraphicObject In db.ModelSpaceObjects.Values
                        If gro Is Nothing Then Continue For
                        If gro.GraphicProperties.Layer Is Nothing Then
                            gro.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)
                            Continue For
                        End If
                        If String.Compare(gro.GraphicProperties.Layer.Name, Name) = 0 Then Return eLayerDeletionCode.LayerInUse
                    Next

                    For Each gro As SMGraphicObject In db.ModelSpaceSubGroupBoundaries.Values
                        If gro Is Nothing Then Continue For
                        If gro.GraphicProperties.Layer Is Nothing Then
                            gro.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)
                            Continue For
                        End If
                        If String.Compare(gro.GraphicProperties.Layer.Name, Name) = 0 Then Return eLayerDeletionCode.LayerInUse
                    Next

                    ' Block contents never block deletion, because any reference to the layer
                    ' being removed is redirected to layer zero here.
                    Dim gr As GraphicObjects.SMGraphicObject
                    For Each bdef As GraphicObjects.SMBasicBlockDefinition In db.BlockLibrary.Blocks.Values
                        For Each gr In bdef.GraphicItems.Items
                            If gr.GraphicProperties.Layer IsNot Nothing Then
                                If String.Compare(gr.GraphicProperties.Layer.Name, Name) = 0 Then
                                    gr.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)
                                End If
                            Else
                                gr.GraphicProperties.Layer = SMDB.SystemLayers(SYSTEM_LAYERNAME_ZERO)
                            End If
                        Next
                    Next

                End If
            End If

            ' bProceedWithDelete keeps its initial True, so reaching this point returns
            ' CanDeleteLayer.
            If bProceedWithDelete = True Then
                Return eLayerDeletionCode.CanDeleteLayer
            Else
                Return eLayerDeletionCode.LayerInUse
            End If

        Catch ex As Exception
            mUnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' Adds the layer built by the new-layer form to the active site's user layers, then notifies
    ''' the layer manager with this control as the sender. A Nothing layer is ignored.
    ''' </summary>
    Private Sub m_frmAddNewLayer_NewLayer(ByVal sender As Object, ByVal Layer As GraphicObjects.SMLayer) Handles m_frmAddNewLayer.NewLayer
        Try
            If Layer Is Nothing Then Exit Sub
            CType(CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Add(Layer)
            m_LMGR.RefreshLayers(Me)
        Catch ex As Exception
            mUnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the single selected layer only after the check pass has approved it. Selections of
    ''' zero or more than one item do nothing.
    ''' </summary>
    Private Sub btnLayerDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLayerDelete.Click
        Try
            
            If lvwLayers.SelectedItems.Count <> 1 Then Exit Sub

            ' The list item text is trimmed so it matches the layer name that the check and the
            ' removal both use.
            Dim sName As String = Trim(lvwLayers.SelectedItems(0).Text)
            Dim lrDeleteCode As eLayerDeletionCode = btnLayerDelete_Click(sName)
            Select Case lrDeleteCode
                Case eLayerDeletionCode.CanDeleteLayer

                    CType(CurrentSMapSurface, MapSurface).ActiveSite.Database.UserLayers.Remove(sName)

                    ' This control is passed as the sender, and m_LMGR_RefreshAllLayers ignores
                    ' events from itself, so LoadLayersList must be called directly afterwards.
                    m_LMGR.RefreshLayers(Me)
                    LoadLayersList()

                Case eLayerDeletionCode.LayerInUse
                    MsgBox("You cannot delete In-Use Layers!", MsgBoxStyle.Information)

                Case eLayerDeletionCode.SystemLayerUndeletable
                    MsgBox("You cannot delete System Layers!", MsgBoxStyle.Information)

            End Select

        Catch ex As Exception
            mUnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RefreshLayerManagerPanel()
        LoadLayersList()
    End Sub

    ''' <summary>
    ''' Reloads the layer list when another sender changed the layers. Events this control triggered
    ''' are skipped, because it reloads itself.
    ''' </summary>
    Private Sub m_LMGR_RefreshAllLayers(ByVal sender As Object) Handles m_LMGR.RefreshAllLayers
        Try
            If sender.Equals(Me) Then Exit Sub
            LoadLayersList()
        Catch ex As Exception
            mUnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Places the view-by panel directly below the unlinked options panel and fills the rest of the
    ''' unlinked tab. Both tree views then fill that panel, less one pixel in each direction.
    ''' </summary>
    Private Sub ctlVerticalTabbedStrip_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            With Me.panViewByOption
                .SetBounds(0, panUnlinkedOptions.Height + panUnlinkedOptions.Top, tabUnlinked.Width, tabUnlinked.Height - panUnlinkedOptions.Height)
                mwtvwSurveyorObjects.SetBounds(0, 0, .Width - 1, .Height - 1)
                mwTVGraphicObjects.SetBounds(0, 0, .Width - 1, .Height - 1)
            End With

        Catch ex As Exception
            mUnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a drag that carries the dragged node and allows Link or Copy effects.
    ''' </summary>
    Private Sub mwtvwSurveyorObjects_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles mwtvwSurveyorObjects.ItemDrag
        Try
            Me.mwtvwSurveyorObjects.DoDragDrop(e.Item, DragDropEffects.Link Or DragDropEffects.Copy)
        Catch ex As Exception
            mUnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub mwTVGraphicObjects_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles mwTVGraphicObjects.ItemDrag
        Try
            Me.mwTVGraphicObjects.DoDragDrop(e.Item, DragDropEffects.Link Or DragDropEffects.Copy)
        Catch ex As Exception
            mUnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub
    

    ''' <summary>
    ''' Drops onto the graphic objects tree are always refused.
    ''' </summary>
    Private Sub mwTVGraphicObjects_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles mwTVGraphicObjects.DragOver
        e.Effect = DragDropEffects.None
    End Sub

    ''' <summary>
    ''' The surveyor objects tree accepts dragged data as Link or Copy.
    ''' </summary>
    Private Sub mwtvwSurveyorObjects_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles mwtvwSurveyorObjects.DragOver
        e.Effect = DragDropEffects.Link Or DragDropEffects.Copy
    End Sub

    Public Delegate Sub CloseVerticalTabbedStripEventHandler(ByVal sender As Object)
    Public Delegate Sub MinimizeVerticalTabbedStripEventHandler(ByVal sender As Object)
    Public Delegate Sub ZoomToSelectedMapNodeEventHandler(ByVal extNd As TreeNode)

    ''' <summary>
    ''' Remembers the selected node and raises ZoomToSelectedMapNode only for extended nodes that
    ''' carry a MapDBObject. An extended node without one exits and leaves the previously remembered
    ''' node in place. Any other node clears it.
    ''' </summary>
    Private Sub mwtvwSurveyorObjects_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles mwtvwSurveyorObjects.AfterSelect
        Try
            If e.Node Is Nothing Then Exit Sub

            If TypeOf e.Node Is SMExtendedTreeViewNode Then

                If CType(e.Node, SMExtendedTreeViewNode).MapDBObject Is Nothing Then Exit Sub

                mLastClickedExtendedTreeViewNode = CType(e.Node, SMExtendedTreeViewNode)
                RaiseEvent ZoomToSelectedMapNode(e.Node)
            Else
                mLastClickedExtendedTreeViewNode = Nothing
            End If
        Catch ex As Exception
            mUnexpectedErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Enum eSurveyorObjectsFilterOptions
        MGRPHierarchy
        Controller
    End Enum

    ''' <summary>
    ''' Selects which tree the unlinked tab shows. None has no view to refresh.
    ''' </summary>
    Public Enum eUnlinkedViewOptions
        None
        ByGraphicObjects
        BySurveyorMGRPs
        BySurveyorCTLRs
    End Enum

#End Region

#Region " Declarations "

    '--Unlinked.
    Private mLastClickedExtendedTreeViewNode As SMExtendedTreeViewNode
    
    Private mUnexpectedErrorHandler As UnexpectedExceptionHandler
    
#End Region 'Declarations

#Region " Properties "

#End Region 'Properties

#Region " Methods "

    ''' <summary>
    ''' Re-applies the active unlinked view without changing it. The button is disabled while the
    ''' view is rebuilt. When ActiveViewOption is None, no case matches and nothing is refreshed.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '--Unlinked.
        btnRefresh.Enabled = False
        With Me
            Select Case Me.ActiveViewOption
                Case eUnlinkedViewOptions.ByGraphicObjects
                    .mwtvwSetActiveViewRefreshOnly(eUnlinkedViewOptions.ByGraphicObjects)

                Case eUnlinkedViewOptions.BySurveyorCTLRs
                    .mwtvwSetActiveViewRefreshOnly(eUnlinkedViewOptions.BySurveyorCTLRs)

                Case eUnlinkedViewOptions.BySurveyorMGRPs
                    .mwtvwSetActiveViewRefreshOnly(eUnlinkedViewOptions.BySurveyorMGRPs)

            End Select
        End With
        btnRefresh.Enabled = True
    End Sub

#End Region 'Methods

End Class 'ctlVerticalTabbedStrip
