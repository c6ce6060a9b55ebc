' Declares the flow, sensor and ET part of the IControllerCommands contract. Because the interface
' is Partial, these members merge with those in the other ControllerComm files into one interface
' nested in the core module. Each member takes a Short controller address, hands its results back
' through ByRef parameters and returns a Boolean. Most members also take an optional ByRef
' AccStatus of type CommErrors that defaults to NoError, so callers may leave it out.
Imports AccServerCore
Imports AccServerCore.AccCoreFramework

Namespace Global.ControllerComm

Partial Friend Module core

Partial Friend Interface IControllerCommands

    ''' <summary>
    ''' CurrentFlow is filled as a ByRef Single. AccStatus is ByRef so an implementation can write a
    ''' CommErrors value back, but a caller who omits it gets nothing back.
    ''' </summary>
    Function GetCurrentFlow(ByVal CAddress As Short, _
                                     ByRef CurrentFlow As Single, _
                                     Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    ''' <summary>
    ''' This member and the next two have no AccStatus parameter, so the Boolean result is the only
    ''' status a caller gets back from them.
    ''' </summary>
    Function GetProgramSensorData(ByVal CAddress As Short, _
                                  ByRef PSD As structProgramSensorData) As Boolean

    Function GetDecoderOutputStatus(ByVal CAddress As Short, ByRef DOS As structDecoderOutputStatus) As Boolean

    Function GetStationOverload(ByVal CAddress As Short, ByRef PSD As structStationOverload) As Boolean

    Function GetFlowTotals(ByVal CAddress As Short, ByRef FT As structFlowTotals, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    Function GetFlowDataPoints(ByVal CAddress As Short, ByRef FDP As structFlowDataPoints, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    Function GetETSensorReadings(ByVal CAddress As Short, ByRef ETSR As structETSensorReadings, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    Function GetSolarSyncSensorReadings(ByVal CAddress As Short, ByRef SSSR As structSolarSyncSensorReadings, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    ''' <summary>
    ''' Two values come back from one call, Rainfall and ET, both as ByRef Singles.
    ''' ResetETandRainfallAccumulation below takes only the address and AccStatus.
    ''' </summary>
    Function GetETandRainfallAccumulation(ByVal CAddress As Short, ByRef Rainfall As Single, ByRef ET As Single, _
                                             Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    Function ResetETandRainfallAccumulation(ByVal CAddress As Short, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    ''' <summary>
    ''' StartTimestamp is ByRef, so the implementation may both read and overwrite it. ETDD is a
    ''' ByRef array, so the callee may replace it with a new array of any length.
    ''' </summary>
    Function GetETDetailData(ByVal CAddress As Short, ByRef StartTimestamp As Date, ByRef ETDD() As structETDetailData, _
                             Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    ''' <summary>
    ''' The ET usage setting comes in two forms: this one with an optional Boolean ACCMode that
    ''' defaults to False, and the V5 form that takes an enumETMode instead. GetETUsageSettings and
    ''' GetETUsageSettingsV5 mirror these two forms.
    ''' </summary>
    Function ConfigureETUsageSettings(ByVal CAddress As Short, ByVal UseSensor As Boolean, _
                               Optional ByVal ACCMode As Boolean = False, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    Function ConfigureETUsageSettingsV5(ByVal CAddress As Short, ByVal UseSensor As Boolean, _
                               ByVal ETMode As enumETMode, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    ''' <summary>
    ''' ACCMode is Optional ByRef here, so a caller who omits it never sees the value written back.
    ''' Only UseSensor is required.
    ''' </summary>
    Function GetETUsageSettings(ByVal CAddress As Short, ByRef UseSensor As Boolean, _
                                Optional ByRef ACCMode As Boolean = False, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    Function GetETUsageSettingsV5(ByVal CAddress As Short, ByRef UseSensor As Boolean, ByRef ETmode As enumETMode, Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    ''' <summary>
    ''' RainAlarmPoint is a Single, while TempAlarmPoint and WindAlarmPoint are Bytes and so hold
    ''' only whole values from 0 to 255. GetETSensorAlarms returns the same three values through
    ''' ByRef.
    ''' </summary>
    Function ConfigureETSensorAlarms(ByVal CAddress As Short, ByVal RainAlarmPoint As Single, ByVal TempAlarmPoint As Byte, ByVal WindAlarmPoint As Byte, _
                             Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    Function GetETSensorAlarms(ByVal CAddress As Short, ByRef RainAlarmPoint As Single, ByRef TempAlarmPoint As Byte, ByRef WindAlarmPoint As Byte, _
                          Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    ''' <summary>
    ''' Three separate Boolean flags choose what to reset, so one call can request any mix of detail
    ''' data, current values and accumulations, including none of them.
    ''' </summary>
    Function ResetETData(ByVal CAddress As Short, ByVal ResetDetailData As Boolean, ByVal ResetCurrentETValues As Boolean, ByVal ResetETRainAccumulations As Boolean, _
                          Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

End Interface

End Module

End Namespace
