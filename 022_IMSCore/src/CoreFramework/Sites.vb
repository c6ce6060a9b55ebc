' Keeps a typed, serializable list of sites together with a separately held current site. Removing
' a saved site marks it ToBeDeleted, registers it in its system's DeletedSystemSites and takes it
' out of the list, while an unsaved site is simply removed. WriteToDB opens its own SQL Server
' connection, has each listed site write itself through it, then drops sites still marked
' ToBeDeleted.
Option Explicit On
Option Strict On
Imports L337Toolkit.mdlGeneral
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports DraraRen.mdlSharedFunctions
Imports DraraRen
Imports System.Data
Imports GenericCommManager.mdlApplicationFeatures


Namespace CoreFramework
<Serializable(), System.Runtime.Remoting.Contexts.Synchronization(True)> _
Public Class Sites
    Inherits System.Collections.CollectionBase
    Implements ControllerEmulation.SharedLib.IDataObject

#Region "Declarations"
    Private eh As New L337Toolkit.UnexpectedExceptionHandler("Sites")
    Private CurrSite As SiteBase
#End Region

#Region "Collection Specifics"

#Region "Property - standard"
    Public Function IndexOf(ByVal obj As SiteBase) As Integer
        Return Me.InnerList.IndexOf(obj)
    End Function
    Default Public Property item(ByVal index As Integer) As SiteBase
        Get
            Dim site As SiteBase = CType(InnerList.Item(index), SiteBase)
            Return site
        End Get
        Set(ByVal Value As SiteBase)
            InnerList.Item(index) = Value
        End Set
    End Property


    ''' <summary>
    ''' Orders the list by the sites' own IComparable comparison. An exception from the sort is
    ''' caught here, and the caller gets no sign of it.
    ''' </summary>
    Public Sub Sort()
        Try
            Me.InnerList.Sort()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Add, Remove, Object Removed"
    Public Sub Add(ByRef value As SiteBase)
        InnerList.Add(value)
    End Sub

    Public Sub Remove(ByRef obj As SiteBase)
        Try
            If obj.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.NewRecord Then
                InnerList.Remove(obj)
            Else
                obj.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ToBeDeleted
                ' The site's own System object receives it, so obj.System must be set for any
                ' saved site. A failure here goes to the handler.
                obj.System.DeletedSystemSites.Add(obj)
                ObjectRemoved(obj)
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    Public Sub ObjectRemoved(ByRef obj As SiteBase)
        Try
            InnerList.Remove(obj)
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Current Site Properties"
    ''' <summary>
    ''' A plain stored reference, not tied to the list. Removing the site does not clear it, and it
    ''' may hold a site that was never added.
    ''' </summary>
    Public Property CurrentSite() As SiteBase
        Get
            Return CurrSite
        End Get
        Set(ByVal Value As SiteBase)
            CurrSite = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 110 boxed as Object. Add in this class does not check it.
    ''' </summary>
    Public Shared ReadOnly Property MaxNumSites() As Object
        Get
            Return 110
        End Get
    End Property
#End Region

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
        Try
            Dim i As Integer
            Dim site As SiteBase
            ' The Conn argument is not used. A new connection is built from the current connection
            ' string and disposed at the end of the Using block. If opening fails, the handler is
            ' called and the loop below still runs.
            Using sqlConn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                Try
                    If sqlConn.State <> ConnectionState.Open Then sqlConn.Open()
                Catch ex As Exception
                    eh.HandleException(ex, True)
                End Try

                For Each site In InnerList
                    site.WriteToDB(sqlConn)
                Next
                ' Sites removed through Remove are already gone, so this pass drops only those
                ' marked ToBeDeleted some other way. It runs backwards so that no element is
                ' skipped.
                For i = InnerList.Count - 1 To 0 Step -1
                    site = CType(InnerList.Item(i), SiteBase)
                    If site.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ToBeDeleted Then
                        InnerList.Remove(site)
                    End If
                Next
            End Using
            Return True
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Function
#End Region

End Class
End Namespace
