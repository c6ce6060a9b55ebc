Public Enum ACCSmartstackSSGMode_e As Byte
  SSG0_e = 0
  SSG1_e = 1
  SSG2_e = 2
End Enum

Public Enum ControllerMode_e As Byte
  Conventional_e = 0
  Smartstack_e = 1
  SmartstackSSG_e = 2
End Enum

''' <summary>
''' Values combine with Or. The value 8 is skipped, so test each option with And, not equality.
''' </summary>
<Flags()> _
Public Enum EmulationOptions_e
  EMU_None_e = 0
  EMU_Simple_e = 1
  EMU_Complex_e = 2
  EMU_CreateEvents_e = 4
  EMU_NoCheckViolations_e = 16
  EMU_SavePrevious_e = 32
  EMU_Overview_e = 64
End Enum

Public Enum RuntimeFilterType_e
  AllRuntimes_e
  StationRuntimes_e
  SSGRuntimes_e
End Enum

Public Enum ProgramEventStatus_e
  NotFinished_e
  Running_e
  Finished_e
End Enum

Public Enum SIMStatus_e
  Idle
  Soaking
  Processed
End Enum

''' <summary>
''' These are powers of two without Flags, so a combined value prints as a bare number.
''' </summary>
Public Enum SimEventStatus
  EVE_NOTSCHEDULED = 1
  EVE_RUNNING = 2
  EVE_EXPIRED = 4
  EVE_INVALID = 8
End Enum

Public Enum EmulatorStatus_e
  Running_e
  Finished
  MaxEmulationTimeExceeded_e
  Errored_e
End Enum

Public Enum ControllerFamily_e As Byte
  ACCFamily
  BControllerFamily
End Enum

Public Enum EMULoggingOptions
  Append
  ClearExisting
End Enum

Public Enum TimeUnit_e
  Hours
  Minutes
End Enum

''' <summary>
''' Members take implicit values 0, 1, 2, so reordering them changes what stored numbers mean.
''' </summary>
Public Enum FlowUnit_e As Integer
  Gallons
  Liters
  CubicMeters
End Enum

''' <summary>
''' Values are implicit in order from 0, so new members belong at the end.
''' </summary>
Public Enum WaterFlowSetting_e As Integer
  GPM
  GPH
  LPM
  M3PH
End Enum
