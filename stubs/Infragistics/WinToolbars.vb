' Stands in for Infragistics.Win.UltraWinToolbars (Infragistics NetAdvantage WinForms, not to be had here): the
' toolbars manager, its toolbars and tools and the dock areas. Each dock area shows the toolbars docked at its
' side as Windows Forms ToolStrips; a click on a tool raises the manager's ToolClick with that tool (and its key).
Imports System.ComponentModel
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinToolbars
    ''' <summary>
    ''' Changes to tool captions, visibility, enabling, check state, toolbar visibility, the
    ''' manager's Enabled and Visible, and the tool collections call ToolsChanged. Outside BeginInit
    ''' and EndInit, ToolsChanged makes every registered dock area dispose its ToolStrips and build
    ''' new ones from the visible toolbars at its position. A toolbar's tool instances get Root set
    ''' to the manager's tool of the same key when they are attached, so they share its SharedProps,
    ''' check state and text. A click runs the tool's OnClick before ToolClick is raised.
    ''' </summary>
    Public Enum DockedPosition
        Top = 0
        Bottom = 1
        Left = 2
        Right = 3
        Floating = 4
    End Enum
    Public Enum ToolDisplayStyle
        [Default] = 0
        TextOnlyAlways = 1
        ImageOnlyOnToolbars = 2
        ImageAndText = 3
        TextOnlyInMenus = 4
    End Enum
    Public Enum ToolbarStyle
        [Default] = 0
        Office2000 = 1
        OfficeXP = 2
        Office2003 = 3
        VisualStudio2005 = 4
        Office2007 = 5
    End Enum
    <Flags()> Public Enum RuntimeCustomizationOptions
        None = 0
        AllowCustomizeDialog = 1
        AllowAltClickToolDragging = 2
        AllowToolbarHiding = 4
        AllowImageEditing = 8
    End Enum

    Public Class AppearancesSmall
        Friend Tool As ToolBase
        Private _appearance As Object
        Public Property Appearance As Object
            Get
                If _appearance Is Nothing Then _appearance = New Appearance
                Return _appearance
            End Get
            Set(value As Object)
                _appearance = value
                Tool?.Changed()
            End Set
        End Property
        Public Property PressedAppearance As Object
    End Class

    ''' <summary>What all instances of a tool share.</summary>
    Public Class SharedProps
        Friend Tool As ToolBase
        Private _caption As String = ""
        Private _enabled As Boolean = True
        Private _visible As Boolean = True
        Private _tip As String
        Public Sub New()
            AppearancesSmall = New AppearancesSmall
        End Sub
        Public ReadOnly Property AppearancesSmall As AppearancesSmall
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Tool?.Changed()
            End Set
        End Property
        Public Property CustomizerCaption As String
        Public Property DisplayStyle As ToolDisplayStyle
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Tool?.Changed()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Tool?.Changed()
            End Set
        End Property
        Public Property ToolTipText As String
            Get
                Return _tip
            End Get
            Set(value As String)
                _tip = value
                Tool?.Changed()
            End Set
        End Property
        Public Property ToolTipTextFormatted As String
            Get
                Return _tip
            End Get
            Set(value As String)
                ToolTipText = value
            End Set
        End Property
    End Class

    ''' <summary>What only one instance of a tool (on one toolbar) has.</summary>
    Public Class InstanceProps
        Friend Tool As ToolBase
        Private _caption As String
        Private _visible As DefaultableBoolean
        Public Sub New()
            AppearancesSmall = New AppearancesSmall
        End Sub
        Public ReadOnly Property AppearancesSmall As AppearancesSmall
        Public Property DisplayStyle As ToolDisplayStyle
        Public Property Caption As String
            Get
                Return If(_caption, Tool?.SharedProps.Caption)
            End Get
            Set(value As String)
                _caption = value
                Tool?.Changed()
            End Set
        End Property
        ''' <summary>Default shows the tool as its shared props say; False hides this instance.</summary>
        Public Property Visible As DefaultableBoolean
            Get
                Return _visible
            End Get
            Set(value As DefaultableBoolean)
                _visible = value
                Tool?.Changed()
            End Set
        End Property
    End Class

    ''' <summary>A tool: the root one in the manager's Tools, or an instance of it on a toolbar (same key, shared props).</summary>
    Public Class ToolBase
        Friend Manager As UltraToolbarsManager
        Friend Root As ToolBase
        Private _shared As New SharedProps
        Private ReadOnly _instance As New InstanceProps
        Public Sub New()
            Me.New("")
        End Sub
        Public Sub New(key As String)
            Me.Key = key
            _shared.Tool = Me
            _shared.AppearancesSmall.Tool = Me
            _instance.Tool = Me
            _instance.AppearancesSmall.Tool = Me
        End Sub
        Public ReadOnly Property Key As String
        Public Property Tag As Object
        Public Property ForceApplyResources As String
        Public ReadOnly Property SharedProps As SharedProps
            Get
                Return If(Root IsNot Nothing, Root.SharedProps, _shared)
            End Get
        End Property
        Public ReadOnly Property InstanceProps As InstanceProps
            Get
                Return _instance
            End Get
        End Property
        Public Property ToolbarsManager As UltraToolbarsManager
            Get
                Return Manager
            End Get
            Friend Set(value As UltraToolbarsManager)
                Manager = value
            End Set
        End Property
        Friend Overridable Function CreateItem() As ToolStripItem
            Return New ToolStripButton()
        End Function
        Friend Sub Changed()
            Manager?.ToolsChanged()
        End Sub
        Friend Overridable Sub OnClick()
        End Sub
    End Class

    Public Class ButtonTool
        Inherits ToolBase
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class StateButtonTool
        Inherits ToolBase
        Private _checked As Boolean
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
        ''' <summary>
        ''' optionSetKey is ignored here, so checking one StateButtonTool never unchecks another,
        ''' unlike the library, where the state buttons of one option set exclude each other.
        ''' </summary>
        Public Sub New(key As String, optionSetKey As String)
            MyBase.New(key)
        End Sub
        Public Property Checked As Boolean
            Get
                Return If(Root IsNot Nothing, DirectCast(Root, StateButtonTool).Checked, _checked)
            End Get
            Set(value As Boolean)
                If Root IsNot Nothing Then
                    DirectCast(Root, StateButtonTool).Checked = value
                Else
                    _checked = value
                    Changed()
                End If
            End Set
        End Property
        Friend Overrides Sub OnClick()
            Checked = Not Checked
        End Sub
    End Class

    Public Class TextBoxTool
        Inherits ToolBase
        Private _text As String = ""
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
        Public Property Text As String
            Get
                Return If(Root IsNot Nothing, DirectCast(Root, TextBoxTool).Text, _text)
            End Get
            Set(value As String)
                If Root IsNot Nothing Then DirectCast(Root, TextBoxTool).Text = value Else _text = value
            End Set
        End Property
        Friend Overrides Function CreateItem() As ToolStripItem
            Dim tb As New ToolStripTextBox()
            tb.Text = Text
            AddHandler tb.TextChanged, Sub(s, e) Text = tb.Text
            Return tb
        End Function
    End Class

    Public Class ToolsCollection
        Inherits KeyedItemList(Of ToolBase)
        Friend Manager As UltraToolbarsManager
        Friend Toolbar As UltraToolbar
        Public Sub New()
            MyBase.New(Function(x As ToolBase) x.Key)
        End Sub
        Public Sub Add(tool As ToolBase)
            List.Add(tool)
            Attach(tool)
            Manager?.ToolsChanged()
        End Sub
        Public Sub AddRange(tools As ToolBase())
            For Each t As ToolBase In tools
                List.Add(t)
                Attach(t)
            Next
            Manager?.ToolsChanged()
        End Sub
        Public Sub Remove(tool As ToolBase)
            List.Remove(tool)
            Manager?.ToolsChanged()
        End Sub
        Friend Sub Attach(t As ToolBase)
            If Manager Is Nothing Then Return
            t.Manager = Manager
            If Toolbar IsNot Nothing Then
                If Manager.Tools.Exists(t.Key) Then t.Root = Manager.Tools(t.Key)
            Else
                For Each tb As UltraToolbar In Manager.Toolbars
                    For Each inst As ToolBase In tb.Tools
                        If String.Equals(inst.Key, t.Key, StringComparison.OrdinalIgnoreCase) AndAlso inst IsNot t Then inst.Root = t
                    Next
                Next
            End If
        End Sub
        Friend Sub AttachAll()
            For Each t As ToolBase In List
                Attach(t)
            Next
        End Sub
    End Class

    Public Class ToolbarSettings
        Public Property AllowCustomize As DefaultableBoolean
        Public Property AllowDockTop As DefaultableBoolean
        Public Property AllowFloating As DefaultableBoolean
        Public Property AllowHiding As DefaultableBoolean
        Public Property CaptionPlacement As TextPlacement
        Public Property Appearance As New Appearance
    End Class

    ''' <summary>One toolbar; its tools are instances of the manager's tools.</summary>
    Public Class UltraToolbar
        Private ReadOnly _tools As New ToolsCollection
        Public Sub New()
            Me.New("")
        End Sub
        Public Sub New(key As String)
            Me.Key = key
            _tools.Toolbar = Me
        End Sub
        Public ReadOnly Property Key As String
        Public Property Text As String
        Public Property DockedColumn As Integer
        Public Property DockedRow As Integer
        Public Property DockedPosition As DockedPosition
        Public ReadOnly Property Settings As New ToolbarSettings
        Public Property Tag As Object
        Private _visible As Boolean = True
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                _tools.Manager?.ToolsChanged()
            End Set
        End Property
        Public ReadOnly Property Tools As ToolsCollection
            Get
                Return _tools
            End Get
        End Property
        ''' <summary>The designer hands the toolbar's own tool instances to this one.</summary>
        Public ReadOnly Property NonInheritedTools As ToolsCollection
            Get
                Return _tools
            End Get
        End Property
        Friend Sub SetManager(m As UltraToolbarsManager)
            _tools.Manager = m
            _tools.AttachAll()
        End Sub
    End Class

    Public Class ToolbarsCollection
        Inherits KeyedItemList(Of UltraToolbar)
        Friend Manager As UltraToolbarsManager
        Public Sub New()
            MyBase.New(Function(x As UltraToolbar) x.Key, False)
        End Sub
        Public Sub AddRange(toolbars As UltraToolbar())
            For Each tb As UltraToolbar In toolbars
                List.Add(tb)
                tb.SetManager(Manager)
            Next
            Manager.ToolsChanged()
        End Sub
        Public Function Add(key As String) As UltraToolbar
            Dim tb As New UltraToolbar(key)
            AddRange(New UltraToolbar() {tb})
            Return tb
        End Function
    End Class

    Public Class ToolClickEventArgs
        Inherits EventArgs
        Public Sub New(tool As ToolBase)
            Me.Tool = tool
        End Sub
        Public ReadOnly Property Tool As ToolBase
    End Class
    Public Class BeforeDisplayCustomizeDialogEventArgs
        Inherits CancelEventArgs
    End Class

    ''' <summary>Keeps the tools and toolbars of a form and raises ToolClick.</summary>
    Public Class UltraToolbarsManager
        Inherits Component
        Implements ISupportInitialize
        Private ReadOnly _tools As New ToolsCollection
        Private ReadOnly _toolbars As New ToolbarsCollection
        Private _initializing As Boolean
        Friend ReadOnly DockAreas As New List(Of UltraToolbarsDockArea)
        Public Event ToolClick As EventHandler(Of ToolClickEventArgs)
        ''' <summary>
        ''' This event is never raised here, since this stub has no customize dialog to show, unlike
        ''' the library.
        ''' </summary>
        Public Event BeforeDisplayCustomizeDialog As EventHandler(Of BeforeDisplayCustomizeDialogEventArgs)
        Public Sub New()
            _tools.Manager = Me
            _toolbars.Manager = Me
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            container?.Add(Me)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            ToolsChanged()
        End Sub
        Public ReadOnly Property Tools As ToolsCollection
            Get
                Return _tools
            End Get
        End Property
        Public ReadOnly Property Toolbars As ToolbarsCollection
            Get
                Return _toolbars
            End Get
        End Property
        Public ReadOnly Property ToolbarSettings As New ToolbarSettings
        Public Property DockWithinContainer As Control
        Public Property DockWithinContainerBaseType As Type
        Public Property DesignerFlags As Integer
        Public Property ImageListSmall As ImageList
        Public Property ImageListLarge As ImageList
        Public Property ImageSizeSmall As Size
        ''' <summary>
        ''' Appearance, DockAreaAppearance, RuntimeCustomizationOptions, ShowQuickCustomizeButton,
        ''' ShowFullMenusDelay and Style are only stored and never read here, so unlike the library
        ''' they change nothing on screen.
        ''' </summary>
        Public Property Appearance As New Appearance
        Public Property DockAreaAppearance As New Appearance
        Public Property RuntimeCustomizationOptions As RuntimeCustomizationOptions
        Public Property ShowQuickCustomizeButton As Boolean
        Public Property ShowFullMenusDelay As Integer
        Public Property Style As ToolbarStyle
        Private _enabled As Boolean = True
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                ToolsChanged()
            End Set
        End Property
        Private _visible As Boolean = True
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                ToolsChanged()
            End Set
        End Property
        Friend Sub ToolsChanged()
            If _initializing Then Return
            For Each a As UltraToolbarsDockArea In DockAreas
                a.Rebuild()
            Next
        End Sub
        Friend Sub OnToolClick(tool As ToolBase)
            tool.OnClick()
            RaiseEvent ToolClick(Me, New ToolClickEventArgs(tool))
        End Sub
        Friend Function ImageOf(tool As ToolBase) As Image
            For Each app As Object In New Object() {tool.InstanceProps.AppearancesSmall.Appearance, tool.SharedProps.AppearancesSmall.Appearance}
                Dim a As Appearance = TryCast(app, Appearance)
                If a Is Nothing OrElse a.Image Is Nothing Then Continue For
                If TypeOf a.Image Is Image Then Return DirectCast(a.Image, Image)
                If ImageListSmall IsNot Nothing Then
                    If TypeOf a.Image Is Integer AndAlso CInt(a.Image) >= 0 AndAlso CInt(a.Image) < ImageListSmall.Images.Count Then Return ImageListSmall.Images(CInt(a.Image))
                    If TypeOf a.Image Is String AndAlso ImageListSmall.Images.ContainsKey(CStr(a.Image)) Then Return ImageListSmall.Images(CStr(a.Image))
                End If
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The strip of a form's side where toolbars dock: shows each toolbar docked there as a ToolStrip.</summary>
    Public Class UltraToolbarsDockArea
        Inherits Panel
        Private _manager As UltraToolbarsManager
        Private _position As DockedPosition
        Public Sub New()
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
        End Sub
        Public Property DockedPosition As DockedPosition
            Get
                Return _position
            End Get
            Set(value As DockedPosition)
                _position = value
                Select Case value
                    Case DockedPosition.Top : Dock = DockStyle.Top
                    Case DockedPosition.Bottom : Dock = DockStyle.Bottom
                    Case DockedPosition.Left : Dock = DockStyle.Left
                    Case DockedPosition.Right : Dock = DockStyle.Right
                End Select
                Rebuild()
            End Set
        End Property
        Public Property ToolbarsManager As UltraToolbarsManager
            Get
                Return _manager
            End Get
            Set(value As UltraToolbarsManager)
                _manager?.DockAreas.Remove(Me)
                _manager = value
                If value IsNot Nothing Then value.DockAreas.Add(Me)
                Rebuild()
            End Set
        End Property
        Friend Sub Rebuild()
            SuspendLayout()
            For Each c As Control In Controls.Cast(Of Control).ToArray()
                c.Dispose()
            Next
            Controls.Clear()
            If _manager IsNot Nothing AndAlso _manager.Visible Then
                Dim bars As List(Of UltraToolbar) = _manager.Toolbars.Cast(Of UltraToolbar).Where(Function(t) t.DockedPosition = _position AndAlso t.Visible).OrderByDescending(Function(t) t.DockedRow).ThenByDescending(Function(t) t.DockedColumn).ToList()
                For Each bar As UltraToolbar In bars
                    Dim strip As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Enabled = _manager.Enabled, .ImageList = _manager.ImageListSmall}
                    If _position = DockedPosition.Left OrElse _position = DockedPosition.Right Then
                        strip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
                        strip.Dock = DockStyle.Left
                    Else
                        strip.Dock = DockStyle.Top
                    End If
                    For Each tool As ToolBase In bar.Tools
                        Dim t As ToolBase = tool
                        Dim item As ToolStripItem = t.CreateItem()
                        item.Text = t.InstanceProps.Caption
                        item.ToolTipText = t.SharedProps.ToolTipText
                        item.Enabled = t.SharedProps.Enabled
                        item.Visible = t.InstanceProps.Visible <> DefaultableBoolean.False AndAlso t.SharedProps.Visible
                        item.Tag = t
                        Dim img As Image = _manager.ImageOf(t)
                        If img IsNot Nothing Then item.Image = img
                        Dim style As ToolDisplayStyle = If(t.InstanceProps.DisplayStyle <> ToolDisplayStyle.Default, t.InstanceProps.DisplayStyle, t.SharedProps.DisplayStyle)
                        If img IsNot Nothing AndAlso style = ToolDisplayStyle.ImageOnlyOnToolbars Then item.DisplayStyle = ToolStripItemDisplayStyle.Image
                        If img IsNot Nothing AndAlso style = ToolDisplayStyle.ImageAndText Then item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText : item.TextImageRelation = TextImageRelation.ImageAboveText
                        Dim sb As ToolStripButton = TryCast(item, ToolStripButton)
                        If sb IsNot Nothing AndAlso TypeOf t Is StateButtonTool Then sb.Checked = DirectCast(t, StateButtonTool).Checked
                        If Not TypeOf item Is ToolStripTextBox Then AddHandler item.Click, Sub(s, e) _manager.OnToolClick(t)
                        strip.Items.Add(item)
                    Next
                    Controls.Add(strip)
                Next
            End If
            ResumeLayout()
        End Sub
    End Class
End Namespace
