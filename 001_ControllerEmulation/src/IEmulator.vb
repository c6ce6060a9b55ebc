''' <summary>
''' Runs the emulator with a NotifyGUI callback; the options default to EMU_CreateEvents_e and both
''' date strings default to empty.
''' </summary>
Public Interface IEmulator
  Sub RunEmulator(ByRef guiCallBack As NotifyGUI _
                  , Optional ByVal emuOpt As EmulationOptions_e = EmulationOptions_e.EMU_CreateEvents_e _
                  , Optional ByVal startDate As String = "" _
                  , Optional ByVal endDate As String = "")
End Interface
