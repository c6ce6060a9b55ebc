' Carries a sub-function number, three daily ET values, a 24-hour bitmap and an array of hourly
' Int32 ET values.
Namespace AccCoreFramework
	Public Structure structSolarSyncTest
        Public SubFuncNumber As Int32
        Public ETday1 As Int32
        Public ETday2 As Int32
        Public ETday3 As Int32
        Public ValidETBitmap24 As Int32
        Public HourlyET() As Int32
	End Structure
End Namespace
