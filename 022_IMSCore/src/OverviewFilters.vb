''' <summary>
''' Four overview filter flags, all switched on at construction, kept as public fields callers set
''' directly.
''' </summary>
Public Class OverviewFilters
    Public WaterFilter As Boolean
    Public AlarmFilter As Boolean
    Public NotesFilter As Boolean
    Public NonWaterWindowFilter As Boolean

    Public Sub New()
        WaterFilter = True
        AlarmFilter = True
        NotesFilter = True
        NonWaterWindowFilter = True
    End Sub
End Class
