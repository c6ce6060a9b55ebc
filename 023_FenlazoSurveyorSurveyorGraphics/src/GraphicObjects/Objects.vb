Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools

Namespace GraphicObjects

    ''' <summary>
    ''' A map object: its key, name, style and the host object it is linked to. The base draws
    ''' nothing; each kind draws itself.
    ''' </summary>
    Public Class SMGraphicObject
        Implements ILinkableGraphicObject

        ''' <summary>
        ''' This counter is shared by every object class, so keys for all kinds draw on one count.
        ''' </summary>
        Private Shared s_nextKey As Integer
        Private m_key As String
        Private m_name As String = ""
        Private m_style As New SMGraphicStyle
        Private m_clientRef As Object
        Private m_clientKey As String = ""
        Private m_parent As Object
        Private m_selected As Boolean
        Private m_lastPosition As PointF

        Public Sub New()
            s_nextKey += 1
            ' The key is "GO", the counter, an underscore and the first 8 hex digits of a new
            ' GUID, so the third object made gets "GO3_" followed by 8 hex digits. Loaded objects
            ' replace this key with their saved one, so the counter alone could repeat a key saved
            ' in an earlier run, and the GUID part makes such a repeat unlikely.
            m_key = "GO" & s_nextKey.ToString & "_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        End Sub

        ''' <summary>The key that identifies the object within its map.</summary>
        Public Property Key() As String
            Get
                Return m_key
            End Get
            Set(ByVal value As String)
                m_key = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Public Property GraphicProperties() As SMGraphicStyle
            Get
                Return m_style
            End Get
            Set(ByVal value As SMGraphicStyle)
                m_style = value
            End Set
        End Property

        ''' <summary>The host object (controller, group, station...) the object is linked to.</summary>
        Public Property ClientObjectRef() As Object
            Get
                Return m_clientRef
            End Get
            Set(ByVal value As Object)
                m_clientRef = value
            End Set
        End Property

        ''' <summary>The key of the host object, kept with the map so a loaded map can be linked again.</summary>
        Public Property ClientKey() As String
            Get
                Return m_clientKey
            End Get
            Set(ByVal value As String)
                ' A null host key is stored as an empty string, so ClientKey never returns
                ' Nothing.
                m_clientKey = If(value, "")
            End Set
        End Property

        ''' <summary>The model space list the object is filed under.</summary>
        Public Property Parent() As Object
            Get
                Return m_parent
            End Get
            Set(ByVal value As Object)
                m_parent = value
            End Set
        End Property

        ''' <summary>The turn of the object in degrees, and the turn and rectangle it last had.</summary>
        Public Property Rotation As Single
        Public Property LastRotation As Single
        Public Property LastRectangle As RectangleF

        ''' <summary>Where the object was last placed.</summary>
        Public Property LastPosition() As PointF
            Get
                Return m_lastPosition
            End Get
            Set(ByVal value As PointF)
                m_lastPosition = value
            End Set
        End Property

        Public Property Selected() As Boolean
            Get
                Return m_selected
            End Get
            Set(ByVal value As Boolean)
                m_selected = value
            End Set
        End Property

        ''' <summary>The area the object covers, in map units.</summary>
        Private m_rect As RectangleF

        ''' <summary>
        ''' This is overridable because paths, text and block references each work out their area
        ''' instead of using this stored value.
        ''' </summary>
        Public Overridable Property Rectangle() As RectangleF
            Get
                Return m_rect
            End Get
            Set(ByVal value As RectangleF)
                m_rect = value
            End Set
        End Property

        Public ReadOnly Property Width() As Single
            Get
                Return Rectangle.Width
            End Get
        End Property

        Public ReadOnly Property Height() As Single
            Get
                Return Rectangle.Height
            End Get
        End Property

        ''' <summary>
        ''' The base draws nothing, and each kind overrides this to draw itself in map units on the
        ''' given surface.
        ''' </summary>
        Public Overridable Sub Draw(ByVal g As Graphics)
        End Sub

        ''' <summary>True when the point lies within the object, widened by tolerance.</summary>
        Public Overridable Function HitTest(ByVal pt As PointF, ByVal tolerance As Single) As Boolean
            Dim r As RectangleF = Rectangle
            ' The tolerance is added on every side. For example, a 10 by 5 rectangle at (0,0) with
            ' tolerance 2 becomes 14 by 9, starting at (-2,-2).
            r.Inflate(tolerance, tolerance)
            Return r.Contains(pt)
        End Function

        ''' <summary>
        ''' The base keeps no position of its own to shift, so moving it does nothing.
        ''' </summary>
        Public Overridable Sub Move(ByVal dx As Single, ByVal dy As Single)
        End Sub

        ''' <summary>A copy with its own key and a copy of the style, not linked.</summary>
        Public Overridable Function Clone() As SMGraphicObject
            ' MemberwiseClone copies every field, references included, so the fields that must not
            ' be shared or carried over are reset below.
            Dim c As SMGraphicObject = CType(Me.MemberwiseClone(), SMGraphicObject)
            ' The copy takes a fresh key from the same counter, so it and its source have
            ' different keys.
            s_nextKey += 1
            c.m_key = "GO" & s_nextKey.ToString & "_" & Guid.NewGuid.ToString("N").Substring(0, 8)
            ' The style is copied so that changing the clone's colors leaves the source as it was.
            c.m_style = m_style.Clone()
            ' The copy is not linked to any host object and starts out unselected.
            c.m_clientRef = Nothing
            c.m_clientKey = ""
            c.m_selected = False
            Return c
        End Function

        ''' <summary>A tree node that shows the object.</summary>
        Public Function AsTreeNode() As SMExtendedTreeViewNode
            ' The node is labelled with ToString, carries the object both as MapDBObject and as
            ' Tag, and also holds the host key.
            Dim n As New SMExtendedTreeViewNode(Me.ToString)
            n.MapDBObject = Me
            n.ClientKey = m_clientKey
            n.Tag = Me
            Return n
        End Function

        Public Overrides Function ToString() As String
            If m_name <> "" Then Return m_name
            ' Without a name, the class name is shown with every "SM" and "Graphic" removed. For
            ' example, SMControllerBoundaryGraphic shows as "ControllerBoundary".
            Return Me.GetType.Name.Replace("SM", "").Replace("Graphic", "")
        End Function

        Protected Function LinePen() As Pen
            ' The width is kept at least 0.1, so a zero or negative line width still draws. The
            ' caller owns the pen and must dispose it, as the Draw methods do with Using.
            Dim p As New Pen(m_style.LineColor, Math.Max(m_style.LineWidth, 0.1F))
            p.DashStyle = m_style.DashStyle
            ' A selected object is outlined in magenta whatever its line color.
            If m_selected Then p.Color = Color.Magenta
            Return p
        End Function
    End Class

    ''' <summary>A line through points, kept as a graphics path; open or closed.</summary>
    Public Class SMPathGraphic
        Inherits SMGraphicObject

        Private m_gpath As New GraphicsPath
        Private m_gpathTransformed As GraphicsPath
        Private m_closed As Boolean
        Private m_area As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal points As IEnumerable(Of PointF), ByVal closed As Boolean)
            m_closed = closed
            ' The points are laid out and closed before the area is worked out, since UpdateArea
            ' reads both.
            SetPoints(points.ToList)
            UpdateArea()
        End Sub

        ''' <summary>The path of the object, in map units.</summary>
        Public Property GPath() As GraphicsPath
            Get
                Return m_gpath
            End Get
            Set(ByVal value As GraphicsPath)
                m_gpath = value
            End Set
        End Property

        ''' <summary>The path as last drawn on the surface.</summary>
        Public Property GPathTransformed() As GraphicsPath
            Get
                Return m_gpathTransformed
            End Get
            Set(ByVal value As GraphicsPath)
                m_gpathTransformed = value
            End Set
        End Property

        ''' <summary>Makes the path of these points and point types.</summary>
        Public Sub UpdateGPath(ByVal points() As PointF, ByVal types() As Byte)
            ' The point and type arrays are used as given, so curve segments and closings in the
            ' types are kept. SetPoints, by contrast, only makes straight lines.
            m_gpath = New GraphicsPath(points, types)
            UpdateArea()
        End Sub

        ''' <summary>The points of the path.</summary>
        Public ReadOnly Property Points() As List(Of PointF)
            Get
                ' An empty path gives an empty list without reading PathPoints.
                If m_gpath.PointCount = 0 Then Return New List(Of PointF)
                ' The list is a copy, so changing it does not change the path. Use AddPoint or
                ' UpdateGPath to change the path.
                Return New List(Of PointF)(m_gpath.PathPoints)
            End Get
        End Property

        ''' <summary>Adds a point at the end of the line.</summary>
        Public Sub AddPoint(ByVal pt As PointF)
            ' The whole path is rebuilt from the old points plus the new one, so any curve types
            ' it held become straight lines.
            Dim pts As List(Of PointF) = Points
            pts.Add(pt)
            SetPoints(pts)
        End Sub

        Private Sub SetPoints(ByVal pts As List(Of PointF))
            ' A new path replaces the old one each time, so nothing of the earlier figure is kept.
            m_gpath = New GraphicsPath
            If pts.Count > 1 Then
                m_gpath.AddLines(pts.ToArray)
            ElseIf pts.Count = 1 Then
                ' A single point is added as a zero-length line so the path still holds it.
                m_gpath.AddLine(pts(0), pts(0))
            End If
            ' Only three or more points are closed. A closed flag on one or two points leaves the
            ' path open.
            If m_closed AndAlso pts.Count > 2 Then m_gpath.CloseFigure()
        End Sub

        Public Property IsClosed() As Boolean
            Get
                Return m_closed
            End Get
            Set(ByVal value As Boolean)
                m_closed = value
                ' Rebuilding from the current points applies the new flag straight away.
                SetPoints(Points)
            End Set
        End Property

        ''' <summary>The length of the line, the closing segment included when closed.</summary>
        Public ReadOnly Property Length() As Double
            Get
                Dim pts As List(Of PointF) = Points
                Dim total As Double
                For i As Integer = 1 To pts.Count - 1
                    ' For example, the points (0,0), (3,0) and (3,4) give 3 + 4 = 7 when open, and
                    ' 7 + 5 = 12 when closed.
                    total += Distance(pts(i - 1), pts(i))
                Next
                If m_closed AndAlso pts.Count > 2 Then total += Distance(pts(pts.Count - 1), pts(0))
                Return total
            End Get
        End Property

        ''' <summary>The area enclosed, as worked out by the last UpdateArea.</summary>
        Public ReadOnly Property Area() As Double
            Get
                Return m_area
            End Get
        End Property

        ''' <summary>Works out the enclosed area (shoelace formula), 0 for an open line.</summary>
        Public Sub UpdateArea(Optional ByVal transform As Matrix = Nothing)
            Dim pts As List(Of PointF) = Points
            Dim a As Double
            ' Only a closed line of three or more points has an area; otherwise the area stays 0.
            If m_closed AndAlso pts.Count > 2 Then
                For i As Integer = 0 To pts.Count - 1
                    Dim p1 As PointF = pts(i)
                    ' The Mod wraps the last point back to the first, so the closing edge is
                    ' included in the sum.
                    Dim p2 As PointF = pts((i + 1) Mod pts.Count)
                    ' Doubles are used so the products of large coordinates do not lose precision.
                    a += CDbl(p1.X) * p2.Y - CDbl(p2.X) * p1.Y
                Next
            End If
            ' The sign of the sum depends on the direction the points run, so the absolute value
            ' is kept. For example, the square (0,0), (2,0), (2,2), (0,2) sums to 0 + 4 + 4 + 0 =
            ' 8, giving an area of 4.
            m_area = Math.Abs(a) / 2
        End Sub

        Public Overrides Property Rectangle() As RectangleF
            Get
                ' An empty path has no bounds, so an empty rectangle is returned.
                If m_gpath.PointCount = 0 Then Return RectangleF.Empty
                ' The value read always comes from the path's bounds, and a value set goes only to
                ' the base field.
                Return m_gpath.GetBounds
            End Get
            Set(ByVal value As RectangleF)
                MyBase.Rectangle = value
            End Set
        End Property

        Public Overrides Function HitTest(ByVal pt As PointF, ByVal tolerance As Single) As Boolean
            If m_gpath.PointCount = 0 Then Return False
            ' The pen is twice the tolerance wide, and at least 1, so a point within the tolerance
            ' on either side of the line counts as a hit.
            Using p As New Pen(Color.Black, Math.Max(tolerance * 2, 1))
                If m_gpath.IsOutlineVisible(pt, p) Then Return True
            End Using
            ' A point inside a closed shape also counts as a hit, even when it is far from the
            ' outline.
            Return m_closed AndAlso m_gpath.IsVisible(pt)
        End Function

        Public Overrides Sub Move(ByVal dx As Single, ByVal dy As Single)
            Using m As New Matrix
                ' This shifts every point of the path in place. GPathTransformed and the area are
                ' left as they were, and a translation does not change the area.
                m.Translate(dx, dy)
                m_gpath.Transform(m)
            End Using
        End Sub

        Public Overrides Function Clone() As SMGraphicObject
            Dim c As SMPathGraphic = CType(MyBase.Clone(), SMPathGraphic)
            ' The base clone would share the same GraphicsPath, so the clone gets its own copy,
            ' and the transformed path is dropped.
            c.m_gpath = CType(m_gpath.Clone, GraphicsPath)
            c.m_gpathTransformed = Nothing
            Return c
        End Function

        Public Overrides Sub Draw(ByVal g As Graphics)
            ' Fewer than two points cannot form a line, so nothing is drawn.
            If m_gpath.PointCount < 2 Then Return
            Using p As Pen = LinePen()
                ' The fill comes first so the outline is drawn over it. Only closed shapes with
                ' Fill set are filled.
                If m_closed AndAlso GraphicProperties.Fill Then
                    Using b As New SolidBrush(GraphicProperties.FillColor)
                        g.FillPath(b, m_gpath)
                    End Using
                End If
                g.DrawPath(p, m_gpath)
            End Using
        End Sub

        Private Shared Function Distance(ByVal a As PointF, ByVal b As PointF) As Double
            Return Math.Sqrt(CDbl(b.X - a.X) ^ 2 + CDbl(b.Y - a.Y) ^ 2)
        End Function
    End Class

    ''' <summary>A closed shape.</summary>
    Public Class SMShapeGraphic
        Inherits SMPathGraphic
        Public Sub New()
            ' Setting IsClosed here runs its setter on an empty path, so points added later are
            ' closed once there are three of them.
            IsClosed = True
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points, True)
        End Sub
    End Class

    Public Class SMRegularPolygon
        Inherits SMShapeGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points)
        End Sub
    End Class

    ''' <summary>A boundary drawn around a control zone.</summary>
    Public Class SMBoundaryGraphic
        Inherits SMShapeGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points)
        End Sub

        ''' <summary>The name of the zone the boundary is linked to, else its own name.</summary>
        Public Function GetBoundaryName() As String
            ' The host object is called late-bound through GetName. If it has no such member, the
            ' MissingMemberException is caught and the boundary's own name, or its shortened type
            ' name, is used instead.
            If ClientObjectRef IsNot Nothing Then
                Try
                    Return CStr(ClientObjectRef.GetName())
                Catch ex As MissingMemberException
                End Try
            End If
            Return Me.ToString
        End Function
    End Class

    Public Class SMControllerBoundaryGraphic
        Inherits SMBoundaryGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points)
        End Sub
    End Class

    Public Class SMLocationBoundaryGraphic
        Inherits SMBoundaryGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points)
        End Sub
    End Class

    Public Class SMSubGroupBoundaryGraphic
        Inherits SMBoundaryGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points)
        End Sub
    End Class

    Public Class SMManagementGroupGraphic
        Inherits SMBoundaryGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points)
        End Sub
    End Class

    ''' <summary>A pipe: an open line with a diameter.</summary>
    Public Class SMPipeGraphic
        Inherits SMPathGraphic

        ''' <summary>
        ''' A new pipe starts with a diameter of 1.
        ''' </summary>
        Private m_diameter As Double = 1

        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            ' Pipes are always made open, whatever points are given.
            MyBase.New(points, False)
        End Sub

        Public Property Diameter() As Double
            Get
                Return m_diameter
            End Get
            Set(ByVal value As Double)
                m_diameter = value
            End Set
        End Property
    End Class

    Public Class SMPipeMainlineGraphic
        Inherits SMPipeGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points)
        End Sub
    End Class

    Public Class SMPressurizedLateral
        Inherits SMPipeGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points)
        End Sub
    End Class

    Public Class SMNonPressurizedLateral
        Inherits SMPipeGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal points As IEnumerable(Of PointF))
            MyBase.New(points)
        End Sub
    End Class

    ''' <summary>Text placed at a point, with an optional frame.</summary>
    Public Class SMTextGraphic
        Inherits SMGraphicObject

        Private m_text As String = ""
        Private m_x As Single
        Private m_y As Single
        ''' <summary>
        ''' Each text object has its own 10 point Arial font until Font is set.
        ''' </summary>
        Private m_font As Font = New Font("Arial", 10)
        Private m_showFrame As Boolean
        Private m_fillFrame As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String, ByVal location As PointF)
            m_text = text
            m_x = location.X
            m_y = location.Y
        End Sub

        Public Property Text() As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = value
            End Set
        End Property

        Public Property X() As Single
            Get
                Return m_x
            End Get
            Set(ByVal value As Single)
                m_x = value
            End Set
        End Property

        Public Property Y() As Single
            Get
                Return m_y
            End Get
            Set(ByVal value As Single)
                m_y = value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return m_font
            End Get
            Set(ByVal value As Font)
                m_font = value
            End Set
        End Property

        Public Property ShowFrame() As Boolean
            Get
                Return m_showFrame
            End Get
            Set(ByVal value As Boolean)
                m_showFrame = value
            End Set
        End Property

        Public Property FillFrame() As Boolean
            Get
                Return m_fillFrame
            End Get
            Set(ByVal value As Boolean)
                m_fillFrame = value
            End Set
        End Property

        ''' <summary>The frame of the text: as set, else the measured text at its point.</summary>
        Public Overrides Property Rectangle() As RectangleF
            Get
                ' A stored rectangle keeps its size but follows the current X and Y, so moving the
                ' text moves its frame too. For example, a frame set as (5,5,40,12) and then moved
                ' by (2,3) is returned as (7,8,40,12).
                If Not MyBase.Rectangle.IsEmpty Then Return New RectangleF(m_x, m_y, MyBase.Rectangle.Width, MyBase.Rectangle.Height)
                ' With no stored rectangle, the size is measured with TextRenderer for the current
                ' text and font.
                Dim sz As Size = TextRenderer.MeasureText(If(m_text, ""), m_font)
                Return New RectangleF(m_x, m_y, sz.Width, sz.Height)
            End Get
            Set(ByVal value As RectangleF)
                ' Setting the rectangle also moves the text to the rectangle's corner.
                MyBase.Rectangle = value
                m_x = value.X
                m_y = value.Y
            End Set
        End Property

        Public Overrides Sub Move(ByVal dx As Single, ByVal dy As Single)
            ' Only the point moves. A stored rectangle follows because its getter uses X and Y.
            m_x += dx
            m_y += dy
        End Sub

        Public Overrides Sub Draw(ByVal g As Graphics)
            Dim r As RectangleF = Rectangle
            ' The parts are drawn in the order fill, frame, text, so the text stays on top.
            If m_fillFrame Then
                Using b As New SolidBrush(GraphicProperties.FillColor)
                    g.FillRectangle(b, r)
                End Using
            End If
            If m_showFrame Then
                Using p As Pen = LinePen()
                    g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
                End Using
            End If
            ' Selected text is drawn in magenta, as lines are in LinePen.
            Using b As New SolidBrush(If(Selected, Color.Magenta, GraphicProperties.TextColor))
                g.DrawString(m_text, m_font, b, m_x, m_y)
            End Using
        End Sub

        Public Overrides Function ToString() As String
            If Name <> "" Then Return Name
            Return m_text
        End Function
    End Class

    Public Class SMTextBlock
        Inherits SMTextGraphic
        Public Sub New()
        End Sub
        Public Sub New(ByVal text As String, ByVal location As PointF)
            MyBase.New(text, location)
        End Sub
    End Class

    ''' <summary>The primitives of a block definition.</summary>
    Public Class SMGraphicItems
        Inherits List(Of SMGraphicObject)

        Public ReadOnly Property Items() As List(Of SMGraphicObject)
            Get
                ' This returns the list itself, not a copy, so changes made through Items change
                ' the block.
                Return Me
            End Get
        End Property

        ''' <summary>The bounds of all the items.</summary>
        Public ReadOnly Property GetBounds() As RectangleF
            Get
                Return SMDeclarations.GetBounds(Me)
            End Get
        End Property

        Public Sub RemoveByKey(ByVal key As String)
            ' Every item with the key is removed, duplicates included, and a key that is not
            ' present removes nothing.
            RemoveAll(Function(o) o.Key = key)
        End Sub
    End Class

    Public Enum eBlockDefType
        eSimpleType = 0
        eExtendedType = 1
    End Enum

    ''' <summary>A category of block definitions.</summary>
    Public Class SMBlockCategory
        Inherits SMNamedItem

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub
    End Class

    ''' <summary>
    ''' A block: a named drawing made of primitives, placed on maps by block references, in a
    ''' category of the block library.
    ''' </summary>
    Public Class SMBasicBlockDefinition
        Private m_name As String
        Private m_category As SMBlockCategory
        Private m_primitives As New SMGraphicItems
        Private m_isSystem As Boolean
        Private m_icon As Icon
        Private m_image As Bitmap
        ''' <summary>
        ''' A new definition starts at 1 by 1 map units, which is the size a reference is drawn at
        ''' until Size is set.
        ''' </summary>
        Private m_size As New SizeF(1, 1)
        Private m_type As eBlockDefType
        Private m_lastBounds As RectangleF

        Public Sub New(ByVal blockName As String, ByVal category As SMBlockCategory)
            m_name = blockName
            m_category = category
        End Sub

        Public Property BlockName() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Public Property BlockCategory() As SMBlockCategory
            Get
                Return m_category
            End Get
            Set(ByVal value As SMBlockCategory)
                m_category = value
            End Set
        End Property

        ''' <summary>The drawing of the block, in block units from its origin.</summary>
        Public ReadOnly Property Primitives() As SMGraphicItems
            Get
                ' Primitives and GraphicItems return the same list.
                Return m_primitives
            End Get
        End Property

        Public ReadOnly Property GraphicItems() As SMGraphicItems
            Get
                Return m_primitives
            End Get
        End Property

        Public Property IsSystemBlock() As Boolean
            Get
                Return m_isSystem
            End Get
            Set(ByVal value As Boolean)
                m_isSystem = value
            End Set
        End Property

        Public Property Icon() As Icon
            Get
                Return m_icon
            End Get
            Set(ByVal value As Icon)
                m_icon = value
            End Set
        End Property

        Public Property Image() As Bitmap
            Get
                Return m_image
            End Get
            Set(ByVal value As Bitmap)
                m_image = value
            End Set
        End Property

        Public Property Type() As eBlockDefType
            Get
                Return m_type
            End Get
            Set(ByVal value As eBlockDefType)
                m_type = value
            End Set
        End Property

        ''' <summary>The size a reference is drawn at, in map units.</summary>
        Public Property Size() As SizeF
            Get
                Return m_size
            End Get
            Set(ByVal value As SizeF)
                m_size = value
            End Set
        End Property

        ''' <summary>The bounds of the primitives when the definition was last edited.</summary>
        Public Property LastBounds() As RectangleF
            Get
                Return m_lastBounds
            End Get
            Set(ByVal value As RectangleF)
                m_lastBounds = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_name
        End Function
    End Class

    ''' <summary>A block placed on the map at a point, scaled.</summary>
    Public Class SMBlockReference
        Inherits SMGraphicObject

        Private m_def As SMBasicBlockDefinition
        Private m_location As PointF
        ''' <summary>
        ''' The scales start at 1, so a new reference draws at the definition's size.
        ''' </summary>
        Private m_xScale As Single = 1
        Private m_yScale As Single = 1

        Public Sub New(ByVal blockDef As SMBasicBlockDefinition, ByVal location As PointF)
            m_def = blockDef
            m_location = location
        End Sub

        Public Property BlockDef() As SMBasicBlockDefinition
            Get
                Return m_def
            End Get
            Set(ByVal value As SMBasicBlockDefinition)
                m_def = value
            End Set
        End Property

        Public Property Location() As PointF
            Get
                Return m_location
            End Get
            Set(ByVal value As PointF)
                m_location = value
            End Set
        End Property

        Public Property XScale() As Single
            Get
                Return m_xScale
            End Get
            Set(ByVal value As Single)
                m_xScale = value
            End Set
        End Property

        Public Property YScale() As Single
            Get
                Return m_yScale
            End Get
            Set(ByVal value As Single)
                m_yScale = value
            End Set
        End Property

        Public Overrides Property Rectangle() As RectangleF
            Get
                ' A reference with no definition takes a 1 by 1 size. For example, a 4 by 2
                ' definition placed at (10,10) with scales 2 and 0.5 covers (10,10) to (18,11).
                Dim sz As SizeF = If(m_def Is Nothing, New SizeF(1, 1), m_def.Size)
                Return New RectangleF(m_location.X, m_location.Y, sz.Width * m_xScale, sz.Height * m_yScale)
            End Get
            Set(ByVal value As RectangleF)
                MyBase.Rectangle = value
            End Set
        End Property

        Public Overrides Sub Move(ByVal dx As Single, ByVal dy As Single)
            m_location = New PointF(m_location.X + dx, m_location.Y + dy)
        End Sub

        Public Overrides Sub Draw(ByVal g As Graphics)
            ' The surface state is saved here and restored at the end, so the translate and scale
            ' below do not affect anything drawn after the block.
            Dim state As GraphicsState = g.Save()
            g.TranslateTransform(m_location.X, m_location.Y)
            ' Translating and then scaling puts the block origin at Location and stretches the
            ' primitives, which are in block units, by the scales. Line widths are stretched as
            ' well.
            g.ScaleTransform(m_xScale, m_yScale)
            If m_def IsNot Nothing AndAlso m_def.Primitives.Count > 0 Then
                For Each p As SMGraphicObject In m_def.Primitives
                    p.Draw(g)
                Next
            Else
                ' With no definition or no primitives, a box of the definition's size, or 1 by 1,
                ' is drawn instead in the scaled block space.
                Dim sz As SizeF = If(m_def Is Nothing, New SizeF(1, 1), m_def.Size)
                Using p As Pen = LinePen()
                    g.DrawRectangle(p, 0, 0, sz.Width, sz.Height)
                End Using
            End If
            g.Restore(state)
        End Sub

        Public Overrides Function ToString() As String
            If Name <> "" Then Return Name
            ' An unnamed reference shows its block's name, and with no definition the base naming
            ' applies.
            If m_def IsNot Nothing Then Return m_def.BlockName
            Return MyBase.ToString()
        End Function
    End Class

    ''' <summary>A tree node of the block editor: a category or a block.</summary>
    Public Class SMBlockDefinitionTreeNode
        Inherits TreeNode

        Private m_type As eBlockDefNodeType

        Public Sub New(ByVal text As String, ByVal nodeType As eBlockDefNodeType)
            MyBase.New(text)
            m_type = nodeType
        End Sub

        Public Property NodeType() As eBlockDefNodeType
            Get
                Return m_type
            End Get
            Set(ByVal value As eBlockDefNodeType)
                m_type = value
            End Set
        End Property
    End Class

    Public Enum eBlockDefNodeType
        eCategoryType = 0
        ePrimitiveType = 1
        eEntityType = 2
    End Enum

End Namespace
