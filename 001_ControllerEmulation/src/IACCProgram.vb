''' <summary>
''' A program that also has a station delay and a non-water window reference.
''' </summary>
Public Interface IACCProgram
  Inherits IProgram
  Property StationDelay() As Integer
  ReadOnly Property NonWaterWindowRef() As INonWaterWindow
End Interface
