Imports System.IO
Imports System.Windows.Forms
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.LinkManager
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Xunit

''' <summary>
''' Drives the map library's link forms with in-memory fakes of the host database and one
''' controller. One test also saves a map to a temporary .smp file and loads it into a second
''' surface with a separate fake host.
''' </summary>
Public Class MapLinkTests

    ''' <summary>A controller of the host database.</summary>
    Private Class FakeController
        Implements ILinkableControllerObject
        ''' <summary>
        ''' Holds the graphic items linked to this controller. Linking through the form puts the
        ''' shape's key here, which the test checks.
        ''' </summary>
        Private m_refs As New SMKeyedGraphicItemsCollection
        Public ReadOnly Property Key As String Implements ILinkableClientObject.Key
            Get
                ' The key ends in "7", the same number that ControllerID_Readonly and GetAddress
                ' return. GetControllerByKey matches on this exact string.
                Return CentralObjectKeys.ControllerKey & "7"
            End Get
        End Property
        Public ReadOnly Property GraphicObjectRef As Object Implements ILinkableClientObject.GraphicObjectRef
            Get
                ' The most recently linked graphic serves as the single reference.
                Return m_refs.LastObject
            End Get
        End Property
        Public Property GraphicObjectRefs As SMKeyedGraphicItemsCollection Implements ILinkableClientObject.GraphicObjectRefs
            Get
                Return m_refs
            End Get
            Set(value As SMKeyedGraphicItemsCollection)
                m_refs = value
            End Set
        End Property
        Public Function GetName() As String Implements ILinkableClientObject.GetName
            Return "Pump house"
        End Function
        Public Function GetMapText() As String Implements ILinkableClientObject.GetMapText
            Return GetName()
        End Function
        Public ReadOnly Property LinkStatus As Boolean Implements ILinkableControllerObject.LinkStatus
            Get
                ' The controller counts as linked as soon as any graphic item refers to it.
                Return m_refs.Count > 0
            End Get
        End Property
        Public Property MapTreeNode As TreeNode Implements ILinkableControllerObject.MapTreeNode
        Public Property LastCheckedFlow As String Implements ILinkableControllerObject.LastCheckedFlow
        Public ReadOnly Property ControllerID_Readonly As Integer = 7 Implements ILinkableControllerObject.ControllerID_Readonly
        Public ReadOnly Property SitePlusControllerName As String = "North / Pump house" Implements ILinkableControllerObject.SitePlusControllerName
        Public Function GetAddress() As Integer Implements ILinkableControllerObject.GetAddress
            Return 7
        End Function
        Public Function GetStationsColl() As ArrayList Implements ILinkableControllerObject.GetStationsColl
            Return New ArrayList
        End Function
    End Class

    ''' <summary>A host database holding one controller.</summary>
    Private Class FakeCentral
        Implements IFenlazoCentralDatabase
        ''' <summary>
        ''' The field is public so the tests can compare ClientObjectRef with this exact instance.
        ''' </summary>
        Public Controller As New FakeController
        Public ReadOnly Property CentralType As eFenlazoCentralTypes = eFenlazoCentralTypes.IMMS Implements IFenlazoCentralDatabase.CentralType
        Public Sub ClearClientObjectRefs() Implements IFenlazoCentralDatabase.ClearClientObjectRefs
        End Sub
        Public Function GetControllerByKey(strKey As String, siteKey As String) As ILinkableControllerObject Implements IFenlazoCentralDatabase.GetControllerByKey
            ' siteKey is ignored. Only this controller's key returns it, and any other key returns
            ' Nothing.
            Return If(strKey = Controller.Key, Controller, Nothing)
        End Function
        Public Function GetControllersColl() As ArrayList Implements IFenlazoCentralDatabase.GetControllersColl
            ' The host offers a list of exactly one controller.
            Return New ArrayList From {Controller}
        End Function
        Public Function GetControllersBySite(siteKey As String) As ICollection Implements IFenlazoCentralDatabase.GetControllersBySite
            ' Every site key yields the same one controller.
            Return GetControllersColl()
        End Function
        Public Function GetCurrentCatalogName() As String Implements IFenlazoCentralDatabase.GetCurrentCatalogName
            Return ""
        End Function
        Public Function GetDRUsColl() As ArrayList Implements IFenlazoCentralDatabase.GetDRUsColl
            Return New ArrayList
        End Function
        Public Function GetHeadsDataColl() As ArrayList Implements IFenlazoCentralDatabase.GetHeadsDataColl
            Return New ArrayList
        End Function
        Public Function GetLocationGroupByKey(strKey As String) As ILinkableLocationGroupObject Implements IFenlazoCentralDatabase.GetLocationGroupByKey
            Return Nothing
        End Function
        Public Function GetLocationGroupsColl() As ArrayList Implements IFenlazoCentralDatabase.GetLocationGroupsColl
            Return New ArrayList
        End Function
        Public Function GetManagementGroupsColl() As ArrayList Implements IFenlazoCentralDatabase.GetManagementGroupsColl
            Return New ArrayList
        End Function
        Public Function GetPipesColl() As ArrayList Implements IFenlazoCentralDatabase.GetPipesColl
            Return New ArrayList
        End Function
        Public Function GetSubGroupByKey(strKey As String) As ILinkableSubGroupObject Implements IFenlazoCentralDatabase.GetSubGroupByKey
            Return Nothing
        End Function
        Public Function GetSubGroupsColl() As ArrayList Implements IFenlazoCentralDatabase.GetSubGroupsColl
            Return New ArrayList
        End Function
        Public Function GetSystemName() As String Implements IFenlazoCentralDatabase.GetSystemName
            Return "Test"
        End Function
        Public Function GetSystemProgramCount() As Integer Implements IFenlazoCentralDatabase.GetSystemProgramCount
            Return 0
        End Function
        Public Function GetSystemProgramType() As eSystemProgramType Implements IFenlazoCentralDatabase.GetSystemProgramType
            Return eSystemProgramType.AllTypes
        End Function
        Public Function GetWaterSourcesColl() As ArrayList Implements IFenlazoCentralDatabase.GetWaterSourcesColl
            Return New ArrayList
        End Function
        Public Function HasActiveSystemProgram() As Boolean Implements IFenlazoCentralDatabase.HasActiveSystemProgram
            Return False
        End Function
        Public Function HasControllers() As Boolean Implements IFenlazoCentralDatabase.HasControllers
            Return True
        End Function
        Public Function HasLocationGroups() As Boolean Implements IFenlazoCentralDatabase.HasLocationGroups
            Return False
        End Function
        Public Function HasSubGroups() As Boolean Implements IFenlazoCentralDatabase.HasSubGroups
            Return False
        End Function
        Public Sub SetBitMapPath(strPath As String) Implements IFenlazoCentralDatabase.SetBitMapPath
        End Sub
        Public Sub SetDatabasePath(strPath As String) Implements IFenlazoCentralDatabase.SetDatabasePath
        End Sub
        Public Sub HandleMenusForIMMS(colLinkedPGMs As Hashtable, ByRef pgmsByMGRP As Hashtable, ByRef iLinker As ILinkerUtility, ByRef mnuItemProgramsIn As MenuItem) Implements IFenlazoCentralDatabase.HandleMenusForIMMS
        End Sub
        Public Sub PopulateMGRPAndProgramsMenu(ctlr As ILinkableControllerObject, ByRef mnuItemProgramsIn As MenuItem, ByRef iLinker As ILinkerUtility) Implements IFenlazoCentralDatabase.PopulateMGRPAndProgramsMenu
        End Sub
        Public Sub GenerateMapMenu(ByRef iLinker As ILinkerUtility) Implements IFenlazoCentralDatabase.GenerateMapMenu
        End Sub
        Public Sub GenerateMapMenuOverride(ByRef iLinker As ILinkerUtility, iLinkable As ILinkableClientObject) Implements IFenlazoCentralDatabase.GenerateMapMenuOverride
        End Sub
        Public Function TranslateMapItem(key As String) As String Implements IFenlazoCentralDatabase.TranslateMapItem
            ' Map item keys are returned unchanged, as are those in the method below.
            Return key
        End Function
        Public Function TranslateMapItemUsingMainBin(key As String) As String Implements IFenlazoCentralDatabase.TranslateMapItemUsingMainBin
            Return key
        End Function
        Public Function GetSelectedLinkable() As ILinkableClientObject Implements IFenlazoCentralDatabase.GetSelectedLinkable
            Return Nothing
        End Function
    End Class

    <Fact>
    Public Sub StyledObjectLinkedToControllerSurvivesSaveAndLoad()
        Dim central As New FakeCentral
        ' ClientDB is set before the map is created, so the surface has its host database from the
        ' start.
        Dim surface As New MapSurface With {.ClientDB = central}
        ' The map goes to a uniquely named temporary file, which is deleted once it has been
        ' reloaded.
        Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".smp")
        surface.CreateNewMap(path, New SizeF(500, 400), eMapDrawingUnits.Feet)
        Dim db As SMDB = surface.ActiveSite.Database

        ' A user layer named "Mainlines" of type SMPipeLayer is added and made active. The current
        ' properties then take that layer, blue, and width 2.5.
        db.UserLayers.Add(New SMPipeLayer("Mainlines", eLayerType.User))
        db.CurrentGraphicProperties.Layer = db.SetActiveLayer("Mainlines")
        db.CurrentGraphicProperties.LineColor = Color.Blue
        db.CurrentGraphicProperties.LineWidth = 2.5F
        ' The right triangle (0,0), (40,0), (40,30) has an area of 40 × 30 / 2 = 600, the value
        ' checked after the reload.
        Dim shape As New SMControllerBoundaryGraphic(New PointF() {New PointF(0, 0), New PointF(40, 0), New PointF(40, 30)})
        ' The shape is given a clone of the current properties rather than the shared object.
        shape.GraphicProperties = db.CurrentGraphicProperties.Clone()
        db.RoutAddedEntity(shape)
        ' The selection set, holding only this shape, is what the link form receives as the
        ' objects to link.
        db.CurrentSelectionSet.Add(shape)

        Using linker As New frmLinkMapObjectOrEntity(central, db.CurrentSelectionSet, eGraphicsLinkObjectType.Controller)
            linker.Show()
            ' Item 0 is the host's only controller.
            CType(linker.Controls.Find("lstViewTargetObjects", True)(0), ListView).Items(0).Selected = True
            ' Save is clicked before the form is disposed, so the link is made while the form is
            ' still open.
            CType(linker.Controls.Find("btnSave", True)(0), Button).PerformClick()
        End Using
        Assert.Same(central.Controller, shape.ClientObjectRef)
        ' The link runs both ways: the shape points to the controller, and the controller's refs
        ' hold the shape's key.
        Assert.True(central.Controller.GraphicObjectRefs.Contains(shape.Key))

        surface.SaveToFile(path)
        ' The reload uses a second fake host, so the controller asserted afterwards must come from
        ' the saved key through that host's GetControllerByKey, not from the object linked before.
        Dim other As New FakeCentral
        Dim reloaded As New MapSurface With {.ClientDB = other}
        reloaded.LoadFromFile(path)
        File.Delete(path)

        ' The copy is found by the original shape's key in the reloaded database's controller
        ' boundaries.
        Dim copy As SMGraphicObject = reloaded.ActiveSite.Database.ModelSpaceControllerBoundaries(shape.Key)
        Assert.IsType(Of SMControllerBoundaryGraphic)(copy)
        Assert.Equal("Mainlines", copy.GraphicProperties.Layer.Name)
        Assert.IsType(Of SMPipeLayer)(copy.GraphicProperties.Layer)
        ' Colors are compared as ARGB values, so only the color value has to survive, not the
        ' Color instance.
        Assert.Equal(Color.Blue.ToArgb, copy.GraphicProperties.LineColor.ToArgb)
        Assert.Equal(2.5F, copy.GraphicProperties.LineWidth)
        Assert.Equal(600.0, CType(copy, SMPathGraphic).Area)
        ' The link must be rebuilt against the new host's controller.
        Assert.Same(other.Controller, copy.ClientObjectRef)
    End Sub

    ' Linking a named controller zone through the link form keeps the zone's name.
    <Fact>
    Public Sub LinkFormKeepsTheNameOfTheZoneItLinks()
        Dim central As New FakeCentral
        ' The zone is not placed in any map or database; it only enters the form through the
        ' selection.
        Dim zone As New SMControllerBoundaryGraphic With {.Name = "North field"}
        Dim sel As New SMSelection
        sel.Add(zone)
        Using f As New frmLinkToControlZone(central, sel)
            f.Show()
            ' Item 0 is the host's single controller.
            CType(f.Controls.Find("lstViewControllers", True)(0), ListView).Items(0).Selected = True
            CType(f.Controls.Find("btnSave", True)(0), Button).PerformClick()
        End Using
        Assert.Same(central.Controller, zone.ClientObjectRef)
        ' The link must leave the zone's own name in place rather than renaming it.
        Assert.Equal("North field", zone.Name)
    End Sub

End Class
