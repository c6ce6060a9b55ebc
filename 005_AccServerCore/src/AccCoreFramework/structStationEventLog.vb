' Represents one station log entry with validity flags. It matches phxStructStationEventLog except
' that an Int32 SSG field replaces BlockNo.
Namespace AccCoreFramework
    Public Structure structStationEventLog
        Public EventDate As Date
        Public Description As enumStationEventLog
        Public Station As Byte
        Public RunTime As Int32
        Public ProgramNo As Byte
        Public ModeID As enumModeID
        Public SSG As Int32
        Public IsValid As Boolean
        Public InvalidFields As InvalidStationLogFields
    End Structure
End Namespace
