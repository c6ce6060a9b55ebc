' Builds and drives a tree of a late-bound system object: one root node for the system, a child
' for each non-conventional site, and under each site a child for each controller whose
' ControllerType is not zero. Assigning System_IMMS clears and rebuilds the whole tree. Mouse
' clicks and code-driven selection keep g_IMMS (the current node) and g_Controller (the current
' controller) in step, and AfterSelect raises SelectedTypeChanged with the selected item's
' IMMSType. SelectNode finds an existing node by reference identity of its IMMSItem, so it only
' works on objects the tree was built from.
Imports L337Toolkit

Partial Public Class ctlSystemTreeView

    Public Event SelectedTypeChanged(ByVal sender As Object, ByVal newSelect As SharedLib.IMMSCommandType_e)
    Public Event GenerateMenu(ByVal newSelect As SharedLib.IMMSCommandType_e, ByVal pt As Point)
    Public Event UpdateHomeScreen(ByVal sender As Object)

    Private Const NodeAll As Integer = 20
    Private Const NodeAllConventional As Integer = 0
    Private Const NodeGlobalOutputs As Integer = 1
    Private Const NodeControllers As Integer = 2
    Private Const NodeGlobalInputs As Integer = 3
    Private Const NodeSystemSettings As Integer = 4

    ''' <summary>
    ''' These values reuse positions 0 to 2 of the same image list as the group above; the node
    ''' builders assign them directly as ImageIndex values.
    ''' </summary>
    Private Const NodeIOCatalog As Integer = 0
    Private Const NodeIMMSCatalog As Integer = 1
    Private Const NodeAllIMMS As Integer = 2

    Private g_isError As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlSystemTreeView")
    ''' <summary>
    ''' When True, a left click in MouseDown also selects the node under the pointer; right clicks
    ''' select it regardless of this flag.
    ''' </summary>
    Private g_HomeMode As Boolean = True
    Private g_Controller As IController
    Private g_RetrieveMode As Boolean = False
    ''' <summary>
    ''' Typed as Object, so members such as SystemSites are resolved by late binding at run time.
    ''' </summary>
    Dim g_System As Object
    ''' <summary>
    ''' The most recently selected node, written by MouseDown, AfterSelect, InitialSelect,
    ''' SelectNewAddedItem and the IMMSSelected setter.
    ''' </summary>
    Dim g_IMMS As SharedLib.CommanderTreenode

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Setting SelectedNode raises AfterSelect before the root is returned. An empty tree gives
    ''' Nothing, and a caught exception also falls through to Nothing, the function's default value.
    ''' </summary>
    Public Function GetAndSelectSystemNode() As SharedLib.CommanderTreenode

        Try
            If (Me.tvwMain.Nodes.Count > 0) Then
                Me.tvwMain.SelectedNode = Me.tvwMain.Nodes(0)
                Return CType(Me.tvwMain.Nodes(0), SharedLib.CommanderTreenode)
            Else
                Return Nothing
            End If
        Catch exc As Exception
            g_isError.HandleException(exc)
        End Try

    End Function

    Public Property IMMSSelected() As SharedLib.CommanderTreenode
        Get
            Return g_IMMS
        End Get
        Set(ByVal Value As SharedLib.CommanderTreenode)
            g_IMMS = Value
        End Set
    End Property

    Public Property System_IMMS() As Object
        Get
            Return g_System
        End Get
        Set(ByVal Value As Object)
            ' Every assignment rebuilds the tree, and assigning Nothing leaves it empty.
            Me.g_System = Value
            Me.CreateSystemNode()
        End Set
    End Property

    Public Property RetrieveMode() As Boolean
        Get
            Return g_RetrieveMode
        End Get
        Set(ByVal Value As Boolean)
            g_RetrieveMode = Value
        End Set
    End Property

    Public Property HomeMode() As Boolean
        Get
            Return g_HomeMode
        End Get
        Set(ByVal Value As Boolean)
            g_HomeMode = Value
        End Set
    End Property

    Public Property SelectedController() As IController
        Get
            Return g_Controller
        End Get
        Set(ByVal Value As IController)
            g_Controller = Value
        End Set
    End Property

    Private Sub CreateSystemNode()

        Try

            ' Every exit path below calls EndUpdate (early return, normal end and catch), so
            ' painting is not left suspended.
            tvwMain.BeginUpdate()

            ' Clear the Tree View Nodes to reload in the listing
            Me.tvwMain.Nodes.Clear()
            If (g_System Is Nothing) Then
                tvwMain.EndUpdate()
                Return
            End If

            ' Create the system node.
            Dim n As SharedLib.CommanderTreenode
            n = New SharedLib.CommanderTreenode(Me.g_System)
            tvwMain.Nodes.Add(n)

            n.IMMSItem = g_System
            n.ImageIndex = 0
            n.SelectedImageIndex = 0

            'loop through the system 
            Dim sys As Object
            ' Site nodes are added in the order of the SystemSites list.
            For Each sys In g_System.SystemSites
                CreateSiteNode(sys, n)
            Next

            tvwMain.EndUpdate()

        Catch exc As Exception
            tvwMain.EndUpdate()
            g_isError.HandleException(exc)
        End Try

    End Sub

    ''' <summary>
    ''' For a site, every top-level site node is compared by reference and the loop keeps running
    ''' after a match. For a controller, it first finds the node of newIm.Site, then searches only
    ''' that node's children and returns on the first match. An empty tree makes Nodes(0) fail,
    ''' which is caught.
    ''' </summary>
    Public Sub SelectNewAddedItem(ByVal newIm As Object)

        Try
            ' Check if item is an IETSite. If so look through all the nodes for
            ' the site and then select it
            If TypeOf newIm Is IETSite Then
                Dim siteNode As SharedLib.CommanderTreenode
                For Each siteNode In tvwMain.Nodes(0).Nodes
                    If siteNode.IMMSItem Is newIm Then
                        IMMSSelected = siteNode
                        tvwMain.SelectedNode = siteNode
                    End If
                Next
            ElseIf TypeOf newIm Is IETController Then

                Dim siteNode As SharedLib.CommanderTreenode
                For Each siteNode In tvwMain.Nodes(0).Nodes
                    If siteNode.IMMSItem Is newIm.Site Then
                        ' The index re-reads the same site node from the root's children, so the
                        ' inner loop walks that site's controller nodes.
                        Dim index As Integer = siteNode.Index

                        Dim controllerNode As SharedLib.CommanderTreenode
                        For Each controllerNode In tvwMain.Nodes(0).Nodes(index).Nodes
                            If controllerNode.IMMSItem Is newIm Then
                                IMMSSelected = controllerNode
                                tvwMain.SelectedNode = controllerNode
                                Return
                            End If
                        Next
                    End If
                Next
            End If
        Catch exc As Exception
            g_isError.HandleException(exc)
        Finally
            Try
                ' With no node selected, SelectedNode is Nothing and this call fails; that failure
                ' goes to the handler with the second argument True.
                tvwMain.SelectedNode.EnsureVisible()
            Catch exc2 As Exception
                g_isError.HandleException(exc2, True)
            End Try
        End Try

    End Sub

    Public Sub SelectNode(ByVal immsObj As Object)

        Try
            If (immsObj Is Nothing) Then
                Exit Sub
            End If
            SelectNewAddedItem(immsObj)
        Catch exc As Exception
            g_isError.HandleException(exc, True)
        End Try

    End Sub

    Private Sub CreateSiteNode(ByRef site As Object, ByRef parentNode As SharedLib.CommanderTreenode)

        Try

            ' The run-time type name is upper-cased, so the comparison ignores case; conventional
            ' sites get no node and no controller nodes.
            If (TypeName(site).ToUpper = "SITECONVENTIONAL") Then
                Exit Sub
            End If

            ' Create new node.
            Dim newNode As SharedLib.CommanderTreenode
            newNode = New SharedLib.CommanderTreenode(site)

            'set index value according to the number (if it is less than 10 put 0 in front)
            Dim nodeNum As Integer = site.System.SystemSites.IndexOf(site)
            If (nodeNum >= 0) Then
                nodeNum = nodeNum + 1
                If (nodeNum < 10) Then
                    newNode.Text = "(" & Format(nodeNum, "00") & ") " & site.SiteName
                Else
                    newNode.Text = "(" & nodeNum & ") " & site.SiteName
                End If
            End If

            ' The node is added before EnsureVisible, which can only expand a node's parents once
            ' it is in the tree.
            parentNode.Nodes.Add(newNode)
            newNode.IMMSItem = site

            If (TypeName(site).ToUpper = "SITECONVENTIONAL") Then
                newNode.ImageIndex = NodeIMMSCatalog
                newNode.SelectedImageIndex = NodeIMMSCatalog
            Else
                newNode.ImageIndex = 15
                newNode.SelectedImageIndex = 15
            End If
            newNode.EnsureVisible()

            ' Now create the controllers.
            site.SiteControllers.Sort()

            Dim ctrl As Object
            For Each ctrl In site.SiteControllers
                ' Controllers with ControllerType 0 are left out of the tree.
                If (ctrl.ControllerType <> 0) Then CreateControllerNode(ctrl, newNode)
            Next

        Catch exc As Exception
            g_isError.HandleException(exc)
        End Try

    End Sub

    Private Sub CreateControllerNode(ByRef ctrl As Object, ByRef parentNode As SharedLib.CommanderTreenode)

        Try
            Dim newNode As New SharedLib.CommanderTreenode(ctrl)

            'set index value according to the number (padded to three digits)
            Dim nodeNum As Integer
            ' Controllers whose type name is ACCCONTROLLER are labeled by ControllerAddress; all
            ' others use LocalID. The "000" format pads to three digits, so 7 gives "(007) Name"
            ' and 1234 gives "(1234) Name". A negative number leaves the constructor's text.
            If TypeName(ctrl).ToUpper = "ACCCONTROLLER" Then
                nodeNum = ctrl.ControllerAddress
            Else
                nodeNum = ctrl.LocalID
            End If

            If (nodeNum >= 0) Then
                newNode.Text = "(" & Format(nodeNum, "000") & ") " & ctrl.ControllerName
            End If

            newNode.ImageIndex = NodeControllers
            newNode.SelectedImageIndex = NodeControllers

            parentNode.Nodes.Add(newNode)
            newNode.IMMSItem = ctrl

            ' Select the node if it is the current controller.
            If (Not g_Controller Is Nothing) Then
                ' After a rebuild, this reselects the previously current controller by reference
                ' identity. Setting SelectedNode raises AfterSelect, which then sets g_Controller
                ' again from this node.
                If CType(g_Controller, Object) Is CType(ctrl, Object) Then
                    tvwMain.SelectedNode = newNode
                End If
            End If
            newNode.EnsureVisible()

        Catch exc As Exception
            g_isError.HandleException(exc)
        End Try

    End Sub

    Private Sub SetControlNode(ByVal node As SharedLib.CommanderTreenode)

        Try
            If Not node Is Nothing Then
                ' A system item ends the method early and leaves g_Controller unchanged; only
                ' items implementing IController are stored.
                If TypeOf node.IMMSItem Is ISystem Then
                    Exit Try
                End If
                If TypeOf node.IMMSItem Is IController Then
                    g_Controller = CType(node.IMMSItem, IController)
                End If
            End If
        Catch exc As Exception
            g_isError.HandleException(exc)
        End Try

    End Sub

    Private Sub tvwMain_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwMain.BeforeSelect

        If tvwMain.SelectedNode Is Nothing Then
            Exit Sub
        End If

    End Sub

    Private Sub tvwMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwMain.MouseDown

        Try
            ' Obtain the tree node where the mouse currently points to
            Dim nd As TreeNode = tvwMain.GetNodeAt(e.X, e.Y)
            If nd Is Nothing Then Exit Sub

            ' Check if we are right clicking on an item, if so, select the IMMS Node
            ' Simulating a VB Control
            If e.Button = MouseButtons.Right Then
                ' A TreeView does not move selection on a right click, so it is done here; left
                ' clicks only select this way in home mode.
                tvwMain.SelectedNode = nd
                g_IMMS = CType(tvwMain.SelectedNode, SharedLib.CommanderTreenode)
            ElseIf nd IsNot Nothing AndAlso g_HomeMode Then
                tvwMain.SelectedNode = nd
                g_IMMS = CType(tvwMain.SelectedNode, SharedLib.CommanderTreenode)
            End If
        Catch exc As Exception
            g_isError.HandleException(exc)
        End Try

    End Sub

    Private Sub tvwMain_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwMain.AfterSelect

        If tvwMain.SelectedNode Is Nothing Then
            Exit Sub
        End If

        Try
            ' This is cleared first, so selecting a site or system node leaves no current
            ' controller; SetControlNode fills it in again only for controller nodes.
            Me.g_Controller = Nothing
            If TypeOf (tvwMain.SelectedNode) Is SharedLib.CommanderTreenode Then
                g_IMMS = CType(tvwMain.SelectedNode, SharedLib.CommanderTreenode)
                ' g_IMMS is taken from SelectedNode while SetControlNode gets e.Node; the event
                ' then reports the type of the item g_IMMS holds.
                SetControlNode(CType(e.Node, SharedLib.CommanderTreenode))
                RaiseEvent SelectedTypeChanged(Me, g_IMMS.IMMSItem.IMMSType)
            End If
        Catch exc As Exception
            g_isError.HandleException(exc)
        End Try

    End Sub

    ''' <summary>
    ''' Selects the root and stores it in g_IMMS. Unlike GetAndSelectSystemNode, it has no error
    ''' handler and returns nothing.
    ''' </summary>
    Public Sub InitialSelect()

        If tvwMain.Nodes.Count = 0 Then
            Exit Sub
        End If

        tvwMain.SelectedNode = tvwMain.Nodes(0)
        Me.g_IMMS = CType(tvwMain.SelectedNode, SharedLib.CommanderTreenode)

    End Sub

End Class
