' Records one time-stamped weather sample with ET accumulation, solar radiation, temperature,
' humidity, rainfall and average wind speed. Temperature is a Byte, so it can hold only values
' from 0 to 255.
Namespace AccCoreFramework
    Public Structure structETDetailData
        Public TimeStamp As Date
        Public ETAccumulation As Single
        Public SolarRadiation As Int32
        Public Temperature As Byte
        Public Humidity As Byte
        Public Rainfall As Single
        Public WindSpeedAvg As Byte
    End Structure
End Namespace
