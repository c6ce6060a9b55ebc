Imports L337Toolkit
Imports ControllerEmulation.SharedLib
Imports System.Data.SqlClient
Imports System.Data
Imports ControllerEmulation

Namespace CoreFramework
''' <summary>
''' Represents a collection of alarm objects curated by a controller object.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Alarms
    Inherits System.Collections.Generic.List(Of Alarm)
    Implements SharedLib.IDataObject

    ''' <summary>
    ''' Excluded from serialization. Deserialization does not run field initializers, so on a
    ''' deserialized list this field is Nothing.
    ''' </summary>
    <NonSerialized()> _
    Private m_unexHandler As New L337Toolkit.UnexpectedExceptionHandler("Alarms")

#Region " constructors / destructors "

#End Region

    ''' <summary>
    ''' Builds an Alarm from raw values, appends it and returns it. AlarmDate and StartTime go
    ''' through CDate using the current culture; text it cannot parse throws InvalidCastException
    ''' and nothing is added.
    ''' </summary>
    Public Overloads Function Add(ByVal AlarmID As Long, _
                                ByVal LocalID As Long, _
                                ByVal ctlr As ControllerBase, _
                                ByVal AlarmType As Long, _
                                ByVal AlarmDate As String, _
                                ByVal StartTime As String, _
                                ByVal Duration As Long, _
                                ByVal CompleteFlag As Boolean, _
                                ByVal NotReadFlag As Boolean) As Alarm
        Dim a As New Alarm
        a.AlarmID = AlarmID
        a.LocalID = LocalID
        a.Controller = ctlr
        a.AlarmType = AlarmType
        a.AlarmDate = CDate(AlarmDate)
        a.StartTime = CDate(StartTime)
        a.Duration = Duration
        a.CompleteFlag = CompleteFlag
        a.NotReadFlag = NotReadFlag
        ' Resolves to the base List.Add(Alarm), not back to this overload, because the argument
        ' list differs.
        Add(a)
        Return a

    End Function
    ''' <summary>
    ''' shadow base implementation which tracks a datastatus_e
    ''' </summary>
    ''' <param name="obj">object to remove from the collection.</param>
    ''' <remarks></remarks>
    Public Shadows Sub Remove(ByRef obj As Alarm)
        ' Only an Original item leaves the list. Any other status keeps the item in the list with
        ' its status set to Deleted. A Nothing argument or any other exception is passed to the
        ' handler.
        Try
            'if the item is a datebase level flag as modified
            If (obj.DataStatus = SharedLib.DataStatus_e.Original) Then
                MyBase.Remove(obj)
            Else
                obj.DataStatus = SharedLib.DataStatus_e.Deleted
            End If
        Catch ex As Exception
            m_unexHandler.HandleException(ex, True)
        End Try
     End Sub

#Region " Properties "
    ''' <summary>
    ''' Part of the IDataObject interface.
    ''' </summary>
    ''' <value>undefined datastatus attribute</value>
    ''' <remarks>not implemented on this object.</remarks>
    Public Property DataStatus() As SharedLib.DataStatus_e Implements SharedLib.IDataObject.DataStatus
        Get

        End Get
        Set(ByVal value As SharedLib.DataStatus_e)

        End Set
    End Property
    ''' <summary>
    ''' Refresh the collection of objects from the database.
    ''' </summary>
    ''' <param name="conn">Instance of a database connection.</param>
    ''' <returns>true if successful, false otherwise</returns>
    ''' <remarks>not implemented on this object.</remarks>
    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

    End Function
    ''' <summary>
    ''' Refresh the collections of objects from the database.
    ''' </summary>
    ''' <param name="conn">An initialized database connection</param>
    ''' <param name="getParam">An optional parameter which can be of any specified type and used by the method.</param>
    ''' <returns>true if successful, false otherwise</returns>
    ''' <remarks>Not Implemented on this object Inherited from IDataObject.</remarks>
    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

    End Function
    ''' <summary>
    ''' Writes the elements of the collection to the database.
    ''' </summary>
    ''' <param name="Conn">An initialized database connection</param>
    ''' <returns>True if successful, false otherwise</returns>
    ''' <remarks>Not implemented on this object Inherited from IDataObject.</remarks>
    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.WriteToDB

    End Function
#End Region

End Class
End Namespace
