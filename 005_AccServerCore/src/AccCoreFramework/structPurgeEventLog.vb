' Carries a single enumLogType value as its whole content.
Namespace AccCoreFramework
	Public Structure structPurgeEventLog
		Public LogType As enumLogType
    End Structure

End Namespace
