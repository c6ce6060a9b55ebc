''' <summary>
''' Keeps the current selection of graphic objects in the inner list of CollectionBase, and never
''' holds the same object twice. Every Add overload copies each offered object's GetPosition into
''' LastPosition as it arrives, and errors inside Add are swallowed. GetBounds unions the members'
''' rectangles and Keys lists their keys. RotationPointOverride is a flag that RemoveAt resets.
''' BrivanixGraphicObjects, also declared here, is a serializable collection whose selection-drawing
''' overrides draw nothing.
''' </summary>
Public Class BrivanixSelection
    Inherits System.Collections.CollectionBase

    Private _rotationPoint As Drawing.PointF
    ''' <summary>
    ''' Reset to False whenever RemoveAt takes out a member; clear leaves it as it is.
    ''' </summary>
    Private _rotationPointOverride As Boolean
    'use Item: indexed get (default) to get element

    Public Function Contains(ByVal oent As BrivanixGraphicObject) As Boolean
        Return Me.InnerList.Contains(oent)
    End Function
    Public Function AsArray() As System.Array
        Return Me.InnerList.ToArray
    End Function
    ''' <summary>
    ''' Walks the inner list in order and returns a VB Collection of each member's Key. lVReturn is
    ''' the same object as lVColl, so the keys added in the loop are what the caller gets. An empty
    ''' selection gives an empty collection.
    ''' </summary>
    Public Function Keys() As System.Collections.ICollection

        Dim lVColl As New Collection
        Dim lVReturn = lVColl

        Dim lVEnum As System.Collections.IEnumerator

        lVEnum = Me.InnerList.GetEnumerator
        While lVEnum.MoveNext
            Dim lVKey As BrivanixGraphicObject
            lVKey = CType(lVEnum.Current, BrivanixGraphicObject)
            lVColl.Add(lVKey.Key)
        End While

        Return lVReturn

    End Function
    Default Public Property Item(ByVal index As Integer) As BrivanixGraphicObject
        '			Allows access to the object in the collection given
        '			 the collection pos.
        '			 - Useful later, for sorting.
        '			 - This is the default Property (for VB programmers)
        '			    it allows SomeBrivanixGraphicObjectsObject(i) _
        '				rather than just SomeBrivanixGraphicObjectsObject.Item(i)
        Get
            ' An index outside 0 to Count - 1 raises inside the Try and is swallowed, so the
            ' getter returns Nothing instead of throwing.
            Try
                Return CType(Me.InnerList(index), BrivanixGraphicObject)
            Catch ex As Exception

            End Try

        End Get
        Set(ByVal Value As BrivanixGraphicObject)
            ' Only replaces an existing slot. On an empty selection nothing happens, and an
            ' out-of-range index is swallowed, so the setter never appends.
            If Me.InnerList.Count > 0 Then
                Try
                    Me.InnerList(index) = Value
                Catch ex As Exception

                End Try

            End If

        End Set
    End Property
    Public Sub Add(ByRef p As System.Collections.ICollection)
        ' Add a shape to our collection.

        Try
            ' Each element must be a BrivanixGraphicObject. The first one that is not stops the
            ' loop, and elements already added stay in the set.
            Dim vEnum As System.Collections.IEnumerator
            vEnum = p.GetEnumerator
            While vEnum.MoveNext
                Dim j As BrivanixGraphicObject
                j = CType(vEnum.Current, BrivanixGraphicObject)
                ' The snapshot is taken even when the object is already selected, so adding it
                ' again refreshes LastPosition without storing a duplicate.
                j.LastPosition = j.GetPosition
                If Me.InnerList.Contains(j) = False Then Me.InnerList.Add(j)
            End While
        Catch ex As Exception
        End Try


    End Sub

    Public Sub Add(ByRef p As BrivanixGraphicObject())
        ' Add a shape array to our collection.
        Try
            ' A Nothing element raises at the snapshot and ends the loop; elements before it stay
            ' selected.
            For Each i As BrivanixGraphicObject In p
                i.LastPosition = i.GetPosition
                If Me.InnerList.Contains(i) = False Then Me.InnerList.Add(i)
            Next
        Catch ex As Exception

        End Try


    End Sub

    Public Sub Add(ByRef p As BrivanixGraphicObject)
        ' Add a shape to our collection.

        Try
            p.LastPosition = p.GetPosition
            If Me.InnerList.Contains(p) = False Then Me.InnerList.Add(p)
        Catch ex As Exception

        End Try


    End Sub

    Public Sub remove(ByRef p As BrivanixGraphicObject)

        ' Because the Add overloads never store an object twice, one Remove takes it out
        ' completely.
        If Me.InnerList.Contains(p) = True Then Me.InnerList.Remove(p)

    End Sub

    Public Sub clear()
        ' Remove all the shapes from our collection.
        Me.InnerList.Clear()
    End Sub
    Sub RemoveAt(ByVal index As Integer)
        ' Remove the item at the given location
        Me.InnerList.RemoveAt(index)
        Me.RotationPointOverride = False
    End Sub

    Public Property RotationPointOverride() As Boolean
        Get
            Return _rotationPointOverride
        End Get
        Set(ByVal bool As Boolean)
            _rotationPointOverride = bool
        End Set
    End Property
    Public WriteOnly Property RotationPoint() As PointF
        Set(ByVal Value As PointF)
            Me._rotationPoint = Value
        End Set
    End Property
    Public Function GetBounds() As RectangleF

        ' The first member seeds all four edges, and each later member can only widen them.
        ' Example: (0,0,10,10) and (5,-2,20,4) give left 0, top -2, right 25, bottom 10, so the
        ' result is (0,-2,25,12). An empty selection skips the loop and returns a zero rectangle
        ' at the origin.
        Dim isFirst As Boolean = True

        Dim vItemClass As BrivanixGraphicObject
        Dim l As Single, t As Single, r As Single, b As Single
        Try
            For Each vItemClass In Me.InnerList
                If isFirst = True Then
                    l = vItemClass.Rectangle.Left
                    t = vItemClass.Rectangle.Top
                    r = vItemClass.Rectangle.Right
                    b = vItemClass.Rectangle.Bottom
                    isFirst = False
                Else
                    If vItemClass.Rectangle.Left < l Then l = vItemClass.Rectangle.Left
                    If vItemClass.Rectangle.Right > r Then r = vItemClass.Rectangle.Right
                    If vItemClass.Rectangle.Top < t Then t = vItemClass.Rectangle.Top
                    If vItemClass.Rectangle.Bottom > b Then b = vItemClass.Rectangle.Bottom
                End If
            Next
            Return New RectangleF(l, t, Math.Abs(r - l), Math.Abs(b - t))
        Catch ex As Exception
            ' Nothing for a RectangleF is its default value, an empty rectangle at 0,0.
            Return Nothing
        End Try

    End Function

End Class
<Serializable()> Public Class BrivanixGraphicObjects
    Inherits BrivanixGraphicObjectsBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub DrawSelectedObject(ByVal g As System.Drawing.Graphics, ByVal selectedObject As BrivanixGraphicObject, ByVal Scale As Single, ByVal gripHeight As Single, ByVal selPen As System.Drawing.Pen)

    End Sub

    Public Overrides Sub DrawSelectedObjects(ByVal g As System.Drawing.Graphics, ByVal selSet As BrivanixSelection, ByVal Scale As Single, ByVal gripHeight As Single, ByVal selPen As System.Drawing.Pen)

    End Sub

End Class
