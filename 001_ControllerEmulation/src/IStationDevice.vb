' Describes a station: its IDs and row, cycle and soak times with separate read-only Seconds
' properties, a master-valve flag, and water flow with its own unit and setting plus a read-only
' GPM figure.
Imports SharedLib

Public Interface IStationDevice
  Property Name() As String
  Property StationID() As Integer
  Property SSGID() As Integer
  ReadOnly Property RowNumber() As Integer
  Property LocalID() As Int16
  Property CycleTime() As Integer
  ReadOnly Property CycleTimeSeconds() As Integer
  Property SoakTime() As Integer
  ReadOnly Property SoakTimeSeconds() As Integer
  Property MasterValve() As Boolean
  ReadOnly Property TypeName() As String
  Property WaterFlowUnit() As FlowUnit_e
  Property WaterFlow() As Single
  Property WaterFlowSetting() As WaterFlowSetting_e
  ReadOnly Property WaterFlow_GPM() As Single
  ReadOnly Property NumberAndName() As String
  Property CycleSoadMode() As CycleSoakMode

End Interface
