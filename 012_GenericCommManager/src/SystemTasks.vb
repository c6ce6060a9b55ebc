' Concrete system tasks, none of them mutable. ToString returns a fixed name for each one.
' AutoSyncTask and AlarmSyncTask get their own spacing rules inside BasicTask.IsOKForLaunch
' through type tests. SiCiWaterDeficitAdjustTask derives directly from SystemTask, so it follows
' the general branches there.
Option Explicit On 

Imports Microsoft.VisualBasic
Imports L337Toolkit

Public Class AutoSyncTask
    Inherits SyncTask

    Public Overrides Function ToString() As String
        Return "Auto Sync"
    End Function

    Public Overrides ReadOnly Property IsMutable() As Boolean
        Get
            Return False
        End Get
    End Property
End Class

''' <summary>
''' Since this is not a SyncTask, an Hourly schedule steps by IntervalValue minutes.
''' </summary>
Public Class SiCiWaterDeficitAdjustTask
    Inherits SystemTask
    Public Overrides Function ToString() As String

        Return "SiCi Station Water Deficit Update"
    End Function
    Public Overrides ReadOnly Property IsMutable() As Boolean
        Get
            Return False
        End Get
    End Property
End Class

Public Class AlarmSyncTask
    Inherits SyncTask

    Public Overrides Function ToString() As String
        Return "Alarm Sync"
    End Function

    Public Overrides ReadOnly Property IsMutable() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
