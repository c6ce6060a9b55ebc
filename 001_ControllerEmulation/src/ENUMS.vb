Public Enum ACCSmartstackSSGMode_e As Byte
  SSG0_e = 0
  SSG1_e = 1
  SSG2_e = 2
  ' The other parts' spellings of the same values.
  AllOneSSG = SSG0_e
  DISABLED = SSG0_e
  AllStack = SSG0_e
  OneSSGPerAutoProgram = SSG1_e
  SSGProgramParallel = SSG1_e
  NoSSGs = SSG2_e
  SSGProgramSerial = SSG2_e
  SSG_SS_Mode = SSG2_e
  Overlap = SSG2_e
End Enum

Public Enum ControllerMode_e As Byte
  Conventional_e = 0
  Smartstack_e = 1
  SmartstackSSG_e = 2
  ' The other parts name the three modes in their own words; each of their spellings is the
  ' mode it stands for, so the value sent to the controller stays 0, 1 or 2.
  Conventional = Conventional_e
  Traditional = Conventional_e
  Standard = Conventional_e
  Stack = Conventional_e
  StackOverflow = Conventional_e
  CascadeMode = Conventional_e
  NonStackManual = Conventional_e
  DateTime = Conventional_e
  primary_cm = Conventional_e
  ES_SCHEDULES_MODE = Conventional_e
  Dwell = Conventional_e
  Smartstack = Smartstack_e
  SmartstackMode = Smartstack_e
  SmartStacking = Smartstack_e
  SmartStage = Smartstack_e
  StackManual = Smartstack_e
  secondary_cm = Smartstack_e
  ES_TEST_MODE = Smartstack_e
  MMU = Smartstack_e
  SmartstackSSG = SmartstackSSG_e
  SSGMode = SmartstackSSG_e
  SSG = SmartstackSSG_e
  SSG_SMARTSTAGE = SmartstackSSG_e
  SmartStackingWithDependency = SmartstackSSG_e
  SmartstackProgram = SmartstackSSG_e
  ssg_scm_cm = SmartstackSSG_e
  UNIT_TYPE = SmartstackSSG_e
  SingleCell = SmartstackSSG_e
  AccessRoute = SmartstackSSG_e
  Virtual = SmartstackSSG_e
  IR_SCHEDULES_MODE = SmartstackSSG_e
  TS2Type2 = SmartstackSSG_e
  ACC = SmartstackSSG_e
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
  ' The other parts' spellings of the same values.
  CheckAccStartTimesOnlySim_e = EMU_None_e
  EMUL_TEST = EMU_None_e
  CurrentRunTimeOnly = EMU_Simple_e
  NoETMode = EMU_Simple_e
  AutoAdjustSim_e = EMU_CreateEvents_e
  EMUL_LOG = EMU_CreateEvents_e
  Generic = EMU_CreateEvents_e
  CreateHistoricalEvents = EMU_CreateEvents_e
  Continuous = EMU_CreateEvents_e
  VERIFICATION = EMU_CreateEvents_e
  WateringWindow = EMU_Overview_e
  OverviewCalc = EMU_Overview_e
  DistributionUniformity = EMU_Overview_e
End Enum

Public Enum RuntimeFilterType_e
  AllRuntimes_e
  StationRuntimes_e
  SSGRuntimes_e
  ' The other parts' spellings of the same values.
  all_rft_e = AllRuntimes_e
  FLO_RUNS = AllRuntimes_e
  cw_rft_e = StationRuntimes_e
  SCHED_RUNS = StationRuntimes_e
  ssg_rft_e = SSGRuntimes_e
  SSG_Only = SSGRuntimes_e
End Enum

Public Enum ProgramEventStatus_e
  NotFinished_e
  Running_e
  Finished_e
  ' The other parts' spellings of the same values.
  Running = Running_e
  NORMAL_e = Running_e
  Idle = Finished_e
  HALTED_e = Finished_e
End Enum

Public Enum SIMStatus_e
  Idle
  Soaking
  Processed
  ' The other parts' spellings of the same values.
  Scheduled = Idle
  ok_sim = Idle
  Fresh = Idle
End Enum

''' <summary>
''' These are powers of two without Flags, so a combined value prints as a bare number.
''' </summary>
Public Enum SimEventStatus
  EVE_NOTSCHEDULED = 1
  EVE_RUNNING = 2
  EVE_EXPIRED = 4
  EVE_INVALID = 8
  ' The other parts' spellings of the same values.
  PENDING = EVE_NOTSCHEDULED
  ACTIVE = EVE_RUNNING
  FINISHED = EVE_EXPIRED
  NOT_YET_ENABLED = EVE_INVALID
End Enum

Public Enum EmulatorStatus_e
  Running_e
  Finished
  MaxEmulationTimeExceeded_e
  Errored_e
  ' The other parts' spellings of the same values.
  EmulatorRunning = Running_e
  [Nothing] = Running_e
  NeedsInitialized = Running_e
  Initialized = Running_e
  Done = Finished
  NeverRun = Finished
End Enum

Public Enum ControllerFamily_e As Byte
  ACCFamily
  BControllerFamily
  ' The other parts' spellings of the same values.
  ACC = ACCFamily
  ICC = BControllerFamily
End Enum

Public Enum EMULoggingOptions
  Append
  ClearExisting
  ' The other parts' spellings of the same values.
  logNewFile = Append
End Enum

Public Enum TimeUnit_e
  Hours
  Minutes
  ' The other parts' spellings of the same values.
  HOUR = Hours
End Enum

''' <summary>
''' Members take implicit values 0, 1, 2, so reordering them changes what stored numbers mean.
''' </summary>
Public Enum FlowUnit_e As Integer
  Gallons
  Liters
  CubicMeters
  ' GPM and LPM: the short names many callers use.
  GPM = Gallons
  LPM = Liters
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
