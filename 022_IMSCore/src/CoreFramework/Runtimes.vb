' Keeps an ordered, serializable list of RuntimeBase objects and tracks removals against each
' runtime's database state. Remove checks DataStatus: a NewInDB runtime is simply dropped, while
' any other is flagged Deleted and added to its program's DeletedRuntimes before leaving the list.
' ObjectRemoved drops an entry without touching its status. Errors in both methods go to the
' shared UnexpectedExceptionHandler.
Imports ControllerEmulation
Imports System.Data.SqlClient
Imports DraraRen
Imports System.Data.OleDb
Imports L337Toolkit
Imports ControllerEmulation.SharedLib
Namespace CoreFramework
    <Serializable()> _
    Public Class Runtimes
        Inherits CollectionBase
        Implements IDataObject
#Region " Class Members "
        <NonSerialized()> _
        Private uT As UnexpectedExceptionHandler = _
                New UnexpectedExceptionHandler("Runtimes")

#End Region
#Region " Methods "
        Public Overridable Sub Add(ByVal rt As RuntimeBase)

            InnerList.Add(rt)
        End Sub
        Public Sub Insert(ByVal iIndex As Integer, ByVal value As RuntimeBase)
            InnerList.Insert(iIndex, value)
        End Sub
        ''' <summary>
        ''' Returns the ArrayList position boxed as Object, or -1 when value is not in the list.
        ''' </summary>
        Public Function IndexOf(ByVal value As Object) As Object
            Dim o As Object
            o = InnerList.IndexOf(value)

            Return o
        End Function
        Public Sub AddRange(ByVal icol As ICollection)
            InnerList.AddRange(icol)
        End Sub
        Public Overridable Sub Remove(ByVal obj As RuntimeBase)

            Try
                If obj.DataStatus = DataStatus_e.NewInDB Then
                    InnerList.Remove(obj)

                Else

                    obj.DataStatus = DataStatus_e.Deleted
                    ' obj.Program is cast to ProgramBase, so a Program of another type or Nothing
                    ' throws here and the catch passes it to uT. The runtime then stays in this
                    ' list even though it is already marked Deleted.
                    CType(obj.Program, ProgramBase).DeletedRuntimes.Add(obj)
                    InnerList.Remove(obj)
                End If
            Catch ex As Exception
                uT.HandleException(ex) 
            End Try
        End Sub
        Public Sub ObjectRemoved(ByRef obj As RuntimeBase)
            Try
                InnerList.Remove(obj)

            Catch ex As Exception
                uT.HandleException(ex, True)
            End Try
        End Sub
        ''' <summary>
        ''' Uses the default comparer, so every element must implement IComparable or ArrayList.Sort
        ''' throws.
        ''' </summary>
        Public Sub Sort()
            InnerList.Sort()
        End Sub
        Default Public Overridable Property Item(ByVal iIndex As Integer) As RuntimeBase

            Get
                Dim o As RuntimeBase


                Try
                    ' An index at or past Count gives Nothing. A negative index throws inside
                    ' InnerList.Item, and the catch also returns Nothing, so with 3 items both
                    ' Item(3) and Item(-1) yield Nothing.
                    If iIndex <= InnerList.Count - 1 Then
                        o = CType(InnerList.Item(iIndex), RuntimeBase)
                    Else
                        o = Nothing
                    End If

                Catch ex As Exception
                    Return Nothing
                End Try

                Return o
            End Get
            Set(ByVal Value As RuntimeBase)
                ' The setter has no such guard, so an out-of-range index throws to the caller.
                InnerList.Item(iIndex) = Value
            End Set
        End Property

#End Region
#Region " IDataObject Implementation "
        Public Property DataStatus() As DataStatus_e Implements IDataObject.DataStatus
            Get

            End Get
            Set(ByVal Value As DataStatus_e)

            End Set
        End Property
        Public Function RefreshFromDB(ByRef conn As IDbConnection) As Boolean Implements IDataObject.RefreshFromDB

        End Function
        Public Function RefreshFromDB(ByRef conn As IDbConnection, ByVal getParam As Object) As Boolean Implements IDataObject.RefreshFromDB

        End Function
        Public Function WriteToDB(ByRef Conn As IDbConnection) As Boolean Implements IDataObject.WriteToDB

        End Function
        
#End Region

    End Class
 
End Namespace
