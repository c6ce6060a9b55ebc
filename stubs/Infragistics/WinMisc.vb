' Stands in for Infragistics.Win.Misc, UltraWinEditors, UltraWinStatusBar and UltraWinProgressBar (Infragistics
' NetAdvantage WinForms, not to be had here): group boxes, buttons, labels, editors, the status bar and the progress
' bar IMMS uses, each built on the Windows Forms control that does the same work.
Imports System.ComponentModel
Imports Infragistics.Win

Namespace Infragistics.Win.Misc
    Public Enum GroupBoxViewStyle
        [Default] = 0
        Office2000 = 1
        Office2003 = 2
        Office2007 = 3
        XP = 4
    End Enum
    Public Enum GroupBoxBorderStyle
        [Default] = 0
        None = 1
        Rectangle = 2
        RectangleSolid = 3
    End Enum
    Public Enum GroupBoxHeaderPosition
        [Default] = 0
        TopInsideBorder = 1
        TopOnBorder = 2
        TopCenter = 3
    End Enum
    Public Enum GroupBoxExpansionIndicator
        [Default] = 0
        None = 1
        Near = 2
        Far = 3
    End Enum

    Public Class ContentPadding
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
    End Class

    ''' <summary>Group box with a header text: a Windows Forms GroupBox.</summary>
    Public Class UltraGroupBox
        Inherits GroupBox
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        ''' <summary>
        ''' Appearance and ContentAreaAppearance are read only here, once, when the control is
        ''' created, so changing them later has no effect on the box, whereas Infragistics redraws
        ''' when an appearance changes.
        ''' </summary>
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Appearance.ApplyTo(Me)
            ContentAreaAppearance.ApplyTo(Me)
        End Sub
        ''' <summary>Paints the back colour, as a gradient where the appearance asks for one.</summary>
        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            Dim a As Appearance = If(ContentAreaAppearance.BackColor.IsEmpty, Appearance, ContentAreaAppearance)
            If a.BackColor.IsEmpty OrElse a.BackColor2.IsEmpty OrElse a.BackGradientStyle = GradientStyle.Default OrElse a.BackGradientStyle = GradientStyle.None OrElse Width <= 0 OrElse Height <= 0 Then
                MyBase.OnPaintBackground(e)
                Return
            End If
            Dim mode As Drawing2D.LinearGradientMode = If(a.BackGradientStyle = GradientStyle.Horizontal, Drawing2D.LinearGradientMode.Horizontal, Drawing2D.LinearGradientMode.Vertical)
            Using b As New Drawing2D.LinearGradientBrush(ClientRectangle, a.BackColor, a.BackColor2, mode)
                e.Graphics.FillRectangle(b, ClientRectangle)
            End Using
        End Sub
        ''' <summary>Without a header text there is no header: the content area starts at the top, 3 pixels in at the sides.</summary>
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                If Text <> "" Then Return MyBase.DisplayRectangle
                Return New Rectangle(3, 0, Math.Max(0, Width - 6), Math.Max(0, Height - 3))
            End Get
        End Property
        Public Property Appearance As New Appearance
        Public Property ContentAreaAppearance As New Appearance
        Public Property HeaderAppearance As New Appearance
        ''' <summary>
        ''' ViewStyle, BorderStyle, HeaderPosition, HeaderAppearance and ContentPadding are only
        ''' stored in this stub and never change how the box is drawn, while the Infragistics group
        ''' box draws its header, border and padding from them.
        ''' </summary>
        Public Property ViewStyle As GroupBoxViewStyle
        Public Property BorderStyle As GroupBoxBorderStyle
        Public Property HeaderPosition As GroupBoxHeaderPosition
        Public ReadOnly Property ContentPadding As New ContentPadding
    End Class

    ''' <summary>The client panel of an expandable group box.</summary>
    Public Class UltraExpandableGroupBoxPanel
        Inherits Panel
    End Class

    ''' <summary>Group box that folds down to its header when its header is clicked.</summary>
    Public Class UltraExpandableGroupBox
        Inherits UltraGroupBox
        Private _expanded As Boolean = True
        Private _expandedSize As Size
        Public Event ExpandedStateChanged As EventHandler
        ''' <summary>
        ''' ExpansionIndicator and UseHotTracking are only stored: no expansion indicator is drawn
        ''' and the header does not hot-track, unlike the Infragistics expandable group box.
        ''' </summary>
        Public Property ExpansionIndicator As GroupBoxExpansionIndicator
        Public Property UseHotTracking As DefaultableBoolean
        Public Property ExpandedSize As Size
            Get
                Return If(_expandedSize.IsEmpty, Size, _expandedSize)
            End Get
            Set(value As Size)
                _expandedSize = value
                If _expanded Then Size = value
            End Set
        End Property
        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If value = _expanded Then Return
                If _expanded Then _expandedSize = Size
                _expanded = value
                Size = If(value, _expandedSize, New Size(Width, Font.Height + 8))
                For Each c As Control In Controls
                    c.Visible = value
                Next
                RaiseEvent ExpandedStateChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Y <= Font.Height + 4 Then Expanded = Not Expanded
        End Sub
        ' Mono moves no hidden control when its parent resizes, and the parent's next ResumeLayout takes that stale
        ' place for its anchor: a box anchored to the right edge alone is put back at its distance from it when shown.
        Private _right As Integer?
        Protected Overrides Sub SetVisibleCore(value As Boolean)
            If Parent IsNot Nothing AndAlso (Anchor And (AnchorStyles.Left Or AnchorStyles.Right)) = AnchorStyles.Right Then
                If value AndAlso _right.HasValue Then Left = Parent.DisplayRectangle.Right - _right.Value - Width
                If Not value AndAlso Visible Then _right = Parent.DisplayRectangle.Right - Right
            End If
            MyBase.SetVisibleCore(value)
        End Sub
    End Class

    ''' <summary>Button with an appearance: a Windows Forms Button.</summary>
    Public Class UltraButton
        Inherits Button
        Public Property Appearance As New Appearance
        ''' <summary>
        ''' Only Appearance.Image is taken over, either as an image or as an ImageList index; the
        ''' appearance's colours and other settings are ignored here, whereas Infragistics draws the
        ''' button with them.
        ''' </summary>
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If TypeOf Appearance.Image Is Image Then Image = DirectCast(Appearance.Image, Image)
            If TypeOf Appearance.Image Is Integer AndAlso ImageList IsNot Nothing Then ImageIndex = CInt(Appearance.Image)
        End Sub
    End Class

    ''' <summary>Label with an appearance: a Windows Forms Label.</summary>
    Public Class UltraLabel
        Inherits Label
        Public Property Appearance As New Appearance
        ''' <summary>
        ''' BorderStyleOuter is only stored and no border is drawn from it, unlike the Infragistics
        ''' label.
        ''' </summary>
        Public Property BorderStyleOuter As UIElementBorderStyle
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Appearance.ApplyTo(Me)
        End Sub
    End Class

    ''' <summary>Shows a control in a drop-down window (IMMS only creates one).</summary>
    Public Class UltraPopupControlContainer
        Inherits Component
        ''' <summary>
        ''' The component is only added to the container: this stub has no control to show and never
        ''' drops anything down, unlike the Infragistics popup container.
        ''' </summary>
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinEditors
    ''' <summary>Combo editor: a Windows Forms ComboBox whose items are ValueListItems.</summary>
    Public Class UltraComboEditor
        Inherits ComboBox
        Implements ISupportInitialize
        Private ReadOnly _items As ComboItems
        Public Sub New()
            _items = New ComboItems(Me)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Property Appearance As New Appearance
        Public Property DisplayStyle As EmbeddableElementDisplayStyle
        Public Overloads Property DropDownStyle As DropDownStyle
            Get
                Return If(MyBase.DropDownStyle = ComboBoxStyle.DropDownList, DropDownStyle.DropDownList, DropDownStyle.DropDown)
            End Get
            Set(value As DropDownStyle)
                MyBase.DropDownStyle = If(value = DropDownStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property
        ''' <summary>The items; with a DataSource, one item for each list object.</summary>
        Public Overloads ReadOnly Property Items As ComboItems
            Get
                Return _items
            End Get
        End Property
        Private _dataSource As Object
        Public Overloads Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                _items.Clear()
                If value Is Nothing Then Return
                Dim list As IList = TryCast(BindingHelper.GetList(value, Nothing), IList)
                If list Is Nothing Then Return
                Dim props As PropertyDescriptorCollection = BindingHelper.ItemProperties(list)
                Dim vp As PropertyDescriptor = If(String.IsNullOrEmpty(ValueMember), Nothing, props.Find(ValueMember, True))
                Dim dp As PropertyDescriptor = If(String.IsNullOrEmpty(DisplayMember), Nothing, props.Find(DisplayMember, True))
                For Each o As Object In list
                    Dim it As New ValueListItem(If(vp Is Nothing, o, vp.GetValue(o)), If(dp Is Nothing, o?.ToString(), CStr(dp.GetValue(o) & "")))
                    it.ListObject = o
                    _items.Add(it)
                Next
            End Set
        End Property
        Public Property Value As Object
            Get
                Dim it As ValueListItem = TryCast(SelectedItem, ValueListItem)
                Return If(it Is Nothing, If(MyBase.DropDownStyle = ComboBoxStyle.DropDownList, Nothing, CObj(Text)), it.DataValue)
            End Get
            Set(value As Object)
                For Each it As ValueListItem In _items
                    If Object.Equals(it.DataValue, value) Then SelectedItem = it : Return
                Next
                SelectedIndex = -1
                If MyBase.DropDownStyle <> ComboBoxStyle.DropDownList Then Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property
        Public Event ValueChanged As EventHandler
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub
        ''' <summary>Clears the value shown (not the items).</summary>
        Public Sub Clear()
            SelectedIndex = -1
            Text = ""
        End Sub

        Public Class ComboItems
            Inherits ValueListItemsCollection
            Private ReadOnly _owner As UltraComboEditor
            Friend Sub New(owner As UltraComboEditor)
                _owner = owner
            End Sub
            Public Overrides Function Add(dataValue As Object) As ValueListItem
                Dim it As ValueListItem = TryCast(dataValue, ValueListItem)
                If it Is Nothing Then it = New ValueListItem(dataValue)
                Add(it)
                Return it
            End Function
            Protected Overrides Sub InsertItem(index As Integer, item As ValueListItem)
                MyBase.InsertItem(index, item)
                DirectCast(_owner, ComboBox).Items.Insert(index, item)
            End Sub
            Protected Overrides Sub RemoveItem(index As Integer)
                MyBase.RemoveItem(index)
                DirectCast(_owner, ComboBox).Items.RemoveAt(index)
            End Sub
            Protected Overrides Sub ClearItems()
                MyBase.ClearItems()
                DirectCast(_owner, ComboBox).Items.Clear()
            End Sub
            Protected Overrides Sub SetItem(index As Integer, item As ValueListItem)
                MyBase.SetItem(index, item)
                DirectCast(_owner, ComboBox).Items(index) = item
            End Sub
        End Class
    End Class

    ''' <summary>Text editor: a Windows Forms TextBox.</summary>
    Public Class UltraTextEditor
        Inherits TextBox
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Property Appearance As New Appearance
        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property
    End Class

    ''' <summary>Date editor: a Windows Forms DateTimePicker.</summary>
    Public Class UltraDateTimeEditor
        Inherits DateTimePicker
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Property Appearance As New Appearance
        Public Property DateTime As Date
            Get
                Return Value
            End Get
            Set(v As Date)
                Value = v
            End Set
        End Property
    End Class

    ''' <summary>A set of option buttons, one for each item; the checked one gives CheckedIndex and CheckedItem.</summary>
    Public Class UltraOptionSet
        Inherits FlowLayoutPanel
        Implements ISupportInitialize
        Private ReadOnly _items As OptionItems
        Private _checked As Integer = -1
        Public Event ValueChanged As EventHandler
        Public Sub New()
            _items = New OptionItems(Me)
            FlowDirection = FlowDirection.TopDown
            WrapContents = False
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Overloads Property BorderStyle As UIElementBorderStyle
        Public Property ItemSpacingVertical As Integer
        Public Property Appearance As New Appearance
        Public ReadOnly Property Items As OptionItems
            Get
                Return _items
            End Get
        End Property
        Public Property CheckedIndex As Integer
            Get
                Return _checked
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < Controls.Count Then
                    DirectCast(Controls(value), RadioButton).Checked = True
                Else
                    For Each rb As RadioButton In Controls
                        rb.Checked = False
                    Next
                    SetChecked(-1)
                End If
            End Set
        End Property
        Public Property CheckedItem As ValueListItem
            Get
                Return If(_checked >= 0 AndAlso _checked < _items.Count, _items(_checked), Nothing)
            End Get
            Set(value As ValueListItem)
                CheckedIndex = _items.IndexOf(value)
            End Set
        End Property
        Public Property Value As Object
            Get
                Return CheckedItem?.DataValue
            End Get
            Set(v As Object)
                For i As Integer = 0 To _items.Count - 1
                    If Object.Equals(_items(i).DataValue, v) Then CheckedIndex = i : Return
                Next
                CheckedIndex = -1
            End Set
        End Property
        Private Sub SetChecked(i As Integer)
            If i = _checked Then Return
            _checked = i
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub
        Friend Sub Rebuild()
            Controls.Clear()
            For i As Integer = 0 To _items.Count - 1
                Dim idx As Integer = i
                Dim rb As New RadioButton With {.Text = _items(i).DisplayText, .AutoSize = True, .Margin = New Padding(3, 0, 3, ItemSpacingVertical)}
                AddHandler rb.CheckedChanged, Sub(s, e) If rb.Checked Then SetChecked(idx)
                Controls.Add(rb)
            Next
        End Sub
        Public Class OptionItems
            Inherits ValueListItemsCollection
            Private ReadOnly _owner As UltraOptionSet
            Friend Sub New(owner As UltraOptionSet)
                _owner = owner
            End Sub
            Public Overrides Sub AddRange(items As ValueListItem())
                For Each it As ValueListItem In items
                    MyBase.InsertItem(Count, it)
                Next
                _owner.Rebuild()
            End Sub
            Protected Overrides Sub InsertItem(index As Integer, item As ValueListItem)
                MyBase.InsertItem(index, item)
                _owner.Rebuild()
            End Sub
            Protected Overrides Sub ClearItems()
                MyBase.ClearItems()
                _owner.Rebuild()
            End Sub
            Protected Overrides Sub RemoveItem(index As Integer)
                MyBase.RemoveItem(index)
                _owner.Rebuild()
            End Sub
        End Class
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinProgressBar
    ''' <summary>Progress bar: a Windows Forms ProgressBar.</summary>
    Public Class UltraProgressBar
        Inherits ProgressBar
        Public Property Appearance As New Appearance
        ''' <summary>
        ''' The text is only stored and never drawn on the bar, whereas the Infragistics progress
        ''' bar shows its text over the progress.
        ''' </summary>
        Public Overrides Property Text As String
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinStatusBar
    Public Enum PanelStyle
        Text = 0
        AutoStatusText = 1
        Button = 2
        StateButton = 3
        [Date] = 4
        Time = 5
        ControlContainer = 6
        Progress = 7
    End Enum
    Public Enum PanelSizingMode
        [Default] = 0
        Fixed = 1
        Adjustable = 2
        Automatic = 3
        Spring = 4
    End Enum

    ''' <summary>One panel of the status bar: text, a button, the date or time, or a hosted control.</summary>
    Public Class UltraStatusPanel
        Friend Bar As UltraStatusBar
        Friend Item As ToolStripItem
        Public Sub New()
        End Sub
        Public Property Key As String
        Public Property Tag As Object
        Public Property Style As PanelStyle
        Public Property SizingMode As PanelSizingMode
        Public Property Padding As Size
        Public Property Control As Control
        Public Property DateTimeFormat As String
        Public ReadOnly Property Appearance As New Appearance
        Private _text As String = ""
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Sync()
            End Set
        End Property
        Private _tip As String
        Public Property ToolTipText As String
            Get
                Return _tip
            End Get
            Set(value As String)
                _tip = value
                Sync()
            End Set
        End Property
        Private _enabled As Boolean = True
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                Sync()
            End Set
        End Property
        Private _visible As Boolean = True
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Sync()
            End Set
        End Property
        Private _width As Integer = 100
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                Sync()
            End Set
        End Property

        Friend Function CreateItem() As ToolStripItem
            Select Case Style
                Case PanelStyle.ControlContainer
                    If Control IsNot Nothing Then Item = New ToolStripControlHost(Control) Else Item = New ToolStripStatusLabel()
                Case PanelStyle.Button, PanelStyle.StateButton
                    Dim b As New ToolStripButton()
                    AddHandler b.Click, Sub(s, e) Bar?.OnPanelButtonClick(Me)
                    Item = b
                Case Else
                    Dim l As New ToolStripStatusLabel()
                    AddHandler l.Click, Sub(s, e) Bar?.OnPanelClick(Me)
                    Item = l
            End Select
            Sync()
            Return Item
        End Function

        Friend Sub Sync()
            If Item Is Nothing Then Return
            Select Case Style
                Case PanelStyle.Date : Item.Text = Date.Now.ToString(If(DateTimeFormat, "d"))
                Case PanelStyle.Time : Item.Text = Date.Now.ToString(If(DateTimeFormat, "t"))
                Case PanelStyle.ControlContainer
                Case Else : Item.Text = _text
            End Select
            Item.ToolTipText = _tip
            Item.Enabled = _enabled
            Item.Visible = _visible
            If TypeOf Appearance.Image Is Image Then Item.Image = DirectCast(Appearance.Image, Image)
            If Not Appearance.ForeColor.IsEmpty Then Item.ForeColor = Appearance.ForeColor
            Item.Padding = New Padding(Padding.Width, Padding.Height, Padding.Width, Padding.Height)
            Dim lbl As ToolStripStatusLabel = TryCast(Item, ToolStripStatusLabel)
            If lbl IsNot Nothing Then lbl.Spring = SizingMode = PanelSizingMode.Spring
            If SizingMode = PanelSizingMode.Automatic OrElse SizingMode = PanelSizingMode.Spring Then
                Item.AutoSize = True
            Else
                Item.AutoSize = False
                Item.Width = _width
            End If
        End Sub
    End Class

    Public Class StatusPanelsCollection
        Inherits KeyedItemList(Of UltraStatusPanel)
        Private ReadOnly _bar As UltraStatusBar
        Friend Sub New(bar As UltraStatusBar)
            MyBase.New(Function(p As UltraStatusPanel, key As String) p.Key = key, False)
            _bar = bar
        End Sub
        Public Function Add(panel As UltraStatusPanel) As UltraStatusPanel
            panel.Bar = _bar
            List.Add(panel)
            _bar.Items.Add(panel.CreateItem())
            Return panel
        End Function
        Public Function Add(key As String) As UltraStatusPanel
            Return Add(New UltraStatusPanel With {.Key = key})
        End Function
        Public Sub AddRange(panels As UltraStatusPanel())
            For Each p As UltraStatusPanel In panels
                Add(p)
            Next
        End Sub
        Public Sub Clear()
            List.Clear()
            _bar.Items.Clear()
        End Sub
    End Class

    Public Class PanelEventArgs
        Inherits EventArgs
        Public Sub New(panel As UltraStatusPanel)
            Me.Panel = panel
        End Sub
        Public ReadOnly Property Panel As UltraStatusPanel
    End Class
    Public Class PanelClickEventArgs
        Inherits PanelEventArgs
        Public Sub New(panel As UltraStatusPanel)
            MyBase.New(panel)
        End Sub
    End Class

    ''' <summary>Status bar: a Windows Forms StatusStrip with one item for each panel; the date and time panels tick.</summary>
    Public Class UltraStatusBar
        Inherits StatusStrip
        Implements ISupportInitialize
        Private ReadOnly _panels As StatusPanelsCollection
        Private WithEvents _clock As New Timer With {.Interval = 1000}
        Public Event ButtonClick As EventHandler(Of PanelClickEventArgs)
        Public Event PanelClick As EventHandler(Of PanelEventArgs)
        Public Sub New()
            _panels = New StatusPanelsCollection(Me)
            _clock.Start()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public ReadOnly Property Panels As StatusPanelsCollection
            Get
                Return _panels
            End Get
        End Property
        Public Property Appearance As New Appearance
        Public Property ViewStyle As Integer
        Public Property ImageList As ImageList
        ''' <summary>A button panel is a panel too: its click raises ButtonClick, then PanelClick.</summary>
        Friend Sub OnPanelButtonClick(p As UltraStatusPanel)
            RaiseEvent ButtonClick(Me, New PanelClickEventArgs(p))
            RaiseEvent PanelClick(Me, New PanelEventArgs(p))
        End Sub
        Friend Sub OnPanelClick(p As UltraStatusPanel)
            RaiseEvent PanelClick(Me, New PanelEventArgs(p))
        End Sub
        Private Sub _clock_Tick(sender As Object, e As EventArgs) Handles _clock.Tick
            For Each p As UltraStatusPanel In _panels
                If p.Style = PanelStyle.Date OrElse p.Style = PanelStyle.Time Then p.Sync()
            Next
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _clock.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
