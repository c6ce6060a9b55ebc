' Declares eleven read-write Boolean properties, each named for a group of controller settings,
' which an implementer stores and callers set or read one by one; nothing here links one flag to
' another or fixes an order.
Namespace CoreFramework
    Public Interface IACCSynchProperties
        Property SetContactInformation As Boolean
        Property SetProgramNames As Boolean
        Property SetStationParameters As Boolean
        Property SetSSGParameters As Boolean
        Property SetPumpMasterValveOperation As Boolean
        Property SetControllerStartTimeOption As Boolean
        Property SetControllerFlowSensor As Boolean
        Property SetControllerSensorConfiguration As Boolean
        Property SetSensorOperation As Boolean
        Property SetFieldControllerProgramHeader As Boolean
        Property SetFieldControllerProgramStationSSGRuntimeData As Boolean
    End Interface
End Namespace
