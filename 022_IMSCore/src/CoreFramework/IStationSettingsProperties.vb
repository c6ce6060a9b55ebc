' Declares the read-write settings a station exposes, with Flow a Single measured in Units.
Namespace CoreFramework

	Public Interface IStationSettingsProperties
		Property Name() As String
		Property LocalID() As Integer
		Property Cycle() As Integer
		Property Soak() As Integer
		Property Flow() As Single
		Property Units() As ControllerEmulation.WaterFlowSetting_e
	End Interface
End Namespace
