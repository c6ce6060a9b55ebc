Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Xml.Linq
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects

Namespace Database

    ''' <summary>The map file (.smp): the database written as XML and read back.</summary>
    Partial Public Class SMDB

        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        ''' <summary>Writes the map to the file and marks it clean.</summary>
        Public Sub SaveToFile(ByVal path As String)
            ' The flag is cleared only after Save returns, so if writing the file throws, the map
            ' stays marked as changed.
            ToXml().Save(path)
            m_dirty = False
        End Sub

        ''' <summary>Reads a map file written by SaveToFile.</summary>
        Public Shared Function LoadFromFile(ByVal path As String) As SMDB
            ' Errors from reading or parsing the file are not caught here and reach the caller.
            Return FromXml(XDocument.Load(path))
        End Function

        Public Function ToXml() As XDocument
            ' Size and transform are each stored as one attribute holding two numbers joined by a
            ' semicolon, which Pair splits again on load. The active layer is stored by its name.
            Dim root As New XElement("SMap",
                New XAttribute("units", m_units.ToString),
                New XAttribute("size", F(m_size.Width) & ";" & F(m_size.Height)),
                New XAttribute("transform", F(m_transform.X) & ";" & F(m_transform.Y)),
                New XAttribute("zoom", F(m_zoom)),
                New XAttribute("gridSpacing", F(m_gridSpacing)),
                New XAttribute("showGrid", m_showGrid),
                New XAttribute("gridColor", m_gridColor.ToArgb),
                New XAttribute("backColor", m_backColor.ToArgb),
                New XAttribute("activeLayer", If(m_activeLayer Is Nothing, "", m_activeLayer.Name)))
            Dim layers As New XElement("Layers")
            ' System layers are written first, then user layers. Each layer records its class name
            ' as kind, so FromXml can rebuild the same layer class.
            For Each l As SMLayer In SystemLayers.Values.Concat(m_userLayers.Values)
                layers.Add(New XElement("Layer", New XAttribute("name", l.Name), New XAttribute("kind", l.GetType.Name),
                                        New XAttribute("type", l.LayerType.ToString), New XAttribute("on", l.LayerOn)))
            Next
            root.Add(layers)
            Dim styles As New XElement("Styles")
            For Each st As SMGraphicStyle In m_namedStyles.Values
                styles.Add(StyleXml(st))
            Next
            root.Add(styles)
            ' The current style is wrapped in its own element so FromXml can find it apart from
            ' the named styles.
            root.Add(New XElement("CurrentStyle", StyleXml(m_currentStyle)))
            Dim views As New XElement("Views")
            For Each v As SMView In m_views.Values
                views.Add(New XElement("View", New XAttribute("name", v.Name), New XAttribute("x", F(v.ZoomTransform.Transform.X)),
                                       New XAttribute("y", F(v.ZoomTransform.Transform.Y)), New XAttribute("zoom", F(v.ZoomTransform.ZoomDecimal))))
            Next
            root.Add(views)
            Dim blocks As New XElement("Blocks")
            ' Categories are written ahead of blocks, and blocks ahead of objects, matching the
            ' order in which FromXml reads them back.
            For Each c As SMBlockCategory In m_blockLibrary.BlockCategories.Values
                blocks.Add(New XElement("Category", New XAttribute("name", c.Name)))
            Next
            For Each b As SMBasicBlockDefinition In m_blockLibrary.Blocks.Values
                Dim be As New XElement("Block", New XAttribute("name", b.BlockName),
                                       New XAttribute("category", If(b.BlockCategory Is Nothing, "", b.BlockCategory.Name)),
                                       New XAttribute("system", b.IsSystemBlock),
                                       New XAttribute("size", F(b.Size.Width) & ";" & F(b.Size.Height)))
                ' A block's primitives use the same Object format as map objects, so ObjectFromXml
                ' reads both.
                For Each p As SMGraphicObject In b.Primitives
                    be.Add(ObjectXml(p))
                Next
                blocks.Add(be)
            Next
            root.Add(blocks)
            Dim objs As New XElement("Objects")
            For Each o As SMGraphicObject In m_objects.Values
                objs.Add(ObjectXml(o))
            Next
            root.Add(objs)
            Return New XDocument(root)
        End Function

        Public Shared Function FromXml(ByVal doc As XDocument) As SMDB
            Dim root As XElement = doc.Root
            Dim db As New SMDB
            ' The units attribute holds the enum member's name, as ToXml wrote it with ToString.
            db.m_units = CType([Enum].Parse(GetType(eMapDrawingUnits), root.@units), eMapDrawingUnits)
            Dim sz() As Single = Pair(root.@size)
            db.m_size = New SizeF(sz(0), sz(1))
            Dim tr() As Single = Pair(root.@transform)
            db.m_transform = New PointF(tr(0), tr(1))
            db.m_zoom = S(root.@zoom)
            db.m_gridSpacing = S(root.@gridSpacing)
            db.m_showGrid = CBool(root.@showGrid)
            db.m_gridColor = Color.FromArgb(CInt(root.@gridColor))
            db.m_backColor = Color.FromArgb(CInt(root.@backColor))
            For Each le As XElement In root.Element("Layers").Elements("Layer")
                Dim name As String = le.@name
                Dim l As SMLayer
                ' SystemLayers is reached here without going through db, so it is a shared member.
                ' A saved system layer is looked up there rather than created, and the on state
                ' read below is applied to that shared layer.
                If SystemLayers.Contains(name) Then
                    l = SystemLayers(name)
                Else
                    Dim lt As eLayerType = CType([Enum].Parse(GetType(eLayerType), le.@type), eLayerType)
                    ' The saved class name picks the constructor. A kind not named here, the base
                    ' SMLayer included, comes back as a plain SMLayer.
                    Select Case le.@kind
                        Case GetType(SMPipeLayer).Name : l = New SMPipeLayer(name, lt)
                        Case GetType(SMMGRPLayer).Name : l = New SMMGRPLayer(name, lt)
                        Case GetType(SMControlZoneLayer).Name : l = New SMControlZoneLayer(name, lt)
                        Case Else : l = New SMLayer(name, lt)
                    End Select
                    db.m_userLayers.Add(l)
                End If
                l.LayerOn = CBool(le.@on)
            Next
            ' Layers are read before any style, because StyleFromXml resolves a style's layer by
            ' name through GetLayer.
            For Each se As XElement In root.Element("Styles").Elements("Style")
                db.m_namedStyles.Add(db.StyleFromXml(se))
            Next
            db.m_currentStyle = db.StyleFromXml(root.Element("CurrentStyle").Element("Style"))
            For Each ve As XElement In root.Element("Views").Elements("View")
                db.m_views.Add(New SMView(ve.@name, New ZoomTransform(New PointF(S(ve.@x), S(ve.@y)), S(ve.@zoom))))
            Next
            ' Every category is passed to GetCategory before the blocks are read, and blocks are
            ' read before objects, so a block reference looks up its definition by name in a
            ' library that already holds it.
            For Each ce As XElement In root.Element("Blocks").Elements("Category")
                db.m_blockLibrary.GetCategory(ce.@name)
            Next
            For Each be As XElement In root.Element("Blocks").Elements("Block")
                ' An empty category attribute, which is written for a block with no category,
                ' gives a block with no category.
                Dim category As SMBlockCategory = If(be.@category = "", Nothing, db.m_blockLibrary.GetCategory(be.@category))
                Dim b As SMBasicBlockDefinition = If(CBool(be.@system), NewSystemBlock(be.@name, category), New SMBasicBlockDefinition(be.@name, category))
                Dim bs() As Single = Pair(be.@size)
                b.Size = New SizeF(bs(0), bs(1))
                For Each pe As XElement In be.Elements("Object")
                    b.Primitives.Add(db.ObjectFromXml(pe))
                Next
                db.m_blockLibrary.Blocks.Add(b)
            Next
            For Each oe As XElement In root.Element("Objects").Elements("Object")
                ' Each loaded object goes through RoutAddedEntity rather than being put into
                ' m_objects directly.
                db.RoutAddedEntity(db.ObjectFromXml(oe))
            Next
            Dim active As String = root.@activeLayer
            ' The active layer is set only when the saved name is not empty and names a layer of
            ' the loaded map. Otherwise whatever the new SMDB starts with is kept.
            If Not String.IsNullOrEmpty(active) AndAlso db.GetLayer(active) IsNot Nothing Then db.SetActiveLayer(active)
            ' This is cleared after every step above, so the newly read map starts out unchanged.
            db.m_dirty = False
            Return db
        End Function

        Private Shared Function StyleXml(ByVal st As SMGraphicStyle) As XElement
            ' A style with no name or no layer writes an empty attribute. Colors are whole ARGB
            ' integers, alpha included, and the dash style is written as the enum member's name.
            Return New XElement("Style", New XAttribute("name", If(st.Name, "")),
                                New XAttribute("layer", If(st.Layer Is Nothing, "", st.Layer.Name)),
                                New XAttribute("lineColor", st.LineColor.ToArgb), New XAttribute("fillColor", st.FillColor.ToArgb),
                                New XAttribute("textColor", st.TextColor.ToArgb), New XAttribute("fill", st.Fill),
                                New XAttribute("lineWidth", F(st.LineWidth)), New XAttribute("textHeight", F(st.TextHeight)),
                                New XAttribute("dash", st.DashStyle.ToString))
        End Function

        Private Function StyleFromXml(ByVal se As XElement) As SMGraphicStyle
            ' Each call builds a fresh SMGraphicStyle, so no two loaded objects share a style
            ' instance.
            Dim st As New SMGraphicStyle(se.@name)
            ' The layer is found by name in this map, which is why this is an instance method that
            ' must run only after the layers are in place.
            st.Layer = GetLayer(se.@layer)
            st.LineColor = Color.FromArgb(CInt(se.@lineColor))
            st.FillColor = Color.FromArgb(CInt(se.@fillColor))
            st.TextColor = Color.FromArgb(CInt(se.@textColor))
            st.Fill = CBool(se.@fill)
            st.LineWidth = S(se.@lineWidth)
            st.TextHeight = S(se.@textHeight)
            st.DashStyle = CType([Enum].Parse(GetType(DashStyle), se.@dash), DashStyle)
            Return st
        End Function

        Private Shared Function ObjectXml(ByVal o As SMGraphicObject) As XElement
            ' The object's style is nested as a Style child, in the same form as the named styles.
            Dim e As New XElement("Object", New XAttribute("type", o.GetType.Name), New XAttribute("key", o.Key),
                                  New XAttribute("name", o.Name), New XAttribute("clientKey", o.ClientKey), StyleXml(o.GraphicProperties))
            If TypeOf o Is SMPathGraphic Then
                Dim p As SMPathGraphic = CType(o, SMPathGraphic)
                e.Add(New XAttribute("closed", p.IsClosed))
                ' Points are written as x;y pairs separated by spaces. For example, the two points
                ' (0,0) and (1.5,2) give "0;0 1.5;2".
                e.Add(New XAttribute("points", String.Join(" ", p.Points.Select(Function(pt) F(pt.X) & ";" & F(pt.Y)))))
                ' The path point types are saved beside the points so curves and figure closings
                ' survive. For example, a closed triangle built by SetPoints is saved with types
                ' "0 1 129", where the last type carries the close-subpath flag.
                If p.GPath.PointCount > 0 Then e.Add(New XAttribute("types", String.Join(" ", p.GPath.PathTypes)))
                ' This check sits inside the path branch, so a pipe also gets all the path
                ' attributes above.
                If TypeOf o Is SMPipeGraphic Then e.Add(New XAttribute("diameter", CType(o, SMPipeGraphic).Diameter.ToString(Inv)))
            ElseIf TypeOf o Is SMTextGraphic Then
                Dim t As SMTextGraphic = CType(o, SMTextGraphic)
                ' Only the font's name and size are written, so a reloaded font is rebuilt from
                ' those two values alone.
                e.Add(New XAttribute("text", t.Text), New XAttribute("x", F(t.X)), New XAttribute("y", F(t.Y)),
                      New XAttribute("font", t.Font.Name), New XAttribute("fontSize", F(t.Font.Size)),
                      New XAttribute("showFrame", t.ShowFrame), New XAttribute("fillFrame", t.FillFrame))
            ElseIf TypeOf o Is SMBlockReference Then
                Dim b As SMBlockReference = CType(o, SMBlockReference)
                ' A reference with no definition writes an empty block name and loads back with no
                ' definition.
                e.Add(New XAttribute("block", If(b.BlockDef Is Nothing, "", b.BlockDef.BlockName)),
                      New XAttribute("x", F(b.Location.X)), New XAttribute("y", F(b.Location.Y)),
                      New XAttribute("xScale", F(b.XScale)), New XAttribute("yScale", F(b.YScale)))
            End If
            Return e
        End Function

        Private Function ObjectFromXml(ByVal e As XElement) As SMGraphicObject
            ' Only the simple class name is stored, so the full name is rebuilt from the namespace
            ' of SMGraphicObject, and every object class must live in that namespace and assembly.
            ' Passing True makes GetType throw for a name it cannot find, rather than return
            ' Nothing.
            Dim typeName As String = GetType(SMGraphicObject).Namespace & "." & e.@type
            Dim t As Type = GetType(SMGraphicObject).Assembly.GetType(typeName, True)
            Dim o As SMGraphicObject
            ' SMBlockReference has no parameterless constructor, so it is built directly with its
            ' definition and location. Every other kind is created through
            ' Activator.CreateInstance, which needs a parameterless constructor.
            If t Is GetType(SMBlockReference) Then
                o = New SMBlockReference(If(e.@block = "", Nothing, m_blockLibrary.GetBlockDef(e.@block)), New PointF(S(e.@x), S(e.@y)))
                CType(o, SMBlockReference).XScale = S(e.@xScale)
                CType(o, SMBlockReference).YScale = S(e.@yScale)
            Else
                o = CType(Activator.CreateInstance(t), SMGraphicObject)
            End If
            ' The saved key replaces the one the constructor generated, so objects keep their keys
            ' across a save and a load.
            o.Key = e.@key
            o.Name = e.@name
            ' Only the host key is restored. ClientObjectRef stays empty until the loaded map is
            ' linked again.
            o.ClientKey = e.@clientKey
            o.GraphicProperties = StyleFromXml(e.Element("Style"))
            If TypeOf o Is SMPathGraphic Then
                Dim p As SMPathGraphic = CType(o, SMPathGraphic)
                ' IsClosed is set while the path is still empty. UpdateGPath below then replaces
                ' the path with the saved points and types, so a saved closing comes back through
                ' the types.
                p.IsClosed = CBool(e.@closed)
                Dim pts As New List(Of PointF)
                ' Empty entries are skipped so that extra spaces do not produce a bad pair.
                For Each pt As String In e.@points.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim xy() As Single = Pair(pt)
                    pts.Add(New PointF(xy(0), xy(1)))
                Next
                ' When no points were saved, no types attribute was written either, so the types
                ' are read only when there are points.
                If pts.Count > 0 Then
                    p.UpdateGPath(pts.ToArray, e.@types.Split(" "c).Select(Function(ty) Byte.Parse(ty)).ToArray)
                End If
                If TypeOf o Is SMPipeGraphic Then CType(o, SMPipeGraphic).Diameter = Double.Parse(e.@diameter, Inv)
            ElseIf TypeOf o Is SMTextGraphic Then
                Dim tg As SMTextGraphic = CType(o, SMTextGraphic)
                tg.Text = e.@text
                tg.X = S(e.@x)
                tg.Y = S(e.@y)
                tg.Font = New Font(e.@font, S(e.@fontSize))
                tg.ShowFrame = CBool(e.@showFrame)
                tg.FillFrame = CBool(e.@fillFrame)
            End If
            Return o
        End Function

        Private Shared Function F(ByVal v As Single) As String
            ' The "R" format gives a string that parses back to the same Single, so values come
            ' through a save and a load unchanged.
            Return v.ToString("R", Inv)
        End Function

        Private Shared Function S(ByVal v As String) As Single
            ' This throws if the text is not a number in the invariant culture.
            Return Single.Parse(v, Inv)
        End Function

        Private Shared Function Pair(ByVal v As String) As Single()
            ' Only the first two parts are used, and a string with no semicolon fails on parts(1).
            ' For example, "1.5;2" gives {1.5, 2}.
            Dim parts() As String = v.Split(";"c)
            Return New Single() {S(parts(0)), S(parts(1))}
        End Function

    End Class

End Namespace
