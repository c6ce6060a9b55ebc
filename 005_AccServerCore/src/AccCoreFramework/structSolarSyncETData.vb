' Holds SolarSync ET readings and settings: a seasonal adjustment, three daily ET values with
' their average, region and water adjustment choices, and hourly data. The daily values are
' Decimal, while ETHourly is an array of Single that stays Nothing until allocated.
Namespace AccCoreFramework
    Public Structure structSolarSyncETData
        Public SSSeasonAdjust As Int32
        Public ETAvg3Day As Decimal
        Public ETValidDays As Byte
        Public ETDay1 As Decimal
        Public ETDay2 As Decimal
        Public ETDay3 As Decimal
        Public Region As enumSolarSyncRegions
        Public WaterAdjust As enumSolarSyncAdjustSettings
        Public State As Byte
        Public ET1Hr As Byte
        Public ETCurrent As Int32
        Public ETValidHoursBitmap As Int32
        Public ETHourly() As Single
    End Structure

End Namespace
