Imports System.IO
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database

Namespace Tools

    ''' <summary>
    ''' eValidationOK is 0 and is the only success code returned by IsValidBlockName.
    ''' </summary>
    Public Enum eBlockNameValidationCode
        eValidationOK = 0
        eNameTooShort = 1
        eNameHasInvalidChars = 2
    End Enum

    ''' <summary>
    ''' GetBlockCategoryType maps the system block category names onto these groups.
    ''' </summary>
    Public Enum eGraphicsSystemBlockCategories
        eNONE = 0
        eSTATIONS = 1
        eCONTROLLERS = 2
        eSENSORS = 3
        eVALVES_AND_INSTRUMENTS = 4
        eMAINLINES = 5
        eSPRINKLER = 6
    End Enum

    ''' <summary>
    ''' The names, constants and shared helpers of the map: the system layer, style, block and
    ''' category names, the toolbar list, linking of map objects to host objects and upkeep of
    ''' block definitions.
    ''' </summary>
    Public Module SMDeclarations

        Public Enum CentralObjectTypes
            Controller = 0
            LocationGroup = 1
            RotoSpray = 2
        End Enum

        ''' <summary>
        ''' StatusBar shares 5 with Drawing, and eDrawing shares 12 with DrawingToolbar. So the
        ''' "Status Bar" toolbar entry has type 5 while the "Drawing" entry has type 12.
        ''' </summary>
        Public Enum eToolbarTypes
            eNone = 0
            Map = 1
            Prop = 2
            GraphicPropertyEditor = Prop
            Status = 3
            Zoom = 4
            Drawing = 5
            StatusBar = Drawing
            Layers = 6
            LayersToolbar = Layers
            [Select] = 7
            Irrigation = 8
            Legends = 9
            LinksAndMonuments = 10
            Columns = 11
            DrawingToolbar = 12
            eDrawing = DrawingToolbar
        End Enum

        Public Const SYSTEM_LAYERNAME_ZERO As String = "0"
        Public Const SYSTEM_LAYERNAME_CONTROLLER_BOUNDARIES As String = "Controller Boundaries"
        Public Const SYSTEM_LAYERNAME_LOCATION_BOUNDARIES As String = "Location Boundaries"
        Public Const SYSTEM_LAYERNAME_SUBGROUP_BOUNDARIES As String = "Sub Group Boundaries"
        Public Const SYSTEM_LAYERNAME_DISTRIBUTION_PIPES As String = "Distribution Pipes"
        Public Const SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES As String = "Pressurized Lateral Pipes"
        Public Const SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES As String = "Non-Pressurized Lateral Pipes"

        Public Const SYSTEM_STYLENAME_DEFAULTSTYLE As String = "Default Style"

        ''' <summary>
        ''' These alias the SMObjectModel constants, so either spelling gives an equal string.
        ''' </summary>
        Public Const SYSTEM_OBJECTMODEL_DISTRIBUTIONPIPE As String = SMObjectModel.DistributionPipe
        Public Const SYSTEM_OBJECTMODEL_PRESSURIZEDLATERAL As String = SMObjectModel.PressurizedLateral
        Public Const SYSTEM_OBJECTMODEL_NONPRESSURIZEDLATERAL As String = SMObjectModel.NonPressurizedLateral

        Public Const SYSTEM_BLOCKCATEGORYNAME_UNASSIGNED As String = "Unassigned"
        Public Const SYSTEM_BLOCKCATEGORYNAME_FIELDCONTROLLERS As String = "Field Controllers"
        Public Const SYSTEM_BLOCKCATEGORYNAME_WATERSOURCES As String = "Water Sources"
        Public Const SYSTEM_BLOCKCATEGORYNAME_DATARETRIEVALUNITS As String = "Data Retrieval Units"
        Public Const SYSTEM_BLOCKCATEGORYNAME_WEATHERSTATIONS As String = "Weather Stations"
        Public Const SYSTEM_BLOCKCATEGORYNAME_LOCATIONS As String = "Locations"
        Public Const SYSTEM_BLOCKCATEGORYNAME_FLOWMETERS As String = "Flow Meters"
        Public Const SYSTEM_BLOCKCATEGORYNAME_VIHSPRINKLERS As String = "VIH Sprinklers"
        Public Const SYSTEM_BLOCKCATEGORYNAME_OTHERSPRINKLERS As String = "Other Sprinklers"
        Public Const SYSTEM_BLOCKCATEGORYNAME_REMOTECONTROLVALVES As String = "Remote Control Valves"

        Public Const SYSTEM_BLOCKDEFNAME_FIELDCONTROLLER As String = "Field Controller"
        Public Const SYSTEM_BLOCKDEFNAME_WEATHERSTATION As String = "Weather Station"
        Public Const SYSTEM_BLOCKDEFNAME_VIH As String = "VIH"
        Public Const SYSTEM_BLOCKDEFNAME_VSX As String = "VSX"

        ''' <summary>
        ''' Color cannot be declared Const, so these are public fields. Any code can reassign them,
        ''' and every later reader sees the new color.
        ''' </summary>
        Public COL_CZ_CTLR_HIGHLIGHTED_BORDER As Color = Color.Red
        Public COL_CZ_LOCS_HIGHLIGHTED_BORDER As Color = Color.MediumBlue

        ''' <summary>
        ''' The field stays Nothing until TOOLBARSCOLL is first read.
        ''' </summary>
        Private m_toolbars As SMToolbarEntries

        ''' <summary>The toolbars of the map screen, by name.</summary>
        Public ReadOnly Property TOOLBARSCOLL() As SMToolbarEntries
            Get
                ' The list is built on first read only. Later reads return the same instance, so
                ' IsVisible changes last for the life of the process.
                If m_toolbars Is Nothing Then
                    m_toolbars = New SMToolbarEntries
                    ' Add keys each entry by its Name through KeyOf, so TOOLBARSCOLL("layers")
                    ' finds the Layers entry. The order here is the Item(index) order.
                    m_toolbars.Add(New SMToolbarEntry("Drawing", True, eToolbarTypes.DrawingToolbar))
                    m_toolbars.Add(New SMToolbarEntry("Graphic Properties", True, eToolbarTypes.GraphicPropertyEditor))
                    m_toolbars.Add(New SMToolbarEntry("Layers", True, eToolbarTypes.Layers))
                    m_toolbars.Add(New SMToolbarEntry("Status Bar", True, eToolbarTypes.StatusBar))
                End If
                Return m_toolbars
            End Get
        End Property

        ''' <summary>A style name must be at least two characters of letters, digits, blanks, - or _.</summary>
        Public Function IsValidNamedStyleName(ByVal name As String) As eNamedStyleValidationCode
            ' Length is measured after trimming, so " a " is TooShort although it has three
            ' characters. Nothing is TooShort too.
            If name Is Nothing OrElse name.Trim.Length < 2 Then Return eNamedStyleValidationCode.TooShort
            ' The loop checks the untrimmed name, so blanks are allowed anywhere, and letters
            ' outside ASCII pass. For example, "Main-Line_2" is Valid, while "Main.Line" is
            ' Invalid at the dot.
            For Each c As Char In name
                If Not (Char.IsLetterOrDigit(c) OrElse c = " "c OrElse c = "-"c OrElse c = "_"c) Then Return eNamedStyleValidationCode.Invalid
            Next
            Return eNamedStyleValidationCode.Valid
        End Function

        ''' <summary>A block name follows the rule of style names.</summary>
        Public Function IsValidBlockName(ByVal name As String) As eBlockNameValidationCode
            ' The result is converted by meaning, not by number: a style TooShort (2) becomes
            ' eNameTooShort (1).
            Select Case IsValidNamedStyleName(name)
                Case eNamedStyleValidationCode.TooShort
                    Return eBlockNameValidationCode.eNameTooShort
                Case eNamedStyleValidationCode.Invalid
                    Return eBlockNameValidationCode.eNameHasInvalidChars
            End Select
            Return eBlockNameValidationCode.eValidationOK
        End Function

        ''' <summary>The kind of host object a map object stands for.</summary>
        Public Function GetLinkableObjectType(ByVal obj As SMGraphicObject) As eGraphicsLinkObjectType
            ' Block references are typed by their definition's category rather than by class. The
            ' tests run in order and the first match wins.
            If TypeOf obj Is SMBlockReference Then Return GetLinkableObjectTypeFromBlockRef(CType(obj, SMBlockReference))
            If TypeOf obj Is SMLocationBoundaryGraphic Then Return eGraphicsLinkObjectType.LinkableLocationGroup
            ' Management group boundaries give the same result as sub group boundaries.
            If TypeOf obj Is SMSubGroupBoundaryGraphic OrElse TypeOf obj Is SMManagementGroupGraphic Then Return eGraphicsLinkObjectType.LinkableSubGroup
            If TypeOf obj Is SMControllerBoundaryGraphic Then Return eGraphicsLinkObjectType.LinkableControllerEntity
            If TypeOf obj Is SMPipeGraphic Then Return eGraphicsLinkObjectType.ePipe
            Return eGraphicsLinkObjectType.Undefined
        End Function

        ''' <summary>The kind of drawing primitive a map object is.</summary>
        Public Function GetGraphicObjectType(ByVal obj As SMGraphicObject) As eGraphicPrimitiveType
            If TypeOf obj Is SMBlockReference Then Return eGraphicPrimitiveType.BlockReference
            If TypeOf obj Is SMTextGraphic Then Return eGraphicPrimitiveType.Text
            ' Closed is tested before point count. A closed two-point path is a Polygon, an open
            ' one with two points is a Line, and an open one with any other count, including 0 or
            ' 1, is a PolyLine.
            If TypeOf obj Is SMPathGraphic Then
                If CType(obj, SMPathGraphic).IsClosed Then Return eGraphicPrimitiveType.Polygon
                If CType(obj, SMPathGraphic).Points.Count = 2 Then Return eGraphicPrimitiveType.Line
                Return eGraphicPrimitiveType.PolyLine
            End If
            Return eGraphicPrimitiveType.eNoPrimitive
        End Function

        ''' <summary>The bounds of the objects together.</summary>
        Public Function GetBounds(ByVal objects As IEnumerable) As RectangleF
            Dim r As RectangleF = RectangleF.Empty
            For Each o As SMGraphicObject In objects
                ' The first object's rectangle seeds the result and later ones are unioned into
                ' it. For example, (0,0,10,10) and (5,5,10,10) give (0,0,15,15). No objects gives
                ' RectangleF.Empty, and an element that is not an SMGraphicObject raises
                ' InvalidCastException.
                r = If(r.IsEmpty, o.Rectangle, RectangleF.Union(r, o.Rectangle))
            Next
            Return r
        End Function

        ''' <summary>The kind of host object a block stands for, from its category and name.</summary>
        Public Function GetLinkableObjectTypeFromBlockRef(ByVal blockRef As SMBlockReference) As eGraphicsLinkObjectType
            ' A missing reference or definition returns Undefined, which has the same number as
            ' the Unknown returned at the end.
            If blockRef Is Nothing OrElse blockRef.BlockDef Is Nothing Then Return eGraphicsLinkObjectType.Undefined
            Dim def As SMBasicBlockDefinition = blockRef.BlockDef
            ' A definition with no category is compared as an empty name, matches no Case and
            ' falls through to Unknown.
            Select Case If(def.BlockCategory Is Nothing, "", def.BlockCategory.Name)
                Case SYSTEM_BLOCKCATEGORYNAME_FIELDCONTROLLERS
                    ' Only within Field Controllers, a block named Weather Station in any letter
                    ' case counts as ET. Every other block there is a Controller.
                    If String.Compare(def.BlockName, SYSTEM_BLOCKDEFNAME_WEATHERSTATION, True) = 0 Then Return eGraphicsLinkObjectType.ET
                    Return eGraphicsLinkObjectType.Controller
                Case SYSTEM_BLOCKCATEGORYNAME_WEATHERSTATIONS
                    Return eGraphicsLinkObjectType.ET
                Case SYSTEM_BLOCKCATEGORYNAME_WATERSOURCES
                    Return eGraphicsLinkObjectType.WaterSource
                Case SYSTEM_BLOCKCATEGORYNAME_DATARETRIEVALUNITS
                    Return eGraphicsLinkObjectType.DRU
                Case SYSTEM_BLOCKCATEGORYNAME_LOCATIONS
                    Return eGraphicsLinkObjectType.LinkableLocations
                Case SYSTEM_BLOCKCATEGORYNAME_FLOWMETERS
                    Return eGraphicsLinkObjectType.eFlowMeter
                Case SYSTEM_BLOCKCATEGORYNAME_REMOTECONTROLVALVES
                    Return eGraphicsLinkObjectType.Valve
                ' Both sprinkler categories map to Station.
                Case SYSTEM_BLOCKCATEGORYNAME_VIHSPRINKLERS, SYSTEM_BLOCKCATEGORYNAME_OTHERSPRINKLERS
                    Return eGraphicsLinkObjectType.Station
            End Select
            Return eGraphicsLinkObjectType.Unknown
        End Function

        ''' <summary>The system group of a block category.</summary>
        Public Function GetBlockCategoryType(ByVal category As SMBlockCategory) As eGraphicsSystemBlockCategories
            If category Is Nothing Then Return eGraphicsSystemBlockCategories.eNONE
            Select Case category.Name
                ' Data retrieval units are grouped with controllers, and flow meters with weather
                ' stations as sensors. Unassigned and any unlisted name give eNONE.
                Case SYSTEM_BLOCKCATEGORYNAME_FIELDCONTROLLERS, SYSTEM_BLOCKCATEGORYNAME_DATARETRIEVALUNITS
                    Return eGraphicsSystemBlockCategories.eCONTROLLERS
                Case SYSTEM_BLOCKCATEGORYNAME_WEATHERSTATIONS, SYSTEM_BLOCKCATEGORYNAME_FLOWMETERS
                    Return eGraphicsSystemBlockCategories.eSENSORS
                Case SYSTEM_BLOCKCATEGORYNAME_REMOTECONTROLVALVES
                    Return eGraphicsSystemBlockCategories.eVALVES_AND_INSTRUMENTS
                Case SYSTEM_BLOCKCATEGORYNAME_WATERSOURCES
                    Return eGraphicsSystemBlockCategories.eMAINLINES
                Case SYSTEM_BLOCKCATEGORYNAME_VIHSPRINKLERS, SYSTEM_BLOCKCATEGORYNAME_OTHERSPRINKLERS
                    Return eGraphicsSystemBlockCategories.eSPRINKLER
                Case SYSTEM_BLOCKCATEGORYNAME_LOCATIONS
                    Return eGraphicsSystemBlockCategories.eSTATIONS
            End Select
            Return eGraphicsSystemBlockCategories.eNONE
        End Function

        ''' <summary>
        ''' Links each map object to the host object: an object linked elsewhere before is taken
        ''' from that object's list first.
        ''' </summary>
        Public Sub LinkGraphicObjectsToDB(ByVal linkable As Object, ByVal graphicObjects As IEnumerable)
            If linkable Is Nothing OrElse graphicObjects Is Nothing Then Return
            ' Each element is cast to SMGraphicObject, and Nothing elements are skipped. The
            ' linkable is Object, so its Key and GraphicObjectRefs are late bound: any host object
            ' with those members works, and others raise MissingMemberException.
            For Each o As SMGraphicObject In graphicObjects
                If o Is Nothing Then Continue For
                Dim previous As Object = o.ClientObjectRef
                ' Removing the object from its previous host's list keeps each map object listed
                ' under one host only. The step is skipped when relinking to the same host.
                If previous IsNot Nothing AndAlso previous IsNot linkable Then
                    Dim refs As SMKeyedGraphicItemsCollection = CType(previous.GraphicObjectRefs, SMKeyedGraphicItemsCollection)
                    If refs IsNot Nothing Then refs.Remove(o.Key)
                End If
                o.ClientObjectRef = linkable
                o.ClientKey = CStr(linkable.Key)
                Dim ownRefs As SMKeyedGraphicItemsCollection = CType(linkable.GraphicObjectRefs, SMKeyedGraphicItemsCollection)
                ' A host with no list yet gets a new one before the object is added.
                If ownRefs Is Nothing Then
                    ownRefs = New SMKeyedGraphicItemsCollection
                    linkable.GraphicObjectRefs = ownRefs
                End If
                ' The keyed Add skips a duplicate key, so linking the same object to the same host
                ' twice leaves one entry.
                ownRefs.Add(o)
            Next
        End Sub

        ''' <summary>Files a map object under the model space list of the database its kind belongs to.</summary>
        Public Sub SetGraphicObjectParent(ByVal db As SMDB, ByVal obj As SMGraphicObject)
            If db Is Nothing OrElse obj Is Nothing Then Return
            ' The database picks the collection from the object's kind, and the object's Parent is
            ' set to it.
            obj.Parent = db.CollectionFor(obj)
        End Sub

        ''' <summary>Reads an ini file: [section] lines open a section, key=value lines fill it.</summary>
        Public Sub PopulateIniDictionary(ByVal reader As TextReader, ByVal entries As SMIniEntries)
            ' section stays Nothing until the first header, so key lines before any header are
            ' dropped.
            Dim section As Hashtable = Nothing
            Dim line As String = reader.ReadLine()
            While line IsNot Nothing
                line = line.Trim
                ' Lines are trimmed first, so indented headers and trailing blanks are accepted.
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    section = New Hashtable(StringComparer.OrdinalIgnoreCase)
                    ' A repeated section name replaces the earlier table, so the earlier section's
                    ' keys are lost. Section names ignore case through SMIniEntries.
                    entries(line.Substring(1, line.Length - 2).Trim) = section
                ElseIf section IsNot Nothing AndAlso line.Contains("=") AndAlso Not line.StartsWith(";") Then
                    ' The line is split at the first "=", so "Path=a=b" gives key "Path" and value
                    ' "a=b". A repeated key keeps its last value, and key lookups ignore case.
                    Dim at As Integer = line.IndexOf("="c)
                    section(line.Substring(0, at).Trim) = line.Substring(at + 1).Trim
                End If
                ' The reader is read to its end but not closed; the caller owns it.
                line = reader.ReadLine()
            End While
        End Sub

        ''' <summary>Makes the given objects the primitives of the block definition.</summary>
        Public Sub UpdateBlockDefinition(ByVal blockDef As SMBasicBlockDefinition, ByVal objects As IEnumerable, ByVal db As SMDB)
            If blockDef Is Nothing Then Return
            ' Existing primitives are cleared first, so the definition holds only the given
            ' objects and is never merged with its old content.
            blockDef.Primitives.Clear()
            If objects IsNot Nothing Then
                For Each o As SMGraphicObject In objects
                    ' Block references are skipped, so a definition never holds another block
                    ' reference. Each primitive added is what Clone returns, not the map object
                    ' itself.
                    If Not TypeOf o Is SMBlockReference Then blockDef.Primitives.Add(o.Clone())
                Next
            End If
            ' LastBounds is recomputed from the new primitives; with none it is RectangleF.Empty.
            blockDef.LastBounds = GetBounds(blockDef.Primitives)
            ' db is optional; when it is given, the database is marked as changed.
            If db IsNot Nothing Then db.IsDirty = True
        End Sub

        ''' <summary>
        ''' Takes a block definition out of the library. A block still placed on the map stays:
        ''' False is returned.
        ''' </summary>
        Public Function DeleteBlockDefinition(ByVal blockDef As SMBasicBlockDefinition, ByVal db As SMDB) As Boolean
            If blockDef Is Nothing OrElse db Is Nothing Then Return False
            ' Every map object is checked for a reference to this exact definition instance, and
            ' the search stops at the first one found, leaving the library unchanged.
            For Each o As SMGraphicObject In db.GraphicObjects
                If TypeOf o Is SMBlockReference AndAlso CType(o, SMBlockReference).BlockDef Is blockDef Then Return False
            Next
            ' The definition is removed from the library under its BlockName, and True is
            ' returned.
            db.BlockLibrary.Blocks.Remove(blockDef.BlockName)
            db.IsDirty = True
            Return True
        End Function

    End Module

    ''' <summary>The sections of an ini file, each a table of its keys and values.</summary>
    Public Class SMIniEntries
        Inherits Dictionary(Of String, Hashtable)

        Public Sub New()
            ' Section names ignore case, so "[Colors]" and entries("colors") match.
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub
    End Class

End Namespace
