' Provides a toolbar user control for a MapSurface. It selects and toggles layers, switches map
' modes, manages named views, edits path graphics, and raises file events so the host can load,
' save, create or import maps. LinkToMapSurfaceControl fills the layer combo and views menu and
' subscribes to the surface's view, selection and map-loaded events. Vertex-mode state lives in
' MapEditModeMGR: a button click changes it, redraws the local buttons, publishes the change, and
' then ignores its own echo. Option Compare Text makes string =, Select Case and Like
' case-insensitive throughout.
Option Compare Text
Imports Fenlazo.Surveyor.SurveyorGraphics
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.SMapControls
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics.Controls
''' <summary>
''' Implements IConfigureToolbars by raising ConfigureToolbars from the right-click menu, and
''' IMapTranslation by passing translation keys through to the client database when one is set.
''' </summary>
Public Class smgopcontrol
    Implements IConfigureToolbars, IMapTranslation


#Region "Class Variables"
    ''' <summary>
    ''' The path-editing buttons are created in code, not by the designer. InitializePathEditButtons
    ''' gives them images, command strings, tooltips, sizes and a parent panel, and attaches their
    ''' Click handlers with AddHandler rather than with Handles clauses.
    ''' </summary>
    Friend WithEvents m_btnVertexMode As ctlCommandButton = New ctlCommandButton
    Friend WithEvents m_btnSegmentMode As ctlCommandButton = New ctlCommandButton
    Friend WithEvents m_btnAddPoint As New ctlCommandButton
    ''' <summary>
    ''' Has no Click handler. Sized 5 by 5 and docked left with the other path buttons, it only
    ''' opens a small gap between the vertex-mode group and the close/convert group.
    ''' </summary>
    Private m_btnSpacer As ctlCommandButton = New ctlCommandButton
    Friend WithEvents m_btnClosePolyline As ctlCommandButton = New ctlCommandButton
    Friend WithEvents m_btnConvertToSpline As ctlCommandButton = New ctlCommandButton
    Friend WithEvents m_btnConvertToPolyline As ctlCommandButton = New ctlCommandButton
    Friend WithEvents m_btnAddGraphicsPath As New ctlCommandButton
    Dim m_DB As SMSite
    Dim m_ClientDB As IFenlazoCentralDatabase
    Dim m_blnProgrammaticComboChangeInProgress As Boolean
    Dim m_blnLayerStateButtonVisiblityProperty As Boolean
    Private m_LinearProps As String
    Private m_Site As SMIniEntries = New SMIniEntries
    '***
    '* ContextMenus
    '***
    Private numarraycm As ContextMenu = New ContextMenu
    ''' <summary>
    ''' viewcm holds the single Configure Toolbars item shown on a right-click over the toolbar.
    ''' numarraycm is cleared and rebuilt by AddViewMenuItems as the named-views menu.
    ''' </summary>
    Private viewcm As ContextMenu = New ContextMenu
    Dim InEditMode As Boolean = False
    Dim m_OLDSTYLE As SMGraphicStyle = New SMGraphicStyle
    Dim bJRC As Boolean = False
    Dim m_bVisible As Boolean = True
    ''' <summary>
    ''' Starts True, so LayerCombo_Change applies a newly selected layer. Setting it to False turns
    ''' a combo change into a purely visual update.
    ''' </summary>
    Private m_ComboChanging As Boolean = True

    'Layer Property Bitmaps
    Dim iconLayerOn As Bitmap
    ''' <summary>
    ''' LoadIcons fills these bitmaps from embedded resources. A field whose resource is not found
    ''' stays Nothing; SetLayerButtonStateOn and SetLayerButtonStateOff check for that before
    ''' assigning an image.
    ''' </summary>
    Dim iconLayerOff As Bitmap
    Dim iconAddGraphicsPath As Bitmap
    Dim iconAddPoint As Bitmap
    Dim iconEditPoints As Bitmap
    Dim iconEditSegments As Bitmap
    Dim iconClose As Bitmap
    Dim iconConvertToPolyline As Bitmap
    Dim iconConvertToSpline As Bitmap
    Dim iconClosePolyline As Bitmap
    Dim ToggleLGs As Bitmap
    Dim ToggleCGs As Bitmap
    Dim ToggleSGs As Bitmap

    Dim NamedViewsRequested As Boolean
    ''' <summary>
    ''' Background colour a boundary toggle button gets while its boundaries are shown.
    ''' SystemColors.Control marks the hidden state.
    ''' </summary>
    Dim clrMyColorTheme As Color = Color.SeaGreen

#End Region
    ''' <summary>
    ''' Defaults to SMapDefault, the only value for which CustomizeGraphicPropertiesToolbar chooses
    ''' file-button visibility by edit mode. Any other value hides those buttons.
    ''' </summary>
    Private m_MapStatusPanelType As MapStatusPanelType_e = MapStatusPanelType_e.SMapDefault
    ''' <summary>
    ''' Instance used to call PublishGlobalVertexModeChange with Me as sender.
    ''' VertexModeChangedHandler compares that sender with Me so this control skips its own
    ''' broadcasts.
    ''' </summary>
    Private WithEvents m_MapEditModeMGR As MapEditModeMGR = New MapEditModeMGR


#Region "Class Properties"

    ''' <summary>
    ''' The setter stores the value before anything else, so CustomizeGraphicPropertiesToolbar
    ''' already sees the new type. Only CustomForm triggers an immediate re-customisation; other
    ''' values take effect on the next edit-mode change.
    ''' </summary>
    Public Property MapStatusPanelType() As MapStatusPanelType_e
        Get
            Return m_MapStatusPanelType
        End Get
        Set(ByVal Value As MapStatusPanelType_e)
            m_MapStatusPanelType = Value
            Try
                If Value = MapStatusPanelType_e.CustomForm Then
                    Me.CustomizeGraphicPropertiesToolbar(eMapHostApplicationMode.EditMode)
                End If
            Catch ex As Exception
                Me.ExHandler.HandleException(ex, True)
            End Try
        End Set
    End Property

#End Region

#Region "Form Validation"

    ''' <summary>
    ''' Its RefreshAllLayers event reaches RefreshAllLayersHandler, which reloads the combo and
    ''' recolours the toggle buttons unless this control sent the refresh.
    ''' </summary>
    Private WithEvents m_LayMGR As LayerMGR = New LayerMGR

#End Region

    ' Layer Combo Box 
    Private Sub m_LayerCombo_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Event SetGraphicStyle(ByVal sender As Object)

    ''' <summary>
    ''' One instance is created with the control and reused each time the edit-views dialog opens,
    ''' so it must stay usable after ShowDialog returns.
    ''' </summary>
    Private WithEvents m_frmViews As frmViews = New frmViews

#Region "Class Variables"
    Private WithEvents m_SMapControl As MapSurface
#End Region

    Private m_ClientDatabase As IFenlazoCentralDatabase
    ''' <summary>
    ''' Every handler in the class reports failures through ExHandler. The argument labels this
    ''' control as the source; the ExHandler property can swap in another handler.
    ''' </summary>
    Private m_ExHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("SMapGraphicObjectProperties")

#Region "Control-Specific - Manage Layers"

#Region "Layer Manager"
    '***
    '* Layer Manager
    '***
    Private WithEvents m_LMGR As LayerMGR = New LayerMGR
    ''' <summary>
    ''' Assigned a new form each time the add-layer dialog opens. Being WithEvents, its NewLayer
    ''' event is routed to m_frmAddNewLayer_NewLayer while that instance is the current one.
    ''' </summary>
    Private WithEvents m_frmAddNewLayer As frmAddNewLayer
#End Region

#End Region

#Region "Constructors"
    ''' <summary>
    ''' The three styles make the control paint itself fully in WM_PAINT into a back buffer, which
    ''' avoids flicker while buttons change colour and image.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        InitializeComponent()
        Dim ctl As Control
        Try
            ' Attaches the toolbar buttons, the layer combo and the MapEditModeMGR/LayerMGR
            ' notifications before any state is built, so later setup steps can already raise
            ' events that reach their handlers.
            Me.HookControlEvents()
            ' Only direct children that are buttons, combo boxes or panels get the right-click
            ' handler. Controls nested inside a panel do not open the Configure Toolbars menu
            ' themselves.
            For Each ctl In Me.Controls
                If TypeOf ctl Is Button Or TypeOf ctl Is ComboBox Or TypeOf ctl Is Panel Then
                    AddHandler ctl.MouseDown, AddressOf Me.Control_MouseDown
                End If
            Next
            ' Must run before InitializePathEditButtons, which copies the icon fields onto the
            ' path buttons. If the order were reversed, those buttons would get Nothing as their
            ' image.
            Me.LoadIcons()
            Me.viewcm.MenuItems.Clear()
            Me.viewcm.MenuItems.Add(New MenuItem("Configure Toolbars", New EventHandler(AddressOf Me.ConfigureToolbars_Click)))
            ' LoadComboLayers later sets Sorted to False before filling the list, so its own
            ' system-then-user order is what the user sees.
            Me.cboLayers.Sorted = True
            Me.InitializePathEditButtons()
            ' Path editing, the add-path button, selection filter, point zoom and named views
            ' start hidden. SelectionChangedHandler shows the path panel and add-path button when
            ' a single path or shape is selected in EditMode.
            Me.panelLayerVisibility.Visible = False
            Me.m_btnAddGraphicsPath.Visible = False
            Me.panCustom.Visible = False
            Me.btnSelectionFilter.Visible = False
            Me.btnZoomPoint.Visible = False
            Me.btnNamedViews.Visible = False
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Subscribes toolbar controls and the edit-mode and layer managers with AddHandler. Calling
    ''' this twice would attach every handler twice and run each click twice.
    ''' </summary>
    Private Sub HookControlEvents()
        Try
            AddHandler Me.cboLayers.SelectedIndexChanged, AddressOf Me.LayerCombo_Change
            AddHandler Me.btnLayerState.Click, AddressOf Me.LayerState_Click
            AddHandler Me.btnToggleLGs.Click, AddressOf Me.btnToggleLGs_Click
            AddHandler Me.btnToggleCTLRs.Click, AddressOf Me.btnToggleCTLRs_Click
            AddHandler Me.btnLoad.Click, AddressOf Me.btnLoad_Click
            AddHandler Me.btnSaveAs.Click, AddressOf Me.btnSaveAs_Click
            AddHandler Me.btnNewMap.Click, AddressOf Me.btnNewMap_Click
            AddHandler Me.btnPan.Click, AddressOf Me.btnPan_Click
            AddHandler Me.btnNamedViews.Click, AddressOf Me.btnNamedViews_Click
            AddHandler Me.btnSelect.Click, AddressOf Me.btnSelect_Click
            AddHandler Me.btnSelectionFilter.Click, AddressOf Me.btnSelectionFilter_Click
            AddHandler Me.btnImport.Click, AddressOf Me.btnImport_Click
            AddHandler Me.btnZoomExtents.Click, AddressOf Me.btnZoomExtents_Click
            AddHandler Me.btnZoomPoint.Click, AddressOf Me.btnZoomPoint_Click
            AddHandler Me.btnZoomWindow.Click, AddressOf Me.LoadWindowView
            AddHandler Me.btnLayerAdd.Click, AddressOf Me.AddLayer
            AddHandler Me.btnLayerDelete.Click, AddressOf Me.RemoveLayer
            AddHandler Me.btnRenameLayer.Click, AddressOf Me.RenameLayerName
            AddHandler MapEditModeMGR.PublishMapEditMode, AddressOf Me.MapEditModeChanged
            AddHandler MapEditModeMGR.PublishSystemProgramType, AddressOf Me.SystemProgramTypeHandler
            AddHandler MapEditModeMGR.PublishVertexModeChanged, AddressOf Me.VertexModeChangedHandler
            AddHandler LayerMGR.RefreshAllLayers, AddressOf Me.RefreshAllLayersHandler
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Layer Operations - Add/Delete/Rename"
    ''' <summary>
    ''' A fresh dialog is built for every request. InitForm receives the active database and
    ''' ClientDB is set before the modal ShowDialog. Any NewLayer events raised while the dialog is
    ''' open are handled through the WithEvents field. Once it closes, the layer list is refreshed
    ''' and the form disposed.
    ''' </summary>
    Private Sub ShowAddNewLayerForm()
        Try
            m_frmAddNewLayer = New frmAddNewLayer
            m_frmAddNewLayer.InitForm(CurrentSMapSurface.ActiveSite.Database)
            m_frmAddNewLayer.ClientDB = ClientDB
            m_frmAddNewLayer.ShowDialog()
            Me.m_LMGR.RefreshLayers(Me)
            m_frmAddNewLayer.Dispose()
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Path Editing"
    ''' <summary>
    ''' Assigns icons, command strings and tooltips, then docks and sizes the buttons inside
    ''' SuspendLayout/ResumeLayout so the panel is laid out once. The Command strings are what
    ''' VertexSegmentMode_Click switches on, so they must stay in step with its Case labels.
    ''' </summary>
    Protected Sub InitializePathEditButtons()
        Dim buttons() As ctlCommandButton
        Try
            Me.m_btnVertexMode.Image = Me.iconEditPoints
            Me.m_btnSegmentMode.Image = Me.iconEditSegments
            Me.m_btnAddPoint.Image = Me.iconAddPoint
            Me.m_btnClosePolyline.Image = Me.iconClosePolyline
            Me.m_btnConvertToPolyline.Image = Me.iconConvertToPolyline
            Me.m_btnConvertToSpline.Image = Me.iconConvertToSpline
            Me.m_btnAddGraphicsPath.Image = Me.iconAddGraphicsPath
            AddHandler Me.m_btnVertexMode.Click, AddressOf Me.VertexSegmentMode_Click
            AddHandler Me.m_btnSegmentMode.Click, AddressOf Me.VertexSegmentMode_Click
            AddHandler Me.m_btnAddPoint.Click, AddressOf Me.m_btnAddPoint_Click
            AddHandler Me.m_btnClosePolyline.Click, AddressOf Me.m_btnClosePolyline_Click
            AddHandler Me.m_btnConvertToPolyline.Click, AddressOf Me.m_btnConvertToPolyline_Click
            AddHandler Me.m_btnConvertToSpline.Click, AddressOf Me.m_btnConvertToSpline_Click
            AddHandler Me.m_btnAddGraphicsPath.Click, AddressOf Me.m_btnAddGraphicsPath_Click
            Me.m_btnVertexMode.Command = "Poly Vertex Mode"
            Me.m_btnSegmentMode.Command = "Poly Segment Mode"
            Me.m_btnAddPoint.Command = "Poly Add Vertex"
            Me.m_btnClosePolyline.Command = "Close Polyline"
            Me.m_btnConvertToPolyline.Command = "Convert To Polyline"
            Me.m_btnConvertToSpline.Command = "Convert To Spline"
            Me.m_btnAddGraphicsPath.Command = "Add Graphics Path(s)"
            Me.tTipsEditPoly.SetToolTip(Me.m_btnVertexMode, "Point Mode")
            Me.tTipsEditPoly.SetToolTip(Me.m_btnSegmentMode, "Segment Mode")
            Me.tTipsEditPoly.SetToolTip(Me.m_btnAddPoint, "Add Point Mode")
            Me.tTipsEditPoly.SetToolTip(Me.m_btnClosePolyline, "Close Polyline")
            Me.tTipsEditPoly.SetToolTip(Me.m_btnConvertToPolyline, "Convert To Polyline")
            Me.tTipsEditPoly.SetToolTip(Me.m_btnConvertToSpline, "Convert To Spline")
            Me.tTipsEditPoly.SetToolTip(Me.m_btnAddGraphicsPath, "AddGraphics Path")
            ' WinForms docks children starting from the last one in the Controls collection.
            ' Listing the buttons in reverse places them, left to right, as vertex, segment, add
            ' point, spacer, close polyline, convert to polyline.
            buttons = New ctlCommandButton() {Me.m_btnConvertToPolyline, Me.m_btnClosePolyline, Me.m_btnSpacer, Me.m_btnAddPoint, Me.m_btnSegmentMode, Me.m_btnVertexMode}
            Me.SuspendLayout()
            Me.m_btnVertexMode.Dock = DockStyle.Left
            Me.m_btnSegmentMode.Dock = DockStyle.Left
            Me.m_btnAddPoint.Dock = DockStyle.Left
            Me.m_btnSpacer.Dock = DockStyle.Left
            Me.m_btnClosePolyline.Dock = DockStyle.Left
            Me.m_btnConvertToPolyline.Dock = DockStyle.Left
            Me.m_btnAddGraphicsPath.Dock = DockStyle.Left
            Me.m_btnVertexMode.Height = 22
            Me.m_btnVertexMode.Width = 22
            Me.m_btnSegmentMode.Height = 22
            Me.m_btnSegmentMode.Width = 22
            Me.m_btnAddPoint.Width = 22
            Me.m_btnAddPoint.Height = 22
            Me.m_btnSpacer.Width = 5
            Me.m_btnSpacer.Height = 5
            Me.m_btnClosePolyline.Width = 22
            Me.m_btnClosePolyline.Height = 22
            Me.m_btnConvertToPolyline.Width = 22
            Me.m_btnConvertToPolyline.Height = 22
            Me.m_btnConvertToSpline.Width = 22
            Me.m_btnConvertToSpline.Height = 22
            Me.m_btnAddGraphicsPath.Height = 22
            Me.m_btnAddGraphicsPath.Width = 22
            Me.panCustom.Controls.AddRange(buttons)
            ' The add-graphics-path button lives in panPathOps, not panCustom. Its visibility
            ' therefore depends on both panPathOps (set by CustomizeGraphicPropertiesToolbar) and
            ' its own Visible flag (set by SelectionChangedHandler).
            Me.panPathOps.Controls.Add(Me.m_btnAddGraphicsPath)
            Me.ResumeLayout()
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles add-vertex mode. From AddVertex it goes to None; from None, Segment or Vertex it
    ''' goes to AddVertex. Example: in Segment mode one click selects AddVertex and a second click
    ''' clears every mode.
    ''' </summary>
    Private Sub m_btnAddPoint_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TypeOf sender Is ctlCommandButton Then
                Dim btn As ctlCommandButton = CType(sender, ctlCommandButton)
                Select Case MapEditModeMGR.CurrentVertexMode
                    Case eVertexMode.AddVertex
                        MapEditModeMGR.CurrentVertexMode = eVertexMode.None
                    Case eVertexMode.None
                        MapEditModeMGR.CurrentVertexMode = eVertexMode.AddVertex
                    Case eVertexMode.Segment
                        MapEditModeMGR.CurrentVertexMode = eVertexMode.AddVertex
                    Case eVertexMode.Vertex
                        MapEditModeMGR.CurrentVertexMode = eVertexMode.AddVertex
                End Select
                ' Local buttons are redrawn before publishing. The broadcast carries Me as sender,
                ' so this control's VertexModeChangedHandler skips the echo while other listeners
                ' update.
                Me.UpdateVertexModeButtons()
                Me.m_MapEditModeMGR.PublishGlobalVertexModeChange(Me, MapEditModeMGR.CurrentVertexMode)
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when not in view mode and exactly one object, a path graphic, is selected. With
    ''' two selected paths, or one shape, the click does nothing.
    ''' </summary>
    Private Sub m_btnClosePolyline_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TypeOf sender Is ctlCommandButton AndAlso _
                MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.ViewMode AndAlso _
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count = 1 AndAlso _
                TypeOf Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0) Is SMPathGraphic Then
                Dim path As SMPathGraphic = CType(Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0), SMPathGraphic)
                Me.CurrentSMapSurface.ClosePolyline(path)
                Me.CurrentSMapSurface.Invalidate()
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other path actions, this checks only the edit mode. Which selected objects get
    ''' converted is left to the map surface's ConvertToPath.
    ''' </summary>
    Private Sub m_btnConvertToPolyline_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.ViewMode Then
                Me.CurrentSMapSurface.ConvertToPath()
                Me.CurrentSMapSurface.Invalidate()
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    '***
    '* Returns false if the object is not a path or its path contains a Bezier point
    '***
    Private Function IsLinearPath(ByVal go As SMGraphicObject) As Boolean
        ' Starts as True and returns False as soon as any point type equals Bezier. Example: a
        ' path with types Start, Line, Line returns True. A path object whose GPath is Nothing
        ' returns False, and a non-path object falls through to False.
        Dim blnLinear As Boolean
        Dim path As SMPathGraphic
        Dim ptType As System.Drawing.Drawing2D.PathPointType
        Try
            blnLinear = True
            If TypeOf go Is SMPathGraphic Then
                path = CType(go, SMPathGraphic)
                If Not path.GPath Is Nothing Then
                    For Each b As Byte In path.GPath.PathTypes
                        ptType = CType(b, System.Drawing.Drawing2D.PathPointType)
                        Select Case ptType
                            Case System.Drawing.Drawing2D.PathPointType.Bezier
                                Return False
                        End Select
                    Next
                    Return blnLinear
                End If
                Return False
            End If
            blnLinear = False
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
        Return blnLinear
    End Function

    ''' <summary>
    ''' Merges the selection into its first item. It requires a non-view edit mode, more than one
    ''' selected object, and a path graphic at index 0. Example: selecting path A, path B and shape
    ''' C appends B to A, then converts C and appends it if C is then a path graphic.
    ''' </summary>
    Private Sub m_btnAddGraphicsPath_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pathToAdd As SMPathGraphic
        Dim go As SMGraphicObject
        Dim basePath As SMPathGraphic
        Dim i As Integer
        Try
            If MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.ViewMode AndAlso _
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 1 AndAlso _
                TypeOf Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0) Is SMPathGraphic Then
                basePath = CType(Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0), SMPathGraphic)
                ' Index 0 is the base path, so the loop starts at 1 and covers every other
                ' selected object in selection order.
                For i = 1 To Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count - 1
                    If TypeOf Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(i) Is SMPathGraphic Then
                        pathToAdd = CType(Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(i), SMPathGraphic)
                        ' Passing False to AddPath keeps each added path as its own figure instead
                        ' of joining it to the base path's last figure. The transformed copy and
                        ' UpdateGPath are refreshed after every addition so the base graphic
                        ' reflects the growing path.
                        basePath.GPath.AddPath(pathToAdd.GPath, False)
                        basePath.GPathTransformed = basePath.GPath
                        basePath.UpdateGPath(basePath.GPath.PathPoints, basePath.GPath.PathTypes)
                    Else
                        go = Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(i)
                        Me.CurrentSMapSurface.ConvertToPath(go)
                        If TypeOf go Is SMPathGraphic Then
                            pathToAdd = CType(go, SMPathGraphic)
                            ' A failure while appending a converted object is swallowed, so the
                            ' remaining selected objects are still merged.
                            Try
                                basePath.GPath.AddPath(pathToAdd.GPath, False)
                                basePath.GPathTransformed = basePath.GPath
                                basePath.UpdateGPath(basePath.GPath.PathPoints, basePath.GPath.PathTypes)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Converts only a single selected path whose points are all non-Bezier, as checked by
    ''' IsLinearPath. A path that already contains curve points is left alone.
    ''' </summary>
    Private Sub m_btnConvertToSpline_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.ViewMode AndAlso _
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count = 1 AndAlso _
                TypeOf Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0) Is SMPathGraphic Then
                Dim go As SMGraphicObject = CType(Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0), SMPathGraphic)
                If Me.IsLinearPath(go) Then
                    Me.CurrentSMapSurface.ConvertToSpline(go)
                    Me.CurrentSMapSurface.Invalidate()
                End If
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both the vertex and segment buttons, telling them apart by their Command string.
    ''' Option Compare Text makes the Case match case-insensitive. Senders that are not
    ''' ctlCommandButton, or that have no Command, are ignored.
    ''' </summary>
    Private Sub VertexSegmentMode_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim btn As ctlCommandButton
        Dim strCommand As String
        Try
            If TypeOf sender Is ctlCommandButton Then
                btn = CType(sender, ctlCommandButton)
                If Not btn.Command Is Nothing AndAlso TypeOf btn.Command Is String Then
                    strCommand = btn.Command
                    ' Each button turns its own mode on from any other mode, and turns it off
                    ' (None) when already active. Example: Vertex then segment click gives
                    ' Segment; a second segment click gives None.
                    Select Case strCommand
                        Case "Poly Vertex Mode"
                            Select Case MapEditModeMGR.CurrentVertexMode
                                Case eVertexMode.AddVertex
                                    MapEditModeMGR.CurrentVertexMode = eVertexMode.Vertex
                                Case eVertexMode.None
                                    MapEditModeMGR.CurrentVertexMode = eVertexMode.Vertex
                                Case eVertexMode.Segment
                                    MapEditModeMGR.CurrentVertexMode = eVertexMode.Vertex
                                Case eVertexMode.Vertex
                                    MapEditModeMGR.CurrentVertexMode = eVertexMode.None
                            End Select
                            Me.UpdateVertexModeButtons()
                            Me.m_MapEditModeMGR.PublishGlobalVertexModeChange(Me, MapEditModeMGR.CurrentVertexMode)
                        Case "Poly Segment Mode"
                            Select Case MapEditModeMGR.CurrentVertexMode
                                Case eVertexMode.AddVertex
                                    MapEditModeMGR.CurrentVertexMode = eVertexMode.Segment
                                Case eVertexMode.None
                                    MapEditModeMGR.CurrentVertexMode = eVertexMode.Segment
                                Case eVertexMode.Segment
                                    MapEditModeMGR.CurrentVertexMode = eVertexMode.None
                                Case eVertexMode.Vertex
                                    MapEditModeMGR.CurrentVertexMode = eVertexMode.Segment
                            End Select
                            Me.UpdateVertexModeButtons()
                            Me.m_MapEditModeMGR.PublishGlobalVertexModeChange(Me, MapEditModeMGR.CurrentVertexMode)
                    End Select
                End If
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the three mode buttons consistent with CurrentVertexMode. At most one is pressed and
    ''' coloured LightYellow; in None all three show the system control colour and are unpressed.
    ''' </summary>
    Private Sub UpdateVertexModeButtons()
        Try
            Select Case MapEditModeMGR.CurrentVertexMode
                Case eVertexMode.None
                    Me.m_btnAddPoint.BackColor = SystemColors.Control
                    Me.m_btnVertexMode.BackColor = SystemColors.Control
                    Me.m_btnSegmentMode.BackColor = SystemColors.Control
                    Me.m_btnAddPoint.IsPressed = False
                    Me.m_btnVertexMode.IsPressed = False
                    Me.m_btnSegmentMode.IsPressed = False
                Case eVertexMode.Vertex
                    Me.m_btnAddPoint.BackColor = SystemColors.Control
                    Me.m_btnVertexMode.BackColor = Color.LightYellow
                    Me.m_btnSegmentMode.BackColor = SystemColors.Control
                    Me.m_btnAddPoint.IsPressed = False
                    Me.m_btnVertexMode.IsPressed = True
                    Me.m_btnSegmentMode.IsPressed = False
                Case eVertexMode.Segment
                    Me.m_btnAddPoint.BackColor = SystemColors.Control
                    Me.m_btnVertexMode.BackColor = SystemColors.Control
                    Me.m_btnSegmentMode.BackColor = Color.LightYellow
                    Me.m_btnAddPoint.IsPressed = False
                    Me.m_btnVertexMode.IsPressed = False
                    Me.m_btnSegmentMode.IsPressed = True
                Case eVertexMode.AddVertex
                    Me.m_btnAddPoint.BackColor = Color.LightYellow
                    Me.m_btnVertexMode.BackColor = SystemColors.Control
                    Me.m_btnSegmentMode.BackColor = SystemColors.Control
                    Me.m_btnAddPoint.IsPressed = True
                    Me.m_btnVertexMode.IsPressed = False
                    Me.m_btnSegmentMode.IsPressed = False
            End Select
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Icons"
    ''' <summary>
    ''' Scans every embedded resource name in this assembly and matches its ending against known
    ''' icon and bitmap names. Each match becomes a button image or is stored in a field for later
    ''' use. An exception from one resource stops the scan, so resources listed after it stay
    ''' unloaded.
    ''' </summary>
    Protected Sub LoadIcons()
        Dim strColl() As String
        Dim bmp As Bitmap
        Dim asm As System.Reflection.Assembly
        Dim i As Integer
        Dim ic As Icon
        Dim rootname As String
        Dim iconCount As Integer
        Dim stream1 As System.IO.Stream
        Try
            asm = System.Reflection.Assembly.GetExecutingAssembly
            rootname = asm.GetName.Name.ToString
            strColl = asm.GetManifestResourceNames
            For i = 0 To strColl.GetUpperBound(0)
                ' Like with a leading * matches any namespace prefix. Under Option Compare Text
                ' the match ignores case. The ".layerstate.ico" pattern does not match the
                ' "layerstateon" or "layerstateoff" resources, because their ending differs.
                If strColl(i) Like "*.layerstate.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    iconCount += 1
                    If Not ic Is Nothing Then
                        Me.btnLayerState.Image = ic.ToBitmap()
                    End If
                ElseIf strColl(i) Like "*.layeradd.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    iconCount += 1
                    If Not ic Is Nothing Then
                        Me.btnLayerAdd.Image = ic.ToBitmap()
                    End If
                ElseIf strColl(i) Like "*.layerdelete.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    iconCount += 1
                    If Not ic Is Nothing Then
                        Me.btnLayerDelete.Image = ic.ToBitmap()
                    End If
                ElseIf strColl(i) Like "*.layerrename.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    iconCount += 1
                    If Not ic Is Nothing Then
                        Me.btnRenameLayer.Image = ic.ToBitmap()
                    End If
                ElseIf strColl(i) Like "*.open.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    iconCount += 1
                    If Not ic Is Nothing Then
                        Me.btnLoad.Image = ic.ToBitmap()
                    End If
                ElseIf strColl(i) Like "*.namedviews.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    iconCount += 1
                    If Not ic Is Nothing Then
                        Me.btnNamedViews.Image = ic.ToBitmap()
                    End If
                ElseIf strColl(i) Like "*.Pan.bmp" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    bmp = New Bitmap(stream1)
                    If Not bmp Is Nothing Then
                        ' Bitmap resources use magenta as the background key. MakeTransparent
                        ' clears it so the button colour shows through. Icon resources carry their
                        ' own transparency and need no such step.
                        bmp.MakeTransparent(Color.Magenta)
                        Me.btnPan.Image = bmp
                    End If
                ElseIf strColl(i) Like "*.Zoom.bmp" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    bmp = New Bitmap(stream1)
                    If Not bmp Is Nothing Then
                        bmp.MakeTransparent(Color.Magenta)
                        Me.btnZoomWindow.Image = bmp
                    End If
                ElseIf strColl(i) Like "*.ZoomExtents.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    iconCount += 1
                    If Not ic Is Nothing Then
                        Me.btnZoomExtents.Image = ic.ToBitmap()
                    End If
                ElseIf strColl(i) Like "*.ZoomPoint.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    iconCount += 1
                    If Not ic Is Nothing Then
                        Me.btnZoomPoint.Image = ic.ToBitmap()
                    End If
                ElseIf strColl(i) Like "*.Select.bmp" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    bmp = New Bitmap(stream1)
                    bmp.MakeTransparent(Color.Magenta)
                    If Not bmp Is Nothing Then
                        Me.btnSelect.Image = bmp
                    End If
                ElseIf strColl(i) Like "*.Filter.bmp" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    bmp = New Bitmap(stream1)
                    bmp.MakeTransparent(Color.Magenta)
                    iconCount += 1
                    If Not bmp Is Nothing Then
                        Me.btnSelectionFilter.Image = bmp
                    End If
                ElseIf strColl(i) Like "*.NewMap.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    iconCount += 1
                    If Not ic Is Nothing Then
                        Me.btnNewMap.Image = ic.ToBitmap()
                    End If
                ElseIf strColl(i) Like "*.layerstateon.ico" Then
                    ' The on/off layer icons are kept in fields rather than assigned directly.
                    ' SetLayerButtonStateOn and SetLayerButtonStateOff swap them onto
                    ' btnLayerState whenever the layer state is shown.
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconLayerOn = ic.ToBitmap()
                ElseIf strColl(i) Like "*.layerstateoff.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconLayerOff = ic.ToBitmap()
                ElseIf strColl(i) Like "*.AddGraphicsPath.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconAddGraphicsPath = ic.ToBitmap()
                ElseIf strColl(i) Like "*.AddPoint.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconAddPoint = ic.ToBitmap()
                ElseIf strColl(i) Like "*.EditPoints.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconEditPoints = ic.ToBitmap()
                ElseIf strColl(i) Like "*.EditSegments.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconEditSegments = ic.ToBitmap()
                ElseIf strColl(i) Like "*.Exit.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconClose = ic.ToBitmap()
                ElseIf strColl(i) Like "*.ConvertShapeToPolyline.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconConvertToPolyline = ic.ToBitmap()
                ElseIf strColl(i) Like "*.ConvertToSpline.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconConvertToSpline = ic.ToBitmap()
                ElseIf strColl(i) Like "*.ClosePolyline.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.iconClosePolyline = ic.ToBitmap()
                ElseIf strColl(i) Like "*.ToggleLGs.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.ToggleLGs = ic.ToBitmap()
                    Me.btnToggleLGs.Image = Me.ToggleLGs
                ElseIf strColl(i) Like "*.ToggleCGs.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.ToggleCGs = ic.ToBitmap()
                    Me.btnToggleCTLRs.Image = Me.ToggleCGs
                ElseIf strColl(i) Like "*.ToggleSGs.ico" Then
                    stream1 = asm.GetManifestResourceStream(strColl(i))
                    ic = New Icon(stream1)
                    Me.ToggleSGs = ic.ToBitmap()
                End If
            Next
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Public Events"

    Public Event LayerStateChanged(ByVal layName As String)
    Public Event SavedSMP(ByVal smpName As String)
    ''' <summary>
    ''' Raised by the load button. The host performs the actual load; the control only signals the
    ''' request.
    ''' </summary>
    Public Event LoadMap()
    Public Event NewMap()
    '***
    '* Fires when the save button on the toolbar is clicked
    '***
    Public Event SaveMapAs()
    ''' <summary>
    ''' Raised by the import button; reading the imported file is left to the host.
    ''' </summary>
    Public Event ImportDXFSMP()
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Every Catch block in the class reports through this property, so replacing the handler
    ''' redirects all of this control's error reporting.
    ''' </summary>
    Public Property ExHandler() As UnexpectedExceptionHandler
        Get
            Return Me.m_ExHandler
        End Get
        Set(ByVal Value As UnexpectedExceptionHandler)
            Me.m_ExHandler = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting a non-null surface immediately fills the layer combo and the named-views menu from
    ''' the surface's active site. Setting Nothing only clears the reference. Event subscriptions
    ''' are handled in LinkToMapSurfaceControl, not here.
    ''' </summary>
    Public Property CurrentSMapSurface() As MapSurface
        Get
            Return m_SMapControl
        End Get
        Set(ByVal Value As MapSurface)
            m_SMapControl = Value
            Try
                If Not Value Is Nothing Then
                    Me.LoadComboLayers()
                    Me.AddViewMenuItems()
                End If

            Catch ex As Exception
                Me.ExHandler.HandleException(ex, True)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Assigning a non-null database retranslates all toolbar tooltips, because TranslateMapItem
    ''' reads from it. Before that, tooltips keep whatever the designer set.
    ''' </summary>
    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return m_ClientDatabase
        End Get
        Set(ByVal Value As IFenlazoCentralDatabase)
            m_ClientDatabase = Value
            If Not Value Is Nothing Then
                Me.TranslateToolTips()
            End If
        End Set
    End Property
#End Region


    Public Sub SetMyColorTheme()
        Try

        Catch ex As Exception

        End Try
    End Sub


#Region "Public Methods"

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' eCustom hides the load, save-as, named-views, layer-state and selection-filter buttons.
    ''' eFull and any other value return at once and do not make hidden buttons visible again.
    ''' </summary>
    Public Sub SetAppearance(ByVal eGrPropsAppearance As eGraphicPropertiesAppearanceOptions)
        Try
            Select Case eGrPropsAppearance
                Case eGraphicPropertiesAppearanceOptions.eFull
                    Return
                Case eGraphicPropertiesAppearanceOptions.eCustom
                    Me.btnLoad.Visible = False
                    Me.btnSaveAs.Visible = False
                    Me.btnNamedViews.Visible = False
                    Me.btnLayerState.Visible = False
                    Me.btnSelectionFilter.Visible = False
                Case Else
                    Return
            End Select

        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches this control's handlers from the previous surface, assigns the new one through
    ''' CurrentSMapSurface (which loads layers and views), and then attaches the view, selection and
    ''' map-loaded handlers.
    ''' </summary>
    Public Sub LinkToMapSurfaceControl(ByRef smapctrl As MapSurface)
        Try
            If Not m_SMapControl Is Nothing Then
                RemoveHandler m_SMapControl.ModifiedViews, AddressOf Me.ModifiedViews_Handler
                RemoveHandler m_SMapControl.SelectionChanged, AddressOf Me.SelectionChangedHandler
                RemoveHandler m_SMapControl.MapLoaded, AddressOf Me.MapLoadedHandler
            End If
            Me.CurrentSMapSurface = smapctrl
            If Not Me.CurrentSMapSurface Is Nothing Then
                Try
                    ' Removing before adding means linking the same surface again, as
                    ' LoadSMPSilent does, leaves exactly one subscription per event. Errors in
                    ' this block are swallowed so a failed subscription does not stop the link.
                    RemoveHandler m_SMapControl.ModifiedViews, AddressOf Me.ModifiedViews_Handler
                    RemoveHandler m_SMapControl.SelectionChanged, AddressOf Me.SelectionChangedHandler
                    RemoveHandler m_SMapControl.MapLoaded, AddressOf Me.MapLoadedHandler


                    AddHandler m_SMapControl.ModifiedViews, AddressOf Me.ModifiedViews_Handler
                    AddHandler m_SMapControl.SelectionChanged, AddressOf Me.SelectionChangedHandler
                    AddHandler m_SMapControl.MapLoaded, AddressOf Me.MapLoadedHandler


                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless the surface, its active site and its database all exist. The combo is
    ''' cleared and refilled with SMLayer objects, not names, so handlers cast SelectedItem back to
    ''' SMLayer and the displayed text comes from the layer's ToString.
    ''' </summary>
    Public Sub LoadComboLayers()
        Try
            If Not (Me.CurrentSMapSurface Is Nothing) Then
                If Not (Me.CurrentSMapSurface.ActiveSite Is Nothing) Then
                    If Not Me.CurrentSMapSurface.ActiveSite.Database Is Nothing Then
                        Me.SuspendLayout()
                        ' Sorting is switched off so the list keeps this order: system layers in
                        ' SortedValuesByType order, then the active database's user layers in
                        ' dictionary order.
                        Me.cboLayers.Sorted = False
                        Me.cboLayers.Items.Clear()

                        Dim ly As SMLayer
                        For Each ly In SMDB.SystemLayers.SortedValuesByType
                            Me.cboLayers.Items.Add(ly)
                        Next
                        For Each ly In Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Values
                            Me.cboLayers.Items.Add(ly)
                        Next
                        Me.ResumeLayout()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Reads the selected layer's state before the change and shows the opposite icon. Example: a
    ''' layer that is on shows the off icon. ChangeLayerState then receives the trimmed display text
    ''' of the combo item.
    ''' </summary>
    Private Sub p_ToggleLayerState()
        Try

            If Not Me.cboLayers.SelectedItem Is Nothing Then
                Dim lName As String = Trim(Me.cboLayers.SelectedItem.ToString)
                Dim lay As SMLayer = CType(Me.cboLayers.SelectedItem, SMLayer)
                If lay.LayerOn Then

                    Me.SetLayerButtonStateOff()
                Else
                    Me.SetLayerButtonStateOn()
                End If
                Me.CurrentSMapSurface.ChangeLayerState(lName)
            End If

        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a map file without any prompt. It then relinks this control so layers and views
    ''' reflect the new map, puts the surface in select mode waiting for a new object, applies an
    ''' optional scale from SMap.ini, and redraws.
    ''' </summary>
    Public Sub LoadSMPSilent(ByVal mapPath As String)
        Try
            Dim MapPathName As String = mapPath
            If Not (Me.CurrentSMapSurface Is Nothing) Then

                Me.CurrentSMapSurface.LoadFromFile(MapPathName)

                '***
                '* Resets Before Load
                '***
                Me.CurrentSMapSurface.ActiveSite.Database = Me.CurrentSMapSurface.ActiveSite.Database
                ' Relinking the same surface reloads the layer combo and views menu from the newly
                ' loaded database. The remove-then-add inside LinkToMapSurfaceControl prevents
                ' duplicate event handlers.
                Me.LinkToMapSurfaceControl(Me.CurrentSMapSurface)
                '***
                '* Post-Load Command Invocation
                '* Update Map
                '***
                Me.CurrentSMapSurface.MapMode = eMapMode.Select
                Me.CurrentSMapSurface.MapStatus = eMapStatus.WaitingToStartObject
                Try

                    ' The INI lives in the machine-wide common application data folder.
                    ' OpenOrCreate means a missing file is created empty, giving an empty
                    ' dictionary instead of a file-not-found error.
                    Dim iniPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\SMap.ini"
                    Dim stream As System.IO.Stream = System.IO.File.Open(iniPath, IO.FileMode.OpenOrCreate, System.IO.FileAccess.Read)
                    Dim streamreader As System.IO.StreamReader = New IO.StreamReader(stream)
                    m_Site = New SMIniEntries
                    SMDeclarations.PopulateIniDictionary(streamreader, m_Site)
                    streamreader.Close()
                    If m_Site.Count > 0 Then
                        Try
                            If m_Site.ContainsKey("MapScale") Then
                                Dim sect As Collections.Hashtable
                                sect = m_Site("MapScale")
                                If Not sect Is Nothing Then
                                    Dim sngScale As Single
                                    ' Only the MapScale key of the MapScale section is used.
                                    ' Non-positive values are ignored. Example: MapScale=2.5 sets
                                    ' the surface scale to 2.5, while 0 or -1 leaves the current
                                    ' scale. CSng parses with the current culture.
                                    sngScale = CSng(sect("MapScale"))
                                    If sngScale > 0 Then
                                        Me.CurrentSMapSurface.MapScale = sngScale
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            Me.ExHandler.HandleException(ex, True)
                        End Try
                    End If
                Catch ex As Exception
                    Me.ExHandler.HandleException(ex, True)
                End Try
                ' The redraw runs even when reading the INI failed, because those errors are
                ' caught and reported by the inner handlers.
                Me.CurrentSMapSurface.Invalidate()
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Saving is left to the host: this only raises SaveMapAs, which the save-as button also
    ''' reaches through btnSaveAs_Click.
    ''' </summary>
    Public Sub SaveSMP()

        Try
            RaiseEvent SaveMapAs()
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    '***
    '* Raises the LoadMap event so the host can load a map and reset the layer states
    '***
    Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent LoadMap()
    End Sub


#End Region
#Region "Private Class Methods"
    ''' <summary>
    ''' Renames a user layer from strSender to str1 only if no user layer is already called str1.
    ''' The layer is renamed first and then removed by its old name. The removal has to use
    ''' strSender because ly.Name already holds the new name. The renamed object is then added back
    ''' and the combo shows the new name.
    ''' </summary>
    Private Sub RenameLayer(ByVal strSender As String, ByVal str1 As String)
        Try
            If Not Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Contains(str1) Then
                Dim ly As SMLayer = Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Item(strSender)
                If Not ly Is Nothing Then
                    ly.Name = str1
                    Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Remove(strSender)
                    Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Add(ly)
                    Me.cboLayers.RefreshLayersCombo()
                    Me.cboLayers.Text = str1
                End If
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
#Region "Private Icon Methods"
    ''' <summary>
    ''' Searches the embedded resources for a layer-state icon and returns the first match as a
    ''' bitmap. It returns a blank 32 by 32 bitmap when no resource matches or loading throws.
    ''' </summary>
    Private Function LayerStateOn() As Bitmap
        Try
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim rootname As String = asm.GetName.Name.ToString
            Dim strColl() As String = asm.GetManifestResourceNames
            For idx As Integer = 0 To strColl.GetUpperBound(0)
                If strColl(idx) Like "*.layerstateoff.ico" Then
                    Dim stream1 As System.IO.Stream = asm.GetManifestResourceStream(strColl(idx))
                    Dim ic As Icon = New Icon(stream1)
                    If Not ic Is Nothing Then
                        Return ic.ToBitmap()
                    End If
                End If
            Next
            Return New Bitmap(32, 32)
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
            Return New Bitmap(32, 32)
        End Try
    End Function
    Private Function LayerStateOff() As Bitmap
        Try
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim rootname As String = asm.GetName.Name.ToString
            Dim strColl() As String = asm.GetManifestResourceNames
            For idx As Integer = 0 To strColl.GetUpperBound(0)
                If strColl(idx) Like "*.layerstateon.ico" Then
                    Dim stream1 As System.IO.Stream = asm.GetManifestResourceStream(strColl(idx))
                    Dim ic As Icon = New Icon(stream1)
                    If Not ic Is Nothing Then
                        Return ic.ToBitmap()
                    End If
                End If
            Next
            Return New Bitmap(32, 32)
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
            Return New Bitmap(32, 32)
        End Try
    End Function
#End Region

#Region "Private View Event Handling Code"
    ''' <summary>
    ''' Named-view menu items use the view's name as their text. The clicked text is looked up in
    ''' the database's Views, and that view's zoom and transform are copied into the database before
    ''' a redraw. Text with no matching view is ignored.
    ''' </summary>
    Private Sub m_ContextMenu_Event(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim menu As MenuItem = CType(sender, MenuItem)
            '*** Retrieves the view object by name which should be the value of the KEY
            If Me.CurrentSMapSurface.ActiveSite.Database.Views.Contains(menu.Text) Then
                Dim NewView As SMView = Me.CurrentSMapSurface.ActiveSite.Database.Views.Item(menu.Text)
                Me.CurrentSMapSurface.ActiveSite.Database.ZoomDecimal = NewView.ZoomTransform.ZoomDecimal
                Me.CurrentSMapSurface.ActiveSite.Database.Transform = NewView.ZoomTransform.Transform
                Me.CurrentSMapSurface.Invalidate()
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Captures the current database transform and zoom as a named view. InputBox returns an empty
    ''' string on Cancel, which Len filters out. A new name is added both to Views and to the menu.
    ''' An existing name is replaced only when the user answers Yes.
    ''' </summary>
    Private Sub m_ContextMenuAdd_Handler(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim str1 As String = InputBox("Enter the name of the View you want to add.", "New Named View")
            Dim strKey As String
            Dim newView As SMView

            If Len(str1) > 0 Then
                If Not Me.CurrentSMapSurface.ActiveSite.Database.Views.Contains(str1) Then
                    strKey = str1
                    Dim trans As ZoomTransform = New ZoomTransform(CurrentSMapSurface.ActiveSite.Database.Transform, CurrentSMapSurface.ActiveSite.Database.ZoomDecimal)
                    newView = New SMView(strKey, trans)
                    Me.CurrentSMapSurface.ActiveSite.Database.Views.Add(newView)

                    '***
                    '* Add the Menu
                    '***
                    Me.numarraycm.MenuItems.Add(New MenuItem(str1, New EventHandler(AddressOf Me.m_ContextMenu_Event)))
                    Me.btnNamedViews.ContextMenu = Me.numarraycm
                    Me.CurrentSMapSurface.AddViewMenuItems()

                Else
                    ' Replacing keeps the menu unchanged, because an item with this name is
                    ' already listed and the click handler looks the view up by name.
                    If (MsgBox("This named View already exists with this name.  Would you like to replace it?", _
                    MsgBoxStyle.YesNoCancel, "New Named View") = MsgBoxResult.Yes) Then
                        strKey = str1

                        Dim trans As ZoomTransform = New ZoomTransform( _
                            CurrentSMapSurface.ActiveSite.Database.Transform, _
                            CurrentSMapSurface.ActiveSite.Database.ZoomDecimal _
                        )
                        newView = New SMView(strKey, trans)
                        Me.CurrentSMapSurface.ActiveSite.Database.Views.Item(str1) = newView


                    End If
                End If
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the views editor, centred on screen and modal to the parent form, only when at least
    ''' one view exists. With zero views the click does nothing.
    ''' </summary>
    Private Sub m_ContextMenuEdit_Handler(ByVal sender As Object, ByVal e As EventArgs)
        Try

            If Me.CurrentSMapSurface.ActiveSite.Database.Views.Count > 0 Then
                m_frmViews.ClientDB = ClientDB
                m_frmViews.InitViews(Me.CurrentSMapSurface.ActiveSite.Database.Views)
                m_frmViews.StartPosition = FormStartPosition.CenterScreen
                m_frmViews.ShowDialog(Me.ParentForm)
            End If

        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the named-views menu from scratch: Add, separator, Edit, separator, then one item
    ''' per view in SortedValues order. Example: with views East and North, the menu gets six items.
    ''' The Add and Edit captions go through TranslateMapItem, so without a client database they
    ''' show the raw keys.
    ''' </summary>
    Public Sub AddViewMenuItems()
        Try
            Dim v As SMView
            '*Clear out the contextMenu
            Me.numarraycm.MenuItems.Clear()
            '*** Add ability to add new views
            Me.numarraycm.MenuItems.Add(New MenuItem(TranslateMapItem("SMGP_ADDVIEW_130"), New EventHandler(AddressOf Me.m_ContextMenuAdd_Handler)))
            Me.numarraycm.MenuItems.Add(New MenuItem("-"))
            Me.numarraycm.MenuItems.Add(New MenuItem(TranslateMapItem("SMGP_EDVIEW_131"), New EventHandler(AddressOf Me.m_ContextMenuEdit_Handler)))
            Me.numarraycm.MenuItems.Add(New MenuItem("-"))

            '***************************************
            '* Populate each of the view menu options so that they're updated according to the list of views in the db
            '***************************************
            If Me.CurrentSMapSurface.ActiveSite.Database.Views.Count > 0 Then
                For Each v In Me.CurrentSMapSurface.ActiveSite.Database.Views.SortedValues
                    Me.numarraycm.MenuItems.Add( _
                    New MenuItem( _
                    v.Name, _
                    New EventHandler(AddressOf Me.m_ContextMenu_Event)))
                Next
            End If
            Me.btnNamedViews.ContextMenu = Me.numarraycm


        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Attached to the surface's ModifiedViews event. Stores the incoming collection as the
    ''' database's Views and rebuilds the menu so it lists exactly those views.
    ''' </summary>
    Private Sub ModifiedViews_Handler(ByVal sender As Object, ByVal views As SMViews)
        Try
            CurrentSMapSurface.ActiveSite.Database.Views = views
            Me.AddViewMenuItems()
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Same replacement as the overload above, for callers that pass the views collection itself as
    ''' the only argument.
    ''' </summary>
    Private Sub ModifiedViews_Handler(ByVal sender As SMViews)
        Try
            CurrentSMapSurface.ActiveSite.Database.Views = sender
            Me.AddViewMenuItems()
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try

    End Sub

#Region "Free floating methods and events"
    '***
    '*Event - IConfig toolbars - raised from the control's right click menu
    '***
    Public Event ConfigureToolbars() Implements IConfigureToolbars.ConfigureToolbars
#End Region
    ''' <summary>
    ''' Reached from the Configure Toolbars item of the right-click menu. It raises the interface
    ''' event and leaves the toolbar configuration to the host.
    ''' </summary>
    Private Sub ConfigureToolbars_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent ConfigureToolbars()
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub m_ComboChange(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' The save-as button and SaveSMP share one path: both end in the SaveMapAs event.
    ''' </summary>
    Private Sub btnSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.SaveSMP()
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub
    'Loads the control based on database permissions
    Public Sub ToggleLoadSaveButtons(ByVal blnShow As Boolean)
        ' Shows or hides save-as, load, new map and import together, with no regard to edit mode.
        ' A later CustomizeGraphicPropertiesToolbar call can override the result.
        Try
            If blnShow Then
                Me.btnSaveAs.Visible = True
                Me.btnLoad.Visible = True
                Me.btnNewMap.Visible = True
                Me.btnImport.Visible = True
            Else
                Me.btnSaveAs.Visible = False
                Me.btnLoad.Visible = False
                Me.btnNewMap.Visible = False
                Me.btnImport.Visible = False
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Runs on every edit-mode change and when MapStatusPanelType becomes CustomForm. With the
    ''' default panel type it decides file-button and path-panel visibility from the mode and the
    ''' client database. With any other panel type it hides the four file buttons and leaves
    ''' panPathOps alone.
    ''' </summary>
    Public Sub CustomizeGraphicPropertiesToolbar(ByVal eMHAM As eMapHostApplicationMode)
        Try

            ' View mode hides the file buttons and the path panel. Other modes show the path panel
            ' and hide import. Save-as, load and new map are shown when there is no client
            ' database or its central type is eHCatalog, and hidden for any other central type.
            If Me.MapStatusPanelType = MapStatusPanelType_e.SMapDefault Then
                Select Case eMHAM
                    Case eMapHostApplicationMode.ViewMode
                        Me.btnSaveAs.Visible = False
                        Me.btnLoad.Visible = False
                        Me.btnNewMap.Visible = False
                        Me.btnImport.Visible = False
                        Me.panPathOps.Visible = False
                    Case Else 'Edit Mode or EditViewMode
                        If Not ClientDB Is Nothing Then
                            If ClientDB.CentralType <> eFenlazoCentralTypes.eHCatalog Then
                                Me.btnSaveAs.Visible = False
                                Me.btnLoad.Visible = False
                                Me.btnNewMap.Visible = False
                                Me.panPathOps.Visible = True
                                Me.btnImport.Visible = False
                            Else
                                Me.btnSaveAs.Visible = True
                                Me.btnLoad.Visible = True
                                Me.btnNewMap.Visible = True
                                Me.panPathOps.Visible = True
                                Me.btnImport.Visible = False
                            End If
                        Else
                            Me.btnSaveAs.Visible = True
                            Me.btnLoad.Visible = True
                            Me.btnNewMap.Visible = True
                            Me.panPathOps.Visible = True
                            Me.btnImport.Visible = False
                        End If
                End Select
            Else
                Me.btnImport.Visible = False
                Me.btnNewMap.Visible = False
                Me.btnLoad.Visible = False
                Me.btnSaveAs.Visible = False
            End If

        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only switches the surface into window-zoom mode; the surface handles the drag and the zoom
    ''' itself.
    ''' </summary>
    Private Sub LoadWindowView(ByVal sender As Object, ByVal e As EventArgs)
        Me.CurrentSMapSurface.MapMode = eMapMode.WindowZoom
    End Sub
    ''' <summary>
    ''' Caps the toolbar at 24 pixels. Example: a parent resizing it to 30 makes it 24. The nested
    ''' Resize this triggers sees 24 and changes nothing more.
    ''' </summary>
    Private Sub m_SMapControl_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If Me.Height > 24 Then Me.Height = 24

    End Sub

    ''' <summary>
    ''' Deletes the layer named in the combo text only when ValidateDefaultActiveLayer returns
    ''' eDeleteSucceeded, then refreshes the layer lists. System layers, and layers still used by
    ''' model-space objects, are kept without a message.
    ''' </summary>
    Private Sub RemoveLayer(ByVal e As Object, ByVal args As EventArgs)
        Try
            Dim layerStatus As eLayerDeletionCode
            Dim layerName As String = Me.cboLayers.Text
            layerStatus = Me.ValidateDefaultActiveLayer(layerName)
            Select Case layerStatus
                Case eLayerDeletionCode.eDeleteSucceeded
                    Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Remove(layerName)
                    Me.m_LMGR.RefreshLayers(Me)
                Case eLayerDeletionCode.eEntitiesAttachedToLayer
                    'Do nothing for now
                Case eLayerDeletionCode.eIsSystemLayer
                    'Do Nothing for now
            End Select
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Checks layer zero and system layers first. It then scans model-space entities, objects and
    ''' subgroup boundaries, returning eEntitiesAttachedToLayer on the first object whose layer name
    ''' matches. String.Compare here is case-sensitive. Objects with no layer are moved to layer
    ''' zero as they are met, and block definitions using the layer are moved to layer zero instead
    ''' of blocking deletion.
    ''' </summary>
    Private Function ValidateDefaultActiveLayer(ByVal layName As String) As eLayerDeletionCode
        Dim blnOutcome As Boolean = True
        Try
            ' Layer zero is the fallback layer the other checks assign to objects, so it can never
            ' be deleted.
            If layName = SMDeclarations.SYSTEM_LAYERNAME_ZERO Then
                Return eLayerDeletionCode.eIsSystemLayer
            End If
            If SMDB.SystemLayers.Contains(layName) Then
                Return eLayerDeletionCode.eIsSystemLayer
            End If

            '***
            ' Check to see if any objects have LayerName=Layername
            ' if yes, then you don't want to delete the user layer
            ' objects without a layer are set to layer zero
            '***
            Dim DB As SMDB
            Dim SMap As MapSurface
            SMap = CurrentSMapSurface
            If Not SMap Is Nothing Then
                DB = SMap.ActiveSite.Database
                If Not DB Is Nothing Then

                    Dim go As SMGraphicObject
                    For Each go In DB.ModelSpaceEntities.Values
                        If Not go Is Nothing Then
                            If Not go.GraphicProperties.Layer Is Nothing Then
                                If String.Compare(go.GraphicProperties.Layer.Name, layName) = 0 Then
                                    Return eLayerDeletionCode.eEntitiesAttachedToLayer
                                End If


                            Else
                                go.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                            End If
                        End If
                    Next
                    For Each go In DB.ModelSpaceObjects.Values
                        If Not go Is Nothing Then
                            If Not go.GraphicProperties.Layer Is Nothing Then
                                If String.Compare(go.GraphicProperties.Layer.Name, layName) = 0 Then
                                    Return eLayerDeletionCode.eEntitiesAttachedToLayer
                                End If
                            Else
                                go.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                            End If
                        End If
                    Next

                    For Each go In DB.ModelSpaceSubGroupBoundaries.Values
                        If Not go Is Nothing Then
                            If Not go.GraphicProperties.Layer Is Nothing Then
                                If String.Compare(go.GraphicProperties.Layer.Name, layName) = 0 Then
                                    Return eLayerDeletionCode.eEntitiesAttachedToLayer
                                End If
                            Else
                                go.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                            End If
                        End If
                    Next
                    ' Graphics inside block definitions do not block deletion. Any item on the
                    ' doomed layer, or with no layer, is reassigned to layer zero so the block
                    ' still has a valid layer once the user layer is removed.
                    For Each bl As SMBasicBlockDefinition In DB.BlockLibrary.Blocks.Values
                        For Each go In bl.GraphicItems.Items
                            'set to be updated
                            If Not go.GraphicProperties.Layer Is Nothing Then
                                If String.Compare(go.GraphicProperties.Layer.Name, layName) = 0 Then
                                    go.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                                End If
                            Else
                                go.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                            End If

                        Next

                    Next
                End If
            End If
            If blnOutcome Then
                Return eLayerDeletionCode.eDeleteSucceeded
            Else
                Return eLayerDeletionCode.eEntitiesAttachedToLayer
            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Function


#Region "Event Handling Methods"
    ''' <summary>
    ''' On a user selection it makes the chosen layer active, shows its on/off icon, and, outside
    ''' view mode, moves selected objects onto it when their type allows. The lookup tries user
    ''' layers first and then system layers by the combo text.
    ''' </summary>
    Private Sub LayerCombo_Change(ByVal sender As Object, ByVal args As EventArgs)

        Try
            '***
            '* When m_ComboChanging is set to false programmatically, the combo box is only updated visually
            '* and the layer is not changed.
            '***

            If m_ComboChanging = True Then
                If Not Me.cboLayers.SelectedItem Is Nothing Then
                    Dim blnObjUpdated As Boolean
                    Dim go As SMGraphicObject
                    Dim ly As SMLayer
                    Dim l As SMLayer
                    l = CType(Me.cboLayers.SelectedItem, SMLayer)
                    ' For a system layer or layer zero, the layer returned by SetActiveLayer also
                    ' becomes the database's current graphic properties layer, so new objects are
                    ' drawn on it. For a user layer only the active layer changes.
                    If (l.LayerType = eLayerType.System Or l.Equals(SMDB.SystemLayers.Item(SMDeclarations.SYSTEM_LAYERNAME_ZERO))) Then
                        Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.Layer = Me.CurrentSMapSurface.ActiveSite.Database.SetActiveLayer(Me.cboLayers.Text)
                    Else
                        Me.CurrentSMapSurface.ActiveSite.Database.SetActiveLayer(l.Name)
                    End If

                    If (l.LayerOn()) Then
                        Me.SetLayerButtonStateOn()
                    Else
                        Me.SetLayerButtonStateOff()
                    End If

                    ' The selection is moved only when there is a selection and a real combo item
                    ' is chosen (SelectedIndex not -1).
                    If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                        If Not Me.cboLayers.SelectedIndex = -1 Then

                            'update layer of each graphic object in curent selection set.
                            'and update database comboboxes with that layer.
                            If Not (Me.CurrentSMapSurface Is Nothing) Then
                                ' Looks the text up in the database's user layers. If it is found,
                                ' the rules below decide which selected objects move, and the
                                ' layer is made active again afterwards.
                                If Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Contains(Me.cboLayers.Text) Then
                                    ly = Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Item(Me.cboLayers.Text)
                                    If Not ly Is Nothing Then
                                        If MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.ViewMode Then
                                            For Each go In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                                                ' Under Option Compare Text this name test ignores
                                                ' case, so an object on "Valves" counts as already
                                                ' on a selected "VALVES" layer and is skipped.
                                                If Not (go.GraphicProperties.Layer.Name = ly.Name) Then
                                                    ' The first matching TypeOf branch wins. Location
                                                    ' and controller boundaries are never moved.
                                                    ' Management groups and subgroup boundaries go only
                                                    ' to SMMGRPLayer layers. Pipes follow pipe-layer
                                                    ' rules. Everything else goes to any layer that is
                                                    ' neither a pipe nor a control-zone layer.
                                                    If TypeOf go Is SMLocationBoundaryGraphic Then
                                                        '**
                                                        '* do Nothing for now
                                                        '**
                                                    ElseIf TypeOf go Is SMControllerBoundaryGraphic Then
                                                    ElseIf TypeOf go Is SMManagementGroupGraphic Then
                                                        If (Not TypeOf ly Is SMPipeLayer) Then
                                                            If TypeOf ly Is SMMGRPLayer Then
                                                                go.GraphicProperties.Layer = ly
                                                            End If
                                                        End If
                                                    ElseIf TypeOf go Is SMSubGroupBoundaryGraphic Then
                                                        If (Not TypeOf ly Is SMPipeLayer) Then
                                                            If TypeOf ly Is SMMGRPLayer Then
                                                                go.GraphicProperties.Layer = ly
                                                            End If
                                                        End If
                                                    ElseIf TypeOf go Is SMPipeGraphic Then
                                                        ' Mainline pipes accept any pipe layer except the
                                                        ' two lateral layers, compared by name. Example:
                                                        ' moving a mainline to the distribution pipes layer
                                                        ' is allowed, but moving it to the pressurized
                                                        ' laterals layer is not.
                                                        If TypeOf go Is SMPipeMainlineGraphic Then
                                                            If TypeOf ly Is SMPipeLayer Then
                                                                If Not (ly.Name = SMDeclarations.SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES) And _
                    Not (ly.Name = SMDeclarations.SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES) Then
                                                                    go.GraphicProperties.Layer = ly
                                                                End If
                                                            End If
                                                        ElseIf TypeOf go Is SMPressurizedLateral Then
                                                            ' Pressurized laterals accept a pipe layer unless it
                                                            ' is the distribution layer or the non-pressurized
                                                            ' lateral layer, compared as layer objects. The
                                                            ' non-pressurized branch below mirrors this with the
                                                            ' pressurized layer excluded.
                                                            If TypeOf ly Is SMPipeLayer Then
                                                                Dim blnGGas As Boolean = ly.Equals(SMDB.SystemLayers.Item(SMDeclarations.SYSTEM_LAYERNAME_DISTRIBUTION_PIPES))
                                                                Dim blnNonPress As Boolean = ly.Equals(SMDB.SystemLayers.Item(SMDeclarations.SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES))
                                                                If Not blnGGas And Not blnNonPress Then
                                                                    go.GraphicProperties.Layer = ly
                                                                End If

                                                            End If
                                                        ElseIf TypeOf go Is SMNonPressurizedLateral Then
                                                            If TypeOf ly Is SMPipeLayer Then
                                                                Dim blnGGas As Boolean = ly.Equals(SMDB.SystemLayers.Item(SMDeclarations.SYSTEM_LAYERNAME_DISTRIBUTION_PIPES))
                                                                Dim blnPipeLine As Boolean = ly.Equals(SMDB.SystemLayers.Item(SMDeclarations.SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES))
                                                                If Not blnGGas And Not blnPipeLine Then
                                                                    go.GraphicProperties.Layer = ly
                                                                End If
                                                            End If
                                                        Else
                                                            '***
                                                            '* All other pipe types are left unchanged.
                                                            '**
                                                        End If
                                                    ElseIf TypeOf go Is SMBlockReference Then
                                                        ' Block references and the catch-all branch share
                                                        ' one rule: any non-pipe, non-control-zone layer.
                                                        ' Example: a block moved to a pipe layer stays where
                                                        ' it was.
                                                        If (Not TypeOf ly Is SMPipeLayer) And (Not TypeOf ly Is SMControlZoneLayer) Then
                                                            go.GraphicProperties.Layer = ly
                                                        End If
                                                    Else
                                                        If (Not TypeOf ly Is SMPipeLayer) And (Not TypeOf ly Is SMControlZoneLayer) Then
                                                            go.GraphicProperties.Layer = ly
                                                        End If
                                                    End If
                                                    blnObjUpdated = True
                                                End If
                                            Next
                                        End If
                                        ' if above contains the layer, this will just change the layer of the
                                        ' database that is active and not have to add the layer.
                                        Me.CurrentSMapSurface.ActiveSite.Database.SetActiveLayer(ly.Name)
                                    End If
                                ElseIf SMDB.SystemLayers.Contains(Me.cboLayers.Text) Then
                                    ' System layers get the same per-type rules as user layers, so
                                    ' both lookups move a given object type to the same kinds of
                                    ' layer.
                                    ly = SMDB.SystemLayers.Item(Me.cboLayers.Text)
                                    If Not ly Is Nothing Then
                                        If MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.ViewMode Then
                                            For Each go In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                                                If Not (go.GraphicProperties.Layer.Name = ly.Name) Then
                                                    If TypeOf go Is SMLocationBoundaryGraphic Then
                                                        '**
                                                        '* do Nothing for now
                                                        '**
                                                    ElseIf TypeOf go Is SMControllerBoundaryGraphic Then
                                                    ElseIf TypeOf go Is SMManagementGroupGraphic Then
                                                        If (Not TypeOf ly Is SMPipeLayer) Then
                                                            If TypeOf ly Is SMMGRPLayer Then
                                                                go.GraphicProperties.Layer = ly
                                                            End If
                                                        End If
                                                    ElseIf TypeOf go Is SMSubGroupBoundaryGraphic Then
                                                        If (Not TypeOf ly Is SMPipeLayer) Then
                                                            If TypeOf ly Is SMMGRPLayer Then
                                                                go.GraphicProperties.Layer = ly
                                                            End If
                                                        End If
                                                    ElseIf TypeOf go Is SMPipeGraphic Then
                                                        If TypeOf go Is SMPipeMainlineGraphic Then
                                                            If TypeOf ly Is SMPipeLayer Then
                                                                If Not (ly.Name = SMDeclarations.SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES) And _
                    Not (ly.Name = SMDeclarations.SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES) Then
                                                                    go.GraphicProperties.Layer = ly
                                                                End If
                                                            End If
                                                        ElseIf TypeOf go Is SMPressurizedLateral Then
                                                            If TypeOf ly Is SMPipeLayer Then
                                                                Dim blnGGas As Boolean = ly.Equals(SMDB.SystemLayers.Item(SMDeclarations.SYSTEM_LAYERNAME_DISTRIBUTION_PIPES))
                                                                Dim blnNonPress As Boolean = ly.Equals(SMDB.SystemLayers.Item(SMDeclarations.SYSTEM_LAYERNAME_NONPRESSURIZED_LATERAL_PIPES))
                                                                If Not blnGGas And Not blnNonPress Then
                                                                    go.GraphicProperties.Layer = ly
                                                                End If

                                                            End If
                                                        ElseIf TypeOf go Is SMNonPressurizedLateral Then
                                                            If TypeOf ly Is SMPipeLayer Then
                                                                Dim blnGGas As Boolean = ly.Equals(SMDB.SystemLayers.Item(SMDeclarations.SYSTEM_LAYERNAME_DISTRIBUTION_PIPES))
                                                                Dim blnPipeLine As Boolean = ly.Equals(SMDB.SystemLayers.Item(SMDeclarations.SYSTEM_LAYERNAME_PRESSURIZED_LATERAL_PIPES))
                                                                If Not blnGGas And Not blnPipeLine Then
                                                                    go.GraphicProperties.Layer = ly
                                                                End If
                                                            End If
                                                        Else
                                                            '***
                                                            '* All other pipe types are left unchanged.
                                                            '**
                                                        End If
                                                    ElseIf TypeOf go Is SMBlockReference Then
                                                        If (Not TypeOf ly Is SMPipeLayer) And (Not TypeOf ly Is SMControlZoneLayer) Then
                                                            go.GraphicProperties.Layer = ly
                                                        End If
                                                    Else
                                                        If (Not TypeOf ly Is SMPipeLayer) And (Not TypeOf ly Is SMControlZoneLayer) Then
                                                            go.GraphicProperties.Layer = ly
                                                        End If
                                                    End If
                                                    blnObjUpdated = True
                                                End If
                                            Next
                                        End If
                                        ' if above contains the layer, this will just change the layer of the
                                        ' database that is active and not have to add the layer.
                                        Me.CurrentSMapSurface.ActiveSite.Database.SetActiveLayer(ly.Name)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Leaves the previous image in place when the on-icon resource was not loaded, instead of
    ''' clearing the button.
    ''' </summary>
    Private Sub SetLayerButtonStateOn()
        Try
            If Not Me.iconLayerOn Is Nothing Then
                Me.btnLayerState.Image = Me.iconLayerOn
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Like SetLayerButtonStateOn, keeps the current image when the off icon is missing.
    ''' </summary>
    Private Sub SetLayerButtonStateOff()
        Try
            If Not Me.iconLayerOff Is Nothing Then
                Me.btnLayerState.Image = Me.iconLayerOff
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to p_ToggleLayerState, which toggles the layer currently selected in the combo.
    ''' </summary>
    Private Sub LayerState_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            p_ToggleLayerState()
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a new name using translated prompt text and validates it against the active
    ''' database. Only eIsValid renames the selected layer and refreshes the lists. An existing
    ''' name, a system layer name or a zero-layer result is dropped silently. Cancelling the
    ''' InputBox gives an empty string, which is validated like any other input.
    ''' </summary>
    Private Sub RenameLayerName(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If Not Me.cboLayers.SelectedItem Is Nothing Then
                Dim s As String = InputBox(TranslateMapItem("SMGP_LAYNAME_123"), TranslateMapItem("SMAP_RENAME_174"))
                '***
                '* This should be the new string you want to validate
                '***
                Dim layerStatus As eLayerValidationCode
                layerStatus = Me.CurrentSMapSurface.ActiveSite.Database.IsValidLayerName(s)
                Select Case layerStatus
                    Case eLayerValidationCode.eNewNameAlreadyExists, _
                    eLayerValidationCode.eIsSystemLayer, _
                    eLayerValidationCode.eSetToZero
                    Case eLayerValidationCode.eIsValid
                        '*** Verify the proper object is found
                        If (TypeOf (Me.cboLayers.SelectedItem) Is SMLayer) Then
                            Dim l As SMLayer
                            l = CType(Me.cboLayers.SelectedItem, SMLayer)
                            Me.RenameLayer(Trim(l.Name), s)
                            Me.m_LMGR.RefreshLayers(Me)
                        End If
                End Select
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Add-layer button handler. All of the work, including list refresh, happens in
    ''' ShowAddNewLayerForm.
    ''' </summary>
    Private Sub AddLayer(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ShowAddNewLayerForm()
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the layer combo raises its RefreshLayers event, for example after RenameLayer
    ''' calls RefreshLayersCombo, and rebuilds the list from the current surface.
    ''' </summary>
    Private Sub LoadComboLayersFromCodes() Handles cboLayers.RefreshLayers
        Try
            '**
            '* reset before load - new db or 2) re-load from file
            '**

            Me.LoadComboLayers()

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Any right-click on a hooked child opens the configure menu at the cursor. The cursor is
    ''' converted to this control's coordinates because the menu is shown relative to Me, not to the
    ''' clicked child.
    ''' </summary>
    Private Sub Control_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If e.Button = MouseButtons.Right Then
                Dim pt As Point = Me.PointToClient(Cursor.Position)
                Me.viewcm.Show(Me, pt)
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises NewMap; creating the map is left to the host.
    ''' </summary>
    Private Sub btnNewMap_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            RaiseEvent NewMap()
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the combo text after a map load triggers cboLayers_TextChanged, which resyncs the
    ''' layer-state icon with the new database's active layer.
    ''' </summary>
    Private Sub MapLoadedHandler(ByVal sender As Object, ByVal mapName As String)
        Try
            Me.cboLayers.Text = ""
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the surface in pan mode. Like the other mode buttons, it throws (and reports) when no
    ''' surface is linked.
    ''' </summary>
    Private Sub btnPan_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.CurrentSMapSurface.MapMode = eMapMode.Pan
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The menu is rebuilt on every click so it lists the views currently in the database, then
    ''' shown at the cursor position relative to the button.
    ''' </summary>
    Private Sub btnNamedViews_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim pt As Point = Me.btnNamedViews.PointToClient(Cursor.Position)
            Me.AddViewMenuItems()
            Me.btnNamedViews.ContextMenu.Show(Me.btnNamedViews, pt)
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Besides choosing select mode, resets the status to waiting and discards any half-drawn
    ''' object, so an interrupted drawing does not resume.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.CurrentSMapSurface.MapMode = eMapMode.Select
            Me.CurrentSMapSurface.MapStatus = eMapStatus.WaitingToStartObject
            Me.CurrentSMapSurface.InProgressGraphicObject = Nothing
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Delegates the extents calculation and redraw to the surface's ZoomExtentsNew.
    ''' </summary>
    Private Sub btnZoomExtents_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.CurrentSMapSurface.ZoomExtentsNew()
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets point-zoom mode; the next click on the surface chooses the zoom point.
    ''' </summary>
    Private Sub btnZoomPoint_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.CurrentSMapSurface.MapMode = eMapMode.PointZoom
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the path tools for the new selection. A single path enables every panel button
    ''' except convert-to-polyline. A single shape enables only convert-to-polyline. Any other
    ''' selection, including none or several objects, hides the panel and the add-path button.
    ''' </summary>
    Private Sub SelectionChangedHandler(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        Dim ctl As Control
        Dim ctl2 As Control
        Try
            If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count = 1 Then
                If TypeOf Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0) Is SMPathGraphic Then
                    Me.panCustom.Enabled = True
                    For Each ctl In Me.panCustom.Controls
                        If TypeOf ctl Is Button Then
                            If ctl.Equals(Me.m_btnConvertToPolyline) Then
                                ctl.Enabled = False
                            Else
                                ctl.Enabled = True
                            End If
                        End If
                    Next
                    ' Add-point stays enabled only for a linear path. Example: a path holding any
                    ' Bezier point disables add-point while close and spline buttons stay enabled.
                    If Not Me.IsLinearPath(CType(Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0), SMPathGraphic)) Then
                        Me.m_btnAddPoint.Enabled = False
                    Else
                        Me.m_btnAddPoint.Enabled = True
                    End If
                    ' The panel and add-path button become visible only in EditMode. In other
                    ' modes they keep the visibility they already had.
                    If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.EditMode Then
                        Me.m_btnAddGraphicsPath.Visible = True
                        Me.panCustom.Visible = True
                    End If
                ElseIf TypeOf Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0) Is SMShapeGraphic Then
                    Me.panCustom.Enabled = True
                    For Each ctl2 In Me.panCustom.Controls
                        If TypeOf ctl2 Is Button Then
                            If ctl2.Equals(Me.m_btnConvertToPolyline) Then
                                ctl2.Enabled = True
                            Else
                                ctl2.Enabled = False
                            End If
                        End If
                    Next
                    ' In EditMode a selected shape shows the panel and hides the add-path button. In
                    ' other modes their visibility is left as it was.
                    If MapEditModeMGR.LastPublishedEditMode = eMapHostApplicationMode.EditMode Then
                        Me.m_btnAddGraphicsPath.Visible = False
                        Me.panCustom.Visible = True
                    End If
                Else
                    Me.m_btnAddGraphicsPath.Visible = False
                    Me.panCustom.Visible = False
                End If
            Else
                Me.m_btnAddGraphicsPath.Visible = False
                Me.panCustom.Visible = False
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Flips location-boundary visibility on the surface and marks the button with the theme colour
    ''' while they are shown. Does nothing when no surface is linked.
    ''' </summary>
    Private Sub btnToggleLGs_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If Me.CurrentSMapSurface Is Nothing Then
                Return
            End If
            If Me.CurrentSMapSurface.LocationBoundariesVisible Then
                Me.CurrentSMapSurface.LocationBoundariesVisible = False
                Me.btnToggleLGs.BackColor = SystemColors.Control
            Else
                Me.CurrentSMapSurface.LocationBoundariesVisible = True
                Me.btnToggleLGs.BackColor = Me.clrMyColorTheme
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same toggle as the location-boundary button, applied to controller boundaries and
    ''' btnToggleCTLRs.
    ''' </summary>
    Private Sub btnToggleCTLRs_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If Me.CurrentSMapSurface Is Nothing Then
                Return
            End If
            If Me.CurrentSMapSurface.ControllerBoundariesVisible Then
                Me.CurrentSMapSurface.ControllerBoundariesVisible = False
                Me.btnToggleCTLRs.BackColor = SystemColors.Control
            Else
                Me.CurrentSMapSurface.ControllerBoundariesVisible = True
                Me.btnToggleCTLRs.BackColor = Me.clrMyColorTheme
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Flips subgroup-boundary visibility on the surface. No button colour is changed here.
    ''' </summary>
    Private Sub ToggleSubGroupBoundaries(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If Me.CurrentSMapSurface Is Nothing Then
                Return
            End If
            If Me.CurrentSMapSurface.SubGroupBoundariesVisible Then
                Me.CurrentSMapSurface.SubGroupBoundariesVisible = False
            Else
                Me.CurrentSMapSurface.SubGroupBoundariesVisible = True
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' On every edit-mode change the surface returns to waiting-to-start-object and both boundary
    ''' toggles stay enabled. Only ViewMode disables layer add, delete and rename. Afterwards the
    ''' mode buttons are redrawn and the toolbar is re-customised for the new mode.
    ''' </summary>
    Private Sub MapEditModeChanged(ByVal eMHAM As eMapHostApplicationMode) Handles m_MapEditModeMGR.PublishMapEditMode
        Try
            Select Case eMHAM
                Case eMapHostApplicationMode.EditMode
                    If Not Me.CurrentSMapSurface Is Nothing Then
                        Me.CurrentSMapSurface.MapStatus = eMapStatus.WaitingToStartObject
                    End If
                    Me.btnToggleLGs.Enabled = True
                    Me.btnToggleCTLRs.Enabled = True
                    Me.btnLayerAdd.Enabled = True
                    Me.btnLayerDelete.Enabled = True
                    Me.btnRenameLayer.Enabled = True
                Case eMapHostApplicationMode.ViewMode
                    If Not Me.CurrentSMapSurface Is Nothing Then
                        Me.CurrentSMapSurface.MapStatus = eMapStatus.WaitingToStartObject
                    End If
                    Me.btnToggleLGs.Enabled = True
                    Me.btnToggleCTLRs.Enabled = True
                    Me.btnLayerAdd.Enabled = False
                    Me.btnLayerDelete.Enabled = False
                    Me.btnRenameLayer.Enabled = False
                Case Else
                    If Not Me.CurrentSMapSurface Is Nothing Then
                        Me.CurrentSMapSurface.MapStatus = eMapStatus.WaitingToStartObject
                    End If
                    Me.btnToggleLGs.Enabled = True
                    Me.btnToggleCTLRs.Enabled = True
                    Me.btnLayerAdd.Enabled = True
                    Me.btnLayerDelete.Enabled = True
                    Me.btnRenameLayer.Enabled = True
            End Select
            ' Redrawn here because the vertex mode may have changed while the edit mode was
            ' switching.
            Me.UpdateVertexModeButtons()
            Me.CustomizeGraphicPropertiesToolbar(eMHAM)
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the mode buttons only for changes published by someone else. This control already
    ''' redrew before publishing its own, and a Nothing sender is ignored. Errors are swallowed
    ''' without reporting.
    ''' </summary>
    Private Sub VertexModeChangedHandler(ByVal sender As Object, ByVal mode As eVertexMode)
        Try
            If Not sender Is Nothing AndAlso Not sender.Equals(Me) Then
                Me.UpdateVertexModeButtons()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Skips refreshes this control started. For others it reloads the layer combo and sets both
    ''' boundary toggle colours from the LayerOn state of their system layers, so the buttons match
    ''' layers changed elsewhere.
    ''' </summary>
    Private Sub RefreshAllLayersHandler(ByVal sender As Object) Handles m_LayMGR.RefreshAllLayers
        If Not sender.Equals(Me) Then
            Me.LoadComboLayers()
            If SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_LOCATION_BOUNDARIES).LayerOn Then
                Me.btnToggleLGs.BackColor = Me.clrMyColorTheme
            Else
                Me.btnToggleLGs.BackColor = SystemColors.Control
            End If
            If SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_CONTROLLER_BOUNDARIES).LayerOn Then
                Me.btnToggleCTLRs.BackColor = Me.clrMyColorTheme
            Else
                Me.btnToggleCTLRs.BackColor = SystemColors.Control
            End If
            If SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_SUBGROUP_BOUNDARIES).LayerOn Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' The selection filter dialog belongs to the surface; this button only asks the surface to
    ''' show it.
    ''' </summary>
    Private Sub btnSelectionFilter_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.CurrentSMapSurface.ShowSelectionFilter()
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Outside view mode both boundary toggles are enabled. In view mode they are enabled for the
    ''' Residential, Commercial and AllTypes program types, and any other type leaves their state
    ''' unchanged. With no surface linked nothing happens.
    ''' </summary>
    Private Sub SystemProgramTypeHandler(ByVal sender As Object, ByVal programType As eSystemProgramType)
        Try
            If Not Me.CurrentSMapSurface Is Nothing Then
                If MapEditModeMGR.LastPublishedEditMode <> eMapHostApplicationMode.ViewMode Then
                    Me.btnToggleCTLRs.Enabled = True
                    Me.btnToggleLGs.Enabled = True
                Else
                    Select Case programType
                        Case eSystemProgramType.Residential
                            Me.btnToggleCTLRs.Enabled = True
                            Me.btnToggleLGs.Enabled = True
                        Case eSystemProgramType.Commercial
                            Me.btnToggleCTLRs.Enabled = True
                            Me.btnToggleLGs.Enabled = True
                        Case eSystemProgramType.AllTypes
                            Me.btnToggleCTLRs.Enabled = True
                            Me.btnToggleLGs.Enabled = True
                    End Select
                End If
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises ImportDXFSMP; choosing and reading the file to import is up to the host.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            RaiseEvent ImportDXFSMP()
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets each toolbar tooltip from its translation key. Called when ClientDB is assigned, so a
    ''' later client database change retranslates them.
    ''' </summary>
    Private Sub TranslateToolTips()
        Try
            Me.ToolTipProps.SetToolTip(Me.btnNewMap, TranslateMapItem("SMGP_NEWMAP_107"))
            Me.ToolTipProps.SetToolTip(Me.btnLoad, TranslateMapItem("SMGP_LOADMAP_108"))
            Me.ToolTipProps.SetToolTip(Me.btnImport, TranslateMapItem("SMGP_IMPORTMAP_109"))
            Me.ToolTipProps.SetToolTip(Me.btnSaveAs, TranslateMapItem("SMGP_SAVEAS_110"))
            Me.ToolTipProps.SetToolTip(Me.btnZoomPoint, TranslateMapItem("SMGP_ZMTOPT_111"))
            Me.ToolTipProps.SetToolTip(Me.btnZoomExtents, TranslateMapItem("SMGP_ZMEXT_112"))
            Me.ToolTipProps.SetToolTip(Me.btnZoomWindow, TranslateMapItem("SMGP_ZMWIN_113"))
            Me.ToolTipProps.SetToolTip(Me.btnPan, TranslateMapItem("SMGP_PAN_114"))
            Me.ToolTipProps.SetToolTip(Me.btnSelect, TranslateMapItem("SMGP_SELECT_115"))
            Me.ToolTipProps.SetToolTip(Me.btnNamedViews, TranslateMapItem("SMGP_VIEWS_116"))
            Me.ToolTipProps.SetToolTip(Me.btnSelectionFilter, TranslateMapItem("SMGP_SELFILT_117"))
            Me.ToolTipProps.SetToolTip(Me.cboLayers, TranslateMapItem("SMGP_ACTLAY_118"))
            Me.ToolTipProps.SetToolTip(Me.btnToggleCTLRs, TranslateMapItem("SMGP_TOGGCT_119"))
            Me.ToolTipProps.SetToolTip(Me.btnToggleLGs, TranslateMapItem("SMGP_TOGGLG_120"))
            Me.ToolTipProps.SetToolTip(Me.btnLayerState, TranslateMapItem("SMGP_TOGGLAY_121"))
            Me.ToolTipProps.SetToolTip(Me.btnLayerAdd, TranslateMapItem("SMGP_ADDLAY_122"))
            Me.ToolTipProps.SetToolTip(Me.btnLayerDelete, TranslateMapItem("SMAP_DELETE_175"))
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the client database's translation when one is set, otherwise the key itself, and an
    ''' empty string if translation throws. Example: with no client database, "SMGP_PAN_114" comes
    ''' back unchanged and is shown as the text.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            If Not ClientDB Is Nothing Then
                Return ClientDB.TranslateMapItem(key)
            End If
            Return key
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Shows the state of the database's active layer, not of the combo item, so the icon follows
    ''' whatever layer the database made active.
    ''' </summary>
    Private Sub cboLayers_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboLayers.TextChanged
        Try
            If Not Me.CurrentSMapSurface.ActiveSite.Database.ActiveLayer Is Nothing Then
                If Me.CurrentSMapSurface.ActiveSite.Database.ActiveLayer.LayerOn Then
                    Me.SetLayerButtonStateOn()
                Else
                    Me.SetLayerButtonStateOff()
                End If
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the combo whenever the layer manager used by this control's add, delete and rename
    ''' operations publishes RefreshAllLayers.
    ''' </summary>
    Private Sub RefreshLayers_Handler(ByVal sender As Object) Handles m_LMGR.RefreshAllLayers
        Try
            Me.LoadComboLayers()
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fired by the open add-layer dialog. A Nothing layer is ignored; otherwise the layer is added
    ''' to the active database's user layers and every listener is told to refresh.
    ''' </summary>
    Private Sub m_frmAddNewLayer_NewLayer(ByVal sender As Object, ByVal layer As SMLayer) Handles m_frmAddNewLayer.NewLayer
        Try
            If Not layer Is Nothing Then
                Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Add(layer)
                Me.m_LMGR.RefreshLayers(Me)
            End If
        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region
#End Region
End Class
