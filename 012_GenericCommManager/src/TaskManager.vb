' Triggers due tasks once a minute. A System.Timers.Timer elapses every 60 seconds, and each tick
' runs CheckStatus, which asks every user task and then every system task whether it is due.
' CheckStatus raises PerformTask for each due task. The manager never runs a task itself; handlers
' of PerformTask do the work. The constructor binds the timer to the caller's ISynchronizeInvoke
' object, so ticks and handlers run on that object's thread. Nothing is checked until StartTimer
' is called.
Option Strict On
Imports System.Timers.Timer
Imports L337Toolkit

Public Class TaskManager
    Private _ex As New UnexpectedExceptionHandler("CommMGR")


    ''' <summary>
    ''' The 60000 ms period matches the whole-minute resolution of IsOKForLaunch.
    ''' </summary>
    Private WithEvents m_tmr As New Timers.Timer(60000)
    Private m_interval As Integer = 60000
    Private m_systemTasks As New Tasks
    Private m_usertasks As New Tasks
#Region "Events"
    Public Event PerformTask(ByVal sender As Object, ByVal tsk As BasicTask)

#End Region
#Region "Class Level Properties"
    ''' <summary>
    ''' Each task whose Parent is this manager reads this value as the divisor of its sync spacing.
    ''' </summary>
    Private _SyncIntervalFactor As Integer = 1
    Public Property SyncIntervalFactor() As Integer
        Get
            Return _SyncIntervalFactor
        End Get
        Set(ByVal Value As Integer)
            _SyncIntervalFactor = Value
        End Set
    End Property
    Private _synchronizingObject As Object
    ''' <summary>
    ''' The setter only changes the field. The timer keeps whatever object the constructor gave it.
    ''' </summary>
    Public Property SynchronizingObject() As Object
        Get
            Return _synchronizingObject
        End Get
        Set(ByVal Value As Object)
            Me._synchronizingObject = Value
        End Set
    End Property
    Public ReadOnly Property HasStarted() As Boolean
        Get
            Try
                If Me.m_tmr IsNot Nothing Then
                    Return Me.m_tmr.Enabled()
                End If
            Catch ex As Exception

            End Try
        End Get
    End Property

#End Region
#Region " Class Level Functions and Subs "
    Public Sub StartTimer()
        Try
            ' Because of this guard, calling StartTimer again while the timer runs has no effect.
            If Not Me.m_tmr.Enabled() Then
                Me.m_tmr.Start()
            End If
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
    Public Sub StopTimer()
        Try
            Me.m_tmr.Stop()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region "Class Level Properties"
    Public Property UserTasks() As Tasks
        Get
            Return Me.m_usertasks
        End Get
        Set(ByVal Value As Tasks)
            Me.m_usertasks = Value
        End Set
    End Property

    Public Property SystemTasks() As Tasks
        Get
            Return Me.m_systemTasks
        End Get
        Set(ByVal Value As Tasks)
            Me.m_systemTasks = Value
        End Set
    End Property
#End Region
    Public Sub CheckStatus()
        Try
            ' While archiving is active the whole tick is skipped, and tasks that were due in that
            ' minute are not raised later.
            If ApplicationFeaturesManager.ArchivingDB = True Then Exit Sub
            Dim t As BasicTask
            ' User tasks are raised before system tasks. Each handler runs inside RaiseEvent, so a
            ' slow handler delays the checks that follow it.
            For Each t In Me.m_usertasks
                If t.IsOKForLaunch(t.StartTime) Then
                    RaiseEvent PerformTask(Me, t)
                End If
            Next
            For Each t In Me.m_systemTasks
                If t.IsOKForLaunch(t.StartTime) Then
                    RaiseEvent PerformTask(Me, t)
                End If
            Next

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The field is set before the cast. If frmObj does not implement ISynchronizeInvoke, the cast
    ''' throws and the timer keeps no synchronizing object, so Elapsed then runs on a thread-pool
    ''' thread.
    ''' </summary>
    Public Sub New(ByVal frmObj As Object)
        Try
            Me.m_tmr.Interval = Me.m_interval
            Me._synchronizingObject = frmObj
            Me.m_tmr.SynchronizingObject = CType(frmObj, System.ComponentModel.ISynchronizeInvoke)
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Elapsed, which the timer raises on its synchronizing object's thread when it has
    ''' one.
    ''' </summary>
    Private Sub m_tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_tmr.Elapsed
        Try
            Me.CheckStatus()
        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub
End Class
