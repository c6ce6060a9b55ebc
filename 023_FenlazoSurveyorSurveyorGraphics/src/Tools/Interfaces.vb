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
        ''' <summary>
        ''' A controller is looked up by its key together with a site key.
        ''' </summary>
        Function GetControllerByKey(ByVal strKey As String, ByVal siteKey As String) As ILinkableControllerObject
        Function GetControllersColl() As ArrayList
        Function GetControllersBySite(ByVal siteKey As String) As ICollection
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
        ''' <summary>
        ''' ByRef lets the implementation replace the caller's hashtable, linker or menu item, not
        ''' only fill them.
        ''' </summary>
        Sub HandleMenusForIMMS(ByVal colLinkedPGMs As Hashtable, ByRef pgmsByMGRP As Hashtable, ByRef iLinker As ILinkerUtility, ByRef mnuItemProgramsIn As MenuItem)
        Sub PopulateMGRPAndProgramsMenu(ByVal ctlr As ILinkableControllerObject, ByRef mnuItemProgramsIn As MenuItem, ByRef iLinker As ILinkerUtility)
        ''' <summary>
        ''' iLinker is passed ByRef, so the implementation may swap the caller's linker for another
        ''' one.
        ''' </summary>
        Sub GenerateMapMenu(ByRef iLinker As ILinkerUtility)
        Sub GenerateMapMenuOverride(ByRef iLinker As ILinkerUtility, ByVal iLinkable As ILinkableClientObject)
        ''' <summary>
        ''' This has the same signature as IMapTranslation.TranslateMapItem, but this interface does
        ''' not inherit IMapTranslation. A database class is only usable as IMapTranslation if it
        ''' implements both.
        ''' </summary>
        Function TranslateMapItem(ByVal key As String) As String
        Function TranslateMapItemUsingMainBin(ByVal key As String) As String
        Function GetSelectedLinkable() As ILinkableClientObject
    End Interface

    ''' <summary>Any host object a map object can be linked to.</summary>
    Public Interface ILinkableClientObject
        ''' <summary>
        ''' LinkGraphicObjectsToDB copies this Key into the ClientKey of each map object it links.
        ''' </summary>
        ReadOnly Property Key() As String
        ReadOnly Property GraphicObjectRef() As Object
        ''' <summary>
        ''' The property is settable because LinkGraphicObjectsToDB creates and assigns a collection
        ''' when it finds Nothing. It then adds and removes map objects here by their Key.
        ''' </summary>
        Property GraphicObjectRefs() As SMKeyedGraphicItemsCollection
        Function GetName() As String
        Function GetMapText() As String
    End Interface

    Public Interface ILinkableControllerObject
        Inherits ILinkableClientObject
        ''' <summary>
        ''' This is a linkable object that also has link status, a tree node, a flow reading and its
        ''' station list.
        ''' </summary>
        ReadOnly Property LinkStatus() As Boolean
        Property MapTreeNode() As TreeNode
        Property LastCheckedFlow() As String
        ReadOnly Property ControllerID_Readonly() As Integer
        ReadOnly Property SitePlusControllerName() As String
        Function GetAddress() As Integer
        Function GetStationsColl() As ArrayList
    End Interface

    Public Interface ILinkableIMMSStationObject
        Inherits ILinkableClientObject
        ReadOnly Property LinkStatus() As Boolean
        Property MapTreeNode() As TreeNode
    End Interface

    Public Interface ILinkableLocationGroupObject
        Inherits ILinkableClientObject
        ''' <summary>
        ''' The location group's integer id is exposed read-only.
        ''' </summary>
        ReadOnly Property LocationGroupID_Readonly() As Integer
    End Interface

    Public Interface ILinkableSubGroupObject
        Inherits ILinkableClientObject
        ''' <summary>
        ''' Both parent ids are exposed, along with getters for the parent objects themselves.
        ''' </summary>
        ReadOnly Property ManagementGroupID_Readonly() As Integer
        ReadOnly Property LocationGroupID_Readonly() As Integer
        Function GetManagementGroup() As ILinkableManagementGroupObject
        Function GetLocationGroup() As ILinkableLocationGroupObject
    End Interface

    Public Interface ILinkableStationObject
        Inherits ILinkableClientObject
        ReadOnly Property LocationGroupID_Readonly() As Integer
        ReadOnly Property ManagementGroupID_Readonly() As Integer
        ''' <summary>
        ''' A station carries the ids and addresses of its groups and controller, so no separate
        ''' lookup is needed.
        ''' </summary>
        ReadOnly Property StationAddress_Readonly() As Integer
        ReadOnly Property ControllerID_Readonly() As Integer
        ReadOnly Property ControllerAddress_Readonly() As Integer
        ReadOnly Property IsInUse() As Boolean
        Function GetStationName() As String
        Function GetSprinklerType() As String
        Function GetStationFlow() As Single
    End Interface

    Public Interface ILinkableHeadObject
        Inherits ILinkableClientObject
        ReadOnly Property StationRef() As ILinkableStationObject
        Function GetFlow() As Double
        Function GetHeadTypeModel() As String
        Function GetRadius() As Double
    End Interface

    Public Interface ILinkableHeadObjects
        Function GetHeadsColl() As ArrayList
    End Interface

    Public Interface ILinkableManagementGroupObject
        Inherits ILinkableClientObject
        ReadOnly Property ManagementGroupID_Readonly() As Integer
    End Interface

    ''' <summary>A map object a host object can be linked to.</summary>
    Public Interface ILinkableGraphicObject
    End Interface

    ''' <summary>
    ''' The key prefixes of host objects: a key is the four-character prefix of its kind
    ''' followed by the object's id.
    ''' </summary>
    Public NotInheritable Class CentralObjectKeys
        ''' <summary>
        ''' Each prefix is four characters including the underscore. For example, ControllerKey
        ''' followed by id 12 gives "CTL_12".
        ''' </summary>
        Public Const ControllerKey As String = "CTL_"
        Public Const LocationGroupKey As String = "LGR_"
        Public Const SubGroupKey As String = "SGR_"
        Public Const StationKey As String = "STA_"
    End Class

    ''' <summary>The database and link kind a linker works for.</summary>
    Public Interface IClientDBLinkerUtility
        ''' <summary>
        ''' This is the database and the link kind the linker builds menus for.
        ''' </summary>
        Property ClientDB() As IFenlazoCentralDatabase
        Property LinkObjectType() As eGraphicsLinkObjectType
    End Interface

    ''' <summary>Builds and shows the link menu of a map object.</summary>
    Public Interface ILinkerUtility
        Inherits IClientDBLinkerUtility
        ''' <summary>
        ''' The linker's ContextMenu is settable, so the database's menu builders can supply or
        ''' replace it.
        ''' </summary>
        Property Menu() As ContextMenu
    End Interface

    ''' <summary>A toolbar whose configure-toolbars command the host handles.</summary>
    Public Interface IConfigureToolbars
        ''' <summary>
        ''' The event has no parameters, so a handler only knows which toolbar raised it by the
        ''' object it subscribed to.
        ''' </summary>
        Event ConfigureToolbars()
    End Interface

End Namespace
