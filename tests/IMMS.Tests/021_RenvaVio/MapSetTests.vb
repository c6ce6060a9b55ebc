Imports System.Reflection
Imports IMSCore.CoreFramework
Imports Xunit

' The map properties of the selected object: the map is renamed in its name box.
Public Class MapSetTests

    <Fact>
    Public Sub ANameTypedInTheNameBoxRenamesTheMapFile()
        Dim sys As New IMMSSystem With {.Maps = New SMMapReferences}
        Dim mr As New SMMapReference With {.MapType = Fenlazo.Surveyor.SurveyorGraphics.Tools.MapType.Static, .MapURI = "Maps\Park.smp"}
        sys.Maps.Add(mr)
        Dim renamed As String = Nothing
        Using props As New RenvaVio.ctlMapPropertiesVert With {.SystemReference = sys}
            AddHandler props.Event_MapRenamed, Sub(s, m, old) renamed = m.MapURI
            Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR.PublishGlobalMapEditMode(Me, Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode.ZoomPanMode)
            props.Populate(mr)
            Dim box As TextBox = CType(props.Controls.Find("TextBox1", True)(0), TextBox)
            Assert.True(box.Enabled)
            box.Text = "North"
            GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
        End Using
        Assert.EndsWith("\North.smp", renamed)
    End Sub
End Class
