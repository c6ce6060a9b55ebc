' Describes a controller as the emulator sees it: identity and mode settings, its programs and
' parent site, slot counts, and water flow given either as text for fixed periods or as
' collections of history, while IDrawableItem gives it a drawn position.
Imports System.Collections
Imports SharedLib

' Because all Eto data objects are tied into the Emulator, they must ALL have an Emulator data class.

#Region " IController "
Public Interface IController
  Inherits IDrawableItem

  Property ControllerID() As Integer
  Property ControllerName() As String
  ReadOnly Property EmulatorPrograms() As ArrayList
  ''' <summary>
  ''' ControllerMode_e is a Byte enum, and every one of its alias names maps to 0, 1 or 2, as
  ''' SmartstackSSGMode's enum does.
  ''' </summary>
  Property ControllerMode() As ControllerMode_e
  Property SmartstackSSGMode() As ACCSmartstackSSGMode_e
  ReadOnly Property ControllerFamily() As ControllerFamily_e
  ReadOnly Property ProgramSlots() As Integer
  Function GetMaxAvailableSlots() As Integer
  Function GetParentSite() As ISiteObject
  Function GetHistoricalFlowDetails(ByVal daysBack As Integer) As ICollection
  Function GetFlowDetailsForMonth(ByVal dtMonth As System.DateTime) As ICollection
  Function GetSystemWaterFlowUnit() As FlowUnit_e
  Function GetControllerWaterFlowSetting() As WaterFlowSetting_e
  Function GetFullName() As String
  Function GetTodayFlow() As String
  Function GetThisWeekFlow() As String
  Function GetThisMonthFlow() As String
  Function GetThisYearFlow() As String
  Function GetYesterdayFlow() As String
  Function GetLastWeekFlow() As String
  Function GetLastMonthFlow() As String
  Function GetLastYearFlow() As String

  Property LastCheckedFlow() As String


End Interface
#End Region
