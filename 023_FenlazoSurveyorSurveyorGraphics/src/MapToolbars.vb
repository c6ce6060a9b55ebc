Imports System.Windows.Forms

''' <summary>Lays the buttons of a map toolbar in one row.</summary>
Friend Module MapToolbarLayout
    ''' <summary>
    ''' Buttons go left to right in array order, each 30 by 28 pixels at y = 2, with left edges 32
    ''' apart so 2 pixels separate them; the nine zoom buttons end at x = 286 and the six
    ''' dynamic-toolbar buttons at 190.
    ''' </summary>
    Friend Sub AddButtonRow(ByVal bar As Control, ByVal buttons As Button())
        Dim x As Integer = 0
        For Each b As Button In buttons
            b.SetBounds(x, 2, 30, 28)
            bar.Controls.Add(b)
            x += 32
        Next
    End Sub
End Module

''' <summary>
''' The zoom toolbar of the map: zoom in and out, zoom window and extents, pan, select, select
''' by filter, save and edit mode. Each button raises its event for the host.
''' </summary>
Public Class ctlMapZoom
    Inherits UserControl

    ''' <summary>
    ''' isNegative is False from the zoom-in button and True from zoom-out; every event of this
    ''' toolbar passes the toolbar, not the clicked button, as sender.
    ''' </summary>
    Public Event Zoom(ByVal sender As Object, ByVal isNegative As Boolean)
    Public Event ZoomExtents(ByVal sender As Object)
    Public Event ZoomWindow(ByVal sender As Object)
    Public Event PanMode(ByVal sender As Object)
    Public Event SelectMode(ByVal sender As Object)
    Public Event SelectByFilter(ByVal sender As Object)
    Public Event SaveMap(ByVal sender As Object)
    Public Event ToggleEditMode(ByVal sender As Object)

    ''' <summary>
    ''' The buttons are public WithEvents fields, so the host can reach them, and the Handles
    ''' clauses below wire their Click events.
    ''' </summary>
    Public WithEvents btnZoomIn As New Button With {.Text = "+"}
    Public WithEvents btnZoomOut As New Button With {.Text = "-"}
    Public WithEvents btnZoomWindow As New Button With {.Text = "W"}
    Public WithEvents btnZoomExtents As New Button With {.Text = "E"}
    Public WithEvents btnPan As New Button With {.Text = "P"}
    Public WithEvents btnSelect As New Button With {.Text = "S"}
    Public WithEvents btnSelectByFilter As New Button With {.Text = "F"}
    Public WithEvents btnSave As New Button With {.Text = "Sv"}
    Public WithEvents btnToggleEditMode As New Button With {.Text = "Ed"}

    Public Sub New()
        ' The array order is the on-screen order, left to right.
        AddButtonRow(Me, New Button() {btnZoomIn, btnZoomOut, btnZoomWindow, btnZoomExtents, btnPan, btnSelect, btnSelectByFilter, btnSave, btnToggleEditMode})
    End Sub

    Private Sub btnZoomIn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnZoomIn.Click
        RaiseEvent Zoom(Me, False)
    End Sub

    Private Sub btnZoomOut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnZoomOut.Click
        RaiseEvent Zoom(Me, True)
    End Sub

    Private Sub btnZoomWindow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnZoomWindow.Click
        RaiseEvent ZoomWindow(Me)
    End Sub

    Private Sub btnZoomExtents_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnZoomExtents.Click
        RaiseEvent ZoomExtents(Me)
    End Sub

    Private Sub btnPan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPan.Click
        RaiseEvent PanMode(Me)
    End Sub

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelect.Click
        RaiseEvent SelectMode(Me)
    End Sub

    Private Sub btnSelectByFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectByFilter.Click
        RaiseEvent SelectByFilter(Me)
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        RaiseEvent SaveMap(Me)
    End Sub

    ''' <summary>Publishes the other edit mode: editing when the maps are in view mode, view mode otherwise.</summary>
    Private Sub btnToggleEditMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnToggleEditMode.Click
        ' The next mode comes from the last published one: EditMode gives ViewMode, and any other
        ' value gives EditMode.
        GraphicObjects.MapEditModeMGR.PublishGlobalMapEditMode(Me, If(GraphicObjects.MapEditModeMGR.LastPublishedEditMode = Tools.eMapHostApplicationMode.EditMode, Tools.eMapHostApplicationMode.ViewMode, Tools.eMapHostApplicationMode.EditMode))
        ' Raised after the new mode has been published, so handlers run once the publish call has
        ' returned.
        RaiseEvent ToggleEditMode(Me)
    End Sub

End Class

''' <summary>
''' The map toolbar of layers, links, options and the background picture. Each button raises
''' its event for the host.
''' </summary>
Public Class ctlMapDynamicTbar
    Inherits UserControl

    Public Event EditLayers(ByVal sender As Object)
    Public Event EditLinks(ByVal sender As Object)
    Public Event MapOptions(ByVal sender As Object)
    Public Event SetMapBackground(ByVal sender As Object)
    Public Event ScaleBackGround(ByVal sender As Object)
    Public Event ToggleMapBackGround(ByVal sender As Object)

    Public WithEvents btnEditLayers As New Button With {.Text = "L"}
    Public WithEvents btnEditLinks As New Button With {.Text = "Lk"}
    Public WithEvents btnMapOptions As New Button With {.Text = "O"}
    Public WithEvents btnSetBackground As New Button With {.Text = "B"}
    Public WithEvents btnScaleBackground As New Button With {.Text = "Sc"}
    Public WithEvents btnToggleBackground As New Button With {.Text = "T"}

    Public Sub New()
        ' Same row layout as the zoom toolbar; each event below passes this toolbar as sender.
        AddButtonRow(Me, New Button() {btnEditLayers, btnEditLinks, btnMapOptions, btnSetBackground, btnScaleBackground, btnToggleBackground})
    End Sub

    Private Sub btnEditLayers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditLayers.Click
        RaiseEvent EditLayers(Me)
    End Sub

    Private Sub btnEditLinks_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditLinks.Click
        RaiseEvent EditLinks(Me)
    End Sub

    Private Sub btnMapOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMapOptions.Click
        RaiseEvent MapOptions(Me)
    End Sub

    Private Sub btnSetBackground_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetBackground.Click
        RaiseEvent SetMapBackground(Me)
    End Sub

    Private Sub btnScaleBackground_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnScaleBackground.Click
        RaiseEvent ScaleBackGround(Me)
    End Sub

    Private Sub btnToggleBackground_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnToggleBackground.Click
        RaiseEvent ToggleMapBackGround(Me)
    End Sub

End Class
