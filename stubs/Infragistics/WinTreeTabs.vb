' Stands in for Infragistics.Win.UltraWinTree, UltraWinTabControl and UltraWinExplorerBar (Infragistics NetAdvantage
' WinForms, not to be had here): the tree is a Windows Forms TreeView, the tab control a Windows Forms TabControl whose
' pages hold the designer's page controls (and the shared controls of the active tab), and the explorer bar a panel
' that stacks its groups under clickable headers.
Imports System.ComponentModel
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinTree
    ''' <summary>
    ''' Each wrapper keeps a Windows Forms object whose Tag points back to it: tree nodes wrap
    ''' TreeNodes and tabs wrap TabPages, so the collections and lookups read Tag to get the wrapper
    ''' again. A node's appearance reaches its TreeNode only through Changed. Changed runs when the
    ''' node is added and when NodeAppearance is set, and also after NodeAppearance is read, through
    ''' a call posted once the TreeView has a handle. The tab control rebuilds its TabPages from the
    ''' visible tabs in SyncPages, and ShowShared moves the shared controls into the selected tab's
    ''' page. The explorer bar places headers and containers by hand in OnLayout and builds a
    ''' UIElement for each shown group.
    ''' </summary>
    Public Enum NodePosition
        First = 0
        Last = 1
        [Next] = 2
        Previous = 3
    End Enum
    Public Enum SelectType
        [Default] = 0
        None = 1
        [Single] = 2
        Extended = 3
    End Enum
    Public Enum HideExpansionIndicators
        [Default] = 0
        Never = 1
        Always = 2
        ShowWhenChildrenExist = 3
    End Enum
    Public Enum Scrollbar
        None = 0
        Horizontal = 1
        Vertical = 2
        Both = 3
    End Enum
    Public Enum UltraTreeDisplayStyle
        [Default] = 0
        Standard = 1
        WindowsVista = 2
    End Enum
    Public Enum ShowLines
        [Default] = 0
    End Enum

    Public Class ExpansionIndicatorUIElement
        Inherits UIElement
    End Class
    Public Class NodeTextUIElement
        Inherits UIElement
    End Class

    ''' <summary>Appearance and selection settings of the tree or of one node.</summary>
    Public Class Override
        Friend Node As UltraTreeNode
        Private _nodeAppearance As Appearance
        Public Property NodeAppearance As Appearance
            Get
                If _nodeAppearance Is Nothing Then _nodeAppearance = New Appearance
                Node?.ChangedLater()
                Return _nodeAppearance
            End Get
            Set(value As Appearance)
                _nodeAppearance = value
                Node?.Changed()
            End Set
        End Property
        Friend ReadOnly Property HasAppearance As Boolean
            Get
                Return _nodeAppearance IsNot Nothing
            End Get
        End Property
        ''' <summary>
        ''' Stored but never read: SelectedNodes holds at most the TreeView's one selected node, so
        ''' Extended does not select several nodes here as it does in UltraTree.
        ''' </summary>
        Public Property SelectionType As SelectType
    End Class

    Public Class TreeNodesCollection
        Implements IEnumerable
        Friend ReadOnly Owner As TreeNodeCollection
        Friend ParentNode As UltraTreeNode
        Friend Sub New(owner As TreeNodeCollection)
            Me.Owner = owner
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As UltraTreeNode
            Get
                Return DirectCast(Owner(index).Tag, UltraTreeNode)
            End Get
        End Property
        Default Public ReadOnly Property Item(key As String) As UltraTreeNode
            Get
                Dim i As Integer = Owner.IndexOfKey(key)
                Return If(i < 0, Nothing, DirectCast(Owner(i).Tag, UltraTreeNode))
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Owner.Count
            End Get
        End Property
        Public Function Add(node As UltraTreeNode) As UltraTreeNode
            Owner.Add(node.TvNode)
            node.Changed()
            Return node
        End Function
        Public Function Add(key As String, text As String) As UltraTreeNode
            Return Add(New UltraTreeNode(key, text))
        End Function
        Public Function Add(text As String) As UltraTreeNode
            Return Add(New UltraTreeNode(Nothing, text))
        End Function
        Public Sub AddRange(nodes As UltraTreeNode())
            For Each n As UltraTreeNode In nodes
                Add(n)
            Next
        End Sub
        Public Function IndexOf(node As UltraTreeNode) As Integer
            Return Owner.IndexOf(node.TvNode)
        End Function
        Public Sub RemoveAt(index As Integer)
            Owner.RemoveAt(index)
        End Sub
        Public Sub Remove(node As UltraTreeNode)
            Owner.Remove(node.TvNode)
        End Sub
        Public Sub Clear()
            Owner.Clear()
        End Sub
        Public Function Exists(key As String) As Boolean
            Return Owner.ContainsKey(key)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim l As New List(Of UltraTreeNode)
            For Each n As TreeNode In Owner
                l.Add(DirectCast(n.Tag, UltraTreeNode))
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    ''' <summary>A node of the tree: a Windows Forms TreeNode with a key.</summary>
    Public Class UltraTreeNode
        Friend ReadOnly TvNode As New TreeNode
        Private ReadOnly _override As New Override
        Public Sub New()
            Me.New(Nothing, "")
        End Sub
        Public Sub New(key As String, text As String)
            TvNode.Tag = Me
            TvNode.Name = If(key, "")
            TvNode.Text = text
            Me.Key = key
            _override.Node = Me
            Nodes = New TreeNodesCollection(TvNode.Nodes)
            Nodes.ParentNode = Me
        End Sub
        Public ReadOnly Property Key As String
        Public Property Tag As Object
        Public ReadOnly Property Nodes As TreeNodesCollection
        Public ReadOnly Property LeftImages As New List(Of Object)
        Public Property Text As String
            Get
                Return TvNode.Text
            End Get
            Set(value As String)
                TvNode.Text = value
            End Set
        End Property
        Public ReadOnly Property Override As Override
            Get
                Return _override
            End Get
        End Property
        Public ReadOnly Property Parent As UltraTreeNode
            Get
                Return If(TvNode.Parent Is Nothing, Nothing, DirectCast(TvNode.Parent.Tag, UltraTreeNode))
            End Get
        End Property
        Public ReadOnly Property Control As UltraTree
            Get
                Return If(TvNode.TreeView Is Nothing, Nothing, DirectCast(TvNode.TreeView.Parent, UltraTree))
            End Get
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return TvNode.Index
            End Get
        End Property
        Public Property Expanded As Boolean
            Get
                Return TvNode.IsExpanded
            End Get
            Set(value As Boolean)
                If value Then TvNode.Expand() Else TvNode.Collapse()
            End Set
        End Property
        Public Property Selected As Boolean
            Get
                Return TvNode.TreeView IsNot Nothing AndAlso TvNode.TreeView.SelectedNode Is TvNode
            End Get
            Set(value As Boolean)
                If TvNode.TreeView Is Nothing Then Return
                If value Then
                    TvNode.TreeView.SelectedNode = TvNode
                ElseIf TvNode.TreeView.SelectedNode Is TvNode Then
                    TvNode.TreeView.SelectedNode = Nothing
                End If
            End Set
        End Property
        ''' <summary>
        ''' Stored only: setting it False leaves the node shown in the TreeView, unlike UltraTree,
        ''' which hides the node.
        ''' </summary>
        Public Property Visible As Boolean = True
        Public Sub BringIntoView()
            TvNode.EnsureVisible()
        End Sub
        Private Function SiblingsOwner() As TreeNodeCollection
            If TvNode.Parent IsNot Nothing Then Return TvNode.Parent.Nodes
            If TvNode.TreeView IsNot Nothing Then Return TvNode.TreeView.Nodes
            Return Nothing
        End Function
        Public Function GetSibling(position As NodePosition) As UltraTreeNode
            Dim sib As TreeNodeCollection = SiblingsOwner()
            If sib Is Nothing OrElse sib.Count = 0 Then Return Nothing
            Dim n As TreeNode = Nothing
            Select Case position
                Case NodePosition.First : n = sib(0)
                Case NodePosition.Last : n = sib(sib.Count - 1)
                Case NodePosition.Next : n = TvNode.NextNode
                Case NodePosition.Previous : n = TvNode.PrevNode
            End Select
            Return If(n Is Nothing, Nothing, DirectCast(n.Tag, UltraTreeNode))
        End Function
        Public Function HasSibling(position As NodePosition) As Boolean
            Dim s As UltraTreeNode = GetSibling(position)
            Return s IsNot Nothing AndAlso s IsNot Me
        End Function
        ''' <summary>Shows the node's appearance (colour, bold, image) on the TreeNode.</summary>
        ''' <summary>The caller sets the appearance after reading it: show it once the caller is done.</summary>
        Friend Sub ChangedLater()
            Dim tv As TreeView = TvNode.TreeView
            If tv IsNot Nothing AndAlso tv.IsHandleCreated Then tv.BeginInvoke(New Action(AddressOf Changed))
        End Sub
        Friend Sub Changed()
            For Each c As TreeNode In TvNode.Nodes
                DirectCast(c.Tag, UltraTreeNode).Changed()
            Next
            If Not _override.HasAppearance Then Return
            Dim a As Appearance = _override.NodeAppearance_NoNotify
            If Not a.ForeColor.IsEmpty Then TvNode.ForeColor = a.ForeColor
            If Not a.BackColor.IsEmpty Then TvNode.BackColor = a.BackColor
            If a.FontData.Bold <> DefaultableBoolean.Default Then TvNode.NodeFont = a.FontData.ApplyTo(If(TvNode.TreeView?.Font, Control.DefaultFont))
            If TypeOf a.Image Is Integer Then
                TvNode.ImageIndex = CInt(a.Image) : TvNode.SelectedImageIndex = CInt(a.Image)
            ElseIf a.Image Is Nothing AndAlso TvNode.TreeView IsNot Nothing AndAlso TvNode.TreeView.ImageList IsNot Nothing Then
                TvNode.ImageIndex = -1
            End If
        End Sub
    End Class

    Partial Public Class Override
        Friend ReadOnly Property NodeAppearance_NoNotify As Appearance
            Get
                If _nodeAppearance Is Nothing Then _nodeAppearance = New Appearance
                Return _nodeAppearance
            End Get
        End Property
    End Class

    Public Class SelectedNodesCollection
        Inherits ItemList(Of UltraTreeNode)
        Friend Sub New(nodes As IEnumerable(Of UltraTreeNode))
            List.AddRange(nodes)
        End Sub
    End Class

    Public Class SelectEventArgs
        Inherits EventArgs
        Public Sub New(newSelections As SelectedNodesCollection)
            Me.NewSelections = newSelections
        End Sub
        Public ReadOnly Property NewSelections As SelectedNodesCollection
    End Class
    Public Class TreeScrollEventArgs
        Inherits EventArgs
        Public Sub New(type As ScrollEventType)
            ScrollEventType = type
        End Sub
        Public ReadOnly Property ScrollEventType As ScrollEventType
    End Class

    ''' <summary>The tree: a Windows Forms TreeView; nodes are found by key.</summary>
    Public Class UltraTree
        Inherits Control
        Implements ISupportInitialize
        Friend ReadOnly Tv As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
        Private _override As New Override
        Public Event AfterSelect As EventHandler(Of SelectEventArgs)
        Public Event Scroll As EventHandler(Of TreeScrollEventArgs)
        Public Sub New()
            Nodes = New TreeNodesCollection(Tv.Nodes)
            Controls.Add(Tv)
            AddHandler Tv.AfterSelect, Sub(s, e) RaiseEvent AfterSelect(Me, New SelectEventArgs(SelectedNodes))
            AddHandler Tv.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler Tv.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler Tv.MouseMove, Sub(s, e) OnMouseMove(e)
            AddHandler Tv.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler Tv.Click, Sub(s, e) OnClick(e)
            AddHandler Tv.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Tv.DragDrop, Sub(s, e) OnDragDrop(e)
            AddHandler Tv.DragOver, Sub(s, e) OnDragOver(e)
            AddHandler Tv.DragEnter, Sub(s, e) OnDragEnter(e)
            ' Scroll is raised only after a node expands, always with ThumbPosition, and not when
            ' the tree is actually scrolled, unlike UltraTree.
            AddHandler Tv.AfterExpand, Sub(s, e) RaiseEvent Scroll(Me, New TreeScrollEventArgs(ScrollEventType.ThumbPosition))
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public ReadOnly Property Nodes As TreeNodesCollection
        Public Property Override As Override
            Get
                Return _override
            End Get
            Set(value As Override)
                _override = value
            End Set
        End Property
        Public Property Appearance As New Appearance
        Public Property DisplayStyle As UltraTreeDisplayStyle
        Public Property HideExpansionIndicators As HideExpansionIndicators
        Public Property ExpansionIndicatorColor As Color
        Public Property NodeConnectorColor As Color
        Public Property ImageTransparentColor As Color
        Public Property AllowAutoDragScrolling As Boolean
        Public Property AutoDragExpandDelay As Integer
        Public Property AutoScrollHorizontal As DefaultableBoolean
        Public Property DrawsFocusRect As DefaultableBoolean
        Public Property DrawFilter As IUIElementDrawFilter
        Public Property Scrollable As Scrollbar
        Public Property BorderStyle As UIElementBorderStyle
        Public Property FullRowSelect As Boolean
            Get
                Return Tv.FullRowSelect
            End Get
            Set(value As Boolean)
                Tv.FullRowSelect = value
            End Set
        End Property
        Public Property HideSelection As Boolean
            Get
                Return Tv.HideSelection
            End Get
            Set(value As Boolean)
                Tv.HideSelection = value
            End Set
        End Property
        Public Property ImageList As ImageList
            Get
                Return Tv.ImageList
            End Get
            Set(value As ImageList)
                Tv.ImageList = value
            End Set
        End Property
        Public Overrides Property AllowDrop As Boolean
            Get
                Return Tv.AllowDrop
            End Get
            Set(value As Boolean)
                Tv.AllowDrop = value
                MyBase.AllowDrop = value
            End Set
        End Property
        Public Property ActiveNode As UltraTreeNode
            Get
                Return If(Tv.SelectedNode Is Nothing, Nothing, DirectCast(Tv.SelectedNode.Tag, UltraTreeNode))
            End Get
            Set(value As UltraTreeNode)
                Tv.SelectedNode = value?.TvNode
            End Set
        End Property
        Public ReadOnly Property SelectedNodes As SelectedNodesCollection
            Get
                Dim l As New List(Of UltraTreeNode)
                If Tv.SelectedNode IsNot Nothing Then l.Add(DirectCast(Tv.SelectedNode.Tag, UltraTreeNode))
                Return New SelectedNodesCollection(l)
            End Get
        End Property
        Public Function GetNodeByKey(key As String) As UltraTreeNode
            If String.IsNullOrEmpty(key) Then Return Nothing
            Dim found As TreeNode() = Tv.Nodes.Find(key, True)
            Return If(found.Length = 0, Nothing, DirectCast(found(0).Tag, UltraTreeNode))
        End Function
        Public Function GetNodeFromPoint(pt As Point) As UltraTreeNode
            Dim n As TreeNode = Tv.GetNodeAt(pt)
            Return If(n Is Nothing, Nothing, DirectCast(n.Tag, UltraTreeNode))
        End Function
        Public Function GetNodeFromPoint(x As Integer, y As Integer) As UltraTreeNode
            Return GetNodeFromPoint(New Point(x, y))
        End Function
        Public Overloads Function DoDragDrop(data As Object, allowedEffects As DragDropEffects) As DragDropEffects
            Return Tv.DoDragDrop(data, allowedEffects)
        End Function
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinTabControl
    Public Enum ViewStyle
        [Default] = 0
        Standard = 1
        Office2003 = 2
        VisualStudio2005 = 3
        Office2007 = 4
        VisualStudio = 5
    End Enum

    ''' <summary>The panel that holds one tab's controls.</summary>
    Public Class UltraTabPageControl
        Inherits Panel
        Public Property Tab As UltraTab
    End Class
    ''' <summary>The panel whose controls show on every tab (but those a tab excludes).</summary>
    Public Class UltraTabSharedControlsPage
        Inherits Panel
        Friend ReadOnly Shared_ As New List(Of Control)
    End Class

    Public Class UltraTab
        Friend Owner As UltraTabControl
        Friend ReadOnly Page As New TabPage
        Private _pageControl As UltraTabPageControl
        Private _visible As Boolean = True
        Public Sub New()
            Page.Tag = Me
        End Sub
        Public Sub New(key As String)
            Me.New()
            Me.Key = key
        End Sub
        Public Property Key As String
        Public Property Tag As Object
        Public Property ForceApplyResources As String
        ''' <summary>
        ''' Stored only: tabs show in the order of the Tabs collection, whereas UltraTabControl
        ''' orders them by VisibleIndex.
        ''' </summary>
        Public Property VisibleIndex As Integer
        Public Property Appearance As New Appearance
        Public ReadOnly Property ExcludedSharedControls As New List(Of Control)
        Public Property Text As String
            Get
                Return Page.Text
            End Get
            Set(value As String)
                Page.Text = value
            End Set
        End Property
        Public Property TabPage As UltraTabPageControl
            Get
                Return _pageControl
            End Get
            Set(value As UltraTabPageControl)
                _pageControl = value
                If value Is Nothing Then Return
                value.Tab = Me
                value.Dock = DockStyle.Fill
                value.Visible = True
                Page.Controls.Add(value)
            End Set
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return If(Owner Is Nothing, -1, Owner.Tabs.IndexOf(Me))
            End Get
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Owner?.SyncPages()
            End Set
        End Property
        ''' <summary>
        ''' Stored only: a tab set not Enabled can still be selected here, unlike UltraTabControl.
        ''' </summary>
        Public Property Enabled As Boolean = True
        Public Property Selected As Boolean
            Get
                Return Owner IsNot Nothing AndAlso Owner.SelectedTab Is Me
            End Get
            Set(value As Boolean)
                If value AndAlso Owner IsNot Nothing Then Owner.SelectedTab = Me
            End Set
        End Property
        Public Property Active As Boolean
            Get
                Return Selected
            End Get
            Set(value As Boolean)
                Selected = value
            End Set
        End Property
    End Class

    Public Class UltraTabsCollection
        Inherits KeyedItemList(Of UltraTab)
        Private ReadOnly _owner As UltraTabControl
        Friend Sub New(owner As UltraTabControl)
            MyBase.New(Function(x As UltraTab) x.Key)
            _owner = owner
        End Sub
        Public Function IndexOf(tab As UltraTab) As Integer
            Return List.IndexOf(tab)
        End Function
        Public Sub AddRange(tabs As UltraTab())
            For Each t As UltraTab In tabs
                t.Owner = _owner
                List.Add(t)
            Next
            _owner.SyncPages()
        End Sub
        Public Function Add(key As String, text As String) As UltraTab
            Dim t As New UltraTab(key)
            t.Text = text
            t.TabPage = New UltraTabPageControl()
            AddRange(New UltraTab() {t})
            Return t
        End Function
        Public Function Add(key As String) As UltraTab
            Return Add(key, key)
        End Function
        Public Sub Remove(tab As UltraTab)
            List.Remove(tab)
            _owner.SyncPages()
        End Sub
    End Class

    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs
        Public Sub New(tab As UltraTab)
            Me.Tab = tab
        End Sub
        Public ReadOnly Property Tab As UltraTab
    End Class
    Public Class ActiveTabChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(tab As UltraTab)
            Me.Tab = tab
        End Sub
        Public ReadOnly Property Tab As UltraTab
    End Class

    Public Class SharedControlsCollection
        Private ReadOnly _owner As UltraTabControl
        Friend Sub New(owner As UltraTabControl)
            _owner = owner
        End Sub
        Public Sub Add(ctl As Control)
            _owner.SharedControlsPage.Shared_.Add(ctl)
            _owner.ShowShared()
        End Sub
        Public Function Contains(ctl As Control) As Boolean
            Return _owner.SharedControlsPage.Shared_.Contains(ctl)
        End Function
        Public Sub Remove(ctl As Control)
            _owner.SharedControlsPage.Shared_.Remove(ctl)
            If ctl.Parent IsNot Nothing AndAlso TypeOf ctl.Parent Is UltraTabPageControl Then ctl.Parent.Controls.Remove(ctl)
        End Sub
    End Class

    ''' <summary>The tab control: a Windows Forms TabControl with one page per visible tab.</summary>
    Public Class UltraTabControl
        Inherits Control
        Implements ISupportInitialize
        Private ReadOnly _tc As New TabControl With {.Dock = DockStyle.Fill}
        Private _shared As UltraTabSharedControlsPage
        Private _syncing As Boolean
        Public Event ActiveTabChanged As EventHandler(Of ActiveTabChangedEventArgs)
        Public Event ActiveTabChanging As EventHandler(Of ActiveTabChangingEventArgs)
        Public Sub New()
            Tabs = New UltraTabsCollection(Me)
            SharedControls = New SharedControlsCollection(Me)
            Controls.Add(_tc)
            AddHandler _tc.Selecting, AddressOf Tc_Selecting
            AddHandler _tc.SelectedIndexChanged, AddressOf Tc_SelectedIndexChanged
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            SyncPages()
        End Sub
        Public ReadOnly Property Tabs As UltraTabsCollection
        Public ReadOnly Property SharedControls As SharedControlsCollection
        Public Property Appearance As New Appearance
        Public Property ClientAreaAppearance As New Appearance
        Public Property ActiveTabAppearance As New Appearance
        Public Property TabHeaderAreaAppearance As New Appearance
        Public Property ViewStyle As ViewStyle
        Public Property Style As Integer
        Public Property SharedControlsPage As UltraTabSharedControlsPage
            Get
                If _shared Is Nothing Then _shared = New UltraTabSharedControlsPage
                Return _shared
            End Get
            Set(value As UltraTabSharedControlsPage)
                _shared = value
                If value IsNot Nothing Then
                    value.Visible = False
                    For Each c As Control In value.Controls
                        If Not value.Shared_.Contains(c) Then value.Shared_.Add(c)
                    Next
                End If
            End Set
        End Property
        ''' <summary>The designer adds the page controls here; they move into their tab's page.</summary>
        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control IsNot _tc Then e.Control.Visible = False
        End Sub
        Friend Sub SyncPages()
            If _syncing Then Return
            _syncing = True
            Try
                Dim sel As UltraTab = SelectedTab
                _tc.TabPages.Clear()
                For Each t As UltraTab In Tabs
                    If t.Visible Then _tc.TabPages.Add(t.Page)
                Next
                If sel IsNot Nothing AndAlso sel.Visible Then _tc.SelectedTab = sel.Page
            Finally
                _syncing = False
            End Try
            ShowShared()
        End Sub
        Friend Sub ShowShared()
            If _shared Is Nothing Then Return
            For Each c As Control In _shared.Controls.Cast(Of Control).ToArray()
                If Not _shared.Shared_.Contains(c) Then _shared.Shared_.Add(c)
            Next
            Dim t As UltraTab = SelectedTab
            If t Is Nothing OrElse t.TabPage Is Nothing Then Return
            For Each c As Control In _shared.Shared_
                If t.ExcludedSharedControls.Contains(c) Then
                    If c.Parent Is t.TabPage Then _shared.Controls.Add(c)
                ElseIf c.Parent IsNot t.TabPage Then
                    t.TabPage.Controls.Add(c)
                    c.BringToFront()
                End If
            Next
        End Sub
        Public Property SelectedTab As UltraTab
            Get
                Return If(_tc.SelectedTab Is Nothing, Nothing, DirectCast(_tc.SelectedTab.Tag, UltraTab))
            End Get
            Set(value As UltraTab)
                If value Is Nothing OrElse Not value.Visible Then Return
                _tc.SelectedTab = value.Page
            End Set
        End Property
        Public Property ActiveTab As UltraTab
            Get
                Return SelectedTab
            End Get
            Set(value As UltraTab)
                SelectedTab = value
            End Set
        End Property
        Private Sub Tc_Selecting(sender As Object, e As TabControlCancelEventArgs)
            If _syncing OrElse e.TabPage Is Nothing Then Return
            Dim a As New ActiveTabChangingEventArgs(DirectCast(e.TabPage.Tag, UltraTab))
            RaiseEvent ActiveTabChanging(Me, a)
            e.Cancel = a.Cancel
        End Sub
        Private Sub Tc_SelectedIndexChanged(sender As Object, e As EventArgs)
            If _syncing Then Return
            ShowShared()
            RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs(SelectedTab))
        End Sub
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinExplorerBar
    Public Enum AnimationSpeed
        [Default] = 0
        None = 1
        Slow = 2
        Normal = 3
        Fast = 4
    End Enum
    Public Enum GroupStyle
        [Default] = 0
        ExplorerBar = 1
        ControlContainer = 2
        LargeImagesWithText = 3
    End Enum
    Public Enum ItemDragStyle
        [Default] = 0
        None = 1
        Allow = 2
    End Enum
    Public Enum UltraExplorerBarStyle
        ExplorerBar = 0
        Listbar = 1
        OutlookNavigationPane = 2
    End Enum
    Public Enum UltraExplorerBarViewStyle
        [Default] = 0
        Office2003 = 1
        Office2007 = 2
        Outlook2003 = 3
        XP = 4
    End Enum

    Public Class UltraExplorerBarGroupHeaderUIElement
        Inherits UIElement
    End Class
    Public Class ItemAreaOuterUIElement
        Inherits UIElement
    End Class
    Public Class ItemAreaInnerUIElement
        Inherits UIElement
    End Class

    Public Class GroupAppearancesSmall
        Public Property Appearance As New Appearance
        Public Property HeaderAppearance As New Appearance
        Public Property ActiveHeaderAppearance As New Appearance
        Public Property SelectedHeaderAppearance As New Appearance
        Public Property NavigationPaneHeaderAppearance As New Appearance
    End Class
    Public Class GroupSettings
        Friend Bar As UltraExplorerBar
        Public ReadOnly Property AppearancesSmall As New GroupAppearancesSmall
        Public Property AllowDrag As DefaultableBoolean
        Public Property AllowEdit As DefaultableBoolean
        Public Property AllowItemDrop As DefaultableBoolean
        Public Property HeaderVisible As DefaultableBoolean
        Public Property NavigationAllowHide As DefaultableBoolean
        Public Property NavigationPaneCollapsedGroupAreaText As String
        Public Property Style As GroupStyle
        Private _height As Integer = -1
        Public Property ContainerHeight As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value
                Bar?.PerformLayout()
            End Set
        End Property
    End Class
    Public Class ItemSettings
        Public Property AllowDragCopy As ItemDragStyle
        Public Property AllowDragMove As ItemDragStyle
        Public Property AllowEdit As DefaultableBoolean
    End Class
    Public Class Margins
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
    End Class

    ''' <summary>The panel that holds a ControlContainer group's controls.</summary>
    Public Class UltraExplorerBarContainerControl
        Inherits Panel
    End Class

    ''' <summary>A group: a header and, when expanded, its container.</summary>
    Public Class UltraExplorerBarGroup
        Friend Bar As UltraExplorerBar
        Friend ReadOnly Header As New Button With {.FlatStyle = FlatStyle.Flat, .TextAlign = ContentAlignment.MiddleLeft}
        Private _expanded As Boolean = True
        Private _visible As Boolean = True
        Private _container As UltraExplorerBarContainerControl
        Public Sub New()
            Settings = New GroupSettings()
            AddHandler Header.Click, Sub(s, e) Expanded = Not Expanded
        End Sub
        Public Sub New(key As String)
            Me.New()
            Me.Key = key
        End Sub
        Public Property Key As String
        Public Property Tag As Object
        Public ReadOnly Property Settings As GroupSettings
        Friend ElementValue As UIElement
        Public ReadOnly Property UIElement As UIElement
            Get
                Return If(ElementValue, New UIElement())
            End Get
        End Property
        Public Property Text As String
            Get
                Return Header.Text
            End Get
            Set(value As String)
                Header.Text = value
            End Set
        End Property
        Public Property Container As UltraExplorerBarContainerControl
            Get
                Return _container
            End Get
            Set(value As UltraExplorerBarContainerControl)
                _container = value
                Bar?.PerformLayout()
            End Set
        End Property
        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
                Bar?.PerformLayout()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Bar?.PerformLayout()
            End Set
        End Property
    End Class

    Public Class GroupsCollection
        Inherits KeyedItemList(Of UltraExplorerBarGroup)
        Private ReadOnly _bar As UltraExplorerBar
        Friend Sub New(bar As UltraExplorerBar)
            MyBase.New(Function(x As UltraExplorerBarGroup) x.Key)
            _bar = bar
        End Sub
        Public Sub AddRange(groups As UltraExplorerBarGroup())
            For Each g As UltraExplorerBarGroup In groups
                g.Bar = Me._bar
                g.Settings.Bar = _bar
                List.Add(g)
                _bar.Controls.Add(g.Header)
            Next
            _bar.PerformLayout()
        End Sub
    End Class

    ''' <summary>The explorer bar: stacks its visible groups, each a header button over its container.</summary>
    Public Class UltraExplorerBar
        Inherits Panel
        Implements ISupportInitialize
        Private _element As New UIElement()
        Public Sub New()
            Groups = New GroupsCollection(Me)
            GroupSettings = New GroupSettings With {.Bar = Me}
            AutoScroll = True
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            PerformLayout()
        End Sub
        Public ReadOnly Property Groups As GroupsCollection
        Public ReadOnly Property GroupSettings As GroupSettings
        Public ReadOnly Property ItemSettings As New ItemSettings
        Public ReadOnly Property Margins As New Margins
        Public Property AnimationSpeed As AnimationSpeed
        Public Property GroupSpacing As Integer
        Public Property NavigationAllowGroupReorder As Boolean
        Public Property NavigationCurrentGroupAreaMinHeight As Integer
        Public Property NavigationOverflowButtonAreaAppearance As New Appearance
        Public Property NavigationSplitterAppearance As New Appearance
        Public Property ShowDefaultContextMenu As Boolean
        ''' <summary>
        ''' Style and ViewStyle are stored but never read: every group is laid out as a header
        ''' button over its container, with no Listbar or Outlook navigation pane look as in
        ''' UltraExplorerBar.
        ''' </summary>
        Public Property Style As UltraExplorerBarStyle
        Public Property UseFlatMode As DefaultableBoolean
        Public Property ViewStyle As UltraExplorerBarViewStyle
        Public ReadOnly Property UIElement As UIElement
            Get
                Return _element
            End Get
        End Property
        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If Groups Is Nothing Then Return
            _element = New UIElement(Nothing, ClientRectangle)
            Dim y As Integer = Margins.Top + AutoScrollPosition.Y
            Dim w As Integer = ClientSize.Width - Margins.Left - Margins.Right
            Dim hh As Integer = Font.Height + 10
            For Each g As UltraExplorerBarGroup In Groups
                Dim show As Boolean = g.Visible
                ' Only the bar's GroupSettings.HeaderVisible is read here, so a group's own
                ' Settings.HeaderVisible is ignored, whereas in UltraExplorerBar a group's setting
                ' overrides the bar's.
                g.Header.Visible = show AndAlso GroupSettings.HeaderVisible <> DefaultableBoolean.False
                If g.Container IsNot Nothing Then
                    If g.Container.Parent IsNot Me Then Controls.Add(g.Container)
                    g.Container.Visible = show AndAlso g.Expanded
                End If
                If Not show Then Continue For
                Dim top As Integer = y
                If g.Header.Visible Then
                    g.Header.SetBounds(Margins.Left, y, w, hh)
                    y += hh
                End If
                Dim ch As Integer = 0
                If g.Expanded AndAlso g.Container IsNot Nothing Then
                    ch = If(g.Settings.ContainerHeight >= 0, g.Settings.ContainerHeight, g.Container.Height)
                    g.Container.SetBounds(Margins.Left, y, w, ch)
                End If
                Dim ge As New UIElement(_element, New Rectangle(Margins.Left, top, w, y - top + ch))
                Dim he As New UltraExplorerBarGroupHeaderUIElement() With {.Parent = ge, .Rect = New Rectangle(Margins.Left, top, w, y - top)}
                ge.ChildElements.Add(he)
                Dim outer As New ItemAreaOuterUIElement() With {.Parent = ge, .Rect = New Rectangle(Margins.Left, y, w, ch)}
                ge.ChildElements.Add(outer)
                Dim inner As New ItemAreaInnerUIElement() With {.Parent = outer, .Rect = outer.Rect}
                outer.ChildElements.Add(inner)
                g.ElementValue = ge
                y += ch + GroupSpacing
            Next
        End Sub
    End Class
End Namespace
