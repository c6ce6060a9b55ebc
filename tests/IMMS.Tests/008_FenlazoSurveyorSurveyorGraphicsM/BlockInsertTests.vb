Imports System.Reflection
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.MapToolbars
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Xunit

' A block is inserted from the drawing toolbar while the maps are edited, and a placed block opens its editor.
Public Class BlockInsertTests

    <Fact>
    Public Sub TheToolbarsBlockEntryInsertsInEditMode()
        Dim bar As New ctlDrawingToolbar
        Dim inserted As String = Nothing
        AddHandler bar.InsertMapObject, Sub(n) inserted = n
        ' Both the entry's text and its block definition carry the name VIH.
        Dim entry As New SMExtendedMenuItem("VIH", CType(Nothing, EventHandler)) With {.Tag = New SMBasicBlockDefinition("VIH", Nothing)}
        ' The edit mode is published globally before the click, because the insert is expected in
        ' edit mode.
        MapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.EditMode)
        ' The private click handler is invoked through reflection, as a click on the entry would
        ' invoke it.
        GetType(ctlDrawingToolbar).GetMethod("MapObjectInsertButton_Clicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, {entry, EventArgs.Empty})
        Assert.Equal("VIH", inserted)
    End Sub

    <Fact>
    Public Sub DoubleClickOnAPlacedBlockAsksForTheBlockEditor()
        Dim surf As New MapSurface With {.Size = New Size(400, 300)}
        surf.CreateNewMap("", New SizeF(400, 300), eMapDrawingUnits.Feet)
        Dim def As New SMBasicBlockDefinition("Valve", Nothing) With {.Size = New SizeF(40, 40)}
        surf.ActiveSite.Database.BlockLibrary.Blocks.Add(def)
        ' The block is placed at 100,100 with a size of 40 by 40, so the world point 120,120 falls
        ' on it.
        surf.ActiveSite.Database.InsertBlock("Valve", New PointF(100, 100), 40, 40)
        Dim asked As Boolean = False
        AddHandler surf.ShowBlockDefEditor, Sub(s) asked = True
        Dim pts() As PointF = {New PointF(120, 120)}
        ' GraphicsTransform turns the world point into control pixels, the coordinates a mouse
        ' event carries.
        surf.GraphicsTransform.TransformPoints(pts)
        ' The protected OnMouseDoubleClick is invoked through reflection with a click count of 2.
        GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(surf, {New MouseEventArgs(MouseButtons.Left, 2, CInt(pts(0).X), CInt(pts(0).Y), 0)})
        Assert.True(asked)
    End Sub
End Class
