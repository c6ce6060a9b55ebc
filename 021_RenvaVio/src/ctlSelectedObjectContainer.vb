' A user control that shows the settings panel for the selected system, site or controller and
' manages the static map files tied to that selection. Setting SelectedObject stores the item,
' passes it through PopulatePropertyGrid to show the site or controller globals panel and fill the
' map properties panel, then recomputes the stacked group heights and raises GroupBoxChanged. Map
' commands from CtlMapPropertiesVert1 open dialogs, create or reuse SMMapReference entries in
' SystemReference.Maps and load the chosen file onto MapSurface1. Events from the two globals
' panels are raised again to this control's host, and Option Compare Text makes the file's = and
' Like string comparisons ignore case.
Option Compare Text
Imports RenvaVio.CommonObjectFunctions
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports IMSCore
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports Fenlazo.Surveyor.SurveyorGraphics
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports IMSCore.IMMSEnums
Imports DraraRen
Imports DraraRen.GlobalUtility
Imports L337Toolkit
Imports ControllerEmulation
''' <summary>
''' Implements IMapTranslation so map dialogs can get caption text through TranslateMapItem, which
''' falls back to the raw key when no system is set.
''' </summary>
Public Class ctlSelectedObjectContainer
    Implements IMapTranslation
#Region "Public Custom Events"
    Public Event TriggerEmulator(ByVal ctlr As ControllerBase)
    Public Event ControllerModeChanged(ByVal sender As Object)
    Public Event GlobalSeasonAdjustChanged(ByVal sender As Object)
    Public Event SmartStackValueChanged(ByVal sender As Object)
    Public Event StationDelayValueChanged(ByVal sender As Object)
    ''' <summary>
    ''' ctlr is passed ByRef from the controller panel and forwarded unchanged, with this control as
    ''' the sender.
    ''' </summary>
    Public Event RefreshTreeView(ByVal sender As Object, ByRef ctlr As ControllerBase)
    Public Event ConfigureComPorts(ByVal sender As Object)
    ''' <summary>
    ''' effectiveHt is the total height that LayoutUltraExpandableContainers sums from both group
    ''' boxes.
    ''' </summary>
    Public Event GroupBoxChanged(ByVal sender As Object, ByVal effectiveHt As Single)
#End Region

    ''' <summary>
    ''' Every map command loads or saves through this surface without checking it, so it has to be
    ''' assigned before any of them runs.
    ''' </summary>
    Public MapSurface1 As MapSurface
    ''' <summary>
    ''' These pixel heights are added to the layout total depending on the kind of the selected
    ''' object.
    ''' </summary>
    Private Const SITE_HEIGHT As Integer = 225
    Private Const CONTROLLER_HEIGHT As Integer = 275
    Private Const GROUP_HEADER_HEIGHT As Integer = 40

#Region "Public Properties"
    Private WithEvents _systemReference As IMMSSystem


#End Region
    ''' <summary>
    ''' Holds the map-set dialog only while it is shown; it is disposed as soon as ShowDialog
    ''' returns.
    ''' </summary>
    Private WithEvents _frmy As frmConfigureMaps

    ''' <summary>
    ''' Opens the map-set editor modally, centered on the parent at 300 by 500, with a caption
    ''' translated through TranslateMapItem.
    ''' </summary>
    Private Sub Event_EditMapSet(ByVal sender As Object) Handles CtlMapPropertiesVert1.Event_EditMapSet
        Try
            _frmy = New frmConfigureMaps
            _frmy.SystemReference = SystemReference
            _frmy.StartPosition = FormStartPosition.CenterParent
            _frmy.FormBorderStyle = FormBorderStyle.SizableToolWindow
            _frmy.Text = TranslateMapItem("MCONT_EDMAPSET_196")
            _frmy.Height = 500
            _frmy.Width = 300
            _frmy.ShowDialog()
            _frmy.Dispose()
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to AddMapToMapSet, which does its own error handling, so this catch only sees
    ''' exceptions thrown before that call starts.
    ''' </summary>
    Private Sub Event_AddMapToMapSet(ByVal sender As Object) Handles CtlMapPropertiesVert1.Event_AddMapToMapSet
        Try
            AddMapToMapSet()
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Using block disposes the assignments dialog once it closes, including when ShowDialog
    ''' throws.
    ''' </summary>
    Private Sub Event_MakeAssignments(ByVal sender As Object) Handles CtlMapPropertiesVert1.Event_MakeAssignments
        Try
            Using _map As New frmMapAssignments
                _map.StartPosition = FormStartPosition.CenterParent
                _map.SystemReference = SystemReference
                _map.ShowDialog()
            End Using
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Saves the surface under the new URI, then reloads from that path so the surface works on the
    ''' renamed file, and drops the cache entry still keyed by the old URL if there is one.
    ''' </summary>
    Private Sub Event_MapRenamed(ByVal sender As Object, ByVal MapRef As SMMapReference, ByVal oldurl As String) Handles CtlMapPropertiesVert1.Event_MapRenamed
        Try
            MapSurface1.SaveAs(MapRef.MapURI)
            MapSurface1.LoadFromFile(MapRef.MapURI)
            If MapSurface1.CachedSites.ContainsKey(oldurl) Then
                MapSurface1.CachedSites.Remove(oldurl)
            End If
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the path CommonApplicationDataFolderPath\Data\Maps\ActiveDatabase\Name.smp; for
    ''' example, the name North in database Db1 gives ...\Data\Maps\Db1\North.smp. NewSMPMap is only
    ''' called when the dialog returns OK and its parameters are Initialized.
    ''' </summary>
    Private Sub Event_NewMap(ByVal sender As Object) Handles CtlMapPropertiesVert1.Event_NewMap
        Try
            Dim newurl As String
            Dim mapdes As MapDesignation = 2
            Using _frmx As New frmNewMap

            _frmx.StartPosition = FormStartPosition.CenterParent
            _frmx.SystemReference = SystemReference
            If _frmx.ShowDialog() = DialogResult.OK Then
                If _frmx.NewMapParams.Initialized Then
                    With _frmx.NewMapParams
                        mapdes = .MapDesignation
                    End With
                    newurl = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & _
                                                    "\Data\Maps\" & _
                                                    mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & "\" & _
                                                    _frmx.NewMapParams.Name & ".smp"
                    NewSMPMap(newurl, mapdes)
                End If
            End If
            End Using

        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The reference is flagged DeletedFromSystem instead of being removed from
    ''' SystemReference.Maps, and its cache entry is dropped by its own URI.
    ''' </summary>
    Private Sub Event_DeleteMap(ByVal sender As Object, ByVal MapRef As SMMapReference) Handles CtlMapPropertiesVert1.Event_DeleteMap
        Try
            ' The map leaves the set and is no longer kept open on the surface.
            MapRef.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.DeletedFromSystem
            MapSurface1.CachedSites.Remove(MapRef.MapURI)
            ' Clears the map properties panel, because the map it showed has been deleted.
            CtlMapPropertiesVert1.Populate(Nothing)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The setter hands the same system to all three child panels. Captions are refreshed only for
    ''' a non-null value, so setting Nothing clears the panels but keeps the old captions.
    ''' </summary>
    Public Property SystemReference() As IMMSSystem

        Set(ByVal Value As IMMSSystem)
            _systemReference = Value
            CtlMapPropertiesVert1.SystemReference = Value
            CtlSiteGlobals1.SystemReference = Value
            CtlControllerGlobals1.SystemReference = Value
            If Value IsNot Nothing Then
                RedrawAll()
            End If
        End Set

        Get
            Return _systemReference
        End Get

    End Property

    ''' <summary>
    ''' The maps group caption goes through TranslateMapItem, so it shows its key when no system is
    ''' set, while the other caption comes from I18n.
    ''' </summary>
    Private Sub RedrawAll()
        Try
            ultraEGB_Maps.Text = TranslateMapItem("MASS_GRDINIT_197")
            UltraExpandableGroupBox1.Text = I18n.GetString("FRMV_SELECTI_1070")
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick an .smp file from the active database's map folder. A static reference
    ''' with the same URI is reused; otherwise a new one is created. The result is then attached to
    ''' the selection: a site or controller gets it as MapReference, and a system makes it the root
    ''' map.
    ''' </summary>
    Public Sub AddMapToMapSet()
        Try
            Using frm As New frmSelectFile
            frm.DirectoryPath = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & _
            mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase
            frm.FileFilter = "*.smp"
            frm.Text = I18n.GetStringMap("SMGP_LOADMAP_108")
            frm.SetHeaderText("")
            If frm.ShowDialog = DialogResult.OK Then
                ' Cancelling or picking nothing leaves SelectedFile empty, so nothing is changed.
                If Len(frm.SelectedFile) > 0 Then
                    Dim sFile As String = frm.DirectoryPath & "\" & frm.SelectedFile
                    'See if the static map is already there
                    Dim SmpRef As SMMapReference = Nothing
                    ' Only static references are compared, and String.Compare with True ignores
                    ' case, so the same path in different casing still matches.
                    For Each _mr As SMMapReference In SystemReference.Maps
                        If _mr.MapType = MapType.Static Then
                            If String.Compare(_mr.MapURI, sFile, True) = 0 Then
                                SmpRef = _mr
                                Exit For
                            End If
                        End If
                    Next
                    If SmpRef IsNot Nothing Then
                        'Just attach to it
                        MapSurface1.LoadFromFile(sFile)
                        ' Reuse path: for a system, IsRootMap is cleared on all its maps only when
                        ' it already has a root map, and then the reused reference becomes root.
                        If SelectedObject IsNot Nothing Then
                            If TypeOf SelectedObject Is SiteBase Then
                                CType(SelectedObject, SiteBase).MapReference = SmpRef
                            ElseIf TypeOf SelectedObject Is ControllerBase Then
                                CType(SelectedObject, ControllerBase).MapReference = SmpRef
                            ElseIf TypeOf SelectedObject Is IMMSSystem Then
                                Dim rootmr As SMMapReference = CType(SelectedObject, IMapReference).GetMapRef()
                                If rootmr IsNot Nothing Then
                                    For Each _mr As SMMapReference In CType(SelectedObject, IMMSSystem).Maps
                                        _mr.IsRootMap = False
                                    Next
                                End If
                                SmpRef.IsRootMap = True
                            End If

                        End If
                    Else
                        'Create a new map reference
                        Dim _rootmr As SMMapReference = If(SelectedObject IsNot Nothing, CType(SelectedObject, IMapReference).GetMapRef(), Nothing)

                        ' The root map was read before this reference is added, so _rootmr
                        ' reflects the previous root.
                        SmpRef = New SMMapReference
                        SmpRef.ParentSystem = SystemReference
                        ' The ID is taken from the counter and then the counter is advanced; for
                        ' example, a counter at 7 gives this map ID 7 and leaves the counter at 8.
                        SmpRef.MapID = SystemReference.NextID(TableType.SMMapReferences)
                        SystemReference.NextID(TableType.SMMapReferences) += 1
                        SmpRef.MapDesignation = MapDesignation.None
                        SmpRef.MapType = MapType.Static
                        SmpRef.MapServerSource = MapServerSource.None
                        SmpRef.MapURI = sFile
                        ' Sites and controllers get a Submap designation. A system gets None and
                        ' becomes root. Any other selection type keeps None and is not made root.
                        If SelectedObject IsNot Nothing Then
                            If TypeOf SelectedObject Is SiteBase Then
                                SmpRef.MapDesignation = MapDesignation.Submap
                            ElseIf TypeOf SelectedObject Is ControllerBase Then
                                SmpRef.MapDesignation = MapDesignation.Submap
                            ElseIf TypeOf SelectedObject Is IMMSSystem Then
                                If _rootmr IsNot Nothing Then
                                    For Each _mr As SMMapReference In CType(SelectedObject, IMMSSystem).Maps
                                        _mr.IsRootMap = False
                                    Next
                                End If

                                SmpRef.MapDesignation = MapDesignation.None
                                SmpRef.IsRootMap = True
                            End If
                        End If
                        ' The new reference is added to the system, and the system is flagged
                        ' Modified.
                        SystemReference.Maps.Add(SmpRef)
                        SystemReference.DataStatus = DataStatus_e.Modified
                        MapSurface1.LoadFromFile(SmpRef.MapURI)
                        ' Sites and controllers are linked only after the file has loaded; a
                        ' system's link is the IsRootMap flag set above.
                        If SelectedObject IsNot Nothing Then
                            If TypeOf SelectedObject Is SiteBase Then
                                CType(SelectedObject, SiteBase).MapReference = SmpRef
                            ElseIf TypeOf SelectedObject Is ControllerBase Then
                                CType(SelectedObject, ControllerBase).MapReference = SmpRef
                            End If
                        End If
                    End If
                    ' Both the reuse path and the new-reference path end by showing the resulting
                    ' reference in the map properties panel.
                    CtlMapPropertiesVert1.Populate(SmpRef)
                End If
            End If
            End Using
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Creates a reference with the next map ID and the given designation and links it to the
    ''' selection. It then writes a blank 1024 by 768 map to mapURI in drawing units chosen from the
    ''' water flow unit, and shows the map.
    ''' </summary>
    Public Sub NewSMPMap(ByVal mapURI As String, ByVal mapDes As MapDesignation)
        Try
            Dim _mr As New SMMapReference
            Dim drawingunit As eMapDrawingUnits

            _mr.ParentSystem = SystemReference
            _mr.MapID = SystemReference.NextID(TableType.SMMapReferences)
            SystemReference.NextID(TableType.SMMapReferences) += 1
            _mr.MapDesignation = mapDes
            _mr.MapType = MapType.Static
            _mr.MapServerSource = MapServerSource.None
            _mr.MapURI = mapURI
            ' A system has IsRootMap cleared on all its maps unconditionally before the new map
            ' becomes root; a site or controller takes the new map as MapReference.
            If SelectedObject IsNot Nothing Then
                If TypeOf SelectedObject Is IMMSSystem Then
                    For Each _r As SMMapReference In CType(SelectedObject, IMMSSystem).Maps
                        _r.IsRootMap = False
                    Next

                    _mr.IsRootMap = True
                ElseIf TypeOf SelectedObject Is SiteBase Then
                    CType(SelectedObject, SiteBase).MapReference = _mr
                ElseIf TypeOf SelectedObject Is ControllerBase Then
                    CType(SelectedObject, ControllerBase).MapReference = _mr
                End If
            End If
            SystemReference.Maps.Add(_mr)
            SystemReference.DataStatus = DataStatus_e.Modified
            Try
                ' Gallons maps to US drawing units and every other flow unit maps to metric.
                ' If reading the unit throws, drawingunit stays at its default value.
                Select Case SystemReference.WaterFlowUnit
                    Case FlowUnit_e.Gallons
                        drawingunit = eMapDrawingUnits.USClassic
                    Case FlowUnit_e.CubicMeters
                        drawingunit = eMapDrawingUnits.Metric
                    Case Else
                        drawingunit = eMapDrawingUnits.Metric
                End Select
            Catch ee As Exception
            End Try

            ' The file is created and saved before it is loaded, because LoadFromFile reads from
            ' mapURI on disk.
            MapSurface1.CreateNewMap(mapURI, New SizeF(1024, 768), drawingunit)
            MapSurface1.SaveToFile(mapURI, False)
            MapSurface1.LoadFromFile(mapURI)

            CtlMapPropertiesVert1.Populate(_mr)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Re-applies the current selection through the SelectedObject setter, so the panels and layout
    ''' are rebuilt; any exception is dropped here.
    ''' </summary>
    Public Sub Populate()
        Try

            SelectedObject = _SelectedItem
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With no system, the key itself is returned; for example, "MCONT_EDMAPSET_196" would appear
    ''' as the dialog caption.
    ''' </summary>
    Public Function TranslateMapItem(key As String) As String Implements Tools.IMapTranslation.TranslateMapItem
        If SystemReference IsNot Nothing Then
            Return SystemReference.TranslateMapItem(key)
        Else
            Return key
        End If
    End Function

    Private _SelectedItem As ISystemDevice
    ''' <summary>
    ''' Used to marshal PopulatePropertyGrid onto the control's UI thread.
    ''' </summary>
    Private Delegate Sub _PopulatePropertyGrid(value As ISystemDevice)
    ''' <summary>
    ''' Called from a worker thread, it re-invokes itself synchronously on the UI thread. On the UI
    ''' thread it does nothing while LoadStatusManager.IsLoading, so a selection made during a load
    ''' shows no panels until Populate is called again.
    ''' </summary>
    Private Sub PopulatePropertyGrid(value As ISystemDevice)
        Try
            If Me.InvokeRequired Then
                Dim d As New _PopulatePropertyGrid(AddressOf PopulatePropertyGrid)
                Me.Invoke(d, New Object() {value})
            Else
                If LoadStatusManager.IsLoading Then Return

                ' Nothing or an unsupported type hides and clears both globals panels but leaves
                ' the map properties panel as it was.
                If value Is Nothing OrElse
                    Not (TypeOf value Is ControllerBase Or TypeOf value Is SiteBase Or TypeOf value Is IMMSSystem) Then
                    CtlControllerGlobals1.Controller = Nothing
                    CtlControllerGlobals1.Visible = False

                    CtlSiteGlobals1.SiteReference = Nothing
                    CtlSiteGlobals1.Visible = False
                    Return
                End If
                ' For a system, both globals panels are hidden. The map panel gets the system's
                ' map reference only when GraphicsEnabled, otherwise it keeps its previous
                ' contents.
                If TypeOf value Is IMMSSystem Then
                    CtlControllerGlobals1.Controller = Nothing
                    CtlSiteGlobals1.SiteReference = Nothing
                    CtlControllerGlobals1.Visible = False
                    CtlSiteGlobals1.Visible = False
                    If mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled Then
                        CtlMapPropertiesVert1.Populate(CType(value, IMMSSystem).GetMapRef)
                    End If
                ElseIf TypeOf value Is ControllerBase Then
                    ' For a controller, the controller panel is bound and shown, and the site
                    ' panel is cleared and hidden.
                    CtlControllerGlobals1.Controller = CType(value, ControllerBase)

                    CtlSiteGlobals1.SiteReference = Nothing
                    CtlControllerGlobals1.Visible = True
                    CtlSiteGlobals1.Visible = False
                    If mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled Then
                        CtlMapPropertiesVert1.Populate(CType(value, ControllerBase).GetMapRef)
                    End If
                ElseIf TypeOf value Is SiteBase Then
                    ' For a site, the site panel is bound and shown, and the controller panel is
                    ' cleared and hidden.
                    CtlSiteGlobals1.SiteReference = CType(value, SiteBase)

                    CtlControllerGlobals1.Controller = Nothing
                    CtlControllerGlobals1.Visible = False
                    CtlSiteGlobals1.Visible = True
                    If mdlApplicationFeatures.ApplicationFeaturesManager.GraphicsEnabled Then
                        CtlMapPropertiesVert1.Populate(CType(value, SiteBase).GetMapRef)
                    End If
                End If

            End If
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The setter stores the value before populating, because LayoutUltraExpandableContainers reads
    ''' SelectedObject to choose heights.
    ''' </summary>
    Public Property SelectedObject As ISystemDevice
        Get
            Return _SelectedItem
        End Get
        Set(ByVal value As ISystemDevice)
            _SelectedItem = value
            Try
                PopulatePropertyGrid(value)

                LayoutUltraExpandableContainers()
            Catch ex As Exception
                mErrorHandler.HandleException(ex, True)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' The sender from the controller panel is passed through unchanged.
    ''' </summary>
    Private Sub Controller_ControllerModeChanged(ByVal sender As Object) Handles CtlControllerGlobals1.ControllerModeChanged
        Try
            RaiseEvent ControllerModeChanged(sender)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub _GlobalSeasonAdjustChanged(ByVal sender As Object) Handles CtlControllerGlobals1.GlobalSeasonAdjustChanged
        Try
            RaiseEvent GlobalSeasonAdjustChanged(sender)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other forwarders, this one and ConfigureComPorts replace the sender with this
    ''' control.
    ''' </summary>
    Private Sub CtlControllerGlobals1_RefreshTreeView(ByVal sender As Object, ByRef ctlr As ControllerBase) Handles CtlControllerGlobals1.RefreshTreeView
        Try
            RaiseEvent RefreshTreeView(Me, ctlr)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _GlobalSmartStackValueChanged(ByVal sender As Object) Handles CtlControllerGlobals1.SmartStackValueChanged
        Try
            RaiseEvent SmartStackValueChanged(sender)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub _StationDelayValueChanged(ByVal sender As Object) Handles CtlControllerGlobals1.StationDelayValueChanged
        Try
            RaiseEvent StationDelayValueChanged(sender)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub CtlControllerGlobals1_TriggerEmulator(ByVal ctlr As ControllerBase) Handles CtlControllerGlobals1.TriggerEmulator
        Try
            RaiseEvent TriggerEmulator(ctlr)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub CtlSiteGlobals1_ConfigureComPorts(ByVal sender As Object) Handles CtlSiteGlobals1.ConfigureComPorts
        Try
            RaiseEvent ConfigureComPorts(Me)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' InitializeComponent creates the child panels and group boxes that the Handles clauses depend
    ''' on.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Shared by every handler in this class; each exception is passed to it with True.
    ''' </summary>
    Dim mErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlSelectedObjectContainer")

    ''' <summary>
    ''' Expanding or collapsing either group box changes the total height, so both handlers
    ''' recompute the layout.
    ''' </summary>
    Private Sub UltraExpandableGroupBox1_ExpandedStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraExpandableGroupBox1.ExpandedStateChanged
        Try
            LayoutUltraExpandableContainers()
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ultraEGB_Maps_ExpandedStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ultraEGB_Maps.ExpandedStateChanged
        Try
            LayoutUltraExpandableContainers()
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sums the heights of both group boxes and reports the total. With both expanded and a
    ''' controller that is not a BController selected, the total is 275 + 100 = 375. With both
    ''' collapsed it is 30 + 30 = 60. With a site selected, the top group expanded and the maps
    ''' group collapsed, it is 225 + 30 = 255.
    ''' </summary>
    Private Sub LayoutUltraExpandableContainers()
        Try
            Dim iHeight As Single = 0
            If Me.UltraExpandableGroupBox1.Expanded Then
                If SelectedObject IsNot Nothing Then
                    ' A system selection matches none of these branches, so it adds nothing to the
                    ' expanded top group.
                    If TypeOf SelectedObject Is ImmsSettings Then
                        iHeight += GROUP_HEADER_HEIGHT
                    ElseIf TypeOf SelectedObject Is SiteBase Then
                        iHeight += SITE_HEIGHT
                    ElseIf TypeOf SelectedObject Is ControllerBase Then
                        ' BController is only tested inside the ControllerBase branch, so it is
                        ' reached only for objects that are ControllerBase.
                        If TypeOf SelectedObject Is BController Then
                            iHeight += SITE_HEIGHT 'since controller pane doesnt expand
                        Else
                            iHeight += CONTROLLER_HEIGHT
                        End If

                    End If
                End If
            Else
                ' A collapsed group box counts only its 30-pixel header.
                iHeight += 30
            End If
            If Me.ultraEGB_Maps.Expanded Then
                ' Only ImmsSettings, IMMSSystem, SiteBase and ControllerBase add map height. Any other
                ' selection, including Nothing, adds zero while the map group is expanded.
                If TypeOf (SelectedObject) Is ImmsSettings Then
                    iHeight += 100
                ElseIf TypeOf (SelectedObject) Is IMMSSystem Then
                    iHeight += 100
                ElseIf TypeOf (SelectedObject) Is SiteBase Then
                    iHeight += 100
                ElseIf TypeOf (SelectedObject) Is ControllerBase Then
                    iHeight += 100
                End If
            Else
                iHeight += 30
            End If
            ' The host receives the summed height and uses it to size this control.
            RaiseEvent GroupBoxChanged(Me, iHeight)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub
End Class
