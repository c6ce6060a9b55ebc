' Holds one program's header: its mode, ten start times, schedule type and values, interval data,
' no-water days and window, seasonal adjustment settings and a station advance delay. The ten
' start times are separate Int32 fields, so the count is fixed at ten and each one is reached by
' its own name.
Namespace AccCoreFramework
    Public Structure structProgramHeader
        Public ProgramNo As Int16
        Public Mode As enumProgramMode
        Public StartTime1 As Int32
        Public StartTime2 As Int32
        Public StartTime3 As Int32
        Public StartTime4 As Int32
        Public StartTime5 As Int32
        Public StartTime6 As Int32
        Public StartTime7 As Int32
        Public StartTime8 As Int32
        Public StartTime9 As Int32
        Public StartTime10 As Int32
        Public SchedType As enumScheduleType
        Public Sched As Int32
        Public IntervalLength As Int32
        Public IntervalNextWater As Int32
        Public NoWaterDays As Int32
        Public SeasonAdjust As Int32
        Public NoWaterWindowStart As Int32
        Public NoWaterWindowEnd As Int32
        Public StationAdvanceDelay As Int32
        Public UseSolarSyncSeasonalAdjust As Boolean
        Public SeasonAdjustType As enumSeasonAdjustType
    End Structure
End Namespace
