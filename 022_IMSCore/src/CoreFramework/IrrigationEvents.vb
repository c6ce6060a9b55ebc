' Holds EMUSubEvent objects in the CollectionBase inner list, with a typed indexer, Add, Remove
' and a type-filtering AddRange. The indexer catches every exception in both its getter and
' setter, so a bad index never reaches callers.
Option Explicit On 
Imports System.Data.SqlClient
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Namespace CoreFramework
    Public Class IrrigationEvents
        Inherits CollectionBase

#Region " Properties "
        Default Public Property Item(ByVal iIndex As Integer) As EMUSubEvent
            Get
                Dim o As EMUSubEvent
                Try
                    ' An index outside 0 to Count-1, or an element that is not an EMUSubEvent,
                    ' throws here. The empty catch leaves o unassigned, so its default value is
                    ' returned.
                    o = CType(InnerList.Item(iIndex), EMUSubEvent)
                Catch ex As Exception

                End Try
                Return o
            End Get
            Set(ByVal Value As EMUSubEvent)
                Try
                    InnerList.Item(iIndex) = Value
                Catch ex As Exception

                End Try
            End Set
        End Property
#End Region
#Region " Methods "

        Public Sub Add(ByVal eV As EMUSubEvent)

            InnerList.Add(eV)

        End Sub

        Public Sub Remove(ByVal eV As EMUSubEvent)
            InnerList.Remove(eV)
        End Sub
        Public Sub AddRange(ByVal iCol As ICollection)
            Dim o As Object
            For Each o In iCol
                If TypeOf (o) Is EMUSubEvent Then
                    Add(CType(o, EMUSubEvent))
                End If
            Next
        End Sub

#End Region

    End Class
End Namespace
