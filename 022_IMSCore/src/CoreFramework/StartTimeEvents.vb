' A typed list of StartTimeProgramBand objects with an indexer, Add, a type-filtering AddRange and
' Sort.
Imports ControllerEmulation
Namespace CoreFramework
    Public Class StartTimeEvents
        Inherits CollectionBase

#Region " Properties "
        Default Public Property Item(ByVal iIndex As Integer) As StartTimeProgramBand
            Get
                Dim o As StartTimeProgramBand = CType(InnerList.Item(iIndex), StartTimeProgramBand)
                Return o
            End Get
            Set(ByVal Value As StartTimeProgramBand)
                InnerList.Item(iIndex) = Value
            End Set
        End Property
#End Region
#Region " Methods "

        Public Sub Add(ByVal ste As StartTimeProgramBand)
            InnerList.Add(ste)
        End Sub

        Public Sub AddRange(ByVal stes As ICollection)
            Dim o As Object
            ' Elements of any other type, including Nothing, are skipped without error; for
            ' example, a collection holding three bands and one string adds three items.
            For Each o In stes
                If TypeOf (o) Is StartTimeProgramBand Then
                    Add(CType(o, StartTimeProgramBand))
                End If
            Next
        End Sub

        Public Sub Sort()
            If InnerList.Count > 0 Then
                ' Orders the list by each band's own IComparable implementation. The count check
                ' makes sorting an empty list a no-op.
                InnerList.Sort()
            End If
        End Sub

#End Region

    End Class
End Namespace
