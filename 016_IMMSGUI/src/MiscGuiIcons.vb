''' <summary>
''' Names miscellaneous status icons for emulation, alarms, flow and communication.
''' </summary>
Public Enum MiscGuiIcons
    EmulatorInSynch
    EmulatorOutOfSynch
    EmulationGraph
    AlarmsOkay
    AlarmsNew
    Flow
    LastComm
End Enum
