' A typed collection of HomeScreenDisplayedItem records, each a set of string settings. The
' indexer, Add and AddRange all work on CollectionBase's inner list directly.
Namespace CoreFramework
Public Class HomeScreenDisplayedItems
    Inherits System.Collections.CollectionBase

    Default Public Property Item(ByVal iindex As Integer) As HomeScreenDisplayedItem
        Get
            ' Any failure, such as an index out of range, is swallowed, and the getter then
            ' returns Nothing instead of throwing.
            Try
                Return CType(MyBase.InnerList(iindex), HomeScreenDisplayedItem)
            Catch ex As Exception
            End Try

        End Get
        Set(ByVal Value As HomeScreenDisplayedItem)
            ' Unlike the getter, this throws for an index outside 0 to Count - 1.
            MyBase.InnerList(iindex) = Value
        End Set
    End Property

    Public Overloads Sub Add(ByVal obj As HomeScreenDisplayedItem)
        ' Writing to InnerList skips CollectionBase's OnInsert and OnValidate hooks, and Nothing
        ' is accepted.
        Me.InnerList.Add(obj)
    End Sub


    Public Sub AddRange(ByVal icol As System.Collections.ICollection)
        Dim obj As Object
        Try
            For Each obj In icol
                ' Entries of other types and Nothing entries are skipped silently. If enumeration
                ' fails, including when icol is Nothing, items already added stay and the rest are
                ' lost.
                If TypeOf obj Is HomeScreenDisplayedItem Then
                    Add(CType(obj, HomeScreenDisplayedItem))
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class

Public Class HomeScreenDisplayedItem

    Private _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Private m_type As String
    Public Property Type() As String
        Get
            Return m_type
        End Get
        Set(ByVal Value As String)
            m_type = Value
        End Set
    End Property

    Private m_selectedsensors As String
    ''' <summary>
    ''' Exposed as Sensors but stored in m_selectedsensors; Alarms and Status use differently named
    ''' fields in the same way.
    ''' </summary>
    Public Property Sensors() As String
        Get
            Return m_selectedsensors
        End Get
        Set(ByVal Value As String)
            m_selectedsensors = Value
        End Set
    End Property

    Private _selectedalarms As String
    Public Property Alarms() As String
        Get
            Return _selectedalarms
        End Get
        Set(ByVal Value As String)
            _selectedalarms = Value
        End Set
    End Property

    Private _selectedstates As String

    Public Property Status() As String
        Get
            Return _selectedstates
        End Get
        Set(ByVal Value As String)
            _selectedstates = Value
        End Set
    End Property

    ''' <summary>
    ''' The change marker is held as a string, not a Boolean, and no conversion happens here.
    ''' </summary>
    Private m_changed As String
    Public Property Changed() As String
        Get
            Return m_changed
        End Get
        Set(ByVal Value As String)
            m_changed = Value
        End Set
    End Property

End Class
End Namespace
