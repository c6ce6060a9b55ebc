' Holds only the single Integer field i, which starts at zero.
Namespace AccCoreFramework
	Public Structure structProgramSensorData
		Public i As Integer
    End Structure
End Namespace
