' A user control that lists the system's sites, each with its controllers, in one tree. A second
' tree lists the stations of the selected controller. Items that already have map graphic
' references get a link icon drawn over their picture, and sites, controllers with a recolour, and
' stations get red text. Either tree's active node can be dragged out as an UltraTreeNode with
' Copy or Link effects. Data comes from the IMMSSystem given through SystemReference: Populate
' rebuilds the site tree, and selecting a controller fills mcolStations and rebuilds the station
' tree. The system's events and the view option buttons trigger a rebuild and then reselect the
' last chosen node.
Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics
Imports IMSCore
Imports IMSCore.CoreFramework
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager
Imports ControllerEmulation.SharedLib
Imports Infragistics.Win.UltraWinTree

Public Class ctlMapLinker
    Implements IMapTranslation

    ''' <summary>
    ''' Hands the key to the attached system for translation; with no system attached the key is
    ''' returned unchanged.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        If SystemReference IsNot Nothing Then
            Return SystemReference.TranslateMapItem(key)
        Else
            Return key
        End If
    End Function

    ''' <summary>
    ''' Every handler in this control sends caught exceptions here, so a failure inside a UI event
    ''' is reported through this handler instead of escaping the event.
    ''' </summary>
    Private beHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlExplorerBarMapGroup")
    ''' <summary>
    ''' Declared WithEvents, so assigning a new system through SystemReference moves the
    ''' MapDBActivated and RefreshMapLinks handlers from the old system to the new one.
    ''' </summary>
    Private WithEvents _system As IMMSSystem
    ''' <summary>
    ''' Last item picked in the site/controller tree. It survives rebuilds: Populate reselects it by
    ''' key, and when it is a controller it decides which stations the station tree shows.
    ''' </summary>
    Private _selectedclientobject As ILinkableClientObject
    ''' <summary>
    ''' Last station made active in the station tree, reselected by key each time the station tree
    ''' is rebuilt.
    ''' </summary>
    Private _selectedstationobject As ILinkableStationObject
    Private WithEvents _frmy As frmConfigureMaps
    Private WithEvents m_MapEditModeMGR As MapEditModeMGR = New MapEditModeMGR
    ''' <summary>
    ''' Stations of the selected controller, in the order GetStationsColl returned them.
    ''' gridStations rows are matched to this list by row index.
    ''' </summary>
    Private mcolStations As List(Of Station) = New List(Of Station)
    ''' <summary>
    ''' Key of the node last selected in the site tree. The option-button and system-event handlers
    ''' reselect by this key after a rebuild.
    ''' </summary>
    Private mstrSelectedNodeKey As String = ""
    ''' <summary>
    ''' Point where the mouse was pressed in the station tree; the ...le_Point field below holds the
    ''' same for the site tree, so each tree measures its drag threshold from its own press.
    ''' </summary>
    Private m_MouseOverls_Point As Point
    Private m_MouseOverle_Point As Point

    Public Property SystemReference() As IMMSSystem
        Get
            Return _system
        End Get
        Set(ByVal value As IMMSSystem)
            _system = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the captions of the two view option buttons from the I18n string table.
    ''' </summary>
    Private Sub Localize()
        Try
            optSitesAndControllers.Text = I18n.GetString("EXPB_CTLRS_2335")
            optViewAll.Text = I18n.GetString("EXPB_STATS_2336")
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds only what the changed object affects. A station change rebuilds just the station
    ''' tree, and only when a controller is selected. A site change rebuilds just the site tree.
    ''' Anything else rebuilds the site tree and then the station tree. A Nothing argument does
    ''' nothing.
    ''' </summary>
    Public Sub RefreshLinks(ByVal obj As ILinkableClientObject)
        Try
            If obj Is Nothing Then
                Exit Sub
            End If
            If TypeOf obj Is Station Then
                If TypeOf _selectedclientobject Is ControllerBase Then v_treeStations_AfterSelect(CType(_selectedclientobject, ControllerBase))
            ElseIf TypeOf obj Is SiteBase Then
                Me.Populate()
            Else
                Me.Populate()
                If TypeOf _selectedclientobject Is ControllerBase Then v_treeStations_AfterSelect(CType(_selectedclientobject, ControllerBase))
            End If
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the site tree from scratch with one top-level node per site that is not marked
    ''' Deleted and one child node per controller. It then reselects _selectedclientobject. Does
    ''' nothing when no system is attached.
    ''' </summary>
    Public Sub Populate()
        Try
            If _system Is Nothing Then
                Exit Sub
            End If
            ' The old nodes' images are clones owned by the nodes, so they are disposed before
            ' Clear drops the last reference to them.
            DisposeNodeImages(Me.treeLinker.Nodes)
            Me.treeLinker.Nodes.Clear()

            ' Image 8 is the link overlay. Each node picture is a clone of an image-list image, so
            ' drawing the overlay onto it leaves the shared image-list image unchanged.
            Dim linkImage As Image = CType(Me.imlLeftTree.Images(8).Clone, Image)
            Me.treeLinker.Override.SelectionType = SelectType.Single
            For Each ss As SiteBase In _system.SystemSites
                If ss.DataStatus <> DataStatus_e.Deleted Then
                    Dim strKey As String = ss.Key
                    Dim strName As String = ss.FullName
                    Dim n As UltraTreeNode = New UltraTreeNode(strKey, strName)
                    n.Override.SelectionType = SelectType.Single
                    Dim img As Image
                    If TypeOf ss Is SiteACC Then
                        img = CType(Me.imlLeftTree.Images(6).Clone, Image)
                        ' A site with at least one graphic object reference gets the overlay drawn
                        ' at the top-left corner of its picture and red text; otherwise it keeps
                        ' the plain picture.
                        If ss.GraphicObjectRefs.Count > 0 Then
                            Using grfx As Graphics = Graphics.FromImage(img)
                                grfx.DrawImageUnscaled(linkImage, New Drawing.Point(0, 0))
                                n.Override.NodeAppearance.ForeColor = Color.Red
                            End Using
                        End If
                        n.LeftImages.Add(img)
                    Else
                        img = CType(Me.imlLeftTree.Images(1).Clone, Image)
                        If ss.GraphicObjectRefs.Count > 0 Then
                            Using grfx As Graphics = Graphics.FromImage(img)
                                grfx.DrawImageUnscaled(linkImage, New Drawing.Point(0, 0))
                                n.Override.NodeAppearance.ForeColor = Color.Red
                            End Using
                        End If
                        n.LeftImages.Add(img)
                    End If
                    ' The Tag carries the site object itself; the selection handler reads it back
                    ' from here.
                    n.Tag = ss

                    'add in Controllers - for now - throw all of the controllers into the SiteGraphic.
                    For Each sc As ControllerBase In ss.SiteControllers
                        ' Controllers marked Deleted or of type NONE get no node. A BController
                        ' gets picture 2 and an ACCController gets picture 5. A controller of any
                        ' other class still gets a node, but with no picture.
                        If sc.DataStatus <> DataStatus_e.Deleted AndAlso sc.ControllerType <> IMMSEnums.ControllerType_e.NONE Then
                            strKey = sc.Key
                            strName = sc.FullName
                            Dim nc As UltraTreeNode = New UltraTreeNode(strKey, strName)
                            nc.Override.SelectionType = SelectType.Single
                            nc.Tag = sc

                            If TypeOf sc Is BController Then
                                img = CType(Me.imlLeftTree.Images(2).Clone, Image)
                                If sc.GraphicObjectRefs.Count > 0 Then
                                    Using grfx As Graphics = Graphics.FromImage(img)
                                        grfx.DrawImageUnscaled(linkImage, New Drawing.Point(0, 0))
                                    End Using
                                    nc.Override.NodeAppearance.ForeColor = Color.Red
                                End If
                                nc.LeftImages.Add(img)
                            ElseIf TypeOf sc Is ACCController Then
                                img = CType(Me.imlLeftTree.Images(5).Clone, Image)
                                If sc.GraphicObjectRefs.Count > 0 Then
                                    Using grfx As Graphics = Graphics.FromImage(img)
                                        grfx.DrawImageUnscaled(linkImage, New Drawing.Point(0, 0))
                                    End Using
                                    nc.Override.NodeAppearance.ForeColor = Color.Red
                                End If
                                nc.LeftImages.Add(img)
                            End If

                            n.Nodes.Add(nc)
                        End If
                    Next

                    Me.treeLinker.Nodes.Add(n)
                End If
            Next
            ' The overlay clone is only drawn from, so it is disposed once every node picture is
            ' built.
            linkImage.Dispose()
            ' A failure here, such as the previously selected key no longer being in the tree, is
            ' swallowed by the empty Catch, so the rebuild itself still counts as complete.
            If _selectedclientobject IsNot Nothing Then
                Try
                    Dim nodetoselect As UltraTreeNode = Me.treeLinker.GetNodeByKey(_selectedclientobject.Key)
                    nodetoselect.BringIntoView()
                    nodetoselect.Selected = True
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the station tree for one controller, with one top-level node per entry in its
    ''' StationList. The tree is cleared before the Nothing checks, so with no system or no
    ''' controller it is left empty.
    ''' </summary>
    Private Sub v_treeStations_AfterSelect(ByVal c As ControllerBase)
        Try
            ' Station pictures are clones owned by the nodes and are disposed before the tree is
            ' cleared, as in Populate.
            DisposeNodeImages(Me.treeStations.Nodes)
            Me.treeStations.Nodes.Clear()
            If _system Is Nothing Then
                Exit Sub
            End If
            If c Is Nothing Then
                Exit Sub
            End If

            Dim strKey As String = c.Key
            Dim strName As String = c.FullName
            Dim n As UltraTreeNode = New UltraTreeNode(strKey, strName)
            n.Override.SelectionType = SelectType.Single
            Dim LinkImage As Image = CType(Me.imlLeftTree.Images(8).Clone, Image)
            Dim cImage As Image
            ' Picks the controller's picture by type: ICC uses image 2, while ACC, ACCDecoder and
            ' every unlisted type use image 5.
            Select Case c.ControllerType
                Case IMMSEnums.ControllerType_e.ICC
                    cImage = CType(Me.imlLeftTree.Images(2).Clone, Image)
                Case IMMSEnums.ControllerType_e.None
                    cImage = CType(Me.imlLeftTree.Images(3).Clone, Image)
                Case IMMSEnums.ControllerType_e.None
                    cImage = CType(Me.imlLeftTree.Images(4).Clone, Image)
                Case IMMSEnums.ControllerType_e.ACC
                    cImage = CType(Me.imlLeftTree.Images(5).Clone, Image)
                Case IMMSEnums.ControllerType_e.ACCDecoder
                    cImage = CType(Me.imlLeftTree.Images(5).Clone, Image)
                Case Else
                    cImage = CType(Me.imlLeftTree.Images(5).Clone, Image)
            End Select
            If c.GraphicObjectRefs.Count > 0 Then
                Using grfx As Graphics = Graphics.FromImage(cImage)
                    grfx.DrawImageUnscaled(LinkImage, New Drawing.Point(0, 0))
                End Using
            End If
            n.LeftImages.Add(cImage)
            n.Tag = c

            'add in Stations
            For Each s As Station In c.StationList
                ' Each station node uses image 9. A station with a GraphicObjectRef gets the link
                ' overlay and red text.
                strKey = s.Key
                strName = s.FullName
                Dim ns As UltraTreeNode = New UltraTreeNode(strKey, strName)
                ns.Override.SelectionType = SelectType.Single
                Dim img As Image = CType(Me.imlLeftTree.Images(9).Clone, Image)
                If s.GraphicObjectRef IsNot Nothing Then
                    Using grfx As Graphics = Graphics.FromImage(img)
                        grfx.DrawImageUnscaled(LinkImage, New Drawing.Point(0, 0))
                        ns.Override.NodeAppearance.ForeColor = Color.Red
                    End Using
                End If
                ns.LeftImages.Add(img)
                ns.Tag = s
                Me.treeStations.Nodes.Add(ns)
            Next
            ' The overlay clone is disposed here, after the loop has finished drawing from it.
            LinkImage.Dispose()
            cImage.Dispose()

            ' Restores the station selection by key. Any failure, including a station that is no
            ' longer listed, is ignored by the empty Catch.
            If _selectedstationobject IsNot Nothing Then
                Try
                    Dim nodetoselect As UltraTreeNode = Me.treeStations.GetNodeByKey(_selectedstationobject.Key)
                    nodetoselect.BringIntoView()
                    nodetoselect.Selected = True
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Records the newly selected site or controller. For a controller it loads that controller's
    ''' stations and rebuilds the station tree. The station pane is shown only when View All is
    ''' checked, and it is collapsed whenever a site is picked.
    ''' </summary>
    Private Sub v_treeLinker_AfterNodeSelected_Call(ByVal sender As Object, ByVal e As SelectEventArgs) Handles treeLinker.AfterSelect
        Try
            ' A selection change that only removes nodes leaves the previous selection state
            ' untouched.
            If e.NewSelections.Count = 0 Then
                Exit Sub
            End If

            Dim sn As UltraTreeNode = Me.treeLinker.SelectedNodes.Item(0)
            mstrSelectedNodeKey = sn.Key
            ' The node Tag holds the site or controller that Populate stored there.
            _selectedclientobject = CType(sn.Tag, ISystemDevice)
            If TypeOf _selectedclientobject Is ILinkableControllerObject Then
                Dim colStations As ArrayList = CType(_selectedclientobject, ILinkableControllerObject).GetStationsColl()
                Me.mcolStations.Clear()
                ' Only entries that are Station objects are copied into mcolStations. When
                ' GetStationsColl returns Nothing, the list stays empty and the station tree is
                ' not rebuilt.
                If colStations IsNot Nothing Then
                    For Each o As Object In colStations
                        If TypeOf o Is Station Then
                            Me.mcolStations.Add(o)
                        End If
                    Next
                    Me.v_treeStations_AfterSelect(_selectedclientobject)
                End If
                If Me.optViewAll.Checked = True Then
                    Me.SplitContainer1.Panel2Collapsed = False
                End If
            Else
                ' A site is not a controller, so there are no stations to show and the station
                ' pane is hidden.
                Me.SplitContainer1.Panel2Collapsed = True
            End If
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub v_gridStations_InitializeLayout(ByVal sender As Object, _
              ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) _
              Handles gridStations.InitializeLayout
        ' Grid clicks select whole rows, headers can be pinned with a button, and columns resize
        ' to fill the width.
        Try
            e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            e.Layout.UseFixedHeaders = True
            e.Layout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button
            e.Layout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns

            ' The layout is left alone until a data source with columns is bound.
            If Me.gridStations.DataSource Is Nothing Then
            ElseIf Me.gridStations.DisplayLayout.Bands.Item(0).Columns.Count = 0 Then
            ElseIf Me.gridStations.DataSource Is Nothing Then
                e.Layout.Bands(0).Columns.ClearUnbound()
            Else
                Dim i As Integer
                ' Every column is centred and hidden, and then only FullName is shown, left
                ' aligned with a localised caption. A source without a FullName column throws, and
                ' the exception goes to beHandler.
                For i = 0 To Me.gridStations.DisplayLayout.Bands.Item(0).Columns.Count - 1
                    Me.gridStations.DisplayLayout.Bands.Item(0).Columns.Item(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
                    Me.gridStations.DisplayLayout.Bands.Item(0).Columns.Item(i).Hidden = True
                Next
                Me.gridStations.DisplayLayout.Bands.Item(0).Columns.Item("FullName").Hidden = False
                Me.gridStations.DisplayLayout.Bands.Item(0).Columns.Item("FullName").Header.VisiblePosition = 1
                Me.gridStations.DisplayLayout.Bands.Item(0).Columns.Item("FullName").Header.Caption = I18n.GetString("FRMC_NAME_294")
                Me.gridStations.DisplayLayout.Bands.Item(0).Columns.Item("FullName").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            End If
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Tags each grid row with the station at the same index in mcolStations, so rows must arrive
    ''' in list order. A station with graphic references gets image 7 on its row; others have the
    ''' image cleared.
    ''' </summary>
    Private Sub v_gridStations_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridStations.InitializeRow
        Try
            Dim i As Integer = e.Row.Index
            e.Row.Tag = Me.mcolStations.Item(e.Row.Index)
            If Me.mcolStations.Item(e.Row.Index).GraphicObjectRefs.Count > 0 Then
                e.Row.Appearance.Image = 7
            Else
                e.Row.Appearance.Image = Nothing
            End If
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub v_optSitesAndControllers_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optSitesAndControllers.CheckedChanged
        Try
            ' When Sites and Controllers is checked the station pane is collapsed; otherwise it is
            ' shown. The tree is then rebuilt and the last selected key reselected.
            If optSitesAndControllers.Checked = True Then
                Me.SplitContainer1.Panel2Collapsed = True
            Else
                Me.SplitContainer1.Panel2Collapsed = False
            End If
            Try
                Me.Populate()
                If Len(mstrSelectedNodeKey) > 0 Then
                    Dim nodetoselect As UltraTreeNode = Me.treeLinker.GetNodeByKey(mstrSelectedNodeKey)
                    If Not (nodetoselect Is Nothing) Then
                        nodetoselect.BringIntoView()
                        nodetoselect.Selected = True
                    End If
                End If
            Catch ex As Exception
                beHandler.HandleException(ex, True)
            End Try
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' When the system activates a map database, the site tree is rebuilt so the link markings
    ''' reflect it, and the last selected key is reselected.
    ''' </summary>
    Private Sub v_RefreshMapLinks(ByVal sender As Object, ByVal dbo As SMDB) Handles _system.MapDBActivated
        Try
            Me.Populate()
            If Len(mstrSelectedNodeKey) > 0 Then
                Dim nodetoselect As UltraTreeNode = Me.treeLinker.GetNodeByKey(mstrSelectedNodeKey)
                If Not (nodetoselect Is Nothing) Then
                    nodetoselect.BringIntoView()
                    nodetoselect.Selected = True
                End If
            End If
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The station pane starts collapsed and appears only once a controller is selected while View
    ''' All is checked.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            Me.SplitContainer1.Panel2Collapsed = True
            Me.gridStations.Text = ""
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Records the station whose node is now active, but only if its Tag is a linkable station.
    ''' Other tags keep the previous station selection.
    ''' </summary>
    Private Sub v_treeStations_AfterSelect(ByVal sender As Object, ByVal e As SelectEventArgs) Handles treeStations.AfterSelect
        Try


            If treeStations.ActiveNode Is Nothing = False Then
                If TypeOf treeStations.ActiveNode.Tag Is ILinkableStationObject Then
                    _selectedstationobject = CType(treeStations.ActiveNode.Tag, ILinkableStationObject)
                End If
            End If

        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' A mouse move with the left button held, beyond the system drag size, starts a drag of the
    ''' tree's ActiveNode when there is one. DoDragDrop does not return until the drop
    ''' finishes or is cancelled. Drop targets receive an UltraTreeNode and must accept Copy or
    ''' Link.
    ''' </summary>
    Private Sub v_treeLinker_MouseMove_Call(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeLinker.MouseMove
        Dim t As UltraTree = CType(sender, UltraTree)
        Try
            ' While a tree is being scrolled no drag starts, so dragging a scrollbar is not taken
            ' as dragging a node.
            If m_Scrolling = True Then
                Exit Sub
            End If

            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim p As Point = New Point(e.X, e.Y)
                ' The no-drag zone is a DragSize rectangle centred on the mouse-down point. With a
                ' 4 by 4 drag size and a press at (100,50), the rectangle covers x 98 to 101 and y
                ' 48 to 51, so moving to (102,50) starts the drag.
                Dim rectDragStart As Rectangle = New Rectangle( _
                m_MouseOverle_Point, Windows.Forms.SystemInformation.DragSize)
                rectDragStart.X = rectDragStart.X - Windows.Forms.SystemInformation.DragSize.Width / 2
                rectDragStart.Y = rectDragStart.Y - Windows.Forms.SystemInformation.DragSize.Height / 2

                ' Send the drag-and-drop data and specify that both Copy and Link effects     
                ' are initially supported. 
                If Not rectDragStart.Contains(p) AndAlso t.ActiveNode IsNot Nothing Then
                    t.DoDragDrop(t.ActiveNode, DragDropEffects.Copy Or DragDropEffects.Link)
                End If

            End If
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    Private m_Dragging As Boolean
    ''' <summary>
    ''' Set by a Scroll event on either tree and cleared by MouseUp on either tree. It blocks drag
    ''' starts in both trees in between.
    ''' </summary>
    Private m_Scrolling As Boolean

    ''' <summary>
    ''' Walks the nodes depth first, disposing every Image in each node's LeftImages after handling
    ''' that node's children. This must run before the collection is cleared.
    ''' </summary>
    Private Sub DisposeNodeImages(ByVal nodes As TreeNodesCollection)
        For Each nd As UltraTreeNode In nodes
            DisposeNodeImages(nd.Nodes)
            For Each o As Object In nd.LeftImages
                If TypeOf o Is Image Then CType(o, Image).Dispose()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same drag start as in the site tree, measured from the press point recorded in the station
    ''' tree.
    ''' </summary>
    Private Sub v_treeStations_MouseMove_Call(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeStations.MouseMove
        Dim t As UltraTree = CType(sender, UltraTree)
        Try
            If m_Scrolling = True Then
                Exit Sub
            End If
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim p As Point = New Point(e.X, e.Y)
                Dim rectDragStart As Rectangle = New Rectangle( _
                m_MouseOverls_Point, Windows.Forms.SystemInformation.DragSize)
                rectDragStart.X = rectDragStart.X - Windows.Forms.SystemInformation.DragSize.Width / 2
                rectDragStart.Y = rectDragStart.Y - Windows.Forms.SystemInformation.DragSize.Height / 2

                ' Send the drag-and-drop data and specify that both Copy and Link effects     
                ' are initially supported. 
                If Not rectDragStart.Contains(p) AndAlso t.ActiveNode IsNot Nothing Then
                    t.DoDragDrop(t.ActiveNode, DragDropEffects.Copy Or DragDropEffects.Link)
                End If

            End If
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub v_optViewAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optViewAll.CheckedChanged
        Try
            ' Applies the same pane rule as the Sites and Controllers handler, based on that
            ' button's state, then rebuilds and reselects the last selected key.
            If optSitesAndControllers.Checked = True Then
                Me.SplitContainer1.Panel2Collapsed = True
            Else
                Me.SplitContainer1.Panel2Collapsed = False
            End If
            Try
                Me.Populate()
                If Len(mstrSelectedNodeKey) > 0 Then
                    Dim nodetoselect As UltraTreeNode = Me.treeLinker.GetNodeByKey(mstrSelectedNodeKey)
                    If Not (nodetoselect Is Nothing) Then
                        nodetoselect.BringIntoView()
                        nodetoselect.Selected = True
                    End If
                End If
            Catch ex As Exception
                beHandler.HandleException(ex, True)
            End Try
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the site tree and then, when something is selected, the station tree for the
    ''' selected object.
    ''' </summary>
    Private Sub v_RefreshLinks(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.Populate()
            If _selectedclientobject IsNot Nothing Then
                v_treeStations_AfterSelect(_selectedclientobject)
            End If
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' When the system reports changed map links, the site tree is rebuilt so its link markings are
    ''' current, and the last selected key is reselected.
    ''' </summary>
    Private Sub v_system_RefreshMapLinks(ByVal colDevices As Object) Handles _system.RefreshMapLinks
        Try
            Me.Populate()
            If Len(mstrSelectedNodeKey) > 0 Then
                Dim nodetoselect As UltraTreeNode = Me.treeLinker.GetNodeByKey(mstrSelectedNodeKey)
                If Not (nodetoselect Is Nothing) Then
                    nodetoselect.BringIntoView()
                    nodetoselect.Selected = True
                End If
            End If
        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub v_treeLinker_MouseDown_Call(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeLinker.MouseDown
        Dim t As UltraTree = CType(sender, UltraTree)
        Try
            'If the mouse is over a node record the coordinates
            If Not TypeOf t Is UltraTree Then
                Exit Sub
            End If

            ' Stores the press point that the site tree's MouseMove uses as the centre of its
            ' no-drag zone.
            m_MouseOverle_Point = New Point(e.X, e.Y)

        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try

    End Sub


    Private Sub v_treeStations_MouseDown_Call(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeStations.MouseDown
        Dim t As UltraTree = CType(sender, UltraTree)
        Try
            ' Stores the press point that the station tree's MouseMove uses as the centre of its
            ' no-drag zone.
            m_MouseOverls_Point = New Point(e.X, e.Y)

        Catch ex As Exception
            beHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Releasing the mouse over either tree ends the scrolling state, so drags can start again.
    ''' </summary>
    Private Sub v_treeLinker_MouseUp_Call(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeLinker.MouseUp, treeStations.MouseUp
        Me.m_Scrolling = False
    End Sub
    ''' <summary>
    ''' Any scroll of either tree blocks drag starts until the next MouseUp.
    ''' </summary>
    Private Sub v_treeLinker_Scroll_Call(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.TreeScrollEventArgs) Handles treeLinker.Scroll, treeStations.Scroll
        Try
            Me.m_Scrolling = True
        Catch ex As Exception

        End Try
    End Sub
End Class
