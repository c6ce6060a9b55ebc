''' <summary>
''' A program that can be enabled for ET and can scale its ET runtimes.
''' </summary>
Public Interface IETProgram
  Inherits IProgram
  ReadOnly Property IsEnabledForET() As Boolean
  Sub ScaleETRuntimes(ByVal scaFactor As Double)
  ReadOnly Property FullName() As String

End Interface
