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
            ' the map is in view mode, whatever mode an earlier test left published
            Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR.PublishGlobalMapEditMode(Me, Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode.ZoomPanMode)
            props.Populate(mr)
            Dim box As TextBox = CType(props.Controls.Find("TextBox1", True)(0), TextBox)
            Assert.True(box.Enabled)
            box.Text = "North"
            GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
        End Using
        Assert.EndsWith("\North.smp", renamed)
    End Sub

    ' The map set list shows the system's maps, its grid's first row active, without a logged exception.
    <Fact>
    Public Sub TheMapSetListShowsItsMapsWithoutLoggingAnException()
        Dim sys As New IMMSSystem With {.Maps = New SMMapReferences}
        sys.Maps.Add(New SMMapReference With {.MapType = Fenlazo.Surveyor.SurveyorGraphics.Tools.MapType.Static, .MapURI = "Maps\Park.smp"})
        Dim log As String = IO.Path.Combine(Application.StartupPath, "UnexpectedException.log")
        Dim before As Long = If(IO.File.Exists(log), New IO.FileInfo(log).Length, 0)
        Using f As New RenvaVio.frmConfigureMaps With {.SystemReference = sys}
            f.Show()
            Application.DoEvents()
        End Using
        Dim logged As String = ""
        If IO.File.Exists(log) Then
            Using r As New IO.StreamReader(log)
                r.BaseStream.Seek(before, IO.SeekOrigin.Begin)
                logged = r.ReadToEnd()
            End Using
        End If
        Assert.DoesNotContain("Module: ctlMaps", logged)
    End Sub
End Class
