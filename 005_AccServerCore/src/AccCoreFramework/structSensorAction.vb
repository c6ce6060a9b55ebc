' Gives one program number with an enumSensorOperation action for each of four sensors, held as
' separate fields.
Namespace AccCoreFramework
	Public Structure structSensorAction
        Public ProgramNumber As Byte
		Public Sensor1_Action As enumSensorOperation
		Public Sensor2_Action As enumSensorOperation
		Public Sensor3_Action As enumSensorOperation
		Public Sensor4_Action As enumSensorOperation
    End Structure

End Namespace
