Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects

Namespace Database

    ''' <summary>The named views of a map.</summary>
    Public Class SMViews
        Inherits SMItemsCollection(Of SMView)

        ''' <summary>
        ''' Indexer by view name. Reading defers to the base collection; assigning either overwrites
        ''' the view stored under a matching key or adds the value as a new entry under the given
        ''' key.
        ''' </summary>
        Default Public Overloads Property Item(ByVal key As String) As SMView
            Get
                Return MyBase.Item(key)
            End Get
            Set(ByVal value As SMView)
                If Contains(key) Then
                    ' The slot to overwrite is found by comparing each stored key with the given
                    ' key ignoring case, and the first match is replaced. The stored key keeps its
                    ' own spelling, so assigning under "PLAN" to a view kept as "Plan" leaves the
                    ' key "Plan".
                    m_items(m_keys.First(Function(k) String.Compare(k, key, True) = 0)) = value
                Else
                    Add(value, key)
                End If
            End Set
        End Property
    End Class

    ''' <summary>The block definitions of a map, by name.</summary>
    Public Class SMBlockDefinitions
        Inherits SMItemsCollection(Of SMBasicBlockDefinition)

        ''' <summary>
        ''' Key-first overload that forwards to the base Add with the arguments swapped, so a caller
        ''' can file a definition under a name it chooses.
        ''' </summary>
        Public Overloads Sub Add(ByVal key As String, ByVal item As SMBasicBlockDefinition)
            MyBase.Add(item, key)
        End Sub

        ''' <summary>
        ''' Supplies a definition's block name as its key for the base collection.
        ''' </summary>
        Protected Overrides Function KeyOf(ByVal item As SMBasicBlockDefinition) As String
            Return item.BlockName
        End Function

        ''' <summary>The blocks ordered by category name, then block name.</summary>
        Public ReadOnly Property SortedValuesByCat() As SMBasicBlockDefinition()
            Get
                ' Sorts by category name first, treating a missing category as the empty string,
                ' so uncategorised blocks come before all others. Ties are broken by block name.
                ' Both keys compare ordinally and ignore case: categories Nothing, "b" and "A"
                ' sort as Nothing, "A", "b". Each call builds a new array.
                Return Values.OrderBy(Function(b) If(b.BlockCategory Is Nothing, "", b.BlockCategory.Name), StringComparer.OrdinalIgnoreCase) _
                    .ThenBy(Function(b) b.BlockName, StringComparer.OrdinalIgnoreCase).ToArray()
            End Get
        End Property
    End Class

    ''' <summary>The blocks of a map and their categories.</summary>
    Public Class SMBlockLibrary
        ''' <summary>
        ''' Definitions keyed by block name. GetBlockDef, GetBlockSize and SetBlockSize all go
        ''' through this collection's indexer.
        ''' </summary>
        Private m_blocks As New SMBlockDefinitions
        ''' <summary>
        ''' Categories. GetCategory fills this on demand, so it holds only the categories that have
        ''' been asked for.
        ''' </summary>
        Private m_categories As New SMItemsCollection(Of SMBlockCategory)

        Public ReadOnly Property Blocks() As SMBlockDefinitions
            Get
                Return m_blocks
            End Get
        End Property

        Public ReadOnly Property BlockCategories() As SMItemsCollection(Of SMBlockCategory)
            Get
                Return m_categories
            End Get
        End Property

        Public Function GetBlockDef(ByVal blockName As String) As SMBasicBlockDefinition
            Return m_blocks(blockName)
        End Function

        Public Function GetBlockSize(ByVal blockName As String) As SizeF
            ' Reads the size stored on the definition itself. What happens for an unknown name is
            ' left to the collection's indexer.
            Return m_blocks(blockName).Size
        End Function

        Public Sub SetBlockSize(ByVal blockName As String, ByVal size As SizeF)
            ' Writes straight onto the stored definition, so every later InsertBlock of this block
            ' scales against the new size.
            m_blocks(blockName).Size = size
        End Sub

        ''' <summary>The category of that name, added when the library has none.</summary>
        Public Function GetCategory(ByVal name As String) As SMBlockCategory
            ' A category is created and added only when none of that name is held yet. Later calls
            ' with the same name then find the one added here instead of making another.
            If Not m_categories.Contains(name) Then m_categories.Add(New SMBlockCategory(name))
            Return m_categories(name)
        End Function
    End Class

    ''' <summary>A background image shown under the map.</summary>
    Public Class SMBackgroundInfo
        ''' <summary>
        ''' Starts visible, so an image assigned to a new map's background shows without IsVisible
        ''' being set as well.
        ''' </summary>
        Private m_visible As Boolean = True
        Private m_image As Image
        Private m_bounds As RectangleF

        Public Property IsVisible() As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
            End Set
        End Property

        Public Property Image() As Image
            Get
                Return m_image
            End Get
            Set(ByVal value As Image)
                m_image = value
            End Set
        End Property

        Public Property Bounds() As RectangleF
            Get
                Return m_bounds
            End Get
            Set(ByVal value As RectangleF)
                m_bounds = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The database of one map: its layers, styles, objects, views and blocks, the current
    ''' style and selection, the grid and zoom. A map is kept as an XML file (.smp).
    ''' </summary>
    Partial Public Class SMDB

        ''' <summary>
        ''' Shared by every SMDB and built on first read of SystemLayers, so all maps see the same
        ''' layer objects.
        ''' </summary>
        Private Shared s_systemLayers As SMLayers
        ''' <summary>
        ''' Shared by every SMDB and built on first read of SystemStyles.
        ''' </summary>
        Private Shared s_systemStyles As SMNamedStyles

        Private m_userLayers As New SMLayers
        Private m_namedStyles As New SMNamedStyles
        ''' <summary>
        ''' Master list of every object on the map. The five model space lists below hold the same
        ''' objects again, filed by kind through CollectionFor.
        ''' </summary>
        Private m_objects As New SMGraphicObjectList("Graphic Objects")
        Private m_modelSpaceObjects As New SMModelSpaceObjects
        Private m_modelSpaceEntities As New SMModelSpaceEntities
        Private m_controllerBoundaries As New SMControllerBoundaries
        Private m_locationBoundaries As New SMLocationBoundaries
        Private m_subGroupBoundaries As New SMSubGroupBoundaries
        Private m_views As New SMViews
        Private m_blockLibrary As New SMBlockLibrary
        ''' <summary>
        ''' RemoveEntity and ClearGraphicObjects take objects out of this as well, so it does not
        ''' keep objects that are gone from the map.
        ''' </summary>
        Private m_selection As New SMSelection
        ''' <summary>
        ''' Starts as a style named like the system default style. The constructor then puts it on
        ''' layer 0.
        ''' </summary>
        Private m_currentStyle As New SMGraphicStyle(SYSTEM_STYLENAME_DEFAULTSTYLE)
        ''' <summary>
        ''' The layer RoutAddedEntity gives an object whose style has no layer. It is changed only
        ''' through SetActiveLayer.
        ''' </summary>
        Private m_activeLayer As SMLayer
        Private m_units As eMapDrawingUnits = eMapDrawingUnits.Feet
        Private m_size As New SizeF(1024, 768)
        Private m_transform As PointF
        Private m_zoom As Single = 1
        Private m_gridSpacing As Single = 10
        Private m_showGrid As Boolean
        Private m_gridColor As Color = Color.LightGray
        ''' <summary>
        ''' Stays Nothing until the GridPen getter creates it from m_gridColor.
        ''' </summary>
        Private m_gridPen As Pen
        Private m_backColor As Color = Color.White
        Private m_background As New SMBackgroundInfo
        ''' <summary>
        ''' Set by RoutAddedEntity, RemoveEntity and ClearGraphicObjects. Clearing it is left to
        ''' callers through IsDirty.
        ''' </summary>
        Private m_dirty As Boolean

        Public Sub New()
            ' Reading SystemLayers here builds the shared system layers when the first map is
            ' created. Both the active layer and the current style then point at the shared layer
            ' 0 object.
            m_activeLayer = SystemLayers(SYSTEM_LAYERNAME_ZERO)
            m_currentStyle.Layer = m_activeLayer
        End Sub

        ''' <summary>The layers every map has: layer 0, the boundary layers and the pipe layers.</summary>
        Public Shared ReadOnly Property SystemLayers() As SMLayers
            Get
                ' Built once, on the first read. There are seven layers: layer 0, two control-zone
                ' layers for controller and location boundaries, one sub-group boundary layer and
                ' three pipe layers. All of them are typed as system layers.
                If s_systemLayers Is Nothing Then
                    Dim l As New SMLayers
                    l.Add(New SMLayer(SYSTEM_LAYERNAME_ZERO, eLayerType.System))
                    l.Add(New SMControlZoneLayer(SYSTEM_LAYERNAME_CONTROLLER_BOUNDARIES, eLayerType.System))
                    l.Add(New SMControlZoneLayer(SYSTEM_LAYERNAME_LOCATION_BOUNDARIES, eLayerType.System))
                    l.Add(New SMMGRPLayer(SYSTEM_LAYERNAME_SUBGROUP_BOUNDARIES, eLayerType.System))
                    l.Add(New SMPipeLayer(SYSTEM_LAYERNAME_DISTRIBUTION_PIPES, eLayerType.System))
                    l.Add(New SMPipeLayer(SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES, eLayerType.System))
                    l.Add(New SMPipeLayer(SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES, eLayerType.System))
                    s_systemLayers = l
                End If
                Return s_systemLayers
            End Get
        End Property

        ''' <summary>The styles every map has: the default style.</summary>
        Public Shared ReadOnly Property SystemStyles() As SMNamedStyles
            Get
                ' The single default style is put on the shared layer 0. Reading SystemLayers here
                ' builds the layers first when they do not exist yet.
                If s_systemStyles Is Nothing Then
                    s_systemStyles = New SMNamedStyles
                    Dim st As New SMGraphicStyle(SYSTEM_STYLENAME_DEFAULTSTYLE)
                    st.Layer = SystemLayers(SYSTEM_LAYERNAME_ZERO)
                    s_systemStyles.Add(st)
                End If
                Return s_systemStyles
            End Get
        End Property

        ''' <summary>
        ''' An image or icon embedded in this library under a name ending in "name.ico" (or .bmp
        ''' for an image); Nothing when there is none.
        ''' </summary>
        Public Shared Function GetEmbeddedImageResource(ByVal name As String, ByVal resType As eResourceType) As Object
            Dim asm As [Assembly] = GetType(SMDB).Assembly
            ' Any resType other than eIcon is loaded as a bitmap from a ".bmp" resource.
            Dim ext As String = If(resType = eResourceType.eIcon, ".ico", ".bmp")
            For Each resName As String In asm.GetManifestResourceNames
                ' A resource matches when its name ends with "." plus the name plus the extension,
                ' ignoring case. So "Res.Pump.ico" matches "pump", but "Res.BigPump.ico" does not.
                ' The first match in manifest order is the one loaded.
                If resName.EndsWith("." & name & ext, StringComparison.OrdinalIgnoreCase) Then
                    Using s As Stream = asm.GetManifestResourceStream(resName)
                        If resType = eResourceType.eIcon Then Return New Icon(s)
                        Return New Bitmap(s)
                    End Using
                End If
            Next
            ' Reached only when no manifest resource name matches.
            Return Nothing
        End Function

        Public ReadOnly Property UserLayers() As SMLayers
            Get
                Return m_userLayers
            End Get
        End Property

        Public Property NamedStyles() As SMNamedStyles
            Get
                Return m_namedStyles
            End Get
            Set(ByVal value As SMNamedStyles)
                ' Replaces the whole collection. Objects keep whatever styles they already hold.
                m_namedStyles = value
            End Set
        End Property

        ''' <summary>Every object of the map, in drawing order.</summary>
        Public ReadOnly Property GraphicObjects() As SMGraphicObjectList
            Get
                Return m_objects
            End Get
        End Property

        Public ReadOnly Property ModelSpaceObjects() As SMModelSpaceObjects
            Get
                Return m_modelSpaceObjects
            End Get
        End Property

        Public ReadOnly Property ModelSpaceEntities() As SMModelSpaceEntities
            Get
                Return m_modelSpaceEntities
            End Get
        End Property

        Public ReadOnly Property ModelSpaceControllerBoundaries() As SMControllerBoundaries
            Get
                Return m_controllerBoundaries
            End Get
        End Property

        Public ReadOnly Property ModelSpaceLocationBoundaries() As SMLocationBoundaries
            Get
                Return m_locationBoundaries
            End Get
        End Property

        Public ReadOnly Property ModelSpaceSubGroupBoundaries() As SMSubGroupBoundaries
            Get
                Return m_subGroupBoundaries
            End Get
        End Property

        Public Property Views() As SMViews
            Get
                Return m_views
            End Get
            Set(ByVal value As SMViews)
                ' Replaces the whole view collection at once.
                m_views = value
            End Set
        End Property

        Public ReadOnly Property BlockLibrary() As SMBlockLibrary
            Get
                Return m_blockLibrary
            End Get
        End Property

        Public ReadOnly Property CurrentSelectionSet() As SMSelection
            Get
                Return m_selection
            End Get
        End Property

        ''' <summary>The style new objects are drawn with.</summary>
        Public Property CurrentGraphicProperties() As SMGraphicStyle
            Get
                Return m_currentStyle
            End Get
            Set(ByVal value As SMGraphicStyle)
                ' Replaces the style object itself. RoutAddedEntity and InsertBlock clone
                ' whichever style is current at the time they run.
                m_currentStyle = value
            End Set
        End Property

        Public ReadOnly Property ActiveLayer() As SMLayer
            Get
                Return m_activeLayer
            End Get
        End Property

        Public Property Units() As eMapDrawingUnits
            Get
                Return m_units
            End Get
            Set(ByVal value As eMapDrawingUnits)
                m_units = value
            End Set
        End Property

        Public Property Size() As SizeF
            Get
                Return m_size
            End Get
            Set(ByVal value As SizeF)
                m_size = value
            End Set
        End Property

        ''' <summary>The offset of the map on the surface, in map units.</summary>
        Public Property Transform() As PointF
            Get
                Return m_transform
            End Get
            Set(ByVal value As PointF)
                m_transform = value
            End Set
        End Property

        Public Property ZoomDecimal() As Single
            Get
                Return m_zoom
            End Get
            Set(ByVal value As Single)
                m_zoom = value
            End Set
        End Property

        Public Property GridSpacing() As Single
            Get
                Return m_gridSpacing
            End Get
            Set(ByVal value As Single)
                m_gridSpacing = value
            End Set
        End Property

        Public Property ShowGrid() As Boolean
            Get
                Return m_showGrid
            End Get
            Set(ByVal value As Boolean)
                m_showGrid = value
            End Set
        End Property

        Public Property GridColor() As Color
            Get
                Return m_gridColor
            End Get
            Set(ByVal value As Color)
                m_gridColor = value
                ' Keeps an existing pen's colour in step with the new colour. When there is no pen
                ' yet, the GridPen getter later creates one with this colour.
                If m_gridPen IsNot Nothing Then m_gridPen.Color = value
            End Set
        End Property

        Public Property GridPen() As Pen
            Get
                ' The pen is created on first use with the current grid colour.
                If m_gridPen Is Nothing Then m_gridPen = New Pen(m_gridColor)
                Return m_gridPen
            End Get
            Set(ByVal value As Pen)
                m_gridPen = value
            End Set
        End Property

        Public Property GridDashStyle() As DashStyle
            Get
                ' Going through GridPen means that reading or setting the dash style also creates
                ' the pen when there is none.
                Return GridPen.DashStyle
            End Get
            Set(ByVal value As DashStyle)
                GridPen.DashStyle = value
            End Set
        End Property

        Public Property BackColor() As Color
            Get
                Return m_backColor
            End Get
            Set(ByVal value As Color)
                m_backColor = value
            End Set
        End Property

        Public ReadOnly Property BackGroundInfo() As SMBackgroundInfo
            Get
                Return m_background
            End Get
        End Property

        ''' <summary>True when the map changed since it was loaded or saved.</summary>
        Public Property IsDirty() As Boolean
            Get
                Return m_dirty
            End Get
            Set(ByVal value As Boolean)
                m_dirty = value
            End Set
        End Property

        ''' <summary>A user layer or system layer by name; Nothing when there is none.</summary>
        Public Function GetLayer(ByVal name As String) As SMLayer
            ' User layers are searched before system layers, so a user layer would hide a system
            ' layer of the same name. IsValidLayerName refuses such names for new layers.
            If m_userLayers.Contains(name) Then Return m_userLayers(name)
            If SystemLayers.Contains(name) Then Return SystemLayers(name)
            Return Nothing
        End Function

        ''' <summary>Makes the named layer the one new objects go on, and returns it.</summary>
        Public Function SetActiveLayer(ByVal name As String) As SMLayer
            Dim l As SMLayer = GetLayer(name)
            ' An unknown name throws SMItemNotFoundException and leaves the active layer as it
            ' was, instead of returning Nothing.
            If l Is Nothing Then Throw New SMItemNotFoundException(name)
            m_activeLayer = l
            Return l
        End Function

        ''' <summary>
        ''' Checks a name for a new layer: not empty, none of the characters a layer name may not
        ''' hold, not layer 0 nor another system layer, and no user layer of that name yet.
        ''' </summary>
        Public Function IsValidLayerName(ByVal name As String) As eLayerValidationCode
            ' The checks run in order and the first one that fails decides the code. Nothing,
            ' empty and all-blank names give NotValid.
            If name Is Nothing OrElse name.Trim.Length = 0 Then Return eLayerValidationCode.NotValid
            ' Later checks use the trimmed name, so " Walls " is tested as "Walls". The caller's
            ' string is not changed.
            name = name.Trim
            If name.IndexOfAny("<>/\:;?*|=`[]{}""".ToCharArray) >= 0 Then Return eLayerValidationCode.InvalidCharacter
            ' Layer 0 is caught by an exact, case-sensitive comparison before the general
            ' system-layer test, so it gets its own code, eSetToZero.
            If name = SYSTEM_LAYERNAME_ZERO Then Return eLayerValidationCode.eSetToZero
            If SystemLayers.Contains(name) Then Return eLayerValidationCode.eIsSystemLayer
            ' Only reached for names that are neither layer 0 nor a system layer, so LayerExist
            ' always refers to a user layer.
            If m_userLayers.Contains(name) Then Return eLayerValidationCode.LayerExist
            Return eLayerValidationCode.Valid
        End Function

        ''' <summary>
        ''' Fills the block library of a new map with the system map objects the drawing toolbar
        ''' offers, each in its system category.
        ''' </summary>
        Public Sub AddSystemBlocks()
            ' Four pairs of block name and category name. VSX and the field controller share one
            ' category.
            For Each nameAndCategory() As String In {({SYSTEM_BLOCKDEFNAME_VIH, SYSTEM_BLOCKCATEGORYNAME_VIHSPRINKLERS}), ({SYSTEM_BLOCKDEFNAME_VSX, SYSTEM_BLOCKCATEGORYNAME_FIELDCONTROLLERS}),
                                                     ({SYSTEM_BLOCKDEFNAME_FIELDCONTROLLER, SYSTEM_BLOCKCATEGORYNAME_FIELDCONTROLLERS}), ({SYSTEM_BLOCKDEFNAME_WEATHERSTATION, SYSTEM_BLOCKCATEGORYNAME_WEATHERSTATIONS})}
                ' GetBlockCategory creates each category on first use, so the category shared by
                ' VSX and the field controller is made once and reused.
                m_blockLibrary.Blocks.Add(NewSystemBlock(nameAndCategory(0), GetBlockCategory(nameAndCategory(1))))
            Next
        End Sub

        ''' <summary>A system map object: a symbol whose icon and picture are embedded under its name.</summary>
        Private Shared Function NewSystemBlock(ByVal blockName As String, ByVal category As SMBlockCategory) As SMBasicBlockDefinition
            ' The icon is the embedded ".ico" resource named after the block. The block's picture
            ' is a bitmap drawn from that icon.
            Dim ico As Icon = CType(GetEmbeddedImageResource(blockName, eResourceType.eIcon), Icon)
            ' Every system block gets a fixed 20 by 20 size, and InsertBlock scales references
            ' against that size.
            Return New SMBasicBlockDefinition(blockName, category) With {.IsSystemBlock = True, .Size = New SizeF(20, 20), .Icon = ico, .Image = ico.ToBitmap}
        End Function

        ''' <summary>The block category of that name, added when the library has none.</summary>
        Public Function GetBlockCategory(ByVal name As String) As SMBlockCategory
            Return m_blockLibrary.GetCategory(name)
        End Function

        ''' <summary>The model space list an object of this kind is filed under.</summary>
        Friend Function CollectionFor(ByVal obj As SMGraphicObject) As SMGraphicObjectList
            ' The tests run in this order and the first match wins. Controller boundaries, then
            ' location boundaries, then sub-group and management groups share one list, then block
            ' references and pipes, and everything else goes to the entities list.
            If TypeOf obj Is SMControllerBoundaryGraphic Then Return m_controllerBoundaries
            If TypeOf obj Is SMLocationBoundaryGraphic Then Return m_locationBoundaries
            If TypeOf obj Is SMSubGroupBoundaryGraphic OrElse TypeOf obj Is SMManagementGroupGraphic Then Return m_subGroupBoundaries
            If TypeOf obj Is SMBlockReference OrElse TypeOf obj Is SMPipeGraphic Then Return m_modelSpaceObjects
            Return m_modelSpaceEntities
        End Function

        ''' <summary>
        ''' Adds an object to the map: it takes the current style when it has no layer, and is
        ''' filed under its model space list.
        ''' </summary>
        Public Sub RoutAddedEntity(ByVal obj As SMGraphicObject)
            ' An object without a style gets a clone of the current style. A style that is already
            ' set is kept as it is.
            If obj.GraphicProperties Is Nothing Then obj.GraphicProperties = m_currentStyle.Clone()
            ' Only a style with no layer takes the active layer. A style cloned from the current
            ' style keeps that style's layer, which the constructor set to layer 0.
            If obj.GraphicProperties.Layer Is Nothing Then obj.GraphicProperties.Layer = m_activeLayer
            m_objects.Add(obj)
            Dim list As SMGraphicObjectList = CollectionFor(obj)
            list.Add(obj)
            ' Parent records which model space list holds the object, matching the list chosen by
            ' CollectionFor.
            obj.Parent = list
            m_dirty = True
        End Sub

        ''' <summary>Takes an object off the map.</summary>
        Public Sub RemoveEntity(ByVal obj As SMGraphicObject)
            ' The object is removed by its key from the master list and from the list its kind is
            ' filed under. It is then dropped from the selection, so a selected object does not
            ' remain selected after removal.
            m_objects.Remove(obj.Key)
            CollectionFor(obj).Remove(obj.Key)
            m_selection.Remove(obj)
            m_dirty = True
        End Sub

        Public Sub ClearGraphicObjects()
            ' Empties the master list, all five model space lists and the selection. Layers,
            ' styles, views and the block library stay as they are.
            m_objects.Clear()
            m_modelSpaceObjects.Clear()
            m_modelSpaceEntities.Clear()
            m_controllerBoundaries.Clear()
            m_locationBoundaries.Clear()
            m_subGroupBoundaries.Clear()
            m_selection.Clear()
            m_dirty = True
        End Sub

        ''' <summary>Places the named block at a point, drawn width by height, and returns the reference.</summary>
        Public Function InsertBlock(ByVal blockName As String, ByVal location As PointF, ByVal width As Single, ByVal height As Single) As SMBlockReference
            ' An unknown block name is handled however the block collection's indexer handles it.
            Dim def As SMBasicBlockDefinition = m_blockLibrary.GetBlockDef(blockName)
            Dim br As New SMBlockReference(def, location)
            Dim sz As SizeF = def.Size
            ' Each scale is the requested extent divided by the definition's size. A 20 by 20
            ' system block inserted at 40 by 10 gets an XScale of 2 and a YScale of 0.5. A zero
            ' definition size, or a requested extent that is zero or negative, leaves that scale
            ' as SMBlockReference set it.
            If sz.Width > 0 AndAlso width > 0 Then br.XScale = width / sz.Width
            If sz.Height > 0 AndAlso height > 0 Then br.YScale = height / sz.Height
            ' The reference gets its style before RoutAddedEntity runs, so that method keeps this
            ' clone. The block then lands on the current style's layer, not the active layer,
            ' unless that style has no layer.
            br.GraphicProperties = m_currentStyle.Clone()
            RoutAddedEntity(br)
            Return br
        End Function

        ''' <summary>The objects to draw: those on layers that are on.</summary>
        Public Function VisibleObjects() As List(Of SMGraphicObject)
            ' Objects with no style or no layer are always drawn. The master list's drawing order
            ' is kept.
            Return m_objects.Values.Where(Function(o) o.GraphicProperties Is Nothing OrElse o.GraphicProperties.Layer Is Nothing OrElse o.GraphicProperties.Layer.LayerOn).ToList()
        End Function

        ''' <summary>Files every object again under the list its kind belongs to.</summary>
        Public Sub UpdateEffectiveDisplayLists()
            ' Rebuilds the model space lists from the master list, in its order, and resets each
            ' object's Parent. The selection and the dirty flag are left untouched.
            m_modelSpaceObjects.Clear()
            m_modelSpaceEntities.Clear()
            m_controllerBoundaries.Clear()
            m_locationBoundaries.Clear()
            m_subGroupBoundaries.Clear()
            For Each o As SMGraphicObject In m_objects.Values
                Dim list As SMGraphicObjectList = CollectionFor(o)
                list.Add(o)
                o.Parent = list
            Next
        End Sub

    End Class

End Namespace
