' Represents one system log entry with its date, description, program number, changed time and an
' Int32 MAMTime.
Namespace AccCoreFramework
    Public Structure structSystemEventLog
        Public EventDate As Date
        Public Description As enumSystemEventLog
        Public ProgramNo As Int32
        Public ChangedTime As Date
        Public MAMTime As Int32
    End Structure
End Namespace
