' A user control that hosts the map explorer-bar panels: map set management, drawing tools,
' toolbar toggles, layers and map linking. Map-set commands from CtlMapPropertiesVert1 create,
' load, rename, reset or delete SMMapReference entries in SystemReference.Maps and then load the
' matching .smp file into MapSurface1. The edit mode published through m_MapEditModeMGR and the
' current MapSurface1 selection decide which drawing controls are enabled. Checkbox toggles are
' forwarded to the host as ToolbarVisibilityChanged, while MapToolbarChanged from the system
' writes back into the same checkboxes. SystemReference must be set before the map-set commands
' run, because they read it without a null check.
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports IMSCore.CoreFramework
Imports GenericCommManager.I18n
Imports L337Toolkit

Public Class ctlExplorerBarMapGroup
    Implements IMapTranslation
#Region "Vars"
    ''' <summary>
    ''' Latches to True once a positive header-to-item-area height difference has been measured, so
    ''' FixContainerGroupSize keeps that first measurement instead of re-measuring on later passes.
    ''' </summary>
    Private m_bIsMapsRestored As Boolean = False
    ''' <summary>
    ''' Height difference between the outer and inner item areas of the control-container group,
    ''' captured once and added to the space reserved in FixContainerGroupSize.
    ''' </summary>
    Private m_iDiffBetweenHeaderImageHgt As Integer = 0
    ''' <summary>
    ''' Every handler in this control routes caught exceptions here rather than letting them reach
    ''' the form.
    ''' </summary>
    Private eh As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlExplorerBarMapGroup")
    ''' <summary>
    ''' Declared WithEvents so that assigning a new system through SystemReference rewires the
    ''' MapDBActivated and MapToolbarChanged handlers to it.
    ''' </summary>
    Private WithEvents _system As IMSCore.CoreFramework.IMMSSystem
    ''' <summary>
    ''' Object the map commands attach maps to; its runtime type (site, controller or the system
    ''' itself) selects the designation and root-map handling.
    ''' </summary>
    Private _selObject As GenericCommManager.mdlDeclarations.ISystemDevice
    Private WithEvents _frmy As frmConfigureMaps
    Public WithEvents MapSurface1 As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.MapSurface
    ''' <summary>
    ''' Its PublishMapEditMode event drives MapSurface_ActiveSiteChanged, which enables or disables
    ''' the drawing controls for the current mode.
    ''' </summary>
    Private WithEvents m_MapEditModeMGR As New Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.MapEditModeMGR
#End Region
    ''' <summary>
    ''' Last block reference seen by the selection handler, kept so a later edit-mode change can
    ''' decide whether the change-symbol panel may be enabled without waiting for a new selection.
    ''' </summary>
    Private lastselgrpop As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject


    ''' <summary>
    ''' Raised whenever one of the toolbar checkboxes changes, carrying the toolbar type and its new
    ''' visibility for the host to apply.
    ''' </summary>
    Public Event ToolbarVisibilityChanged(ByVal sender As Object, ByVal tbe As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry)

    Private Sub InitMapComponents()
        Try
            ' The initializer receives the map surface and drawing toolbar together so both are
            ' bound to the same system.
            Dim cpi As MapComponentsInitializer.MapComponentInitializer = New MapComponentsInitializer.MapComponentInitializer
            Dim col As List(Of Control) = New List(Of Control)
            col.Add(Me.MapSurface1)
            col.Add(Me.CtlDrawingToolbar1)
            cpi.InitMapComponents(_system, col)
            ' ClientDB is assigned before AddCreateButtons because the create buttons are built
            ' from the client database.
            CtlDrawingToolbar1.ClientDB = _system

            CtlDrawingToolbar1.AddCreateButtons()
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    Private Sub MapSurface_ActiveSiteChanged(ByVal MapSurface As Fenlazo.Surveyor.SurveyorGraphics.Tools.eMapHostApplicationMode) Handles m_MapEditModeMGR.PublishMapEditMode
        Try
            ' Wall mode turns all drawing controls off; any other mode re-enables them.
            If MapSurface = eMapHostApplicationMode.Wall Then
                Me.chkDrawing.Enabled = False
                Me.chkGraphicProperties.Enabled = False
                ' Unchecking fires the CheckedChanged handlers, which raise
                ' ToolbarVisibilityChanged with visibility False, so the host also hides the
                ' drawing and property toolbars.
                If chkDrawing.Checked Then
                    chkDrawing.Checked = False
                End If
                If chkGraphicProperties.Checked Then
                    chkGraphicProperties.Checked = False
                End If
                Me.CtlDrawingToolbar1.Enabled = False
                Me.btnMakeDefaultSize.Enabled = False
                Me.pnlChangeSymbol.Enabled = False
            Else
                Me.chkDrawing.Enabled = True
                Me.chkGraphicProperties.Enabled = True
                Me.CtlDrawingToolbar1.Enabled = True
                Me.btnMakeDefaultSize.Enabled = True
                ' The change-symbol panel is only enabled when the last selected object is a block
                ' reference of simple type; any other selection, or none, keeps it disabled.
                If Me.lastselgrpop IsNot Nothing Then
                    If TypeOf Me.lastselgrpop Is SMBlockReference Then
                        If CType(Me.lastselgrpop, SMBlockReference).BlockDef.Type = eBlockDefType.eSimpleType Then
                            Me.pnlChangeSymbol.Enabled = True
                        Else
                            Me.pnlChangeSymbol.Enabled = False
                        End If
                    Else
                        Me.pnlChangeSymbol.Enabled = False
                    End If
                Else
                    Me.pnlChangeSymbol.Enabled = False
                End If

            End If


        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    Private Sub MapSurface_InsertBlock(ByVal BlockName As String) Handles CtlDrawingToolbar1.InsertMapObject
        Try
            ' Inserting is allowed only while the last published mode is Edit; otherwise the user
            ' gets a translated message asking to unlock editing.
            If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.Edit Then

                ' Any command in progress on the surface is reset before the insert starts.
                MapSurface1.ResetInprogress()
                Dim blk As SMBasicBlockDefinition = MapSurface1.ActiveSite.Database.BlockLibrary.Blocks.Item(BlockName)
                ' An unknown block name gives Nothing here and the request is silently ignored.
                If blk IsNot Nothing Then
                    ' The stored default size for this block name is used, which is the size
                    ' btnMakeDefaultSize_Click records; for example after a block was saved at 40
                    ' by 25, each new insert of that name is created 40 by 25.
                    Dim sz As SizeF = MapSurface1.ActiveSite.Database.BlockLibrary.GetBlockSize(BlockName)
                    MapSurface1.InsertedMapObject = MapSurface1.ActiveSite.Database.InsertBlock(BlockName, Cursor.Position, sz.Width, sz.Height)
                    ' The selection is replaced with just the new object so later selection-based
                    ' actions act on it.
                    MapSurface1.ActiveSite.Database.CurrentSelectionSet.clear()
                    MapSurface1.ActiveSite.Database.CurrentSelectionSet.Add(MapSurface1.InsertedMapObject)
                    MapSurface1.MapStatus = eMapStatus.MapObjectInserted
                End If

            Else
                MessageBox.Show(TranslateMapItem("MPCT_ULTOED_142"), TranslateMapItem("MPCT_UNLOCK_141"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    Private Sub MapSurface_ActiveDBChanged(ByVal sender As Object, ByVal db As SMDB) Handles _system.MapDBActivated
        Try
            ' Whenever the system activates a map database, the blocks toolbar is rebuilt from
            ' that database's block library.
            Me.CtlDrawingToolbar1.UpdateBlocksToolbar(db)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    Private Sub HandleToolbarVisibilityChanged(ByVal sender As Object, ByVal tbe As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry) Handles _system.MapToolbarChanged
        Try
            ' A null entry or an unlisted toolbar type is ignored.
            If tbe IsNot Nothing Then
                Select Case tbe.ToolbarType
                    Case SMDeclarations.eToolbarTypes.DrawingToolbar
                        ' Setting Checked fires the matching CheckedChanged handler when the value
                        ' changes, so the system's change is echoed back out as
                        ' ToolbarVisibilityChanged.
                        Me.chkDrawing.Checked = tbe.IsVisible
                    Case SMDeclarations.eToolbarTypes.GraphicPropertyEditor
                        Me.chkGraphicProperties.Checked = tbe.IsVisible
                    Case SMDeclarations.eToolbarTypes.LayersToolbar
                        Me.chkLayers.Checked = tbe.IsVisible
                    Case SMDeclarations.eToolbarTypes.StatusBar
                        Me.chkLinkStatus.Checked = tbe.IsVisible
                End Select
            End If
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Plain storage; AddMapToMapSet, NewSMPMap and the reset handler read it to decide where a map
    ''' is attached.
    ''' </summary>
    Public Property SelectedObject() As GenericCommManager.mdlDeclarations.ISystemDevice
        Get
            Return Me._selObject
        End Get
        Set(ByVal Value As GenericCommManager.mdlDeclarations.ISystemDevice)
            Me._selObject = Value
            Try
            Catch ex As Exception
                eh.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Lets the user pick an .smp file from the active database's maps folder and either reuses an
    ''' existing static map reference with that path or registers a new one, then attaches it to
    ''' SelectedObject and shows its properties.
    ''' </summary>
    Public Sub AddMapToMapSet()
        Try
            Dim fs As New frmSelectFile
            ' The folder is the common application data path plus Data\Maps plus the active
            ' database name, so each database keeps its own map files.
            fs.DirectoryPath = (GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase)
            fs.FileFilter = "*.smp"
            fs.Text = GetStringMap("SMGP_LOADMAP_108")
            fs.SetHeaderText("")
            If fs.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' A dialog that returns OK with no file selected does nothing.
                If Len(fs.SelectedFile) > 0 Then
                    'Check for existing reference to map
                    Dim filepath As String = fs.DirectoryPath & "\" & fs.SelectedFile
                    Dim m_existingMap As SMMapReference = Nothing
                    ' Only static maps are compared, and the path comparison ignores case, so the
                    ' same file chosen with different casing is still found as existing.
                    For Each item In CType(SystemReference.Maps, List(Of SMMapReference))
                        If item.MapType = MapType.Static Then
                            If String.Compare(item.MapURI, filepath, True) = 0 Then
                                m_existingMap = item
                                Exit For
                            End If
                        End If
                    Next

                    If m_existingMap IsNot Nothing Then
                        MapSurface1.LoadFromFile(filepath)
                        ' For a reused map, a site or controller just points at it; for the system
                        ' it becomes the root map.
                        If SelectedObject IsNot Nothing Then
                            If TypeOf SelectedObject Is SiteBase Then
                                CType(SelectedObject, SiteBase).MapReference = m_existingMap
                            ElseIf TypeOf SelectedObject Is ControllerBase Then
                                CType(SelectedObject, ControllerBase).MapReference = m_existingMap
                            ElseIf TypeOf SelectedObject Is IMSCore.CoreFramework.IMMSSystem Then
                                ' Other maps lose their root flag only when GetMapRef returns a
                                ' reference; otherwise they keep it while this map is also flagged
                                ' as root.
                                Dim mr As SMMapReference = CType(SelectedObject, IMSCore.CoreFramework.IMapReference).GetMapRef
                                If mr IsNot Nothing Then
                                    For Each item In CType(CType(SelectedObject, IMSCore.CoreFramework.IMMSSystem).Maps, List(Of SMMapReference))
                                        item.IsRootMap = False
                                    Next
                                End If
                                m_existingMap.IsRootMap = True
                            End If
                        End If
                    Else
                        Dim mr As SMMapReference = Nothing
                        ' Read before the new reference is built so the root-map reset below knows
                        ' whether the system already had a map.
                        If SelectedObject IsNot Nothing Then mr = CType(SelectedObject, IMSCore.CoreFramework.IMapReference).GetMapRef
                        m_existingMap = New SMMapReference
                        m_existingMap.ParentSystem = SystemReference
                        ' The new map takes the current counter value and the counter is then
                        ' advanced, for example NextID 7 gives MapID 7 and leaves 8 for the next
                        ' map.
                        m_existingMap.MapID = SystemReference.NextID(IMSCore.IMMSEnums.TableType.SMMapList)
                        SystemReference.NextID(IMSCore.IMMSEnums.TableType.SMMapList) += 1

                        ' Global is the default, kept when nothing is selected; a site or
                        ' controller turns it into a Submap.
                        m_existingMap.MapDesignation = MapDesignation.Global
                        m_existingMap.MapType = MapType.Static
                        m_existingMap.MapServerSource = MapServerSource.Local
                        m_existingMap.MapURI = filepath
                        If SelectedObject IsNot Nothing Then
                            If TypeOf SelectedObject Is SiteBase Then
                                m_existingMap.MapDesignation = MapDesignation.Submap
                            ElseIf TypeOf SelectedObject Is ControllerBase Then
                                m_existingMap.MapDesignation = MapDesignation.Submap
                            ElseIf TypeOf SelectedObject Is IMSCore.CoreFramework.IMMSSystem Then
                                If mr IsNot Nothing Then
                                    For Each item In CType(CType(SelectedObject, IMSCore.CoreFramework.IMMSSystem).Maps, List(Of SMMapReference))
                                        item.IsRootMap = False
                                    Next
                                End If
                                m_existingMap.MapDesignation = MapDesignation.Global
                                m_existingMap.IsRootMap = True
                            End If
                        End If

                        ' The reference is added to the system and the database flagged dirty
                        ' before the file is loaded, so the change is saved with the rest of the
                        ' system data.
                        SystemReference.Maps.Add(m_existingMap)
                        SystemReference.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.DirtyDB
                        MapSurface1.LoadFromFile(m_existingMap.MapURI)
                        If SelectedObject IsNot Nothing Then
                            If TypeOf SelectedObject Is SiteBase Then
                                CType(SelectedObject, SiteBase).MapReference = m_existingMap
                            ElseIf TypeOf SelectedObject Is ControllerBase Then
                                CType(SelectedObject, ControllerBase).MapReference = m_existingMap
                            End If
                        End If
                    End If

                    ' Both the reuse and the new-reference paths end by showing the chosen
                    ' reference in the properties panel.
                    CtlMapPropertiesVert1.Populate(m_existingMap)
                End If
            End If
            fs.Dispose()

        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Registers a new static, locally served map reference at mapURI with the given designation,
    ''' attaches it to SelectedObject, then creates, saves and reloads a blank map file for it.
    ''' </summary>
    Public Sub NewSMPMap(ByVal mapURI As String, ByVal mapDes As MapDesignation)
        Try
            Dim mr As New SMMapReference
            mr.ParentSystem = SystemReference
            ' Same ID allocation as in AddMapToMapSet: take the current value, then advance the
            ' counter.
            mr.MapID = SystemReference.NextID(IMSCore.IMMSEnums.TableType.SMMapList)
            SystemReference.NextID(IMSCore.IMMSEnums.TableType.SMMapList) += 1
            mr.MapDesignation = mapDes
            mr.MapType = MapType.Static
            mr.MapServerSource = MapServerSource.Local
            mr.MapURI = mapURI
            If SelectedObject IsNot Nothing Then
                ' Selecting the system makes this the only root map by clearing the flag on all
                ' existing maps first; a site or controller instead gets the map as its reference.
                If TypeOf SelectedObject Is IMSCore.CoreFramework.IMMSSystem Then
                    For Each item In CType(CType(SelectedObject, IMSCore.CoreFramework.IMMSSystem).Maps, List(Of SMMapReference))
                        item.IsRootMap = False
                    Next
                    mr.IsRootMap = True
                ElseIf TypeOf SelectedObject Is SiteBase Then
                    CType(SelectedObject, SiteBase).MapReference = mr
                ElseIf TypeOf SelectedObject Is ControllerBase Then
                    CType(SelectedObject, ControllerBase).MapReference = mr
                End If
            End If
            SystemReference.Maps.Add(mr)
            SystemReference.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.DirtyDB
            Dim su As eMapDrawingUnits
            Try
                ' Every branch, and the fallback after an exception, selects Feet, so new maps are
                ' drawn in feet whatever the flow unit.
                Select Case SystemReference.WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.Gallons
                        su = eMapDrawingUnits.Feet
                    Case ControllerEmulation.FlowUnit_e.Liters
                        su = eMapDrawingUnits.Feet
                    Case Else
                        su = eMapDrawingUnits.Feet
                End Select
            Catch ex As Exception
                su = eMapDrawingUnits.Feet
            End Try
            ' A fresh 1024 by 768 map is created, written to mapURI and then loaded back, so the
            ' surface shows the map as stored in the file.
            MapSurface1.CreateNewMap(mapURI, New SizeF(1024, 768), su)
            MapSurface1.SaveToFile(mapURI)
            MapSurface1.LoadFromFile(mapURI)
            CtlMapPropertiesVert1.Populate(mr)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies translated captions; the group keys must match the groups defined on
    ''' UltraExplorerBar1, and because all lookups share one Try, a failure leaves the remaining
    ''' captions untranslated.
    ''' </summary>
    Private Sub SetLanguage()
        Try
            Me.UltraExplorerBar1.Groups("NewLoadMap").Text = GetStringMap("SMGP_NEWMAP_107")
            Me.UltraExplorerBar1.Groups("Links").Text = GetStringMap("SMAP_LINKOBJ_139")
            Me.UltraExplorerBar1.Groups("Drawing").Text = GetStringMap("TBARS_DRAWING_106")
            Me.UltraExplorerBar1.Groups("Toolbars").Text = GetStringMap("TBARS_CONFTBARS_56")
            Me.UltraExplorerBar1.Groups("Layers").Text = GetStringMap("TBARS_LAYS_203")
            Me.btnMakeDefaultSize.Text = GetStringMap("TBARS_USESZ_204")
            Me.btnChangeSymbol.Text = GetStringMap("TBARS_LOADSYMB_206")

            chkGraphicProperties.Text = GetStringMap("TBARS_GRPHPROPS_103")
            chkLinkStatus.Text = GetStringMap("SMAP_LINKOBJ_139")
            chkLayers.Text = GetStringMap("TBARS_LAYS_203")
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        ' Without a system the key itself is returned, so callers always get a non-empty caption
        ' when given a non-empty key.
        If SystemReference IsNot Nothing Then
            TranslateMapItem = SystemReference.TranslateMapItem(key)
        Else
            TranslateMapItem = key
        End If
    End Function
    Private Sub CtlMapPropertiesVert1_EditMapSet(ByVal sender As Object) Handles CtlMapPropertiesVert1.Event_EditMapSet
        Try

            ' The map-set editor is shown modally and disposed as soon as it closes.
            _frmy = New frmConfigureMaps
            _frmy.SystemReference = SystemReference
            _frmy.StartPosition = FormStartPosition.CenterParent
            _frmy.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            _frmy.Text = TranslateMapItem("MCONT_EDMAPSET_196")
            _frmy.Height = 500
            _frmy.Width = 300
            _frmy.ShowDialog()
            _frmy.Dispose()

        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    Private Sub CtlMapPropertiesVert1_Event_AddMapToMapSet(ByVal sender As Object) Handles CtlMapPropertiesVert1.Event_AddMapToMapSet
        Try

            AddMapToMapSet()
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    Private Sub CtlMapPropertiesVert1_Event_MakeAssignments(ByVal sender As Object) Handles CtlMapPropertiesVert1.Event_MakeAssignments
        Try

            ' The Using block disposes the assignments dialog when it closes, even if showing it
            ' throws.
            Using frm As New frmMapAssignments
                frm.StartPosition = FormStartPosition.CenterParent
                frm.SystemReference = SystemReference
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            eh.HandleException(ex)

        End Try
    End Sub

    Private Sub CtlMapPropertiesVert1_Event_MapRenamed(ByVal sender As Object, ByVal newmapref As SMMapReference, ByVal oldmapname As String) Handles CtlMapPropertiesVert1.Event_MapRenamed
        Try
            ' The current surface is saved under the new URI and reloaded from it so that the
            ' surface works on the renamed file.
            MapSurface1.SaveAs(newmapref.MapURI)
            MapSurface1.LoadFromFile(newmapref.MapURI)
            ' The stale cache entry is looked up by the old map name here, whereas the delete and
            ' reset handlers remove cache entries by MapURI.
            If MapSurface1.CachedSites.ContainsKey(oldmapname) Then
                MapSurface1.CachedSites.Remove(oldmapname)
            End If
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    Private Sub CtlMapPropertiesVert1_NewMap(ByVal sender As Object) Handles CtlMapPropertiesVert1.Event_NewMap
        Try
            Dim newm As frmNewMap
            ' Submap is the default; only a selected system makes the new map Global.
            Dim newmapdes As MapDesignation = MapDesignation.Submap
            newm = New frmNewMap
            newm.StartPosition = FormStartPosition.CenterParent
            newm.SystemReference = SystemReference
            If newm.ShowDialog = Windows.Forms.DialogResult.OK Then
                If newm.NewMapParams.Initialized Then
                    ' The designation comes from SystemReference.SelectedObject, while NewSMPMap
                    ' attaches the map to this control's SelectedObject property.
                    If SystemReference IsNot Nothing AndAlso SystemReference.SelectedObject IsNot Nothing Then
                        If TypeOf SystemReference.SelectedObject Is IMSCore.CoreFramework.IMMSSystem Then
                            newmapdes = MapDesignation.Global
                        ElseIf TypeOf SystemReference.SelectedObject Is IMSCore.CoreFramework.SiteBase Then
                            newmapdes = MapDesignation.Submap
                        ElseIf TypeOf SystemReference.SelectedObject Is IMSCore.CoreFramework.ControllerBase Then
                            newmapdes = MapDesignation.Submap
                        End If
                    End If
                    ' The file is named after the name entered in the dialog and placed in the
                    ' active database's maps folder with the .smp extension.
                    Dim npath As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase & "\" & newm.NewMapParams.Name & ".smp"
                    NewSMPMap(npath, newmapdes)
                End If
            End If
            newm.Dispose()
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub


    Private Sub CtlMapPropertiesVert1_Event_DeleteMap(ByVal sender As Object, ByVal mapref As SMMapReference) Handles CtlMapPropertiesVert1.Event_DeleteMap
        Try
            ' The map leaves the set and is no longer kept open on the surface.
            mapref.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.DeletedFromSystem
            MapSurface1.CachedSites.Remove(mapref.MapURI)
            ' Passing Nothing clears the properties panel, since the deleted map is no longer a
            ' valid selection.
            CtlMapPropertiesVert1.Populate(Nothing)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    Public Property SystemReference() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return _system
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.IMMSSystem)
            ' Assigning the WithEvents field moves event handling to the new system, and the child
            ' controls are handed the same system so all panels share one source.
            Me._system = Value
            Me.CtlMapPropertiesVert1.SystemReference = Value
            Me.CtlLayers1.SystemReference = Value
            Me.CtlMapLinker1.SystemReference = Value
            Me.CtlDrawingToolbar1.ClientDB = Value
        End Set
    End Property
    Public Sub PopulateMapRef(ByVal mr As SMMapReference)
        Try
            CtlMapPropertiesVert1.Populate(mr)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sizes the group named ContainerGroup to fill whatever height of the explorer bar is left
    ''' after every group's header and item area, clamping the result at zero.
    ''' </summary>
    Private Sub FixContainerGroupSize()
        Try
            Dim icont As Integer = 0
            Dim icountgrp As Integer = 0
            Dim iexpanpg As Integer = 0
            Dim ingrptitleheight As Integer
            Dim iexpanpgtitleheight As Integer
            ' For example, with a bar 600 high, a first-group offset of 5, one normal group with
            ' item area 100 and header 20, a container group with header 20, and another normal
            ' group with item area 80 and header 20, the used height is 240 + 20 + 4 (latched
            ' difference) = 264, leaving 336.
            For Each item As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup In UltraExplorerBar1.Groups
                iexpanpgtitleheight = 0
                ingrptitleheight = 0
                If item.UIElement IsNot Nothing Then
                    ' The first group with a UI element sets the top offset that is then added
                    ' once per group and once more after the loop.
                    If icountgrp = 0 Then
                        icountgrp = item.UIElement.Rect.Top - (UltraExplorerBar1.UIElement.Rect.Top)
                    End If
                    ' Normal groups contribute their outer item-area height; control-container
                    ' groups only contribute their header, since their item height is what is
                    ' being computed.
                    If Not item.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer Then
                        Dim iep As Infragistics.Win.UIElement = item.UIElement.GetDescendant(GetType(Infragistics.Win.UltraWinExplorerBar.ItemAreaOuterUIElement))
                        If iep IsNot Nothing Then
                            Dim p As Infragistics.Win.UltraWinExplorerBar.ItemAreaOuterUIElement = CType(iep, Infragistics.Win.UltraWinExplorerBar.ItemAreaOuterUIElement)
                            ingrptitleheight = p.Rect.Height

                        End If
                    Else
                        Dim innerElement As Infragistics.Win.UIElement = item.UIElement.GetDescendant(GetType(Infragistics.Win.UltraWinExplorerBar.ItemAreaInnerUIElement))
                        Dim outerElement As Infragistics.Win.UIElement = item.UIElement.GetDescendant(GetType(Infragistics.Win.UltraWinExplorerBar.ItemAreaOuterUIElement))
                        If (innerElement IsNot Nothing) AndAlso (outerElement IsNot Nothing) Then
                            Dim outerArea As Infragistics.Win.UltraWinExplorerBar.ItemAreaOuterUIElement = CType(outerElement, Infragistics.Win.UltraWinExplorerBar.ItemAreaOuterUIElement)
                            Dim innerArea As Infragistics.Win.UltraWinExplorerBar.ItemAreaInnerUIElement = CType(innerElement, Infragistics.Win.UltraWinExplorerBar.ItemAreaInnerUIElement)
                            ' The outer-minus-inner height is measured on each pass until it first
                            ' comes out positive, then kept.
                            If m_bIsMapsRestored = False Then
                                m_iDiffBetweenHeaderImageHgt = outerArea.Rect.Height - innerArea.Rect.Height
                                If m_iDiffBetweenHeaderImageHgt > 0 Then
                                    m_bIsMapsRestored = True
                                End If
                            End If

                        End If

                    End If
                    Dim iep2 As Infragistics.Win.UIElement = item.UIElement.GetDescendant(GetType(Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroupHeaderUIElement))
                    If iep2 IsNot Nothing Then
                        Dim p2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroupHeaderUIElement = CType(iep2, Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroupHeaderUIElement)
                        iexpanpgtitleheight = p2.Rect.Height
                    End If
                End If
                icont += ingrptitleheight + iexpanpgtitleheight
                iexpanpg += icountgrp
            Next
            iexpanpg += icountgrp

            icont += iexpanpg + m_iDiffBetweenHeaderImageHgt
            Dim iv As Integer = UltraExplorerBar1.UIElement.Rect.Height - icont
            ' A negative remainder means the other groups already fill the bar, so the container
            ' collapses to zero instead of taking a negative height.
            If iv < 0 Then
                UltraExplorerBar1.Groups("ContainerGroup").Settings.ContainerHeight = 0
            Else
                UltraExplorerBar1.Groups("ContainerGroup").Settings.ContainerHeight = iv

            End If
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            ' The Layers group is hidden and the drawing controls start disabled until an edit
            ' mode is published through MapSurface_ActiveSiteChanged.
            UltraExplorerBar1.GroupSettings.NavigationAllowHide = Infragistics.Win.DefaultableBoolean.True
            UltraExplorerBar1.Groups("Layers").Visible = False

            Me.chkDrawing.Enabled = False
            Me.chkGraphicProperties.Enabled = False
            Me.CtlDrawingToolbar1.Enabled = False
            Me.pnlChangeSymbol.Enabled = False
            Me.btnMakeDefaultSize.Enabled = False
            UltraExplorerBar1.Groups("Drawing").Visible = True
            SetLanguage()
        Catch ex As Exception
            eh.HandleException(ex)
        End Try

    End Sub


    
    Private Sub chkDrawing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDrawing.CheckedChanged
        Try
            ' Each checkbox handler builds an entry with a display name, its checked state as
            ' visibility and the toolbar type, which the host uses to show or hide that toolbar.
            Dim tbe As New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry("Drawing", chkDrawing.Checked, SMDeclarations.eToolbarTypes.DrawingToolbar)
            RaiseEvent ToolbarVisibilityChanged(Me, tbe)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    Private Sub chkGraphicProperties_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGraphicProperties.CheckedChanged
        Try
            Dim tbe As New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry("Graphic Properties", chkGraphicProperties.Checked, SMDeclarations.eToolbarTypes.GraphicPropertyEditor)
            RaiseEvent ToolbarVisibilityChanged(Me, tbe)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    Private Sub chkLinkStatus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLinkStatus.CheckedChanged
        Try
            Dim tbe As New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry("Status Bar", chkLinkStatus.Checked, SMDeclarations.eToolbarTypes.StatusBar)
            RaiseEvent ToolbarVisibilityChanged(Me, tbe)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    Private Sub chkLayers_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLayers.CheckedChanged
        Try
            Dim tbe As New Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry("Layers", chkLayers.Checked, SMDeclarations.eToolbarTypes.LayersToolbar)
            RaiseEvent ToolbarVisibilityChanged(Me, tbe)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub



    ''' <summary>
    ''' Each RefreshClient from the map surface is forwarded to the linker panel so its links for
    ''' that object are refreshed.
    ''' </summary>
    Private Sub CtlMapLinker1_Event_LinkLinkableObject(ByVal sender As Object, ByVal lo As Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableClientObject) Handles MapSurface1.RefreshClient
        Try
            Me.CtlMapLinker1.RefreshLinks(lo)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    Private Sub CtlMapPropertiesVert1_Event_FlipMapCoordinates(ByVal sender As Object, ByVal FlipX As Boolean, ByVal FlipY As Boolean) Handles CtlMapPropertiesVert1.Event_FlipMapCoordinates
        Try

            ' The flip flags are passed straight to the surface, which converts the map
            ' coordinates along the chosen axes.
            MapSurface1.ConvertMapCoordinates(FlipX, FlipY)
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    Private Sub btnMakeDefaultSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeDefaultSize.Click
        Try
            ' Only a selected block reference can set a default size; other selections or no
            ' selection show a message and stop.
            Dim obj As SMGraphicObject = MapSurface1.SelectedObject
            If obj IsNot Nothing Then
                If TypeOf obj Is SMBlockReference Then
                    Dim blkref As SMBlockReference = CType(obj, SMBlockReference)
                    Dim grect As RectangleF = obj.Rectangle
                    ' The block's current rectangle size becomes the library default for its block
                    ' name and is persisted, so later inserts through MapSurface_InsertBlock use
                    ' it.
                    MapSurface1.ActiveSite.Database.BlockLibrary.SetBlockSize(blkref.BlockDef.BlockName, grect.Size)
                    MapSurface1.SaveMapBlockSizes()
                Else
                    MessageBox.Show("The selected object is not a Map Object", "Map Object Size", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                MessageBox.Show("Please select a sample map object in the drawing.", "Map Object Size", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user replace the picture of the selected block's definition with an image file.
    ''' </summary>
    Private Sub picBlkDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, btnChangeSymbol.Click
        Try
            Dim obj As SMGraphicObject = MapSurface1.SelectedObject
            If obj IsNot Nothing Then
                If TypeOf obj Is SMBlockReference Then
                    Dim blkref As SMBlockReference = CType(obj, SMBlockReference)
                    Using dlg As New OpenFileDialog()
                        dlg.Filter = "Image Files(*.BMP;*.JPG;*.GIF;*.PNG)|*.BMP;*.JPG;*.GIF;*.PNG"
                        dlg.FilterIndex = 4
                        dlg.InitialDirectory = MapSurface1.GetProjectPath
                        dlg.Multiselect = False
                        Dim ret As DialogResult = dlg.ShowDialog()
                        ' Anything but Cancel or No counts as confirmation, and the file must
                        ' still exist on disk.
                        If Not ret = Windows.Forms.DialogResult.Cancel And Not ret = Windows.Forms.DialogResult.No Then
                            If dlg.FileName.Length > 0 Then
                                If System.IO.File.Exists(dlg.FileName) Then
                                    Try
                                        Using fbitmap As New Bitmap(dlg.FileName)
                                            ' Both sides must be under 200 pixels, for example 150
                                            ' by 180 is accepted while 250 by 100 is silently
                                            ' ignored.
                                            If (fbitmap.Size.Width < 200) And (fbitmap.Size.Height < 200) Then
                                                ' A separate Bitmap is created for the definition
                                                ' because fbitmap is disposed at the end of the
                                                ' Using block; the icon is built from fbitmap's
                                                ' handle before that happens.
                                                blkref.BlockDef.Image = New Bitmap(dlg.FileName)
                                                blkref.BlockDef.Icon = Icon.FromHandle(fbitmap.GetHicon)
                                            End If
                                        End Using
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, btnChangeSymbol.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    End Try

                                End If
                            End If
                        End If
                    End Using
                End If
            End If
        Catch

        End Try
    End Sub


    ' ------------------------------------------------
    Private Sub CtlDrawingToolbar1_CreateCommand(ByVal sender As Object) Handles CtlDrawingToolbar1.CreateCommand
        Try
            ' Same rule as block insertion: commands only run in Edit mode, otherwise a translated
            ' unlock message is shown.
            If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.Edit Then

                ' The toolbar passes the command name as the sender, hence the conversion to
                ' String.
                MapSurface1.CreateCommand(CStr(sender))

            Else
                MessageBox.Show(SystemReference.TranslateMapItem("MPCT_ULTOED_142"), SystemReference.TranslateMapItem("MPCT_UNLOCK_141"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

    Private Sub CtlDrawingToolbar1_AddNewBlockDef(ByVal bdef As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMBasicBlockDefinition) Handles MapSurface1.RefreshDrawingToolbar
        Try
            ' A newly defined block is added to the toolbar and its create buttons rebuilt so it
            ' can be inserted straight away.
            CtlDrawingToolbar1.AddNewBlockDef(bdef)
            CtlDrawingToolbar1.AddCreateButtons()
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

  
    ' ------------------------------------------------


    Private Sub m_MapSurface_SelectionChanged(ByVal sender As Object, ByVal e As Fenlazo.Surveyor.SurveyorGraphics.SMapControls.SelectionChangedEventArgs) Handles MapSurface1.SelectionChanged
        Try



            ' The last item of the current selection drives the panel; for example three selected
            ' objects give index 2, and an empty selection gives -1 and clears everything.
            Dim sobjIndex As Integer = CInt(e.CurrentSelection.Count - 1)
            If sobjIndex < 0 Then
                Me.lastselgrpop = Nothing
                Me.PictureBox1.Enabled = False
                Me.btnMakeDefaultSize.Enabled = False
                Me.pnlChangeSymbol.Enabled = False
                Me.PictureBox1.Image = Nothing
                Exit Sub
            End If
            Dim sobj As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject
            sobj = e.CurrentSelection.Item(sobjIndex)
            If sobj IsNot Nothing Then
                If TypeOf sobj Is SMBlockReference Then
                    ' Remembered so MapSurface_ActiveSiteChanged can later re-evaluate the
                    ' change-symbol panel for this object.
                    lastselgrpop = sobj
                    With CType(sobj, SMBlockReference)
                        Me.PictureBox1.Image = CType(.BlockDef.Image, Image)
                    End With
                    ' Simple-type blocks allow changing the symbol and setting a default size;
                    ' other block types only allow setting a default size.
                    If CType(sobj, SMBlockReference).BlockDef.Type = eBlockDefType.eSimpleType Then
                        Me.PictureBox1.Enabled = True
                        Me.pnlChangeSymbol.Enabled = True
                        Me.btnMakeDefaultSize.Enabled = True
                        Me.PictureBox1.Image = CType(CType(sobj, SMBlockReference).BlockDef.Image, Image)

                    Else
                        Me.PictureBox1.Enabled = False
                        Me.pnlChangeSymbol.Enabled = False
                        Me.btnMakeDefaultSize.Enabled = True
                        Me.PictureBox1.Image = Nothing
                    End If
                    ' Outside Edit mode all three controls are disabled again, whatever the block
                    ' type.
                    If MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.Edit Then
                        Me.PictureBox1.Enabled = False
                        Me.pnlChangeSymbol.Enabled = False
                        Me.btnMakeDefaultSize.Enabled = False
                    End If
                    
                Else
                    lastselgrpop = Nothing
                    Me.PictureBox1.Image = Nothing
                    Me.PictureBox1.Enabled = False
                    Me.btnMakeDefaultSize.Enabled = False
                    Me.pnlChangeSymbol.Enabled = False
                End If
            Else
                lastselgrpop = Nothing
                Me.PictureBox1.Enabled = False
                Me.pnlChangeSymbol.Enabled = False
                Me.PictureBox1.Image = Nothing
                Me.btnMakeDefaultSize.Enabled = False
            End If
        Catch ex As Exception
            eh.HandleException(ex)
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Handles a map reset from the properties panel by detaching the map from the selected
    ''' controller or site, dropping its cached site and asking the system to refresh maps.
    ''' </summary>
    Private Sub _system_MapRefChanged(ByVal sender As Object, ByVal mr As SMMapReference) Handles CtlMapPropertiesVert1.Event_ResetMap
        Try
            If SelectedObject IsNot Nothing Then
                ' When the system itself is selected, nothing is detached, cleared or refreshed.
                If Not TypeOf SelectedObject Is IMSCore.CoreFramework.IMMSSystem Then
                    If TypeOf SelectedObject Is IMSCore.CoreFramework.ControllerBase Then
                        CType(SelectedObject, IMSCore.CoreFramework.ControllerBase).MapReference = Nothing
                        ' The cached site is keyed by the map's URI, so removing it makes the
                        ' surface reload that map the next time it is needed.
                        If Me.MapSurface1.CachedSites.ContainsKey(mr.MapURI) Then
                            Me.MapSurface1.CachedSites.Remove(mr.MapURI)

                        End If
                        _system.SignalMapRefresh()
                    ElseIf TypeOf SelectedObject Is IMSCore.CoreFramework.SiteBase Then
                        CType(SelectedObject, IMSCore.CoreFramework.SiteBase).MapReference = Nothing
                        If Me.MapSurface1.CachedSites.ContainsKey(mr.MapURI) Then
                            Me.MapSurface1.CachedSites.Remove(mr.MapURI)

                        End If
                        _system.SignalMapRefresh()
                    End If

                End If
            End If
        Catch ex As Exception
            eh.HandleException(ex)
        End Try
    End Sub

End Class
