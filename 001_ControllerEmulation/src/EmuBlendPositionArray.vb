' Holds an ordered list of Single blend positions in the CollectionBase inner list, with typed
' add, copy-out and indexer access, plus Reset to empty it before refilling.
Option Explicit On

Public Class EmuBlendPositionArray
    Inherits System.Collections.CollectionBase

    Public Overloads Sub Add(ByVal value As Single)
        Me.InnerList.Add(value)
    End Sub

    Public Overloads Sub AddRange(ByVal vals() As Single)
        For Each val As Single In vals
            Me.InnerList.Add(val)
        Next
    End Sub
    Public Function ToArray() As Single()
        Dim oVals() As Single
        ' Returns Nothing for an empty list, not a zero-length array, so callers must test for
        ' Nothing.
        If Me.InnerList.Count > 0 Then
            ReDim oVals(Me.InnerList.Count - 1)
            Me.InnerList.CopyTo(oVals, 0)
            Return oVals
        End If
        Return Nothing
    End Function

    Public Sub Reset()
        Me.InnerList.Clear()

    End Sub

    Default Public Property Item(ByVal iIndex As Integer) As Single
        Get
            ' An empty list reads as 0 and ignores writes; otherwise InnerList does the range
            ' check.
            If Me.InnerList.Count > 0 Then
                Return CType(Me.InnerList.Item(iIndex), Single)
            End If
            Return Nothing
        End Get
        Set(ByVal Value As Single)
            If Me.InnerList.Count > 0 Then
                Me.InnerList.Item(iIndex) = Value
            End If
        End Set
    End Property

End Class
