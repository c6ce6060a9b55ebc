' Stores column print settings in a hashtable keyed by each column's ColumnKey, with a typed Add,
' a typed string indexer and a key check.
Imports System
Imports System.Collections
Imports System.Windows.Forms

#Region " ColInfoCollection Class "
''' <summary>
''' ColInfoCollection Class
''' </summary>
''' <remarks>
''' A typesafe collection of lookup items.
''' </remarks>
Public Class ColInfoCollection
    Inherits DictionaryBase

    Public AutoFitColumns As Boolean = True

    Public Sub Add(ByVal colInfo As ColInfoForPrinting)
        ' Hashtable.Add throws ArgumentException for a key already present and
        ' ArgumentNullException for a Nothing key. Use the indexer to replace an entry.
        Me.InnerHashtable.Add(colInfo.ColumnKey, colInfo)
    End Sub

    ''' <summary>
    ''' Reading an absent key returns Nothing. Setting a key adds or overwrites without the
    ''' duplicate check that Add applies.
    ''' </summary>
    Default Public Property Item(ByVal key As String) As ColInfoForPrinting
        Get
            Return CType(Me.InnerHashtable.Item(key), ColInfoForPrinting)
        End Get
        Set(ByVal Value As ColInfoForPrinting)
            Me.InnerHashtable.Item(key) = Value
        End Set
    End Property

    ''' <summary>
    ''' Any exception, such as one from a Nothing key, is swallowed, and the function then falls off
    ''' its end and returns False.
    ''' </summary>
    Public Function ContainsKey(ByVal strkey As Object) As Boolean
        Try
            Return InnerHashtable.ContainsKey(strkey)
        Catch ex As Exception

        End Try

    End Function

End Class

#End Region
