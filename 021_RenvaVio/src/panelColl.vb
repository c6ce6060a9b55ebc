' Keeps Panel objects in a CollectionBase list; AddRange silently skips items that are not Panels.
Option Compare Text

Public Class panelColl : Inherits CollectionBase

    Public Sub Add(ByVal pan As Panel)
        InnerList.Add(pan)
    End Sub

    Public Sub AddRange(ByVal pans As ICollection)
        Dim ao As Object

        For Each ao In pans
            If TypeOf ao Is Panel Then Add(CType(ao, Panel))
        Next ao
    End Sub

    Public Sub Remove(ByVal pan As Object)
        InnerList.Remove(pan)
    End Sub

    ''' <summary>
    ''' Errors are swallowed: the getter returns Nothing and the setter leaves the list unchanged.
    ''' </summary>
    Default Public Property Item(ByVal iIndex As Integer) As Panel
        Get
            Try
                Return CType(InnerList.Item(iIndex), Panel)
            Catch e As Exception
            End Try
        End Get
        Set(ByVal Value As Panel)
            Try
                InnerList.Item(iIndex) = Value
            Catch e As Exception
            End Try
        End Set
    End Property
End Class
