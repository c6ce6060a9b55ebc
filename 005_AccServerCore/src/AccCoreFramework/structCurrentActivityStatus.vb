' Wraps a single Int32 field, SecondsAfterMidnight, as its whole content.
Namespace AccCoreFramework
    Public Structure structCurrentActivityStatus
        Public SecondsAfterMidnight As Int32
    End Structure
End Namespace
