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

End Class
