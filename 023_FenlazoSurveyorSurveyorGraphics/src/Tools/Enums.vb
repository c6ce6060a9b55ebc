' Enumerations of the map engine. Several files spell one value in several ways: the later
' spellings are kept as aliases of the first, so every caller reads the same value.
Namespace Tools

    ''' <summary>
    ''' Seven names share 0 and seven share 1, so a mode set to SitePrimary equals EditMode and
    ''' eView. Enum.ToString on a shared value may give any one of the names that share it.
    ''' </summary>
    Public Enum eMapHostApplicationMode
        ViewMode = 0
        Navigation = ViewMode
        eSelectView = ViewMode
        Display = ViewMode
        eMapHostApplicationMode_Displaying = ViewMode
        ZoomPanMode = ViewMode
        SiteSecondary = ViewMode
        EditMode = 1
        Edit = EditMode
        EditMapMode = EditMode
        eEditView = EditMode
        eView = EditMode
        eMapHostApplicationMode_Editing = EditMode
        SitePrimary = EditMode
        ''' <summary>
        ''' Values 2 to 6 have one name each.
        ''' </summary>
        Basic = 2
        [ReadOnly] = 3
        Wall = 4
        eScopeStandalone = 5
        MapEditCreatePolygonStatus = 6
    End Enum

    Public Enum eMapProductType
        Surveyor = 0
        eTxMap = 1
        fmsSitePlanner = 2
    End Enum

    ''' <summary>
    ''' There are three distinct units: Feet is 0, Inches is 1 and Metric is 2. The other names are
    ''' aliases of these.
    ''' </summary>
    Public Enum eMapDrawingUnits
        Feet = 0
        eEnglish = Feet
        USClassic = Feet
        Inches = 1
        eInched = Inches
        Metric = 2
        eMetric = Metric
    End Enum

    ''' <summary>
    ''' PointZoom (4) has no alias.
    ''' </summary>
    Public Enum eMapMode
        None = 0
        eModeUndefined = None
        [Select] = 1
        SelectMode = [Select]
        Pan = 2
        PanMode = Pan
        WindowZoom = 3
        ZoomWindow = WindowZoom
        PointZoom = 4
    End Enum

    ''' <summary>
    ''' Ready, eNavigating and None are one state, so a test for any of them matches all three.
    ''' </summary>
    Public Enum eMapStatus
        None = 0
        Ready = None
        eNavigating = None
        WaitingToStartObject = 1
        InsertBlockDefinition = 2
        eInsertBlockCommand = InsertBlockDefinition
        MapObjectInserted = 3
    End Enum

    Public Enum eMapRenderingQuality
        eHighRendering = 0
        SuperHigh = 1
    End Enum

    ''' <summary>
    ''' Here Invalid is 1 and TooShort is 2, the reverse of eBlockNameValidationCode. A cast between
    ''' the two enums therefore swaps the meanings, and IsValidBlockName converts by name instead.
    ''' </summary>
    Public Enum eNamedStyleValidationCode
        Valid = 0
        IsValid = Valid
        Invalid = 1
        NameHasInvalidChars = Invalid
        TooShort = 2
        NameTooShort = TooShort
    End Enum

    ''' <summary>
    ''' eIsSystemLayer is 4 here but 2 in eLayerDeletionCode, so codes with the same name must not
    ''' be compared across these two enums.
    ''' </summary>
    Public Enum eLayerValidationCode
        Valid = 0
        eIsValid = Valid
        LayerExist = 1
        AlreadyExists = LayerExist
        CodeExists = LayerExist
        eNewNameAlreadyExists = LayerExist
        InvalidCharacter = 2
        ContainsInvalidChar = InvalidCharacter
        NotValid = 3
        IsEmptyString = NotValid
        NoCode = NotValid
        eIsSystemLayer = 4
        eSetToZero = 5
    End Enum

    ''' <summary>
    ''' Every success name shares 0, and each failure has several names for 1 or 2.
    ''' </summary>
    Public Enum eLayerDeletionCode
        CanDeleteLayer = 0
        ExistingLayerDeleted = CanDeleteLayer
        eDeleteSucceeded = CanDeleteLayer
        User_Layer = CanDeleteLayer
        LayerInUse = 1
        In_Use = LayerInUse
        LayerCannotBeDeleted = LayerInUse
        eEntitiesAttachedToLayer = LayerInUse
        SystemLayerUndeletable = 2
        System_Layer = SystemLayerUndeletable
        SystemLayerCannotBeDeleted = SystemLayerUndeletable
        eIsSystemLayer = SystemLayerUndeletable
    End Enum

    Public Enum eVertexMode
        None = 0
        AddPoint = 1
        AddVertex = AddPoint
        VertexMode = 2
        Vertex = VertexMode
        SegmentMode = 3
        Segment = SegmentMode
    End Enum

    Public Enum eScalePointType
        CenterScreen = 0
        eRulerOrigin = 1
    End Enum

    Public Enum eSelectionMode
        eIntersects = 0
        Powerful = 1
    End Enum

    ''' <summary>
    ''' GetGraphicObjectType only ever returns BlockReference, Text, Polygon, Line, PolyLine or
    ''' eNoPrimitive from this list.
    ''' </summary>
    Public Enum eGraphicPrimitiveType
        eNoPrimitive = 0
        Selection = 1
        [Select] = Selection
        Line = 2
        PolyLine = 3
        Polygon = 4
        Arc = 5
        Text = 6
        BlockReference = 7
        MarkPoint = 8
        MainlineMeasurePoint = 9
    End Enum

    Public Enum eSystemProgramType
        AllTypes = 0
        STATION_PROGRAMS = AllTypes
        Residential = 1
        Commercial = 2
    End Enum

    Public Enum eBlockViewType
        Categories = 0
        AllObjects = 1
    End Enum

    Public Enum eResourceType
        eIcon = 0
        eIco = eIcon
        rtIcon = eIcon
        eBitmap = 1
        eImage = eBitmap
        rtBitmap = eBitmap
    End Enum

    Public Enum eLinkToolboxChangeType
        None = 0
        Empty = None
        LoadAll = 1
        LayerAdded = 2
        ObjectProperty_Add = 3
        ObjectProperty_Edit = 4
        AlarmAction_Add = 5
    End Enum

    Public Enum eGraphicsHostMenuType
        LinkMapObjectOrEntity = 0
        LinkController = 1
        LinkSite = 2
        LinkLocation = 3
        LinkProgram = 4
        LinkControlZone = 5
        ControlZoneLinkManager = 6
        LinkCollectionMenu_Location = 7
        ControlZoneMenu_Controller = 8
        ControlZoneMenu_OverrideObject = 9
        ControlZoneMenu_Program = 10
        ControlZoneMenu_Site = 11
        ControlZoneMenu_SiteGroup = 12
        ControlZoneMenu_ZoneMainGroup = 13
    End Enum

    Public Enum eGraphicPropertiesAppearanceOptions
        eFull = 0
        eCustom = 1
        eStatusPanelAppearance = 2
    End Enum

    Public Enum MapStatusPanelType_e
        Standard = 0
        SMapDefault = Standard
        Advanced = 1
        SelectMode = 2
        GraphicObjectPropertiesPanel = 3
        CustomForm = 4
    End Enum

    Public Enum MapDesignation
        None = 0
        [Global] = 1
        Overview = 2
        Submap = 3
    End Enum

    ''' <summary>
    ''' No member has the value 4. General and MySurveyor_e are both Static (1).
    ''' </summary>
    Public Enum MapType
        None = 0
        [Static] = 1
        General = [Static]
        File = 2
        Filename = File
        Custom = 3
        MySurveyor_e = [Static]
        CImaging = 5
    End Enum

    Public Enum MapServerSource
        None = 0
        Local = 1
        File = 2
        Hybrid = 3
    End Enum

    ''' <summary>
    ''' Central_Type is the same value as IMMS (2).
    ''' </summary>
    Public Enum eFenlazoCentralTypes
        None = 0
        Other = 1
        IMMS = 2
        Central_Type = IMMS
        Surveyor = 3
        FENLAZO = 4
        LEXIS = 5
        MANIX = 6
        SmartLink = 7
        SMTV = 8
        CrystalSandBox = 9
        FenlazoCentralInterface = 10
        FenlazoCentralLink = 11
        SmartPlayer = 12
        Viper = 13
        SMM = 14
        SMP = 15
        SMS = 16
        SMD = 17
        eStandard_Central = 18
        eCIM_Central = 19
        eHCatalog = 20
        eSemiAutonomous = 21
    End Enum

    ''' <summary>
    ''' Undefined, Unknown and eNoType are all 0, so GetLinkableObjectTypeFromBlockRef's fallback
    ''' Unknown equals its Undefined.
    ''' </summary>
    Public Enum eGraphicsLinkObjectType
        Undefined = 0
        Unknown = Undefined
        eNoType = Undefined
        ''' <summary>
        ''' LinkableControllerEntity, returned for controller boundaries, equals Controller,
        ''' returned for Field Controllers blocks. A single Case Controller matches both.
        ''' </summary>
        Controller = 1
        eSMControllerObject = Controller
        KEY_CONTROLLER = Controller
        LinkableControllerEntity = Controller
        eHCA = Controller
        eHAC = Controller
        LocationGroup = 2
        eLocationGroup = LocationGroup
        eLocationGroupObject = LocationGroup
        LinkableLocationGroup = LocationGroup
        SubGroup = 3
        eSubGroup = SubGroup
        eSubGroupObject = SubGroup
        LinkableSubGroup = SubGroup
        Station = 4
        eSMStationObject = Station
        eLSTA = Station
        WaterSource = 5
        eWaterSource = WaterSource
        Detector = 6
        DRU = 7
        KEY_DRU_INFOPOPUP = DRU
        eHandControl = DRU
        DataLogger = 8
        MultipointRise = 9
        MultipointRiseLog = 10
        WaterDetector = 11
        ATR = 12
        ET = 13
        KEY_ETPOINT = ET
        Valve = 14
        eRCV = Valve
        pH = 15
        KEY_SYSTEM_PROGRAM = 16
        KEY_TERMINALTBOXP1 = 17
        KEY_HEADGRP = 18
        KEY_HEADSDATA = 19
        eVegetationIrrigationHead = KEY_HEADSDATA
        LinkDeviceToSite = 20
        LinkableDeviceLocationObjectCollection = 21
        LinkableEntityCollection = 22
        ''' <summary>
        ''' LinkableLocations and eLocation equal KEY_HEADGRP (18), so a Select Case on any one of
        ''' the three matches the others. The value 23 has no name.
        ''' </summary>
        LinkableLocations = KEY_HEADGRP
        eLocation = LinkableLocations
        LinkableSiteGroup = 24
        LinkableZoneMainGroup = 25
        eControllerGroupObject = 26
        ePlotSite = 27
        ePointInSite = 28
        eFlowMeter = 29
        eGenericSystemBlock = 30
        ''' <summary>
        ''' The values 31, 32 and 34 have no name.
        ''' </summary>
        eLogicalSprinkler = 33
        ''' <summary>
        ''' ePipe and eMainLine are both 35. GetLinkableObjectType returns this value for pipe
        ''' graphics.
        ''' </summary>
        ePipe = 35
        eMainLine = ePipe
        eUser = 36
        eWeatherStation = 37
    End Enum

    ''' <summary>The pipe kinds of the object model, by the names the trees and categories show.</summary>
    Public NotInheritable Class SMObjectModel
        ''' <summary>
        ''' SMDeclarations reuses these strings as its SYSTEM_OBJECTMODEL_ constants, so both
        ''' spellings compare equal.
        ''' </summary>
        Public Const DistributionPipe As String = "Distribution Pipe"
        Public Const PressurizedLateral As String = "Pressurized Lateral"
        Public Const NonPressurizedLateral As String = "Non-Pressurized Lateral"
    End Class

End Namespace
