' A typed list of ACCFlowSummaryItem kept in CollectionBase's InnerList, filled one item at a time
' or copied from any collection.
Option Compare Text
Option Strict On

Public Class ACCFlowSummaryItems
    Inherits CollectionBase

    Default Public Property Item(ByVal iindex As Integer) As ACCFlowSummaryItem
        Get
            Try
                Return CType(InnerList(iindex), ACCFlowSummaryItem)
            Catch ex As Exception
                ' A bad index or non-matching stored object yields Nothing rather than an
                ' exception.
                Return Nothing
            End Try
        End Get
        Set(ByVal value As ACCFlowSummaryItem)
            Try
                ' Any failed assignment is swallowed, leaving the list unchanged.
                InnerList(iindex) = value
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Sub Add(ByVal item As ACCFlowSummaryItem)
        InnerList.Add(item)
    End Sub

    Public Sub AddRange(ByVal icol As ICollection)
        For Each obj As Object In icol
            ' Objects of other types are skipped without error.
            If TypeOf obj Is ACCFlowSummaryItem Then
                Add(CType(obj, ACCFlowSummaryItem))
            End If
        Next
    End Sub

End Class
