''' <summary>
''' Station count range, module size and maximum runtime for one controller family.
''' </summary>
Public Interface IControllerRules
  ReadOnly Property MaxStations() As Integer
  ReadOnly Property MinStations() As Integer
  ReadOnly Property StationModuleSize() As Integer
  ReadOnly Property MaxRuntime() As Integer
End Interface
