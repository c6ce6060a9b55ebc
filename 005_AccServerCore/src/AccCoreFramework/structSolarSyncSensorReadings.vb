' Holds one set of sensor values: temperature and solar readings, each raw and calculated, for
' 1-hour, 75-minute and last windows, tagged with a revision byte. The constructor sets only
' Revision, so every reading starts at zero.
Namespace AccCoreFramework
Public Structure structSolarSyncSensorReadings
    Public Revision As Byte
    Public Temp1HrRaw As Single
    Public Solar1HrRaw As Single
    Public Temp75MinRaw As Single
    Public Solar75minRaw As Single
    Public TempLastRaw As Single
    Public SolarLastRaw As Single
    Public Temp1HrCalc As Single
    Public Solar1HrCalc As Single
    Public Temp75MinCalc As Single
    Public Solar75MinCalc As Single
    Public TempLastCalc As Single
    Public SolarLastCalc As Single

    Public Sub New(ByVal rev As Byte)
        Revision = rev
    End Sub

End Structure
End Namespace
