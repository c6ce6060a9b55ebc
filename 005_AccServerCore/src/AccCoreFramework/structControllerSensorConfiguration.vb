' Holds the settings for four sensors as flat fields rather than an array, so each sensor is
' reached by its field-name prefix. The four sets are not identical. Sensors 1 and 2 carry a Time
' value, sensor 3 adds a 4-20 mA loop flag next to its filter flag, and sensor 4 has the loop flag
' but neither a filter flag nor Time.
Namespace AccCoreFramework
	Public Structure structControllerSensorConfiguration
		Public Sensor1_IsClick As Boolean
		Public Sensor1_Location As enumSensorLocationType
		Public Sensor1_ISFilterOn As Boolean
		Public Sensor1_Time As Byte
		Public Sensor1_IsPortA As Boolean
		Public Sensor1_Address As Byte
        Public Sensor1_DOM_ID As Byte
		Public Sensor1_ETSensor As enumETSensorType
		Public Sensor1_PortNotSet As Boolean
        Public Sensor1_SolarSync As enumSolarSyncType
		Public Sensor2_IsClick As Boolean
		Public Sensor2_Location As enumSensorLocationType
		Public Sensor2_ISFilterOn As Boolean
		Public Sensor2_Time As Byte
		Public Sensor2_IsPortA As Boolean
		Public Sensor2_Address As Byte
		Public Sensor2_DOM_ID As Byte
		Public Sensor2_ETSensor As enumETSensorType
		Public Sensor2_PortNotSet As Boolean
        Public Sensor2_SolarSync As enumSolarSyncType
		Public Sensor3_IsClick As Boolean
		Public Sensor3_Location As enumSensorLocationType
		Public Sensor3_ISFilterOn As Boolean
		''' <summary>
		''' Only sensors 3 and 4 have this field, so code that loops over the sensors cannot treat
		''' all four the same way.
		''' </summary>
		Public Sensor3_Is4_20MALoop As Boolean
		Public Sensor3_IsPortA As Boolean
		Public Sensor3_Address As Byte
		Public Sensor3_DOM_ID As Byte
		Public Sensor3_ETSensor As enumETSensorType
		Public Sensor3_PortNotSet As Boolean
        Public Sensor3_SolarSync As enumSolarSyncType
		Public Sensor4_IsClick As Boolean
		Public Sensor4_Location As enumSensorLocationType
		Public Sensor4_Is4_20MALoop As Boolean
		Public Sensor4_IsPortA As Boolean
		Public Sensor4_Address As Byte
		Public Sensor4_DOM_ID As Byte
		Public Sensor4_ETSensor As enumETSensorType
		Public Sensor4_PortNotSet As Boolean
        Public Sensor4_SolarSync As enumSolarSyncType
	End Structure
End Namespace
