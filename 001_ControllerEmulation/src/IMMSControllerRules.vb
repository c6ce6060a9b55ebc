' Keeps the station-count, module-size and maximum-runtime limits of five controller families as
' constants, and exposes each family's set through a small class that implements IControllerRules.
' The rules classes hold no state, and their getters return only these constants, so any two
' instances of one class give the same answers. ControllerRules holds one instance per family in
' public fields, so a caller can pick a family's limits by field name and use them as
' IControllerRules. NoControllerRules answers zero for all four limits.
Imports System

Public Module IMMSControllerRules

#Region " Constants "
  ''' <summary>
  ''' Upper station limits. ACC's 42 is seven modules of 6, ICC's 48 is six modules of 8, PROC's 15
  ''' is five modules of 3 and SRC's 9 is three modules of 3.
  ''' </summary>
  Public Const STATIONS_MAX_ACC As Integer = 42
  Public Const STATIONS_MAX_ACC_DECODER As Integer = 99
  Public Const STATIONS_MAX_ICC As Integer = 48
  Public Const STATIONS_MAX_PROC As Integer = 15
  Public Const STATIONS_MAX_SRC As Integer = 9

  ''' <summary>
  ''' Lower station limits. ACC 6, PROC 3 and SRC 6 are one, one and two modules of their family's
  ''' size, while ICC 4 is half of its 8-station module.
  ''' </summary>
  Public Const STATIONS_MIN_ACC As Integer = 6
  ''' <summary>
  ''' The decoder's minimum, maximum and module size are all 99, so its station range has a single
  ''' value.
  ''' </summary>
  Public Const STATIONS_MIN_ACCDECODER As Integer = 99
  Public Const STATIONS_MIN_ICC As Integer = 4
  Public Const STATIONS_MIN_PROC As Integer = 3
  Public Const STATIONS_MIN_SRC As Integer = 6

  Public Const STATIONS_MODULESIZE_ACC As Integer = 6
  Public Const STATIONS_MODULESIZE_ACC_DECODER As Integer = 99
  Public Const STATIONS_MODULESIZE_ICC As Integer = 8
  Public Const STATIONS_MODULESIZE_PROC As Integer = 3
  Public Const STATIONS_MODULESIZE_SRC As Integer = 3

  ''' <summary>
  ''' ACC and PROC share 360, and ACCDecoderRules also returns the ACC value rather than a decoder
  ''' constant.
  ''' </summary>
  Public Const CONTROLLERS_MAXRUNTIME_ACC As Integer = 360
  Public Const CONTROLLERS_MAXRUNTIME_ICC As Integer = 120
  Public Const CONTROLLERS_MAXRUNTIME_ICCPROGD As Integer = 720
  Public Const CONTROLLERS_MAXRUNTIME_PROC As Integer = 360
  Public Const CONTROLLERS_MAXRUNTIME_SRC As Integer = 99

#End Region ' " Constants "

#Region " Classes "
  ''' <summary>
  ''' Every getter returns 0, so both station bounds and the runtime limit are zero.
  ''' </summary>
  <Serializable()> _
  Public Class NoControllerRules : Implements IControllerRules
#Region " Constants "
    Public ReadOnly Property MaxStations() As Integer Implements IControllerRules.MaxStations
      Get
        Return 0
      End Get
    End Property
    Public ReadOnly Property MinStations() As Integer Implements IControllerRules.MinStations
      Get
        Return 0
      End Get
    End Property
    Public ReadOnly Property StationModuleSize() As Integer Implements IControllerRules.StationModuleSize
      Get
        Return 0
      End Get
    End Property


    Public ReadOnly Property MaxRuntime() As Integer Implements IControllerRules.MaxRuntime
      Get
        Return 0
      End Get
    End Property

#End Region ' " Constants "
  End Class
  ''' <summary>
  ''' ACC limits are 6 to 42 stations in modules of 6, with runtime up to 360.
  ''' </summary>
  <Serializable()> _
  Public Class ACCRules : Implements IControllerRules
#Region " Constants "
    Public ReadOnly Property MaxStations() As Integer Implements IControllerRules.MaxStations
      Get
        Return STATIONS_MAX_ACC
      End Get
    End Property
    Public ReadOnly Property MinStations() As Integer Implements IControllerRules.MinStations
      Get
        Return STATIONS_MIN_ACC
      End Get
    End Property
    Public ReadOnly Property StationModuleSize() As Integer Implements IControllerRules.StationModuleSize
      Get
        Return STATIONS_MODULESIZE_ACC
      End Get
    End Property


    Public ReadOnly Property MaxRuntime() As Integer Implements IControllerRules.MaxRuntime
      Get
        Return CONTROLLERS_MAXRUNTIME_ACC
      End Get
    End Property

#End Region ' " Constants "
  End Class
  ''' <summary>
  ''' Decoder limits are 99 for the minimum, maximum and module size, with runtime capped by
  ''' CONTROLLERS_MAXRUNTIME_ACC (360).
  ''' </summary>
  <Serializable()> _
  Public Class ACCDecoderRules : Implements IControllerRules
#Region " Constants "
    Public ReadOnly Property MaxStations() As Integer Implements IControllerRules.MaxStations
      Get
        Return STATIONS_MAX_ACC_DECODER
      End Get
    End Property
    Public ReadOnly Property MinStations() As Integer Implements IControllerRules.MinStations
      Get
        Return STATIONS_MIN_ACCDECODER
      End Get
    End Property
    Public ReadOnly Property StationModuleSize() As Integer Implements IControllerRules.StationModuleSize
      Get
        Return STATIONS_MODULESIZE_ACC_DECODER
      End Get
    End Property


    Public ReadOnly Property MaxRuntime() As Integer Implements IControllerRules.MaxRuntime
      Get
        Return CONTROLLERS_MAXRUNTIME_ACC
      End Get
    End Property

#End Region ' " Constants "
  End Class
  ''' <summary>
  ''' ICC limits are 4 to 48 stations in modules of 8, with runtime up to 120.
  ''' </summary>
  <Serializable()> _
  Public Class ICCRules : Implements IControllerRules
#Region " Constants "
    Public ReadOnly Property MaxStations() As Integer Implements IControllerRules.MaxStations
      Get
        Return STATIONS_MAX_ICC
      End Get
    End Property
    Public ReadOnly Property MinStations() As Integer Implements IControllerRules.MinStations
      Get
        Return STATIONS_MIN_ICC
      End Get
    End Property
    Public ReadOnly Property StationModuleSize() As Integer Implements IControllerRules.StationModuleSize
      Get
        Return STATIONS_MODULESIZE_ICC
      End Get
    End Property


    Public ReadOnly Property MaxRuntime() As Integer Implements IControllerRules.MaxRuntime
      Get
        Return CONTROLLERS_MAXRUNTIME_ICC
      End Get
    End Property

#End Region ' " Constants "
  End Class
  ''' <summary>
  ''' PROC limits are 3 to 15 stations in modules of 3, with runtime up to 360.
  ''' </summary>
  <Serializable()> _
  Public Class PROCRules : Implements IControllerRules
#Region " Constants "
    Public ReadOnly Property MaxStations() As Integer Implements IControllerRules.MaxStations
      Get
        Return STATIONS_MAX_PROC
      End Get
    End Property
    Public ReadOnly Property MinStations() As Integer Implements IControllerRules.MinStations
      Get
        Return STATIONS_MIN_PROC
      End Get
    End Property
    Public ReadOnly Property StationModuleSize() As Integer Implements IControllerRules.StationModuleSize
      Get
        Return STATIONS_MODULESIZE_PROC
      End Get
    End Property


    Public ReadOnly Property MaxRuntime() As Integer Implements IControllerRules.MaxRuntime
      Get
        Return CONTROLLERS_MAXRUNTIME_PROC
      End Get
    End Property

#End Region ' " Constants "
  End Class
  ''' <summary>
  ''' SRC limits are 6 to 9 stations in modules of 3, with runtime up to 99.
  ''' </summary>
  <Serializable()> _
  Public Class SRCRules : Implements IControllerRules
#Region " Constants "
    Public ReadOnly Property MaxStations() As Integer Implements IControllerRules.MaxStations
      Get
        Return STATIONS_MAX_SRC
      End Get
    End Property
    Public ReadOnly Property MinStations() As Integer Implements IControllerRules.MinStations
      Get
        Return STATIONS_MIN_SRC
      End Get
    End Property
    Public ReadOnly Property StationModuleSize() As Integer Implements IControllerRules.StationModuleSize
      Get
        Return STATIONS_MODULESIZE_SRC
      End Get
    End Property


    Public ReadOnly Property MaxRuntime() As Integer Implements IControllerRules.MaxRuntime
      Get
        Return CONTROLLERS_MAXRUNTIME_SRC
      End Get
    End Property

#End Region ' " Constants "
  End Class
#End Region ' " Classes "

#Region " ControllerRules class "
  ''' <summary>
  ''' Every field's type is also marked Serializable, which the binary serializer needs in order to
  ''' write a ControllerRules. The field objects hold no data of their own.
  ''' </summary>
  <Serializable()> _
  Public Class ControllerRules
    ''' <summary>
    ''' Each field gets a new instance whenever a ControllerRules is constructed. The fields are
    ''' public and writable, so a caller can replace one with any object of its declared type.
    ''' </summary>
    Public ACC As New ACCRules
    Public ACCDecoder As New ACCDecoderRules
    Public ICC As New ICCRules
    Public PROC As New PROCRules
    Public SRC As New SRCRules
  End Class
#End Region ' " ControllerRules class "

End Module
