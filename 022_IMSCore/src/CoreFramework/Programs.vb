' Keeps a typed, serializable list of programs, limits how many can be added for each controller
' type, and defers deletion. Add silently ignores a program that would exceed its limit. AddRange
' feeds each ProgramBase through Add, so the same limits apply. Remove marks saved programs
' ToBeDeleted but leaves them listed. WriteToDB then has each program write itself and afterwards
' drops the ones marked ToBeDeleted. Lookup by ID throws ItemNotFoundException when nothing
' matches.
Option Explicit On
Option Strict On
Imports L337Toolkit.mdlGeneral
Imports IMSCore.IMMSEnums

Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports DraraRen.mdlSharedFunctions
Imports System.Data
Namespace CoreFramework
<Serializable()> _
Public Class Programs
    Inherits System.Collections.CollectionBase
    Implements ControllerEmulation.SharedLib.IDataObject

    ''' <summary>
    ''' Marked NonSerialized, so the handler is not carried through serialization with the list.
    ''' </summary>
    <NonSerialized()> Private eh As New L337Toolkit.UnexpectedExceptionHandler("Programs")


    Public Sub New()

    End Sub

#Region "Properties"
    ''' <summary>
    ''' Index -1 yields Nothing. An index at or past Count skips both Returns and so also yields
    ''' Nothing. Any other failure, such as a negative index below -1, is caught and yields Nothing.
    ''' The setter has no such guard.
    ''' </summary>
    Default Public Overloads Property item(ByVal index As Integer) As ProgramBase
        Get
            Try
                If index = -1 Then
                    Return Nothing
                Else
                    If index <= InnerList.Count - 1 Then
                        Return CType(InnerList.Item(index), ProgramBase)
                    End If
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As ProgramBase)
            InnerList.Item(index) = Value
        End Set
    End Property
#End Region

#Region "Collection specific"
    Public Overloads Sub Add(ByRef value As ProgramBase)
        ' The limits compare against the whole list's Count, whatever types it already holds. A
        ' BProgram on an ICC controller fits while fewer than 4 are held, and on ProC or SRC while
        ' fewer than 3. With No_Controller, or with no controller at all, there is no limit, and
        ' any other controller type is never added. A program that is not a BProgram fits while
        ' fewer than 6 are held. Example: with 3 items held, a ProC BProgram is dropped but an ICC
        ' one is added.
        If TypeOf value Is BProgram Then
            If Not value.Controller Is Nothing Then
                If value.Controller.ControllerType = ControllerType_e.ICC_Controller Then
                    If InnerList.Count < 4 Then
                        InnerList.Add(value)
                    End If
                ElseIf value.Controller.ControllerType = ControllerType_e.ProC_Controller Then
                    If InnerList.Count < 3 Then
                        InnerList.Add(value)
                    End If
                ElseIf value.Controller.ControllerType = ControllerType_e.SRC_Controller Then
                    If InnerList.Count < 3 Then
                        InnerList.Add(value)
                    End If
                ElseIf value.Controller.ControllerType = ControllerType_e.No_Controller Then
                    InnerList.Add(value)
                End If
            Else
                InnerList.Add(value)
            End If
        Else
            If InnerList.Count < 6 Then InnerList.Add(value)
        End If
    End Sub

    Public Sub AddRange(ByVal icol As ICollection)
        Dim o As Object
        For Each o In icol
            If TypeOf o Is ProgramBase Then Me.Add(CType(o, ProgramBase))
        Next
    End Sub

    ''' <summary>
    ''' Returns the first program whose ProgramID matches. A miss raises ItemNotFoundException,
    ''' which is rethrown to the caller, while other exceptions go to the handler.
    ''' </summary>
    Public Function GetProgbyID(ByVal id As Integer) As ProgramBase
        Try

            For Each p As ProgramBase In InnerList
                If p.ProgramID = id Then
                    Return p
                End If

            Next p
            'if the program is not found, then throw an Item Not Found exception since this cannot continue.
            Throw New ItemNotFoundException

        Catch inf As ItemNotFoundException
            Throw inf
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Unsaved programs leave the list now. Saved ones stay listed, only flagged, until WriteToDB
    ''' removes them after the write.
    ''' </summary>
    Public Overloads Sub Remove(ByRef obj As ProgramBase)
        Try
            If obj.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.NewRecord Then
                InnerList.Remove(obj)
            Else
                obj.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ToBeDeleted
            End If
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    Public Sub ObjectRemoved(ByRef obj As ProgramBase)
        Try
            InnerList.Remove(obj)
        Catch ex As Exception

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
        Try
            Dim i As Integer
            Dim prog As ProgramBase

            For Each prog In InnerList
                prog.WriteToDB(Conn)
            Next

            ' Reverse order keeps removals from skipping the element that moves into a freed slot.
            For i = InnerList.Count - 1 To 0 Step -1
                prog = CType(InnerList.Item(i), ProgramBase)
                If prog.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ToBeDeleted Then
                    InnerList.Remove(prog)
                End If
            Next
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class
End Namespace
