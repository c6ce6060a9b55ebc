' Holds one grid row as six plain get/set properties over private fields: four strings and two
' integer counts. There is no validation and no change notification. HomeScreenGridItems gathers
' these rows in a list that adds nothing to Collection(Of T).
Imports System.Collections.ObjectModel


Namespace CoreFramework
Public Class HomeScreenGridItem

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(ByVal Value As String)
            _Type = Value
        End Set
    End Property

    ''' <summary>
    ''' There is no range check, so negative or zero counts are stored as given.
    ''' </summary>
    Public Property Sensors() As Integer
        Get
            Return _Sensors
        End Get
        Set(ByVal Value As Integer)
            _Sensors = Value
        End Set
    End Property

    Public Property Alarms() As Integer
        Get
            Return _Alarms
        End Get
        Set(ByVal Value As Integer)
            _Alarms = Value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal Value As String)
            _Status = Value
        End Set
    End Property

    ''' <summary>
    ''' Changed is a String, not a Boolean, so any text, including Nothing, is kept unchanged.
    ''' </summary>
    Public Property Changed() As String
        Get
            Return _Changed
        End Get
        Set(ByVal Value As String)
            _Changed = Value
        End Set
    End Property

    ''' <summary>
    ''' The string fields stay Nothing and the integer fields stay 0 until their setters run.
    ''' </summary>
    Private _Name As String
    Private _Type As String
    Private _Sensors As Integer
    Private _Alarms As Integer
    Private _Status As String
    Private _Changed As String

End Class

''' <summary>
''' The base Collection accepts Nothing and duplicate items and indexes them from 0.
''' </summary>
Public Class HomeScreenGridItems
    Inherits Collection(Of HomeScreenGridItem)

End Class
End Namespace
