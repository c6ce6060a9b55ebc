' Narrows the inherited station-device list to Station objects, sharing its InnerList, and adds
' lookup by local ID and staged deletion. A saved station that is removed is marked ToBeDeleted
' and passed to its controller's DeletedStationList before it leaves the list. An unsaved one is
' simply dropped.
Option Explicit On
Option Strict On
Imports L337Toolkit.mdlGeneral


Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports DraraRen.mdlSharedFunctions
Imports ControllerEmulation
Namespace CoreFramework

<Serializable()> _
Public Class Stations
    Inherits StationDevices
    Implements ControllerEmulation.SharedLib.IDataObject

    ''' <summary>
    ''' This is a separate handler from the one in StationDevices, since that field is private to
    ''' the base class.
    ''' </summary>
    <NonSerialized()> Private eh As New L337Toolkit.UnexpectedExceptionHandler("Stations")

    ''' <summary>
    ''' Hands back the inner ArrayList itself, so changes made to the result change this collection.
    ''' </summary>
    Public Function ToArray() As ArrayList
        Return InnerList
    End Function

    ''' <summary>
    ''' Yields Nothing for a bad index. It also yields Nothing for an element that is not a Station,
    ''' which can get in through the inherited add.
    ''' </summary>
    Default Public Overloads Property item(ByVal index As Integer) As Station
        Get
            Try
                Return CType(InnerList.Item(index), Station)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As Station)
            InnerList.Item(index) = Value
        End Set
    End Property

#Region "Collection specific"
    ''' <summary>
    ''' Returns Nothing when no station has the given LocalID. An element that is not a Station
    ''' makes the loop's cast fail, and that exception goes to the handler.
    ''' </summary>
    Public Function StationFromLocalID(ByVal localID As Integer) As Station
        Try
            Dim s As Station
            For Each s In InnerList
                If s.LocalID = localID Then
                    Return s
                End If
            Next
            Return Nothing  'If the Run Now Selected Station is not found, then return nothing instead of an exception
        Catch ix As IndexOutOfRangeException
            Throw ix
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Function

    Public Overloads Sub add(ByVal value As Station)
        InnerList.Add(value)
    End Sub
    Public Overloads Sub remove(ByVal obj As Station)
        Try
            If obj.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.NewRecord Then
                InnerList.Remove(obj)
            Else
                obj.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ToBeDeleted
                obj.Controller.DeletedStationList.add(obj)
                InnerList.Remove(obj)
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the station out of the list with no status change and no entry in the controller's
    ''' deleted list.
    ''' </summary>
    Public Sub ObjectRemoved(ByRef obj As Station)
        Try
            InnerList.Remove(obj)

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "IDataObject - casting as public"
    Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get

        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)

        End Set
    End Property

    Public Overloads Function RefreshFromDB(ByRef conn As IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Overloads Function RefreshFromDB(ByRef conn As IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Overloads Function WriteToDB(ByRef Conn As IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB

    End Function
#End Region


End Class
End Namespace
