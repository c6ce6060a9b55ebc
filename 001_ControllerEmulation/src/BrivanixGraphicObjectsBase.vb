' Stores graphic objects in a hashtable keyed by each object's Key string, and provides drawing,
' hit testing, adding and removal over that store. Add and the AddRange overloads put objects into
' the table and point each object's Parent at the collection, while Remove and DeleteObjects take
' entries out by key. DrawObjects scales the Graphics once, asks every stored object to draw
' itself, and then restores the caller's transform; derived classes must supply the drawing of
' selected objects. Values and Keys return array snapshots in hashtable enumeration order, which
' is not insertion order, and the hit-test searches walk those snapshots or the dictionary
' directly.
Imports System.Xml.Serialization
Imports System.IO.IsolatedStorage
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
''' <summary>
''' Provides a weakly typed collection keyed on <c>string</c> values that contains <c>BrivanixGraphicObject</c> values
''' </summary>
''' 
<Serializable()> Public MustInherit Class BrivanixGraphicObjectsBase
    Inherits DictionaryBase

#Region "Private Data Members"
    ''' <summary>
    ''' Both resolutions default to 72; this class only stores and returns them, and the derived
    ''' Clone methods copy them to the new collection.
    ''' </summary>
    Private m_lHResolution As Integer = 72
    Private m_lVResolution As Integer = 72

    ''' <summary>
    ''' Receives exceptions that escape DrawObjects as a whole; errors thrown by a single object's
    ''' Draw are caught inside the loop and never reach it.
    ''' </summary>
    Private m_exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("EmuGraphics")


#End Region

#Region "Abstract Functions"
    ''' <summary>
    ''' Derived collections draw the highlight for a whole selection set or for one object; the
    ''' derived versions divide fixed sizes by Scale to offset the zoom.
    ''' </summary>
    Public MustOverride Sub DrawSelectedObjects(ByVal g As Graphics, ByVal selSet As BrivanixSelection, ByVal Scale As Single, ByVal gripHeight As Single, ByVal selPen As Pen)
    Public MustOverride Sub DrawSelectedObject(ByVal g As Graphics, ByVal selectedObject As BrivanixGraphicObject, ByVal Scale As Single, ByVal gripHeight As Single, ByVal selPen As Pen)
#End Region

    ' ----===== METHOD: Delete Object(s) =====----
    Public Sub DeleteObjects(ByRef oEnts As BrivanixSelection)

        '   Check Values
        '   ------------
        Dim strKey As String

        ' Removal is by key only: each selected object's Key is looked up, so a stored entry with
        ' the same key is removed even if it is a different instance, and keys not in the table
        ' are skipped.
        For Each oEnt As BrivanixGraphicObject In oEnts

            strKey = oEnt.Key

            '   Key -> Entity
            '   -------------
            If InnerHashtable.Contains(strKey) Then InnerHashtable.Remove(strKey)


        Next

    End Sub

    'Draws all objets in grpahics object
    Overridable Sub DrawObjects(ByVal g As Graphics, _
                            ByVal xScale As Single, _
                            ByVal yScale As Single, _
                            ByVal rectClip As RectangleF)

        Try
            ' The current transform is captured before scaling and assigned back after
            ' EndContainer, so the caller's world transform is the same on return even though
            ' ScaleTransform changes it inside the container.
            Dim mtrxSave As Matrix = g.Transform
            Dim gc As GraphicsContainer = g.BeginContainer

            ' Objects draw in unscaled coordinates, so with xScale 2 and yScale 2 an object at X
            ' 10 lands at device X 20; the scales are also passed on to each Draw call.
            g.ScaleTransform(xScale, yScale)

            For Each obj As BrivanixGraphicObject In InnerHashtable.Values
                ' Each object is drawn inside its own Try, so an object that throws is skipped and
                ' the rest are still drawn.
                Try
                    obj.Draw(g, xScale, yScale)
                Catch exa As Exception
                End Try
            Next

            g.EndContainer(gc)
            g.Transform = mtrxSave
            mtrxSave.Dispose()
        Catch ex As Exception
            m_exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Public Overrides Function ToString() As String
        Return "General Graphic Objects"
    End Function


    ''' <summary>
    ''' Returns the stored object for the key; when the key is absent the function ends without
    ''' assigning a result and so returns Nothing.
    ''' </summary>
    Public Function ObjectByKey(ByVal key As String) As BrivanixGraphicObject

        If InnerHashtable.ContainsKey(key) Then
            Return CType(InnerHashtable(key), BrivanixGraphicObject)
        End If

    End Function

    ''' <summary>
    ''' Copies the values into a new array sized to the current count; an empty table gives upper
    ''' bound -1 and a zero-length array, and changing the array does not change the table.
    ''' </summary>
    Public ReadOnly Property Values() As BrivanixGraphicObject()
        Get
            Dim tColl As ICollection = InnerHashtable.Values
            Dim tbA(tColl.Count - 1) As BrivanixGraphicObject
            tColl.CopyTo(tbA, 0)
            Return tbA
        End Get
    End Property

    ''' <summary>
    ''' Takes the same snapshot as Values, but of the key strings, so its order matches the
    ''' hashtable's key enumeration.
    ''' </summary>
    Public ReadOnly Property Keys() As String()
        Get
            Dim tColl As ICollection = InnerHashtable.Keys
            Dim tbA(tColl.Count - 1) As String
            tColl.CopyTo(tbA, 0)
            Return tbA
        End Get
    End Property

    Public Sub PrintObjects(ByVal g As Graphics, ByVal scaleVal As Single)


    End Sub

    ''' <summary>
    ''' Searches the Values snapshot from its last index down to zero and returns the first object
    ''' whose point hit test succeeds, or Nothing if none does; the order is the hashtable's
    ''' enumeration order reversed, not reverse insertion order.
    ''' </summary>
    Public Function FindTemporalObjectAtPoint(ByVal pt As PointF) As BrivanixGraphicObject
        Dim go As BrivanixGraphicObject

        Dim goInit() As BrivanixGraphicObject = Values

        Dim cnt As Integer
        If Not InnerHashtable Is Nothing AndAlso InnerHashtable.Count > 0 Then

            For cnt = InnerHashtable.Count - 1 To 0 Step -1

                go = goInit(cnt)

                If go.HitTest(pt) = True Then Return go

            Next

        End If


    End Function


    ''' <summary>
    ''' Walks the dictionary entries in enumeration order and returns the first object hit at the
    ''' point; if nothing is hit the function ends without a result and returns Nothing.
    ''' </summary>
    Public Function FindObjectAtPoint(ByVal pt As PointF) As BrivanixGraphicObject
        Dim de As DictionaryEntry
        Dim go As BrivanixGraphicObject

        For Each de In Dictionary
            go = DirectCast(de.Value, BrivanixGraphicObject)
            If go.HitTest(pt) = True Then Return go
        Next
    End Function

    Public Property HorizontalResolution() As Integer
        Get
            Return m_lHResolution
        End Get
        Set(ByVal Value As Integer)
            m_lHResolution = Value
        End Set
    End Property

    Public Property VerticalResolution() As Integer
        Get
            Return m_lVResolution
        End Get
        Set(ByVal Value As Integer)
            m_lVResolution = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed enumerator over a BrivanixGraphicObjects collection that walks the Values array
    ''' snapshot taken at construction, so objects added or removed later are not seen; Current
    ''' casts each element to BrivanixGraphicObject.
    ''' </summary>
    Class GraphicObjectEnumerator
        Implements IEnumerator
        Dim baseEnumerator As IEnumerator
        Dim enumeratedList As IEnumerable

        ''' <summary>
        ''' Wraps an enumerator over the given collection's values. Reset and MoveNext are passed through
        ''' unchanged.
        ''' </summary>
        Public Sub New(ByVal mappings As BrivanixGraphicObjects)
            Me.enumeratedList = mappings
            baseEnumerator = mappings.Values.GetEnumerator
        End Sub

        Sub Reset()
            ' Relay all calls to the base enumerator
            baseEnumerator.Reset()
        End Sub

        ReadOnly Property Current() As BrivanixGraphicObject
            Get
                ' Cast the Current property to BrivanixGraphicObject
                Return CType(baseEnumerator.Current(), BrivanixGraphicObject)
            End Get
        End Property

        ''' <summary>
        ''' The IEnumerator interface members map to these explicitly named members, which return
        ''' the same element and advance the same base enumerator as the typed members.
        ''' </summary>
        ReadOnly Property IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Explicit implementation of Current
                Return baseEnumerator.Current()
            End Get
        End Property

        Function MoveNext() As Boolean
            ' Relay all calls to the base enumerator
            Return baseEnumerator.MoveNext
        End Function

        Function IEnumerator_MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Explicit implementation of MoveNext
            Return baseEnumerator.MoveNext
        End Function

        Sub IEnumerator_Reset() Implements System.Collections.IEnumerator.Reset
            ' Explicit implementation of Reset
            baseEnumerator.Reset()
        End Sub

    End Class

#Region "Additional Constructors"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies every object of another collection in through AddRange, so each copied object's
    ''' Parent is reset to this new collection.
    ''' </summary>
    Public Sub New(ByVal value As BrivanixGraphicObjects)
        Me.AddRange(value)
    End Sub

    Public Sub New(ByVal value() As BrivanixGraphicObject)
        Me.AddRange(value)
    End Sub

#End Region

#Region "add, remove, count methods"

    ''' <summary>
    ''' Unlike Add, setting through the indexer writes directly to the table: an existing entry for
    ''' the key is replaced, and the object's Parent is not changed.
    ''' </summary>
    Default Public Property Item(ByVal key As String) As BrivanixGraphicObject
        Get
            Return CType(InnerHashtable(key), BrivanixGraphicObject)
        End Get
        Set(ByVal Value As BrivanixGraphicObject)
            InnerHashtable(key) = Value
        End Set
    End Property

    'Adds a possible BrivanixGraphicObject to BrivanixGraphicObjects
    Public Sub Add(ByVal value As BrivanixGraphicObject)
        Try
            ' Parent is set before the duplicate check. An object whose key is already present
            ' still gets this collection as Parent but is not stored, and the entry added first is
            ' kept. The cast requires the concrete class to derive from BrivanixGraphicObjects. Any
            ' exception here is swallowed, so the caller is not told when an add fails.
            value.Parent = CType(Me, BrivanixGraphicObjects)
            If Not InnerHashtable.Contains(value.Key) Then InnerHashtable.Add(value.Key, value)
        Catch exb As Exception
            '   Exceptional error - hold for now
            '   ---------------------------------
        End Try

    End Sub


    ''' <summary>
    ''' Each element goes through Add, so duplicates by key are dropped and the first stored entry
    ''' wins; Parent is then assigned again for every element, including the dropped ones, and a
    ''' Nothing array throws when Length is read.
    ''' </summary>
    Public Sub AddRange(ByVal value() As BrivanixGraphicObject)
        Dim i As Integer
        For i = 0 To value.Length - 1
            Me.Add(value(i))
            value(i).Parent = CType(Me, BrivanixGraphicObjects)
        Next
    End Sub

    Public Sub AddRange(ByVal value As BrivanixGraphicObjects)
        ' The array is sized from value.Count so that CopyTo fills it exactly; a count of zero
        ' gives an empty array and nothing is added.
        Dim success(value.Count - 1) As BrivanixGraphicObject
        value.CopyTo(success, 0)
        Me.AddRange(success)


    End Sub


    '   Utility Methods
    '   ---------------
    Public Function ContainsValue(ByVal value As BrivanixGraphicObject) As Boolean
        ' Compares values with Equals by scanning the whole table, so the cost grows with the
        ' number of stored objects.
        Return InnerHashtable.ContainsValue(value)
    End Function

    Public Function ContainsKey(ByVal key As String) As Boolean

        ' Len returns 0 for both an empty string and Nothing, so neither reaches the hashtable,
        ' whose ContainsKey would throw on a Nothing key.
        If Len(key) = 0 Then Return False

        Return InnerHashtable.ContainsKey(key)

    End Function

    Public Function ContainsKey(ByVal value As BrivanixGraphicObject) As Boolean

        ' Applies the same empty-key guard to the object's Key; reading Key from a Nothing object
        ' would throw before the guard.
        If Len(value.Key) = 0 Then Return False

        Return InnerHashtable.ContainsKey(value.Key)

    End Function

    Public Sub CopyTo(ByVal array() As BrivanixGraphicObject, ByVal index As Integer)
        ' Copies in hashtable enumeration order; the array must have room from index onward for
        ' every stored value.
        InnerHashtable.Values.CopyTo(array, index)
    End Sub

    ''' <summary>
    ''' Removes the entry stored under the object's key, as DeleteObjects does for a whole
    ''' selection; a key that is not stored is ignored.
    ''' </summary>
    Public Sub Remove(ByVal value As BrivanixGraphicObject)
        Dim str As String
        str = value.Key

        '   Key -> Entity
        '   -------------
        If InnerHashtable.Contains(str) Then InnerHashtable.Remove(str)

    End Sub
#End Region

End Class
