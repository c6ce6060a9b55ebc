' Describes one flow sensor connection and its type, with KFactor and Offset held as Single
' values.
Namespace AccCoreFramework
	Public Structure structControllerFlowSensor
		Public OnDecoder As Boolean
		Public Address As Byte
		Public Type As enumSensorType
		Public KFactor As Single
		Public Offset As Single
		Public IsPortB As Boolean
		Public PortNotSet As Boolean
        Public DOM_ID As Byte
	End Structure
End Namespace
