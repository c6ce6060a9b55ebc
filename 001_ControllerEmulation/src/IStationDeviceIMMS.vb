''' <summary>
''' A station device that also carries a SafeName string.
''' </summary>
Public Interface IStationDeviceIMMS
  Inherits IStationDevice
  Property SafeName() As String

End Interface
