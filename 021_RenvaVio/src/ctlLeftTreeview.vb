' Shows a system as a tree, with the system at the root, its sites below it and, outside home
' mode, each site's controllers below the site. It keeps the tree's selection in step with the
' system object and its communications manager. Setting System_IMMS rebuilds the whole tree
' through FillTheTree, ShowSitesOnTree and ShowControllersOnTree, so HomeMode, RetrieveMode and
' RetrievedControllersMode must already hold their values when it is set. The lookup and selection
' methods all assume this layout: the system node is Nodes(0), sites are its children, and
' controllers are children of their site. Node changes made by code or by the mouse pass through
' tvwMain_AfterSelect, which records the node, forwards its item and raises SelectedTypeChanged.
' Mouse clicks can also raise GenerateMenu or UpdateHomeScreen for the host.
Option Compare Text
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums

Public Class ctlLeftTreeview

    ''' <summary>
    ''' Raised from tvwMain_AfterSelect, and from tvwMain_MouseDown when the already selected node
    ''' is clicked again in retrieve mode. It carries the IMMSType of the selected node's item.
    ''' </summary>
    Public Event SelectedTypeChanged(ByVal sender As Object, ByVal newSelect As IMSCore.IMMSEnums.IMMSCommandType_e)
    ''' <summary>
    ''' Raised on a right-click over a node. The point is e.X and e.Y from MouseDown, so it is in
    ''' tvwMain client coordinates.
    ''' </summary>
    Public Event GenerateMenu(ByVal newSelect As IMSCore.IMMSEnums.IMMSCommandType_e, ByVal pt As System.Drawing.Point)
    ''' <summary>
    ''' Raised on every left-click over a node while HomeMode is True.
    ''' </summary>
    Public Event UpdateHomeScreen(ByVal sender As Object)
    ''' <summary>
    ''' Raised from tvwMain_BeforeSelect. tvwMain_MouseDown also raises it by hand when the already
    ''' selected node is clicked again, because assigning the same SelectedNode raises no select
    ''' events.
    ''' </summary>
    Public Event BeforeNodeSelection(ByVal sender As Object, ByVal nd As System.Windows.Forms.TreeNode)
    Public Delegate Sub ClearNodes()
    ''' <summary>
    ''' Used by EnsureSelectedIsVisible to marshal itself onto the control's UI thread.
    ''' </summary>
    Private Delegate Sub EnsureVis()
    Private Const ICON_SIZE As Integer = 20
    ''' <summary>
    ''' Image indexes for node icons. ICON_SYSTEM serves the root node, sites use ICON_CONVENTIONAL
    ''' or ICON_ACC, and controllers use ICON_ACC or ICON_LOCAL.
    ''' </summary>
    Private Const ICON_SYSTEM As Integer = 0
    Private Const ICON_CONVENTIONAL As Integer = 1
    Private Const ICON_ACC As Integer = 2
    Private Const ICON_LOCAL As Integer = 3
    Private Const ICON_CLOSEDGROUP As Integer = 4
    Private Const NODE_SELECTED As Integer = 0
    Private Const NODE_NOTSELECTED As Integer = 1
    Private Const NODE_EXPANDED As Integer = 2
    ''' <summary>
    ''' Every Catch in this control passes its exception here with True as the second argument.
    ''' </summary>
    Private m_UnexpectedExceptionHandler As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlLeftTreeview")
    ''' <summary>
    ''' Starts True, so unless it is changed before System_IMMS is set, the tree holds only the
    ''' system and its sites, with no controllers.
    ''' </summary>
    Private m_HomeMode As Boolean = True
    ''' <summary>
    ''' When True, only ACC sites that have at least one controller are shown, and ACC controllers
    ''' with retrieved data are drawn bold and blue.
    ''' </summary>
    Private m_RetrieveMode As Boolean = False
    ''' <summary>
    ''' When True, FillTheTree clears the tree and adds nothing, not even the root.
    ''' </summary>
    Private m_RetrievedControllersMode As Boolean = False
    Private m_imms As IMSCore.CoreFramework.IMMSSystem
    ''' <summary>
    ''' The node last chosen through a click, tvwMain_AfterSelect or a Select method. It is set
    ''' together with tvwMain.SelectedNode.
    ''' </summary>
    Private m_IMMSSelected As IMSCore.CoreFramework.CommanderTreenode
    ''' <summary>
    ''' Only its Count is read here: tvwMain_MouseDown handles left-clicks in retrieve mode only
    ''' while the list is non-empty.
    ''' </summary>
    Private m_RetrievedControllers As New List(Of IMSCore.CoreFramework.ACCController)

    ''' <summary>
    ''' Selecting the root through SelectedNode raises tvwMain_AfterSelect when the selection
    ''' changes. On an empty tree it returns Nothing and changes nothing.
    ''' </summary>
    Public Function GetAndSelectSystemNode() As IMSCore.CoreFramework.CommanderTreenode
        Dim node As IMSCore.CoreFramework.CommanderTreenode
        Try
            If tvwMain.Nodes.Count > 0 Then
                tvwMain.SelectedNode = tvwMain.Nodes(0)
                node = CType(tvwMain.Nodes(0), IMSCore.CoreFramework.CommanderTreenode)
            Else
                node = Nothing
            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
        Return node
    End Function

    Public Property IMMSSelected() As IMSCore.CoreFramework.CommanderTreenode
        Get
            Return m_IMMSSelected
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.CommanderTreenode)
            m_IMMSSelected = Value
        End Set
    End Property

    ''' <summary>
    ''' Matches sites by SiteID and controllers by ControllerID, so a different object instance with
    ''' the same IDs still finds its node. The select methods instead compare by object identity. It
    ''' returns Nothing for other device types and when no node matches.
    ''' </summary>
    Public Function GetNodeByDevice(ByVal immsObj As GenericCommManager.mdlDeclarations.ISystemDevice) As IMSCore.CoreFramework.CommanderTreenode
        Try
            If TypeOf immsObj Is IMSCore.CoreFramework.SiteBase Then
                Dim st As IMSCore.CoreFramework.CommanderTreenode
                ' On an empty tree Nodes.Item(0) throws, and the Catch reports it before the
                ' method returns Nothing.
                For Each st In tvwMain.Nodes.Item(0).Nodes
                    If CType(st.IMMSItem, IMSCore.CoreFramework.SiteBase).SiteID = CType(immsObj, IMSCore.CoreFramework.SiteBase).SiteID Then
                        Return st
                    End If
                Next
                ' If no site matches, it returns here without looking for controllers.
                Return Nothing
            End If

            If TypeOf immsObj Is IMSCore.CoreFramework.ControllerBase Then
                Dim acx As IMSCore.CoreFramework.CommanderTreenode
                For Each acx In tvwMain.Nodes.Item(0).Nodes
                    ' Finds the controller's site first, by Site.SiteID, and then scans only that
                    ' site's children. In home mode sites have no child nodes, so controllers are
                    ' never found.
                    If CType(acx.IMMSItem, IMSCore.CoreFramework.SiteBase).SiteID = CType(immsObj, IMSCore.CoreFramework.ControllerBase).Site.SiteID Then
                        Dim i As Integer = acx.Index
                        Dim c As IMSCore.CoreFramework.CommanderTreenode
                        ' Nodes(0).Nodes(i) is the site node acx itself.
                        For Each c In tvwMain.Nodes(0).Nodes(i).Nodes
                            If CType(c.IMMSItem, IMSCore.CoreFramework.ControllerBase).ControllerID = CType(immsObj, IMSCore.CoreFramework.ControllerBase).ControllerID Then
                                Return c
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
        Return Nothing
    End Function

    Public Sub SelectNode(ByVal immsObj As GenericCommManager.mdlDeclarations.ISystemDevice)
        Try
#If CONFIG = "Debug" Then
            DebugOutput("Start: ctlLeftTreeview.SelectNode")
#End If
            ' A Nothing device selects nothing and does not reach the visibility call in
            ' SelectNewAddedItem.
            If immsObj Is Nothing Then Exit Sub
            SelectNewAddedItem(immsObj)
#If CONFIG = "Debug" Then
            DebugOutput("End: ctlLeftTreeview.SelectNode")
#End If

        Catch ex As System.Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each assignment rebuilds the tree from scratch, even when the same system is assigned again.
    ''' The rebuild drops every node, so the tree's selection is lost.
    ''' </summary>
    Public Property System_IMMS() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return m_imms
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.IMMSSystem)
            m_imms = Value
#If CONFIG = "Debug" Then
            DebugOutput("Start: LeftTreeview Property Set")
#End If
            ' With Nothing assigned, the tree is left empty.
            FillTheTree()
#If CONFIG = "Debug" Then
            DebugOutput("End: LeftTreeview Property Set")
#End If
        End Set
    End Property

    Public Property RetrieveMode() As Boolean
        Get
            Return m_RetrieveMode
        End Get
        Set(ByVal Value As Boolean)
            m_RetrieveMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Only switches drag-and-drop: dropping is allowed outside home mode. Changing it does not
    ''' rebuild the tree, so controller nodes appear or disappear only on the next System_IMMS
    ''' assignment.
    ''' </summary>
    Public Property HomeMode() As Boolean
        Get
            Return m_HomeMode
        End Get
        Set(ByVal Value As Boolean)
            m_HomeMode = Value
            If m_HomeMode = True Then
                tvwMain.AllowDrop = False
            Else
                tvwMain.AllowDrop = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Wired to DragOver, so the effect is set on every move of the drag over the tree, offering
    ''' Copy or Link.
    ''' </summary>
    Private Sub tvwMain_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwMain.DragOver
        e.Effect = DragDropEffects.Copy Or DragDropEffects.Link
    End Sub

    Private Sub tvwMain_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvwMain.ItemDrag
        Try
            ' The dragged TreeNode itself is the drag data.
            Me.tvwMain.DoDragDrop(e.Item, DragDropEffects.Copy Or DragDropEffects.Link)
        Catch ex As System.Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Property RetrievedControllersMode() As Boolean
        Get
            Return m_RetrievedControllersMode
        End Get
        Set(ByVal Value As Boolean)
            m_RetrievedControllersMode = Value
        End Set
    End Property



    ''' <summary>
    ''' Selects the node at the given level that belongs to nd. System selects the root. Site
    ''' selects nd's site, whether nd holds a site or a controller. Controller selects nd's own
    ''' controller. Nodes are compared by object identity.
    ''' </summary>
    Public Sub SelectItemSwitchMode(ByVal nd As IMSCore.CoreFramework.CommanderTreenode, ByVal level As IMSCore.IMMSEnums.IMMSCommandType_e)
#If CONFIG = "Debug" Then
        DebugOutput("Start: SelectItemSwitchMode")
#End If
        Try
            If nd Is Nothing Then
#If CONFIG = "Debug" Then
                DebugOutput("End: SelectItemSwitchMode")
#End If
                Exit Sub
            End If
            ' A node without an item falls back to the root, when the tree has one.
            If nd.IMMSItem Is Nothing Then
                If tvwMain.Nodes.Count > 0 Then
                    tvwMain.SelectedNode = tvwMain.Nodes.Item(0)
                End If
#If CONFIG = "Debug" Then
                DebugOutput("End: SelectItemSwitchMode")
#End If
                Exit Sub
            End If
            Select Case level
                Case IMMSCommandType_e.system
                    ' On an empty tree this throws, and the Catch reports it.
                    tvwMain.SelectedNode = tvwMain.Nodes.Item(0)
                Case IMMSCommandType_e.site
                    ' Asking for the site level from the system node cannot resolve to a site, so
                    ' the root is selected instead.
                    If TypeOf nd.IMMSItem Is IMSCore.CoreFramework.IMMSSystem Then
                        If tvwMain.Nodes.Count > 0 Then
                            tvwMain.SelectedNode = tvwMain.Nodes.Item(0)
                        End If
#If CONFIG = "Debug" Then
                        DebugOutput("End: SelectItemSwitchMode")
#End If
                        Exit Sub
                    End If
                    If TypeOf nd.IMMSItem Is IMSCore.CoreFramework.ControllerBase Then
                        Dim ctrlr As IMSCore.CoreFramework.ControllerBase = CType(nd.IMMSItem, IMSCore.CoreFramework.ControllerBase)
                        Dim acx As IMSCore.CoreFramework.CommanderTreenode
                        For Each acx In tvwMain.Nodes.Item(0).Nodes
                            ' The loop does not stop at a match. If more than one site node held
                            ' the same object, the last one would end up selected.
                            If acx.IMMSItem Is ctrlr.Site Then
                                IMMSSelected = acx
                                tvwMain.SelectedNode = acx
                            End If
                        Next
                    Else
                        ' Any item that is neither the system nor a controller is cast to
                        ' SiteBase. Another type throws InvalidCastException, which the Catch
                        ' reports.
                        Dim site As IMSCore.CoreFramework.SiteBase = CType(nd.IMMSItem, IMSCore.CoreFramework.SiteBase)
                        Dim st As IMSCore.CoreFramework.CommanderTreenode
                        For Each st In tvwMain.Nodes.Item(0).Nodes
                            If st.IMMSItem Is site Then
                                IMMSSelected = st
                                tvwMain.SelectedNode = st
                            End If
                        Next
                    End If
                Case IMMSCommandType_e.controller
                    ' The controller level requires nd to hold a controller. The cast throws
                    ' otherwise.
                    Dim ctrlr As IMSCore.CoreFramework.ControllerBase = CType(nd.IMMSItem, IMSCore.CoreFramework.ControllerBase)
                    Dim acx As IMSCore.CoreFramework.CommanderTreenode
                    For Each acx In tvwMain.Nodes.Item(0).Nodes
                        If acx.IMMSItem Is ctrlr.Site Then
                            Dim i As Integer = acx.Index
                            Dim c As IMSCore.CoreFramework.CommanderTreenode
                            For Each c In tvwMain.Nodes(0).Nodes(i).Nodes
                                If c.IMMSItem Is ctrlr Then
                                    IMMSSelected = c
                                    tvwMain.SelectedNode = c
                                End If
                            Next
                        End If
                    Next
            End Select
#If CONFIG = "Debug" Then
            DebugOutput("End: SelectItemSwitchMode")
#End If

        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            Try
                ' Finally also runs after the Exit Sub returns inside the Try, so the selected
                ' node is scrolled into view on every path.
                Call EnsureSelectedIsVisible()
            Catch ex As Exception
                m_UnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Takes a plain Object and selects the node whose item is that exact site or controller. Other
    ''' types select nothing, and the Finally still scrolls to the current selection.
    ''' </summary>
    Public Sub SelectNewAddedItem(ByVal newIm As Object)
#If CONFIG = "Debug" Then
        DebugOutput("Start: SelectNewAddedItem")
#End If
        Try
            If TypeOf newIm Is IMSCore.CoreFramework.SiteBase Then
                Dim st As IMSCore.CoreFramework.CommanderTreenode
                ' Sites filtered out by FillTheTree or ShowSitesOnTree have no node, so nothing
                ' gets selected for them.
                For Each st In tvwMain.Nodes.Item(0).Nodes
                    If st.IMMSItem Is CType(newIm, IMSCore.CoreFramework.SiteBase) Then
                        IMMSSelected = st
                        tvwMain.SelectedNode = st
                    End If
                Next
#If CONFIG = "Debug" Then
                DebugOutput("End: SelectNewAddedItem")
#End If
                ' Exit Sub inside the Try still runs the Finally.
                Exit Sub
            End If

            If TypeOf newIm Is IMSCore.CoreFramework.ControllerBase Then
                Dim ctrlr As IMSCore.CoreFramework.ControllerBase = CType(newIm, IMSCore.CoreFramework.ControllerBase)
                Dim acx As IMSCore.CoreFramework.CommanderTreenode
                For Each acx In tvwMain.Nodes.Item(0).Nodes
                    If acx.IMMSItem Is ctrlr.Site Then
                        Dim i As Integer = acx.Index
                        Dim c As IMSCore.CoreFramework.CommanderTreenode
                        For Each c In tvwMain.Nodes(0).Nodes(i).Nodes
                            If c.IMMSItem Is ctrlr Then
                                IMMSSelected = c
                                tvwMain.SelectedNode = c
#If CONFIG = "Debug" Then
                                DebugOutput("End: SelectNewAddedItem")
#End If
                                ' Stops at the first matching controller. The site loop above
                                ' keeps scanning until a match is found.
                                Exit Sub
                            End If
                        Next
                    End If
                Next
            End If
#If CONFIG = "Debug" Then
            DebugOutput("End: SelectNewAddedItem")
#End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            Try
                Call EnsureSelectedIsVisible()
            Catch ex As Exception
                m_UnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the tree inside BeginUpdate and EndUpdate, so the tree is not repainted while many
    ''' nodes are added. It builds the root from m_imms, then one node per site; ShowSitesOnTree
    ''' adds the controllers.
    ''' </summary>
    Private Sub FillTheTree()
#If CONFIG = "Debug" Then
        DebugOutput("Start: FillTheTree")
#End If
        Dim s As IMSCore.CoreFramework.SiteBase
        Dim root As IMSCore.CoreFramework.CommanderTreenode
        root = Nothing
        Try
            tvwMain.BeginUpdate()
            ' Clearing comes before the Nothing check, so assigning Nothing also empties the tree.
            tvwMain.Nodes.Clear()
            If m_imms Is Nothing Then
                ' Exit Sub still runs the Finally, which calls EndUpdate to balance BeginUpdate.
                Exit Sub
            End If
            If RetrievedControllersMode Then
                ' In retrieved-controllers mode the tree stays empty.
                GoTo SkipSites
            End If
            root = New IMSCore.CoreFramework.CommanderTreenode(m_imms)
            tvwMain.Nodes.Add(root)
            root.IMMSItem = m_imms
            root.ImageIndex = ICON_SYSTEM
            root.SelectedImageIndex = ICON_SYSTEM
            For Each s In m_imms.SystemSites
                ' Sites whose DataStatus is 4 are left out. ShowSitesOnTree can also skip a site
                ' in retrieve mode.
                If s.DataStatus <> 4 Then Call ShowSitesOnTree(s, root)
            Next
SkipSites:
#If CONFIG = "Debug" Then
            ' The count includes sites that were skipped.
            DebugOutput("End: FillTheTree " & m_imms.SystemSites.Count & " sites")
#End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            If Not tvwMain Is Nothing Then
                tvwMain.EndUpdate()
            End If
        End Try
    End Sub

    Public Property RetrievedControllers() As List(Of IMSCore.CoreFramework.ACCController)
        Get
            Return m_RetrievedControllers
        End Get
        Set(ByVal Value As List(Of IMSCore.CoreFramework.ACCController))
            m_RetrievedControllers = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds one site node under Parent. Outside home mode it then adds the site's controllers,
    ''' sorted.
    ''' </summary>
    Private Sub ShowSitesOnTree(ByRef site As IMSCore.CoreFramework.SiteBase, ByRef Parent As IMSCore.CoreFramework.CommanderTreenode)
        Try
            ' In retrieve mode, only SiteACC sites with at least one controller are shown.
            If RetrieveMode Then
                If Not TypeOf site Is IMSCore.CoreFramework.SiteACC Then
                    Exit Sub
                End If
                If site.SiteControllers.Count = 0 Then
                    Exit Sub
                End If
            End If
            Dim st As IMSCore.CoreFramework.CommanderTreenode = New IMSCore.CoreFramework.CommanderTreenode(site)
            st.Text = site.FullName
            Parent.Nodes.Add(st)
            st.IMMSItem = site
            ' Conventional sites get their own icon, and every other site type gets the ACC icon.
            If TypeOf site Is IMSCore.CoreFramework.SiteConventional Then
                st.ImageIndex = ICON_CONVENTIONAL
                st.SelectedImageIndex = ICON_CONVENTIONAL
            Else
                st.ImageIndex = ICON_ACC
                st.SelectedImageIndex = ICON_ACC
            End If
            ' EnsureVisible expands the parent, so the root is open once its first site is added.
            st.EnsureVisible()
            If HomeMode Then

            Else
                ' Sorts the site's own SiteControllers list in place, so the new order also holds
                ' in the model outside the tree.
                site.SiteControllers.Sort()
                Dim a As IMSCore.CoreFramework.ControllerBase
                For Each a In site.SiteControllers
                    ' Controllers whose DataStatus is 4, or whose type is INVALID_CONTROLLER, are
                    ' left out.
                    If Not (a.DataStatus = 4) Then
                        If Not (a.ControllerType = ControllerType_e.INVALID_CONTROLLER) Then
                            ShowControllersOnTree(a, st)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ShowControllersOnTree(ByRef ctrlr As IMSCore.CoreFramework.ControllerBase, ByRef Parent As IMSCore.CoreFramework.CommanderTreenode)
        Try
            Dim ct As IMSCore.CoreFramework.CommanderTreenode = New IMSCore.CoreFramework.CommanderTreenode(ctrlr)
            Dim x As Integer
            ' ACC controllers are numbered by ControllerAddress. All other controllers are
            ' numbered by LocalID and always drawn regular black.
            If TypeOf ctrlr Is IMSCore.CoreFramework.ACCController Then
                x = ctrlr.ControllerAddress
                If RetrieveMode Then
                    ' In retrieve mode, an ACC controller that has a RetrievedController is drawn
                    ' bold blue, and one without is drawn regular black.
                    If CType(ctrlr, IMSCore.CoreFramework.ACCController).RetrievedController IsNot Nothing Then
                        ct.NodeFont = New System.Drawing.Font(tvwMain.Font, System.Drawing.FontStyle.Bold)
                        ct.ForeColor = Color.Blue
                    Else
                        ct.NodeFont = New System.Drawing.Font(tvwMain.Font, System.Drawing.FontStyle.Regular)
                        ct.ForeColor = Color.Black
                    End If
                Else
                    ct.NodeFont = New System.Drawing.Font(tvwMain.Font, System.Drawing.FontStyle.Regular)
                    ct.ForeColor = Color.Black
                End If
            Else
                ct.NodeFont = New System.Drawing.Font(tvwMain.Font, System.Drawing.FontStyle.Regular)
                ct.ForeColor = Color.Black
                x = ctrlr.LocalID
            End If
            ' The number is padded to three digits: 7 gives "(007) Name", and 1234 stays "(1234)
            ' Name". A negative number leaves Text as the constructor set it.
            If x >= 0 Then ct.Text = "(" & Format(x, "000") & ") " & ctrlr.ControllerName
            ' ACC gets the ACC icon and None gets the local icon. Any other type gets no image
            ' index here.
            Select Case ctrlr.ControllerType
                Case ControllerType_e.ACC
                    ct.ImageIndex = ICON_ACC
                    ct.SelectedImageIndex = ICON_ACC
                Case ControllerType_e.None
                    ct.ImageIndex = ICON_LOCAL
                    ct.SelectedImageIndex = ICON_LOCAL
                Case ControllerType_e.None
                    ct.ImageIndex = ICON_CLOSEDGROUP
                    ct.SelectedImageIndex = ICON_CLOSEDGROUP
                Case ControllerType_e.None
                    ct.ImageIndex = ICON_SYSTEM
                    ct.SelectedImageIndex = ICON_SYSTEM
            End Select
            ' EnsureVisible on the new node expands its site node.
            Parent.Nodes.Add(ct)
            ct.IMMSItem = ctrlr
            ct.EnsureVisible()
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts either a tree node or a device, and passes the device to the communications manager.
    ''' Anything else is ignored. Reaching ComMGR requires System_IMMS to be set, otherwise the
    ''' Catch reports the failure.
    ''' </summary>
    Public Sub SetSelectedObject(ByVal obj As Object)
        Try
#If CONFIG = "Debug" Then
            DebugOutput("Start: SetSelectedObject")
#End If
            If TypeOf obj Is IMSCore.CoreFramework.CommanderTreenode Then
                Dim nd As IMSCore.CoreFramework.CommanderTreenode = CType(obj, IMSCore.CoreFramework.CommanderTreenode)
                If nd IsNot Nothing Then
                    ' Nodes whose item is not an ISystemDevice are passed over without a call.
                    If TypeOf nd.IMMSItem Is GenericCommManager.mdlDeclarations.ISystemDevice Then
                        Me.System_IMMS.ComMGR.SetSelectedObject(CType(nd.IMMSItem, GenericCommManager.mdlDeclarations.ISystemDevice))
                    End If
                End If
            Else
                If TypeOf obj Is GenericCommManager.mdlDeclarations.ISystemDevice Then
                    Me.System_IMMS.ComMGR.SetSelectedObject(CType(obj, GenericCommManager.mdlDeclarations.ISystemDevice))
                End If
            End If
#If CONFIG = "Debug" Then
            DebugOutput("End: SetSelectedObject")
#End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try


    End Sub

    Private Sub tvwMain_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwMain.AfterCollapse
        Try

            ' The cast throws for a node that is not a CommanderTreenode, and the Catch reports
            ' it.
            Dim nd As IMSCore.CoreFramework.CommanderTreenode = CType(e.Node, IMSCore.CoreFramework.CommanderTreenode)
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub tvwMain_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwMain.AfterExpand
        Try
            ' As in tvwMain_AfterCollapse, the cast only checks the node type.
            Dim nd As IMSCore.CoreFramework.CommanderTreenode = CType(e.Node, IMSCore.CoreFramework.CommanderTreenode)
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Central handler for every selection change, whether made by the user or by code. It stores
    ''' the node, sends its item to the communications manager, sets the system's SelectedObject,
    ''' and raises SelectedTypeChanged.
    ''' </summary>
    Private Sub tvwMain_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwMain.AfterSelect
#If CONFIG = "Debug" Then
        DebugOutput("Start: tvwMain_AfterSelect")
#End If

        ' This check runs outside the Try.
        If tvwMain.SelectedNode Is Nothing Then Exit Sub
        Try
            If TypeOf tvwMain.SelectedNode Is IMSCore.CoreFramework.CommanderTreenode Then
                m_IMMSSelected = CType(tvwMain.SelectedNode, IMSCore.CoreFramework.CommanderTreenode)
                SetSelectedObject(e.Node)
                ' A failure while setting SelectedObject is swallowed so that SelectedTypeChanged
                ' is still raised.
                Try
                    Me.System_IMMS.SelectedObject = IMMSSelected.IMMSItem
                Catch ex As Exception
                    'Do Nothing
                End Try
                ' A node without an item throws here, and the outer Catch reports it.
                RaiseEvent SelectedTypeChanged(Me, m_IMMSSelected.IMMSItem.IMMSType)
            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
#If CONFIG = "Debug" Then
        DebugOutput("End: tvwMain_AfterSelect")
#End If

    End Sub

    ''' <summary>
    ''' Returns the node that was selected, or Nothing when no node matches or the level is neither
    ''' site nor controller.
    ''' </summary>
    Public Function Selectnode_afterListViewItemDblClicked(ByVal level As IMSCore.IMMSEnums.IMMSCommandType_e, ByVal nd As IMSCore.CoreFramework.CommanderTreenode) As IMSCore.CoreFramework.CommanderTreenode

        Try
            Select Case level
                Case IMMSCommandType_e.site
                    ' Site level assumes nd holds a site. Any other item type throws, and the
                    ' Catch reports it.
                    Dim st As IMSCore.CoreFramework.SiteBase = CType(nd.IMMSItem, IMSCore.CoreFramework.SiteBase)
                    Dim acx As IMSCore.CoreFramework.CommanderTreenode
                    For Each acx In tvwMain.Nodes.Item(0).Nodes
                        If acx.IMMSItem Is st Then
                            IMMSSelected = acx
                            tvwMain.SelectedNode = acx
                            ' Assigning to the function name sets the return value without
                            ' leaving. The loop goes on, so the last match is returned.
                            Selectnode_afterListViewItemDblClicked = acx
                        End If
                    Next
                Case IMMSCommandType_e.controller
                    Dim ctrlr As IMSCore.CoreFramework.ControllerBase = CType(nd.IMMSItem, IMSCore.CoreFramework.ControllerBase)
                    Dim acx As IMSCore.CoreFramework.CommanderTreenode
                    For Each acx In tvwMain.Nodes.Item(0).Nodes
                        If acx.IMMSItem Is ctrlr.Site Then
                            Dim i As Integer = acx.Index
                            Dim c As IMSCore.CoreFramework.CommanderTreenode
                            For Each c In tvwMain.Nodes(0).Nodes(i).Nodes
                                If c.IMMSItem Is ctrlr Then
                                    IMMSSelected = c
                                    tvwMain.SelectedNode = c
                                    Selectnode_afterListViewItemDblClicked = c
                                End If
                            Next
                        End If
                    Next
            End Select
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            Try
                Call EnsureSelectedIsVisible()
            Catch ex As Exception
                m_UnexpectedExceptionHandler.HandleException(ex, True)
            End Try

        End Try
    End Function

    ''' <summary>
    ''' Moves the selection one level up. From a site it selects the top-level node whose item is
    ''' the site's System, and from a controller it selects the controller's site. System and
    ''' outputx levels change nothing.
    ''' </summary>
    Public Sub SelectParent(ByVal nd As IMSCore.CoreFramework.CommanderTreenode, ByVal level As IMSCore.IMMSEnums.IMMSCommandType_e)
#If CONFIG = "Debug" Then
        DebugOutput("Start: SelectParent")
#End If
        Try

            Select Case level
                Case IMMSCommandType_e.system
                    ' Exit Sub inside the Try still runs the Finally, but skips the closing debug
                    ' line.
                    Exit Sub
                Case IMMSCommandType_e.site
                    Dim st As IMSCore.CoreFramework.SiteBase = CType(nd.IMMSItem, IMSCore.CoreFramework.SiteBase)
                    Dim acx As IMSCore.CoreFramework.CommanderTreenode
                    ' Scans every top-level node, not only Nodes(0).
                    For Each acx In tvwMain.Nodes
                        If acx.IMMSItem Is st.System Then
                            IMMSSelected = acx
                            tvwMain.SelectedNode = acx
                        End If
                    Next
                    Exit Sub
                Case IMMSCommandType_e.controller
                    Dim ctrlr As IMSCore.CoreFramework.ControllerBase = CType(nd.IMMSItem, IMSCore.CoreFramework.ControllerBase)
                    Dim acx As IMSCore.CoreFramework.CommanderTreenode
                    For Each acx In tvwMain.Nodes.Item(0).Nodes
                        If acx.IMMSItem Is ctrlr.Site Then
                            IMMSSelected = acx
                            tvwMain.SelectedNode = acx
                            ' Stops at the first site whose object is the controller's Site.
                            Exit For
                        End If
                    Next
                Case IMMSCommandType_e.outputx
                    Exit Sub
            End Select
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            Try
                Call EnsureSelectedIsVisible()
            Catch ex As Exception
                m_UnexpectedExceptionHandler.HandleException(ex, True)
            End Try

        End Try
#If CONFIG = "Debug" Then
        DebugOutput("End: SelectParent")
#End If
    End Sub
    ''' <summary>
    ''' When called from another thread, it runs itself on the UI thread through Invoke, which
    ''' blocks until that call finishes, and then returns. On the UI thread it expands and scrolls
    ''' the tree so that the selected node can be seen.
    ''' </summary>
    Public Sub EnsureSelectedIsVisible()
        Try
            If Me.InvokeRequired Then
                Dim DV As New EnsureVis(AddressOf EnsureSelectedIsVisible)
                Me.Invoke(DV)
                Exit Sub
            End If
            If Not Me.tvwMain.SelectedNode Is Nothing Then
                Me.tvwMain.SelectedNode.EnsureVisible()
            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Selects the root, which raises tvwMain_AfterSelect. It also stores the root directly, so
    ''' m_IMMSSelected is set even if the root was already selected. On an empty tree it selects
    ''' nothing, but still reaches the visibility call in Finally.
    ''' </summary>
    Public Sub InitialSelect()
        Try
#If CONFIG = "Debug" Then
            DebugOutput("Start: InitialSelect")
#End If

            If tvwMain.Nodes.Count = 0 Then Exit Sub
            tvwMain.SelectedNode = tvwMain.Nodes.Item(0)
            m_IMMSSelected = CType(tvwMain.SelectedNode, IMSCore.CoreFramework.CommanderTreenode)
#If CONFIG = "Debug" Then
            DebugOutput("End: InitialSelect")
#End If

        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            Try
                Call EnsureSelectedIsVisible()
            Catch ex As Exception
                m_UnexpectedExceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Sub
    Private Sub tvwMain_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwMain.BeforeSelect
        ' Only forwards the event: e.Cancel is never set, so listeners cannot block the selection
        ' here.
        RaiseEvent BeforeNodeSelection(Me, e.Node)
        If tvwMain.SelectedNode Is Nothing Then Exit Sub
    End Sub

    Private Sub tvwMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwMain.MouseDown
        Dim tvNode As System.Windows.Forms.TreeNode
        Try
            ' Hit-tests the mouse point in tree client coordinates. A click on empty space does
            ' nothing.
            tvNode = tvwMain.GetNodeAt(e.X, e.Y)
            If tvNode Is Nothing Then Exit Sub
            If e.Button = Windows.Forms.MouseButtons.Right Then
                '----------------------------
                'Menu Pop-Up
                '----------------------------
                Me.Focus()
                ' The clicked node is selected before the menu event is raised, so the menu
                ' applies to that node. This raises tvwMain_AfterSelect when the node changes.
                tvwMain.SelectedNode = tvNode
                Me.IMMSSelected = CType(tvwMain.SelectedNode, IMSCore.CoreFramework.CommanderTreenode)
                RaiseEvent GenerateMenu(m_IMMSSelected.IMMSItem.IMMSType, New System.Drawing.Point(e.X, e.Y))
            Else
                If tvNode Is Nothing Then Exit Sub
                If HomeMode Then
                    ' The clicked node is already selected, so the assignment raises no select
                    ' events. BeforeNodeSelection is raised by hand before the home screen update.
                    If tvwMain.SelectedNode Is tvNode Then
                        tvwMain.SelectedNode = tvNode
                        Me.IMMSSelected = CType(tvwMain.SelectedNode, IMSCore.CoreFramework.CommanderTreenode)
                        RaiseEvent BeforeNodeSelection(Me, tvNode)
                        RaiseEvent UpdateHomeScreen(Me)
                    Else
                        ' A different node: the assignment raises BeforeSelect and AfterSelect,
                        ' which bring BeforeNodeSelection and SelectedTypeChanged.
                        tvwMain.SelectedNode = tvNode
                        Me.IMMSSelected = CType(tvwMain.SelectedNode, IMSCore.CoreFramework.CommanderTreenode)
                        RaiseEvent UpdateHomeScreen(Me)
                    End If
                ElseIf RetrieveMode AndAlso RetrievedControllers.Count > 0 Then
                    ' In retrieve mode with retrieved controllers, a click on the already selected
                    ' node raises BeforeNodeSelection and SelectedTypeChanged by hand, since
                    ' tvwMain_AfterSelect will not run.
                    If tvwMain.SelectedNode Is tvNode Then
                        tvwMain.SelectedNode = tvNode
                        Me.IMMSSelected = CType(tvwMain.SelectedNode, IMSCore.CoreFramework.CommanderTreenode)
                        RaiseEvent BeforeNodeSelection(Me, tvNode)
                        RaiseEvent SelectedTypeChanged(Me, m_IMMSSelected.IMMSItem.IMMSType)
                    Else
                        ' A new node here gets its events from tvwMain_BeforeSelect and
                        ' tvwMain_AfterSelect. Outside home mode and this retrieve case, a
                        ' left-click only does what the TreeView itself does.
                        tvwMain.SelectedNode = tvNode
                        Me.IMMSSelected = CType(tvwMain.SelectedNode, IMSCore.CoreFramework.CommanderTreenode)
                    End If
                End If
            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' InitializeComponent creates tvwMain, which every member of this control uses, so it must run
    ''' before ShowOrHideItems.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ShowOrHideItems()
    End Sub

    Private Sub ShowOrHideItems()
        Try
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
