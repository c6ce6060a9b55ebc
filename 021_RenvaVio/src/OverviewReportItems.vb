''' <summary>
''' A typed list of overview report rows: OverviewReportItems wraps the untyped list from
''' CollectionBase so that callers add and read OverviewReportItem objects without casting, and each
''' OverviewReportItem is a plain holder of text fields for one event row. Nothing is parsed or
''' checked, so dates, times, run time and flow stay exactly as the caller formatted them.
''' </summary>
Public Class OverviewReportItems
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal orpt As OverviewReportItem)
        ' No null or duplicate check is made, so Nothing or the same item can be added more than
        ' once.
        InnerList.Add(orpt)
    End Sub

    Default Public Property Item(ByVal iindex As Integer) As OverviewReportItem
        Get
            ' An index outside 0 to Count - 1 throws ArgumentOutOfRangeException from the inner
            ' list.
            Return CType(InnerList(iindex), OverviewReportItem)
        End Get
        Set(ByVal Value As OverviewReportItem)
            ' Only replaces an existing slot and cannot append; writing through InnerList also
            ' skips the OnSet and OnValidate hooks of CollectionBase.
            InnerList(iindex) = Value
        End Set
    End Property
End Class

Public Class OverviewReportItem
    ''' <summary>
    ''' Every field starts as Nothing until its property is set.
    ''' </summary>
    Private _EventType As String
    Private _SiteName As String
    Private _ControllerName As String
    Private _StationName As String
    Private _StartDate As String
    Private _StartTime As String
    Private _EndTime As String
    Private _RunTime As String
    Private _Description As String
    Private _Mode As String
    Private _EstimatedFlow As String

    Public Property EventType() As String
        Get
            Return _EventType
        End Get
        Set(ByVal Value As String)
            _EventType = Value
        End Set
    End Property

    Public Property SiteName() As String
        Get
            Return _SiteName
        End Get
        Set(ByVal Value As String)
            _SiteName = Value
        End Set
    End Property

    Public Property ControllerName() As String
        Get
            Return _ControllerName
        End Get
        Set(ByVal Value As String)
            _ControllerName = Value
        End Set
    End Property

    Public Property StationName() As String
        Get
            Return _StationName
        End Get
        Set(ByVal Value As String)
            _StationName = Value
        End Set
    End Property

    Public Property StartDate() As String
        Get
            Return _StartDate
        End Get
        Set(ByVal Value As String)
            _StartDate = Value
        End Set
    End Property

    Public Property StartTime() As String
        Get
            Return _StartTime
        End Get
        Set(ByVal Value As String)
            _StartTime = Value
        End Set
    End Property

    Public Property EndTime() As String
        Get
            Return _EndTime
        End Get
        Set(ByVal Value As String)
            _EndTime = Value
        End Set
    End Property

    Public Property RunTime() As String
        Get
            Return _RunTime
        End Get
        Set(ByVal Value As String)
            _RunTime = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Public Property Mode() As String
        Get
            Return _Mode
        End Get
        Set(ByVal Value As String)
            _Mode = Value
        End Set
    End Property

    Public Property EstimatedFlow() As String
        Get
            Return _EstimatedFlow
        End Get
        Set(ByVal Value As String)
            _EstimatedFlow = Value
        End Set
    End Property
End Class
