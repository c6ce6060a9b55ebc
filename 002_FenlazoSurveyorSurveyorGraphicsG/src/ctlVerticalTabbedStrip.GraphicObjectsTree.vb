' Builds the nodes of the graphic-objects tree view: a controller, subgroup and station hierarchy
' read from the central database, plus a list of stations sorted by StationsByMGLGComparer.
' Load_mwTVGraphicObjects_Tree with a database argument returns root nodes without touching the
' control, while the parameterless overload and InsertMapObject refresh the tree through
' LoadGraphicsObjectsToTreeView. The Setup_ExtendedTreeViewNode_ImageIndex overloads choose each
' node's icon from the type of the object it maps and whether it is linked. Most pairs use the
' lower index for unlinked and the next index for linked. Option Compare Text makes the `=` string
' comparisons here case-insensitive, but it does not affect Hashtable key lookups.
Option Compare Text

Imports L337Toolkit

Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects


Partial Public Class ctlVerticalTabbedStrip
  Inherits System.Windows.Forms.UserControl

#Region "FIELDS AND PROPERTIES"

  ''' <summary>
  ''' Stations from every controller, flattened into one list and sorted by StationsByMGLGComparer;
  ''' LoadStationsFromDatabase replaces the list on each call.
  ''' </summary>
  Private zstationSortedList As ArrayList

  ''' <summary>
  ''' Every catch block in this file reports through this handler with True as the second argument,
  ''' so it must be set before any of these methods run.
  ''' </summary>
  Private _ErrorHandler As UnexpectedExceptionHandler

#Region "MWTVGRAPHICOBJECTS PROPERTIES"

#End Region

#End Region

#Region "METHODS"

  ''' <summary>
  ''' Returns one root node per controller, in controller-collection order, with its subgroup and
  ''' station nodes attached; the nodes are not added to any tree view here.
  ''' </summary>
  Private Function Load_mwTVGraphicObjects_Tree(ByVal iCentralDatabase As Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase) As ICollection
    ' The initial capacity of 50 is only a starting size; the list grows past it if there are more
    ' controllers.
    Dim _NodeCollection As New ArrayList(50)
    Dim _collToReturn As ICollection = Nothing
    Try

      Dim _ControllerCollection As ArrayList
      Dim _rootNode As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode

      'Objective here is to load the mwTVGraphicObjects Tree View with data in the central database.
      'the Central objects are 
      '1.)Controllers
      '2.)Station Collection

      'Create a hash table for the subgroups
      Dim _SGHashTable As New Hashtable

      ' A Nothing database raises here, and the catch block then returns Nothing because no root
      ' has been collected yet.
      _ControllerCollection = iCentralDatabase.GetControllersColl

      For Each _controller As ILinkableControllerObject In _ControllerCollection
        'Get the correct Image index

        'Create a root node for the controller
        _rootNode = New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode
        ' The controller must also implement ILinkableClientObject, or the cast throws and the
        ' catch block returns only the roots finished so far.
        _rootNode.MapDBObject = CType(_controller, ILinkableClientObject)

        'Setup the image index for the Controller collection node
        Setup_ExtendedTreeViewNode_ImageIndex(_rootNode, _controller)


        'Retrieve the Subgroup(Locations) linked to this controller
        Dim _subgroupcollection As ArrayList = iCentralDatabase.GetSubGroupsColl
        ' Every subgroup in the database is attached under every controller, whatever it belongs
        ' to; the pruning loop further down removes the ones that end up unused.
        For Each _subgroup As ILinkableClientObject In _subgroupcollection
          Dim _SubGroupNode As New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode
          _SubGroupNode.MapDBObject = _subgroup

          ' The cast selects the subgroup overload, giving icon 1 when unlinked and 2 when linked.
          Setup_ExtendedTreeViewNode_ImageIndex(_SubGroupNode, CType(_subgroup, ILinkableSubGroupObject))
          _rootNode.Nodes.Add(_SubGroupNode)
          ' The key is prefixed with the controller key so the same subgroup can appear under each
          ' controller; a duplicate key makes Hashtable.Add throw, and that controller's root is
          ' lost.
          _SGHashTable.Add(_controller.Key & "-" & _subgroup.Key, _SubGroupNode)
        Next


        'Add the stations that fall under this controller group
        Dim _stationcoll As ArrayList = _controller.GetStationsColl
        ' Reassigned on each hash hit and read only right after assignment, so a value left from
        ' an earlier station is never used.
        Dim _SubGroupRootNode As SMExtendedTreeViewNode = Nothing
        For Each _station As ILinkableStationObject In _stationcoll

          'Find the appropriate Subgroup here
          Dim _SubgGroupKey As String = CentralObjectKeys.SubGroupKey & _station.ManagementGroupID_Readonly & "-" & _station.LocationGroupID_Readonly
          ' The station's key is CentralObjectKeys.SubGroupKey & MG & "-" & LG, and it must match
          ' the subgroup's Key format. For example, with MG 2 and LG 5, the lookup is
          ' controller.Key & "-" & SubGroupKey & "2-5".
          If _SGHashTable.ContainsKey(_controller.Key & "-" & _SubgGroupKey) Then
            _SubGroupRootNode = CType(_SGHashTable.Item(_controller.Key & "-" & _SubgGroupKey), SMExtendedTreeViewNode)
            ' For controller address 3, station address 12 and a subgroup node text of North, the
            ' label is "3-12 (North)".
            Dim _text As String = _station.ControllerAddress_Readonly.ToString & "-" & _station.StationAddress_Readonly.ToString & _
                                    " (" & _SubGroupRootNode.Text & ")"
            Dim _stationNode As New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode
            _stationNode.Text = _text

            Setup_ExtendedTreeViewNode_ImageIndex(_stationNode, _station)


            _stationNode.MapDBObject = _station
            _SubGroupRootNode.Nodes.Add(_stationNode)
          Else
            ' A station with no matching subgroup goes straight under the controller root,
            ' labelled without a suffix, such as "3-12".
            Dim _text As String = _station.ControllerAddress_Readonly.ToString & "-" & _
                                        _station.StationAddress_Readonly.ToString
            Dim _stationNode As New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode
            _stationNode.Text = _text
            _stationNode.MapDBObject = _station
            Setup_ExtendedTreeViewNode_ImageIndex(_stationNode, _station)
            _rootNode.Nodes.Add(_stationNode)
          End If

        Next

        'Now remove 
        For i As Integer = _rootNode.Nodes.Count - 1 To 0 Step -1
          ' The loop walks the children backwards because Remove shifts later indices down, and a
          ' forward loop would skip the node after each removal.
          Dim _node As System.Windows.Forms.TreeNode = _rootNode.Nodes(i)
          If TypeOf (_node) Is Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode Then
            Dim _objtype As Fenlazo.Surveyor.SurveyorGraphics.Tools.eGraphicsLinkObjectType = GetLinkableObjectType(DirectCast(_node, Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode).MapDBObject)
            ' A child is removed only when GetLinkableObjectType reports Unknown for its mapped
            ' object and nothing was added beneath it; any node with a station below it stays.
            If _objtype = eGraphicsLinkObjectType.Unknown AndAlso _node.Nodes.Count = 0 Then
              _node.Remove()
            End If
          End If
        Next

        ' The root is collected only after its children are complete, so a failure partway through
        ' a controller leaves that controller out of the result.
        _NodeCollection.Add(_rootNode)
      Next


      ' With no controllers the method returns Nothing rather than an empty array, so callers must
      ' check for Nothing.
      If _NodeCollection.Count > 0 Then
        _collToReturn = _NodeCollection.ToArray
        Return _collToReturn
      End If

      Return _collToReturn

    Catch ex As Exception
      ' Roots collected before the failure are still returned, so the caller can get a partial
      ' tree instead of Nothing.
      _ErrorHandler.HandleException(ex, True)
      If _NodeCollection.Count > 0 Then
        _collToReturn = _NodeCollection.ToArray
        Return _collToReturn
      End If

      Return _collToReturn
    End Try

  End Function


  ''' <summary>
  ''' Flattens the stations of all controllers into zstationSortedList and then orders it with
  ''' StationsByMGLGComparer.
  ''' </summary>
  Private Sub LoadStationsFromDatabase(ByVal iCentralDatabase As IFenlazoCentralDatabase)

    Try

      ' A fresh list on each call means stations from an earlier load never carry over.
      zstationSortedList = New ArrayList

      If Not iCentralDatabase Is Nothing Then
        Dim _zControllerColl As ArrayList = iCentralDatabase.GetControllersColl
        Dim _zStationCollection As ArrayList
        For Each _ControllerObj As ILinkableControllerObject In _zControllerColl
          _zStationCollection = _ControllerObj.GetStationsColl
          For Each _linkableStationObj As ILinkableStationObject In _zStationCollection
            zstationSortedList.Add(_linkableStationObj)
          Next
        Next

      End If
      ' With a Nothing database the sort runs on an empty list. If an exception happens before
      ' this line, the list keeps the stations added so far, unsorted.
      zstationSortedList.Sort(New StationsByMGLGComparer)
    Catch ex As Exception
      _ErrorHandler.HandleException(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' Gives the node the fixed icon 18 for both normal and selected states.
  ''' </summary>
  Private Sub Setup_ExtendedTreeViewNode_ImageIndex(ByRef iExtendedTreeViewNode As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode)
    Try
      iExtendedTreeViewNode.ImageIndex = 18
      iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
    Catch ex As Exception
      _ErrorHandler.HandleException(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' Chooses 23 for a mainline, 24 for a pressurized lateral and 25 for a non-pressurized lateral,
  ''' with no linked or unlinked variant. Any other pipe type leaves the node's indices unchanged.
  ''' </summary>
  Private Sub Setup_ExtendedTreeViewNode_ImageIndex(ByRef iExtendedTreeViewNode As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode, ByVal ipipeObj As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeGraphic)
    Try
      If TypeOf (ipipeObj) Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPipeMainlineGraphic Then
        iExtendedTreeViewNode.ImageIndex = 23
        iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
        Return
      End If

      If TypeOf (ipipeObj) Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMPressurizedLateral Then
        iExtendedTreeViewNode.ImageIndex = 24
        iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
        Return
      End If

      If TypeOf (ipipeObj) Is Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMNonPressurizedLateral Then
        iExtendedTreeViewNode.ImageIndex = 25
        iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
        Return
      End If

    Catch ex As Exception
      _ErrorHandler.HandleException(ex, True)
    End Try
  End Sub

  ''' <summary>
  ''' Unlinked objects get red "&lt;Not Linked&gt;" text and the lower icon of each pair; linked
  ''' objects get their client object's text and the next icon up, such as MarkPoint 3/4 or pH
  ''' 13/14.
  ''' </summary>
  Private Sub Setup_ExtendedTreeViewNode_ImageIndex(ByRef iExtendedTreeViewNode As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode, ByVal igraphicObj As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject)
    Try

      ' A missing ClientObjectRef is what marks a graphic object as unlinked here.
      If igraphicObj.ClientObjectRef Is Nothing Then
        iExtendedTreeViewNode.Text = "<Not Linked>"
        iExtendedTreeViewNode.ForeColor = Drawing.Color.Red

        Dim _graphicObjtype As Fenlazo.Surveyor.SurveyorGraphics.Tools.eGraphicPrimitiveType = GetGraphicObjectType(igraphicObj)
        Select Case _graphicObjtype
          Case eGraphicPrimitiveType.BlockReference
            Dim _linkableObj As Fenlazo.Surveyor.SurveyorGraphics.Tools.eGraphicsLinkObjectType = GetLinkableObjectType(igraphicObj)

            'Deal with the master station linkable objects here
            If DirectCast(igraphicObj, SMBlockReference).BlockDef.BlockCategory Is Nothing OrElse DirectCast(igraphicObj, SMBlockReference).BlockDef.BlockCategory.Name = SYSTEM_BLOCKCATEGORYNAME_UNASSIGNED Then
              ' A block with no category, or one named SYSTEM_BLOCKCATEGORYNAME_UNASSIGNED
              ' (compared case-insensitively), gets icon 17. OrElse skips reading Name when the
              ' category is Nothing.
              iExtendedTreeViewNode.ImageIndex = 17
              iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
            Else
              Select Case _linkableObj
                Case eGraphicsLinkObjectType.Controller
                  ' Controller and Valve share icon 9 here, and 10 when linked.
                  iExtendedTreeViewNode.ImageIndex = 9
                  iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
                Case eGraphicsLinkObjectType.pH
                  iExtendedTreeViewNode.ImageIndex = 13
                  iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
                Case eGraphicsLinkObjectType.ATR
                  iExtendedTreeViewNode.ImageIndex = 11
                  iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
                Case eGraphicsLinkObjectType.Valve
                  iExtendedTreeViewNode.ImageIndex = 9
                  iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
                Case eGraphicsLinkObjectType.ET
                  iExtendedTreeViewNode.ImageIndex = 15
                  iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
                Case Else
                  iExtendedTreeViewNode.ImageIndex = 17
                  iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
              End Select
            End If
          Case eGraphicPrimitiveType.MarkPoint
            iExtendedTreeViewNode.ImageIndex = 3
            iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
          Case eGraphicPrimitiveType.MainlineMeasurePoint
            iExtendedTreeViewNode.ImageIndex = 5
            iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
          Case eGraphicPrimitiveType.PolyLine, eGraphicPrimitiveType.Polygon
            iExtendedTreeViewNode.ImageIndex = 7
            iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
          ' Text, Line, Arc and unlisted primitives keep whatever icon the node already had, but
          ' they still get the red "<Not Linked>" text.
          Case eGraphicPrimitiveType.Text, eGraphicPrimitiveType.Line, eGraphicPrimitiveType.Arc
          Case Else

        End Select
        ' Returning here keeps the linked branch below from overwriting the unlinked text and
        ' icon.
        Return
      End If


      Dim _graphicType As eGraphicPrimitiveType = GetGraphicObjectType(igraphicObj)
      ' The node text comes from the client object's ToString, so it follows whatever that type
      ' reports.
      iExtendedTreeViewNode.Text = igraphicObj.ClientObjectRef.ToString
      Select Case _graphicType
        Case eGraphicPrimitiveType.BlockReference

          Dim _linkableObj As Fenlazo.Surveyor.SurveyorGraphics.Tools.eGraphicsLinkObjectType = GetLinkableObjectType(igraphicObj)

          'Deal with the master station linkable objects here
          If DirectCast(igraphicObj, SMBlockReference).BlockDef.BlockCategory Is Nothing OrElse DirectCast(igraphicObj, SMBlockReference).BlockDef.BlockCategory.Name = SYSTEM_BLOCKCATEGORYNAME_UNASSIGNED Then
            iExtendedTreeViewNode.ImageIndex = 17
            iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
          Else
            ' There is no Case Else here, so an unmatched linkable type keeps its current icon,
            ' unlike the unlinked branch, which falls back to 17.
            Select Case _linkableObj
              Case eGraphicsLinkObjectType.Controller
                iExtendedTreeViewNode.ImageIndex = 10
                iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
              Case eGraphicsLinkObjectType.pH
                iExtendedTreeViewNode.ImageIndex = 14
                iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
              Case eGraphicsLinkObjectType.ATR
                iExtendedTreeViewNode.ImageIndex = 12
                iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
              Case eGraphicsLinkObjectType.Valve
                iExtendedTreeViewNode.ImageIndex = 10
                iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
              Case eGraphicsLinkObjectType.ET
                iExtendedTreeViewNode.ImageIndex = 16
                iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
            End Select
          End If

        Case eGraphicPrimitiveType.MarkPoint
          iExtendedTreeViewNode.ImageIndex = 4
          iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
        Case eGraphicPrimitiveType.MainlineMeasurePoint
          iExtendedTreeViewNode.ImageIndex = 6
          iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
        Case eGraphicPrimitiveType.PolyLine, eGraphicPrimitiveType.Polygon
          iExtendedTreeViewNode.ImageIndex = 8
          iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
      End Select

    Catch ex As Exception
      _ErrorHandler.HandleException(ex, True)
    End Try

  End Sub


  ''' <summary>
  ''' Controllers get 5 when GraphicObjectRef is Nothing and 6 otherwise, the same pair that
  ''' MainlineMeasurePoint uses in the graphic-object overload.
  ''' </summary>
  Private Sub Setup_ExtendedTreeViewNode_ImageIndex(ByRef iExtendedTreeViewNode As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode, ByVal iLinkable As Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableControllerObject)
    Try
      If iLinkable.GraphicObjectRef Is Nothing Then
        iExtendedTreeViewNode.ImageIndex = 5
        iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
        Return
      End If

      iExtendedTreeViewNode.ImageIndex = 6
      iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex

    Catch ex As Exception
      _ErrorHandler.HandleException(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' Stations get 3 when they have no graphic object and 4 when they have one.
  ''' </summary>
  Private Sub Setup_ExtendedTreeViewNode_ImageIndex(ByRef iExtendedTreeViewNode As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode, ByVal iLinkable As Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableStationObject)
    Try
      If iLinkable.GraphicObjectRef Is Nothing Then
        iExtendedTreeViewNode.ImageIndex = 3
        iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
        Return
      End If

      iExtendedTreeViewNode.ImageIndex = 4
      iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex

    Catch ex As Exception
      _ErrorHandler.HandleException(ex, True)
    End Try

  End Sub

  ''' <summary>
  ''' Subgroups get 1 when they have no graphic object and 2 when they have one.
  ''' </summary>
  Private Sub Setup_ExtendedTreeViewNode_ImageIndex(ByRef iExtendedTreeViewNode As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode, ByVal iLinkable As Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableSubGroupObject)

    Try
      If iLinkable.GraphicObjectRef Is Nothing Then
        iExtendedTreeViewNode.ImageIndex = 1
        iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex
        Return
      End If

      iExtendedTreeViewNode.ImageIndex = 2
      iExtendedTreeViewNode.SelectedImageIndex = iExtendedTreeViewNode.ImageIndex

    Catch ex As Exception
      _ErrorHandler.HandleException(ex, True)
    End Try

  End Sub

#End Region

  ''' <summary>
  ''' Reloads the tree, then selects and expands the first top-level node whose mapped graphic
  ''' object has the same Key as oent. Child nodes are not searched.
  ''' </summary>
  Public Sub InsertMapObject(Optional ByVal oent As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject = Nothing)
    Try
      LoadGraphicsObjectsToTreeView()
      ' Each top-level node must be an SMExtendedTreeViewNode, because For Each casts it and a
      ' different node type throws into the catch.
      For Each _node As SMExtendedTreeViewNode In mwTVGraphicObjects.Nodes
        'Search the obejcts to see if there is one with the same key
        If Not _node.MapDBObject Is Nothing Then
          ' If oent is left as Nothing, reading oent.Key throws at the first node with a mapped
          ' object, the handler takes the exception, and nothing is selected.
          If (CType(_node.MapDBObject, SMGraphicObject).Key = oent.Key) Then
            mwTVGraphicObjects.SelectedNode = _node
            _node.Expand()
            Exit For
          End If
        End If
      Next
    Catch ex As Exception
      _ErrorHandler.HandleException(ex, True)
    End Try
  End Sub

  ''' <summary>
  ''' Rebuilds zstationSortedList from ClientDB before loading the graphics tree, so any use of the
  ''' station list during that load sees the current database contents.
  ''' </summary>
  Private Sub Load_mwTVGraphicObjects_Tree()
    Try

      LoadStationsFromDatabase(ClientDB)
      LoadGraphicsObjectsToTreeView()
    Catch ex As Exception
      _ErrorHandler.HandleException(ex, True)
    End Try
  End Sub

End Class
