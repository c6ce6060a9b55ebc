' Typed collection of ETDetailDataPoint objects built on Collection(Of T), so adding, removing and
' indexing come from the base class. The IDataObject members have empty bodies: DataStatus returns
' the enum's default value and ignores assignments, and the refresh and write calls return False
' without touching the database or the items. To save points to the database, call WriteToDB on
' each ETDetailDataPoint.
Imports ControllerEmulation.SharedLib
Namespace CoreFramework
<Serializable()> Public Class ETDetailDataPoints
    Inherits System.Collections.ObjectModel.Collection(Of ETDetailDataPoint)
    Implements ControllerEmulation.SharedLib.IDataObject

    Public Sub New()
    End Sub

#Region "IDataObject Interface"

    ''' <summary>
    ''' Returns the status of the collection.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get

        End Get
        Set(ByVal value As ControllerEmulation.SharedLib.DataStatus_e)


        End Set
    End Property

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB


    End Function

#End Region

End Class
End Namespace
