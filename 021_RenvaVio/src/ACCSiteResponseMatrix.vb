' Describes a named site entry that assigns a SensorTypes_e value to each of four slots, and a
' positional list of such entries. A new item has Name Nothing and all four slots at the enum's
' zero value until they are set. The matrix appends, indexes, replaces and removes entries in
' insertion order without checks.
Option Strict On
Option Explicit On

Imports IMSCore.IMMSEnums
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports IMSCore

Public Class ACCSiteResponseItem
    Private mName As String
    Private mSSR1 As SensorTypes_e
    Private mSSR2 As SensorTypes_e
    Private mSSR3 As SensorTypes_e
    Private mSSR4 As SensorTypes_e

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Public Property SSR1() As SensorTypes_e
        Get
            Return mSSR1
        End Get
        Set(ByVal Value As SensorTypes_e)
            mSSR1 = Value
        End Set
    End Property

    Public Property SSR2() As SensorTypes_e
        Get
            Return mSSR2
        End Get
        Set(ByVal Value As SensorTypes_e)
            mSSR2 = Value

        End Set
    End Property

    Public Property SSR3() As SensorTypes_e
        Get
            Return mSSR3
        End Get
        Set(ByVal Value As SensorTypes_e)
            mSSR3 = Value
        End Set
    End Property

    Public Property SSR4() As SensorTypes_e
        Get
            Return mSSR4
        End Get
        Set(ByVal Value As SensorTypes_e)
            mSSR4 = Value
        End Set
    End Property
End Class

Public Class ACCSiteResponseMatrix
    Inherits CollectionBase

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The index must be between 0 and Count-1, otherwise the underlying list throws. Setting
    ''' overwrites that position in place.
    ''' </summary>
    Default Public Property item(ByVal idx As Integer) As ACCSiteResponseItem
        Get
            Return CType(Me.InnerList.Item(idx), ACCSiteResponseItem)
        End Get

        Set(ByVal Value As ACCSiteResponseItem)
            Me.InnerList.Item(idx) = Value
        End Set
    End Property

#Region "public method"

    ''' <summary>
    ''' Goes straight to InnerList, so CollectionBase's OnInsert and OnValidate hooks are not called
    ''' and Nothing is accepted.
    ''' </summary>
    Public Sub Add(ByVal val As ACCSiteResponseItem)
        InnerList.Add(val)
    End Sub

    ''' <summary>
    ''' Removes the first entry that Equals obj. Because ACCSiteResponseItem keeps reference
    ''' equality, a different instance with the same values stays, and a missing item is silently
    ''' ignored.
    ''' </summary>
    Public Sub Remove(ByVal obj As ACCSiteResponseItem)
        InnerList.Remove(obj)
    End Sub

#End Region



End Class
