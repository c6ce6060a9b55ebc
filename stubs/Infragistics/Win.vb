' Stands in for Infragistics.Win, Infragistics.Shared and Infragistics.Win.Printing (Infragistics NetAdvantage
' WinForms, not to be had here): the shared appearance, element, draw-filter and value-list types IMMS uses,
' kept as plain values or built on Windows Forms, and the item lists the controls' collections rest on.
Imports System.ComponentModel

Namespace Infragistics.Win
    ''' <summary>
    ''' The shared Infragistics.Win types are kept here as plain values. Appearances reach a control
    ''' or a grid cell style only through ApplyTo, element trees are built by passing a parent to
    ''' each new UIElement, and keyed lists search a plain list in order.
    ''' </summary>
    Public Enum DefaultableBoolean
        [Default] = 0
        [True] = 1
        [False] = 2
    End Enum
    Public Enum Alpha
        [Default] = 0
        Opaque = 1
        Transparent = 2
        UseAlphaLevel = 3
    End Enum
    <Flags()> Public Enum DrawPhase
        None = 0
        BeforeDrawElement = 1
        BeforeDrawBackColor = 2
        BeforeDrawImageBackground = 4
        BeforeDrawBorders = 8
        BeforeDrawForeground = 16
        BeforeDrawImage = 32
        BeforeDrawChildElements = 64
        AfterDrawElement = 128
    End Enum
    Public Enum DropDownStyle
        [Default] = 0
        DropDown = 1
        DropDownList = 2
    End Enum
    Public Enum EmbeddableElementDisplayStyle
        [Default] = 0
        Standard = 1
        Office2007 = 2
    End Enum
    Public Enum GradientAlignment
        [Default] = 0
        Element = 1
        Client = 2
        Form = 3
        Container = 4
    End Enum
    Public Enum GradientStyle
        [Default] = 0
        None = 1
        Vertical = 2
        Horizontal = 3
        BackwardDiagonal = 4
        ForwardDiagonal = 5
        Elliptical = 6
        Rectangular = 7
        Circular = 8
        VerticalBump = 9
        HorizontalBump = 10
    End Enum
    Public Enum HAlign
        [Default] = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum
    Public Enum VAlign
        [Default] = 0
        Top = 1
        Middle = 2
        Bottom = 3
    End Enum
    Public Enum HeaderStyle
        [Default] = 0
        Standard = 1
        WindowsXPCommand = 2
        XPThemed = 3
    End Enum
    Public Enum TextPlacement
        [Default] = 0
        LeftOfImage = 1
        RightOfImage = 2
        BelowImage = 3
    End Enum
    Public Enum TextTrimming
        [Default] = 0
        None = 1
        Character = 2
        EllipsisCharacter = 3
    End Enum
    Public Enum UIElementBorderStyle
        [Default] = 0
        None = 1
        Solid = 2
        Dotted = 3
        Dashed = 4
        Inset = 5
        Raised = 6
        Rounded1 = 7
    End Enum
    Public Enum BackHatchStyle
        [Default] = 0
        None = 1
    End Enum

    ''' <summary>Font part of an Appearance.</summary>
    Public Class FontData
        Public Property Bold As DefaultableBoolean
        Public Property Italic As DefaultableBoolean
        Public Property Name As String
        Public Property SizeInPoints As Single
        Public Property BoldAsString As String
            Get
                Return Bold.ToString()
            End Get
            Set(value As String)
                Bold = CType([Enum].Parse(GetType(DefaultableBoolean), value, True), DefaultableBoolean)
            End Set
        End Property
        Public Property ItalicAsString As String
            Get
                Return Italic.ToString()
            End Get
            Set(value As String)
                Italic = CType([Enum].Parse(GetType(DefaultableBoolean), value, True), DefaultableBoolean)
            End Set
        End Property
        ''' <summary>The font these settings give on top of a base font.</summary>
        Public Function ApplyTo(baseFont As Font) As Font
            If baseFont Is Nothing Then baseFont = Control.DefaultFont
            Dim style As FontStyle = baseFont.Style
            If Bold = DefaultableBoolean.True Then style = style Or FontStyle.Bold
            If Bold = DefaultableBoolean.False Then style = style And Not FontStyle.Bold
            If Italic = DefaultableBoolean.True Then style = style Or FontStyle.Italic
            Dim size As Single = If(SizeInPoints > 0, SizeInPoints, baseFont.SizeInPoints)
            Return New Font(If(String.IsNullOrEmpty(Name), baseFont.FontFamily.Name, Name), size, style)
        End Function
    End Class

    ''' <summary>Colours, font and alignment of a control or an element.</summary>
    Public Class Appearance
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(key As String)
            Me.Key = key
        End Sub
        Public Property Key As String
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        ''' <summary>
        ''' Gradient, hatch, border, alpha, image and cursor settings are only stored, because
        ''' neither ApplyTo overload reads them, whereas Infragistics paints them.
        ''' </summary>
        Public Property BackGradientStyle As GradientStyle
        Public Property BackGradientAlignment As GradientAlignment
        Public Property BackHatchStyle As BackHatchStyle
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderColor2 As Color = Color.Empty
        Public Property BorderAlpha As Alpha
        Public Property AlphaLevel As Short
        Public Property ThemedElementAlpha As Alpha
        Public Property ForeColor As Color = Color.Empty
        Public ReadOnly Property FontData As New FontData
        Public Property Image As Object
        Public Property ImageHAlign As HAlign
        Public Property ImageVAlign As VAlign
        Public Property ImageBackground As Image
        Public Property TextHAlign As HAlign
        Public Property TextVAlign As VAlign
        Public Property TextTrimming As TextTrimming
        Public Property Cursor As Cursor
        Public Property ForceApplyResources As String
        Public Property TextHAlignAsString As String
            Get
                Return TextHAlign.ToString()
            End Get
            Set(value As String)
                TextHAlign = CType([Enum].Parse(GetType(HAlign), value, True), HAlign)
            End Set
        End Property
        ''' <summary>
        ''' Clears only BackColor, BackColor2, ForeColor, BorderColor and Image, so BorderColor2,
        ''' the font settings, the alignments and the rest keep their values. Infragistics'
        ''' Appearance.Reset restores every property to its default.
        ''' </summary>
        Public Sub Reset()
            BackColor = Color.Empty : BackColor2 = Color.Empty : ForeColor = Color.Empty : BorderColor = Color.Empty
            Image = Nothing
        End Sub
        ''' <summary>Gives a Windows Forms control the colours and font set here.</summary>
        Public Sub ApplyTo(ctl As Control)
            If ctl Is Nothing Then Return
            If Not BackColor.IsEmpty Then ctl.BackColor = BackColor
            If Not ForeColor.IsEmpty Then ctl.ForeColor = ForeColor
            If FontData.Bold <> DefaultableBoolean.Default OrElse FontData.Italic <> DefaultableBoolean.Default OrElse Not String.IsNullOrEmpty(FontData.Name) OrElse FontData.SizeInPoints > 0 Then
                ctl.Font = FontData.ApplyTo(ctl.Font)
            End If
        End Sub
        ''' <summary>Gives a grid cell style the colours and font set here.</summary>
        Public Sub ApplyTo(style As DataGridViewCellStyle, baseFont As Font)
            If Not BackColor.IsEmpty Then style.BackColor = BackColor
            If Not ForeColor.IsEmpty Then style.ForeColor = ForeColor
            If FontData.Bold <> DefaultableBoolean.Default OrElse FontData.Italic <> DefaultableBoolean.Default Then style.Font = FontData.ApplyTo(baseFont)
            Select Case TextHAlign
                Case HAlign.Left : style.Alignment = DataGridViewContentAlignment.MiddleLeft
                Case HAlign.Center : style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Case HAlign.Right : style.Alignment = DataGridViewContentAlignment.MiddleRight
            End Select
        End Sub
    End Class

    ''' <summary>The resolved appearance handed to a draw filter.</summary>
    Public Structure AppearanceData
        Public BackColor As Color
        Public ForeColor As Color
        Public BorderColor As Color
        Public FontData As FontData
    End Structure

    ''' <summary>One drawn part of a control.</summary>
    Public Class UIElement
        Private ReadOnly _children As New List(Of UIElement)
        Public Sub New()
        End Sub
        Public Sub New(parent As UIElement, rect As Rectangle, Optional context As Object = Nothing)
            Me.Parent = parent
            Me.Rect = rect
            _context = context
            If parent IsNot Nothing Then parent._children.Add(Me)
        End Sub
        Private _context As Object
        Public Property Parent As UIElement
        Public Property Rect As Rectangle
        Public Overridable ReadOnly Property RectInsideBorders As Rectangle
            Get
                Return Rect
            End Get
        End Property
        Public ReadOnly Property ChildElements As List(Of UIElement)
            Get
                Return _children
            End Get
        End Property
        Public Overridable ReadOnly Property SelectableItem As Object
            Get
                Return _context
            End Get
        End Property
        Public Function GetContext(type As Type, Optional checkParentElementContexts As Boolean = False) As Object
            Dim el As UIElement = Me
            While el IsNot Nothing
                If el._context IsNot Nothing AndAlso (type Is Nothing OrElse type.IsInstanceOfType(el._context)) Then Return el._context
                If Not checkParentElementContexts Then Exit While
                el = el.Parent
            End While
            Return Nothing
        End Function
        Public Function GetContext() As Object
            Return _context
        End Function
        Public Function GetAncestor(type As Type) As UIElement
            Dim el As UIElement = Parent
            While el IsNot Nothing
                If type.IsInstanceOfType(el) Then Return el
                el = el.Parent
            End While
            Return Nothing
        End Function
        Public Function GetDescendant(type As Type) As UIElement
            For Each c As UIElement In _children
                If type.IsInstanceOfType(c) Then Return c
                Dim d As UIElement = c.GetDescendant(type)
                If d IsNot Nothing Then Return d
            Next
            Return Nothing
        End Function
        Public Function GetDescendant(type As Type, context As Object) As UIElement
            For Each c As UIElement In _children
                If type.IsInstanceOfType(c) AndAlso Object.Equals(c._context, context) Then Return c
                Dim d As UIElement = c.GetDescendant(type, context)
                If d IsNot Nothing Then Return d
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>What a draw filter gets to draw an element itself.</summary>
    Public Structure UIElementDrawParams
        Public Element As UIElement
        Public Graphics As Graphics
        Public AppearanceData As AppearanceData
        Public Font As Font
        ''' <summary>
        ''' Stretches the image over rect and ignores preserveAspectRatio and imageAttributes, which
        ''' the Infragistics draw parameters honour; nothing is drawn when Graphics is not set.
        ''' </summary>
        Public Sub DrawImage(image As Image, rect As Rectangle, preserveAspectRatio As Boolean, Optional imageAttributes As Object = Nothing)
            If image IsNot Nothing AndAlso Graphics IsNot Nothing Then Graphics.DrawImage(image, rect)
        End Sub
    End Structure

    ''' <summary>Lets code draw elements of a control itself.</summary>
    Public Interface IUIElementDrawFilter
        Function GetPhasesToFilter(ByRef drawParams As UIElementDrawParams) As DrawPhase
        Function DrawElement(drawPhase As DrawPhase, ByRef drawParams As UIElementDrawParams) As Boolean
    End Interface

    ''' <summary>One entry of a value list: a stored value and the text shown for it.</summary>
    Public Class ValueListItem
        Public Sub New()
        End Sub
        Public Sub New(dataValue As Object)
            Me.DataValue = dataValue
        End Sub
        Public Sub New(dataValue As Object, displayText As String)
            Me.DataValue = dataValue
            Me.DisplayText = displayText
        End Sub
        Public Property DataValue As Object
        Private _text As String
        Public Property DisplayText As String
            Get
                Return If(_text, If(DataValue Is Nothing, "", DataValue.ToString()))
            End Get
            Set(value As String)
                _text = value
            End Set
        End Property
        Public Property ListObject As Object
        Public Property Tag As Object
        Public ReadOnly Property Appearance As New Appearance
        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    Public Class ValueListItemsCollection
        Inherits System.Collections.ObjectModel.Collection(Of ValueListItem)
        Public Overloads Function Add(dataValue As Object, displayText As String) As ValueListItem
            Dim it As New ValueListItem(dataValue, displayText)
            Add(it)
            Return it
        End Function
        Public Overridable Overloads Function Add(dataValue As Object) As ValueListItem
            Dim it As New ValueListItem(dataValue)
            Add(it)
            Return it
        End Function
        Public Overridable Sub AddRange(items As ValueListItem())
            For Each it As ValueListItem In items
                Add(it)
            Next
        End Sub
    End Class

    ''' <summary>A list of values with display texts (drop-downs of grid columns and combo editors).</summary>
    Public Class ValueList
        Public Sub New()
        End Sub
        Public Sub New(key As String)
            Me.Key = key
        End Sub
        Public Property Key As String
        Public ReadOnly Property ValueListItems As New ValueListItemsCollection
    End Class

    ''' <summary>Check-box editor of a column.</summary>
    Public Class CheckEditor
        Public Property CheckAlign As ContentAlignment
        Public Property Text As String
    End Class
End Namespace

Namespace Infragistics.Shared
    ''' <summary>Base of the keyed objects.</summary>
    Public Class KeyedSubObjectBase
        Public Property Key As String
        Public Property Tag As Object
    End Class
End Namespace

Namespace Infragistics.Win.Printing
    ''' <summary>Print preview dialog: a Windows Forms PrintPreviewDialog.</summary>
    Public Class UltraPrintPreviewDialog
        Inherits PrintPreviewDialog
        Public Sub New()
        End Sub
        Public Sub New(container As System.ComponentModel.IContainer)
            container?.Add(Me)
        End Sub
        ''' <summary>
        ''' Style is only stored; it does not change how this PrintPreviewDialog looks, whereas the
        ''' Infragistics dialog is styled by it.
        ''' </summary>
        Public Property Style As Infragistics.Win.UltraWinToolbars.ToolbarStyle
    End Class
End Namespace

Namespace Infragistics.Win
    ''' <summary>The list and the item fields of a data source (Mono lacks parts of ListBindingHelper).</summary>
    Friend Module BindingHelper
        Public Function GetList(dataSource As Object, dataMember As String) As Object
            Dim src As Object = dataSource
            Dim ds As DataSet = TryCast(src, DataSet)
            If ds IsNot Nothing AndAlso Not String.IsNullOrEmpty(dataMember) AndAlso ds.Tables.Contains(dataMember) Then Return ds.Tables(dataMember).DefaultView
            If TypeOf src Is System.ComponentModel.IListSource Then src = DirectCast(src, System.ComponentModel.IListSource).GetList()
            Return src
        End Function
        Public Function ItemProperties(list As Object) As System.ComponentModel.PropertyDescriptorCollection
            If TypeOf list Is System.ComponentModel.ITypedList Then Return DirectCast(list, System.ComponentModel.ITypedList).GetItemProperties(Nothing)
            Dim t As Type = list.GetType()
            If t.IsArray Then Return System.ComponentModel.TypeDescriptor.GetProperties(t.GetElementType())
            For Each p As Reflection.PropertyInfo In t.GetProperties()
                If p.Name = "Item" AndAlso p.PropertyType IsNot GetType(Object) AndAlso p.GetIndexParameters().Length = 1 AndAlso p.GetIndexParameters()(0).ParameterType Is GetType(Integer) Then
                    Return System.ComponentModel.TypeDescriptor.GetProperties(p.PropertyType)
                End If
            Next
            Dim l As IList = TryCast(list, IList)
            If l IsNot Nothing AndAlso l.Count > 0 AndAlso l(0) IsNot Nothing Then Return System.ComponentModel.TypeDescriptor.GetProperties(l(0))
            Return New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        End Function
    End Module

    ''' <summary>The list under the controls' collections: items by position, counted, and enumerated over a copy
    ''' so that a loop may change the collection.</summary>
    Public MustInherit Class ItemList(Of T As Class)
        Implements IEnumerable
        Friend ReadOnly List As New List(Of T)
        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return List(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>An item list whose items are found by key, with the match the collection gives; a key not there
    ''' throws, or gives Nothing where the collection says so.</summary>
    Public MustInherit Class KeyedItemList(Of T As Class)
        Inherits ItemList(Of T)
        Private ReadOnly _isKey As Func(Of T, String, Boolean)
        Private ReadOnly _missingThrows As Boolean
        ''' <summary>Keys matched without regard to case.</summary>
        Friend Sub New(keyOf As Func(Of T, String), Optional missingThrows As Boolean = True)
            Me.New(Function(x, key) String.Equals(keyOf(x), key, StringComparison.OrdinalIgnoreCase), missingThrows)
        End Sub
        Friend Sub New(isKey As Func(Of T, String, Boolean), missingThrows As Boolean)
            _isKey = isKey
            _missingThrows = missingThrows
        End Sub
        Default Public Overridable Overloads ReadOnly Property Item(key As String) As T
            Get
                Dim x As T = Find(key)
                If x Is Nothing AndAlso _missingThrows Then Throw New KeyNotFoundException("Key not found: " & key)
                Return x
            End Get
        End Property
        Public Function Exists(key As String) As Boolean
            Return List.Exists(Function(x) _isKey(x, key))
        End Function
        ''' <summary>The item under the key, or Nothing.</summary>
        Friend Function Find(key As String) As T
            Return List.Find(Function(x) _isKey(x, key))
        End Function
        Friend Function FindIndex(key As String) As Integer
            Return List.FindIndex(Function(x) _isKey(x, key))
        End Function
    End Class
End Namespace
