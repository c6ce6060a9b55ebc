' Keeps the strip's tree views in step with changes to graphics and surveyor data.
' RefreshTreeViews is the entry point: it picks a reaction from the change type, such as
' rebuilding the active view, refreshing image indexes on selected graphic nodes, or a full
' LoadAll, and then always passes the surveyor objects to RefreshSurveyorNodes. LoadSurveyorTree
' builds the surveyor tree with management groups at the top, sub groups under them and stations
' under those, using m_UnplacedStations as a work list it shrinks as each group/location pair is
' handled. Option Compare Text makes the key comparisons below case-insensitive.
Option Compare Text
Option Explicit On
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools

Partial Public Class ctlVerticalTabbedStrip
    Inherits System.Windows.Forms.UserControl

#Region "Property Page Display Fields Declarations"

    ''' <summary>
    ''' The view that LoadAll rebuilds; nothing in this file assigns it.
    ''' </summary>
    Private m_LoadAllViewOption As eUnlinkedViewOptions
    ''' <summary>
    ''' Stations not yet placed in the surveyor tree. LoadSurveyorTree fills it from the loaded
    ''' station list and removes entries as it places each management group and location group pair.
    ''' </summary>
    Private m_UnplacedStations As ArrayList

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' For each selected object that has a parent, finds its tree node through the graphic's own
    ''' AsTreeNode and resets that node's image. The parent's boundary type is tested before the
    ''' object's own type. Objects with no parent are skipped. One exception ends the loop, so the
    ''' objects after it keep their old images.
    ''' </summary>
    Private Sub UpdateSelectionNodes(ByVal objs As SMSelection)
        Try
            Dim TVNodesToModify As New ArrayList

            For Each sObj As SMGraphicObject In objs
                If Not (sObj.Parent Is Nothing) Then
                    If TypeOf sObj.Parent Is SMLocationBoundaries Then
                        Setup_ExtendedTreeViewNode_ImageIndex(DirectCast(sObj, SMBoundaryGraphic).AsTreeNode, sObj)

                    ElseIf TypeOf sObj.Parent Is SMControllerBoundaries Then

                        Setup_ExtendedTreeViewNode_ImageIndex(DirectCast(sObj, SMBoundaryGraphic).AsTreeNode, sObj)
                    ElseIf TypeOf sObj.Parent Is SMSubGroupBoundaries Then

                        Setup_ExtendedTreeViewNode_ImageIndex(DirectCast(sObj, SMBoundaryGraphic).AsTreeNode, sObj)

                    ElseIf TypeOf sObj Is SMBlockReference Then
                        ' A pipe graphic also passes the SMBlockReference test, so it is checked
                        ' first and handed over with its own type, which lets the pipe form of the
                        ' image setup be chosen.
                        If TypeOf sObj Is SMPipeGraphic Then
                            Setup_ExtendedTreeViewNode_ImageIndex(DirectCast(sObj, SMPipeGraphic).AsTreeNode, DirectCast(sObj, SMPipeGraphic))
                        Else
                            Setup_ExtendedTreeViewNode_ImageIndex(DirectCast(sObj, SMBlockReference).AsTreeNode, sObj)
                        End If


                    End If ' if object isn't parent child 
                Else ' object is parent
                    ' do nothing at this time
                End If
            Next
        Catch ex As Exception
            m_ExHandler.HandleException(ex, True)

        End Try
    End Sub

    Private Sub RefreshGraphicObjectNodes(ByRef coll As ICollection)
        Try

        Catch ex As Exception
            m_ExHandler.HandleException(ex, True)

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the views that a given change type affects. RefreshSurveyorNodes runs after every
    ''' branch, including None and Empty. It does nothing when survObjs is left as Nothing, or when
    ''' the active view is neither of the surveyor views. An exception inside a branch skips that
    ''' surveyor refresh.
    ''' </summary>
    Public Overloads Sub RefreshTreeViews(ByVal objs As SMSelection, ByVal emct As eLinkToolboxChangeType, Optional ByVal survObjs As ICollection = Nothing)
        Try
            Select Case emct
                Case eLinkToolboxChangeType.AlarmAction_Add
                    GraphicObjectHandler(objs)

                Case eLinkToolboxChangeType.LayerAdded
                    ' A new layer rebuilds whichever view is active, by passing its own option
                    ' back in. With None, nothing is rebuilt.
                    Select Case Me.ActiveViewOption
                        Case eUnlinkedViewOptions.ByGraphicObjects

                            mwtvwSetActiveViewRefreshOnly(eUnlinkedViewOptions.ByGraphicObjects)
                        Case eUnlinkedViewOptions.BySurveyorCTLRs

                            mwtvwSetActiveViewRefreshOnly(eUnlinkedViewOptions.BySurveyorCTLRs)
                        Case eUnlinkedViewOptions.BySurveyorMGRPs

                            mwtvwSetActiveViewRefreshOnly(eUnlinkedViewOptions.BySurveyorMGRPs)
                        Case eUnlinkedViewOptions.None

                    End Select

                ' A property added or edited changes only the images of existing nodes, so those
                ' nodes are updated in place instead of rebuilding the tree.
                Case eLinkToolboxChangeType.ObjectProperty_Add, eLinkToolboxChangeType.ObjectProperty_Edit
                    UpdateSelectionNodes(objs)
                Case eLinkToolboxChangeType.None
                Case eLinkToolboxChangeType.Empty
                Case eLinkToolboxChangeType.LoadAll
                    Me.LoadAll()
            End Select

            RefreshSurveyorNodes(survObjs)

        Catch ex As Exception
            m_ExHandler.HandleException(ex, True)

        End Try

    End Sub

#Region "Load"

    ''' <summary>
    ''' Finds the node for each linkable object by walking mwtvwSurveyorObjects from its top-level
    ''' nodes and matching ClientKey, then resets that node's image. Controllers are matched at the
    ''' top level, sub groups one level down, and stations two levels down inside the matching sub
    ''' group. Objects that are not ILinkableClientObject are skipped. Every matching node is
    ''' updated, not just the first.
    ''' </summary>
    Private Sub RefreshSurveyorNodes(ByRef coll As ICollection)

        If Me.ActiveViewOption = eUnlinkedViewOptions.BySurveyorCTLRs Then
            If Not coll Is Nothing Then
                For Each sObj As Object In coll
                    If TypeOf sObj Is ILinkableClientObject Then
                        ''populate branch here in relation to task task property pages
                        With mwtvwSurveyorObjects
                            For Each n As SMExtendedTreeViewNode In .Nodes
                                If TypeOf sObj Is ILinkableControllerObject Then
                                    If n.ClientKey = CType(sObj, ILinkableControllerObject).Key Then

                                        Setup_ExtendedTreeViewNode_ImageIndex(n, CType(sObj, ILinkableControllerObject))
                                    End If
                                ElseIf TypeOf sObj Is ILinkableStationObject Then
                                    For Each subGNode As SMExtendedTreeViewNode In n.Nodes
                                        ' Builds the sub group key from the station's two group
                                        ' IDs. For example, management group 3 and location group
                                        ' 7 give SubGroupKey followed by "3-7". A station node is
                                        ' only searched for under the sub group node whose
                                        ' ClientKey equals this key.
                                        Dim sKey As String = CentralObjectKeys.SubGroupKey & CType(sObj, ILinkableStationObject).ManagementGroupID_Readonly & "-" & CType(sObj, ILinkableStationObject).LocationGroupID_Readonly
                                        If sKey = subGNode.ClientKey Then
                                            For Each cNode As SMExtendedTreeViewNode In subGNode.Nodes
                                                If cNode.ClientKey = CType(sObj, ILinkableStationObject).Key Then

                                                    Setup_ExtendedTreeViewNode_ImageIndex(cNode, CType(sObj, ILinkableStationObject))
                                                End If
                                            Next
                                        End If
                                    Next
                                ElseIf TypeOf sObj Is ILinkableHeadObject Then

                                ElseIf TypeOf sObj Is ILinkableSubGroupObject Then
                                    For Each sNode As SMExtendedTreeViewNode In n.Nodes
                                        If sNode.ClientKey = CType(sObj, ILinkableSubGroupObject).Key Then

                                            Setup_ExtendedTreeViewNode_ImageIndex(sNode, CType(sObj, ILinkableSubGroupObject))
                                        End If
                                    Next
                                End If
                            Next

                        End With
                    End If

                Next
            End If
        ElseIf Me.ActiveViewOption = eUnlinkedViewOptions.BySurveyorMGRPs Then
            ' The management group view has the same layout, but controller nodes are not
            ' refreshed here. Head objects are not refreshed in either view.
            If Not coll Is Nothing Then
                For Each sObj As Object In coll
                    If TypeOf sObj Is ILinkableClientObject Then
                        ''populate branch here in relation to task task property pages
                        With mwtvwSurveyorObjects
                            For Each n As SMExtendedTreeViewNode In .Nodes
                                If TypeOf sObj Is ILinkableControllerObject Then

                                ElseIf TypeOf sObj Is ILinkableStationObject Then
                                    For Each subGNode As SMExtendedTreeViewNode In n.Nodes
                                        Dim sKey As String = CentralObjectKeys.SubGroupKey & CType(sObj, ILinkableStationObject).ManagementGroupID_Readonly & "-" & CType(sObj, ILinkableStationObject).LocationGroupID_Readonly
                                        If sKey = subGNode.ClientKey Then
                                            For Each cNode As SMExtendedTreeViewNode In subGNode.Nodes
                                                If cNode.ClientKey = CType(sObj, ILinkableStationObject).Key Then

                                                    Setup_ExtendedTreeViewNode_ImageIndex(cNode, CType(sObj, ILinkableStationObject))
                                                End If
                                            Next
                                        End If
                                    Next
                                ElseIf TypeOf sObj Is ILinkableHeadObject Then

                                ElseIf TypeOf sObj Is ILinkableSubGroupObject Then
                                    For Each sNode As SMExtendedTreeViewNode In n.Nodes
                                        If sNode.ClientKey = CType(sObj, ILinkableSubGroupObject).Key Then

                                            Setup_ExtendedTreeViewNode_ImageIndex(sNode, CType(sObj, ILinkableSubGroupObject))
                                        End If
                                    Next
                                End If
                            Next

                        End With
                    End If

                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the active tree only when both ClientDB and Database are set. Otherwise it disables
    ''' the layer edit panel. LoadLayersList runs in both cases.
    ''' </summary>
    Public Sub LoadAll()
        Try
            If Not Me.ClientDB Is Nothing AndAlso Not Me.Database Is Nothing Then
                mwtvwSetActiveViewRefreshOnly(m_LoadAllViewOption)

                panelLayerEdit.Enabled = True
            Else
                panelLayerEdit.Enabled = False 'make property page inactive
            End If

            LoadLayersList()

        Catch ex As Exception
            m_ExHandler.HandleException(ex, True)

        End Try
    End Sub

#Region "End Load"

    ''' <summary>
    ''' Builds a station node whose text and Tag are both the station's ToString. The image is 3
    ''' while no graphic is linked and 4 once GraphicObjectRef is set. The node is created before
    ''' the Try, so a node is still returned after an exception, with whatever was set up to that
    ''' point.
    ''' </summary>
    Private Function CreateStationNode(ByRef LocGroup As ILinkableStationObject) As SMExtendedTreeViewNode
        Dim n As New SMExtendedTreeViewNode(LocGroup.ToString)
        Try
            n.Tag = n.Text
            n.MapDBObject = CType(LocGroup, ILinkableClientObject)
            If TypeOf LocGroup Is ILinkableClientObject Then
                If CType(LocGroup, ILinkableClientObject).GraphicObjectRef Is Nothing Then
                    n.ImageIndex = 3
                    n.SelectedImageIndex = n.ImageIndex
                Else
                    n.ImageIndex = 4 ' linked location group image 
                    n.SelectedImageIndex = n.ImageIndex
                End If
            End If

            Return n

        Catch ex As Exception
            m_ExHandler.HandleException(ex, True)
            Return n
        End Try
    End Function

    ''' <summary>
    ''' Same as CreateStationNode for sub groups, with image 1 for unlinked and 2 for linked.
    ''' </summary>
    Private Function CreateSubGroupNode(ByRef SubG As ILinkableSubGroupObject) As SMExtendedTreeViewNode
        Dim n As New SMExtendedTreeViewNode(SubG.ToString)
        Try


            n.MapDBObject = CType(SubG, ILinkableClientObject)
            n.Tag = n.Text

            If TypeOf SubG Is ILinkableClientObject Then
                If CType(SubG, ILinkableClientObject).GraphicObjectRef Is Nothing Then
                    n.ImageIndex = 1
                    n.SelectedImageIndex = n.ImageIndex
                Else
                    n.ImageIndex = 2 ' linked location group image 
                    n.SelectedImageIndex = n.ImageIndex
                End If
            End If

            Return n

        Catch ex As Exception
            m_ExHandler.HandleException(ex, True)
            Return n
        End Try
    End Function

#End Region

#Region "Refresh Data from Database Tables"

    ''' <summary>
    ''' Rebuilds the surveyor tree from the database. Layout is suspended while nodes are added and
    ''' resumed before the repaint. Layout is only resumed on success; an exception goes straight to
    ''' the handler.
    ''' </summary>
    Private Sub LoadSurveyorTree(ByRef sdbLocal As IFenlazoCentralDatabase)
        Try
            Me.SuspendLayout()
            ' Loads the stations, then uses the sorted station list as the work list that the
            ' pairs below take entries from.
            LoadStationsFromDatabase(sdbLocal) : m_UnplacedStations = zstationSortedList
            mwtvwSurveyorObjects.Nodes.Clear()


            ' Management groups are accessed late bound as Object, so ManagementGroupName and
            ' ManagementGroupId are resolved at run time.
            For Each mg As Object In sdbLocal.GetManagementGroupsColl()
                Dim MGRoot As New SMExtendedTreeViewNode

                MGRoot.ImageIndex = 0
                MGRoot.SelectedImageIndex = MGRoot.ImageIndex
                MGRoot.Text = mg.ManagementGroupName
                mwtvwSurveyorObjects.Nodes.Add(MGRoot)
                ' Every location group is tried under every management group. Sub groups and
                ' stations then decide which pairs actually produce nodes.
                For Each lg As ILinkableLocationGroupObject In sdbLocal.GetLocationGroupsColl
                    Dim subGNode As SMExtendedTreeViewNode = Nothing
                    'create sub groups under loc group
                    For Each sg As ILinkableSubGroupObject In sdbLocal.GetSubGroupsColl
                        If sg.ManagementGroupID_Readonly = mg.ManagementGroupId AndAlso sg.LocationGroupID_Readonly = lg.LocationGroupID_Readonly Then

                            subGNode = CreateSubGroupNode(sg)
                        End If
                    Next
                    Dim AllStationsDone As Boolean = False
                    ' Takes the pair's stations from the work list. A station gets a node only if
                    ' its controller is found and the pair has a sub group node. Otherwise the
                    ' node made for it is dropped.
                    For Each sObj As ILinkableStationObject In m_UnplacedStations
                        If sObj.ManagementGroupID_Readonly = mg.ManagementGroupId AndAlso sObj.LocationGroupID_Readonly = lg.LocationGroupID_Readonly Then
                            Dim cNode As SMExtendedTreeViewNode = CreateStationNode(sObj)


                            Dim bFound As Boolean = False
                            Dim IctlR As ILinkableControllerObject = Nothing
                            ' Linear search for the station's controller, which stops at the first
                            ' ControllerID match.
                            For Each ctlr As ILinkableControllerObject In sdbLocal.GetControllersColl
                                If ctlr.ControllerID_Readonly = sObj.ControllerID_Readonly Then
                                    bFound = True
                                    IctlR = ctlr
                                    Exit For
                                End If
                            Next

                            If bFound AndAlso Not subGNode Is Nothing Then
                                cNode.Text = sObj.GetStationName
                                ' The Tag is the station key followed at once by the controller
                                ' key, with no separator. For example, keys "S1" and "C9" give
                                ' "S1C9".
                                cNode.Tag = CType(sObj, ILinkableClientObject).Key & IctlR.Key


                                cNode.MapDBObject = sObj

                                ' Sets the image from the station object itself. This can override
                                ' the 3 or 4 that CreateStationNode chose.
                                Setup_ExtendedTreeViewNode_ImageIndex(cNode, sObj)
                                subGNode.Nodes.Add(cNode)

                                AllStationsDone = True

                            End If

                        Else
                            ' Same rule as the removal loop below: a pair's stations must be
                            ' next to each other in m_UnplacedStations. AllStationsDone is only set once a
                            ' station with a controller has been added, so a run of stations
                            ' without controllers never ends the scan early.
                            If AllStationsDone Then

                                Exit For
                            End If
                        End If
                    Next

                    ' Cleared so that the removal pass below starts its own run of matches and
                    ' does not stop at its first miss.
                    AllStationsDone = False

                    ' Walks backwards so that removing an entry does not shift the indexes
                    ' still to be visited. Matching entries are dropped from m_UnplacedStations, so later
                    ' pairs scan a shorter list and each station is placed under one pair at
                    ' most. Stations skipped above for lacking a controller are dropped here
                    ' too.
                    For I As Int32 = m_UnplacedStations.Count - 1 To 0 Step -1 ' built into class must be directional not from 1 to many
                        Dim sObj As ILinkableStationObject = m_UnplacedStations.Item(I)


                        If sObj.ManagementGroupID_Readonly = mg.ManagementGroupId AndAlso sObj.LocationGroupID_Readonly = lg.LocationGroupID_Readonly Then
                            ' Removes the entry by value. Because the entry is fetched by index,
                            ' its first occurrence in the list is the one removed.
                            m_UnplacedStations.Remove(m_UnplacedStations.Item(I))

                            AllStationsDone = True
                        Else
                            ' Stops at the first miss after a run of matches, so m_UnplacedStations must hold
                            ' each group/location pair's stations next to each other. A match
                            ' after the gap stays in the list.
                            If AllStationsDone Then
                                Exit For
                            End If
                        End If
                    Next
                    Try
                        ' The IndexOf check keeps the same sub group node from being added twice.
                        ' An exception from this add, for example when no sub group matched and
                        ' subGNode is still Nothing, is ignored. That pair then gets no node, and
                        ' the build carries on with the next pair.
                        If MGRoot.Nodes.IndexOf(subGNode) = -1 Then
                            MGRoot.Nodes.Add(subGNode)
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Next

            Me.ResumeLayout()
            ' Repaints once, after all nodes are in place.
            mwtvwSurveyorObjects.Refresh()
        Catch ex As Exception
            m_ExHandler.HandleException(ex, True)

        End Try
    End Sub

#End Region

#End Region

End Class
