' Models rows of a station runtime table as a class chain in which each level adds columns. The
' base holds station names, an ID and programs A to C; the ICC level adds program D with cycle and
' soak; the ACC level adds programs E and F. RuntimeMatrix stores rows of any of these types in
' one CollectionBase list typed by the base class.
Namespace CoreFramework
Public MustInherit Class BasicRuntimeEventItem
    Private _Station_Name As String
    Private _Safe_Name As String
    Private _StationID As Integer

    Private _Program_A As String
    Private _Program_B As String
    Private _Program_C As String

    Public Property Station_Name() As String
        Get
            Return _Station_Name
        End Get
        Set(ByVal Value As String)
            _Station_Name = Value
        End Set
    End Property

    Public Property Safe_Name() As String
        Get
            Return _Safe_Name
        End Get
        Set(ByVal Value As String)
            _Safe_Name = Value

        End Set
    End Property
    ''' <summary>
    ''' The property is typed String but backed by an Integer, so values convert both ways: setting
    ''' "12" stores 12 and reading returns "12". A non-numeric string throws InvalidCastException,
    ''' and Nothing stores 0.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property StationID() As String
        Get
            Return _StationID
        End Get
        Set(ByVal Value As String)
            _StationID = Value
        End Set
    End Property
    
    Public Property Program_A() As String
        Get
            Return _Program_A
        End Get
        Set(ByVal Value As String)
            _Program_A = Value
        End Set
    End Property

    Public Property Program_B() As String
        Get
            Return _Program_B
        End Get
        Set(ByVal Value As String)
            _Program_B = Value
        End Set
    End Property

    Public Property Program_C() As String
        Get
            Return _Program_C
        End Get
        Set(ByVal Value As String)
            _Program_C = Value
        End Set
    End Property

End Class

''' <summary>
''' Adds no members, so it carries only the base columns; ProCRuntimeEventItem below also adds none.
''' </summary>
Public Class SRCRuntimeEventTime
    Inherits BasicRuntimeEventItem


End Class

Public Class ProCRuntimeEventItem
    Inherits SRCRuntimeEventTime

End Class


''' <summary>
''' Inherits the base columns through the two empty classes above and adds program D, cycle and
''' soak.
''' </summary>
Public Class ICCRuntimeEventItem
    Inherits ProCRuntimeEventItem
    Private _Program_D As String
    Private _Cycle As String
    Private _Soak As String

    Public Property Program_D() As String
        Get
            Return _Program_D
        End Get
        Set(ByVal Value As String)
            _Program_D = Value
        End Set
    End Property

    Public Property Cycle() As String
        Get
            Return _Cycle
        End Get
        Set(ByVal Value As String)
            _Cycle = Value
        End Set
    End Property

    Public Property Soak() As String
        Get
            Return _Soak
        End Get
        Set(ByVal Value As String)
            _Soak = Value
        End Set
    End Property


End Class

''' <summary>
''' Inherits all ICC columns, so an ACC row has programs A through F plus cycle and soak.
''' </summary>
Public Class ACCRuntimeEventItem
    Inherits ICCRuntimeEventItem

    Private _Program_E As String
    Private _Program_F As String

    Public Property Program_E() As String
        Get
            Return _Program_E
        End Get
        Set(ByVal Value As String)
            _Program_E = Value
        End Set
    End Property


    Public Property Program_F() As String
        Get
            Return _Program_F
        End Get
        Set(ByVal Value As String)
            _Program_F = Value
        End Set
    End Property
End Class

Public Class RuntimeMatrix
    Inherits CollectionBase
    ''' <summary>
    ''' Returns the base type, so callers need TypeOf checks to reach ICC or ACC columns. An index
    ''' outside 0 to Count - 1 throws.
    ''' </summary>
    Default Public Property item(ByVal index As Integer) As BasicRuntimeEventItem
        Get
            Return CType(InnerList(index), BasicRuntimeEventItem)
        End Get
        Set(ByVal Value As BasicRuntimeEventItem)
            InnerList(index) = Value
        End Set
    End Property

    Public Sub Add(ByRef value As BasicRuntimeEventItem)
        ' Goes through InnerList, so CollectionBase's OnInsert hooks do not run and Nothing is
        ' accepted.
        InnerList.Add(value)
    End Sub

    Public Sub Remove(ByRef obj As BasicRuntimeEventItem)
        ' These row classes do not override Equals, so this removes the first entry that is the
        ' same object; an item not in the list is ignored.
        InnerList.Remove(obj)
    End Sub
End Class
End Namespace
