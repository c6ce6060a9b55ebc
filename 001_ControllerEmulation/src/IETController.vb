Imports SharedLib

' Because all Eto data objects are tied into the Emulator, they must ALL have an Emulator data class.

#Region " ETController "
''' <summary>
''' Extends IController with weather-based settings and a link to another IETController as its
''' source.
''' </summary>
Public Interface IETController
  Inherits IController

  Property ETMode() As ETMode
  ReadOnly Property ETSourceID() As Integer
  Property IsETConnected() As Boolean
  Property ETCoast() As Double
  Property ETRate24Hour() As Double
  Property ETAmount() As Double
  Property ETExtra() As Double
  Property Rainfall() As Double
  Property RainfallExtra() As Double
  Property Rainthreshold() As Double
  Property Windthreshold() As Double
  Property Tempthreshold() As Double
  Property ETandRainRetrievalPoint() As ACCETandRainRetrievalPoint
  Property ETandRainRetrieved() As Boolean
  Property LockWithETSource() As Boolean
  ReadOnly Property IsETSource() As Boolean
  ''' <summary>
  ''' ETSource is settable, but IsETSource is read-only, so source status cannot be assigned
  ''' through this interface.
  ''' </summary>
  Property ETSource() As IETController
  ''' <summary>
  ''' This is typed as Object, so readers must know the concrete type.
  ''' </summary>
  Property ETSensorReadings() As Object

  ''' <summary>
  ''' Percentage of allowed moisture depletion.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Property AllowableDepletionPercentage() As Integer

  ReadOnly Property ETRateUnitsDisplayText() As String
  ReadOnly Property ETUnitsDisplayText() As String

  Property RefreshRuntimesCycleAndSoaks() As Boolean
  Property HasSeparateDebugFile() As Boolean

  Property ETRateMinMaxEnforced() As Boolean
  Property ETRateMin() As Double
  Property ETRateMax() As Double

  ''' <summary>
  ''' Returns the IIMMS window type, which adds the time check to INonWaterWindow.
  ''' </summary>
  Function GetNonWaterWindows() As List(Of IIMMSNonWaterWindow)
  Sub ClearSubEvents()

End Interface
#End Region
