' Typed wrapper over CollectionBase that holds ProgramStartTimeItem rows and serves as the grid's
' data source; the indexer casts each stored element back to ProgramStartTimeItem.
Option Explicit On
Option Strict On

Imports L337Toolkit

Public Class StartTimeMatrix
    Inherits CollectionBase

    Public Sub New()
    End Sub

    Default Public Property item(ByVal index As Integer) As ProgramStartTimeItem
        Get
            Return CType(InnerList(index), ProgramStartTimeItem)
        End Get
        Set(ByVal Value As ProgramStartTimeItem)
            InnerList(index) = Value
        End Set
    End Property

    Public Sub Add(ByRef value As ProgramStartTimeItem)
        InnerList.Add(value)
    End Sub

    ''' <summary>
    ''' Removal matches by Equals, which ProgramStartTimeItem does not override, so only the same
    ''' instance is removed.
    ''' </summary>
    Public Sub Remove(ByRef obj As ProgramStartTimeItem)
        InnerList.Remove(obj)
    End Sub

End Class
