' A typed list of EventDelayItems built on CollectionBase, where the matrix keeps items in its
' inner list and each item carries two strings and an integer local ID.
Option Explicit On
Public Class EventDelayMatrix
    Inherits System.Collections.CollectionBase


    Default Public Property Item(ByVal idx As Int32) As EventDelayItems
        Get
            ' The stored object is cast back to EventDelayItems, and an index outside zero to
            ' Count minus one throws.
            Return CType(InnerList.Item(idx), EventDelayItems)
        End Get
        Set(ByVal Value As EventDelayItems)
            InnerList.Item(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Only a reference is stored, so later changes to the item show through the matrix.
    ''' </summary>
    Public Overloads Sub Add(ByRef val As EventDelayItems)
        InnerList.Add(val)
    End Sub

    ''' <summary>
    ''' EventDelayItems does not override Equals, so this removes the first entry that is this same
    ''' instance; if none matches, nothing happens.
    ''' </summary>
    Public Overloads Sub Remove(ByRef obj As EventDelayItems)
        InnerList.Remove(obj)
    End Sub

End Class

Public Class EventDelayItems
    Dim edm As String
    Dim rt As String
    Dim idlocal As Int32

    Public Property Events_Delays() As String
        Get
            Return edm
        End Get
        Set(ByVal Value As String)
            edm = Value
        End Set
    End Property

    Public Property Runtimes() As String
        Get
            Return rt
        End Get
        Set(ByVal Value As String)
            rt = Value
        End Set
    End Property


    Public Property LocalID() As Int32
        Get
            Return idlocal
        End Get
        Set(ByVal Value As Int32)
            idlocal = Value
        End Set
    End Property




End Class
