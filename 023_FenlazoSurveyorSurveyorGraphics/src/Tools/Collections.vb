Imports System.Windows.Forms

Namespace Tools

    ''' <summary>
    ''' Items kept by key in the order they were added: the layers, styles, views, blocks and
    ''' object lists of a map all keep their items this way.
    ''' </summary>
    Public Class SMItemsCollection(Of T)
        Implements IEnumerable

        ''' <summary>
        ''' m_keys keeps the keys in the order they were added, and that order drives Item(index),
        ''' Keys, Values and enumeration. m_items finds items by key. Every Add, Remove and Clear
        ''' changes both together, so Count can be read from m_keys alone.
        ''' </summary>
        Protected m_keys As New List(Of String)
        ''' <summary>
        ''' The dictionary ignores case, so "Layer1" and "LAYER1" are one key and adding the second
        ''' throws. m_keys keeps whichever spelling was added first.
        ''' </summary>
        Protected m_items As New Dictionary(Of String, T)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>The key an item is filed under when none is given: its Name, else its text.</summary>
        Protected Overridable Function KeyOf(ByVal item As T) As String
            ' Holding the item as Object makes the Name call late bound. Any item with a Name
            ' member is filed under it, whatever its type. An item without one raises
            ' MissingMemberException, and its ToString text is used instead.
            Dim o As Object = item
            Try
                Return CStr(o.Name)
            Catch ex As MissingMemberException
                Return o.ToString
            End Try
        End Function

        ''' <summary>
        ''' The one-argument Add files the item under KeyOf, so a subclass changes the key by
        ''' overriding KeyOf alone.
        ''' </summary>
        Public Overridable Sub Add(ByVal item As T)
            Add(item, KeyOf(item))
        End Sub

        Public Overridable Sub Add(ByVal item As T, ByVal key As String)
            ' The duplicate test runs before either store changes, so a rejected Add leaves keys
            ' and items as they were.
            If m_items.ContainsKey(key) Then Throw New ArgumentException("An item with the key '" & key & "' already exists.")
            m_keys.Add(key)
            m_items.Add(key, item)
        End Sub

        Public Function Contains(ByVal key As String) As Boolean
            ' A Nothing key returns False instead of reaching the dictionary, which would throw.
            ' The string indexer relies on this to raise SMItemNotFoundException for Nothing as
            ' well.
            Return key IsNot Nothing AndAlso m_items.ContainsKey(key)
        End Function

        Public Function Contains(ByVal item As T) As Boolean
            ' This is a linear search through the values using the default equality of T, unlike
            ' the key lookup.
            Return m_items.ContainsValue(item)
        End Function

        Default Public Overridable ReadOnly Property Item(ByVal key As String) As T
            Get
                ' A missing key gives SMItemNotFoundException naming the key, rather than the
                ' dictionary's KeyNotFoundException.
                If Not Contains(key) Then Throw New SMItemNotFoundException(key)
                Return m_items(key)
            End Get
        End Property

        Default Public Overridable ReadOnly Property Item(ByVal index As Integer) As T
            Get
                ' The index counts in add order. For example, after adding A, B and C and removing
                ' B, index 1 is C. An index out of range raises ArgumentOutOfRangeException from
                ' the key list.
                Return m_items(m_keys(index))
            End Get
        End Property

        Public Overridable Sub Remove(ByVal key As String)
            ' The dictionary removes the key ignoring case, so the list entry is also found
            ' ignoring case, since the caller's spelling may differ from the stored one. A key
            ' that is absent changes nothing.
            If m_items.Remove(key) Then
                m_keys.RemoveAt(m_keys.FindIndex(Function(k) String.Compare(k, key, True) = 0))
            End If
        End Sub

        Public Sub Clear()
            m_keys.Clear()
            m_items.Clear()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_keys.Count
            End Get
        End Property

        Public ReadOnly Property Keys() As List(Of String)
            Get
                ' Callers get a copy, so changing it does not change the collection's order.
                Return New List(Of String)(m_keys)
            End Get
        End Property

        Public ReadOnly Property Values() As List(Of T)
            Get
                ' A new list is built on each read, in add order.
                Return m_keys.Select(Function(k) m_items(k)).ToList()
            End Get
        End Property

        ''' <summary>The items sorted by key.</summary>
        Public ReadOnly Property SortedValues() As T()
            Get
                ' The items are sorted ignoring case. For example, keys b, A, c give the items of
                ' A, b, c. Keys and Item(index) keep add order.
                Return m_keys.OrderBy(Function(k) k, StringComparer.OrdinalIgnoreCase).Select(Function(k) m_items(k)).ToArray()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' Enumeration runs over the fresh list from Values, so adding or removing items inside
            ' a For Each does not break the loop.
            Return Values.GetEnumerator()
        End Function

    End Class

    ''' <summary>The map objects linked to one host object.</summary>
    Public Class SMKeyedGraphicItemsCollection
        Inherits SMItemsCollection(Of GraphicObjects.SMGraphicObject)

        ''' <summary>
        ''' Map objects are filed under their Key, not their Name.
        ''' </summary>
        Protected Overrides Function KeyOf(ByVal item As GraphicObjects.SMGraphicObject) As String
            Return item.Key
        End Function

        ''' <summary>Adds the object unless it is in already.</summary>
        Public Overrides Sub Add(ByVal item As GraphicObjects.SMGraphicObject)
            ' A duplicate key is skipped silently here. The two-argument Add inherited from the
            ' base still throws on a duplicate.
            If Not Contains(KeyOf(item)) Then MyBase.Add(item)
        End Sub

        Public ReadOnly Property Items() As List(Of GraphicObjects.SMGraphicObject)
            Get
                Return Values
            End Get
        End Property

        ''' <summary>The object added last, or Nothing.</summary>
        Public ReadOnly Property LastObject() As GraphicObjects.SMGraphicObject
            Get
                If Count = 0 Then Return Nothing
                ' Count - 1 is an Integer, so this uses the index indexer and returns the last
                ' item in add order.
                Return Me.Item(Count - 1)
            End Get
        End Property
    End Class

    ''' <summary>The selected map objects, in the order they were selected.</summary>
    Public Class SMSelection
        Implements IEnumerable

        Private m_list As New List(Of GraphicObjects.SMGraphicObject)

        Public Event SelectionChanged As EventHandler

        Public Sub New()
        End Sub

        ''' <summary>A set of the given objects, not marked selected.</summary>
        Public Sub New(ByVal objects As IEnumerable(Of GraphicObjects.SMGraphicObject))
            ' This constructor neither sets Selected nor raises SelectionChanged. It also does not
            ' filter out Nothing or duplicates, unlike Add.
            m_list.AddRange(objects)
        End Sub

        Public Sub Add(ByVal obj As GraphicObjects.SMGraphicObject)
            ' Nothing and objects already selected are ignored without raising the event, so
            ' SelectionChanged only fires when membership changes.
            If obj Is Nothing OrElse m_list.Contains(obj) Then Return
            m_list.Add(obj)
            ' The object's Selected flag is kept in step with membership. Remove and Clear set it
            ' back to False.
            obj.Selected = True
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub Remove(ByVal obj As GraphicObjects.SMGraphicObject)
            ' The flag and the event are only touched when the object was actually in the list.
            If m_list.Remove(obj) Then
                obj.Selected = False
                RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            End If
        End Sub

        Public Function Contains(ByVal obj As GraphicObjects.SMGraphicObject) As Boolean
            Return m_list.Contains(obj)
        End Function

        Public Sub Clear()
            ' Flags are cleared before the list is emptied. The event is raised even when the list
            ' was already empty.
            For Each o As GraphicObjects.SMGraphicObject In m_list
                o.Selected = False
            Next
            m_list.Clear()
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As GraphicObjects.SMGraphicObject
            Get
                Return m_list(index)
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' Callers enumerate a copy, so a handler can Add or Remove during a For Each.
            Return m_list.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>One toolbar of the map screen: its name, kind and whether it shows.</summary>
    Public Class SMToolbarEntry
        Private m_name As String
        Private m_visible As Boolean
        Private m_type As SMDeclarations.eToolbarTypes

        Public Sub New(ByVal name As String, ByVal isVisible As Boolean, ByVal toolbarType As SMDeclarations.eToolbarTypes)
            m_name = name
            m_visible = isVisible
            m_type = toolbarType
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        Public Property IsVisible() As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
            End Set
        End Property

        Public ReadOnly Property ToolbarType() As SMDeclarations.eToolbarTypes
            Get
                Return m_type
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return m_name
        End Function
    End Class

    ''' <summary>
    ''' Entries are filed under their Name, read through the late-bound KeyOf, so toolbar lookups
    ''' ignore case.
    ''' </summary>
    Public Class SMToolbarEntries
        Inherits SMItemsCollection(Of SMToolbarEntry)
    End Class

    ''' <summary>A menu item that carries the map object or host object it acts on.</summary>
    Public Class SMExtendedMenuItem
        Inherits MenuItem

        ''' <summary>
        ''' The value is typed as Object so that either a map object or a host object fits. Readers
        ''' must cast it to the kind they expect.
        ''' </summary>
        Private m_object As Object

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub

        Public Sub New(ByVal text As String, ByVal onClick As EventHandler)
            MyBase.New(text, onClick)
        End Sub

        Public Property ExtendedObject() As Object
            Get
                Return m_object
            End Get
            Set(ByVal value As Object)
                m_object = value
            End Set
        End Property
    End Class

    ''' <summary>A tree node that carries the map object or host object it shows.</summary>
    Public Class SMExtendedTreeViewNode
        Inherits TreeNode

        Private m_object As Object
        Private m_clientKey As String = ""

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub

        ''' <summary>The map object or host object the node shows.</summary>
        Public Property MapDBObject() As Object
            Get
                Return m_object
            End Get
            Set(ByVal value As Object)
                m_object = value
            End Set
        End Property

        Public Property ClientKey() As String
            Get
                Return m_clientKey
            End Get
            Set(ByVal value As String)
                m_clientKey = value
            End Set
        End Property
    End Class

    ''' <summary>Thrown when a map collection holds no item under the key asked for.</summary>
    Public Class SMItemNotFoundException
        Inherits Exception

        Public Sub New(ByVal key As String)
            MyBase.New("No map item has the key '" & key & "'.")
        End Sub
    End Class

    ''' <summary>Holds what the user is drawing next on a map surface.</summary>
    Public Class SMInputManager
        Inherits System.ComponentModel.Component

        ''' <summary>
        ''' The input manager starts with no primitive chosen, so nothing is drawn until a type is
        ''' set.
        ''' </summary>
        Private m_primitiveType As eGraphicPrimitiveType = eGraphicPrimitiveType.eNoPrimitive

        ''' <summary>The object being drawn, and the selection it works on.</summary>
        Public Property GraphicObject As GraphicObjects.SMGraphicObject
        ''' <summary>
        ''' Both auto properties stay Nothing until the host assigns them.
        ''' </summary>
        Public Property Selection As SMSelection

        Public Property PrimitiveType() As eGraphicPrimitiveType
            Get
                Return m_primitiveType
            End Get
            Set(ByVal value As eGraphicPrimitiveType)
                m_primitiveType = value
            End Set
        End Property
    End Class

End Namespace
