' Declares the general command set of IControllerCommands: version and comm tests, heartbeat and
' mute control, Set/Get pairs for controller configuration structures, commands to start, stop,
' pause and suspend irrigation, and event log readers. Because the interface is Partial, these
' members merge with those in the other ControllerComm files into one interface nested in the core
' module. Most members take the controller address and an optional ByRef AccStatus of type
' CommErrors that defaults to NoError, and they return Boolean. Readers fill ByRef parameters. The
' address type is not uniform: some members take an Integer and others a Short.
Imports AccServerCore
Imports AccServerCore.AccCoreFramework

Namespace Global.ControllerComm

Partial Friend Module core

    Partial Friend Interface IControllerCommands

        ''' <summary>
        ''' CommGetVersion, CommTest, CommSetGlobals and CommGetGlobals take an Integer address and
        ''' no AccStatus, unlike GetVersion and the other Short-address members, so their Boolean is
        ''' the only status they return.
        ''' </summary>
        Function CommGetVersion(ByVal cAddress As Integer) As Boolean

        ''' <summary>
        ''' TestNumber and the eCommModuleCommands value are both passed ByVal. Nothing comes back
        ''' to the caller except the Boolean result.
        ''' </summary>
        Function CommTest(ByVal TestNumber As Integer, ByVal cAddress As Integer, ByVal eTest As AccServerCore.ACCCommServer.eCommModuleCommands) As Boolean

        ''' <summary>
        ''' SetSystemGlobals and GetSystemGlobals share structEventModeGlobals, passed ByVal to set
        ''' and ByRef to get. The same Set/Get pattern holds below for the contact, program name,
        ''' station, SSG, pump/master valve, flow sensor, sensor, FCP, program header and custom
        ''' manual structures.
        ''' </summary>
        Function SetSystemGlobals(ByVal CAddress As Short, ByVal SG As structEventModeGlobals, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetSystemGlobals(ByVal CAddress As Short, ByRef SG As structEventModeGlobals, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' Mute, UnMute, SetPause and ForceHeartbeat take an Integer address, while
        ''' ResetHeartbeatTimer and CancelPauseIrrigation take a Short. An Integer address above
        ''' 32767 therefore fits only the former, and narrowing it to a Short parameter fails.
        ''' </summary>
        Function Mute(ByVal cAddress As Integer, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function UnMute(ByVal cAddress As Integer, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function ResetHeartbeatTimer(ByVal cAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' IsHeartbeatResponse comes after AccStatus, so a caller who wants to set it without
        ''' AccStatus must name it, as in ForceHeartbeat(addr, IsHeartbeatResponse:=True), or leave
        ''' the middle position blank, as in ForceHeartbeat(addr, , True).
        ''' </summary>
        Function ForceHeartbeat(ByVal cAddress As Integer, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError, Optional ByVal IsHeartbeatResponse As Boolean = False) As Boolean

        ''' <summary>
        ''' GetVersion, GetComModuleVersion and FacepackCommTest all fill a structVersion through
        ''' ByRef, but only GetVersion takes an AccStatus.
        ''' </summary>
        Function GetVersion(ByVal CAddress As Short, ByRef VersionNo As structVersion, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetComModuleVersion(ByVal CAddress As Short, ByRef VersionNo As structVersion) As Boolean

        Function FacepackCommTest(ByVal CAddress As Short, ByRef VersionNo As structVersion) As Boolean

        Function SetContactInformation(ByVal CAddress As Short, ByVal CInfo As structContactInformation, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetProgramNames(ByVal CAddress As Short, ByVal PNames As structProgramNames, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetStationParameters(ByVal CAddress As Short, ByVal SParms As structStationParameters, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetSSGParameters(ByVal CAddress As Short, ByVal SSGParms As structSSGParameters, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetPumpMasterValve(ByVal CAddress As Short, ByVal PMV As structPMVOperation, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' Unlike the other setters, this one takes CSTO ByRef, so the implementation is able to
        ''' write back into the caller's variable.
        ''' </summary>
        Function SetControllerStartTimeOptions(ByVal CAddress As Short, ByRef CSTO As structControllerStartTimeOptions, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetControllerFlowSensor(ByVal CAddress As Short, ByVal CFS As structControllerFlowSensor, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetControllerSensorConfiguration(ByVal CAddress As Short, ByVal CSC As structControllerSensorConfiguration, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetControllerSensorOperation(ByVal CAddress As Short, ByVal CSO As structSensorOperation, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetFCPProgram(ByVal CAddress As Short, ByVal FCP As structFCPProgram, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetProgramHeader(ByVal CAddress As Short, ByVal PH As structProgramHeader, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' PRT is a ByVal array, so the callee gets the same array reference: it can change
        ''' elements but cannot replace the caller's array. GetProgramRuntimes takes its array ByRef
        ''' and can replace it.
        ''' </summary>
        Function SetProgramRuntimes(ByVal CAddress As Short, ByVal PRT() As structProgramRuntime, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' Program is a Byte, so only values 0 to 255 can be passed.
        ''' </summary>
        Function ResetProgramDefaults(ByVal CAddress As Short, ByVal Program As Byte, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' SA is a signed Short, so negative values down to -32768 can be passed as well as
        ''' positive ones up to 32767.
        ''' </summary>
        Function SetGlobalSeasonalAdjust(ByVal CAddress As Short, ByVal SA As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function StopandDeleteStations(ByVal CAddress As Short, ByVal SDS As structStopandDeleteStations, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' ETDay is a Byte, which limits the day argument to 0 through 255. GetSystemEvents
        ''' likewise takes its Day as a Byte.
        ''' </summary>
        Function DeleteOneDayEvents(ByVal CAddress As Short, ByVal ETDay As Byte, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetSystemEvents(ByVal CAddress As Short, ByVal SSE As structSystemEvents, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' The log is selected by an enumLogType value. The readers GetSystemEventLog,
        ''' GetStationEventLog and GetAlarmEventLog below each return their entries in a ByRef
        ''' array.
        ''' </summary>
        Function PurgeEventLog(ByVal CAddress As Short, ByVal LogType As enumLogType, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetCustomManual(ByVal CAddress As Short, ByVal CM As structCustomManual, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetContactInformation(ByVal CAddress As Short, ByRef CInfo As structContactInformation, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetProgramNames(ByVal CAddress As Short, ByRef PNames As structProgramNames, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetStationParameters(ByVal CAddress As Short, ByRef SParms As structStationParameters, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetSSGParameters(ByVal CAddress As Short, ByRef SSGParms As structSSGParameters, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetPumpMasterValve(ByVal CAddress As Short, ByRef PMV As structPMVOperation, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetControllerStartTimeOptions(ByVal CAddress As Short, ByRef CSTO As structControllerStartTimeOptions, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetControllerFlowSensor(ByVal CAddress As Short, ByRef CFS As structControllerFlowSensor, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetControllerSensorConfiguration(ByVal CAddress As Short, ByRef CSC As structControllerSensorConfiguration, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetControllerSensorOperation(ByVal CAddress As Short, ByRef CSO As structSensorOperation, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetFCPProgram(ByVal CAddress As Short, ByRef FCP As structFCPProgram, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetProgramHeader(ByVal CAddress As Short, ByRef PH As structProgramHeader, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' The read takes ProgNo and StartStaID as Integer selectors and returns the runtimes in a
        ''' ByRef array, so the callee can size or replace that array.
        ''' </summary>
        Function GetProgramRuntimes(ByVal CAddress As Short, ByVal ProgNo As Integer, ByVal StartStaID As Integer, ByRef PRT() As structProgramRuntime, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' The parameter order differs from the other members: Day and StartEv come before
        ''' CAddress, so a positional call must put the address third. Named arguments avoid mixing
        ''' them up.
        ''' </summary>
        Function GetSystemEvents(ByVal Day As Byte, ByVal StartEv As Byte, ByVal CAddress As Short, ByRef SE As structSystemEvents, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetCustomManual(ByVal CAddress As Short, ByRef CM As structCustomManual, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' StopIrrigation, SuspendIrrigation and the two cancel commands take only the address and
        ''' AccStatus. ProgrammableDaysOff is the only one that carries a value, Days, as a Byte.
        ''' </summary>
        Function StopIrrigation(ByVal CAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function ProgrammableDaysOff(ByVal CAddress As Short, ByVal Days As Byte, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SuspendIrrigation(ByVal CAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function CancelProgrammableDaysOff(ByVal CAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function CancelSuspendIrrigation(ByVal CAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' ManualProgramStart takes a Byte program and a Short station. ManualOneStationStart below
        ''' takes a Short device and a Short RunTime, and CustomManualStart takes a Byte program and
        ''' a Byte event number.
        ''' </summary>
        Function ManualProgramStart(ByVal CAddress As Short, ByVal Program As Byte, ByVal Station As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' SetSystemEventMode and SetFCPMode take nothing but the address and AccStatus, so the
        ''' mode is chosen only by which member is called.
        ''' </summary>
        Function SetSystemEventMode(ByVal CAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetFCPMode(ByVal CAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function ClearDisplay(ByVal CAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function SetPause(ByVal cAddress As Integer, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function CancelPauseIrrigation(ByVal CAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' RunTime is a signed Short, so the largest value that can be passed is 32767.
        ''' </summary>
        Function ManualOneStationStart(ByVal CAddress As Short, ByVal Device As Short, ByVal RunTime As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function CustomManualStart(ByVal CAddress As Short, ByVal Program As Byte, ByVal EventNo As Byte, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' GetCurrentActivityStatus has no AccStatus, while GetActiveStations and GetModeAlarms
        ''' next to it do.
        ''' </summary>
        Function GetCurrentActivityStatus(ByVal CAddress As Short, ByRef CAS As structCurrentActivityStatus) As Boolean

        Function GetActiveStations(ByVal CAddress As Short, ByRef ASTA As structActiveStations, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetModeAlarms(ByVal CAddress As Short, ByRef MA As structModeAlarms, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' Each event log reader takes its array ByRef, so the callee may replace it with an array
        ''' of a different length from the one the caller passed in.
        ''' </summary>
        Function GetSystemEventLog(ByVal CAddress As Short, ByRef SystemEL() As structSystemEventLog, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetStationEventLog(ByVal CAddress As Short, ByRef StationEL() As structStationEventLog, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function GetAlarmEventLog(ByVal CAddress As Short, ByRef AlarmEL() As structAlarmEventLog, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean


        ''' <summary>
        ''' CommSetGlobals sends four separate Byte values, each limited to 0 to 255, whereas
        ''' SetSystemGlobals sends a whole structEventModeGlobals.
        ''' </summary>
        Function CommSetGlobals(ByVal cAddress As Integer, ByVal DTMFtimeout As Byte, ByVal DefaultMR As Byte, ByVal Master As Byte, ByVal Contrast As Byte) As Boolean

        ''' <summary>
        ''' CommGetGlobals has no output parameter, so the only thing this signature returns to the
        ''' caller is the Boolean.
        ''' </summary>
        Function CommGetGlobals(ByVal cAddress As Integer) As Boolean

    End Interface

End Module

End Namespace
