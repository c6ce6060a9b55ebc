''' <summary>
''' Keeps a list of StartTimeProgramBands collections, one per position, with StartDate and EndDate
''' stored as text that defaults to today's short date at creation. Reading an out-of-range index
''' through the indexer returns Nothing instead of throwing, but setting one still throws. Add and
''' Remove pass straight to the inner list with no type or duplicate checks.
''' </summary>
<Serializable()> _
Public Class StartTimeProgramBandsByDay
    Inherits CollectionBase
    Private m_StartDate As String = Now.ToShortDateString
    Private m_EndDate As String = Now.ToShortDateString

    Public Sub New()

    End Sub
    Default Public Property Item(ByVal iIndex As Integer) As StartTimeProgramBands
        Get
            Try
                Return CType(Me.InnerList.Item(iIndex), StartTimeProgramBands)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As StartTimeProgramBands)
            Me.InnerList.Item(iIndex) = Value
        End Set
    End Property
    Public Sub Add(ByVal stpb As StartTimeProgramBands)
        Me.InnerList.Add(stpb)
    End Sub
    Public Sub Remove(ByVal stpb As StartTimeProgramBands)
        Me.InnerList.Remove(stpb)
    End Sub
    Public Property StartDate() As String
        Get
            Return m_StartDate
        End Get
        Set(ByVal Value As String)
            m_StartDate = Value
        End Set
    End Property
    Public Property EndDate() As String
        Get
            Return m_EndDate
        End Get
        Set(ByVal Value As String)
            m_EndDate = Value
        End Set
    End Property

End Class
