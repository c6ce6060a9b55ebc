' Keeps a typed, serializable list of Sensor objects with plain add and remove. Unlike the other
' collections here, removal takes a sensor out at once without marking it for deletion or passing
' it to an owner.
Option Explicit On
Option Strict On

Imports DraraRen.mdlSharedFunctions
Imports System.Data

Namespace CoreFramework
<Serializable()> _
Public Class Sensors
    Inherits System.Collections.CollectionBase
    Implements ControllerEmulation.SharedLib.IDataObject


    ''' <summary>
    ''' Any failure in the lookup or the cast, such as an out-of-range index, is caught and yields
    ''' Nothing instead of an exception.
    ''' </summary>
    Default Public Overloads Property item(ByVal index As Integer) As Sensor
        Get
            Try
                Return CType(InnerList.Item(index), Sensor)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As Sensor)
            InnerList.Item(index) = Value
        End Set
    End Property


#Region "Collection specific"
    Public Overloads Sub add(ByVal value As Sensor)
        InnerList.Add(value)
    End Sub

    ''' <summary>
    ''' A Nothing collection adds nothing, and elements that are not Sensor objects are skipped
    ''' without error.
    ''' </summary>
    Public Sub AddRange(ByVal icol As ICollection)
        Dim o As Object
        If Not icol Is Nothing Then
            For Each o In icol
                If TypeOf o Is Sensor Then Me.add(CType(o, Sensor))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the first element equal to obj. A sensor that is not in the list is ignored.
    ''' </summary>
    Public Overloads Sub remove(ByVal obj As Sensor)
        InnerList.Remove(obj)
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
