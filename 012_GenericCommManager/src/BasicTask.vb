' Defines the scheduling model. Tasks is a typed list of BasicTask, and a BasicTask holds a
' schedule (interval type, interval value and start time) and decides whether it is due at the
' current minute. TaskManager keeps two Tasks lists and, on each timer tick, calls IsOKForLaunch
' with each task's StartTime. That method also reads the parent's SyncIntervalFactor, so Parent
' must be set before the first check. UserTask, SystemTask and SyncTask differ only in IsMutable,
' while the two sync subclasses get their own minute arithmetic inside IsOKForLaunch.
Option Strict On
Imports Microsoft.VisualBasic
Imports L337Toolkit

Public Class Tasks
    Inherits CollectionBase

    ''' <summary>
    ''' Any failed lookup, such as an out-of-range index, is caught and the getter returns Nothing.
    ''' A failed set is ignored.
    ''' </summary>
    Public Default Property Item(ByVal iindex As Integer) As BasicTask
        Get
            Try
                Return CType(InnerList(iindex), BasicTask)
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As BasicTask)
            Try
                innerlist(iindex) = Value
            Catch ex As Exception
            End Try

        End Set
    End Property

    Public Sub Add(ByVal bt As BasicTask)
        Me.InnerList.Add(bt)
    End Sub

    ''' <summary>
    ''' Elements that are not BasicTask instances are skipped without error, so Count can grow by
    ''' less than icol.Count.
    ''' </summary>
    Public Sub AddRange(ByVal icol As ICollection)
        For Each t As Object In icol
            If TypeOf t Is BasicTask Then
                Me.Add(CType(t, BasicTask))
            End If
        Next
    End Sub


End Class

Public MustInherit Class BasicTask
    Inherits Object
    Implements ITask

#Region " Class Level Variable Declarations "
    Private m_intervalType As IntervalType
    Private m_startTime As String
    Private m_taskStatus As TaskStatus
    ''' <summary>
    ''' The ByMinute, Hourly and Yearly branches need this value to be positive. With 0 or less they
    ''' return False.
    ''' </summary>
    Private m_intervalValue As Integer = 1
    Private m_CMD As Object
    ''' <summary>
    ''' Supplies SyncIntervalFactor to IsOKForLaunch. If Parent is Nothing, the check throws, and
    ''' the empty catch makes the result False.
    ''' </summary>
    Private m_parent As TaskManager


    Public Property Parent() As TaskManager
        Get
            Return Me.m_parent
        End Get
        Set(ByVal Value As TaskManager)
            Me.m_parent = Value
        End Set
    End Property
#End Region
    Public MustOverride ReadOnly Property IsMutable() As Boolean
#Region "Functions and Subroutines"
    ''' <summary>
    ''' Both the current time and dtIn are reduced to whole minutes since midnight. diffMin is
    ''' therefore the number of minutes that have passed today since the start time. dtIn is
    ''' normally the StartTime string, which CType converts to Date. Text that cannot be converted
    ''' throws, and the empty catch then returns False. A Nothing dtIn counts as midnight.
    ''' </summary>
    Public Overridable Function IsOKForLaunch(ByVal dtIn As Object) As Boolean Implements ITask.IsOKForLaunch
        Try


            Dim dtNow As Date = Now()
            ' TotalMinutes stays between 0 and 1439, which fits in a Short.
            Dim thisMin As Short = CType(Int(dtNow.TimeOfDay.TotalMinutes), Short)
            Dim taskMin As Short
            Dim diffMin As Integer
            Dim syncIntervalTime As Integer = Me.Parent.SyncIntervalFactor
            If syncIntervalTime = 0 Then
                syncIntervalTime = 1    'so that it does not throw an error
            End If
            ' Only values above 60 wrap. For example, 90 becomes 30, while 60 stays 60.
            If syncIntervalTime > 60 Then
                syncIntervalTime = syncIntervalTime Mod 60
            End If
            If Not dtIn Is Nothing Then
                taskMin = CType(Int(CType(dtIn, Date).TimeOfDay.TotalMinutes), Short)
            End If
            diffMin = thisMin - taskMin
            ' A negative diffMin means the start time is later today, so nothing is due yet under
            ' any interval type.
            If Math.Sign(diffMin) <> 0 Then
                If Math.Sign(diffMin) < 0 Then
                    Return False
                End If
            End If

            Select Case Me.IntervalType
                Case GenericCommManager.IntervalType.None
                    'this is an event driven task, systemtask probably
                    Return False
                Case GenericCommManager.IntervalType.ByMinute
                    If Me.m_intervalValue > 0 Then

                        ' Alarm sync uses IntervalValue directly as its spacing in minutes. With a
                        ' value of 5 and a start at 08:00, it is due at 08:00, 08:05, 08:10 and so
                        ' on.
                        If TypeOf (Me) Is AlarmSyncTask Then
                            If diffMin Mod Me.m_intervalValue = 0 Then Return True
                        Else
                            ' The spacing here is (IntervalValue * 60) / factor minutes, and "/"
                            ' makes it a Double. Example: IntervalValue 1 with factor 4 gives 15,
                            ' so the task is due whenever diffMin is 0, 15, 30 and so on.
                            If diffMin Mod ((Me.m_intervalValue * 60) / syncIntervalTime) = 0 Then Return True
                        End If
                    Else
                        Return False
                    End If
                Case GenericCommManager.IntervalType.Hourly
                    If Me.m_intervalValue > 0 Then
                        'we use this when a comm channel is first opened
                        'so that we do not need to wait to get sync'd
                        If taskMin = thisMin Then
                            Return True
                        Else
                            ' The three checks below differ by type: alarm sync steps by
                            ' IntervalValue minutes, and any task that is not a sync task also
                            ' steps by IntervalValue minutes.
                            If TypeOf (Me) Is AlarmSyncTask Then
                                If diffMin Mod Me.m_intervalValue = 0 Then Return True
                            ElseIf TypeOf (Me) Is AutoSyncTask Then
                                ' Example: IntervalValue 2 with factor 4 gives 120 / 4 = 30, so
                                ' auto sync is due every 30 minutes after the start time.
                                If diffMin Mod ((Me.m_intervalValue * 60) / syncIntervalTime) = 0 Then Return True
                            Else
                                If diffMin Mod Me.m_intervalValue = 0 Then Return True
                            End If
                        End If

                    Else
                        Return False
                    End If
                Case GenericCommManager.IntervalType.Daily
                    ' A daily task is due only in the single minute that matches the start time of
                    ' day.
                    If Not dtIn Is Nothing Then
                        If IsDate(dtIn) Then
                            Dim ts As TimeSpan = CType(dtIn, Date).TimeOfDay
                            taskMin = CType(Int(ts.TotalMinutes), Short)
                            If taskMin = thisMin Then
                                Return True
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Case GenericCommManager.IntervalType.Monthly
                    If Not dtIn Is Nothing Then
                        If IsDate(dtIn) Then
                            ' Only the day of the month is compared. Together with the diffMin
                            ' test above, this returns True on every check from the start's time
                            ' of day until midnight on a matching day.
                            If dtNow.Day = CType(dtIn, Date).Day Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Case GenericCommManager.IntervalType.Weekly
                    If Not dtIn Is Nothing Then
                        If IsDate(dtIn) Then
                            ' Same pattern as Monthly, but matching on the weekday instead.
                            If dtNow.DayOfWeek = CType(dtIn, Date).DayOfWeek Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Case GenericCommManager.IntervalType.Yearly
                    If Not dtIn Is Nothing Then
                        If IsDate(dtIn) Then
                            ' thisYear holds the start date's year and taskYear holds the current
                            ' year. Their difference must be a multiple of IntervalValue. With
                            ' IntervalValue 2, the task is due on the start's month and day in the
                            ' start year and every second year after it.
                            Dim thisYear As Short = CType(CType(dtIn, Date).Year, Short)
                            Dim taskYear As Short = CType(dtNow.Year, Short)
                            If Me.m_intervalValue > 0 Then
                                If ((taskYear) - (thisYear)) Mod Me.m_intervalValue = 0 AndAlso dtNow.Month = CType(dtIn, Date).Month AndAlso dtNow.Day = CType(dtIn, Date).Day Then
                                    Return True
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
            End Select
            ' Reached when a branch finds no match, for example a ByMinute task on a minute
            ' between intervals.
            Return False
        Catch ex As Exception
        End Try
    End Function

#End Region


#Region "Class Level Properties"
    Public Property CMD() As Object
        Get
            Return Me.m_CMD
        End Get
        Set(ByVal Value As Object)
            Me.m_CMD = Value
        End Set
    End Property

    Public Property IntervalType() As IntervalType Implements ITask.IntervalType
        Get
            Return Me.m_intervalType
        End Get
        Set(ByVal Value As IntervalType)
            Me.m_intervalType = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged as dtIn, so the text must convert to a Date under VB rules, or every check
    ''' returns False.
    ''' </summary>
    Public Property StartTime() As String Implements ITask.StartTime
        Get
            Return Me.m_startTime
        End Get
        Set(ByVal Value As String)
            Me.m_startTime = Value
        End Set
    End Property

    ''' <summary>
    ''' IsOKForLaunch does not consult this value.
    ''' </summary>
    Public Property TaskStatus() As TaskStatus Implements ITask.TaskStatus
        Get
            Return Me.m_taskStatus
        End Get
        Set(ByVal Value As TaskStatus)
            Me.m_taskStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' How this is read depends on IntervalType: as minutes between runs for ByMinute and Hourly,
    ''' as years for Yearly, and not at all for Daily, Monthly or Weekly.
    ''' </summary>
    Public Property IntervalValue() As Integer Implements ITask.IntervalValue
        Get
            Return Me.m_intervalValue
        End Get
        Set(ByVal Value As Integer)
            Me.m_intervalValue = Value
        End Set
    End Property

#End Region
End Class

Public Class UserTask
    Inherits BasicTask
    Public Sub New()
        MyBase.new()
    End Sub
    Public Overrides ReadOnly Property IsMutable() As Boolean
        Get
            Return True
        End Get
    End Property
End Class

Public Class SystemTask
    Inherits BasicTask

    Public Sub New()
        MyBase.new()
    End Sub

    Public Overrides ReadOnly Property IsMutable() As Boolean
        Get
            Return False
        End Get
    End Property
End Class

''' <summary>
''' Base of AutoSyncTask and AlarmSyncTask, whose types IsOKForLaunch tests for its special spacing
''' rules.
''' </summary>
Public Class SyncTask
    Inherits SystemTask

    Public Sub New()
        MyBase.new()
    End Sub

    Public Overrides ReadOnly Property IsMutable() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
