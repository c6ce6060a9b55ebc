''' <summary>
''' A run duration, with its program, its station and a scale factor.
''' </summary>
Public Interface IRuntime

  Property Duration() As Double
  Property Program() As IProgram
  Function GetRuntimeScaleFactor() As Double
  Property StationDevice() As IStationDevice


End Interface
