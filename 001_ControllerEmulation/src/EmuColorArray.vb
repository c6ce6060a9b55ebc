' Stores Color values in the CollectionBase inner list, with typed add, copy-out, a default
' red-and-blue pair, and an indexer that returns fallback colors instead of failing on reads.
Option Strict On
Option Explicit On
' A class to hold a list of colors
Public Class EmuColorArray
    Inherits System.Collections.CollectionBase


    Public Overloads Sub Add(ByVal value As Color)
        Me.InnerList.Add(value)
    End Sub
    Public Overloads Sub AddRange(ByVal vals() As Color)
        For Each value As Color In vals
            Me.InnerList.Add(value)
        Next
    End Sub

    Public Function ToArray() As Color()
        Dim oVals() As Color

        If Me.InnerList.Count > 0 Then
            ReDim oVals(Me.InnerList.Count - 1)
            Me.InnerList.CopyTo(oVals, 0)
            Return oVals
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears first, so afterwards the list holds exactly two entries: Red at index 0 and Blue at
    ''' index 1.
    ''' </summary>
    Public Sub AddDefaults()
        Me.InnerList.Clear()
        Me.InnerList.Add(Drawing.Color.Red)
        Me.InnerList.Add(Drawing.Color.Blue)
    End Sub


    Default Public Property Item(ByVal iIndex As Integer) As Color
        Get
            If Me.InnerList.Count > 0 Then
                ' Any failure reading a non-empty list, such as an index past the end, returns
                ' Black; an empty list returns the default Color instead.
                Try
                    Return CType(Me.InnerList.Item(iIndex), Color)
                Catch ex As Exception
                    Return Color.Black
                End Try
            End If

            Return Nothing
        End Get
        Set(ByVal Value As Color)
            ' Unlike the getter, there is no count check or catch here, so writes rely on the
            ' inner list's own index validation.
            Me.InnerList.Item(iIndex) = Value
        End Set
    End Property

End Class
