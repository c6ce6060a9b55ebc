''' <summary>
''' Identifies the individual panels that make up the GUI display.
''' </summary>
Public Enum GuiPanel
    Status
    CommHistory
    LastComm
    Emulation
    EmulationGraph
    Alarms
    Flow
    Messages
    Alerts
    Time
    DatePanel
End Enum
