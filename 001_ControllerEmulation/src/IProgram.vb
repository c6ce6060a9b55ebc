' Describes an emulated program: its identity, color, start times and bands, its stack or overlap
' setting, and its parent controller and sub-events. It also offers queries for the next watering
' date, the band runtime and whether it runs on a given date.
Imports SharedLib

#Region " IProgram "
Public Interface IProgram
  Inherits IDrawableItem

  ' Properties.
  Property ProgramID() As Integer
  Property ProgramIndex() As Integer
  Property ProgramColor() As Color
  Property ProgramStartTimes() As StartTimes
  Property ProgramName() As String
  Property ProgramStackOverlapSetting() As ProgramStackOverlapSetting
  Property StartTimeProgramBands() As StartTimeProgramBands

  ' Read Only properties.
  ReadOnly Property ControllerName() As String
  ReadOnly Property ParentController() As IController
  ReadOnly Property AllSubEvents() As EMUSubEvents
  ReadOnly Property HasSSGRuntime() As Boolean

  ' Methods.
  Function NextWaterDate(Optional ByVal fromDate As String = "1/1/1900") As String
  ''' <summary>
  ''' By default this uses simple emulation (EMU_Simple_e), a start date string and day 1; dates are
  ''' passed here as strings, as in NextWaterDate.
  ''' </summary>
  Function GetStartTimeProgramBandRuntime(Optional ByVal emuOpt As EmulationOptions_e = EmulationOptions_e.EMU_Simple_e, _
                                          Optional ByVal fromDate As String = "1/1/2000", _
                                          Optional ByVal iDay As Integer = 1) As Integer
  Function ClearAllSubEvents()
  Function RunsToday(ByVal dtVal As Date) As Boolean
  Sub SetDataStatus(ByVal dstatus As DataStatus_e)
End Interface
#End Region
