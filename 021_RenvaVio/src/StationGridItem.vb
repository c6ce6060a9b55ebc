' Holds one grid row of station settings, mostly as strings, plus a typed list of such rows. Each
' string setter ignores input that is blank after trimming, so a previous value survives an empty
' cell. Flow reads "0" until it is set, while the other backing fields read Nothing.
' StationGridItems wraps a CollectionBase list so rows are read, replaced, added and removed as
' StationGridItem without casts at the call site.
Option Compare Text
#Region " Options/Includes"
Option Strict On
Option Explicit On

#End Region '/ Options/Includes

Public Class StationGridItem

#Region " Private Declarations "

    Private txtCycle As String
    Private txtSoak As String
    ''' <summary>
    ''' Flow is the only backing field with a starting value, so the Flow getter returns "0" on a
    ''' new item.
    ''' </summary>
    Private txtFlow As String = "0"
    Private txtFlowDesignation As String
    Private txtFlowUnits As String
    Private txtFlowLimit As String
    Private txtAlarmDelay As String

#End Region

#Region " Public Properties "

    Public Property FormattedID() As String
    Public Property Name() As String
    Public Property MasterValve() As Boolean
    Public Property MasterValve2() As Boolean
    Public Property Cycle() As String
        Get
            Return Me.txtCycle
        End Get
        Set(ByVal value As String)
            ' Input that is empty or whitespace after Trim is dropped, so setting "  " keeps the
            ' old value; a kept value is stored untrimmed. A Nothing value reaches Trim, so
            ' callers must pass a string. The setters below follow the same rule.
            If value.Trim() <> "" Then
                Me.txtCycle = value
            End If
        End Set
    End Property
    Public Property Soak() As String
        Get
            Return Me.txtSoak
        End Get
        Set(ByVal value As String)
            If value.Trim() <> "" Then
                Me.txtSoak = value
            End If
        End Set
    End Property

    Public Property Flow() As String
        Get
            Return Me.txtFlow
        End Get
        Set(ByVal value As String)
            If value.Trim() <> "" Then
                Me.txtFlow = value
            End If
        End Set
    End Property

    Public Property FlowDesignation() As String
        Get
            Return Me.txtFlowDesignation
        End Get
        Set(ByVal value As String)
            If value.Trim() <> "" Then
                Me.txtFlowDesignation = value
            End If
        End Set
    End Property

    Public Property FlowUnits() As String
        Get
            Return Me.txtFlowUnits
        End Get
        Set(ByVal value As String)
            If value.Trim() <> "" Then
                Me.txtFlowUnits = value
            End If
        End Set
    End Property
    Public Property FlowLimit() As String
        Get
            Return Me.txtFlowLimit
        End Get
        Set(ByVal value As String)
            If value.Trim() <> "" Then
                Me.txtFlowLimit = value
            End If
        End Set
    End Property
    Public Property AlarmDelay() As String
        Get
            Return Me.txtAlarmDelay
        End Get
        Set(ByVal value As String)
            If value.Trim() <> "" Then
                Me.txtAlarmDelay = value
            End If
        End Set
    End Property


#End Region

End Class

Public Class StationGridItems
    Inherits System.Collections.CollectionBase

    Default Public Property Item(ByVal index As Integer) As StationGridItem
        Get
            ' An index outside 0 to Count-1 makes the underlying list raise
            ' ArgumentOutOfRangeException.
            Return CType(List(index), StationGridItem)
        End Get
        Set(ByVal value As StationGridItem)
            List(index) = value
        End Set
    End Property

    ''' <summary>
    ''' The value is appended at the end; the same item can be added more than once.
    ''' </summary>
    Public Sub Add(ByRef value As StationGridItem)
        List.Add(value)
    End Sub

    ''' <summary>
    ''' Only the first matching entry is removed; an item not in the list makes CollectionBase raise
    ''' ArgumentException.
    ''' </summary>
    Public Sub Remove(ByRef obj As StationGridItem)
        List.Remove(obj)
    End Sub

End Class
