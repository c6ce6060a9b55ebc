' Models a named entry that holds one overall eACCSensorResponse plus one response for each of
' four sensors, and a list type that stores such entries by position. Entries are plain mutable
' holders with no validation: callers fill them through the constructor or the properties and then
' Add them to the matrix. The matrix keeps insertion order and only appends, indexes, replaces and
' removes entries.
Option Strict On
Option Explicit On

Imports IMSCore.IMMSEnums

Public Class ACCSensorRespbyProgram
    Private mResponse As eACCSensorResponse
    Private mName As String
    Private mSR1 As eACCSensorResponse
    Private mSR2 As eACCSensorResponse
    Private mSR3 As eACCSensorResponse
    Private mSR4 As eACCSensorResponse

    ''' <summary>
    ''' Only the overall response is set here. Name stays Nothing and the four sensor fields keep
    ''' the enum's zero value.
    ''' </summary>
    Public Sub New(ByVal sr As eACCSensorResponse)
        mResponse = sr
    End Sub

    ''' <summary>
    ''' No property writes mResponse, so an entry built this way keeps the enum's zero value for
    ''' ToString for its whole life.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Shows only the overall response, not Name or the sensor values, so entries with equal
    ''' responses display identically.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mResponse.ToString
    End Function

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Public Property Sensor1() As eACCSensorResponse
        Get
            Return mSR1
        End Get
        Set(ByVal Value As eACCSensorResponse)
            mSR1 = Value
        End Set
    End Property

    Public Property Sensor2() As eACCSensorResponse
        Get
            Return mSR2
        End Get
        Set(ByVal Value As eACCSensorResponse)
            mSR2 = Value
        End Set
    End Property

    Public Property Sensor3() As eACCSensorResponse
        Get
            Return mSR3
        End Get
        Set(ByVal Value As eACCSensorResponse)
            mSR3 = Value
        End Set
    End Property

    Public Property Sensor4() As eACCSensorResponse
        Get
            Return mSR4
        End Get
        Set(ByVal Value As eACCSensorResponse)
            mSR4 = Value
        End Set
    End Property

End Class

Public Class ACCSensorRespbyProgramMatrix
    Inherits CollectionBase

    Public Sub New()

    End Sub

    ''' <summary>
    ''' An index outside 0 to Count-1 makes the underlying list throw. Setting replaces the entry in
    ''' place without changing Count.
    ''' </summary>
    Default Public Property Item(ByVal idx As Integer) As ACCSensorRespbyProgram
        Get
            Return CType(Me.InnerList.Item(idx), ACCSensorRespbyProgram)
        End Get

        Set(ByVal Value As ACCSensorRespbyProgram)
            Me.InnerList.Item(idx) = Value
        End Set
    End Property

#Region "public method"

    Public Sub Add(ByRef val As ACCSensorRespbyProgram)
        InnerList.Add(val)
    End Sub

    ''' <summary>
    ''' Matching uses Equals, which this entry class does not override, so only the same instance is
    ''' removed. An absent entry is ignored.
    ''' </summary>
    Public Sub Remove(ByRef obj As ACCSensorRespbyProgram)
        InnerList.Remove(obj)
    End Sub

#End Region

End Class
