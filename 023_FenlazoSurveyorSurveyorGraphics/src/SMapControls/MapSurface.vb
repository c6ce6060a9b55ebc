Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database

Namespace SMapControls

    ''' <summary>
    ''' Carries a selection to SelectionChanged handlers; the surface passes its active map's
    ''' CurrentSelectionSet here after each selecting left click and each right click on an object.
    ''' </summary>
    Public Class SelectionChangedEventArgs
        Inherits EventArgs

        Private m_selection As SMSelection

        Public Sub New(ByVal selection As SMSelection)
            m_selection = selection
        End Sub

        Public ReadOnly Property CurrentSelection() As SMSelection
            Get
                Return m_selection
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The map surface: keeps the maps opened on it (one active), draws the active map's grid
    ''' and the objects on layers that are on, selects objects by click, places objects and
    ''' blocks, loads and saves map files and raises the events the map controls handle.
    ''' </summary>
    Public Class MapSurface
        Inherits UserControl

        ''' <summary>
        ''' Raised after every selecting left click, even one that hit nothing and only cleared the
        ''' set, and after a right click on an object, which first makes that object the only one
        ''' selected.
        ''' </summary>
        Public Event SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        Public Event DeletionPerformed(ByVal sender As Object)
        ''' <summary>
        ''' Raised when a placed block is moved to its click, a drawn object is finished, an object
        ''' is replaced by a path, and a host object is dropped onto a map object.
        ''' </summary>
        Public Event MapModified(ByVal sender As Object)
        ''' <summary>
        ''' Raised by LoadFromFile only, after MapActivated, whether the map was read from disk or
        ''' was already open.
        ''' </summary>
        Public Event MapLoaded(ByVal sender As Object, ByVal filePath As String)
        Public Event MapActivated(ByVal sender As Object, ByVal mapName As String)
        Public Event ModifiedViews(ByVal sender As Object, ByVal views As SMViews)
        Public Event RefreshDrawingToolbar(ByVal blockDef As SMBasicBlockDefinition)
        Public Event RefreshClient(ByVal sender As Object, ByVal linkable As ILinkableClientObject)
        Public Event ConfigureToolbars()
        Public Event GenHostMenu(ByVal selection As SMSelection, ByVal menuType As eGraphicsHostMenuType)
        Public Event ShowBlockDefEditor(ByVal sender As Object)
        Public Event ShowLinkControlZoneForm(ByVal selectedObjects As SMSelection)

        ''' <summary>
        ''' Open maps are keyed by file path with a case-insensitive comparer, so paths differing
        ''' only in case reach the same SMSite.
        ''' </summary>
        Private m_sites As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Private m_activeSite As SMSite
        Private m_clientDB As IFenlazoCentralDatabase
        Private m_command As String
        ''' <summary>
        ''' Only path graphics can be in progress: the InProgressGraphicObject setter turns any
        ''' other object into Nothing through TryCast.
        ''' </summary>
        Private m_inProgress As SMPathGraphic
        ''' <summary>
        ''' Sides for the N-sided command; kept between commands, offered as the default in the next
        ''' prompt, and changed only when the user enters 3 or more.
        ''' </summary>
        Private m_sides As Integer = 6

        Public Sub New()
            ' Double buffering paints each repaint off screen first, so the many Invalidate calls
            ' made while panning and drawing do not flicker.
            Me.DoubleBuffered = True
            Me.BackColor = Color.White
        End Sub

#Region " Settings "
        Public Property MapStatus As eMapStatus
        Public Property MapMode As eMapMode
        Public Property MapUnits As eMapDrawingUnits
        Public Property MapProductType As eMapProductType
        Public Property RenderingQuality As eMapRenderingQuality
        Public Property MapSelectionMode As eSelectionMode
        Public Property ScalePointType As eScalePointType
        Public Property CurrentGraphicPrimitiveType As eGraphicPrimitiveType
        Public Property InputManager As SMInputManager
        Public Property SecondarySelectionSet As SMSelection
        ''' <summary>
        ''' Held as Object; SaveMapXMLFile writes it only when it is an SMMapXMLData, which is what
        ''' LoadMapXMLFile puts here.
        ''' </summary>
        Public Property MapXMLData As Object
        ''' <summary>
        ''' MapScale multiplies the map's own zoom in GraphicsTransform, HitTest and panning, and
        ''' ZoomToRectangle divides it back out, so the effective zoom is ZoomDecimal times
        ''' MapScale.
        ''' </summary>
        Public Property MapScale As Single = 1
        Public Property Transform As PointF
        Public Property SurfaceMargins As RectangleF
        Public Property PrintAreaBounds As RectangleF
        Public Property PlotWindowLocation As PointF
        Public Property PlotWindowWidth As Single
        Public Property PlotWindowHeight As Single
        Public Property PlotScaleInches As Single
        Public Property PlotScaleDrawingUnits As Single
        Public Property EffectiveWidth As Single
        Public Property EffectiveHeight As Single
        Public Property GridColor As Color = Color.LightGray
        Public Property GridSpacing As Single = 10
        Public Property GridLineWidth As Single = 1
        Public Property ShowGrid As Boolean
        Public Property ShowRuler As Boolean
        Public Property RulerFrontColor As Color
        Public Property RulerBackColor As Color
        Public Property MarginColor As Color
        Public Property MarginLineWidth As Single
        Public Property NonPrintingAreaColor As Color
        Public Property PolarIncrement As Single
        Public Property PolarAbsolute As Boolean
        Public Property SelectOnMouseUp As Boolean
        Public Property GraphicsEnabled As Boolean = True
        Public Property Culture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        ''' <summary>
        ''' These three flags only filter what OnPaint draws; the sub-group flag also hides
        ''' management group graphics.
        ''' </summary>
        Public Property ControllerBoundariesVisible As Boolean = True
        Public Property LocationBoundariesVisible As Boolean = True
        Public Property SubGroupBoundariesVisible As Boolean = True
        Public Property SelectedObject As SMGraphicObject
        ''' <summary>
        ''' Set by EndInProgress to the object just finished; while MapStatus is
        ''' InsertBlockDefinition or MapObjectInserted, the next left click moves this object to the
        ''' clicked point.
        ''' </summary>
        Public Property InsertedMapObject As SMGraphicObject
        ''' <summary>
        ''' The expire timer's tick clears this object and the list below, five seconds after
        ''' SetExpireTimer last started it.
        ''' </summary>
        Public Property m_HighlightedObject As SMGraphicObject
        Public m_linkedGraphicsObjects As New List(Of SMGraphicObject)

        ''' <summary>The host database the map objects link to.</summary>
        Public Property ClientDB() As IFenlazoCentralDatabase
            Get
                Return m_clientDB
            End Get
            Set(ByVal value As IFenlazoCentralDatabase)
                m_clientDB = value
            End Set
        End Property

        ''' <summary>The path drawn so far, while the user is placing its points.</summary>
        Public Property InProgressGraphicObject() As SMGraphicObject
            Get
                Return m_inProgress
            End Get
            Set(ByVal value As SMGraphicObject)
                m_inProgress = TryCast(value, SMPathGraphic)
            End Set
        End Property

        ''' <summary>
        ''' Built fresh on each call, so ToMapPoint may invert it. Scale then Translate use the
        ''' default prepend order: a map point is shifted by the map's Transform and then multiplied
        ''' by the zoom, so with zoom 2 and Transform (-10, -5) map point (15, 5) is drawn at (10,
        ''' 0). With no active map only MapScale applies.
        ''' </summary>
        Public ReadOnly Property GraphicsTransform() As Matrix
            Get
                Dim m As New Matrix
                Dim db As SMDB = If(m_activeSite Is Nothing, Nothing, m_activeSite.Database)
                Dim zoom As Single = If(db Is Nothing, 1, db.ZoomDecimal) * MapScale
                m.Scale(zoom, zoom)
                If db IsNot Nothing Then m.Translate(db.Transform.X, db.Transform.Y)
                Return m
            End Get
        End Property

        Public Sub InitMapSettings(ByVal product As eMapProductType)
            MapProductType = product
            ' A default 1024 by 768 map in feet with no path is made only when no map is active
            ' yet, so the surface has a map to draw after this call.
            If m_activeSite Is Nothing Then CreateNewMap("", New SizeF(1024, 768), eMapDrawingUnits.Feet)
        End Sub
#End Region

#Region " Map settings and background "
        ''' <summary>
        ''' A Windows Forms timer, so its Tick runs on the UI thread after 5000 ms and ends the
        ''' highlight that SetExpireTimer starts.
        ''' </summary>
        Private WithEvents m_expireTimer As New Timer With {.Interval = 5000}

        ''' <summary>The settings file kept beside the map: the map path with ".xml" added.</summary>
        Private ReadOnly Property MapXMLPath() As String
            Get
                Return MapPath & ".xml"
            End Get
        End Property

        ''' <summary>Reads the map's settings file into MapXMLData; new settings when there is none.</summary>
        Public Sub LoadMapXMLFile(ByVal applySettings As Boolean)
            ' SMMapXMLData.Load returns default colours when the file does not exist, so
            ' MapXMLData is set even for a map with no settings file.
            Dim data As SMMapXMLData = SMMapXMLData.Load(MapXMLPath)
            MapXMLData = data
            If applySettings Then
                ' applySettings copies the two colours into SMDeclarations, so they apply to
                ' whatever is drawn with those colours afterwards, not only to this map.
                SMDeclarations.COL_CZ_CTLR_HIGHLIGHTED_BORDER = Color.FromArgb(data.HighlightedBorderColor_CTLR_CZ)
                SMDeclarations.COL_CZ_LOCS_HIGHLIGHTED_BORDER = Color.FromArgb(data.HighlightedBorderColor_LOC_CZ)
            End If
        End Sub

        Public Sub SaveMapXMLFile()
            Dim data As SMMapXMLData = TryCast(MapXMLData, SMMapXMLData)
            ' Nothing is written before LoadMapXMLFile has set the data or while the active map
            ' has no path.
            If data Is Nothing OrElse String.IsNullOrEmpty(MapPath) Then Return
            data.Save(MapXMLPath)
        End Sub

        ''' <summary>Block sizes are kept in the map file: the map is saved.</summary>
        Public Sub SaveMapBlockSizes()
            ' Goes through the path-keyed SaveToFile without a prompt, so nothing is written when
            ' the active map's path is not a key of the open maps.
            SaveToFile(MapPath, False)
        End Sub

        ''' <summary>Lets the user choose the background picture of the map, drawn over the whole map area.</summary>
        Public Sub SetMapBackGround()
            If m_activeSite Is Nothing Then Return
            Using dlg As New OpenFileDialog
                dlg.Filter = "Images|*.bmp;*.jpg;*.jpeg;*.png;*.gif|All files|*.*"
                ' Cancelling the dialog returns here, leaving the current picture and its bounds
                ' as they were.
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                m_activeSite.Database.BackGroundInfo.Image = Image.FromFile(dlg.FileName)
            End Using
            ' A newly chosen picture is stretched over the map area at once.
            ScaleMapBackGround()
        End Sub

        ''' <summary>Fits the background picture to the map area.</summary>
        Public Sub ScaleMapBackGround()
            If m_activeSite Is Nothing Then Return
            ' The bounds start at the map origin and cover the map's Size in map units; OnPaint
            ' draws under GraphicsTransform, so the picture pans and zooms with the map.
            m_activeSite.Database.BackGroundInfo.Bounds = New RectangleF(PointF.Empty, m_activeSite.Database.Size)
            Invalidate()
        End Sub

        ''' <summary>Mirrors every object of the map across the middle of the map area.</summary>
        Public Sub ConvertMapCoordinates(ByVal flipX As Boolean, ByVal flipY As Boolean)
            ' Nothing changes unless a map is active and at least one axis is flipped.
            If m_activeSite Is Nothing OrElse Not (flipX OrElse flipY) Then Return
            Dim sz As SizeF = m_activeSite.Database.Size
            For Each o As SMGraphicObject In m_activeSite.Database.GraphicObjects.Values
                Dim r As RectangleF = o.Rectangle
                ' dx = Width - Right - X puts the box's new left edge as far from the origin as
                ' its right edge was from the far side: with Width 100 and a box at X 10, width 20
                ' (Right 30), dx is 60, giving X 70 and Right 90, the mirror of 10 to 30.
                Dim dx As Single = If(flipX, sz.Width - r.Right - r.X, 0)
                Dim dy As Single = If(flipY, sz.Height - r.Bottom - r.Y, 0)
                o.Move(dx, dy)
            Next
            ' Marked dirty so IsDirty reports the change.
            m_activeSite.Database.IsDirty = True
            Invalidate()
        End Sub

        ''' <summary>Shows the linked objects highlighted for a while.</summary>
        Public Sub SetExpireTimer()
            ' Stopping before starting restarts the five-second count, so each call extends the
            ' highlight.
            m_expireTimer.Stop()
            m_expireTimer.Start()
            Invalidate()
        End Sub

        Public Sub StopTimer()
            m_expireTimer.Stop()
        End Sub

        Private Sub m_expireTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_expireTimer.Tick
            ' Stopped first so the tick runs once per start.
            m_expireTimer.Stop()
            m_linkedGraphicsObjects.Clear()
            m_HighlightedObject = Nothing
            Invalidate()
        End Sub
#End Region

#Region " Maps "
        ''' <summary>The maps opened on the surface, by file path.</summary>
        Public Property CachedSites() As Hashtable
            Get
                Return m_sites
            End Get
            Set(ByVal value As Hashtable)
                ' A Nothing table is ignored. A table passed here keeps its own comparer, so
                ' lookups are case-insensitive only if it was built that way.
                If value IsNot Nothing Then m_sites = value
            End Set
        End Property

        Public Property ActiveSite() As SMSite
            Get
                Return m_activeSite
            End Get
            Set(ByVal value As SMSite)
                ' Only repaints; MapUnits and MapActivated are handled by ActivateSite, which sets
                ' the site through here.
                m_activeSite = value
                Invalidate()
            End Set
        End Property

        Public Property MapPath() As String
            Get
                If m_activeSite Is Nothing Then Return ""
                Return m_activeSite.FilePath
            End Get
            Set(ByVal value As String)
                ' Changes the active map's path but not its key among the open maps; SaveAs
                ' updates both.
                If m_activeSite IsNot Nothing Then m_activeSite.FilePath = value
            End Set
        End Property

        Public ReadOnly Property IsDirty() As Boolean
            Get
                Return m_activeSite IsNot Nothing AndAlso m_activeSite.Database.IsDirty
            End Get
        End Property

        ''' <summary>Opens a new map of that size and units under the path, with no objects and the system map objects in its block library, and makes it active.</summary>
        Public Sub CreateNewMap(ByVal mapPath As String, ByVal size As SizeF, ByVal units As eMapDrawingUnits)
            Dim db As New SMDB
            db.AddSystemBlocks()
            db.Size = size
            db.Units = units
            MapUnits = units
            Dim site As New SMSite(db, mapPath)
            ' Any map already kept under this path is replaced in the table by the new one.
            m_sites(If(mapPath, "")) = site
            ActivateSite(site)
        End Sub

        ''' <summary>Opens the map file, or shows it again if it is open, and makes it active.</summary>
        Public Sub LoadFromFile(ByVal mapPath As String)
            ' A map already open under the path (matched ignoring case) is reused with its unsaved
            ' edits instead of being read again; only a path not yet open goes through
            ' SMDB.LoadFromFile.
            Dim site As SMSite = TryCast(m_sites(mapPath), SMSite)
            If site Is Nothing Then
                site = New SMSite(SMDB.LoadFromFile(mapPath), mapPath)
                m_sites(mapPath) = site
            End If
            ActivateSite(site)
            ' Host links are rebuilt on each load, for reused maps too, and only when a client
            ' database has been set.
            If m_clientDB IsNot Nothing Then UpdateHostObjectRefs(m_clientDB)
            RaiseEvent MapLoaded(Me, mapPath)
        End Sub

        ''' <summary>Makes the open map kept under that path the active one.</summary>
        Public Sub SetActiveMapKey(ByVal mapPath As String)
            ' A path with no open map is ignored.
            If m_sites.ContainsKey(mapPath) Then ActivateSite(CType(m_sites(mapPath), SMSite))
        End Sub

        ''' <summary>
        ''' Sets ActiveSite, which repaints, takes the map's units, then raises MapActivated with
        ''' the map's path.
        ''' </summary>
        Private Sub ActivateSite(ByVal site As SMSite)
            Me.ActiveSite = site
            MapUnits = site.Database.Units
            RaiseEvent MapActivated(Me, site.FilePath)
        End Sub

        ''' <summary>Saves the active map to its own file.</summary>
        Public Sub SaveToFile(ByVal prompt As Boolean)
            If m_activeSite Is Nothing Then Return
            ' A map with no path goes no further than the first check of the overload below.
            SaveToFile(m_activeSite.FilePath, prompt)
        End Sub

        Public Sub SaveToFile(ByVal mapPath As String)
            SaveToFile(mapPath, False)
        End Sub

        ''' <summary>Saves the map open under that path to its file (a path no open map has is left alone); asks first when prompt is set.</summary>
        Public Sub SaveToFile(ByVal mapPath As String, ByVal prompt As Boolean)
            ' Both checks come before the prompt, so the user is not asked about a map that cannot
            ' be saved; the path lookup ignores case.
            If String.IsNullOrEmpty(mapPath) OrElse Not m_sites.ContainsKey(mapPath) Then Return
            If prompt AndAlso MessageBox.Show("Save the changes to the map?", "Map", MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
            ' Saves whichever map is kept under the path, which need not be the active one.
            CType(m_sites(mapPath), SMSite).Database.SaveToFile(mapPath)
        End Sub

        ''' <summary>Saves the active map under a new path and keeps it open under that path.</summary>
        Public Sub SaveAs(ByVal mapPath As String)
            If m_activeSite Is Nothing Then Return
            ' The old key (a Nothing path as the empty key) is removed first, so the map is held
            ' under the new path only; a different map already under the new path drops out of the
            ' table.
            m_sites.Remove(If(m_activeSite.FilePath, ""))
            m_activeSite.FilePath = mapPath
            m_sites(mapPath) = m_activeSite
            ' The file is written after the re-keying, under the new path.
            m_activeSite.Database.SaveToFile(mapPath)
        End Sub

        ''' <summary>Links each map object again to the host object its client key names.</summary>
        Public Sub UpdateHostObjectRefs(ByVal clientDB As IFenlazoCentralDatabase)
            If m_activeSite Is Nothing OrElse clientDB Is Nothing Then Return
            For Each o As SMGraphicObject In m_activeSite.Database.GraphicObjects.Values
                ' Objects with no client key keep whatever link they have.
                If String.IsNullOrEmpty(o.ClientKey) Then Continue For
                Dim host As Object = Nothing
                ' The object's link type picks the host lookup: location groups and linkable
                ' locations by location group, sub-groups by sub-group, and any other type as a
                ' controller.
                Select Case SMDeclarations.GetLinkableObjectType(o)
                    Case eGraphicsLinkObjectType.LocationGroup, eGraphicsLinkObjectType.LinkableLocations
                        host = clientDB.GetLocationGroupByKey(o.ClientKey)
                    Case eGraphicsLinkObjectType.SubGroup
                        host = clientDB.GetSubGroupByKey(o.ClientKey)
                    Case Else
                        host = clientDB.GetControllerByKey(o.ClientKey, "")
                End Select
                ' When the host has no object for the key, the map object's link is left as it
                ' was.
                If host IsNot Nothing Then SMDeclarations.LinkGraphicObjectsToDB(host, New SMGraphicObject() {o})
            Next
        End Sub
#End Region

#Region " Drawing "
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' With no active map only the base painting is done.
            If m_activeSite Is Nothing Then Return
            Dim db As SMDB = m_activeSite.Database
            Dim g As Graphics = e.Graphics
            ' Only the SuperHigh quality setting anti-aliases; every other setting draws at high
            ' speed.
            g.SmoothingMode = If(RenderingQuality = eMapRenderingQuality.SuperHigh, SmoothingMode.AntiAlias, SmoothingMode.HighSpeed)
            ' Everything below is drawn in map units; the transform turns them into surface
            ' pixels.
            g.Transform = GraphicsTransform
            If db.BackGroundInfo.IsVisible AndAlso db.BackGroundInfo.Image IsNot Nothing Then
                g.DrawImage(db.BackGroundInfo.Image, db.BackGroundInfo.Bounds)
            End If
            ' The positive-spacing check keeps the loops from running forever. Lines start at 0
            ' and step by the spacing while within the map: width 100 and spacing 30 give vertical
            ' lines at 0, 30, 60 and 90.
            If db.ShowGrid AndAlso db.GridSpacing > 0 Then
                Dim x As Single = 0
                While x <= db.Size.Width
                    g.DrawLine(db.GridPen, x, 0, x, db.Size.Height)
                    x += db.GridSpacing
                End While
                Dim y As Single = 0
                While y <= db.Size.Height
                    g.DrawLine(db.GridPen, 0, y, db.Size.Width, y)
                    y += db.GridSpacing
                End While
            End If
            ' Objects are drawn in the order VisibleObjects gives, so later ones cover earlier
            ' ones; HitTest takes the last match on the same sequence for that reason.
            For Each o As SMGraphicObject In db.VisibleObjects
                If Not ControllerBoundariesVisible AndAlso TypeOf o Is SMControllerBoundaryGraphic Then Continue For
                If Not LocationBoundariesVisible AndAlso TypeOf o Is SMLocationBoundaryGraphic Then Continue For
                If Not SubGroupBoundariesVisible AndAlso (TypeOf o Is SMSubGroupBoundaryGraphic OrElse TypeOf o Is SMManagementGroupGraphic) Then Continue For
                o.Draw(g)
            Next
            ' The path being drawn goes on top of everything else.
            If m_inProgress IsNot Nothing Then m_inProgress.Draw(g)
        End Sub

        ''' <summary>A point of the surface in map units.</summary>
        Public Function ToMapPoint(ByVal pt As Point) As PointF
            Dim m As Matrix = GraphicsTransform
            ' Inverting undoes GraphicsTransform: with zoom 2 and Transform (-10, -5), surface
            ' point (10, 0) maps back to (15, 5).
            m.Invert()
            Dim pts() As PointF = {New PointF(pt.X, pt.Y)}
            m.TransformPoints(pts)
            Return pts(0)
        End Function

        ''' <summary>The topmost object drawn at the map point, or Nothing.</summary>
        Public Function HitTest(ByVal mapPt As PointF) As SMGraphicObject
            If m_activeSite Is Nothing Then Return Nothing
            ' Three surface pixels expressed in map units: at an effective zoom of 1.5 the
            ' tolerance is 2 map units. The zoom is held at 0.01 or more, so the tolerance never
            ' exceeds 300.
            Dim tol As Single = 3 / Math.Max(m_activeSite.Database.ZoomDecimal * MapScale, 0.01F)
            Return m_activeSite.Database.VisibleObjects.LastOrDefault(Function(o) o.HitTest(mapPt, tol))
        End Function

        Public Sub ZoomPositive()
            ' 1.25 and 0.8 are reciprocals, so zooming in then out returns to the same zoom, apart
            ' from rounding.
            Zoom(1.25F)
        End Sub

        Public Sub ZoomNegative()
            Zoom(0.8F)
        End Sub

        Private Sub Zoom(ByVal factor As Single)
            If m_activeSite Is Nothing Then Return
            ' The map's Transform is left alone, so the map point at the surface's top-left corner
            ' stays put while everything else scales about it.
            m_activeSite.Database.ZoomDecimal *= factor
            Invalidate()
        End Sub

        ''' <summary>Zooms so the rectangle (map units), widened by the margin fraction, fills the surface.</summary>
        Public Sub ZoomToRectangle(ByVal rect As RectangleF, ByVal margin As Single)
            ' Empty rectangles and an unsized surface are ignored, which also keeps the divisions
            ' below away from zero.
            If m_activeSite Is Nothing OrElse rect.Width <= 0 OrElse rect.Height <= 0 OrElse Width <= 0 OrElse Height <= 0 Then Return
            ' The margin fraction is added on every side: a 100 by 50 rectangle at margin 0.05
            ' grows to 110 by 55, starting 5 and 2.5 units further left and up. The rectangle is a
            ' structure passed by value, so the caller's copy is untouched.
            rect.Inflate(rect.Width * margin, rect.Height * margin)
            Dim db As SMDB = m_activeSite.Database
            ' The smaller ratio makes the whole rectangle fit, and dividing by MapScale makes the
            ' effective zoom equal that ratio: 110 by 55 on a 550 by 550 surface gives min(5, 10)
            ' = 5.
            db.ZoomDecimal = Math.Min(Width / rect.Width, Height / rect.Height) / MapScale
            ' Moving the rectangle's corner to the origin puts it at the surface's top-left; spare
            ' room on the other axis is left to the right or below.
            db.Transform = New PointF(-rect.X, -rect.Y)
            Invalidate()
        End Sub

        ''' <summary>Zooms to show every object, or the whole map when it has none.</summary>
        Public Sub ZoomExtentsNew()
            If m_activeSite Is Nothing Then Return
            Dim r As RectangleF = RectangleF.Empty
            For Each o As SMGraphicObject In m_activeSite.Database.GraphicObjects.Values
                ' The first object's box starts the extent and each later box widens it.
                r = If(r.IsEmpty, o.Rectangle, RectangleF.Union(r, o.Rectangle))
            Next
            ' With no objects, or an extent with no width or height, the whole map area is used.
            If r.Width <= 0 OrElse r.Height <= 0 Then r = New RectangleF(PointF.Empty, m_activeSite.Database.Size)
            ' Leaves a 5 percent border on each side.
            ZoomToRectangle(r, 0.05F)
        End Sub

        Public Sub SimulatePan()
            Invalidate()
        End Sub
#End Region

#Region " Editing "
        ''' <summary>
        ''' Starts drawing the named kind of object: clicks place its points, a double click ends it.
        ''' A rectangle (two corners), circle and N-sided polygon (centre, then a point on the rim) end
        ''' at their second click; the polygon asks for its number of sides first.
        ''' </summary>
        Public Sub CreateCommand(ByVal command As String)
            ' Starting a command drops any half-drawn path and waits for its first click.
            m_command = command
            m_inProgress = Nothing
            MapStatus = eMapStatus.WaitingToStartObject
            If command.ToLowerInvariant.Contains("n-sided") Then
                ' Val reads the leading number of the reply, so a cancelled box or text that is
                ' not a number yields 0.
                Dim n As Integer = CInt(Val(InputBox("Number of sides (3 or more):", command, CStr(m_sides))))
                ' Fewer than 3 sides cancels the command through ResetInprogress; otherwise the
                ' count is kept for ShapePath and as the next default.
                If n < 3 Then ResetInprogress() Else m_sides = n
            End If
        End Sub

        Public Sub ResetInprogress()
            ' Any half-drawn path is discarded without being added to the map.
            m_command = Nothing
            m_inProgress = Nothing
            MapStatus = eMapStatus.None
            Invalidate()
        End Sub

        ''' <summary>Turns the selected boundary or shape into a plain open path.</summary>
        Public Sub ConvertToPath()
            If m_activeSite Is Nothing Then Return
            For Each o As SMGraphicObject In m_activeSite.Database.CurrentSelectionSet
                ConvertToPath(o)
            Next
        End Sub

        Public Sub ConvertToPath(ByVal go As SMGraphicObject)
            Dim p As SMPathGraphic = TryCast(go, SMPathGraphic)
            ' Only subclasses of SMPathGraphic are converted; a plain path or a non-path object is
            ' left as it is.
            If p Is Nothing OrElse p.GetType Is GetType(SMPathGraphic) Then Return
            Dim path As New SMPathGraphic
            ' The closed state is carried over from the source; the outline is a copy made by
            ' GraphicsPath.Clone and the graphic properties come from their own Clone.
            path.IsClosed = p.IsClosed
            path.GPath = CType(p.GPath.Clone, GraphicsPath)
            path.GraphicProperties = p.GraphicProperties.Clone()
            ' ReplaceObject carries the host link over and swaps the objects in the map.
            ReplaceObject(p, path)
        End Sub

        ''' <summary>The object is kept as a path: curves are drawn through its points.</summary>
        Public Sub ConvertToSpline(ByVal go As SMGraphicObject)
            ConvertToPath(go)
        End Sub

        Public Sub ClosePolyline(ByVal path As SMGraphicObject)
            Dim p As SMPathGraphic = TryCast(path, SMPathGraphic)
            If p Is Nothing Then Return
            ' UpdateArea runs after IsClosed is set, so it works on the closed shape.
            p.IsClosed = True
            p.UpdateArea()
            Invalidate()
        End Sub

        Private Sub ReplaceObject(ByVal oldObj As SMGraphicObject, ByVal newObj As SMGraphicObject)
            Dim db As SMDB = m_activeSite.Database
            ' The client key and host reference are copied before the old object is removed, so
            ' the host link survives the swap.
            newObj.ClientKey = oldObj.ClientKey
            newObj.ClientObjectRef = oldObj.ClientObjectRef
            ' The active map must exist here, as it does for every caller that checks it first.
            db.RemoveEntity(oldObj)
            db.RoutAddedEntity(newObj)
            RaiseEvent MapModified(Me)
            Invalidate()
        End Sub

        ''' <summary>Shows or hides the objects of the named layer.</summary>
        Public Sub ChangeLayerState(ByVal layerName As String)
            If m_activeSite Is Nothing Then Return
            Dim l As SMLayer = m_activeSite.Database.GetLayer(layerName)
            ' An unknown layer name changes nothing, though the surface still repaints.
            If l IsNot Nothing Then l.LayerOn = Not l.LayerOn
            Invalidate()
        End Sub

        Public Sub ShowSelectionFilter()
            If m_activeSite Is Nothing Then Return
            ' The host receives the current selection with the link menu type and decides what to
            ' show.
            RaiseEvent GenHostMenu(m_activeSite.Database.CurrentSelectionSet, eGraphicsHostMenuType.LinkMapObjectOrEntity)
        End Sub

        Public Sub AddViewMenuItems()
            ' Hands the map's views to ModifiedViews handlers; nothing is raised without an active
            ' map.
            If m_activeSite IsNot Nothing Then RaiseEvent ModifiedViews(Me, m_activeSite.Database.Views)
        End Sub

        ''' <summary>Every object of the active map.</summary>
        Public Function GetAllDrawingEntities() As SMSelection
            ' An empty selection, not Nothing, when no map is active.
            If m_activeSite Is Nothing Then Return New SMSelection
            Return New SMSelection(m_activeSite.Database.GraphicObjects.Values)
        End Function

        Public Sub SetMapBackgroundColor(ByVal c As Color)
            Me.BackColor = c
        End Sub

        ''' <summary>The colour the map area is drawn in, within the surface.</summary>
        Public Sub SetMapLimitsColor(ByVal c As Color)
            If m_activeSite IsNot Nothing Then m_activeSite.Database.BackColor = c
            Invalidate()
        End Sub

        ''' <summary>A picture of the surface as drawn now.</summary>
        Public Function GetMapSnapShot() As Bitmap
            ' Width and height are held at 1 or more because a Bitmap cannot have a zero size;
            ' DrawToBitmap renders the control through its own painting.
            Dim bmp As New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
            DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            Return bmp
        End Function

        Public Function GetProjectPath() As String
            Return System.IO.Path.GetDirectoryName(If(MapPath, ""))
        End Function

        ''' <summary>
        ''' Drag state for pan and zoom window: the press point in surface pixels and the map
        ''' Transform at the press, so each move is measured from the press rather than added up.
        ''' </summary>
        Private m_dragStart As Point
        Private m_dragTransform As PointF
        Private m_dragging As Boolean

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If m_activeSite Is Nothing Then Return
            ' A right press opens the host menu and does nothing else; buttons other than left and
            ' right are ignored.
            If e.Button = MouseButtons.Right Then
                ShowHostMenu(e.Location)
                Return
            End If
            If e.Button <> MouseButtons.Left Then Return
            Dim pt As PointF = ToMapPoint(e.Location)
            Dim db As SMDB = m_activeSite.Database
            ' Placement is checked before pan, drawing and selection, so a pending insert takes
            ' the first left click whatever the mode.
            If (MapStatus = eMapStatus.InsertBlockDefinition OrElse MapStatus = eMapStatus.MapObjectInserted) AndAlso InsertedMapObject IsNot Nothing Then
                ' A block the host inserted is placed where the map is clicked.
                InsertedMapObject.Move(pt.X - InsertedMapObject.Rectangle.X, pt.Y - InsertedMapObject.Rectangle.Y)
                ' The object was moved so its box's top-left lands on the click: a box at (5, 5)
                ' clicked at (20, 30) moves by (15, 25). Clearing the status lets later clicks
                ' select again.
                MapStatus = eMapStatus.None
                RaiseEvent MapModified(Me)
                Invalidate()
                Return
            End If
            ' In pan and zoom-window modes a press only starts a drag; nothing is selected or
            ' drawn.
            If MapMode = eMapMode.PanMode OrElse MapMode = eMapMode.ZoomWindow Then
                m_dragStart = e.Location
                m_dragTransform = db.Transform
                m_dragging = True
                Return
            End If
            If MapStatus = eMapStatus.WaitingToStartObject AndAlso m_command IsNot Nothing Then
                ' The first click creates the path from the command and gives it a copy of the
                ' current graphic properties on the active layer.
                If m_inProgress Is Nothing Then
                    m_inProgress = NewPathFor(m_command)
                    m_inProgress.GraphicProperties = db.CurrentGraphicProperties.Clone()
                    m_inProgress.GraphicProperties.Layer = db.ActiveLayer
                End If
                m_inProgress.AddPoint(pt)
                ' The shape test is skipped while the click equals the first point, which holds on
                ' the first click and on any later click at exactly the same map point. For other
                ' commands ShapePath returns Nothing and the path keeps growing until a double
                ' click.
                Dim shape As GraphicsPath = If(m_inProgress.Points(0) = pt, Nothing, ShapePath(m_inProgress.Points(0), pt))
                If shape IsNot Nothing Then
                    ' The clicked points are replaced by the outline's points and types, and the
                    ' object is finished at once.
                    m_inProgress.UpdateGPath(shape.PathPoints, shape.PathTypes)
                    EndInProgress()
                End If
                Invalidate()
                Return
            End If
            Dim hit As SMGraphicObject = HitTest(pt)
            ' Without Shift the click replaces the selection; with Shift it adds the hit. A click
            ' on empty map without Shift clears the selection and sets SelectedObject to Nothing.
            If (Control.ModifierKeys And Keys.Shift) = 0 Then db.CurrentSelectionSet.Clear()
            If hit IsNot Nothing Then db.CurrentSelectionSet.Add(hit)
            SelectedObject = hit
            ' Raised on every selecting click, even when the selection did not change.
            RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs(db.CurrentSelectionSet))
            Invalidate()
        End Sub

        ''' <summary>In pan mode a drag moves the map; in zoom window mode the dragged rectangle fills the surface on release.</summary>
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            ' A zoom-window drag changes nothing while moving; its rectangle is only used on
            ' release.
            If Not m_dragging OrElse MapMode <> eMapMode.PanMode Then Return
            Dim zoom As Single = m_activeSite.Database.ZoomDecimal * MapScale
            ' The pixel offset from the press is divided by the zoom to get map units and added to
            ' the Transform taken at the press: at zoom 2 a 40 pixel drag to the right adds 20,
            ' which GraphicsTransform turns back into 40 pixels.
            m_activeSite.Database.Transform = New PointF(m_dragTransform.X + (e.X - m_dragStart.X) / zoom, m_dragTransform.Y + (e.Y - m_dragStart.Y) / zoom)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Not m_dragging Then Return
            ' The drag ends in both modes; only zoom window does more.
            m_dragging = False
            If MapMode <> eMapMode.ZoomWindow Then Return
            Dim a As PointF = ToMapPoint(m_dragStart)
            Dim b As PointF = ToMapPoint(e.Location)
            ' Both corners go through the same transform, unchanged during the drag, and Min and
            ' Max order them, so any drag direction works. A click without movement gives a
            ' zero-size rectangle, which ZoomToRectangle ignores.
            ZoomToRectangle(RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y)), 0)
        End Sub

        ''' <summary>
        ''' Right click: a linked object gets its host's zone menu, an unlinked one the host's link
        ''' form, and the empty map the menu that configures the toolbars.
        ''' </summary>
        Private Sub ShowHostMenu(ByVal location As Point)
            Dim db As SMDB = m_activeSite.Database
            Dim hit As SMGraphicObject = HitTest(ToMapPoint(location))
            If hit Is Nothing Then
                ' The item text is the host's translation of the key, or the key itself when no
                ' client database is set.
                Dim text As String = If(m_clientDB Is Nothing, "TBARS_CONFTBARS_56", m_clientDB.TranslateMapItem("TBARS_CONFTBARS_56"))
                Dim menu As New ContextMenu(New MenuItem() {New MenuItem(text, Sub() RaiseEvent ConfigureToolbars())})
                menu.Show(Me, location)
                Return
            End If
            ' A right click makes the hit the only selected object, whatever the Shift key.
            db.CurrentSelectionSet.Clear()
            db.CurrentSelectionSet.Add(hit)
            SelectedObject = hit
            RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs(db.CurrentSelectionSet))
            Invalidate()
            ' No host reference means the object is unlinked, so the host is asked for its link
            ' form. The controller test comes before the location group test, so an object
            ' implementing both gets the controller menu; any other linked type gets the program
            ' menu.
            If hit.ClientObjectRef Is Nothing Then
                RaiseEvent ShowLinkControlZoneForm(db.CurrentSelectionSet)
            ElseIf TypeOf hit.ClientObjectRef Is ILinkableControllerObject Then
                RaiseEvent GenHostMenu(db.CurrentSelectionSet, eGraphicsHostMenuType.ControlZoneMenu_Controller)
            ElseIf TypeOf hit.ClientObjectRef Is ILinkableLocationGroupObject Then
                RaiseEvent GenHostMenu(db.CurrentSelectionSet, eGraphicsHostMenuType.ControlZoneMenu_Site)
            Else
                RaiseEvent GenHostMenu(db.CurrentSelectionSet, eGraphicsHostMenuType.ControlZoneMenu_Program)
            End If
        End Sub

        ''' <summary>A host object dragged from a tree (a map node's MapDBObject, another node's Tag) can be dropped on a map object.</summary>
        Private Function DraggedLinkable(ByVal e As DragEventArgs) As ILinkableClientObject
            ' Only the first format the drag data offers is examined.
            If e.Data Is Nothing OrElse e.Data.GetFormats().Length = 0 Then Return Nothing
            Dim node As Object = e.Data.GetData(e.Data.GetFormats()(0))
            If TypeOf node Is SMExtendedTreeViewNode Then Return TryCast(CType(node, SMExtendedTreeViewNode).MapDBObject, ILinkableClientObject)
            ' Tag is read late-bound; the reflection check first makes objects without a public
            ' Tag property return Nothing instead of failing.
            If node Is Nothing OrElse node.GetType.GetProperty("Tag") Is Nothing Then Return Nothing
            Return TryCast(node.Tag, ILinkableClientObject)
        End Function

        Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
            MyBase.OnDragOver(e)
            ' With effect None Windows Forms does not deliver the drop, so a drop only reaches
            ' OnDragDrop with data DraggedLinkable accepts.
            e.Effect = If(DraggedLinkable(e) Is Nothing, DragDropEffects.None, DragDropEffects.Link)
        End Sub

        ''' <summary>Links the map object under the drop point to the dropped host object.</summary>
        Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
            MyBase.OnDragDrop(e)
            Dim linkable As ILinkableClientObject = DraggedLinkable(e)
            If linkable Is Nothing OrElse m_activeSite Is Nothing Then Return
            ' The drop position arrives in screen coordinates and is turned into client, then map,
            ' coordinates.
            Dim hit As SMGraphicObject = HitTest(ToMapPoint(PointToClient(New Point(e.X, e.Y))))
            If hit Is Nothing Then Return
            SMDeclarations.LinkGraphicObjectsToDB(linkable, New SMGraphicObject() {hit})
            ' Marked dirty, then the host refreshes the linked object before MapModified is
            ' raised.
            m_activeSite.Database.IsDirty = True
            RaiseEvent RefreshClient(Me, linkable)
            RaiseEvent MapModified(Me)
            Invalidate()
        End Sub

        ''' <summary>Ends the path being drawn; on a block placed on the map, asks the host for its block editor.</summary>
        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            ' A double click on a placed block opens the host's block editor, but only when no
            ' path is being drawn.
            If m_inProgress Is Nothing AndAlso m_activeSite IsNot Nothing AndAlso TypeOf HitTest(ToMapPoint(e.Location)) Is SMBlockReference Then
                RaiseEvent ShowBlockDefEditor(Me)
                Return
            End If
            ' Each press of the double click has already been handled by OnMouseDown, so a path
            ' needs two points or more to end here; two-click shapes ended on their second click
            ' and leave nothing in progress.
            If m_inProgress Is Nothing OrElse m_inProgress.Points.Count < 2 Then Return
            EndInProgress()
        End Sub

        ''' <summary>Puts the object drawn on the map.</summary>
        Private Sub EndInProgress()
            ' The area is updated before the object is handed to the map.
            m_inProgress.UpdateArea()
            m_activeSite.Database.RoutAddedEntity(m_inProgress)
            InsertedMapObject = m_inProgress
            ' Resetting ends the command too, so each drawing command makes one object and must be
            ' chosen again for the next.
            ResetInprogress()
            RaiseEvent MapModified(Me)
        End Sub

        ''' <summary>
        ''' The outline a two-click command makes from its clicks: a rectangle on two corners, a circle
        ''' (as lines) or an N-sided polygon about the centre a through the rim point b; Nothing for the others.
        ''' </summary>
        Private Function ShapePath(ByVal a As PointF, ByVal b As PointF) As GraphicsPath
            Dim c As String = m_command.ToLowerInvariant
            ' The distance between the two clicks, used as the radius of the circle and the
            ' polygon.
            Dim r As Single = CSng(Math.Sqrt(CDbl(b.X - a.X) ^ 2 + CDbl(b.Y - a.Y) ^ 2))
            Dim gp As New GraphicsPath
            If c.Contains("rect") Then
                ' Min and Max order the corners, so the rectangle is the same whichever corner is
                ' clicked first.
                gp.AddRectangle(RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y)))
            ElseIf c.Contains("circ") Then
                gp.AddEllipse(a.X - r, a.Y - r, 2 * r, 2 * r)
                ' Flatten turns the ellipse's curves into line segments.
                gp.Flatten()
                gp.CloseFigure()
            ElseIf c.Contains("n-sided") Then
                ' The start angle points at b, so the first vertex is the rim click and the others
                ' follow every 2π divided by the side count: with 4 sides, centre (0, 0) and rim
                ' (10, 0), the vertices are (10, 0), (0, 10), (-10, 0) and (0, -10).
                Dim start As Double = Math.Atan2(b.Y - a.Y, b.X - a.X)
                gp.AddPolygon(Enumerable.Range(0, m_sides).Select(Function(i) New PointF(CSng(a.X + r * Math.Cos(start + 2 * Math.PI * i / m_sides)),
                                                                                       CSng(a.Y + r * Math.Sin(start + 2 * Math.PI * i / m_sides)))).ToArray)
            Else
                Return Nothing
            End If
            Return gp
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If m_activeSite Is Nothing Then Return
            ' Escape cancels the path being drawn and the command.
            If e.KeyCode = Keys.Escape Then
                ResetInprogress()
            ElseIf e.KeyCode = Keys.Delete AndAlso m_activeSite.Database.CurrentSelectionSet.Count > 0 Then
                For Each o As SMGraphicObject In m_activeSite.Database.CurrentSelectionSet
                    m_activeSite.Database.RemoveEntity(o)
                Next
                RaiseEvent DeletionPerformed(Me)
                Invalidate()
            End If
        End Sub

        ''' <summary>The kind of path a drawing command makes.</summary>
        Private Shared Function NewPathFor(ByVal command As String) As SMPathGraphic
            ' Matching ignores case and the tests run in order: a command containing both non and
            ' lateral also contains lateral, so its test comes first, and an n-sided command that
            ' also says polygon is caught before the polygon test. Any command containing sub
            ' gives a sub-group boundary; an unmatched command gives a plain path.
            Dim c As String = command.ToLowerInvariant
            If c.Contains("controller") Then Return New SMControllerBoundaryGraphic
            If c.Contains("location") Then Return New SMLocationBoundaryGraphic
            If c.Contains("management") OrElse c.Contains("sub") Then Return New SMSubGroupBoundaryGraphic
            If c.Contains("non") AndAlso c.Contains("lateral") Then Return New SMNonPressurizedLateral
            If c.Contains("lateral") Then Return New SMPressurizedLateral
            If c.Contains("pipe") Then Return New SMPipeMainlineGraphic
            If c.Contains("n-sided") Then Return New SMRegularPolygon
            If c.Contains("closed") OrElse c.Contains("polygon") OrElse c.Contains("rect") OrElse c.Contains("circ") Then Return New SMShapeGraphic
            Return New SMPathGraphic
        End Function
#End Region

    End Class

    ''' <summary>The settings of a map kept beside it in an XML file: the highlight colours of zones.</summary>
    Public Class SMMapXMLData
        ''' <summary>
        ''' Colours are stored as ARGB integers so they can be written as XML attributes; the
        ''' defaults are red and medium blue.
        ''' </summary>
        Public Property HighlightedBorderColor_CTLR_CZ As Integer = Color.Red.ToArgb
        Public Property HighlightedBorderColor_LOC_CZ As Integer = Color.MediumBlue.ToArgb

        Public Function Clone() As SMMapXMLData
            ' The two integer properties are the whole state, so the memberwise copy is a full
            ' one.
            Return CType(Me.MemberwiseClone(), SMMapXMLData)
        End Function

        Public Shared Function Load(ByVal path As String) As SMMapXMLData
            Dim d As New SMMapXMLData
            ' A missing file leaves the defaults.
            If System.IO.File.Exists(path) Then
                Dim root As XElement = XDocument.Load(path).Root
                ' A missing attribute reads as Nothing, which CInt makes 0; text that is not a
                ' number makes CInt throw.
                d.HighlightedBorderColor_CTLR_CZ = CInt(root.@ControllerZoneBorder)
                d.HighlightedBorderColor_LOC_CZ = CInt(root.@LocationZoneBorder)
            End If
            Return d
        End Function

        Public Sub Save(ByVal path As String)
            ' The attribute names match the ones Load reads, so a saved file loads back to the
            ' same values.
            Dim root As New XElement("MapSettings", New XAttribute("ControllerZoneBorder", HighlightedBorderColor_CTLR_CZ),
                                     New XAttribute("LocationZoneBorder", HighlightedBorderColor_LOC_CZ))
            root.Save(path)
        End Sub
    End Class

    ''' <summary>The grid settings the map options form edits.</summary>
    Public Structure BackgroundOptions
        Public Property Gridspacing As Single
        Public Property ShowGrid As Boolean
        Public Property GridColor As Color
        Public Property Units As eMapDrawingUnits
    End Structure

    ''' <summary>Edits the background options of a map.</summary>
    Public Class frmMapOptions
        Inherits Form

        Private WithEvents m_grid As New PropertyGrid
        Private WithEvents m_ok As New Button
        ''' <summary>
        ''' A structure, so the BackgroundOptions property hands out and takes copies.
        ''' </summary>
        Private m_options As BackgroundOptions
        Public Property ClientDB As IFenlazoCentralDatabase
        Public Property XMLData As SMMapXMLData = New SMMapXMLData

        Public Property BackgroundOptions() As BackgroundOptions
            Get
                Return m_options
            End Get
            Set(ByVal value As BackgroundOptions)
                m_options = value
            End Set
        End Property

        Public Sub New()
            Me.Text = "Map Options"
            m_grid.Dock = DockStyle.Fill
            m_ok.Text = "OK"
            m_ok.Dock = DockStyle.Bottom
            ' The OK button's DialogResult closes a modally shown form with OK, and AcceptButton
            ' lets Enter do the same.
            m_ok.DialogResult = DialogResult.OK
            Me.Controls.Add(m_grid)
            Me.Controls.Add(m_ok)
            Me.AcceptButton = m_ok
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' Assigning the structure boxes a copy, so the grid edits that copy and not m_options.
            m_grid.SelectedObject = m_options
        End Sub

        Private Sub m_grid_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles m_grid.PropertyValueChanged
            ' Each edit copies the boxed structure back, so BackgroundOptions returns what the
            ' user entered.
            m_options = CType(m_grid.SelectedObject, BackgroundOptions)
        End Sub
    End Class

End Namespace
