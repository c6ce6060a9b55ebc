' Keeps a typed, serializable list of NonWaterWindow objects and stages their deletion before a
' database write. Removing a window that was never saved drops it at once. A saved one is marked
' ToBeDeleted, handed to the deleted list of the system, site or controller that owns it, and
' taken out of this list. WriteToDB asks each remaining window to write itself and then drops
' those still marked ToBeDeleted.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports DraraRen.mdlSharedFunctions

Namespace CoreFramework
<Serializable()> _
Public Class NonWaterWindows
    Inherits System.Collections.CollectionBase
    Implements ControllerEmulation.SharedLib.IDataObject


    ''' <summary>
    ''' Casts the stored element. An index outside 0 to Count - 1 makes the inner ArrayList throw,
    ''' and that exception is not caught here.
    ''' </summary>
    Default Public Property item(ByVal index As Integer) As NonWaterWindow
        Get
            Dim nw As NonWaterWindow = CType(InnerList.Item(index), NonWaterWindow)
            Return nw
        End Get
        Set(ByVal value As NonWaterWindow)
            InnerList.Item(index) = value
        End Set
    End Property

#Region "NonWaterWindows collection specifics"

    ''' <summary>
    ''' Appends without any check, so the same window can be added twice.
    ''' </summary>
    Public Sub Add(ByRef value As NonWaterWindow)
        InnerList.Add(value)
    End Sub

    Public Sub remove(ByRef obj As NonWaterWindow)
        Try
            If obj.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.NewRecord Then
                InnerList.Remove(obj)
            Else
                obj.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ToBeDeleted
                ' DeviceType picks which owner receives the window, and DeviceRef is cast to that
                ' owner's type. For any other DeviceType the window is marked ToBeDeleted but
                ' stays here until WriteToDB removes it.
                Select Case obj.DeviceType
                    Case GenericCommManager.mdlDeclarations.DeviceType_e.System
                        CType(obj.DeviceRef, IMMSSystem).DeletedSystemNonWaterWindows.Add(obj)
                        InnerList.Remove(obj)
                    Case GenericCommManager.mdlDeclarations.DeviceType_e.Site
                        CType(obj.DeviceRef, SiteBase).DeletedSiteNonWaterWindows.Add(obj)
                        InnerList.Remove(obj)
                    Case GenericCommManager.mdlDeclarations.DeviceType_e.Controller
                        CType(obj.DeviceRef, ControllerBase).DeletedControllerNonWaterWindows.Add(obj)
                        InnerList.Remove(obj)
                End Select

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Drops the window from the list only, with no status change and no owner bookkeeping. A
    ''' window that is not in the list is left alone.
    ''' </summary>
    Public Sub ObjectRemoved(ByRef obj As NonWaterWindow)
        Try
            InnerList.Remove(obj)
        Catch ex As Exception

        End Try
    End Sub

    Public Property Parent() As GenericCommManager.mdlDeclarations.ISystemDevice
        Get
            Return m_Parent
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.ISystemDevice)
            m_Parent = value
        End Set
    End Property
    Private m_Parent As GenericCommManager.mdlDeclarations.ISystemDevice
#End Region

#Region "IDataObject - casting as public"
    Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get

        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)

        End Set
    End Property

    Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Overloads Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function


    ''' <summary>
    ''' Returns True only when every write and the cleanup finish. After an exception the function
    ''' ends without a Return and so yields False.
    ''' </summary>
    Public Overloads Function WriteToDB(ByRef Conn As IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Try
            Dim i As Integer
            Dim nw As NonWaterWindow

            For Each nw In InnerList
                nw.WriteToDB(Conn)
            Next
            ' Walks backwards so that a removal does not shift an unvisited element into the
            ' current slot. With four items where 1 and 2 are marked, the pass visits 3, removes
            ' 2, then removes 1, and none is skipped.
            For i = InnerList.Count - 1 To 0 Step -1
                nw = CType(InnerList.Item(i), NonWaterWindow)
                If nw.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ToBeDeleted Then
                    InnerList.Remove(nw)
                End If
            Next
            Return True

        Catch ex As Exception

        End Try
    End Function
#End Region

End Class
End Namespace
