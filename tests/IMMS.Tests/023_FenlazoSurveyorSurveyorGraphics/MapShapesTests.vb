Imports System.Reflection
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Xunit

' The drawing toolbar's shape commands on the map surface: two clicks each, kept in the map file.
Public Class MapShapesTests

    Private Shared Sub Click(ByVal surf As MapSurface, ByVal x As Integer, ByVal y As Integer)
        ' OnMouseDown is protected, so it is invoked through reflection as a single left click at
        ' (x, y).
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(surf, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    <Fact>
    Public Sub RectangleCircleAndPolygonFromTwoClicksAreSavedAndLoaded()
        Dim path As String = IO.Path.GetTempFileName()
        ' answers the polygon's number of sides with 5
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' Every open modal form gets "5" in its first text box and closes
                               ' with OK.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                                   f.Controls.OfType(Of TextBox).First.Text = "5"
                                   f.DialogResult = DialogResult.OK
                               Next
                           End Sub
        Using surf As New MapSurface
            surf.CreateNewMap(path, New SizeF(600, 400), eMapDrawingUnits.Feet)
            surf.CreateCommand("Create Rectangle") : Click(surf, 10, 10) : Click(surf, 110, 60)
            surf.CreateCommand("Create Circle") : Click(surf, 300, 200) : Click(surf, 340, 200)
            ' The timer runs only across the polygon command, the one that asks for the number of
            ' sides.
            t.Start()
            surf.CreateCommand("Create N-Sided Polygon")
            t.Stop()
            Click(surf, 200, 300) : Click(surf, 250, 300)
            surf.SaveToFile(False)
        End Using
        Using surf As New MapSurface
            surf.LoadFromFile(path)
            Dim shapes As List(Of SMShapeGraphic) = surf.GetAllDrawingEntities().Cast(Of SMShapeGraphic).ToList
            ' The corners (10,10) and (110,60) give a rectangle of width 100 and height 50.
            Assert.Equal(New RectangleF(10, 10, 100, 50), shapes.Single(Function(s) s.Points.Count = 4).Rectangle)
            ' Center (300,200) and edge (340,200) give radius 40 and area π·1600. The circle is
            ' stored as more than 8 points, so its area is allowed to fall up to 2% short.
            Assert.InRange(shapes.Single(Function(s) s.Points.Count > 8).Area, Math.PI * 1600 * 0.98, Math.PI * 1600)
            Dim polygon As SMRegularPolygon = shapes.OfType(Of SMRegularPolygon).Single
Assert.Equal(5, polygon.Points.Distinct.Count)
            ' Center (200,300) and vertex (250,300) give radius 50. A regular pentagon's area is
            ' 2.5·r²·sin(0.4π), which comes to about 5944 and is compared with no decimals.
            Assert.Equal(2.5 * 2500 * Math.Sin(0.4 * Math.PI), polygon.Area, 0)
        End Using
        IO.File.Delete(path)
    End Sub
End Class
