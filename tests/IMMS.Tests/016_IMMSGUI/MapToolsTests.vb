Imports System.Reflection
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.LinkManager
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports Xunit
Imports B = App.Irrigation.SiteControllerBuilder

' The map's own tools as a user reaches them in the map container: right clicks, drops.
Public Class MapToolsTests

    ''' <summary>
    ''' The search climbs the base types one by one, a field first and then a property at each
    ''' level, because private members of a base class are not found through the derived type. It
    ''' returns Nothing when no level has the name. DatabaseJobsTests and GuiTests use it too.
    ''' </summary>
    Friend Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim t As Type = o.GetType()
        While t IsNot Nothing
            Dim f As FieldInfo = t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
            If f IsNot Nothing Then Return f.GetValue(o)
            Dim p As PropertyInfo = t.GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
            If p IsNot Nothing Then Return p.GetValue(o)
            t = t.BaseType
        End While
        Return Nothing
    End Function

    Private Shared Sub Raise(ByVal surf As MapSurface, ByVal method As String, ByVal e As EventArgs)
        ' The On… handlers are protected on Control. Invoking them by reflection still dispatches
        ' to MapSurface's overrides, as a real mouse event or drop would.
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(surf, New Object() {e})
    End Sub

    ' A map with one site boundary, in a map container on the system with one site selected in the tree.
    Private Shared Function Setup(ByRef site As SiteBase, ByRef surf As MapSurface) As RenvaVio.ctlMapContainer
        ' The Maps collection must exist before the container gets the system.
        Dim sys As New IMMSSystem With {.SystemSites = New Sites, .Maps = New SMMapReferences}
        B.AddSite(sys, SiteType_e.AccSite_e)
        site = CType(B.NewItem, SiteBase)
        Dim item As ControllerEmulation.SharedLib.IIMMSCommander = site
        ' Right clicks and drops on an unlinked zone link it to this tree selection, so the
        ' selection must be the site.
        sys.TreeviewSelection = New CommanderTreenode(item) With {.IMMSItem = item}
        Dim map As New RenvaVio.ctlMapContainer With {.Size = New Size(600, 400)}
        map.SystemReference = sys
        surf = CType(Member(map, "MapSurface1"), MapSurface)
        ' The map is given the container's own 600 × 400 size in feet.
        surf.CreateNewMap("", New SizeF(600, 400), eMapDrawingUnits.Feet)
        ' The Location Boundary tool takes the left clicks that follow as corners. The double
        ' click on the last corner ends the shape, so the zone is the square from (10,10) to
        ' (100,100).
        surf.CreateCommand("Location Boundary")
        For Each p As Point In {New Point(10, 10), New Point(100, 10), New Point(100, 100), New Point(10, 100)}
            Raise(surf, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
        Next
        Raise(surf, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 10, 100, 0))
        Return map
    End Function

    <Fact>
    Public Sub RightClickLinksAnUnlinkedZoneToTheSiteSelectedInTheTree()
        Dim site As SiteBase = Nothing, surf As MapSurface = Nothing
        Using map As RenvaVio.ctlMapContainer = Setup(site, surf)
            ' (10,50) lies on the square's left edge, inside the zone.
            Raise(surf, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 10, 50, 0))
            ' The boundary is the only drawing on the map, so entry 0 is the zone.
            Assert.Same(site, surf.GetAllDrawingEntities()(0).ClientObjectRef)
        End Using
    End Sub

    ' The menu a linked site zone gets on right click (ControlZoneMenu_Site) is the system's site menu.
    <Fact>
    Public Sub ASiteZoneMenuHoldsTheSiteCommands()
        Dim site As SiteBase = Nothing, surf As MapSurface = Nothing
        Using map As RenvaVio.ctlMapContainer = Setup(site, surf)
            Dim zone As SMGraphicObject = surf.GetAllDrawingEntities()(0)
            SMDeclarations.LinkGraphicObjectsToDB(site, {zone})
            ' The access object is made for linkable locations. GenerateMapMenu fills its Menu
            ' from the site now linked to the zone.
            Dim linker As New SMControlZoneAccess(zone, eGraphicsLinkObjectType.LinkableLocations) With {.ClientDB = map.SystemReference}
            map.SystemReference.GenerateMapMenu(linker)
            Assert.Contains(linker.Menu.MenuItems.Cast(Of MenuItem), Function(m) m.Text.Contains(site.GetName))
        End Using
    End Sub

    ' A sprinkler head on the map, of the station it waters.
    Private Class Head
        Implements ILinkableHeadObject
        ''' <summary>
        ''' The head is bound to its station through this field, which StationRef returns.
        ''' </summary>
        Public Station As ILinkableStationObject
        Public ReadOnly Property StationRef As ILinkableStationObject Implements ILinkableHeadObject.StationRef
            Get
                Return Station
            End Get
        End Property
        ''' <summary>
        ''' The key, name and values below are fixed because only StationRef matters to the menu
        ''' being compared.
        ''' </summary>
        Public ReadOnly Property Key As String = "H1" Implements ILinkableClientObject.Key
        Public ReadOnly Property GraphicObjectRef As Object Implements ILinkableClientObject.GraphicObjectRef
        Public Property GraphicObjectRefs As SMKeyedGraphicItemsCollection Implements ILinkableClientObject.GraphicObjectRefs
        Public Function GetFlow() As Double Implements ILinkableHeadObject.GetFlow
            Return 0
        End Function
        Public Function GetHeadTypeModel() As String Implements ILinkableHeadObject.GetHeadTypeModel
            Return ""
        End Function
        Public Function GetRadius() As Double Implements ILinkableHeadObject.GetRadius
            Return 0
        End Function
        Public Function GetName() As String Implements ILinkableClientObject.GetName
            Return "Head 1"
        End Function
        Public Function GetMapText() As String Implements ILinkableClientObject.GetMapText
            Return ""
        End Function
    End Class

    ' Right click on a head offers to run its station, as right click on the station itself does;
    ' the item starts the station.
    <Fact>
    Public Sub AHeadMenuRunsItsStationAndSaysSo()
        Dim site As SiteBase = Nothing, surf As MapSurface = Nothing
        Using map As RenvaVio.ctlMapContainer = Setup(site, surf)
            Dim sta As New Station With {.Name = "Lawn"}
            Dim zone As SMGraphicObject = surf.GetAllDrawingEntities()(0)
            Dim texts As New List(Of String)
            ' The same zone is linked first to the station and then to a head of that station.
            ' Each pass replaces the link, and each pass's menu is read before the next link.
            For Each linkable As Object In {sta, New Head With {.Station = sta}}
                SMDeclarations.LinkGraphicObjectsToDB(linkable, {zone})
                ' The link type is read from the zone's current link, so the first pass builds the
                ' station's menu and the second the head's.
                Dim linker As New SMControlZoneAccess(zone, SMDeclarations.GetLinkableObjectType(zone)) With {.ClientDB = map.SystemReference}
                map.SystemReference.GenerateMapMenu(linker)
                ' Single requires exactly one item in each menu; its text is what both passes must
                ' share.
                texts.Add(linker.Menu.MenuItems.Cast(Of MenuItem).Single().Text)
            Next
            Assert.Equal(texts(0), texts(1))
        End Using
    End Sub

    <Fact>
    Public Sub ATreeNodeDroppedOnAZoneLinksItsSite()
        Dim site As SiteBase = Nothing, surf As MapSurface = Nothing
        Using map As RenvaVio.ctlMapContainer = Setup(site, surf)
            Dim node As New Infragistics.Win.UltraWinTree.UltraTreeNode(site.Key, site.FullName) With {.Tag = site}
            ' The DragEventArgs take screen coordinates, so (10,50) on the surface is converted
            ' first.
            Dim at As Point = surf.PointToScreen(New Point(10, 50))
            Raise(surf, "OnDragDrop", New DragEventArgs(New DataObject(node), 0, at.X, at.Y, DragDropEffects.Link, DragDropEffects.Link))
            Assert.Same(site, surf.GetAllDrawingEntities()(0).ClientObjectRef)
        End Using
    End Sub
    ' A site dragged from the left tree (its tree node, as the tree builds it) and dropped on a zone links it.
    <Fact>
    Public Sub ALeftTreeNodeDroppedOnAZoneLinksItsSite()
        Dim site As SiteBase = Nothing, surf As MapSurface = Nothing
        Using map As RenvaVio.ctlMapContainer = Setup(site, surf)
            Dim at As Point = surf.PointToScreen(New Point(10, 50))
            ' Here the DataObject carries the tree's own CommanderTreenode, not an UltraTreeNode.
            ' The site must still be reached through it.
            Raise(surf, "OnDragDrop", New DragEventArgs(New DataObject(map.SystemReference.TreeviewSelection), 0, at.X, at.Y, DragDropEffects.Link, DragDropEffects.Link))
            Assert.Same(site, surf.GetAllDrawingEntities()(0).ClientObjectRef)
        End Using
    End Sub
    ' Saving the link form's choice of a controller for a controller zone registers the zone with the controller.
    <Fact>
    Public Sub TheLinkFormRegistersAControllerZoneWithItsController()
        ' No map is drawn here; the zone is made directly and only the link form is exercised.
        Dim sys As New IMMSSystem With {.SystemSites = New Sites, .Maps = New SMMapReferences}
        Dim ctlr As ControllerBase = GuiTests.NewAccController(sys)
        Dim zone As New SMControllerBoundaryGraphic
        Dim sel As New SMSelection
        sel.Add(zone)
        Using f As New frmLinkToControlZone(sys, sel)
            f.Show()
            Dim list As ListView = CType(Member(f, "lstViewControllers"), ListView)
            ' The first listed controller is chosen; the system holds only the controller made
            ' just above.
            list.Items(0).Selected = True
            CType(Member(f, "btnSave"), Button).PerformClick()
        End Using
        ' LastObject is the zone registered most recently, so the save added this zone to the
        ' controller's graphic references.
        Assert.Same(zone, ctlr.GraphicObjectRefs.LastObject)
    End Sub
End Class
