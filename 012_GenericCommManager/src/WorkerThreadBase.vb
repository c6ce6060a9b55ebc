' Runs a communication command on its own thread and lets that thread call members on an
' ISynchronizeInvoke owner such as a form. WorkerThreadBase stores two arguments, starts its
' single Thread and passes the arguments to the subclass's OnStart. Its InvokeMember helper calls
' members through reflection and marshals to the owner's thread when needed. ACCCommThread's
' OnStart runs the comm server's command and then keeps that server in CommSVR.
Option Strict On
Imports System
Imports System.ComponentModel
Imports System.Reflection
Imports System.Threading
Imports DraraRen
Imports L337Toolkit

Public MustInherit Class WorkerThreadBase

#Region " Fields "

    Private _argument As Object

    Private _argument2 As Object

    ''' <summary>
    ''' The thread is created along with the instance, and a Thread can start only once. A second
    ''' call to Start therefore throws ThreadStateException.
    ''' </summary>
    Private _Thread As New Threading.Thread(AddressOf Me.StartThread)

    Private _synchronizingObject As ISynchronizeInvoke

#End Region

#Region " Properties "

    Public ReadOnly Property Thread() As Thread
        Get
            Return _Thread
        End Get
    End Property

    Public Property SynchronizingObject() As System.ComponentModel.ISynchronizeInvoke
        Get
            Return _synchronizingObject
        End Get
        Set(ByVal Value As System.ComponentModel.ISynchronizeInvoke)
            _synchronizingObject = Value
        End Set
    End Property

#End Region

#Region " Methods "

    Public Sub Start(ByVal argument As Object, ByVal argument2 As Object)

        ' Both arguments are stored before Thread.Start, so StartThread reads them on the new
        ' thread.
        _argument = argument
        _argument2 = argument2
        Thread.Start()

    End Sub

    Private Sub StartThread()

        OnStart(_argument, _argument2)

    End Sub

    Protected MustOverride Sub OnStart( _
    ByVal argument1 As Object, ByVal argument2 As Object)

    Private Delegate Function InvokeMemberDelegate( _
    ByVal type As Type, _
    ByVal name As String, _
    ByVal invokeAtt As BindingFlags, _
    ByVal target As Object, _
    ByVal args() As Object) As Object

    Protected Function InvokeMember( _
    ByVal type As System.Type, _
    ByVal name As String, _
    ByVal invokeAtt As BindingFlags, _
    ByVal target As Object, _
    ByVal args() As Object) As Object

        Try

            ' The member is called directly when there is no owner or the caller is already on the
            ' owner's thread. A Nothing binder selects reflection's default binder.
            If _synchronizingObject Is Nothing OrElse Not _synchronizingObject.InvokeRequired Then

                Return type.InvokeMember( _
                name, _
                invokeAtt, _
                Nothing, _
                target, _
                args)

            Else

                ' Invoke blocks while the owner's thread runs this same method. There
                ' InvokeRequired is False, so the recursion takes the direct branch once.
                Dim d As New InvokeMemberDelegate(AddressOf InvokeMember)

                ' The five elements follow the parameter order of InvokeMemberDelegate.
                Dim myargs(4) As Object
                myargs(0) = type
                myargs(1) = name
                myargs(2) = invokeAtt
                myargs(3) = target
                myargs(4) = args

                Return _synchronizingObject.Invoke(d, myargs)

            End If

        Catch ex As Exception
            ' A bare Throw keeps the original stack trace.
            Throw
        End Try

    End Function

#End Region


End Class

Public Class ACCCommThread
    Inherits WorkerThreadBase
    Private _ex As New UnexpectedExceptionHandler("CommThreading")

    Private _commSVR As IACCComServer

    Public Sub New()
        MyBase.new()
    End Sub

    Protected Overloads Overrides Sub OnStart(ByVal argument As Object, ByVal argument2 As Object)
        ' The first argument is ignored. The command runs on this worker thread and blocks it
        ' until the command returns.
        If TypeOf (argument2) Is ICommServer Then
            Dim obj As ICommServer = CType(argument2, ICommServer)
            obj.ExecuteCommCommand()
        End If
        ' The cast runs after the command, so CommSVR is set only after ExecuteCommCommand
        ' returns. An argument2 that does not implement IACCComServer throws InvalidCastException
        ' on the worker thread.
        _commSVR = CType(argument2, IACCComServer)

    End Sub


    Public Property CommSVR() As IACCComServer
        Get
            Return Me._commSVR
        End Get
        Set(ByVal Value As IACCComServer)
            Me._commSVR = Value
        End Set
    End Property

End Class
