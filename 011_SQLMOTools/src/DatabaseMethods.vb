Option Strict On
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

''' <summary>
''' Class that handles database level objects.  SMO can be found in several hierarchies (ex: a table is children of a database and can be found via database.tables or via server.databases(database).tables, therefore I've broken down this library into corresponding server, database, table, indexes, column, etc classes. This file deals with the database level operations.
''' </summary>
Public Class DatabaseItems
    Inherits CollectionBase

    ''' <summary>
    ''' Index is zero-based; reading or writing outside 0 to Count-1 throws
    ''' ArgumentOutOfRangeException, so the setter cannot append.
    ''' </summary>
    Default Public Property Item(ByVal iindex As Int32) As String
        Get
            Return CType(InnerList(iindex), String)
        End Get
        Set(ByVal Value As String)
            InnerList(iindex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Duplicates and Nothing are stored as given, and writing to InnerList skips the OnInsert
    ''' and OnValidate hooks.
    ''' </summary>
    Public Sub Add(ByVal nameVal As String)
        InnerList.Add(nameVal)
    End Sub
End Class

Public Class DatabaseEntry
    Private _dbname As String

    ''' <summary>
    ''' Holds Nothing until assigned.
    ''' </summary>
    Public Property DbName() As String
        Get
            Return _dbname
        End Get
        Set(ByVal value As String)
            _dbname = value
        End Set
    End Property

End Class
