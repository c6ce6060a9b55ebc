' Keeps a list of ControllerBase objects that refuses duplicates and offers two kinds of removal:
' SilentRemove simply drops an item, while Remove first records a non-original controller as
' deleted on its site. WriteToDB asks each controller to write itself, then prunes those whose
' status became Deleted. Exceptions in Remove and WriteToDB go to a handler that is rebuilt when
' missing.
Imports L337Toolkit
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib

Namespace CoreFramework
''' <summary>
''' Represents a collection of controller objects which tracks a datastatus_e on removal.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
<System.Runtime.Remoting.Contexts.Synchronization(True)> _
Public Class Controllers
    Inherits System.Collections.Generic.List(Of ControllerBase)
    Implements SharedLib.IDataObject

    ''' <summary>
    ''' Not serialized, so after deserialization this field is Nothing; Remove and WriteToDB
    ''' recreate it before using it.
    ''' </summary>
    <NonSerialized()> _
    Private m_unexHandler As New L337Toolkit.UnexpectedExceptionHandler("Controllers")

    ''' <summary>
    ''' Drops the item without touching its DataStatus or its site's deleted list, and ignores any
    ''' failure during removal.
    ''' </summary>
    Public Sub SilentRemove(ByRef value As ControllerBase)
        If Contains(value) Then
            Try
                MyBase.Remove(value)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Contains compares with Equals, so adding the same controller twice leaves a single entry.
    ''' </summary>
    Public Overloads Sub Add(ByRef value As ControllerBase)
        If Not Contains(value) Then
            MyBase.Add(value)
        End If
    End Sub

    ''' <summary>
    ''' An Original controller is only taken out of the list. Any other status is set to Deleted,
    ''' and the controller is added to its site's DeletedControllers before it leaves this list.
    ''' </summary>
    Public Shadows Sub Remove(ByRef obj As ControllerBase)
        Try
            If (obj.DataStatus = SharedLib.DataStatus_e.Original) Then
                MyBase.Remove(obj)
            Else
                obj.DataStatus = SharedLib.DataStatus_e.Deleted
                obj.Site.DeletedControllers.Add(obj)
                MyBase.Remove(obj)
            End If
        Catch ex As Exception
            If m_unexHandler Is Nothing Then
                m_unexHandler = New L337Toolkit.UnexpectedExceptionHandler("Controllers")
            End If
            m_unexHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Remove, but any exception that escapes Remove's own handler is discarded.
    ''' </summary>
    Public Sub ObjectRemoved(ByRef obj As ControllerBase)
        Try
            Remove(obj)
        Catch ex As Exception

        End Try
    End Sub

    Public Property DataStatus() As SharedLib.DataStatus_e Implements SharedLib.IDataObject.DataStatus
        Get

        End Get
        Set(ByVal value As SharedLib.DataStatus_e)

        End Set
    End Property

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.WriteToDB
        Dim i As Integer
        Dim ctlr As ControllerBase
        Try
            For Each ctlr In Me
                ctlr.WriteToDB(Conn)
            Next
            ' Walks backwards because Remove shifts later items down. For example, with three
            ' items, removing index 1 moves the old index 2 into slot 1, which a forward loop
            ' would step past.
            For i = Count - 1 To 0 Step -1
                ctlr = Me(i)
                If ctlr.DataStatus = SharedLib.DataStatus_e.Deleted Then
                    Remove(ctlr)
                End If
            Next
            Return True
        Catch ex As Exception
            If m_unexHandler Is Nothing Then
                m_unexHandler = New L337Toolkit.UnexpectedExceptionHandler("Controllers")
            End If
            m_unexHandler.HandleException(ex, True)
        End Try
    End Function

End Class
End Namespace
