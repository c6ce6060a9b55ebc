Imports System.Windows.Forms

Namespace Tools

    ''' <summary>A map control or form that shows text through the host's translation of map keys.</summary>
    Public Interface IMapTranslation
        Function TranslateMapItem(ByVal key As String) As String
    End Interface

    ''' <summary>
    ''' The host application's central database, as the map sees it: its controllers, groups and
    ''' stations to link map objects to, its translations and the menus it builds for a link.
    ''' </summary>
    Public Interface IFenlazoCentralDatabase
        ReadOnly Property CentralType() As eFenlazoCentralTypes
        Sub ClearClientObjectRefs()
        Function GetControllerByKey(ByVal strKey As String, ByVal siteKey As String) As ILinkableControllerObject
        Function GetControllersColl() As ArrayList
        Function GetCurrentCatalogName() As String
        Function GetDRUsColl() As ArrayList
        Function GetHeadsDataColl() As ArrayList
        Function GetLocationGroupByKey(ByVal strKey As String) As ILinkableLocationGroupObject
        Function GetLocationGroupsColl() As ArrayList
        Function GetManagementGroupsColl() As ArrayList
        Function GetPipesColl() As ArrayList
        Function GetSubGroupByKey(ByVal strKey As String) As ILinkableSubGroupObject
        Function GetSubGroupsColl() As ArrayList
        Function GetSystemName() As String
        Function GetSystemProgramCount() As Integer
        Function GetSystemProgramType() As eSystemProgramType
        Function GetWaterSourcesColl() As ArrayList
        Function HasActiveSystemProgram() As Boolean
        Function HasControllers() As Boolean
        Function HasLocationGroups() As Boolean
        Function HasSubGroups() As Boolean
        Sub SetBitMapPath(ByVal strPath As String)
        Sub SetDatabasePath(ByVal strPath As String)
        Sub HandleMenusForIMMS(ByVal colLinkedPGMs As Hashtable, ByRef pgmsByMGRP As Hashtable, ByRef iLinker As ILinkerUtility, ByRef mnuItemProgramsIn As MenuItem)
        Sub PopulateMGRPAndProgramsMenu(ByVal ctlr As ILinkableControllerObject, ByRef mnuItemProgramsIn As MenuItem, ByRef iLinker As ILinkerUtility)
        Sub GenerateMapMenu(ByRef iLinker As ILinkerUtility)
        Sub GenerateMapMenuOverride(ByRef iLinker As ILinkerUtility, ByVal iLinkable As ILinkableClientObject)
        Function TranslateMapItem(ByVal key As String) As String
        Function TranslateMapItemUsingMainBin(ByVal key As String) As String
        Function GetSelectedLinkable() As ILinkableClientObject
    End Interface

    ''' <summary>Any host object a map object can be linked to.</summary>
    Public Interface ILinkableClientObject
        ReadOnly Property Key() As String
        ReadOnly Property GraphicObjectRef() As Object
        Property GraphicObjectRefs() As SMKeyedGraphicItemsCollection
        Function GetName() As String
        Function GetMapText() As String
    End Interface

    Public Interface ILinkableControllerObject
        ReadOnly Property Key() As String
        ReadOnly Property GraphicObjectRef() As Object
        Property GraphicObjectRefs() As SMKeyedGraphicItemsCollection
        ReadOnly Property LinkStatus() As Boolean
        Property MapTreeNode() As TreeNode
        Property LastCheckedFlow() As String
        ReadOnly Property ControllerID_Readonly() As Integer
        ReadOnly Property SitePlusControllerName() As String
        Function GetStationsColl() As ArrayList
    End Interface

    Public Interface ILinkableIMMSStationObject
        ReadOnly Property Key() As String
        ReadOnly Property GraphicObjectRef() As Object
        Property GraphicObjectRefs() As SMKeyedGraphicItemsCollection
        ReadOnly Property LinkStatus() As Boolean
        Property MapTreeNode() As TreeNode
    End Interface

    Public Interface ILinkableLocationGroupObject
        ReadOnly Property LocationGroupID_Readonly() As Integer
    End Interface

    Public Interface ILinkableSubGroupObject
        ReadOnly Property Key() As String
        Function GetManagementGroup() As ILinkableManagementGroupObject
        Function GetLocationGroup() As ILinkableLocationGroupObject
    End Interface

    Public Interface ILinkableStationObject
        ReadOnly Property Key() As String
        ReadOnly Property LocationGroupID_Readonly() As Integer
        ReadOnly Property ManagementGroupID_Readonly() As Integer
        Function GetSprinklerType() As String
        Function GetStationFlow() As Double
    End Interface

    Public Interface ILinkableHeadObject
        ReadOnly Property Key() As String
        ReadOnly Property StationRef() As ILinkableStationObject
        Function GetFlow() As Double
        Function GetHeadTypeModel() As String
        Function GetRadius() As Double
    End Interface

    Public Interface ILinkableHeadObjects
        Function GetHeadsColl() As ArrayList
    End Interface

    Public Interface ILinkableManagementGroupObject
    End Interface

    Public Interface ILinkableGraphicObject
    End Interface

    ''' <summary>The database and link kind a linker works for.</summary>
    Public Interface IClientDBLinkerUtility
        Property ClientDB() As IFenlazoCentralDatabase
        Property LinkObjectType() As eGraphicsLinkObjectType
    End Interface

    ''' <summary>Builds and shows the link menu of a map object.</summary>
    Public Interface ILinkerUtility
        Inherits IClientDBLinkerUtility
        Property Menu() As ContextMenu
    End Interface

    ''' <summary>A toolbar whose configure-toolbars command the host handles.</summary>
    Public Interface IConfigureToolbars
        Event ConfigureToolbars()
    End Interface

End Namespace
