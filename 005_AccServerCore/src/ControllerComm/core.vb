' Declares the SolarSync part of IControllerCommands, which the Partial keyword merges with the
' members in the other ControllerComm files. Each member takes a Short controller address and an
' optional ByRef AccStatus of type CommErrors that defaults to NoError, and returns Boolean.
Imports AccServerCore
Imports AccServerCore.AccCoreFramework

Namespace Global.ControllerComm
Partial Friend Module core


    Partial Friend Interface IControllerCommands

        ''' <summary>
        ''' Configure and Report form a pair over the same two enums, the region and the adjust
        ''' setting, passed ByVal to configure and ByRef to report.
        ''' </summary>
        Function ConfigureSolarSyncSettings(ByVal CAddress As Short, _
                                                   ByVal Region As enumSolarSyncRegions, _
                                                   ByVal AdjValue As enumSolarSyncAdjustSettings, _
                                                   Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function ReportSolarSyncSettings(ByVal CAddress As Short, _
                                          ByRef Region As enumSolarSyncRegions, _
                                          ByRef AdjValue As enumSolarSyncAdjustSettings, _
                                          Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        Function ReportSolarSyncETData(ByVal CAddress As Short, _
                                          ByRef ssETData As structSolarSyncETData, _
                                          Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' Unlike ReportSolarSyncETData, this member has no output parameter, so only the Boolean
        ''' and AccStatus come back to the caller.
        ''' </summary>
        Function ReportICORESolarSyncETData(ByVal CAddress As Short, _
                                      Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

        ''' <summary>
        ''' ssTest is passed ByVal, so the callee cannot replace the caller's variable.
        ''' </summary>
        Function SendSolarSyncTestFunction(ByVal CAddress As Short, _
                                  ByVal ssTest As structSolarSyncTest, _
                                  Optional ByRef AccStatus As AccServerCore.AccCoreFramework.AccCore.CommErrors = AccServerCore.AccCoreFramework.AccCore.CommErrors.NoError) As Boolean

    End Interface


End Module

End Namespace
