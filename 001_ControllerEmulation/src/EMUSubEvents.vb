' Keeps a typed list of EMUSubEvent on CollectionBase's InnerList. It adds per-item cloning,
' sorting with an optional comparer, and a filtered AddRange. Add and Remove swallow any exception
' from the inner list, so a failed add or remove is silent.
Imports L337Toolkit

<Serializable()> _
Public Class EMUSubEvents
    Inherits CollectionBase

    Public Function IndexOf(ByVal obj As EMUSubEvent) As Integer
        Return Me.InnerList.IndexOf(obj)
    End Function
    Public Function Contains(ByVal obj As EMUSubEvent) As Boolean
        Return Me.InnerList.Contains(obj)
    End Function

    Default Public Shadows Property Item(ByVal iIndex As Integer) As EMUSubEvent
        Get
            Return CType(Me.InnerList.Item(iIndex), EMUSubEvent)
        End Get
        Set(ByVal Value As EMUSubEvent)
            Me.InnerList.Item(iIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' The copy keeps the source order, and each element is the result of calling that item's own
    ''' Clone. Because Clone is called on every element, a Nothing entry would raise a
    ''' NullReferenceException here.
    ''' </summary>
    Public Function Clone() As EMUSubEvents
        Dim stProgEveClone As EMUSubEvents
        Dim stProgEve As EMUSubEvent
        Dim stP As EMUSubEvent
        stProgEveClone = New EMUSubEvents
        For Each stP In Me.InnerList
            stProgEve = stP.Clone
            stProgEveClone.Add(stProgEve)
        Next
        Return stProgEveClone
    End Function

    ''' <summary>
    ''' With no comparer, InnerList.Sort falls back on each element's own IComparable implementation
    ''' to decide the order.
    ''' </summary>
    Public Sub Sort(Optional ByVal compObj As IComparer = Nothing)
        If compObj Is Nothing Then
            Me.InnerList.Sort()
        Else
            Me.InnerList.Sort(compObj)
        End If
    End Sub

  
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Elements that are not EMUSubEvent are skipped. The rest go through Add one at a time, so
    ''' they get Add's silent error handling.
    ''' </summary>
    Public Sub AddRange(ByVal items As ICollection)
        Dim o As Object
        For Each o In items
            If TypeOf o Is EMUSubEvent Then
                Me.Add(CType(o, EMUSubEvent))
            End If
        Next
    End Sub


    Public Sub Add(ByVal emuItem As EMUSubEvent)
        Try
            Me.InnerList.Add(emuItem)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Remove(ByVal emuItem As EMUSubEvent)
        Try
            Me.InnerList.Remove(emuItem)
        Catch ex As Exception
        End Try
    End Sub
End Class
