' Keeps Plant objects in the untyped CollectionBase inner list and deletes them in two stages.
' remove takes a plant that was never saved out of the list straight away, but only marks a stored
' plant as DeletePending. WriteToDB then asks each plant to save itself and afterwards strips the
' DeletePending plants from the list. ObjectRemoved removes a plant without checking its status,
' and GetByID does a linear search on PlantID.
Imports IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess


Imports ControllerEmulation.SharedLib


Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports IMSCore.IMMSSQLDBAccess

Namespace CoreFramework
''' <summary>
''' Holds a collection of IMMS plants.
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class Plants
    Inherits System.Collections.CollectionBase
    Implements ControllerEmulation.SharedLib.IDataObject

    <NonSerialized()> Private m_errorHandler As New L337Toolkit.UnexpectedExceptionHandler("Plants")

    Default Public Property Item(ByVal index As Integer) As Plant
        Get
            Dim tmp As Plant
            ' CType throws if something other than a Plant was placed in the inner list. An index
            ' out of range makes the underlying ArrayList throw ArgumentOutOfRangeException.
            tmp = CType(Me.InnerList.Item(index), Plant)
            Return tmp
        End Get
        Set(ByVal value As Plant)
            Me.InnerList.Item(index) = value
        End Set
    End Property

    'END INDEXED PROPERTY FOR THE COLLECTION

    Public Sub Add(ByRef value As Plant)
        ' This method allows you to add items to the collection
        Me.InnerList.Add(CObj(value))


    End Sub

    Public Sub remove(ByRef obj As Plant)
        Try

            ' A NewData plant has no database row yet, so it can leave the list at once. Any other
            ' plant stays in the list until WriteToDB has run its delete.
            If obj.DataStatus = DataStatus_e.NewData Then
                Me.InnerList.Remove(CObj(obj))

            Else
                ' Plant's DataStatus setter also sets the parent system to Modified. If the
                ' plant's SystemObj is Nothing, that setter throws, and the exception goes to the
                ' error handler here.
                obj.DataStatus = DataStatus_e.DeletePending

            End If
        Catch ex As Exception
            m_errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub ObjectRemoved(ByRef obj As Plant)
        Try
            'It is safe to actually remove the item now.
            Me.InnerList.Remove(CObj(obj))
        Catch ex As Exception
            m_errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Public ReadOnly Property GetByID(ByVal ID As Integer) As Plant
        Get
            Try

                ' Returns the first match, so when PlantIDs are duplicated the later plants cannot
                ' be found here. When nothing matches, ItemNotFoundException is rethrown to the
                ' caller. Any other exception goes to the handler, and the property then returns
                ' Nothing.
                For Each currentPlant As Plant In InnerList
                    If currentPlant.PlantID = ID Then
                        Return currentPlant
                    End If
                Next

                Throw New ItemNotFoundException
            Catch inf As ItemNotFoundException
                Throw inf
            Catch ex As Exception
                m_errorHandler.HandleException(ex, True)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the status of the plant collection.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get

        End Get
        Set(ByVal value As ControllerEmulation.SharedLib.DataStatus_e)
        End Set
    End Property

    Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

        Try

        Catch ex As Exception

        End Try

    End Function

    Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Function WriteToDB(ByRef Conn As IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Dim idx As Integer

        Dim pl As Plant

        Try


            ' Plant.WriteToDB catches its own exceptions and returns False. That result is ignored
            ' here, so one failing plant does not stop the loop.
            For Each pl In Me.InnerList
                pl.WriteToDB(Conn)
            Next

            ' Walks the list backwards so a removal does not shift the indexes still to be
            ' visited. For example, with three plants, removing index 2 leaves indexes 1 and 0
            ' where they were. A DeletePending plant is removed whatever its own WriteToDB
            ' returned.
            For idx = Me.InnerList.Count - 1 To 0 Step -1
                pl = CType(Me.InnerList.Item(idx), Plant)
                If pl.DataStatus = DataStatus_e.DeletePending Then
                    Me.InnerList.Remove(CObj(pl))

                End If
            Next

            Return True
        Catch ex As Exception
            m_errorHandler.HandleException(ex, True)
            Return False
        End Try

    End Function
End Class
End Namespace
