Imports IMSCore.CoreFramework
Imports Xunit

' The screens as they lay out on a shown form: their designers take places and sizes from their
' .resx, and the controls a user reaches are on screen.
Public Class LayoutTests

    ''' <summary>
    ''' Searches the whole control tree below parent, because searchAllChildren is True, and takes
    ''' the first control with that name. If no control matches, the (0) index throws. If the
    ''' control is of another type, CType throws. So a renamed or retyped designer control fails the
    ''' test here rather than at an assertion.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ' Shows the screen filling a 900 x 700 form, or docked where its container docks it.
    Private Shared Function Host(ByVal screen As Control, Optional ByVal dock As DockStyle = DockStyle.Fill) As Form
        ' The 900 x 700 client area is the space the size checks measure against: the home list
        ' must take more than 700 of the 900 pixels of width and more than 300 of the 700 of
        ' height.
        Dim f As New Form With {.ClientSize = New Size(900, 700)}
        ' Fill makes the screen take the whole client area. Top, which the status panel test
        ' passes, keeps the form's width but leaves the height to the control itself.
        screen.Dock = dock
        f.Controls.Add(screen)
        ' Showing the form creates the window handles and lays the controls out. DoEvents then
        ' lets the queued layout and paint messages run, so sizes and positions read after Host
        ' returns are those of the shown form.
        f.Show()
        Application.DoEvents()
        ' The caller disposes the form with Using, and disposing a form disposes the controls it
        ' holds, the screen among them.
        Return f
    End Function

    ''' <summary>
    ''' The home screen's item list must grow with the form, and it must start at or below the
    ''' bottom of the status panel, so that the two never overlap.
    ''' </summary>
    <Fact>
    Public Sub HomeScreenListFillsItsTabBelowTheStatusPanel()
        Dim home As New RenvaVio.ctlHomeScreen
        Using Host(home)
            Dim list As ListView = Find(Of ListView)(home, "lstItems")
            Dim status As Control = Find(Of Control)(home, "CtlHomeScreenStatusPanel1")
            ' The list's size is the failure message, so a failing run reports the size the list
            ' actually got.
            Assert.True(list.Width > 700 AndAlso list.Height > 300, list.Size.ToString())
            ' Both rectangles are converted to screen coordinates before they are compared,
            ' because the status panel and the list can sit in different containers whose Top and
            ' Bottom are measured from different origins.
            Assert.True(status.RectangleToScreen(status.ClientRectangle).Bottom <= list.RectangleToScreen(list.ClientRectangle).Top)
        End Using
    End Sub

    ''' <summary>
    ''' Each label must be visible and must end at or left of its field's left edge. It must also
    ''' overlap the field vertically: the label's top is above the field's bottom and the field's
    ''' top is above the label's bottom, so the two share at least one pixel row.
    ''' </summary>
    <Fact>
    Public Sub SystemInformationLabelsSitBesideTheirFields()
        Dim info As New RenvaVio.ctlSystemInformation
        Using Host(info)
            For Each pair As String() In New String()() {New String() {"lblCentralName", "txtCentralName"}, New String() {"lblName", "txtName"}, New String() {"lblSyncInterval", "cboSyncInterval"}}
                Dim lbl As Control = Find(Of Control)(info, pair(0))
                Dim field As Control = Find(Of Control)(info, pair(1))
                ' Left, Right, Top and Bottom are measured in each control's own parent. The
                ' label's name is the failure message, so it names the pair that failed.
                Assert.True(lbl.Visible AndAlso lbl.Right <= field.Left AndAlso lbl.Top < field.Bottom AndAlso field.Top < lbl.Bottom, pair(0))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The fourth slot must be visible and the runtimes grid must be taller than 100 pixels once
    ''' the screen fills the form.
    ''' </summary>
    <Fact>
    Public Sub ProgrammingShowsItsSlotsAndRuntimesGrid()
        Dim prog As New RenvaVio.ctlProgramming
        Using Host(prog)
            Assert.True(Find(Of Control)(prog, "ctlSlot4").Visible)
            Assert.True(Find(Of Control)(prog, "CtlRuntimes1").Height > 100)
        End Using
    End Sub

    <Fact>
    Public Sub ETSettingsShowTheRainfallPlantRuntimeAndCycleSoakButtons()
        Dim et As New RenvaVio.ctlETSettings
        Using Host(et)
            ' Each button's name is its own failure message, so a failing assertion names the
            ' button that is missing or hidden.
            For Each name As String In New String() {"btnRainfall", "btnConfigPlant", "btnETRuntimes", "btnCycleSoak"}
                Assert.True(Find(Of Button)(et, name).Visible, name)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub MapLButtonShowsAndHidesTheLayersBar()
        ' The map container gets a system with an empty site collection, which is enough for it to
        ' be shown with no site at all.
        Dim map As New RenvaVio.ctlMapContainer With {.SystemReference = New IMMSSystem With {.SystemSites = New Sites}}
        Using Host(map)
            Dim dyn As Fenlazo.Surveyor.SurveyorGraphics.ctlMapDynamicTbar = Find(Of Fenlazo.Surveyor.SurveyorGraphics.ctlMapDynamicTbar)(map, "CtlMapDynamicTbar1")
            Dim layers As Control = Find(Of Control)(map, "CtlMapLayersTbar1")
            ' Two clicks on the dynamic toolbar's layers button toggle the layers bar: the first
            ' click must show it and the second must hide it again.
            dyn.btnEditLayers.PerformClick()
            Assert.True(layers.Visible)
            dyn.btnEditLayers.PerformClick()
            Assert.False(layers.Visible)
        End Using
    End Sub

    ' In edit mode the map's toolbars dialog shows the Graphic Properties box: inside the docked map,
    ' at its right edge. In view mode, where a new map starts, it stays hidden.
    <Fact>
    Public Sub MapGraphicPropertiesShowAtTheMapsRightEdge()
        Dim map As New RenvaVio.ctlMapContainer With {.SystemReference = New IMMSSystem With {.SystemSites = New Sites}}
        Using Host(map)
            ' The entry built here is named Graphic Properties, is of the Prop toolbar type and
            ' has True as its second argument.
            Dim entry As New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry("Graphic Properties", True, Fenlazo.Surveyor.SurveyorGraphics.Tools.SMDeclarations.eToolbarTypes.Prop)
            ' ToolbarEntrySelection is not public, so it is found by reflection and invoked with
            ' the entry directly. GetMethod gives Nothing if the method is renamed, and the Invoke
            ' below then throws.
            Dim apply As Reflection.MethodInfo = GetType(RenvaVio.ctlMapContainer).GetMethod("ToolbarEntrySelection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            apply.Invoke(map, New Object() {entry})
            Dim box As Control = Find(Of Control)(map, "ultraEGB_Properties")
            ' The map starts in view mode, so applying the entry leaves the box hidden.
            Assert.False(box.Visible)
            ' The mode is published globally rather than on this map, so it stays in force for any
            ' later code in the same process. Other tests publish the mode they need before they
            ' rely on it.
            Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR.PublishGlobalMapEditMode(Me, Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode.EditMode)
            apply.Invoke(map, New Object() {entry})
            Assert.True(box.Visible)
            ' The box's right edge must lie between 0 and 8 pixels in from the map's client width,
            ' so it must never be beyond it.
            Assert.InRange(map.ClientSize.Width - box.Right, 0, 8)
        End Using
    End Sub

    ' The toolbars dialog's Status Bar entry shows and hides the box that holds the map's status panel.
    <Fact>
    Public Sub MapToolbarsStatusBarEntryShowsAndHidesTheStatusPanel()
        Dim map As New RenvaVio.ctlMapContainer With {.SystemReference = New IMMSSystem With {.SystemSites = New Sites}}
        Using Host(map)
            Dim apply As Reflection.MethodInfo = GetType(RenvaVio.ctlMapContainer).GetMethod("ToolbarEntrySelection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' The dialog is built in edit mode over the full toolbar collection and the map's
            ' system. Its visibility event is then routed to the map's non-public
            ' ToolbarEntrySelection with the entry it carries.
            Using dlg As New Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.frmConfigureToolbars(Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode.EditMode, Fenlazo.Surveyor.SurveyorGraphics.Tools.SMDeclarations.TOOLBARSCOLL, map.SystemReference)
                AddHandler dlg.ChangeToolBarVisibility, Sub(tbe) apply.Invoke(map, New Object() {tbe})
                dlg.Show()
                ' Single picks the one list line whose tagged toolbar entry is named Status Bar,
                ' and it throws if there is none or more than one.
                Dim entry As ListViewItem = Find(Of ListView)(dlg, "ListViewToolbars").Items.Cast(Of ListViewItem).Single(Function(i) CType(i.Tag, Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry).Name = "Status Bar")
                ' Each check change is expected to raise the dialog's visibility event and so run
                ' ToolbarEntrySelection. The group box is looked up again by name after each
                ' change.
                entry.Checked = True
                Assert.True(Find(Of Control)(map, "UltraGroupBox1").Visible)
                entry.Checked = False
                Assert.False(Find(Of Control)(map, "UltraGroupBox1").Visible)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MapStatusPanelShowsItsEditButtonInEditAndSelectView()
        Dim panel As New Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlMapStatusPanel
        ' docked at the top, as the map container docks it: it caps its own height
        Using Host(panel, DockStyle.Top)
            ' The edit button must show in both the edit view and the select view; the mode's name
            ' is the failure message.
            For Each mode As Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode In New Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode() {Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode.eEditView, Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode.eSelectView}
                panel.EditMode = mode
                Assert.True(Find(Of Button)(panel, "btnEdit").Visible, mode.ToString())
            Next
        End Using
    End Sub

End Class
