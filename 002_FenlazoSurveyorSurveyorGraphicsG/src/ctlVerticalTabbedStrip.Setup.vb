Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects

' The setup and tree helpers the other pieces of ctlVerticalTabbedStrip call and no piece holds.
Partial Public Class ctlVerticalTabbedStrip

    ''' <summary>The views the unlinked tab offers, in the order of its buttons.</summary>
    Private Sub SetupViewByOptions()
        mvarViewOptions = New eUnlinkedViewOptions() {eUnlinkedViewOptions.ByGraphicObjects, eUnlinkedViewOptions.BySurveyorMGRPs, eUnlinkedViewOptions.BySurveyorCTLRs}
    End Sub

    ''' <summary>Loads the embedded icons and gives both trees their image lists.</summary>
    Private Sub SetupViewByNodesForMapObjects()
        InstantiateImages()
        SetupSMListImageList()
        SetupSurveyorLinkedImageList()
    End Sub

    Private Sub LoadControlLayerData()
        LoadLayerImageList()
    End Sub

    ''' <summary>Ties a tree node to the map object it shows and gives it the object's icon.</summary>
    Private Sub AddGraphicsObjectTreeProperties(ByVal node As SMExtendedTreeViewNode, Optional ByVal obj As SMGraphicObject = Nothing)
        If obj Is Nothing Then Return
        node.MapDBObject = obj
        node.ClientKey = obj.ClientKey
        If TypeOf obj Is SMPipeGraphic Then
            Setup_ExtendedTreeViewNode_ImageIndex(node, CType(obj, SMPipeGraphic))
        Else
            Setup_ExtendedTreeViewNode_ImageIndex(node, obj)
        End If
    End Sub

    ''' <summary>Selects the node in the map object tree when its object is selected on the map.</summary>
    Private Sub SetSelectTVEvent(ByVal node As SMExtendedTreeViewNode, ByVal obj As SMGraphicObject)
        AddGraphicsObjectTreeProperties(node, obj)
        If obj IsNot Nothing AndAlso obj.Selected Then mwTVGraphicObjects.SelectedNode = node
    End Sub

    ''' <summary>Orders stations by management group, then by location group.</summary>
    Private Class StationsByMGLGComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim a As ILinkableStationObject = CType(x, ILinkableStationObject)
            Dim b As ILinkableStationObject = CType(y, ILinkableStationObject)
            Dim c As Integer = a.ManagementGroupID_Readonly.CompareTo(b.ManagementGroupID_Readonly)
            If c <> 0 Then Return c
            Return a.LocationGroupID_Readonly.CompareTo(b.LocationGroupID_Readonly)
        End Function
    End Class

End Class
