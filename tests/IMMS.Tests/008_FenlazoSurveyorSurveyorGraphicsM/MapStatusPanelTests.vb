Imports System.Reflection
Imports System.Windows.Forms
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.MapToolbars
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Xunit

Public Class MapStatusPanelTests
    ''' <summary>A station of the host database, which map objects can be linked to.</summary>
    Private Class LinkableStation
        Implements ILinkableClientObject
        ''' <summary>
        ''' The fixed key STA1 is the key that the linked map objects refer to.
        ''' </summary>
        Public ReadOnly Property Key As String = "STA1" Implements ILinkableClientObject.Key
        Public ReadOnly Property GraphicObjectRef As Object Implements ILinkableClientObject.GraphicObjectRef
            Get
                ' The station's graphic reference is whichever object was linked last.
                Return GraphicObjectRefs.LastObject
            End Get
        End Property
        Public Property GraphicObjectRefs As New SMKeyedGraphicItemsCollection Implements ILinkableClientObject.GraphicObjectRefs
        Public Function GetName() As String Implements ILinkableClientObject.GetName
            Return "Station 1"
        End Function
        Public Function GetMapText() As String Implements ILinkableClientObject.GetMapText
            Return GetName()
        End Function
    End Class

    <Fact>
    Public Sub PublishedEditModeReachesThePanel()
        Dim panel As New ctlMapStatusPanel
        ' told starts at Wall, a mode never published here, so a change in it shows that
        ' ChangeEditMode was raised.
        Dim told As eMapHostApplicationMode = eMapHostApplicationMode.Wall
        AddHandler panel.ChangeEditMode, Sub(m) told = m
        MapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.eEditView)
        Assert.Equal(eMapHostApplicationMode.eEditView, panel.EditMode)
        Assert.Equal(eMapHostApplicationMode.eEditView, told)
        ' The second publish shows the panel follows later changes, and it also leaves the shared
        ' mode back in select view.
        MapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.eSelectView)
        Assert.Equal(eMapHostApplicationMode.eSelectView, panel.EditMode)
    End Sub

    ' Two map objects are linked to one station; Clear Link on the first, in edit view, unlinks it
    ' alone: the station keeps the second, and the first keeps no key to be linked again by.
    <Fact>
    Public Sub ClearLinkReleasesOnlyTheSelectedGraphic()
        Dim sta As New LinkableStation
        Dim first As New SMPathGraphic, second As New SMPathGraphic
        ' Both objects are linked to the one station, so it holds two references before Clear
        ' Link.
        SMDeclarations.LinkGraphicObjectsToDB(sta, New SMGraphicObject() {first, second})
        Dim panel As New ctlMapStatusPanel
        ' The mode is shared by every control, so edit view is published before the click and
        ' select view is restored afterwards.
        MapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.eEditView)
        ' The private field is set to first, which acts as the object the panel has selected.
        GetType(ctlMapStatusPanel).GetField("m_OEnt", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(panel, first)
        ' btnClearLink_Click may show a modal form. A WinForms Timer ticks inside that form's
        ' message loop, so every 100 ms each open modal form is closed with OK.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                                   f.DialogResult = DialogResult.OK
                               Next
                           End Sub
        t.Start()
        Try
            GetType(ctlMapStatusPanel).GetMethod("btnClearLink_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(panel, New Object() {Nothing, EventArgs.Empty})
        Finally
            ' The timer is stopped and the mode reset even when the click handler throws.
            t.Stop()
            MapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.eSelectView)
        End Try

        Assert.Null(first.ClientObjectRef)
        Assert.Equal("", first.ClientKey)
        Assert.Same(sta, second.ClientObjectRef)
        ' Only second's key is left among the station's linked objects.
        Assert.Equal(New String() {second.Key}, sta.GraphicObjectRefs.Items.Select(Function(g) g.Key).ToArray())
    End Sub
End Class
