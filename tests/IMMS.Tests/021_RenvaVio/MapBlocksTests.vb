Imports System.Reflection
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports IMSCore.CoreFramework
Imports Xunit

' The system map objects a new map is made with are offered on the map container's drawing
' toolbar once the map is saved and opened again.
Public Class MapBlocksTests

    <Fact>
    Public Sub ASavedNewMapOffersItsSystemMapObjectOnTheDrawingToolbar()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "MapBlocksTests.smp")
        Dim made As New MapSurface
        made.CreateNewMap(path, New SizeF(600, 400), eMapDrawingUnits.Feet)
        made.SaveToFile(False)
        Using map As New RenvaVio.ctlMapContainer
            map.SystemReference = New IMMSSystem With {.SystemSites = New Sites, .Maps = New SMMapReferences}
            map.MapSurface1.LoadFromFile(path)
            Dim bar As ToolBar = CType(GetType(RenvaVio.ctlMapContainer).GetProperty("CtlDrawingToolbar1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(map), ToolBar)
            Dim vih As ToolBarButton = bar.Buttons.Cast(Of ToolBarButton).Single(Function(b) TypeOf b.Tag Is SMBasicBlockDefinition)
            Assert.Equal(SMDeclarations.SYSTEM_BLOCKDEFNAME_VIH, CType(vih.Tag, SMBasicBlockDefinition).BlockName)
            Assert.True(vih.ImageIndex >= 0)
        End Using
    End Sub

    ' A block inserted from the explorer's drawing toolbar while the map is edited sits where the map is then clicked.
    <Fact>
    Public Sub ABlockInsertedFromTheExplorerIsPlacedWhereTheMapIsClicked()
        Dim surf As New MapSurface With {.Size = New Size(600, 400)}
        surf.CreateNewMap("", New SizeF(600, 400), eMapDrawingUnits.Feet)
        Using group As New RenvaVio.ctlExplorerBarMapGroup
            group.MapSurface1 = surf
            MapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.Edit)
            GetType(RenvaVio.ctlExplorerBarMapGroup).GetMethod("MapSurface_InsertBlock", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(group, {SMDeclarations.SYSTEM_BLOCKDEFNAME_VIH})
            GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(surf, {New MouseEventArgs(MouseButtons.Left, 1, 200, 150, 0)})
            Assert.Equal(surf.ToMapPoint(New Point(200, 150)), surf.InsertedMapObject.Rectangle.Location)
        End Using
    End Sub

End Class
