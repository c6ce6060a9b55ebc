Imports System.Reflection
Imports System.Windows.Forms
Imports Fenlazo.Surveyor.SurveyorGraphics.BlockDefEditor
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Xunit

''' <summary>
''' Tests that open frmBlockDefEditor on an in-memory SMDB and drive it through its named controls
''' and the protected mouse handlers of its MapSurface.
''' </summary>
Public Class BlockDefEditorTests

    ''' <summary>
    ''' Simulates a left-button click for the named mouse handler. The OnMouse* methods are
    ''' protected on Control, so they are looked up with NonPublic. Invoking that MethodInfo still
    ''' dispatches virtually to MapSurface's overrides. The event carries one click at (x, y) with a
    ''' wheel delta of 0.
    ''' </summary>
    Private Shared Sub Mouse(ByVal surface As MapSurface, ByVal handler As String, ByVal x As Integer, ByVal y As Integer)
        Dim m As MethodInfo = GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic)
        m.Invoke(surface, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    <Fact>
    Public Sub LineDrawnInTheEditorJoinsTheBlockDefinition()
        Dim db As New SMDB
        ' The definition starts with one primitive, a three-point shape, so the assertions can
        ' tell the original shape from anything added later.
        Dim def As New SMBasicBlockDefinition("Gate valve", db.GetBlockCategory("Valves"))
        def.Primitives.Add(New SMShapeGraphic(New PointF() {New PointF(0, 0), New PointF(10, 0), New PointF(10, 10)}))
        db.BlockLibrary.Blocks.Add(def)
        ' A placed reference to the definition is needed because InitForSingleBlockRef opens the
        ' editor on a block reference rather than on a definition.
        Dim placed As SMBlockReference = db.InsertBlock("Gate valve", New PointF(100, 100), 10, 10)

        Using editor As New frmBlockDefEditor(New SMSite(db, ""), Nothing)
            editor.InitForSingleBlockRef(placed)
            editor.Show()
            ' Controls.Find with searchAllChildren True reaches the surface however deeply the
            ' designer nested it. Index 0 assumes exactly one control has that name.
            Dim surface As MapSurface = CType(editor.Controls.Find("MapSurface1", True)(0), MapSurface)
            surface.CreateCommand("Line")
            ' Under the "Line" command, two clicks give the two points and the double click at the
            ' second point finishes the command. The assertions expect the result to be an
            ' SMPathGraphic.
            Mouse(surface, "OnMouseDown", 5, 5)
            Mouse(surface, "OnMouseDown", 40, 30)
            Mouse(surface, "OnMouseDoubleClick", 40, 30)
            ' The edits are expected to be in def once Exit has been clicked, so the assertions
            ' below run after the form is disposed.
            CType(editor.Controls.Find("btnExit", True)(0), Button).PerformClick()
        End Using

        ' The shape stays at index 0 and the line is appended after it. Assert.Same checks that
        ' the reference still points at the same definition object and not at a copy.
        Assert.Equal(2, def.Primitives.Count)
        Assert.IsType(Of SMShapeGraphic)(def.Primitives(0))
        Assert.IsType(Of SMPathGraphic)(def.Primitives(1))
        Assert.Same(def, placed.BlockDef)
    End Sub

    ' A name typed into the editor's name box renames the definition and its library key together.
    <Fact>
    Public Sub RenamingTheBlockInTheEditorRekeysTheLibrary()
        Dim db As New SMDB
        Dim def As New SMBasicBlockDefinition("Gate valve", db.GetBlockCategory("Valves"))
        def.Primitives.Add(New SMShapeGraphic(New PointF() {New PointF(0, 0), New PointF(10, 0), New PointF(10, 10)}))
        db.BlockLibrary.Blocks.Add(def)
        Dim placed As SMBlockReference = db.InsertBlock("Gate valve", New PointF(100, 100), 10, 10)

        Using editor As New frmBlockDefEditor(New SMSite(db, ""), Nothing)
            editor.InitForSingleBlockRef(placed)
            editor.Show()
            ' Setting Text alone does not apply the rename. ValidateChildren runs the name box's
            ' validation, and that is the step this test depends on.
            editor.Controls.Find("txtBlockName", True)(0).Text = "Globe valve"
            editor.ValidateChildren()
        End Using

        Assert.Equal("Globe valve", def.BlockName)
        ' The library is indexed by block name, so the definition must be reachable under the new
        ' key and absent under the old one.
        Assert.Same(def, db.BlockLibrary.Blocks("Globe valve"))
        Assert.False(db.BlockLibrary.Blocks.Contains("Gate valve"))
    End Sub

    ' The block editor opens on a new map's block, its drawing toolbars built without a logged exception.
    <Fact>
    Public Sub OpeningTheBlockEditorLogsNoException()
        Dim made As New MapSurface
        ' CreateNewMap gives the surface an ActiveSite, here a 600 by 400 map in feet, for the
        ' editor to open on.
        made.CreateNewMap("", New SizeF(600, 400), Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapDrawingUnits.Feet)
        Dim log As String = System.IO.Path.Combine(Application.StartupPath, "UnexpectedException.log")
        ' Records the log's current length, or 0 when there is no log yet, so that only entries
        ' written during this test are read.
        Dim before As Long = If(System.IO.File.Exists(log), New System.IO.FileInfo(log).Length, 0)
        Using editor As New frmBlockDefEditor(made.ActiveSite, Nothing)
            editor.Show()
        End Using
        Dim logged As String = ""
        If System.IO.File.Exists(log) Then
            Using r As New System.IO.StreamReader(log)
                ' Seeks past the earlier content, so entries left by other tests cannot fail this
                ' one.
                r.BaseStream.Seek(before, System.IO.SeekOrigin.Begin)
                logged = r.ReadToEnd()
            End Using
        End If
        ' Passes only if no entry written while the editor opened names the toolbar-creation
        ' module.
        Assert.DoesNotContain("Module: ctlCreateToolbar", logged)
    End Sub

End Class
