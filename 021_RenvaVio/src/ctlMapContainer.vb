' Hosts a map surface together with its zoom, dynamic, layers, drawing, properties and status
' toolbars, sending toolbar clicks to the surface and passing surface events out again as this
' control's own events. Setting SystemReference binds the child controls to a system. Because the
' field behind it is WithEvents, the same assignment subscribes this control to the system's
' selection, refresh, save and toolbar events, so most handlers need that property set first. When
' the system reports a newly selected device, the device is kept in _systemLinkable and the
' surface switches to that device's map, reusing the surface's cache when the path is already
' there. Context menus on map objects create an SMControlZoneAccess in m_Linker; its menu events
' come back here and are turned into IMMSCommand objects raised through DoControllerMapComm or
' DoSiteMapComm.
Option Compare Text

#Region " Imports "

Imports IMSCore
Imports DraraRen.GlobalUtility
Imports Fenlazo.Surveyor.SurveyorGraphics
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.BlockDefEditor
Imports Fenlazo.Surveyor.SurveyorGraphics.LinkManager
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.MapToolbars
Imports System.Text
Imports System.ComponentModel

#End Region

''' <summary>
''' The IMMS implementation of the base map control.  Provides
''' application wide, as well as site specific view for geographic
''' maps.
''' </summary>
Public Class ctlMapContainer
    Inherits System.Windows.Forms.UserControl
    Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation

#Region "Events"

    Public Event DoSystemMapComm(ByVal sender As Object, ByVal cmd As IMSCore.CoreFramework.IMMSCommand)

    ''' <summary>
    ''' Raised only by HostSiteObjectCommand, with a Site-type IMMSCommand whose ObjectRef is the
    ''' location group object and whose PortSettings come from GetACCSitePortSettings for that same
    ''' object.
    ''' </summary>
    Public Event DoSiteMapComm(ByVal sender As Object, ByVal cmd As IMSCore.CoreFramework.IMMSCommand)

    ''' <summary>
    ''' Raised only by HostGraphicsObjectCommand, with a Controller-type IMMSCommand. By the time it
    ''' is raised, the SetControllerGlobals-to-SetDateTime and RunStation station-to-controller
    ''' rewrites have already been applied.
    ''' </summary>
    Public Event DoControllerMapComm(ByVal sender As Object, ByVal cmd As IMSCore.CoreFramework.IMMSCommand)

    ''' <summary>
    ''' Raised from MapSurface1_MapLoaded with the surface's MapPath and from OpenSMP with _mapPath.
    ''' Both pass the active site's database.
    ''' </summary>
    Public Event MapLoaded(ByVal sender As Object, ByVal mapPath As String, ByRef db As Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB)

    ''' <summary>
    ''' Raised whenever a map reference becomes the current one: after AddMapToMapSet, NewSMPMap and
    ''' LoadReferencedMap, and after RefreshDrawing or RefreshDrawingToolbar switches maps for a
    ''' selected device.
    ''' </summary>
    Public Event RefreshMapProps(ByVal sender As Object, ByVal mr As IMSCore.CoreFramework.SMMapReference)

    ''' <summary>
    ''' Raised only for a selected graphic object that carries a ClientObjectRef; see
    ''' MapSurface1_SelectionChanged.
    ''' </summary>
    Public Event SelectionChanged(ByVal sender As Object, ByVal grObj As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject)

    Public Event ToolbarEntryChanged(ByVal sender As Object, ByVal tbe As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry)

#End Region

#Region "Constants"

    ''' <summary>
    ''' File name joined to the common application data folder by CreateMapSnapShot, so every
    ''' snapshot is written to the same path.
    ''' </summary>
    Private Const MAP_SNAPSHOT_FILENAME As String = "SnapShot.bmp"

#End Region

#Region "Declarations"

    ''' <summary>
    ''' WithEvents, so assigning this field through SystemReference moves the Handles clauses for
    ''' DBSaved, MapDBActivated, MapRefresh, SaveDatabase, SelectionChanged and MapToolbarChanged to
    ''' the new system and detaches them from the old one.
    ''' </summary>
    Private WithEvents _systemReference As IMSCore.CoreFramework.IMMSSystem
    Private pUnexpectedExceptionHandler As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlMapContainer")

    ''' <summary>
    ''' Replaced each time MapSurface1_GenHostMenu builds a menu. Because the field is WithEvents,
    ''' only the most recently created SMControlZoneAccess has its menu events routed to the Handles
    ''' m_Linker methods in this class.
    ''' </summary>
    Private WithEvents m_Linker As SMControlZoneAccess
    ''' <summary>
    ''' Holds the last link dialog opened by MapSurface1_GenHostMenu. A new instance is created for
    ''' each request and shown modally.
    ''' </summary>
    Private WithEvents m_frmLinker As LinkManager.frmLinkToControlZone
    ''' <summary>
    ''' Kept in a WithEvents field rather than a local so that its ChangeToolBarVisibility event
    ''' reaches ToolbarEntrySelection while the dialog is open.
    ''' </summary>
    Private WithEvents m_frmTbars As frmConfigureToolbars
    ''' <summary>
    ''' Publishes the host's map edit mode. Its PublishMapEditMode event drives HideEditor.
    ''' Elsewhere in this class, LastPublishedEditMode decides whether drawing, block insertion and
    ''' the properties panel are allowed (SitePrimary) or refused.
    ''' </summary>
    Public WithEvents m_MapEditModeMGR As GraphicObjects.MapEditModeMGR = New GraphicObjects.MapEditModeMGR
    ''' <summary>
    ''' Created fresh each time the surface asks for the block definition editor.
    ''' </summary>
    Private WithEvents m_frmBlockDefEditor As Fenlazo.Surveyor.SurveyorGraphics.BlockDefEditor.frmBlockDefEditor

    ''' <summary>
    ''' Device last reported by the system's SelectionChanged event (see RefreshDrawingToolbar).
    ''' When the map selection is empty, the command hosts and the override menu act on this object
    ''' instead. RefreshDrawing and HandleDBClose use it to choose a map and the links to highlight.
    ''' </summary>
    Private _systemLinkable As GenericCommManager.mdlDeclarations.ISystemDevice
    ''' <summary>
    ''' Assigned only by OpenSMP. Other loads rely on MapSurface1.MapPath.
    ''' </summary>
    Private _mapPath As String

#End Region

    ''' <summary>
    ''' Setup runs in a fixed order: designer layout, then publishing the view-only edit mode,
    ''' hiding the optional panels and their shared toolbar flags, wiring child events, and laying
    ''' out the top toolbar row. The outer Try reports a failure and skips every later step, so
    ''' handlers after a failing line are never attached.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            ' Publishing SiteSecondary first starts the host in non-editing mode.
            ' DoMapCreateCommand and DefineNewBlock then refuse to edit until SitePrimary is
            ' published, and HideEditor keeps the properties panel hidden.
            m_MapEditModeMGR.PublishGlobalMapEditMode(Me, eMapHostApplicationMode.SiteSecondary)

            ' Double-buffered user painting reduces flicker when the map repaints. A failure here
            ' is ignored so that the remaining setup still runs.
            Try
                Me.SetStyle(ControlStyles.UserPaint Or _
                                ControlStyles.AllPaintingInWmPaint Or _
                                    ControlStyles.OptimizedDoubleBuffer, True)
                Me.UpdateStyles()
            Catch ex As Exception

            End Try

            ' The editing panels start hidden. Button size and heights are set now so they are
            ' already right when a toolbar entry later makes a panel visible.
            Me.CtlGraphicProperties1.Visible = False
            Me.ultraEGB_Properties.Height = 425
            Me.CtlDrawingToolbar1.Visible = False
            Me.ultraEGB_Properties.Visible = False
            Me.CtlMapLayersTbar1.Visible = False
            Me.CtlDrawingToolbar1.ButtonSize = New System.Drawing.Size(36, 36)
            Me.CtlMapZoom2.Height = 36
            Me.CtlMapDynamicTbar1.Size = New System.Drawing.Size(280, 36)

            'Default to no toolbars visible
            SMDeclarations.TOOLBARSCOLL.Item("Status Bar").IsVisible = False
            ' TOOLBARSCOLL is shared state that MapSurface1_ConfigureToolbar and the toolbars
            ' dialog read, so its visibility flags are cleared to match the hidden panels.
            SMDeclarations.TOOLBARSCOLL.Item("Graphic Properties").IsVisible = False
            SMDeclarations.TOOLBARSCOLL.Item("Drawing").IsVisible = False
            SMDeclarations.TOOLBARSCOLL.Item("Layers").IsVisible = False
            ' UltraGroupBox1 is the panel that ToolbarEntrySelection shows or hides for the
            ' Drawing entry.
            UltraGroupBox1.Visible = False

            ' These handlers are attached with AddHandler rather than Handles, and nothing in this
            ' class removes them.
            AddHandler CtlMapDynamicTbar1.EditLayers, AddressOf CtlMapDynamicTbar1_EditLayers
            AddHandler CtlMapDynamicTbar1.EditLinks, AddressOf CtlMapDynamicTbar1_EditLinks
            AddHandler CtlMapDynamicTbar1.MapOptions, AddressOf CtlMapDynamicTbar1_MapOptions
            AddHandler CtlMapDynamicTbar1.ScaleBackGround, AddressOf CtlMapDynamicTbar1_ScaleBackGround
            AddHandler CtlMapZoom2.SelectMode, AddressOf CtlMapZoom2_SelectMode
            AddHandler CtlMapDynamicTbar1.SetMapBackground, AddressOf CtlMapDynamicTbar1_SetBackGroundImage
            AddHandler CtlMapDynamicTbar1.ToggleMapBackGround, AddressOf CtlMapDynamicTbar1_ToggleMapBackGround
            AddHandler CtlMapZoom2.Zoom, AddressOf CtlMapZoom2_Zoom
            AddHandler CtlMapZoom2.ZoomExtents, AddressOf CtlMapZoom2_ZoomExtents
            AddHandler CtlMapZoom2.ZoomWindow, AddressOf CtlMapZoom2_ZoomWindow
            AddHandler CtlMapZoom2.PanMode, AddressOf CtlMapZoom2_PanMode
            AddHandler CtlMapZoom2.SaveMap, AddressOf CtlMapZoom2_SaveMap
            ' Surface events cover context menus, toolbar configuration, map load and activation,
            ' selection, the block editor and link requests; each is forwarded to the matching
            ' MapSurface1_ method below.
            AddHandler MapSurface1.GenHostMenu, AddressOf MapSurface1_GenHostMenu
            AddHandler MapSurface1.ConfigureToolbars, AddressOf MapSurface1_ConfigureToolbar
            AddHandler MapSurface1.MapLoaded, AddressOf MapSurface1_MapLoaded
            AddHandler MapSurface1.MapActivated, AddressOf MapSurface1_MapActivated
            AddHandler MapSurface1.RefreshDrawingToolbar, AddressOf MapSurface1_RefreshDrawingToolbar
            AddHandler MapSurface1.SelectionChanged, AddressOf MapSurface1_SelectionChanged
            AddHandler MapSurface1.ShowBlockDefEditor, AddressOf MapSurface1_ShowBlockDefEditor
            AddHandler MapSurface1.ShowLinkControlZoneForm, AddressOf MapSurface1_ShowLinkControlZoneForm

            ' The top row is laid out left to right with 5-pixel gaps. With the zoom bar 310 wide,
            ' the dynamic bar starts at x=315; its 175 width (which replaces the 280 set earlier)
            ' gives Right=490, so the layers bar starts at x=495.
            Me.CtlMapZoom2.Location = New Drawing.Point(0, 0)
            Me.CtlMapZoom2.Size = New Drawing.Size(310, 36)
            Me.CtlMapDynamicTbar1.Location = New Drawing.Point(Me.CtlMapZoom2.Width + 5, 0)
            Me.CtlMapDynamicTbar1.Size = New Drawing.Size(175, 36)
            Me.CtlMapLayersTbar1.Location = New Drawing.Point(Me.CtlMapDynamicTbar1.Right + 5, 0)
            Me.CtlMapLayersTbar1.Size = New Drawing.Size(334, 36)
            Me.CtlMapLayersTbar1.BackColor = Me.CtlMapDynamicTbar1.BackColor
            Me.CtlMapLayersTbar1.BorderStyle = BorderStyle.FixedSingle
            ' This second Size assignment is the one that holds, so the layers bar ends up 345
            ' wide.
            Me.CtlMapLayersTbar1.Size = New Drawing.Size(345, 36)

            ' Tooltips are set here, before any system exists, because their texts come from the
            ' string table rather than from the system.
            RemapToolTipsControls()

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#Region "System Reference"

    ''' <summary>
    ''' Setting the property clears the surface's cached sites, so SetActiveMapKey cannot pick up a
    ''' map loaded under the previous system. It also blanks the properties caption and, only for a
    ''' non-null value, rebinds the child controls through InitMapComps. Setting Nothing still
    ''' detaches the system event handlers, while the child controls keep whatever system they were
    ''' last given.
    ''' </summary>
    Public Property SystemReference() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return Me._systemReference
        End Get
        Set(ByVal value As IMSCore.CoreFramework.IMMSSystem)
            _systemReference = value

            Try
                ' The null check avoids calling Clear on a surface that has no cache yet. Any
                ' other failure is reported, and the rest of the setter still runs.
                If Me.MapSurface1.CachedSites IsNot Nothing Then
                    Me.MapSurface1.CachedSites.Clear()
                End If
            Catch ex As Exception
                pUnexpectedExceptionHandler.HandleException(ex, True)
            End Try

            Me.ultraEGB_Properties.Text = ""
            If Not (value Is Nothing) Then
                InitMapComps()
            End If
        End Set
    End Property

#End Region

#Region "Initialize Map"

#Region "Initialize Map Components"

    ''' <summary>
    ''' Hands the surface, drawing toolbar, properties panel and status panel to
    ''' MapComponentInitializer together with the system, then sets each child's ClientDB directly.
    ''' AddCreateButtons is called only after the drawing toolbar has its ClientDB, and the layers
    ''' bar is given the surface it works on.
    ''' </summary>
    Private Sub InitMapComps()
        Try
            Dim mgr As New MapComponentsInitializer.MapComponentInitializer
            Dim mapComponentList As List(Of Control) = New List(Of Control)
            mapComponentList.Add(MapSurface1)
            mapComponentList.Add(Me.CtlDrawingToolbar1)
            mapComponentList.Add(CtlGraphicProperties1)
            mapComponentList.Add(CtlMapStatusPanel1)
            mgr.InitMapComponents(_systemReference, mapComponentList)

            CtlGraphicProperties1.ClientDB = _systemReference
            Me.CtlDrawingToolbar1.ClientDB = _systemReference
            Me.CtlDrawingToolbar1.AddCreateButtons()
            Me.CtlMapLayersTbar1.ClientDB = _systemReference
            Me.CtlMapLayersTbar1.CurrentSMapSurface = Me.MapSurface1
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Wired to the dynamic toolbar's SetMapBackground event in the constructor.
    ''' </summary>
    Private Sub CtlMapDynamicTbar1_SetBackGroundImage(ByVal sender As Object)
        Try
            'generate the map background image for the active map site
            Me.MapSurface1.SetMapBackGround()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the active site's Transform by half of the SMVector offset between the given point and
    ''' the surface centre, scaled by ZoomDecimal, then repaints. Example: on an 800x600 surface the
    ''' centre is (400,300); with DX=100 and DY=-50 and a ZoomDecimal of 2, the transform moves by
    ''' (100,-50).
    ''' </summary>
    Private Sub MapPan(ByVal sender As Object, ByVal panPoint As System.Drawing.Point, ByVal surfaceSize As System.Drawing.Size)
        Dim maxDelta As Single
        Dim center As System.Drawing.Point
        Dim panVector As SMVector
        Try
            ' CInt rounds halves to the nearest even number, so a width of 801 gives a centre x of
            ' 400, and 803 gives 402.
            center = New System.Drawing.Point(CInt(surfaceSize.Width / 2), CInt(surfaceSize.Height / 2))
            panVector = New SMVector(panPoint, center)
            panVector.UpdateVector()
            maxDelta = panVector.DX
            If panVector.DX > panVector.DY Then
                maxDelta = panVector.DX
            ElseIf panVector.DX < panVector.DX Then
                maxDelta = panVector.DY
            End If
            panVector.DX *= Me.MapSurface1.ActiveSite.Database.ZoomDecimal
            panVector.DY *= Me.MapSurface1.ActiveSite.Database.ZoomDecimal
            panVector.DX *= 0.5
            panVector.DY *= 0.5
            ' The whole PointF is assigned at once, built from the old X and Y plus the scaled
            ' deltas. Invalidate then redraws the map with the new offset.
            Me.MapSurface1.ActiveSite.Database.Transform = New System.Drawing.PointF(Me.MapSurface1.ActiveSite.Database.Transform.X + panVector.DX, Me.MapSurface1.ActiveSite.Database.Transform.Y + panVector.DY)
            Me.MapSurface1.Invalidate()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CtlMapDynamicTbar1_EditLayers(ByVal sender As System.Object)
        Try
            ' L shows or hides the layers bar, as the Layers entry of the toolbars dialog does.
            Dim tbe As SMToolbarEntry = SMDeclarations.TOOLBARSCOLL.Item("Layers")
            ' IsVisible is set to the opposite of the bar's current state, so a visible bar is
            ' hidden and a hidden one is shown. ToolbarEntrySelection also signals the system.
            ' Unlike most handlers here, a failure in this one is dropped without being reported.
            tbe.IsVisible = Not Me.CtlMapLayersTbar1.Visible
            ToolbarEntrySelection(tbe)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CtlMapDynamicTbar1_EditLinks(ByVal sender As System.Object)
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Like most handlers in this control, an exception here is reported through the
    ''' unexpected exception handler.
    ''' </summary>
    Private Sub CtlMapDynamicTbar1_MapOptions(ByVal sender As System.Object)
        Try
            ' The Using block disposes the dialog on every exit path. The map XML is reloaded from
            ' file first, so the dialog starts from what is on disk. The dialog edits the result
            ' of clone, and MapXMLData is replaced only when the user presses OK.
            Using fMapOptions As New Fenlazo.Surveyor.SurveyorGraphics.SMapControls.frmMapOptions
            fMapOptions.ClientDB = SystemReference
            Me.LoadMapXML()
            'use the map related properties from the xml map as defualts when opening
            fMapOptions.XMLData = Me.MapSurface1.MapXMLData.clone

            'use background options from the database
            Dim backGroundOptions As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.BackgroundOptions
            ' Grid colour, spacing, visibility and units come from the active site's database, not
            ' from the XML.
            backGroundOptions.GridColor = Me.MapSurface1.ActiveSite.Database.GridColor
            backGroundOptions.Gridspacing = Me.MapSurface1.ActiveSite.Database.GridSpacing
            backGroundOptions.ShowGrid = Me.MapSurface1.ActiveSite.Database.ShowGrid
            backGroundOptions.Units = Me.MapSurface1.ActiveSite.Database.Units
            fMapOptions.BackgroundOptions = backGroundOptions
            ' On OK, the database takes the chosen grid and units, and the surface also takes the
            ' grid colour directly. The highlighted border colours for controller and location
            ' control zones are converted from ARGB integers into the shared SMDeclarations
            ' colours.
            If fMapOptions.ShowDialog() = DialogResult.OK Then
                'update the database
                Me.MapSurface1.ActiveSite.Database.GridSpacing = fMapOptions.BackgroundOptions.Gridspacing
                Me.MapSurface1.ActiveSite.Database.ShowGrid = fMapOptions.BackgroundOptions.ShowGrid
                Me.MapSurface1.GridColor = fMapOptions.BackgroundOptions.GridColor
                Me.MapSurface1.ActiveSite.Database.GridColor = fMapOptions.BackgroundOptions.GridColor
                Me.MapSurface1.ActiveSite.Database.Units = fMapOptions.BackgroundOptions.Units

                'update the xml
                Me.MapSurface1.MapXMLData = fMapOptions.XMLData
                SMDeclarations.COL_CZ_CTLR_HIGHLIGHTED_BORDER = Color.FromArgb(fMapOptions.XMLData.HighlightedBorderColor_CTLR_CZ)
                SMDeclarations.COL_CZ_LOCS_HIGHLIGHTED_BORDER = Color.FromArgb(fMapOptions.XMLData.HighlightedBorderColor_LOC_CZ)

                '***** Save the map here
                Me.SaveMapXML()
                ' The XML has just been written by SaveMapXML. It is read back into the surface
                ' here, before the repaint.
                Me.MapSurface1.LoadMapXMLFile(True)

                Me.MapSurface1.Invalidate()
            End If
            End Using

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the same call as ScaleMapBG, but a failure here is dropped rather than reported.
    ''' </summary>
    Private Sub CtlMapDynamicTbar1_ScaleBackGround(ByVal sender As System.Object)
        Try
            'generate a scale map background for the active map site
            Me.MapSurface1.ScaleMapBackGround()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CtlMapZoom2_SelectMode(ByVal sender As Object)
        Try
            ' Select mode is also the mode that ShowLinkControlZoneForm returns the surface to
            ' after a link.
            Me.MapSurface1.MapMode = eMapMode.SelectMode
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub CtlMapZoom2_PanMode(ByVal sender As Object)
        Try
            ' Switches the surface's MapMode to PanMode.
            Me.MapSurface1.MapMode = eMapMode.PanMode
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub CtlMapZoom2_SaveMap(ByVal sender As Object)
        Try
            ' Saves through the SaveToFile overload that takes no path. SaveMap and SaveDB make
            ' the same call.
            Me.MapSurface1.SaveToFile(False)
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub CtlMapZoom2_Zoom(ByVal sender As Object, ByVal isNegative As Boolean)
        Try
            ' isNegative selects ZoomNegative, otherwise ZoomPositive. Invalidate follows either
            ' branch so the new scale is drawn.
            If isNegative Then
                Me.MapSurface1.ZoomNegative()
            Else
                Me.MapSurface1.ZoomPositive()
            End If

            Me.MapSurface1.Invalidate()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub CtlMapZoom2_ZoomExtents(ByVal sender As Object)
        Try
            ' Uses the surface's ZoomExtentsNew; HandleDBClose calls the same method after a
            ' database is activated.
            Me.MapSurface1.ZoomExtentsNew()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub CtlMapZoom2_ZoomWindow(ByVal sender As Object)
        Try
            ' Puts the surface in ZoomWindow mode rather than zooming at once.
            Me.MapSurface1.MapMode = eMapMode.ZoomWindow
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#Region "Edit Group Site Xml Map"

    ''' <summary>
    ''' Called before reading MapXMLData, as in CtlDrawingToolbar MapOptions, and after each map
    ''' load in MapSurface1_MapLoaded. Errors are reported and not passed to the caller.
    ''' </summary>
    Private Sub LoadMapXML()
        Try
            Me.MapSurface1.LoadMapXMLFile(True)
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Public so the host can write the map XML as well. Failures are reported, not thrown.
    ''' </summary>
    Public Sub SaveMapXML()
        Try
            Me.MapSurface1.SaveMapXMLFile()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Dispatches a context-menu request from the surface. When the selection a is not empty, its
    ''' first object decides the target. The menu cases build a new SMControlZoneAccess, let the
    ''' system fill its menu and pop the menu at the cursor. The Link cases instead open
    ''' frmLinkToControlZone on the whole current selection set. When a is empty and a system is
    ''' set, only the zone main group menu and the override menu for _systemLinkable can appear.
    ''' </summary>
    Private Sub MapSurface1_GenHostMenu(ByVal a As SMSelection, ByVal type As eGraphicsHostMenuType)

        Try
            Dim onePrimitive As SMGraphicObject
            Dim objType As eGraphicsLinkObjectType

            ' Item(0) is the first selected object, whereas SelectionChanged and the command hosts
            ' use the last one.
            If a.Count > 0 Then
                onePrimitive = a.Item(0)
                objType = SMDeclarations.GetLinkableObjectType(onePrimitive)

                Select Case type
                    Case eGraphicsHostMenuType.ControlZoneLinkManager
                        ' The menu cases differ only in the link object type given to
                        ' SMControlZoneAccess. Assigning m_Linker redirects the Handles m_Linker
                        ' methods, so clicks on this menu reach ControllerOnOFF, RunProgram and
                        ' the other handlers below.
                        Me.m_Linker = New SMControlZoneAccess(onePrimitive, eGraphicsLinkObjectType.LinkableEntityCollection)
                        Me.m_Linker.ClientDB = Me._systemReference

                        Me._systemReference.GenerateMapMenu(Me.m_Linker)

                        ' Cursor.Position is in screen coordinates; PointToClient converts it
                        ' because Show(control, point) positions the menu relative to that
                        ' control.
                        Dim screenPosition As System.Drawing.Point = Windows.Forms.Cursor.Position
                        Dim clientToSurface As System.Drawing.Point
                        clientToSurface = New System.Drawing.Point(Me.MapSurface1.PointToClient(screenPosition).X, Me.MapSurface1.PointToClient(screenPosition).Y)
                        Me.m_Linker.Menu.Show(Me.MapSurface1, clientToSurface)

                    Case eGraphicsHostMenuType.LinkCollectionMenu_Location
                        Me.m_Linker = New SMControlZoneAccess(onePrimitive, eGraphicsLinkObjectType.LinkableDeviceLocationObjectCollection)
                        Me.m_Linker.ClientDB = Me._systemReference

                        Me._systemReference.GenerateMapMenu(Me.m_Linker)

                        Dim screenPosition As System.Drawing.Point = Windows.Forms.Cursor.Position
                        Dim clientToSurface As System.Drawing.Point
                        clientToSurface = New System.Drawing.Point(Me.MapSurface1.PointToClient(screenPosition).X, Me.MapSurface1.PointToClient(screenPosition).Y)
                        Me.m_Linker.Menu.Show(Me.MapSurface1, clientToSurface)

                    Case eGraphicsHostMenuType.ControlZoneMenu_Program
                        ' Program menus use the link type worked out from the clicked object
                        ' itself rather than a fixed type.
                        Me.m_Linker = New SMControlZoneAccess(onePrimitive, objType)
                        Me.m_Linker.ClientDB = Me._systemReference

                        Me._systemReference.GenerateMapMenu(Me.m_Linker)

                        Dim screenPosition As System.Drawing.Point = Windows.Forms.Cursor.Position
                        Dim clientToSurface As System.Drawing.Point
                        clientToSurface = New System.Drawing.Point(Me.MapSurface1.PointToClient(screenPosition).X, Me.MapSurface1.PointToClient(screenPosition).Y)
                        Me.m_Linker.Menu.Show(Me.MapSurface1, clientToSurface)
                    Case eGraphicsHostMenuType.ControlZoneMenu_Site
                        Me.m_Linker = New SMControlZoneAccess(onePrimitive, eGraphicsLinkObjectType.LinkableLocations)
                        Me.m_Linker.ClientDB = Me._systemReference

                        Me._systemReference.GenerateMapMenu(Me.m_Linker)

                        Dim screenPosition As System.Drawing.Point = Windows.Forms.Cursor.Position
                        Dim clientToSurface As System.Drawing.Point
                        clientToSurface = New System.Drawing.Point(Me.MapSurface1.PointToClient(screenPosition).X, Me.MapSurface1.PointToClient(screenPosition).Y)
                        Me.m_Linker.Menu.Show(Me.MapSurface1, clientToSurface)
                    Case eGraphicsHostMenuType.ControlZoneMenu_Controller
                        Me.m_Linker = New SMControlZoneAccess(onePrimitive, eGraphicsLinkObjectType.LinkableControllerEntity)
                        Me.m_Linker.ClientDB = Me._systemReference

                        Me._systemReference.GenerateMapMenu(Me.m_Linker)

                        Dim screenPosition As System.Drawing.Point = Windows.Forms.Cursor.Position
                        Dim clientToSurface As System.Drawing.Point
                        clientToSurface = New System.Drawing.Point(Me.MapSurface1.PointToClient(screenPosition).X, Me.MapSurface1.PointToClient(screenPosition).Y)
                        Me.m_Linker.Menu.Show(Me.MapSurface1, clientToSurface)
                    Case eGraphicsHostMenuType.ControlZoneMenu_SiteGroup
                        Me.m_Linker = New SMControlZoneAccess(onePrimitive, eGraphicsLinkObjectType.LinkableSiteGroup)
                        Me.m_Linker.ClientDB = Me._systemReference

                        Me._systemReference.GenerateMapMenu(Me.m_Linker)

                        Dim screenPosition As System.Drawing.Point = Windows.Forms.Cursor.Position
                        Dim clientToSurface As System.Drawing.Point
                        clientToSurface = New System.Drawing.Point(Me.MapSurface1.PointToClient(screenPosition).X, Me.MapSurface1.PointToClient(screenPosition).Y)
                        Me.m_Linker.Menu.Show(Me.MapSurface1, clientToSurface)

                    Case eGraphicsHostMenuType.LinkControlZone
                        ' LinkControlZone, LinkLocation and LinkProgram ignore the clicked object
                        ' and pass the whole current selection set to the link dialog, shown
                        ' modally with this control as owner.
                        Me.m_frmLinker = New LinkManager.frmLinkToControlZone(Me._systemReference, Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet)
                        Me.m_frmLinker.ShowDialog(Me)
                    Case eGraphicsHostMenuType.LinkLocation
                        Me.m_frmLinker = New LinkManager.frmLinkToControlZone(Me._systemReference, Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet)
                        Me.m_frmLinker.ShowDialog(Me)
                    Case eGraphicsHostMenuType.LinkProgram
                        Me.m_frmLinker = New LinkManager.frmLinkToControlZone(Me._systemReference, Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet)
                        Me.m_frmLinker.ShowDialog(Me)
                    Case eGraphicsHostMenuType.LinkMapObjectOrEntity, eGraphicsHostMenuType.LinkSite, eGraphicsHostMenuType.LinkController
                        ' The three case labels share one branch. Each build is the same dialog,
                        ' centred on the screen rather than on its owner.
                        If type = eGraphicsHostMenuType.LinkMapObjectOrEntity Then
                            Me.m_frmLinker = New LinkManager.frmLinkToControlZone(Me._systemReference, Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet)
                            Me.m_frmLinker.StartPosition = FormStartPosition.CenterScreen
                            Me.m_frmLinker.ShowDialog(Me)
                            'handled in the form method directly
                        ElseIf type = eGraphicsHostMenuType.LinkSite Then
                            Me.m_frmLinker = New LinkManager.frmLinkToControlZone(Me._systemReference, Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet)
                            Me.m_frmLinker.StartPosition = FormStartPosition.CenterScreen
                            Me.m_frmLinker.ShowDialog(Me)
                        ElseIf type = eGraphicsHostMenuType.LinkController Then
                            Me.m_frmLinker = New LinkManager.frmLinkToControlZone(Me._systemReference, Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet)
                            Me.m_frmLinker.StartPosition = FormStartPosition.CenterScreen
                            Me.m_frmLinker.ShowDialog(Me)
                        End If

                    Case Else
                        'just let fall through which basically consumes the click
                        Return

                End Select
            Else
                'don't do anything at this level with the linkable object
                'leave to downstream handlers
                If (Not Me._systemReference Is Nothing) Then
                    ' The zone main group has no graphic object, so the linker is built with
                    ' Nothing and fills its own menu through GenerateAccessMenu instead of going
                    ' through the system.
                    If type = eGraphicsHostMenuType.ControlZoneMenu_ZoneMainGroup Then
                        Me.m_Linker = New SMControlZoneAccess(Nothing, eGraphicsLinkObjectType.LinkableZoneMainGroup)
                        Me.m_Linker.ClientDB = Me._systemReference

                        Me.m_Linker.GenerateAccessMenu()

                        Dim screenPosition As System.Drawing.Point = Windows.Forms.Cursor.Position
                        Dim clientToSurface As System.Drawing.Point
                        clientToSurface = New System.Drawing.Point(Me.MapSurface1.PointToClient(screenPosition).X, Me.MapSurface1.PointToClient(screenPosition).Y)
                        Me.m_Linker.Menu.Show(Me.MapSurface1, clientToSurface)
                    ElseIf type = eGraphicsHostMenuType.ControlZoneMenu_OverrideObject Then
                        ' The override menu targets the device selected elsewhere in the
                        ' application. A controller object gets a controller-entity linker and a
                        ' location group object gets a location-group linker; any other device
                        ' type, or no device, shows no menu.
                        If (Not Me._systemLinkable Is Nothing) Then
                            If TypeOf Me._systemLinkable Is Tools.ILinkableControllerObject Then
                                Me.m_Linker = New SMControlZoneAccess(Nothing, eGraphicsLinkObjectType.LinkableControllerEntity)
                                Me.m_Linker.ClientDB = Me._systemReference

                                Me._systemReference.GenerateMapMenuOverride(Me.m_Linker, Me._systemLinkable)

                                Dim screenPosition As System.Drawing.Point = Windows.Forms.Cursor.Position
                                Dim clientToSurface As System.Drawing.Point
                                clientToSurface = New System.Drawing.Point(Me.MapSurface1.PointToClient(screenPosition).X, Me.MapSurface1.PointToClient(screenPosition).Y)
                                Me.m_Linker.Menu.Show(Me.MapSurface1, clientToSurface)

                            ElseIf TypeOf Me._systemLinkable Is Tools.ILinkableLocationGroupObject Then
                                Me.m_Linker = New SMControlZoneAccess(Nothing, eGraphicsLinkObjectType.LinkableLocationGroup)
                                Me.m_Linker.ClientDB = Me._systemReference

                                Me._systemReference.GenerateMapMenuOverride(Me.m_Linker, Me._systemLinkable)

                                Dim screenPosition As System.Drawing.Point = Windows.Forms.Cursor.Position
                                Dim clientToSurface As System.Drawing.Point
                                clientToSurface = New System.Drawing.Point(Me.MapSurface1.PointToClient(screenPosition).X, Me.MapSurface1.PointToClient(screenPosition).Y)
                                Me.m_Linker.Menu.Show(Me.MapSurface1, clientToSurface)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub MapSurface1_ConfigureToolbar()
        Try
            ' The actual visibility of each panel is copied into TOOLBARSCOLL before the dialog
            ' opens, so its choices reflect the screen even after changes made elsewhere. The
            ' Status Bar entry is read from UltraGroupBox1.
            SMDeclarations.TOOLBARSCOLL.Item("Status Bar").IsVisible = Me.UltraGroupBox1.Visible
            SMDeclarations.TOOLBARSCOLL.Item("Graphic Properties").IsVisible = Me.ultraEGB_Properties.Visible
            SMDeclarations.TOOLBARSCOLL.Item("Drawing").IsVisible = Me.CtlDrawingToolbar1.Visible
            SMDeclarations.TOOLBARSCOLL.Item("Layers").IsVisible = Me.CtlMapLayersTbar1.Visible
            ' The dialog receives the last published edit mode, the shared toolbar collection and
            ' the system. While it is modal, its visibility changes arrive at
            ' ToolbarEntrySelection through the m_frmTbars field.
            Me.m_frmTbars = New frmConfigureToolbars(MapEditModeMGR.LastPublishedEditMode, SMDeclarations.TOOLBARSCOLL, Me.SystemReference)

            Me.m_frmTbars.StartPosition = FormStartPosition.CenterParent
            Me.m_frmTbars.ShowDialog()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The status panel is pointed at the newly active database and the surface is re-linked to the
    ''' system's objects. The map XML is loaded next, and only after that are listeners notified
    ''' through MapLoaded and the system through SignalMapDBActivated.
    ''' </summary>
    Private Sub MapSurface1_MapLoaded(ByVal sender As Object, ByVal filePath As String)
        Try
            Me.CtlMapStatusPanel1.GraphicsDB = Me.MapSurface1.ActiveSite.Database
            Me.MapSurface1.UpdateHostObjectRefs(Me._systemReference)
            Me.LoadMapXML()

            RaiseEvent MapLoaded(Me, Me.MapSurface1.MapPath, Me.MapSurface1.ActiveSite.Database)
            Me.SystemReference.SignalMapDBActivated(Me.MapSurface1.ActiveSite.Database)

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub MapSurface1_RefreshDrawingToolbar(ByVal blockDef As SMBasicBlockDefinition)
        Try
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub MapSurface1_SelectionChanged(ByVal sender As Object, ByVal e As SMapControls.SelectionChangedEventArgs)
        Dim selectedIndex As Integer
        Try
            ' An empty selection clears the status panel and its selection combos, and raises
            ' nothing.
            If Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Count = 0 Then
                Me.CtlMapStatusPanel1.SetPropsAndLinkStatus(Nothing)
                Me.CtlMapStatusPanel1.ClearSelectionCombos()
                Return
            End If
            selectedIndex = Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Count - 1
            If selectedIndex < 0 Then
                Return
            End If
            ' The last object in the selection set (Count - 1) is treated as the current one.
            ' Example: with three objects selected, Item(2) feeds the status panel.
            Me.CtlMapStatusPanel1.SetPropsAndLinkStatus(Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Item(selectedIndex))
            ' Objects without a ClientObjectRef still update the status panel but are not reported
            ' through SelectionChanged.
            If Not Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Item(selectedIndex).ClientObjectRef Is Nothing Then
                RaiseEvent SelectionChanged(Me, Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Item(selectedIndex))
            End If
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub MapSurface1_ShowBlockDefEditor(ByVal sender As Object)
        Try
            ' The editor is built before the selection checks, so with an empty or non-block
            ' selection it is created but never shown.
            Me.m_frmBlockDefEditor = New Fenlazo.Surveyor.SurveyorGraphics.BlockDefEditor.frmBlockDefEditor(Me.MapSurface1.ActiveSite, Me.SystemReference)
            Dim blockRef As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBlockReference
            If Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Count = 0 Then
                Return
            Else
                ' Only a last-selected SMBlockReference opens the editor, which is set up for that
                ' single reference and shown modally.
                If TypeOf Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Item(Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Count - 1) Is _
                                            GraphicObjects.SMBlockReference Then
                    Me.m_frmBlockDefEditor.InitForSingleBlockRef(Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Item(Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Count - 1))

                    blockRef = CType(Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Item(Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Count - 1), GraphicObjects.SMBlockReference)
                    Me.m_frmBlockDefEditor.ShowDialog()
                    ' After a modified edit, every block reference in model space with the same
                    ' block name is resized to the definition's new LastBounds. String.Compare
                    ' here is case-sensitive, because Option Compare Text does not affect it.
                    If Me.m_frmBlockDefEditor.Modified AndAlso Not blockRef Is Nothing Then
                        'update all displayed blocks
                        Dim rfBould As System.Drawing.RectangleF = blockRef.BlockDef.LastBounds
                        Dim factor, hFactor, wFactor As Single
                        Dim mapObject As GraphicObjects.SMGraphicObject
                        For Each mapObject In Me.MapSurface1.ActiveSite.Database.ModelSpaceObjects.Values
                            If TypeOf mapObject Is GraphicObjects.SMBlockReference Then
                                If String.Compare(CType(mapObject, GraphicObjects.SMBlockReference).BlockDef.BlockName, blockRef.BlockDef.BlockName) = 0 Then
                                    ' Only references whose size differs from the bounds are
                                    ' changed. The larger of the width and height ratios is
                                    ' applied to both sides. Example: bounds 10x20 and an object
                                    ' 30x40 give wFactor 3 and hFactor 2, so the object becomes
                                    ' 30x60 at its old X and Y. Single division by a zero bound
                                    ' yields infinity or NaN rather than an exception.
                                    If mapObject.Rectangle.Size <> rfBould.Size Then
                                        wFactor = mapObject.Rectangle.Width / rfBould.Width
                                        hFactor = mapObject.Rectangle.Height / rfBould.Height
                                        factor = 1.0F
                                        If wFactor = hFactor Then
                                            factor = wFactor
                                        ElseIf wFactor > hFactor Then
                                            factor = wFactor
                                        Else
                                            factor = hFactor
                                        End If
                                        mapObject.Rectangle = New System.Drawing.RectangleF(mapObject.Rectangle.X, mapObject.Rectangle.Y, rfBould.Width * factor, rfBould.Height * factor)

                                        ' The Last rectangle, rotation and position are set to the
                                        ' new state so they agree with the resized rectangle.
                                        mapObject.LastRectangle = mapObject.Rectangle
                                        mapObject.LastRotation = mapObject.Rotation
                                        mapObject.LastPosition = mapObject.Rectangle.Location

                                    End If
                                End If
                            End If
                        Next

                    End If

                End If

            End If
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub MapSurface1_ShowLinkControlZoneForm(ByVal selectedObjects As SMSelection)

        Dim dlg As LinkManager.frmLinkMapObjectOrEntity
        Dim selObject As GraphicObjects.SMGraphicObject
        Dim selType As eGraphicsLinkObjectType
        Try
            ' An empty selection returns at once, leaving the map mode and status unchanged.
            If selectedObjects.Count < 1 Then
                Return
            End If
            ' The object to link is the first item, but the link type comes from the last item.
            ' With a single object selected, they are the same object.
            selObject = selectedObjects.Item(0)
            selType = SMDeclarations.GetLinkableObjectType(selectedObjects.Item(selectedObjects.Count - 1))
            Dim obj As Tools.ILinkableClientObject
            obj = SystemReference.GetSelectedLinkable
            If Not obj Is Nothing Then
                ' When the system itself is the selected linkable, no direct link is made and the
                ' dialog below is used.
                If TypeOf obj Is ControllerEmulation.IETSystem Then

                ElseIf TypeOf obj Is ControllerEmulation.IETSite Then
                    Select Case selType
                        ' A site accepts location groups and sub groups directly. After linking,
                        ' the surface goes back to select mode and Ready and is redrawn, and the
                        ' dialog is skipped.
                        Case eGraphicsLinkObjectType.LinkableLocationGroup, eGraphicsLinkObjectType.LinkableSubGroup
                            Dim objs As New List(Of Tools.ILinkableGraphicObject)
                            objs.Add(selObject)
                            SMDeclarations.LinkGraphicObjectsToDB(obj, objs)
                            Me.MapSurface1.MapMode = eMapMode.SelectMode
                            Me.MapSurface1.MapStatus = eMapStatus.Ready
                            Me.MapSurface1.Refresh()
                            Return
                    End Select
                ElseIf TypeOf obj Is ControllerEmulation.IETController Then
                    Select Case selType
                        ' A controller accepts device-to-site links and controller entities
                        ' directly.
                        Case eGraphicsLinkObjectType.LinkDeviceToSite, eGraphicsLinkObjectType.LinkableControllerEntity
                            Dim objs As New List(Of Tools.ILinkableGraphicObject)
                            objs.Add(selObject)
                            SMDeclarations.LinkGraphicObjectsToDB(obj, objs)
                            Me.MapSurface1.MapMode = eMapMode.SelectMode
                            Me.MapSurface1.MapStatus = eMapStatus.Ready
                            Me.MapSurface1.Refresh()
                            Return
                        Case eGraphicsLinkObjectType.LinkableLocationGroup, eGraphicsLinkObjectType.LinkableSubGroup
                            Dim objs As New List(Of Tools.ILinkableGraphicObject)
                            objs.Add(selObject)
                            ' Location groups chosen while a controller is selected are linked to
                            ' that controller's Site. The assignment is a cast to ControllerBase,
                            ' which throws into the outer catch if obj is not one.
                            Dim abjContr As IMSCore.CoreFramework.ControllerBase = obj
                            SMDeclarations.LinkGraphicObjectsToDB(abjContr.Site, objs)
                            Me.MapSurface1.MapMode = eMapMode.SelectMode
                            Me.MapSurface1.MapStatus = eMapStatus.Ready
                            Me.MapSurface1.Refresh()
                            Return
                    End Select
                End If
            End If
            ' Every other combination goes to frmLinkMapObjectOrEntity, which decides through
            ' IsOKToShow whether to appear at all. In either case the surface is put back into
            ' select mode and Ready, but it is not refreshed here.
            dlg = New LinkManager.frmLinkMapObjectOrEntity(Me._systemReference, selectedObjects, selType)
            dlg.StartPosition = FormStartPosition.CenterParent
            If dlg.IsOKToShow() = True Then
                dlg.ShowDialog()
            End If

            Me.MapSurface1.MapMode = eMapMode.SelectMode
            Me.MapSurface1.MapStatus = eMapStatus.Ready

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a Controller-type IMMSCommand for cmd and raises DoControllerMapComm. The target is
    ''' the ClientObjectRef of the last selected graphic object. When nothing is selected, the
    ''' target is _systemLinkable, but only if it is a controller object. The selection path also
    ''' requires a system whose CentralType is Central_Type; the fallback path does not check
    ''' CentralType.
    ''' </summary>
    Private Sub HostGraphicsObjectCommand(ByVal cmd As IMSCore.IMMSEnums.IMMSMenuCommand_e, ByVal cmdTxt As String)

        Try
            Dim selectedIndex As Integer = Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Count - 1
            If selectedIndex < 0 Then
                If Not Me._systemLinkable Is Nothing Then
                    If TypeOf Me._systemLinkable Is Tools.ILinkableControllerObject Then

                        Dim retCommand As New IMSCore.CoreFramework.IMMSCommand _
                                 (IMSCore.IMMSEnums.IMMSCommandType_e.Controller, cmd, cmdTxt)
                        retCommand.ObjectRef = Me._systemLinkable

                        If Not Me._systemLinkable Is Nothing Then
                            ' SetControllerGlobals is kept only for an ACCController; any other
                            ' controller is sent SetDateTime instead.
                            If retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetControllerGlobals Then

                                If TypeOf Me._systemLinkable Is IMSCore.CoreFramework.ACCController Then
                                    retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetControllerGlobals
                                    cmd = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetControllerGlobals
                                Else
                                    retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetDateTime
                                    cmd = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetDateTime
                                End If

                            ElseIf retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.ControllerETRain Then

                            ElseIf retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.RunStation Then

                            End If

                        End If

                        ' Port settings are looked up from the same device the command targets.
                        retCommand.PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(Me._systemLinkable)

                        RaiseEvent DoControllerMapComm(Me, retCommand)

                    End If
                End If

                Return
            Else
                Dim onePrimitive As GraphicObjects.SMGraphicObject = Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Item(selectedIndex)

                Dim objType As eGraphicsLinkObjectType = SMDeclarations.GetLinkableObjectType(onePrimitive)

                If Not Me._systemReference Is Nothing Then
                    ' Objects without a ClientObjectRef, or a system of another central type,
                    ' produce no command.
                    If Me._systemReference.CentralType = eFenlazoCentralTypes.Central_Type Then
                        If (Not onePrimitive.ClientObjectRef Is Nothing) Then

                            Dim retCommand As New IMSCore.CoreFramework.IMMSCommand(IMSCore.IMMSEnums. _
                              IMMSCommandType_e.Controller, cmd, cmdTxt)
                            retCommand.ObjectRef = onePrimitive.ClientObjectRef

                            If Not onePrimitive.ClientObjectRef Is Nothing Then
                                ' Same SetControllerGlobals rule as the fallback path, applied to
                                ' the clicked object.
                                If retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetControllerGlobals Then
                                    If TypeOf onePrimitive.ClientObjectRef Is IMSCore.CoreFramework.ACCController Then
                                        retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetControllerGlobals
                                        cmd = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetControllerGlobals

                                    Else

                                        retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetDateTime
                                        cmd = IMSCore.IMMSEnums.IMMSMenuCommand_e.SetDateTime
                                    End If
                                ElseIf retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.ControllerETRain Then

                                ElseIf retCommand.Command = IMSCore.IMMSEnums.IMMSMenuCommand_e.RunStation Then
                                    ' For RunStation, a controller target is sent unchanged with
                                    ' no Tag. Any other target is treated as a Station: it goes
                                    ' into Tag, and its Controller becomes ObjectRef. A target
                                    ' that is neither makes the cast throw, so the event is not
                                    ' raised.
                                    If TypeOf retCommand.ObjectRef Is Tools.ILinkableControllerObject Then
                                        'if in a controller then no site
                                        retCommand.Tag = Nothing
                                    Else
                                        'if not in a controller assume station
                                        retCommand.Tag = CType(onePrimitive.ClientObjectRef, IMSCore.CoreFramework.Station)
                                        retCommand.ObjectRef = CType(onePrimitive.ClientObjectRef, IMSCore.CoreFramework.Station).Controller
                                    End If
                                End If
                            End If
                            ' Port settings come from the clicked object, which for a station is
                            ' the station itself and not the controller now held in ObjectRef.
                            retCommand.PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(onePrimitive.ClientObjectRef)

                            RaiseEvent DoControllerMapComm(Me, retCommand)

                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub ControllerOnOFF(ByVal radioSelection As String) Handles m_Linker.ControllerOnOFF
        ' From here on, each m_Linker menu event maps to one command code and label.
        ' Controller-level items go through HostGraphicsObjectCommand; the LG items go through
        ' HostSiteObjectCommand. The radioSelection argument is not passed on.
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.ControllerEntityEditor, "Controller On/Off")

    End Sub

    Private Sub LGSetSiteOnOff(ByVal radioSelection As String) Handles m_Linker.LGSetSiteOnOff
        ' Site on/off is a site-level command, so it is sent through DoSiteMapComm.
        HostSiteObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SiteOnOff, "Site On/Off")

    End Sub

    Private Sub RunProgram(ByVal a As Object) Handles m_Linker.RunProgram
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.RunProgram, "Run Program")
    End Sub

    Private Sub ManualStart(ByVal radioSelection As String) Handles m_Linker.ManualStart
        ' ManualStart and StartSelectedStations both send RunStation, so both go through the
        ' station-to-controller rewrite in HostGraphicsObjectCommand.
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.RunStation, "Run Station")
    End Sub

    Private Sub CommCheck(ByVal radioSelection As String) Handles m_Linker.CommCheck
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.CommCheck, "Comm Check")
    End Sub

    Private Sub SetDateTime(ByVal radioSelection As String) Handles m_Linker.SetDateTime
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SetDateTime, "Set Date/Time")
    End Sub

    Private Sub PauseIrrigation(ByVal radioSelection As String) Handles m_Linker.PauseIrrigation
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.PauseIrrigation, "Pause Irrigation")
    End Sub

    Private Sub CancelPauseIrrigation(ByVal radioSelection As String) Handles m_Linker.CancelPauseIrrigation
        ' The cancel-pause menu item sends ResumeIrrigation.
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.ResumeIrrigation, "Resume Irrigation")
    End Sub

    Private Sub StopIrrigation(ByVal radioSelection As String) Handles m_Linker.StopIrrigation
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.StopIrrigation, "Stop Irrigation")
    End Sub

    Private Sub ContSeasonAdjust(ByVal radioSelection As String) Handles m_Linker.ContSeasonAdjust
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.ContSeasonAdjust, "Controller Season Adjust")
    End Sub

    Private Sub SetOffDays(ByVal radioSelection As String) Handles m_Linker.SetOffDays
        ' Off-days menu items map to the controller-specific ControllerOffDays and
        ' CancelControllerOffDays codes.
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.ControllerOffDays, "Set Off Days")
    End Sub

    Private Sub CancelOffDays(ByVal radioSelection As String) Handles m_Linker.CancelOffDays
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.CancelControllerOffDays, "Cancel Off Days")
    End Sub

    Private Sub StartSelectedStations() Handles m_Linker.StartSelectedStations
        HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.RunStation, "Run Station")
    End Sub

    Private Sub LGSetDateTime(ByVal radioSelection As String) Handles m_Linker.LGSetDateTime
        ' The LG handlers use the site variants of the command codes, such as SetSiteDateTime and
        ' SiteSeasonAdjust.
        HostSiteObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SetSiteDateTime, "Set Site Date/Time")
    End Sub

    Private Sub LGSeasonAdjust(ByVal radioSelection As String) Handles m_Linker.LGSeasonAdjust
        HostSiteObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SiteSeasonAdjust, "Set Site Season Adjust")
    End Sub

    Private Sub LGCommCheck(ByVal radioSelection As String) Handles m_Linker.LGCommCheck
        HostSiteObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SiteCommCheck, "Site Comm Check")
    End Sub

    Private Sub LGSetSiteOffDays(ByVal radioSelection As String) Handles m_Linker.LGSetSiteOffDays
        HostSiteObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SiteOffDays, "Set Site Off Days")
    End Sub

    Private Sub LGCancelSiteOffDays(ByVal radioSelection As String) Handles m_Linker.LGCancelSiteOffDays
        HostSiteObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.CancelSiteOffDays, "Cancel Site Off Days")
    End Sub

    Private Sub LGStopIrrigation(ByVal radioSelection As String) Handles m_Linker.LGStopIrrigation
        HostSiteObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SiteStopIrrigation, "Site Stop Irrigation")
    End Sub

    Private Sub GenerateAccessMenu(ByVal a As Object) Handles m_Linker.GenerateAccesMenus
        Try
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The site counterpart of HostGraphicsObjectCommand: it builds a Site-type command and raises
    ''' DoSiteMapComm. When nothing is selected, _systemLinkable is used only if it is a location
    ''' group object. With a selection, the last object must be a location group or sub group, the
    ''' system must be Central_Type, and the object must have a ClientObjectRef; otherwise nothing
    ''' is sent.
    ''' </summary>
    Private Sub HostSiteObjectCommand(ByVal cmd As IMSCore.IMMSEnums.IMMSMenuCommand_e, ByVal cmdTxt As String, Optional ByVal value As Object = Nothing)

        Try
            Dim selectedIndex As Integer = Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Count - 1
            If selectedIndex < 0 Then
                If Not Me._systemLinkable Is Nothing Then
                    If TypeOf Me._systemLinkable Is Tools.ILinkableLocationGroupObject Then
                        Dim retCommand As New IMSCore.CoreFramework.IMMSCommand _
                                                (IMSCore.IMMSEnums.IMMSCommandType_e.Site, cmd, cmdTxt)

                        retCommand.ObjectRef = Me._systemLinkable
                        retCommand.PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(Me._systemLinkable)
                        RaiseEvent DoSiteMapComm(Me, retCommand)
                    End If
                End If

                Return
            Else
                Dim onePrimitive As GraphicObjects.SMGraphicObject = Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Item(selectedIndex)
                Dim objType As eGraphicsLinkObjectType = SMDeclarations.GetLinkableObjectType(onePrimitive)

                ' Location groups and sub groups are the only graphic types that produce site
                ' commands.
                If objType = eGraphicsLinkObjectType.LinkableLocationGroup Or objType = eGraphicsLinkObjectType.LinkableSubGroup Then
                    If Not Me._systemReference Is Nothing Then
                        If Me._systemReference.CentralType = eFenlazoCentralTypes.Central_Type Then
                            If Not onePrimitive.ClientObjectRef Is Nothing Then

                                Dim retCommand As New IMSCore.CoreFramework.IMMSCommand _
                                    (IMSCore.IMMSEnums.IMMSCommandType_e.Site, cmd, cmdTxt)

                                retCommand.ObjectRef = onePrimitive.ClientObjectRef

                                retCommand.PortSettings = IMSCore.IMMSTools.GetACCSitePortSettings(onePrimitive.ClientObjectRef)

                                RaiseEvent DoSiteMapComm(Me, retCommand)

                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Drawing creation runs only while SitePrimary is published. Otherwise a translated
    ''' information message is shown and nothing is created. CStr throws into the catch if command
    ''' cannot be converted to text.
    ''' </summary>
    Private Sub DoMapCreateCommand(ByVal command As Object) Handles CtlDrawingToolbar1.CreateCommand
        Try
            If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.SitePrimary Then
                Me.MapSurface1.CreateCommand(CStr(command))
                Return
            End If
            MessageBox.Show(SystemReference.TranslateMapItem("MPCT_ULTOED_142"), SystemReference.TranslateMapItem("MPCT_UNLOCK_141"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Places a named block from the active site's library and makes it the only selection, then
    ''' sets the surface status to InsertBlockDefinition. Outside SitePrimary, the same translated
    ''' message as DoMapCreateCommand is shown instead.
    ''' </summary>
    Private Sub DefineNewBlock(ByVal blockName As String) Handles CtlDrawingToolbar1.InsertMapObject
        Try

            If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.SitePrimary Then
                Dim blockDef As SMBasicBlockDefinition
                Dim blockBounds As Drawing.SizeF
                ' Any operation already in progress on the surface is reset before the new
                ' insertion starts.
                MapSurface1.ResetInprogress()

                blockDef = MapSurface1.ActiveSite.Database.BlockLibrary.Blocks(blockName)
                ' When Blocks yields Nothing for the name, nothing is inserted and the surface
                ' status is left unchanged.
                If Not blockDef Is Nothing Then
                    blockBounds = MapSurface1.ActiveSite.Database.BlockLibrary.GetBlockSize(blockDef.BlockName)

                    ' The insertion point is the raw Cursor.Position, and the width and height are
                    ' the library's stored block size.
                    Me.MapSurface1.InsertedMapObject = MapSurface1.ActiveSite.Database.InsertBlock(blockName, _
                                     New Drawing.PointF(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y), _
                                             blockBounds.Width, blockBounds.Height)
                    MapSurface1.ActiveSite.Database.CurrentSelectionSet.clear()
                    MapSurface1.ActiveSite.Database.CurrentSelectionSet.Add(Me.MapSurface1.InsertedMapObject)
                    MapSurface1.MapStatus = eMapStatus.InsertBlockDefinition

                End If

            Else
                MessageBox.Show(SystemReference.TranslateMapItem("MPCT_ULTOED_142"), SystemReference.TranslateMapItem("MPCT_UNLOCK_141"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub OnMapEditModeChanged(ByVal mode As eMapHostApplicationMode)
        Try
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the map configuration dialog modally, centred on its parent, for the current system.
    ''' </summary>
    Private Sub ConfigMaps(ByVal a As Object)

        Try
            Dim maps As New frmConfigureMaps()
            maps.StartPosition = FormStartPosition.CenterParent
            maps.SystemReference = SystemReference
            maps.ShowDialog()

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same call as the toolbar's ScaleBackGround handler, but this one reports failures.
    ''' </summary>
    Private Sub ScaleMapBG()
        Try
            'generate a scale map background for the active map site
            Me.MapSurface1.ScaleMapBackGround()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same call as CtlMapDynamicTbar1_SetBackGroundImage.
    ''' </summary>
    Private Sub SetMapBG()
        Try
            'generate the map background image for the active map site
            Me.MapSurface1.SetMapBackGround()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the toolbar MapOptions flow but does not reload the XML first or set the grid colour
    ''' on the surface itself, leaves the highlighted border colours unchanged and does not reload
    ''' the XML after saving. Here the repaint comes before the save.
    ''' </summary>
    Private Sub MapOptions()
        Try
            Dim fMapOptions As New Fenlazo.Surveyor.SurveyorGraphics.SMapControls.frmMapOptions
            fMapOptions.ClientDB = SystemReference

            'use the map related properties from the xml map as defualts when opening
            fMapOptions.XMLData = Me.MapSurface1.MapXMLData.clone

            'use background options from the database
            Dim backGroundOptions As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.BackgroundOptions
            backGroundOptions.GridColor = Me.MapSurface1.ActiveSite.Database.GridColor
            backGroundOptions.Gridspacing = Me.MapSurface1.ActiveSite.Database.GridSpacing
            backGroundOptions.ShowGrid = Me.MapSurface1.ActiveSite.Database.ShowGrid
            backGroundOptions.Units = Me.MapSurface1.ActiveSite.Database.Units
            fMapOptions.BackgroundOptions = backGroundOptions

            If fMapOptions.ShowDialog() = DialogResult.OK Then
                'update the database
                Me.MapSurface1.ActiveSite.Database.GridSpacing = fMapOptions.BackgroundOptions.Gridspacing
                Me.MapSurface1.ActiveSite.Database.ShowGrid = fMapOptions.BackgroundOptions.ShowGrid
                Me.MapSurface1.ActiveSite.Database.GridColor = fMapOptions.BackgroundOptions.GridColor
                Me.MapSurface1.ActiveSite.Database.Units = fMapOptions.BackgroundOptions.Units

                'update the xml
                Me.MapSurface1.MapXMLData = fMapOptions.XMLData

                Me.MapSurface1.Invalidate()
                '*****Save the map here
                Me.SaveMapXML()
            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Takes a bitmap of the map from the surface and saves it under the common application data
    ''' folder, replacing any earlier file at that path. When the surface returns Nothing, no file
    ''' is written.
    ''' </summary>
    Private Sub CreateMapSnapShot()
        Try
            Dim snapShot As System.Drawing.Bitmap
            snapShot = Me.MapSurface1.GetMapSnapShot
            If Not snapShot Is Nothing Then

                snapShot.Save(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath _
                    & "\" & MAP_SNAPSHOT_FILENAME)
            End If
            snapShot = Nothing

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Flips the active site's background visibility and repaints; it is the same logic as
    ''' CtlMapDynamicTbar1_ToggleMapBackGround.
    ''' </summary>
    Private Sub ToggleBG(ByVal a As Object)
        Try

            'toggle the display of map background in the active map site
            Me.MapSurface1.ActiveSite.Database.BackGroundInfo.IsVisible = Not Me.MapSurface1.ActiveSite.Database.BackGroundInfo.IsVisible
            Me.MapSurface1.Invalidate()

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CreateNewOpenLayer(ByVal layerName As String, ByVal layerObject As Object, ByVal layTag As eGraphicsLinkObjectType)

        Try
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub OpenSMP()
        Try
            Dim browse As New OpenFileDialog
            ' The dialog starts in Data\Maps\<active database> under the common data folder, with
            ' .smp as the default filter. RestoreDirectory returns the process's current directory
            ' to its previous value after the dialog closes.
            browse.InitialDirectory = GenericCommManager.mdlApplicationFeatures. _
                    ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & _
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase
            browse.Filter = "smp files (*.smp)|*.smp|All files (*.*)|*.*"
            browse.FilterIndex = 1
            browse.RestoreDirectory = True

            ' A cancelled dialog returns Cancel, which passes this test. The empty FileName check
            ' below is what stops a cancelled open.
            If browse.ShowDialog <> DialogResult.None Then
                If Len(browse.FileName) > 0 Then
                    If IO.File.Exists(browse.FileName) Then
                        MapSurface1.LoadFromFile(browse.FileName)
                        ' The path is recorded only after the load call returns. MapLoaded is then
                        ' raised with it and the active site's database.
                        Me._mapPath = browse.FileName
                        RaiseEvent MapLoaded(Me, Me._mapPath, Me.MapSurface1.ActiveSite.Database)
                    End If
                End If
            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds &lt;common data&gt;\Data\Maps\&lt;active database&gt;\&lt;name&gt;.smp from the
    ''' new-map dialog and passes it to NewSMPMap. Example: database Main and name North give
    ''' ...\Data\Maps\Main\North.smp. desg starts as Submap and is replaced by the dialog's
    ''' designation whenever its parameters are initialized.
    ''' </summary>
    Private Sub NewSMP()
        Try
            Dim desg As Tools.MapDesignation
            desg = Tools.MapDesignation.Submap
            Dim newPath As String
            'new map form

            Dim frmNew As New frmNewMap
            frmNew.StartPosition = FormStartPosition.CenterParent
            frmNew.SystemReference = Me.SystemReference
            If frmNew.ShowDialog = DialogResult.OK Then
                If frmNew.NewMapParams.Initialized Then
                    desg = frmNew.NewMapParams.MapDesignation
                    newPath = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & _
                    "\Data\Maps\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & _
                    "\" & frmNew.NewMapParams.Name & ".smp"

                    NewSMPMap(newPath, desg)

                End If
            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick an .smp file from the active database's map folder and makes it the
    ''' current map. If the system already has a File map reference with that path (compared
    ''' ignoring case), the map is simply loaded. Otherwise a new Submap File reference is
    ''' registered and loaded. Either way RefreshMapProps receives the reference.
    ''' </summary>
    Public Sub AddMapToMapSet()

        Try
            Dim selectFile As frmSelectFile
            selectFile = New frmSelectFile()
            selectFile.DirectoryPath = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & _
                "\Data\Maps\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase

            selectFile.FileFilter = "*.smp"
            If selectFile.ShowDialog = DialogResult.OK Then
                If Len(selectFile.SelectedFile) > 0 Then
                    Dim currPath As String = selectFile.DirectoryPath & "\" & selectFile.SelectedFile
                    Dim currRef As CoreFramework.SMMapReference = Nothing
                    Dim cr As CoreFramework.SMMapReference
                    For Each cr In SystemReference.Maps
                        If cr.MapType = Tools.MapType.File Then
                            If String.Compare(cr.MapURI, currPath, True) = 0 Then
                                currRef = cr
                                Exit For
                            End If
                        End If
                    Next

                    If Not currRef Is Nothing Then
                        MapSurface1.LoadFromFile(currPath)
                    Else
                        currRef = New CoreFramework.SMMapReference()
                        currRef.ParentSystem = SystemReference
                        ' The ID is read before the counter is increased. Example: with NextID at
                        ' 7, this map gets 7 and the counter is left at 8.
                        currRef.MapID = SystemReference.NextID(IMSCore.IMMSEnums.TableType.tblMap)
                        SystemReference.NextID(IMSCore.IMMSEnums.TableType.tblMap) += 1
                        currRef.MapDesignation = Tools.MapDesignation.Submap
                        currRef.MapType = Tools.MapType.File
                        currRef.MapServerSource = Tools.MapServerSource.None
                        currRef.MapURI = currPath
                        SystemReference.Maps.Add(currRef)
                        ' Marks the system's data for insert so that the new map reference is
                        ' saved with it.
                        SystemReference.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Insert

                        MapSurface1.LoadFromFile(currRef.MapURI)
                    End If

                    RaiseEvent RefreshMapProps(Me, currRef)

                End If

            End If
            selectFile.Dispose()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RemoveMapFromSet()
        Try
            If Not Me.SystemReference.SelectedObject Is Nothing Then
                If TypeOf Me.SystemReference.SelectedObject Is CoreFramework.IMMSSystem Then

                ElseIf TypeOf Me.SystemReference.SelectedObject Is CoreFramework.SiteBase Then

                Else
                    Dim cont As CoreFramework.ControllerBase
                    cont = TryCast(Me.SystemReference.SelectedObject, CoreFramework.ControllerBase)

                End If
            End If
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "SMP Methods"

    ''' <summary>
    ''' Registers a new File map reference for mapURI with the next tblMap ID and the given
    ''' designation. It then creates a 1024x768 map on the surface, saves it to mapURI and loads it
    ''' back from there before raising RefreshMapProps. The reference is added before the file is
    ''' written, so a failure later in this method leaves the reference in Maps.
    ''' </summary>
    Public Sub NewSMPMap(ByVal mapURI As String, ByVal mapDes As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapDesignation)

        Dim mapRef As CoreFramework.SMMapReference
        Dim eUNittype As Tools.eMapDrawingUnits

        Try

            mapRef = New CoreFramework.SMMapReference()
            mapRef.ParentSystem = SystemReference
            mapRef.MapID = SystemReference.NextID(IMSCore.IMMSEnums.TableType.tblMap)
            SystemReference.NextID(IMSCore.IMMSEnums.TableType.tblMap) += 1
            mapRef.MapDesignation = mapDes
            mapRef.MapType = Tools.MapType.File
            mapRef.MapServerSource = Tools.MapServerSource.None
            mapRef.MapURI = mapURI
            SystemReference.Maps.Add(mapRef)
            SystemReference.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Insert

            Try
                ' Drawing units follow the system's flow unit: Gallons and Liters give Feet, while
                ' CubicMeters and every other unit give Inches. If reading WaterFlowUnit throws,
                ' eUNittype keeps its default value and creation goes on.
                Select Case SystemReference.WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.Gallons, ControllerEmulation.FlowUnit_e.Liters
                        eUNittype = Tools.eMapDrawingUnits.Feet
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        eUNittype = Tools.eMapDrawingUnits.Inches
                    Case Else
                        eUNittype = Tools.eMapDrawingUnits.Inches
                End Select
            Catch ex As Exception

            End Try

            ' The size is fixed at 1024x768, in the drawing units picked above.
            MapSurface1.CreateNewMap(mapURI, New Drawing.SizeF(1024, 768), eUNittype)
            MapSurface1.SaveToFile(mapURI, False)
            MapSurface1.LoadFromFile(mapURI)
            RaiseEvent RefreshMapProps(Me, mapRef)

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Proposes &lt;common data&gt;\Data\Maps\&lt;db&gt;\&lt;db&gt;.smp, or if that exists tries
    ''' &lt;db&gt;1.smp, &lt;db&gt;2.smp and so on, returning the first name with no file. Example:
    ''' with Main.smp and Main1.smp present, Main2.smp comes back. Nothing reserves the name between
    ''' this check and a later create. On an exception the function reports it and returns Nothing.
    ''' </summary>
    Private Function SuggestUniqueSMP() As String

        Try

            Dim endPath As String
            Dim count As Integer
            endPath = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & _
                    "\Data\Maps\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & _
                    "\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & ".smp"
            If Not IO.File.Exists(endPath) Then
                Return endPath
            Else
                count = 1
                While (True)
                    endPath = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & _
                   "\Data\Maps\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & _
                   "\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & count & ".smp"
                    If Not IO.File.Exists(endPath) Then
                        Return endPath
                    End If

                    count += 1
                End While
            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same unit rule as NewSMPMap, and creates and saves the map. It neither registers a
    ''' map reference nor loads the file afterwards.
    ''' </summary>
    Private Sub CreateAndSaveNewMap(ByVal newMapPath As String)
        Dim eUNittype As Tools.eMapDrawingUnits
        Try
            Try
                Select Case SystemReference.WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.Gallons, ControllerEmulation.FlowUnit_e.Liters
                        eUNittype = Tools.eMapDrawingUnits.Feet
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        eUNittype = Tools.eMapDrawingUnits.Inches
                    Case Else
                        eUNittype = Tools.eMapDrawingUnits.Inches
                End Select
            Catch ex As Exception

            End Try

            Me.MapSurface1.CreateNewMap(newMapPath, New Drawing.SizeF(1024, 768), eUNittype)
            Me.MapSurface1.SaveToFile(newMapPath, False)
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Public entry point that loads the given map file into the surface. Load failures are
    ''' reported, not thrown.
    ''' </summary>
    Public Sub LoadRootSMP(ByVal mapPathIn As String)
        Try
            Me.MapSurface1.LoadFromFile(mapPathIn)
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other creation paths, this one reports a failure to read WaterFlowUnit, in which
    ''' case eUNittype keeps its default. Each step has its own Try, so a failed directory creation
    ''' is reported and map creation is still attempted. The map is created on the surface but not
    ''' saved.
    ''' </summary>
    Public Sub CreateNewMap(ByVal newMapPath As String)
        Dim eUNittype As Tools.eMapDrawingUnits
        Dim dirInfo As IO.DirectoryInfo
        Try

            Try
                Select Case SystemReference.WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.Gallons, ControllerEmulation.FlowUnit_e.Liters
                        eUNittype = Tools.eMapDrawingUnits.Feet
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        eUNittype = Tools.eMapDrawingUnits.Inches
                    Case Else
                        eUNittype = Tools.eMapDrawingUnits.Inches
                End Select
            Catch ex As Exception
                pUnexpectedExceptionHandler.HandleException(ex, True)
            End Try
            'cannot create a map if the directory to put it into does not exist
            Try
                ' For a root path GetDirectoryName returns Nothing, and the DirectoryInfo
                ' constructor then throws into this inner catch.
                Dim newDirectory As String = IO.Path.GetDirectoryName(newMapPath)
                dirInfo = New IO.DirectoryInfo(newDirectory)
                If Not dirInfo.Exists Then
                    dirInfo.Create()
                End If
            Catch ex As Exception
                pUnexpectedExceptionHandler.HandleException(ex, True)
            End Try
            Me.MapSurface1.CreateNewMap(newMapPath, New Drawing.SizeF(1024, 768), eUNittype)

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'this save method is for the base smp for the system or sites
    'controllers have their own smp implementations
    Public Sub SaveMap()
        Try
            Me.MapSurface1.SaveToFile(False)

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "UNUSED METHODS"

    Private Sub SetGlobals(ByVal a As String) Handles m_Linker.SetControllerGlobals

        Try
            ' SetControllerGlobals is sent unchanged only to an ACCController; any other
            ' controller gets SetDateTime in HostGraphicsObjectCommand.
            HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SetControllerGlobals, "Set Controller Globals")
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub LGRainOff(ByVal radioSelection As String) Handles m_Linker.LGSetRainOffDays

        Try
            ' Site rain-off goes through the site path, so it needs a location group target.
            HostSiteObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SiteRainOff, "Site Rain Off")
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ControllerRainOff(ByVal radioSelection As String) Handles m_Linker.ControllerRainOff

        Try
            ' Controller rain-off goes through the controller path and takes none of the command
            ' rewrites there.
            HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.ControllerRainOff, "Controller Rain Off")
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    Private WithEvents _frmy As frmConfigureMaps

    ''' <summary>
    ''' Applies one entry's IsVisible to its panel and then signals the system. The properties panel
    ''' can be shown only in SitePrimary mode but can always be hidden. Drawing toggles
    ''' UltraGroupBox1, and Layers toggles the layers bar. Map, Status and Zoom entries change
    ''' nothing here but are still signalled. With no system set, the visibility is applied and the
    ''' signal line throws into the catch.
    ''' </summary>
    Private Sub ToolbarEntrySelection(ByVal sEntry As SMToolbarEntry) Handles m_frmTbars.ChangeToolBarVisibility
        Try
            Select Case sEntry.ToolbarType
                Case SMDeclarations.eToolbarTypes.Map
                Case SMDeclarations.eToolbarTypes.Prop
                    If sEntry.IsVisible Then
                        If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.SitePrimary Then
                            Me.CtlGraphicProperties1.Visible = sEntry.IsVisible
                            Me.ultraEGB_Properties.Visible = sEntry.IsVisible
                        End If
                    Else
                        Me.CtlGraphicProperties1.Visible = sEntry.IsVisible
                        Me.ultraEGB_Properties.Visible = sEntry.IsVisible
                    End If
                Case SMDeclarations.eToolbarTypes.Status
                Case SMDeclarations.eToolbarTypes.Zoom
                Case SMDeclarations.eToolbarTypes.Drawing
                    Me.UltraGroupBox1.Visible = sEntry.IsVisible
                Case SMDeclarations.eToolbarTypes.Layers
                    Me.CtlMapLayersTbar1.Visible = sEntry.IsVisible
            End Select

            Me._systemReference.SignalMapToolbarChanged(sEntry)
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleLinkTagChange()
        Dim contDict As Hashtable
        Dim onSite As CoreFramework.SiteBase
        Dim onController As CoreFramework.ControllerBase
        Try

            If Me.InvokeRequired Then
                ' Called from another thread, the method re-enters itself on the control's UI
                ' thread through Invoke, which waits for it to finish.
                Me.Invoke(New ParameterlessDelegate(AddressOf HandleLinkTagChange))
            Else
                'save the system level map, all site level maps
                'and all controller level maps
                contDict = New Hashtable
                'add the system map
                contDict.Add(SystemReference.GetMapRef().MapURI, SystemReference.MapReference)
                ' The system map path is added to contDict first, so a site or controller that
                ' shares it is not saved a second time. contDict keys use the Hashtable's default
                ' comparison, so paths that differ only in letter case count as different.
                Me.MapSurface1.SaveToFile(SystemReference.GetMapRef().MapURI, False)
                'now get all the site refs
                For Each onSite In SystemReference.SystemSites
                    'get the maps for the site

                    If Not contDict.ContainsKey(onSite.GetMapRef().MapURI) Then
                        ' Each site's map path is saved once, then each of its controllers' map
                        ' paths, skipping any path already in contDict.
                        contDict.Add(onSite.GetMapRef().MapURI, onSite.GetMapRef)
                        Me.MapSurface1.SaveToFile(onSite.GetMapRef().MapURI, False)
                    End If

                    'get the maps for all the controllers in the site

                    For Each onController In onSite.SiteControllers
                        If Not contDict.ContainsKey(onController.GetMapRef.MapURI) Then
                            contDict.Add(onController.GetMapRef.MapURI, onController.GetMapRef)
                            Me.MapSurface1.SaveToFile(onController.GetMapRef.MapURI, False)
                        End If
                    Next
                Next
                contDict.Clear()
            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs whenever the system reports DBSaved, so every map path the system lists is saved
    ''' through the surface.
    ''' </summary>
    Private Sub HandleLinkTagChange(ByVal sender As Object) Handles _systemReference.DBSaved
        Try
            HandleLinkTagChange()

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the system's MapDBActivated event. The view always ends zoomed to extents. When the
    ''' selected device is a linkable client object, the surface's highlighted object is cleared and
    ''' the running timer stopped. If the object has graphic references, they become the linked
    ''' list, the last of them becomes the only selection, and SetExpireTimer starts the timer
    ''' again.
    ''' </summary>
    Private Sub HandleDBClose(ByVal sender As Object, ByVal newDB As Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB) Handles _systemReference.MapDBActivated
        Try
            If _systemLinkable Is Nothing Then
                Me.MapSurface1.ZoomExtentsNew()
            Else
                Dim obj As GenericCommManager.mdlDeclarations.ISystemDevice
                obj = _systemLinkable
                If TypeOf obj Is Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableClientObject Then
                    Me.MapSurface1.m_HighlightedObject = Nothing
                    Me.MapSurface1.m_linkedGraphicsObjects.Clear()
                    Me.MapSurface1.StopTimer()
                    If CType(obj, Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableClientObject).GraphicObjectRefs.Count > 0 Then
                        Me.MapSurface1.m_linkedGraphicsObjects.AddRange(CType(obj, Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableClientObject).GraphicObjectRefs.Items)
                        Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.clear()
                        Me.MapSurface1.ActiveSite.Database.CurrentSelectionSet.Add(CType(obj, Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableClientObject).GraphicObjectRefs.LastObject)
                        Me.MapSurface1.SetExpireTimer()
                    End If
                    Me.MapSurface1.ZoomExtentsNew()
                Else
                    Me.MapSurface1.ZoomExtentsNew()
                End If
            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'if graphic service is not enabled then we do nothing here
    Private Sub RefreshDrawing(ByVal a As Object) Handles _systemReference.MapRefresh
        ' Handles the system's MapRefresh event by switching the surface to the map of the device
        ' in _systemLinkable. Nothing happens when graphics are disabled or no device is selected.
        ' In SiteSecondary mode it runs only while the communication manager is idle, and unsaved
        ' edits are not written. In other modes a dirty surface is saved first. A map path already
        ' in CachedSites is activated from the cache; otherwise it is loaded from file.
        Dim newActDev As String
        Try
            'kill the event of ny graphics are not enabled
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled = False Then
                Return
            End If

            If _systemLinkable Is Nothing Then
                Return
            End If

            If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.SiteSecondary Then
                If Not Me.SystemReference.ComMGR.IsCommunicating Then

                    'let the observers in the base assembly know there is a refresh  coming
                    If (Not Me._systemLinkable Is Nothing) Then
                        If TypeOf Me._systemLinkable Is IMSCore.CoreFramework.IMapReference Then
                            newActDev = CType(Me._systemLinkable, IMSCore.CoreFramework.IMapReference).GetMapURI
                            If Len(newActDev) > 0 Then
                                ' The comparison ignores case, so C:\Maps\A.smp and c:\maps\a.smp
                                ' count as the current map. On this branch a load failure is
                                ' reported and RefreshMapProps is still raised.
                                If String.Compare(newActDev, Me.MapSurface1.MapPath, True) <> 0 Then
                                    Try
                                        If MapSurface1.CachedSites.ContainsKey(newActDev) Then
                                            MapSurface1.SetActiveMapKey(newActDev)
                                        Else
                                            MapSurface1.LoadFromFile(CType(Me._systemLinkable, IMSCore.CoreFramework.IMapReference).GetMapURI)
                                        End If

                                    Catch ex As Exception
                                        pUnexpectedExceptionHandler.HandleException(ex, True)
                                    End Try
                                Else
                                    'the selected map may have to be brought into memory, even if the name is the same
                                    If MapSurface1.CachedSites.ContainsKey(newActDev) Then
                                        MapSurface1.SetActiveMapKey(newActDev)
                                    Else
                                        MapSurface1.LoadFromFile(CType(Me._systemLinkable, IMSCore.CoreFramework.IMapReference).GetMapURI)
                                    End If
                                End If
                            End If
                        End If
                        ' This line also runs when the device is not an IMapReference. In that
                        ' case the CType throws and the handler reports the error instead of
                        ' raising the event.
                        RaiseEvent RefreshMapProps(Me, CType(Me._systemLinkable, IMSCore.CoreFramework.IMapReference).GetMapRef)
                    End If

                End If
            Else

                'let the observers in the base assembly know there is a refresh  coming
                If (Not Me._systemLinkable Is Nothing) Then
                    If TypeOf Me._systemLinkable Is IMSCore.CoreFramework.IMapReference Then
                        ' Outside SiteSecondary, pending edits are saved before another map
                        ' replaces the current one on the surface.
                        If Me.MapSurface1.IsDirty Then
                            Me.MapSurface1.SaveToFile(False)
                        End If

                        newActDev = CType(Me._systemLinkable, IMSCore.CoreFramework.IMapReference).GetMapURI
                        If Len(newActDev) > 0 Then
                            If String.Compare(newActDev, Me.MapSurface1.MapPath, True) <> 0 Then
                                Try
                                    If MapSurface1.CachedSites.ContainsKey(newActDev) Then
                                        MapSurface1.SetActiveMapKey(newActDev)
                                    Else
                                        MapSurface1.LoadFromFile(CType(Me._systemLinkable, IMSCore.CoreFramework.IMapReference).GetMapURI)
                                    End If

                                Catch ex As Exception
                                    pUnexpectedExceptionHandler.HandleException(ex, True)
                                End Try
                            Else
                                'the selected map may have to be brought into memory, even if the name is the same
                                If MapSurface1.CachedSites.ContainsKey(newActDev) Then
                                    MapSurface1.SetActiveMapKey(newActDev)
                                Else
                                    MapSurface1.LoadFromFile(CType(Me._systemLinkable, IMSCore.CoreFramework.IMapReference).GetMapURI)
                                End If
                            End If
                        End If
                    End If
                    RaiseEvent RefreshMapProps(Me, CType(Me._systemLinkable, IMSCore.CoreFramework.IMapReference).GetMapRef)
                End If

            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The system's SaveDatabase event also saves the surface's current map.
    ''' </summary>
    Private Sub SaveDB(ByVal a As Object) Handles _systemReference.SaveDatabase
        Try
            Me.MapSurface1.SaveToFile(False)
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the system's SelectionChanged event. The device is stored in _systemLinkable before
    ''' any mode check, so the command fallbacks and the override menu see the latest device even
    ''' when no map switch follows. With graphics disabled, the early return leaves the previous
    ''' device in place. The map switching matches RefreshDrawing, except that RefreshMapProps is
    ''' raised only for IMapReference devices.
    ''' </summary>
    Private Sub RefreshDrawingToolbar(ByVal a As GenericCommManager.mdlDeclarations.ISystemDevice) Handles _systemReference.SelectionChanged
        Dim newActDev As String
        Try
            'kill the event of ny graphics are not enabled
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled = False Then
                Return
            End If

            _systemLinkable = a

            If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.SiteSecondary Then
                ' In SiteSecondary mode, the map does not change while the communication manager
                ' reports that it is communicating.
                If Not Me.SystemReference.ComMGR.IsCommunicating Then

                    'let the observers in the base assembly know there is a refresh  coming
                    If (Not a Is Nothing) Then
                        If TypeOf a Is IMSCore.CoreFramework.IMapReference Then
                            newActDev = CType(a, IMSCore.CoreFramework.IMapReference).GetMapURI
                            If Len(newActDev) > 0 Then
                                If String.Compare(newActDev, Me.MapSurface1.MapPath, True) <> 0 Then
                                    Try
                                        If MapSurface1.CachedSites.ContainsKey(newActDev) Then
                                            MapSurface1.SetActiveMapKey(newActDev)
                                        Else
                                            MapSurface1.LoadFromFile(CType(a, IMSCore.CoreFramework.IMapReference).GetMapURI)
                                        End If

                                    Catch ex As Exception
                                        pUnexpectedExceptionHandler.HandleException(ex, True)
                                    End Try
                                Else
                                    'the selected map may have to be brought into memory, even if the name is the same
                                    If MapSurface1.CachedSites.ContainsKey(newActDev) Then
                                        MapSurface1.SetActiveMapKey(newActDev)
                                    Else
                                        MapSurface1.LoadFromFile(CType(a, IMSCore.CoreFramework.IMapReference).GetMapURI)
                                    End If
                                End If
                            End If
                            RaiseEvent RefreshMapProps(Me, CType(a, IMSCore.CoreFramework.IMapReference).GetMapRef)
                        End If
                    End If

                End If
            Else

                'let the observers in the base assembly know there is a refresh  coming
                If (Not a Is Nothing) Then
                    If TypeOf a Is IMSCore.CoreFramework.IMapReference Then
                        ' As in RefreshDrawing, a dirty map is saved before switching when not in
                        ' SiteSecondary mode.
                        If Me.MapSurface1.IsDirty Then
                            Me.MapSurface1.SaveToFile(False)
                        End If

                        newActDev = CType(a, IMSCore.CoreFramework.IMapReference).GetMapURI
                        If Len(newActDev) > 0 Then
                            If String.Compare(newActDev, Me.MapSurface1.MapPath, True) <> 0 Then
                                Try
                                    If MapSurface1.CachedSites.ContainsKey(newActDev) Then
                                        MapSurface1.SetActiveMapKey(newActDev)
                                    Else
                                        MapSurface1.LoadFromFile(CType(a, IMSCore.CoreFramework.IMapReference).GetMapURI)
                                    End If

                                Catch ex As Exception
                                    pUnexpectedExceptionHandler.HandleException(ex, True)
                                End Try
                            Else
                                'the selected map may have to be brought into memory, even if the name is the same
                                If MapSurface1.CachedSites.ContainsKey(newActDev) Then
                                    MapSurface1.SetActiveMapKey(newActDev)
                                Else
                                    MapSurface1.LoadFromFile(CType(a, IMSCore.CoreFramework.IMapReference).GetMapURI)
                                End If
                            End If
                        End If
                        RaiseEvent RefreshMapProps(Me, CType(a, IMSCore.CoreFramework.IMapReference).GetMapRef)
                    End If
                End If

            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a toolbar change reported by the system's MapToolbarChanged event, using the same
    ''' per-type rules as ToolbarEntrySelection. It does not signal the system again.
    ''' </summary>
    Private Sub CtlMapToolBar2_ResetToolbar(ByVal sender As Object, ByVal tbe As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry) Handles _systemReference.MapToolbarChanged
        Try
            Select Case tbe.ToolbarType
                Case SMDeclarations.eToolbarTypes.Map
                Case SMDeclarations.eToolbarTypes.Prop
                    If tbe.IsVisible Then
                        If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.SitePrimary Then
                            Me.CtlGraphicProperties1.Visible = tbe.IsVisible
                            Me.ultraEGB_Properties.Visible = tbe.IsVisible
                        End If
                    Else
                        Me.CtlGraphicProperties1.Visible = tbe.IsVisible
                        Me.ultraEGB_Properties.Visible = tbe.IsVisible
                    End If

                Case SMDeclarations.eToolbarTypes.Status
                Case SMDeclarations.eToolbarTypes.Zoom
                Case SMDeclarations.eToolbarTypes.Drawing
                    Me.UltraGroupBox1.Visible = tbe.IsVisible
                Case SMDeclarations.eToolbarTypes.Layers
                    Me.CtlMapLayersTbar1.Visible = tbe.IsVisible
            End Select

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HideEditor(ByVal a As eMapHostApplicationMode) Handles m_MapEditModeMGR.PublishMapEditMode
        Try
            ' Publishing SiteSecondary hides the properties group box, while CtlGraphicProperties1
            ' keeps its own visibility. Publishing SitePrimary does not show the box again.
            If a = eMapHostApplicationMode.SiteSecondary Then
                If Me.ultraEGB_Properties.Visible = True Then
                    Me.ultraEGB_Properties.Visible = False
                End If
            End If

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the child controls to the newly active site. The status panel gets the database; the
    ''' properties and layers bars get the surface, and the properties panel shares the layers bar's
    ''' combo. The layer list is reloaded and the block buttons are rebuilt for the site, and
    ''' finally the system is signalled with the database.
    ''' </summary>
    Private Sub MapSurface1_MapActivated(ByVal sender As Object, ByVal eSite As String)
        Try
            Me.CtlMapStatusPanel1.GraphicsDB = Me.MapSurface1.ActiveSite.Database
            Me.CtlGraphicProperties1.CurrentSMapSurface = Me.MapSurface1
            Me.CtlGraphicProperties1.cboLayers = Me.CtlMapLayersTbar1.cboLayers
            Me.CtlMapLayersTbar1.CurrentSMapSurface = Me.MapSurface1
            Me.MapSurface1.UpdateHostObjectRefs(_systemReference)
            Me.CtlMapLayersTbar1.LoadComboLayers()
            ' The drawing toolbar gets ClientDB here if InitMapComps has not given it one.
            If Me.CtlDrawingToolbar1.ClientDB Is Nothing Then
                Me.CtlDrawingToolbar1.ClientDB = Me.SystemReference
            End If
            Me.CtlDrawingToolbar1.UpdateBlocksToolbar(Me.MapSurface1.ActiveSite)
            Me._systemReference.SignalMapDBActivated(Me.MapSurface1.ActiveSite.Database)

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RemapToolTipsControls()
        Try
            ' One ToolTip instance serves every button, with texts taken from the string table.
            ' The zoom-in and zoom-out buttons share the same key.
            Dim mapToolTips As New System.Windows.Forms.ToolTip()
            mapToolTips.SetToolTip(Me.CtlMapDynamicTbar1.btnMapOptions, GenericCommManager.I18n.GetStringMap("TBARS_MAPOPTS_15"))
            mapToolTips.SetToolTip(Me.CtlMapDynamicTbar1.btnScaleBackground, GenericCommManager.I18n.GetStringMap("TBARS_SCABGIMG_14"))
            mapToolTips.SetToolTip(Me.CtlMapDynamicTbar1.btnSetBackground, GenericCommManager.I18n.GetStringMap("TBARS_SETBGIMG_12"))
            mapToolTips.SetToolTip(Me.CtlMapDynamicTbar1.btnToggleBackground, GenericCommManager.I18n.GetStringMap("TBARS_TGLBGIMG_11"))

            mapToolTips.SetToolTip(Me.CtlMapLayersTbar1.btnAddLayer, GenericCommManager.I18n.GetStringMap("SMGP_ADDLAY_122"))
            mapToolTips.SetToolTip(Me.CtlMapLayersTbar1.btnDeleteLayer, GenericCommManager.I18n.GetStringMap("SMAP_DELETE_175"))
            mapToolTips.SetToolTip(Me.CtlMapLayersTbar1.btnLayerState, GenericCommManager.I18n.GetStringMap("TBARS_TGLLAY_7"))
            mapToolTips.SetToolTip(Me.CtlMapLayersTbar1.btnRenameLayer, GenericCommManager.I18n.GetStringMap("SMAP_RENAME_174"))
            mapToolTips.SetToolTip(Me.CtlMapLayersTbar1.cboLayers, GenericCommManager.I18n.GetStringMap("TBARS_ACTLAY_6"))

            mapToolTips.SetToolTip(Me.CtlMapZoom2.btnPan, GenericCommManager.I18n.GetStringMap("TBARS_PAN_3"))
            mapToolTips.SetToolTip(Me.CtlMapZoom2.btnSelect, GenericCommManager.I18n.GetStringMap("TBARS_SELOBJS_4"))
            mapToolTips.SetToolTip(Me.CtlMapZoom2.btnSelectByFilter, GenericCommManager.I18n.GetStringMap("TBARS_SELFILT_5"))
            mapToolTips.SetToolTip(Me.CtlMapZoom2.btnSave, GenericCommManager.I18n.GetStringMap("SMGP_SAVEAS_110"))
            mapToolTips.SetToolTip(Me.CtlMapZoom2.btnToggleEditMode, GenericCommManager.I18n.GetStringMap("TBARS_CHEDMODE_10"))
            mapToolTips.SetToolTip(Me.CtlMapZoom2.btnZoomExtents, GenericCommManager.I18n.GetStringMap("TBARS_ZMEXT_2"))
            mapToolTips.SetToolTip(Me.CtlMapZoom2.btnZoomOut, GenericCommManager.I18n.GetStringMap("SMGP_ZMTOPT_111"))
            mapToolTips.SetToolTip(Me.CtlMapZoom2.btnZoomIn, GenericCommManager.I18n.GetStringMap("SMGP_ZMTOPT_111"))
            mapToolTips.SetToolTip(Me.CtlMapZoom2.btnZoomWindow, GenericCommManager.I18n.GetStringMap("SMGP_ZMWIN_113"))
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Implements IMapTranslation by passing the key to the system. With no system set, the key
    ''' itself is returned unchanged.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation.TranslateMapItem
        If Not SystemReference Is Nothing Then
            Return SystemReference.TranslateMapItem(key)
        End If
        Return key
    End Function

    Private Sub hitETReort(ByVal a As String) Handles m_Linker.ControllerGetETRain

        Try

            ' ControllerETRain goes through the empty branch in HostGraphicsObjectCommand and is
            ' sent unchanged.
            HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.ControllerETRain, "Controller ET/Rain")

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the ET reports form modally at 1024x768. The linked object is passed through the
    ''' form's Tag.
    ''' </summary>
    Private Sub ShowETReports(ByVal a As Tools.ILinkableClientObject) Handles m_Linker.ShowETReports
        Dim getetFrm As frmETReports
        Try
            getetFrm = New frmETReports
            getetFrm.StartPosition = FormStartPosition.CenterParent
            getetFrm.Tag = a
            getetFrm.Size = New Size(1024, 768)
            getetFrm.ShowDialog()

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub ShowFlowTotals(ByVal a As Tools.ILinkableClientObject) Handles m_Linker.ControllerFlowTotals

        Try

            ' Flow totals are requested as a controller command rather than shown locally.
            HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.ControllerFlowTotals, "Controller Flow Totals")

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the file named by the reference and then raises RefreshMapProps with it. A Nothing
    ''' reference throws and is reported.
    ''' </summary>
    Private Sub LoadReferencedMap(ByVal a As Object, ByVal newMapREf As IMSCore.CoreFramework.SMMapReference)
        Try
            Me.MapSurface1.LoadFromFile(newMapREf.MapURI)
            RaiseEvent RefreshMapProps(Me, newMapREf)

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Wired in the constructor to the dynamic toolbar's ToggleMapBackGround event.
    ''' </summary>
    Private Sub CtlMapDynamicTbar1_ToggleMapBackGround(ByVal sender As Object)
        Try
            'toggle the display of map background in the active map site
            Me.MapSurface1.ActiveSite.Database.BackGroundInfo.IsVisible = Not Me.MapSurface1.ActiveSite.Database.BackGroundInfo.IsVisible
            Me.MapSurface1.Invalidate()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SearchForObject(ByVal a As Object) Handles CtlMapZoom2.SelectByFilter
        Try
            ' Opens the surface's selection filter when the zoom bar asks to select by filter.
            Me.MapSurface1.ShowSelectionFilter()

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub MapSurface1_DeletionPerformed(ByVal sender As Object) Handles MapSurface1.DeletionPerformed
        Try
            ' After the surface deletes objects, the system is asked to refresh its map linker so
            ' that links to removed objects are updated.
            Me.SystemReference.SignalMapLinkerRefresh()
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ShowGroupingProperties(ByVal a As Tools.ILinkableControllerObject) Handles m_Linker.ControllerSynch

        Try

            ' Two overloads share this name and are told apart by parameter type. This one sends
            ' the controller synchronize command with a translated label.
            HostGraphicsObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SyncroController, GenericCommManager.I18n.GetString("FRMC_SYNCHRO_320"))

        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ShowGroupingProperties(ByVal a As Tools.ILinkableLocationGroupObject) Handles m_Linker.LGSynch

        Try
            ' The location group overload sends the site synchronize command through
            ' HostSiteObjectCommand.
            HostSiteObjectCommand(IMSCore.IMMSEnums.IMMSMenuCommand_e.SyncroSite, GenericCommManager.I18n.GetString("GUIS_SYNCHRO_2111"))
        Catch ex As Exception
            pUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
