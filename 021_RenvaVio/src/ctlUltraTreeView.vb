' Builds and maintains two controller trees for the current system object. The main tree shows
' either an ET hierarchy, with ET source controllers at the root and their dependents nested under
' them, or a site view of every site and its controllers. The unassigned tree always lists sites
' with only their controllers whose ETSourceID is 0. Setting SystemObject, clicking either view
' button, dropping a node or unassigning controllers all end in Populate, which clears and
' rebuilds both trees. Nodes are keyed "CTLR" plus ControllerID, and that key is used to find
' parent nodes and to reselect a node after a rebuild.
Option Compare Text
#Region " Imports "
Imports System.Collections.ObjectModel
Imports IMSCore.CoreFramework
Imports L337Toolkit
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations

#End Region
Public Class ctlUltraTreeView
#Region " Private declarations "
    ''' <summary>
    ''' Supplies sites, controllers and ET source/dependent collections; Populate does nothing while
    ''' this is Nothing.
    ''' </summary>
    Private WithEvents _sysobject As IMMSSystem
    ''' <summary>
    ''' Every outer Catch in this class reports through this handler.
    ''' </summary>
    Private handler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlUltraTreeView")
    ''' <summary>
    ''' Chooses the layout Populate builds, starting as the ET view. It also decides whether drags
    ''' may start and whether root controller nodes get a site prefix.
    ''' </summary>
    Private etHierarchyView As ETHierarchyViewType = ETHierarchyViewType.etview
    ''' <summary>
    ''' The order images are added in the constructor fixes their indexes: 0 is the ET source parent
    ''' icon and 1 is the dependent icon, matching NodeAppearance.Image in AddControllerNode.
    ''' </summary>
    Private imgList As ImageList = New ImageList()
    Private Const intDragBuffer As Integer = 8
    ''' <summary>
    ''' Set on mouse down in the unassigned tree; MouseMove measures drag distance from this point.
    ''' </summary>
    Private nodeDragStartLoc As Point
    ''' <summary>
    ''' Holds the dropped node's key across Populate, because the rebuild replaces every node and
    ''' only the key can locate the new one.
    ''' </summary>
    Private scurrentdragnodekey As String
#End Region

#Region " Constructor "
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Insertion order gives the indexes used by node styling. Any failure is swallowed so
            ' the control still constructs, just without icons.
            imgList.Images.Add(My.Resources.etsourceparent)
            imgList.Images.Add(My.Resources.etdependent)

        Catch ex As Exception

        End Try

    End Sub
#End Region
#Region " Private Sub btnSystemView_Click "
    ''' <summary>
    ''' Switches to the site view and rebuilds both trees at once.
    ''' </summary>
    Private Sub btnSystemView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSystemView.Click
        Try
            etHierarchyView = ETHierarchyViewType.ctlrview
            Populate()

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " Public Properties SystemObject "
    ''' <summary>
    ''' Assigning a system immediately rebuilds both trees; exceptions from that rebuild are
    ''' swallowed here.
    ''' </summary>
    Public Property SystemObject() As IMMSSystem
        Get
            Return _sysobject
        End Get
        Set(ByVal Value As IMMSSystem)
            _sysobject = Value
            'Populate Grid
            Try
                Populate()
            Catch ex As Exception
            End Try
        End Set
    End Property

#End Region
#Region " Public AddSiteNode "
    ''' <summary>
    ''' Adds a root node for a site, tagged with the SiteBase, and optionally nests its controllers.
    ''' With blnetAssignedCtlrsOnly True, only controllers whose ETSourceID is 0 are added; this is
    ''' how the unassigned tree is filled. A site that ends up with no children is removed and
    ''' Nothing is returned, so blnAddCtlrNodes False always yields Nothing. Example: a site whose
    ''' two controllers both have ETSourceID 5, filtered, gets no children and is dropped. Nothing
    ''' is also returned after a handled exception.
    ''' </summary>
    Public Function AddSiteNode(ByVal st As SiteBase, ByVal blnAddCtlrNodes As Boolean, ByVal trView As Infragistics.Win.UltraWinTree.UltraTree, ByVal blnetAssignedCtlrsOnly As Boolean) As Infragistics.Win.UltraWinTree.UltraTreeNode
        Try
            ' The key comes from a localized format string filled with SiteID, and the text is the
            ' site's full name.
            Dim ndSite As New Infragistics.Win.UltraWinTree.UltraTreeNode(String.Format(I18n.GetString("CTLS_SITE0_1680"), st.SiteID), st.FullName)
            ndSite.Tag = st
            trView.Nodes.Add(ndSite)

            If blnAddCtlrNodes Then
                For Each ctlr As ControllerBase In st.SiteControllers
                    If blnetAssignedCtlrsOnly Then
                        If ctlr.ETSourceID = 0 Then
                            AddControllerNode(ctlr, ndSite, trView)

                        End If
                    Else
                        AddControllerNode(ctlr, ndSite, trView)

                    End If
                Next
            End If

            ' If Site Node Has No Children Do Not Add Site.
            If ndSite.Nodes.Count = 0 Then
                ' The node was already added, so it is removed again by its index in the root
                ' collection.
                Dim intIdx As Integer = trView.Nodes.IndexOf(ndSite)
                trView.Nodes.RemoveAt(intIdx)
                Return Nothing
            End If
            'Return ND Object
            Return ndSite

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Function
#End Region
#Region " Public AddControllerNode; Version for adding at Root Level "
    ''' <summary>
    ''' Creates a styled controller node without adding it to any tree; the caller adds it. The text
    ''' is "Site, Controller", so the node reads on its own outside a site parent. The key "CTLR"
    ''' plus ControllerID is what SetETDependentRelationships and SetSelected look up.
    ''' </summary>
    Public Function AddControllerNode(ByVal ctlr As ControllerBase, ByVal trView As Infragistics.Win.UltraWinTree.UltraTree) As Infragistics.Win.UltraWinTree.UltraTreeNode
        Try
            Dim ndChild As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode("CTLR" & ctlr.ControllerID, ctlr.Site.FullName & ", " & ctlr.FullName)
            ndChild.Tag = ctlr
            ' Styling follows the ET role. ControllerID equal to ETSourceID marks a source (dark
            ' green, bold, image 0). ETSourceID above 0 marks a dependent (green, bold, image 1).
            ' Otherwise the node is plain. Example: controller 7 with ETSourceID 7 is a source,
            ' with 3 it is a dependent, and with 0 it is plain.
            If ctlr.ControllerID = ctlr.ETSourceID Then
                'Child is ET Source Parent
                Try

                    ndChild.Override.NodeAppearance.ForeColor = Color.DarkGreen
                    ndChild.Override.NodeAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    ndChild.Override.NodeAppearance.Image = 0
                Catch ex As Exception

                End Try

            Else
                Try
                    'Child is ET Dependant
                    If ctlr.ETSourceID > 0 Then
                        ndChild.Override.NodeAppearance.ForeColor = Color.Green
                        ndChild.Override.NodeAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                        ndChild.Override.NodeAppearance.Image = 1
                    Else
                        ndChild.Override.NodeAppearance.ForeColor = Color.Black
                        ndChild.Override.NodeAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                        ndChild.Override.NodeAppearance.Image = Nothing
                    End If
                Catch ex As Exception

                End Try

            End If

            Return ndChild
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Function
#End Region

#Region " Public AddControllerNode; Version for expanding to parent Level "
    ''' <summary>
    ''' Same node construction and styling as the root overload, but the text is only the controller
    ''' name and the node is inserted. With ndParent the node goes under that parent. Without one it
    ''' goes at the root of trView.
    ''' </summary>
    Public Function AddControllerNode(ByVal ctlr As ControllerBase, ByVal ndParent As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal trView As Infragistics.Win.UltraWinTree.UltraTree) As Infragistics.Win.UltraWinTree.UltraTreeNode
        Try
            Dim ndChild As Infragistics.Win.UltraWinTree.UltraTreeNode = New Infragistics.Win.UltraWinTree.UltraTreeNode("CTLR" & ctlr.ControllerID, ctlr.FullName)
            ndChild.Tag = ctlr
            ' Same role test as the root overload: a matching source ID means source styling, a
            ' positive foreign ID means dependent styling, and 0 means plain.
            If ctlr.ControllerID = ctlr.ETSourceID Then
                'Child is ET Source Parent
                Try

                    ndChild.Override.NodeAppearance.ForeColor = Color.DarkGreen
                    ndChild.Override.NodeAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                    ndChild.Override.NodeAppearance.Image = 0
                Catch ex As Exception

                End Try

            Else
                Try
                    'Child is ET Dependant
                    If ctlr.ETSourceID > 0 Then
                        ndChild.Override.NodeAppearance.ForeColor = Color.Green
                        ndChild.Override.NodeAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True
                        ndChild.Override.NodeAppearance.Image = 1
                    Else
                        ndChild.Override.NodeAppearance.ForeColor = Color.Black
                        ndChild.Override.NodeAppearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False
                        ndChild.Override.NodeAppearance.Image = Nothing
                    End If
                Catch ex As Exception

                End Try

            End If
            'If ET View at Root Level - Add Site As Prefix to Name
            If Not ndParent Is Nothing Then
                ndParent.Nodes.Add(ndChild)
            Else
                If etHierarchyView = ETHierarchyViewType.etview Then
                    ndChild.Text = ctlr.Site.FullName & " - " & ctlr.FullName
                End If
                ' In the site view a root-level controller keeps its plain name; only the ET view
                ' adds the site prefix.
                trView.Nodes.Add(ndChild)
            End If
            Return ndChild

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Function

#End Region
#Region " Private SetETDependentRelationships "
    ''' <summary>
    ''' Nests each dependent controller under its ET source. Only root nodes of trViewMain are
    ''' searched, so Populate must add the sources first. A dependent whose source has no root node
    ''' is not shown at all. Example: a dependent with ETSourceID 12 is placed under the root node
    ''' keyed "CTLR12". Each element is cast to ControllerBase; an element that is not one raises an
    ''' exception, which is handled, and the remaining dependents are skipped.
    ''' </summary>
    Private Sub SetETDependentRelationships(ByVal ctlrs As Collection(Of ControllerEmulation.IETController))
        Try
            For Each ctlr As ControllerBase In ctlrs

                For Each ndParent As Infragistics.Win.UltraWinTree.UltraTreeNode In Me.trViewMain.Nodes
                    If Not ndParent.Tag Is Nothing Then
                        If TypeOf ndParent.Tag Is ControllerBase Then
                            ' Trim together with Option Compare Text makes this key match ignore
                            ' surrounding spaces and letter case.
                            Dim parentkey As String = Trim(ndParent.Key)
                            If parentkey = "CTLR" & ctlr.ETSourceID Then
                                ' The root overload is used, so dependent nodes carry the "Site,
                                ' Controller" text even though they are nested.
                                Dim ndCtlr As Infragistics.Win.UltraWinTree.UltraTreeNode = AddControllerNode(ctlr, trViewMain)
                                ndParent.Nodes.Add(ndCtlr)
                                ' Stops at the first matching source node, so a dependent is added
                                ' only once.
                                Exit For
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Sub

#End Region
#Region " Public Populate "
    ''' <summary>
    ''' Rebuilds both trees from _sysobject according to etHierarchyView. Clearing first means every
    ''' node reference held elsewhere becomes stale after this call; callers reselect by key. Both
    ''' branches finish by filling the unassigned tree.
    ''' </summary>
    Public Sub Populate()
        'Populates Tree Control
        Try
            Dim ctlr As ControllerBase
            Dim st As SiteBase

            If _sysobject Is Nothing Then Exit Sub
            'Check etViewType and See what Tree is to Look like
            Me.trViewMain.Nodes.Clear()
            Me.trViewUnassigned.Nodes.Clear()
            If etHierarchyView = ETHierarchyViewType.etview Then
                'Add ET Independent Parents as Sites and / or Controllers
                'ETSourceCollection
                Dim parentcoll As New Collection(Of ControllerEmulation.IETController)
                Dim childcoll As New Collection(Of ControllerEmulation.IETController)
                tbarLblCurrentView.Text = I18n.GetString("CTLU_CURRENT_1735")
                parentcoll = _sysobject.GetAllETSources
                If Not parentcoll Is Nothing Then
                    ' Sources go in first as root nodes because SetETDependentRelationships
                    ' searches only the root for each dependent's parent.
                    For Each ctlr In parentcoll
                        AddControllerNode(ctlr, Nothing, Me.trViewMain)
                    Next
                End If
                childcoll = _sysobject.GetAllETDependents
                If Not childcoll Is Nothing Then

                    SetETDependentRelationships(childcoll)


                End If

                PopulateUnassigned()
                ' Ends here so the ET view does not fall through into the site view build below.
                Exit Sub
            End If
            tbarLblCurrentView.Text = I18n.GetString("CTLU_CURRENT_1736")

            ' Site view: each site with all of its controllers, unfiltered; sites without
            ' controllers are omitted by AddSiteNode.
            For Each st In _sysobject.SystemSites
                AddSiteNode(st, True, Me.trViewMain, False)

            Next
            PopulateUnassigned()
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Fills trViewUnassigned with sites, listing only controllers that have no ET source
    ''' (ETSourceID 0). It relies on Populate having already cleared that tree, and reads the system
    ''' through the SystemObject property.
    ''' </summary>
    Private Sub PopulateUnassigned()
        Try
            For Each st As SiteBase In Me.SystemObject.SystemSites
                AddSiteNode(st, True, trViewUnassigned, True)
            Next

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region " Private sub btnETView_Click "
    ''' <summary>
    ''' Switches back to the ET hierarchy view and rebuilds; this is also the only view in which
    ''' drags from the unassigned tree start.
    ''' </summary>
    Private Sub btnETView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnETView.Click
        Try
            etHierarchyView = ETHierarchyViewType.etview
            Populate()


        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " Private Sub ctlUltraTreeView_Load "

    ''' <summary>
    ''' Both trees get the expansion-indicator draw filter, but only the main tree gets the icon
    ''' list used by source and dependent styling. AllowDrop lets the main tree receive nodes
    ''' dragged from the unassigned tree. HideSelection False keeps the hover highlight set by
    ''' DragOver visible while focus is elsewhere.
    ''' </summary>
    Private Sub ctlUltraTreeView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.trViewMain.DrawFilter = New IMMSControlsSupport.ExpansionIndicatorDrawFilter()
            Me.trViewUnassigned.DrawFilter = New IMMSControlsSupport.ExpansionIndicatorDrawFilter()
            Me.trViewMain.ImageList = imgList
            trViewMain.AllowDrop = True
            trViewMain.HideSelection = False
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " Private trVwCtlrs_MouseMove; Drag and  Drop "

    ''' <summary>
    ''' Remembers where the press happened, so MouseMove can wait for real movement before starting
    ''' a drag.
    ''' </summary>
    Private Sub trVwCtlrs_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trViewUnassigned.MouseDown
        nodeDragStartLoc = e.Location
    End Sub

    ''' <summary>
    ''' Starts a drag of the active unassigned node once the left button moves outside a DragSize
    ''' rectangle centred on the press point. Example: with DragSize 4x4 and a press at (100,50),
    ''' the rectangle spans x 98 to 101 and y 48 to 51. Moving to (101,51) does nothing, while
    ''' (105,51) starts the drag. The node itself is the drag data, which the drop handlers read
    ''' back by its type.
    ''' </summary>
    Private Sub trVwCtlrs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trViewUnassigned.MouseMove
        Try
            Dim trView As Infragistics.Win.UltraWinTree.UltraTree = CType(sender, Infragistics.Win.UltraWinTree.UltraTree)

            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim dragRect As Rectangle = New Rectangle(nodeDragStartLoc, System.Windows.Forms.SystemInformation.DragSize)

                dragRect.X -= (System.Windows.Forms.SystemInformation.DragSize.Width / 2)
                dragRect.Y -= (System.Windows.Forms.SystemInformation.DragSize.Height / 2)
                ' No drag starts while the movement is still small or when the tree has no active
                ' node to carry.
                If dragRect.Contains(e.Location) OrElse trView.ActiveNode Is Nothing Then Exit Sub

                ' Begin a drag-and-drop operation with the node being dragged.
                If etHierarchyView = ETHierarchyViewType.etview Then
                    ' Drags start only in the ET view, so in the site view the main tree never
                    ' receives drops.
                    trView.DoDragDrop(trView.ActiveNode, DragDropEffects.All)
                End If
            End If

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub

#End Region
#Region " Private trVwMain_DragDrop; Drag and  Drop "

    ''' <summary>
    ''' Applies a drop from the unassigned tree to the main tree. Dropping on empty space makes the
    ''' dragged controller its own ET source. Dropping on a node makes the target's controller its
    ''' ET source. Either way the existing ETSource is only set when it is Nothing, so an already
    ''' linked controller keeps its link, but the tree is still rebuilt. DragOver normally allows
    ''' drops only onto source nodes or, at root, for ACCController nodes.
    ''' </summary>
    Private Sub trVwMain_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trViewMain.DragDrop
        Try
            Dim trView As Infragistics.Win.UltraWinTree.UltraTree = CType(sender, Infragistics.Win.UltraWinTree.UltraTree)
            ' Drag event coordinates are in screen space and must be converted before hit-testing
            ' nodes.
            Dim pointTarget As Point = trView.PointToClient(New Point(e.X, e.Y))

            Dim ndDrag As Infragistics.Win.UltraWinTree.UltraTreeNode = CType(e.Data.GetData(GetType(Infragistics.Win.UltraWinTree.UltraTreeNode)), Infragistics.Win.UltraWinTree.UltraTreeNode)
            Dim ndTarget As Infragistics.Win.UltraWinTree.UltraTreeNode = trView.GetNodeFromPoint(pointTarget)

            If ndTarget Is Nothing Then
                'Drop at Root Level - Controller Becomes its own ET Source
                If Not ndDrag Is Nothing Then
                    If Not ndDrag.Tag Is Nothing Then
                        Dim ctlrDrag As ControllerBase = CType(ndDrag.Tag, ControllerBase)
                        If ctlrDrag.ETSource Is Nothing Then
                            ctlrDrag.ETSource = ctlrDrag
                            ctlrDrag.IsETConnected = True
                        End If

                        'Reload Tree

                        scurrentdragnodekey = ndDrag.Key
                        ' Populate discards all nodes, so the dragged controller is found again by
                        ' its saved key and selected.
                        Populate()
                        SetSelected(scurrentdragnodekey, trViewMain)
                    End If
                End If
            Else

                If Not ndDrag Is Nothing Then
                    If Not ndDrag.Tag Is Nothing AndAlso TypeOf ndDrag.Tag Is ControllerBase Then
                        Dim ctlrSource As ControllerBase = CType(ndTarget.Tag, ControllerBase)

                        If Not ctlrSource Is Nothing Then
                            'Handle Remapping if Far Node if Required
                            If CType(ndDrag.Tag, ControllerBase).ETSource Is Nothing Then
                                CType(ndDrag.Tag, ControllerBase).ETSource = ctlrSource
                            End If

                            'Reload Tree

                            scurrentdragnodekey = ndDrag.Key
                            Populate()
                            SetSelected(scurrentdragnodekey, trViewMain)
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub


#End Region
#Region " Private SetSelected "
    ''' <summary>
    ''' Selects, expands and scrolls to the node with the given key in trView. A Nothing or empty
    ''' key (Len gives 0 for both) and a key with no matching node both leave the tree untouched.
    ''' </summary>
    Private Sub SetSelected(ByVal strText As String, ByVal trView As Infragistics.Win.UltraWinTree.UltraTree)
        Try
            If Len(strText) = 0 Then
                Exit Sub
            End If
            Dim nd As Infragistics.Win.UltraWinTree.UltraTreeNode = trView.GetNodeByKey(strText)
            If Not nd Is Nothing Then
                nd.Selected = True
                nd.Expanded = True
                nd.BringIntoView()
            End If
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " Private trVwMain_DragOver, DragDrop "
    ''' <summary>
    ''' Decides the drop effect while dragging over the main tree. Dragged data tagged with anything
    ''' other than a controller is refused. Over a node, Move is allowed only when that node's
    ''' controller is an ET source. Example: target controller 4 with ETSourceID 4 gives Move, while
    ''' ETSourceID 9 gives None; site and untagged nodes give None. Over empty space, only
    ''' ACCController nodes may be dropped.
    ''' </summary>
    Private Sub trVwMain_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trViewMain.DragOver
        Try

            Dim trView As Infragistics.Win.UltraWinTree.UltraTree = CType(sender, Infragistics.Win.UltraWinTree.UltraTree)
            Dim pointTarget As Point = trView.PointToClient(New Point(e.X, e.Y))

            Dim ndTarget As Infragistics.Win.UltraWinTree.UltraTreeNode = CType(trView.GetNodeFromPoint(pointTarget), Infragistics.Win.UltraWinTree.UltraTreeNode)
            Dim ndDrag As Infragistics.Win.UltraWinTree.UltraTreeNode = CType(e.Data.GetData(GetType(Infragistics.Win.UltraWinTree.UltraTreeNode)), Infragistics.Win.UltraWinTree.UltraTreeNode)
            Dim ctlrDrag As ControllerBase

            If Not ndDrag Is Nothing Then
                If ndDrag.Tag Is Nothing Then
                Else
                    If Not TypeOf ndDrag.Tag Is ControllerBase Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                    ctlrDrag = CType(ndDrag.Tag, ControllerBase)
                End If
            End If
            If Not ndTarget Is Nothing Then
                'Dragging to Valid Target
                If ndTarget.Tag Is Nothing Then
                    e.Effect = DragDropEffects.None
                End If
                If TypeOf ndTarget.Tag Is ControllerBase Then

                    Dim ctlr As ControllerBase = CType(ndTarget.Tag, ControllerBase)
                    If ctlr.ETSourceID = ctlr.ControllerID Then
                        e.Effect = DragDropEffects.Move
                    Else
                        e.Effect = DragDropEffects.None
                    End If
                Else
                    e.Effect = DragDropEffects.None
                End If

                ' Selecting the node under the cursor gives hover feedback during the drag, even
                ' when the drop is refused.
                ndTarget.Selected = True
                Exit Sub
            Else
                'AT Root Level Drag To
                If TypeOf ctlrDrag Is ACCController Then
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If

            End If


        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub

#End Region
#Region " Unassign ET Dependents "
    ''' <summary>
    ''' Asks for confirmation first; any answer other than Yes leaves every controller untouched.
    ''' </summary>
    Private Sub tbarBtnUnassign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbarBtnUnassign.Click
        Try

            Dim result As DialogResult = MessageBox.Show(I18n.GetString("CTLU_AREYOUS_1737"), I18n.GetString("CTLU_UNASSIG_1738"), MessageBoxButtons.YesNo)
            If result <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            UnAssignETDependants()

        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the selected controllers from ET. Each selected controller with a nonzero
    ''' ETSourceID loses its connection and source. Those that were sources are also collected, so
    ''' their dependents lose their source too, and the source's stations, SSGs and programs drop
    ''' their ET program settings. The tree is then rebuilt and a neighbouring node reselected. Site
    ''' nodes, untagged nodes and already unassigned controllers are skipped.
    ''' </summary>
    Private Sub UnAssignETDependants()
        Try
            Dim isunassigned As Boolean
            Dim strkey As String
            Dim ndNew As Infragistics.Win.UltraWinTree.UltraTreeNode

            Dim ctlrdepcoll As New Collection(Of ControllerBase)
            If Me.trViewMain.SelectedNodes.Count > 0 Then
                For Each nd As Infragistics.Win.UltraWinTree.UltraTreeNode In Me.trViewMain.SelectedNodes
                    ' A selected node that is untagged or not a controller is skipped.
                    If Not nd.Tag Is Nothing Then
                        'Only Handle Controllers
                        If TypeOf nd.Tag Is ControllerBase Then
                            Dim ctlr As ControllerBase = CType(nd.Tag, ControllerBase)
                            ' ETSourceID 0 means the controller is already unassigned, so there is
                            ' nothing to clear and no neighbour to pick.
                            If ctlr.ETSourceID = 0 Then
                                Continue For
                            End If
                            ' The source test runs while the controller's links are still intact,
                            ' before they are cleared just below.
                            If ctlr.ETSourceID = ctlr.ControllerID Then
                                ctlrdepcoll.Add(ctlr)
                            End If
                            ctlr.IsETConnected = False
                            ctlr.ETSource = Nothing
                            isunassigned = True


                            'Find a Neighbouring Node to Select After Refresh
                            For i As Integer = 0 To 3
                                If i = 0 Then
                                    If nd.HasSibling(Infragistics.Win.UltraWinTree.NodePosition.Previous) Then
                                        ndNew = nd.GetSibling(Infragistics.Win.UltraWinTree.NodePosition.Previous)
                                        Exit For
                                    End If
                                ElseIf i = 1 Then
                                    If nd.HasSibling(Infragistics.Win.UltraWinTree.NodePosition.Next) Then
                                        ndNew = nd.GetSibling(Infragistics.Win.UltraWinTree.NodePosition.Next)
                                        Exit For
                                    End If
                                ElseIf i = 2 Then
                                    If nd.HasSibling(Infragistics.Win.UltraWinTree.NodePosition.Last) Then
                                        ndNew = nd.GetSibling(Infragistics.Win.UltraWinTree.NodePosition.Last)
                                        Exit For
                                    End If
                                Else
                                    If nd.HasSibling(Infragistics.Win.UltraWinTree.NodePosition.First) Then
                                        ndNew = nd.GetSibling(Infragistics.Win.UltraWinTree.NodePosition.First)
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not ndNew Is Nothing Then
                                strkey = ndNew.Key
                            Else
                                If Not nd.Parent Is Nothing Then
                                    strkey = nd.Parent.Key
                                End If
                            End If


                        Else
                            'Bad, Error
                            Continue For
                        End If

                    Else
                        'Bad COde Return Back
                        Continue For
                    End If
                Next
                'Item was Handled so refresh tree
                If isunassigned Then

                    If Not ctlrdepcoll Is Nothing Then
                        For Each ctlrSrc As ControllerBase In ctlrdepcoll
                            ' Dependents are fetched by the source's ControllerID, so each one
                            ' found is unlinked even if it was not selected.
                            Dim ctlr As Collection(Of ControllerEmulation.IETController) = Me.SystemObject.GetAllETDependents(ctlrSrc.ControllerID)
                            If Not ctlr Is Nothing Then
                                For Each ic As ControllerEmulation.IETController In ctlr
                                    Dim ctlrb As ControllerBase = CType(ic, ControllerBase)
                                    ctlrb.ETSource = Nothing
                                Next
                            End If

                            '--- 2013-12-06 - Used for Clean-up of data just in case it was
                            '---              causing some problem.  It doesn't appear to have
                            '---              a problem though, just clean-up.
                            ctlrSrc.ETSource = Nothing
                            If ctlrSrc.ETSource Is Nothing Then
                                ' Program index resets and IsETProgram changes apply only to the
                                ' source controller's own stations, SSGs (ACC controllers only)
                                ' and programs. Values already 0 or False are left untouched.
                                For Each st As Station In ctlrSrc.StationList
                                    If st.ProgramIndex > 0 Then
                                        st.ProgramIndex = 0
                                    End If
                                Next
                                If TypeOf ctlrSrc Is ACCController Then
                                    For Each ssgItem As SSG In DirectCast(ctlrSrc, ACCController).SSGList
                                        If ssgItem.ProgramIndex > 0 Then
                                            ssgItem.ProgramIndex = 0
                                        End If
                                    Next
                                End If
                                For Each prg As ProgramBase In ctlrSrc.ProgramsList
                                    If prg.IsETProgram Then
                                        prg.IsETProgram = False
                                    End If
                                Next
                            End If
                        Next

                    End If
                    ' Rebuilds both trees and reselects the chosen neighbour; if no key was found,
                    ' SetSelected does nothing.
                    Me.Populate()
                    SetSelected(strkey, trViewMain)
                End If

            End If


        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try

    End Sub
#End Region
End Class
