''' <summary>
''' A start time kept as text, with IDs, an off check and a Date setter.
''' </summary>
Public Interface IStartTime
  Property EmulatedStart() As String
  Property ID() As Integer
  Property StartTime() As String
  Property LocalID() As Integer
  ReadOnly Property ProgramIndex() As Integer
  Function IsOff() As Boolean
  Sub SetStartTime(ByVal timeVal As Date)
End Interface
