Imports System.Reflection
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjectProperties
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Xunit

' The map's style panels: what they show of the picked object or style, and what they store.
Public Class MapStylePanelTests

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function NewMap() As MapSurface
        Dim surf As New MapSurface With {.Size = New Size(600, 400)}
        surf.CreateNewMap("", New SizeF(600, 400), eMapDrawingUnits.Feet)
        Return surf
    End Function

    ' Picking one text shows its size in the text height box and leaves the text as it was.
    <Fact>
    Public Sub PickingATextShowsItsSizeAndKeepsItsFont()
        Dim surf As MapSurface = NewMap()
        Dim db As SMDB = surf.ActiveSite.Database
        Dim text As New SMTextGraphic("Gate", New PointF(10, 10)) With {.Font = New Font("Arial", 14)}
        db.CurrentSelectionSet.Add(text)
        Using panel As New ctlGraphicProperties
            panel.CurrentSMapSurface = surf
            GetType(ctlGraphicProperties).GetMethod("m_SMapSurface_SelectionChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(panel, {surf, New SelectionChangedEventArgs(db.CurrentSelectionSet)})
            Assert.Equal(14D, Find(Of NumericUpDown)(panel, "numUDTextHeight").Value)
            Assert.Equal(14.0F, db.CurrentGraphicProperties.TextHeight)
            Assert.Equal(14.0F, text.Font.Size)
            Assert.False(text.Font.Bold)
        End Using
    End Sub

    ' An edit in the named styles form stays in the form until it is saved.
    <Fact>
    Public Sub NamedStyleEditsLeaveTheMapsStyleUntilSaved()
        Dim db As SMDB = NewMap().ActiveSite.Database
        db.NamedStyles.Add(New SMGraphicStyle("Fence") With {.LineWidth = 1})
        Using f As New frmNamedStyles
            f.InitForm(db, db.NamedStyles)
            f.Show()
            Find(Of ListView)(f, "lvNamedStyles").Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Fence").Selected = True
            Find(Of NumericUpDown)(f, "numUDLineWidth").Value = 3
        End Using
        Assert.Equal(1.0F, db.NamedStyles("Fence").LineWidth)
    End Sub

    ' Delete removes the layer of the row the user selected, not the one last opened for editing.
    <Fact>
    Public Sub LayersDeleteRemovesTheSelectedRowsLayer()
        Dim db As SMDB = NewMap().ActiveSite.Database
        db.UserLayers.Add(New SMLayer("Fence", eLayerType.User))
        db.UserLayers.Add(New SMLayer("Trees", eLayerType.User))
        Using f As New Form, layers As New RenvaVio.ctlLayers With {.Database = db}
            f.Controls.Add(layers)
            f.Show()
            Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
            GetType(RenvaVio.ctlLayers).GetMethod("ReBindGrid", flags).Invoke(layers, Nothing)
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(layers, "gridLayers")
            Dim rowOf = Function(name As String) grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow).Single(Function(r) CType(r.ListObject, SMLayer).Name = name)
            ' Fence is opened for editing, which enables Delete; Trees is then selected
            rowOf("Fence").Activate()
            GetType(RenvaVio.ctlLayers).GetMethod("gridLayers_BeforeEnterEditMode", flags).Invoke(layers, {grid, New System.ComponentModel.CancelEventArgs})
            rowOf("Trees").Activate()
            Find(Of Button)(layers, "btnDelete").PerformClick()
        End Using
        Assert.True(db.UserLayers.Contains("Fence"))
        Assert.False(db.UserLayers.Contains("Trees"))
    End Sub

    ' A user layer picked in the map's layer bar with nothing selected is the one new objects go on.
    <Fact>
    Public Sub LayerBarPickingAUserLayerWithNothingSelectedMakesItActive()
        Dim surf As MapSurface = NewMap()
        Dim db As SMDB = surf.ActiveSite.Database
        Dim fence As New SMLayer("Fence", eLayerType.User)
        db.UserLayers.Add(fence)
        Using bar As New RenvaVio.ctlMapLayersTbar With {.CurrentSMapSurface = surf}
            bar.LoadComboLayers()
            bar.cboLayers.SelectedItem = fence
            GetType(RenvaVio.ctlMapLayersTbar).GetMethod("cboLayers_SelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, {bar.cboLayers, EventArgs.Empty})
        End Using
        Assert.Same(fence, db.ActiveLayer)
    End Sub

End Class
