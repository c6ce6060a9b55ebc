''' <summary>
''' Contract for a schedulable task: repeat interval kind and count, a text start time, progress
''' status and a launch check, plus the interval, status and task-kind enumerations.
''' </summary>
Public Interface ITask
    Property [IntervalType]() As IntervalType
    Property StartTime() As String
    Property [TaskStatus]() As TaskStatus
    Property [IntervalValue]() As Integer

    Function [IsOKForLaunch](ByVal dtVal As Object) As Boolean

End Interface

Public Enum IntervalType
    None = 0
    ByMinute = 1
    Hourly = 2
    Daily = 3
    Weekly = 4
    Monthly = 5
    Yearly = 6
End Enum

Public Enum TaskStatus
    Incomplete = 0
    Complete = 1
    InProcess = 2
End Enum

Public Enum TaskType
    AutoSync = 0
    AlarmSync = 1
End Enum
