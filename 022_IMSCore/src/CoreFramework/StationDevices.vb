' Keeps a serializable list of station devices typed by the IStationDevice interface, and serves
' as the base list that Stations builds on.
Option Explicit On
Option Strict On

Imports DraraRen.mdlSharedFunctions
Imports System.Data.Odbc
Imports ControllerEmulation
Namespace CoreFramework
<Serializable()> _
Public Class StationDevices
    Inherits System.Collections.CollectionBase

    <NonSerialized()> Private eh As New L337Toolkit.UnexpectedExceptionHandler("Stations")

    Default Public Overloads Property item(ByVal index As Integer) As IStationDevice
        Get
            Dim sd As IStationDevice = CType(InnerList.Item(index), IStationDevice)
            Return sd
        End Get
        Set(ByVal Value As IStationDevice)
            InnerList.Item(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Matches on RowNumber, not on a local ID, and returns the first hit. A miss raises
    ''' IndexOutOfRangeException, which is rethrown to the caller. The handler is recreated first if
    ''' it came back as Nothing, as a NonSerialized field does after deserialization.
    ''' </summary>
    Public Function StationDeviceFromStationNumber(ByVal localID As Integer) As IStationDevice
        Try
            Dim sd As IStationDevice
            For Each sd In InnerList
                If sd.RowNumber = localID Then
                    Return sd
                End If
            Next
            'if the station is not found, then throw an index out of range exception
            Throw New IndexOutOfRangeException

        Catch iof As IndexOutOfRangeException
            Throw iof
        Catch ex As Exception
            If eh Is Nothing Then eh = New L337Toolkit.UnexpectedExceptionHandler("Stations")
            eh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Skips elements that are not IStationDevice. Any exception, including one from a Nothing
    ''' vals, ends the loop quietly and keeps whatever was already added.
    ''' </summary>
    Public Sub AddRange(ByVal vals As ICollection)
        Dim o As Object
        Try

            For Each o In vals
                If TypeOf o Is IStationDevice Then Me.add(CType(o, IStationDevice))


            Next

        Catch ex As Exception

        End Try
    End Sub

    Public Sub add(ByVal value As IStationDevice)
        InnerList.Add(value)
    End Sub

    Public Sub remove(ByVal obj As IStationDevice)
        InnerList.Remove(obj)
    End Sub
End Class
End Namespace
