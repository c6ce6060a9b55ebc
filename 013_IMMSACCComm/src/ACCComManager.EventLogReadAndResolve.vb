' Reads the alarm, station and system event logs from an ACC controller through the comm server,
' and copies controller parameter structures (smart station groups, stations, sensor responses,
' flow sensor, PMVs, start-time options) onto the in-memory controller model. The read functions
' report each step through UpdateGUI. A failed alarm or system read marks a timeout failure, and a
' successful one resets the timeout counter. ReadSystemLogsFromAccController reads the alarm log,
' then the station log, then the system log (firmware 400 and up only), and checks ComCancelled
' and CommErrorOccurred between reads. A successful station read feeds ProcessStationLog and then
' the ET recalculation. The Resolve methods overwrite model fields in place, and every method
' hands exceptions to mUnknownExceptionHandler instead of rethrowing.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Timers
Imports IMSCore.IMMSEnums

Imports IMSCore.CoreFramework
Imports IMSCore.CoreFramework.ValidatorBase
Imports IMSCore.CoreFramework.CommonConstants

Imports GenericCommManager.I18n
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports L337Toolkit

Imports AccSvrCore = AccServerCore.AccCoreFramework
Imports AccServerCore

Partial Public Class ACCComManager
    Implements IACCComServer

#Region "Class Variables"

    ''' <summary>
    ''' Only its UseMetric flag is read here, by ResolveStations: False sets gallons per minute and
    ''' True sets litres per minute on every station it resolves.
    ''' </summary>
    Private m_AccEmulationOptions As AccSvrCore.structEventModeGlobals



#End Region

#Region "Source Object Load Methods"

    ''' <summary>
    ''' Fills alarmEventLogArray by reference from CommServer.GetAlarmEventLog and returns True on
    ''' success. On failure it posts a console message, marks the controller's timeout as failed,
    ''' posts a ReadData action update and returns False.
    ''' </summary>
    Private Function ReadAlarmLogFromAccController(ByVal irrigationController As ACCController, ByRef alarmEventLogArray() As AccSvrCore.structAlarmEventLog) As Boolean

        Dim retVal As Boolean

        Dim commError As AccSvrCore.AccCore.CommErrors
        Dim errorCount As Byte = 0

        Try

            ' The comm error code is received into commError but not examined here. Only the
            ' Boolean result decides success.
            retVal = CommServer.GetAlarmEventLog(irrigationController.ControllerAddress, alarmEventLogArray, commError)

            If (retVal = False) Then
                errorCount = 1
                UpdateGUI(GetString("SYNC_ALARMLO_540"), CommMSGType_e.ConMsg, irrigationController.Site, irrigationController, False)
                SetTimeoutToFailure(irrigationController)
            Else
                UpdateGUI(GetString("SYNC_ALARMLO_541"), CommMSGType_e.Normal, irrigationController.Site, irrigationController, False)
                ResetTimeoutCounter(irrigationController)
            End If

            ' errorCount can only be 0 or 1 here, so the ReadData action update is posted exactly
            ' when the read failed, after the failure message and timeout marking.
            If (errorCount > 0) Then
                UpdateGUI(CommActionType_e.ReadData, irrigationController, irrigationController.Site, irrigationController, Nothing, "")
                Return False
            End If

            Return True

        Catch ex As Exception
            ' After the handler returns, the function falls off its end without a Return, so the
            ' caller receives the Boolean default, False.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Returns a boxed Boolean only when the firmware version is above 312. For 312 or lower
    ''' nothing is read, the array is left as passed, and Nothing is returned, which an If test
    ''' treats as False under Option Strict Off. The error code is passed back to the caller through
    ''' errorState.
    ''' </summary>
    Private Function ReadStationLogFromAccController(ByVal irrigationController As ACCController, ByRef stationEventLogArray() As AccSvrCore.structStationEventLog, Optional ByRef errorState As AccSvrCore.AccCore.CommErrors = 0) As Object

        Try

            ' Passed as the last WriteToCommLog argument, so the success and failure log lines
            ' follow the controller's HasSeparateDebugFile setting.
            Dim isETController As Boolean = irrigationController.HasSeparateDebugFile

            'Read Station Log if necessary
            If (irrigationController.FirmwareVersion > 312) Then
                ' The station log comes from AccCommServer, while the alarm log in this class is
                ' read through CommServer.
                Dim result As Boolean = AccCommServer.GetStationEventLog(irrigationController.ControllerAddress, stationEventLogArray, errorState)
                If (result = False) Then
                    UpdateGUI(GetString("SYNC_GETSTAT_542"), CommMSGType_e.ConMsg, irrigationController.Site, irrigationController, False) 'Sync Advisory
                    WriteToCommLog(irrigationController.Site.FullName & ", " & irrigationController.FullName & ": Get Station Log failed", False, isETController)
                    ' Unlike a failed alarm or system read, a failed station read posts its
                    ' message and log line but leaves the timeout counter untouched.
                    Return False
                Else
                    UpdateGUI(GetString("SYNC_STATION_543"), CommMSGType_e.Normal, irrigationController.Site, irrigationController, False) 'Sync
                    WriteToCommLog(irrigationController.Site.FullName & ", " & irrigationController.FullName & ": Get Station Log succeeded", False, isETController)
                    Return True
                End If
            End If 'If (irrigationController.FirmwareVersion > 312)

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Reads the three logs in a fixed order, each into its ByRef array. It returns False if the
    ''' alarm or system read failed, if the user cancelled, or if CommErrorOccurred reports an
    ''' error. A failed station read is only logged and does not make the result False.
    ''' </summary>
    Private Function ReadSystemLogsFromAccController(ByVal irrigationController As ACCController, ByRef alarmEventLogArray() As AccSvrCore.structAlarmEventLog, ByRef stationEventLogArray() As AccSvrCore.structStationEventLog, ByRef systemEventLogArray() As AccSvrCore.structSystemEventLog) As Boolean

        Dim commError As AccSvrCore.AccCore.CommErrors
        Dim errorCount As Byte = 0

        Dim isETController As Boolean = irrigationController.HasSeparateDebugFile

        ' The advisory goes out before any read is attempted, so the user sees activity even if
        ' the first read throws.
        UpdateGUI(GetString("SYNC_RETRIEV_544"), CommMSGType_e.Advise, irrigationController.Site, irrigationController, False) 'Sync Advisory

        Try
            'Read Alarm Log
            Dim result As Boolean = CommServer.GetAlarmEventLog(irrigationController.ControllerAddress, alarmEventLogArray, commError)
            If (result = False) Then
                errorCount = 1
                UpdateGUI(GetString("SYNC_GETALAR_545"), CommMSGType_e.ConMsg, irrigationController.Site, irrigationController, False) 'Sync Advisory
                SetTimeoutToFailure(irrigationController)
            Else
                UpdateGUI(GetString("SYNC_ALARMLO_541"), CommMSGType_e.Normal, irrigationController.Site, irrigationController, False) 'Sync
                ResetTimeoutCounter(irrigationController)
            End If

            ' These checks run right after the alarm read. A failed alarm read can therefore stop
            ' the sequence here if it raised the shared comm error state; otherwise the station
            ' read still runs.
            If ComCancelled Then Return False
            If CommErrorOccurred() Then Return False

            'Read Station Log
            WriteToCommLog(irrigationController.Site.FullName & ", " & irrigationController.FullName & ": Executing Get Station Log", False, isETController)
            ' commError is reused and is overwritten by the station read's error code. The If
            ' treats True as success, and False or Nothing (old firmware) as skip.
            If (ReadStationLogFromAccController(irrigationController, stationEventLogArray, commError)) Then
                ' The station log is processed only when it was actually read, so ET values are
                ' recalculated only from fresh data.
                ProcessStationLog(irrigationController, stationEventLogArray, True)

                ' Every runtime and SSG runtime of each ET program is set to zero after the
                ' station log is processed. When ET is disabled these durations simply stay zero;
                ' when enabled the updates below start from zero.
                For Each program As ACCProgram In irrigationController.ProgramsList
                    If (program.IsETProgram) Then
                        For Each runtime As RuntimeBase In program.Runtimes
                            runtime.Duration = 0
                        Next
                        For Each runtimeSSG As RuntimeBase In program.RuntimesSSGs
                            runtimeSSG.Duration = 0
                        Next
                    End If
                Next

                ' Programs are updated before cycle and soak, keeping the order the ET update
                ' relies on.
                If ApplicationFeaturesManager.ETEnabled Then
                    ControllerBase.UpdateControllerProgramsForET(irrigationController)
                    ControllerBase.UpdateControllerCycleAndSoakForET(irrigationController)
                End If
            End If

            ' Controllers below firmware 400 skip the system log, so systemEventLogArray is left
            ' unchanged for them and only the alarm read counts toward errorCount.
            If irrigationController.FirmwareVersion >= 400 Then
                If ComCancelled Then Return False
                If CommErrorOccurred() Then Return False
                'Read Control (System) Log
                result = AccCommServer.GetSystemEventLog(irrigationController.ControllerAddress, systemEventLogArray, commError)
                If (result = False) Then
                    ' errorCount reaches 2 when both the alarm and system reads fail. Any non-zero
                    ' count yields a single ReadData update and a False result.
                    errorCount += CByte(1)
                    UpdateGUI(GetString("SYNC_GETCONT_546"), CommMSGType_e.ConMsg, irrigationController.Site, irrigationController, False) 'Sync Advisory
                    SetTimeoutToFailure(irrigationController)
                Else
                    UpdateGUI(GetString("SYNC_CONTROL_547"), CommMSGType_e.Normal, irrigationController.Site, irrigationController, False) 'Sync
                    ResetTimeoutCounter(irrigationController)
                End If
            End If

            If (errorCount > 0) Then
                UpdateGUI(CommActionType_e.ReadData, irrigationController, irrigationController.Site, irrigationController, Nothing, "")
                Return False
            End If

            Return True
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

#End Region ' Source Object Load Methods

#Region "Utility Functions"

    ''' <summary>
    ''' Brings the model's SSG list into line with the controller's SSG parameters. It first trims
    ''' surplus entries, then rewrites each group matched by number.
    ''' </summary>
    Private Sub ResolveSSGs(ByVal irrigationController As ACCController, ByRef accSSGs As AccSvrCore.structSSGParameters)

        Dim programSSG As IMSCore.CoreFramework.SSG
        Dim contIndex As Integer
        Dim overrun As Integer
        Dim removeIndex As Integer

        Try
            ' Example: six SSGs in the model and four reported gives overrun 2, and the loop below
            ' removes indexes 5 and 4. If the controller reports as many or more, nothing is
            ' removed, and no groups are added.
            If (accSSGs.Count < irrigationController.SSGList.Count) Then
                overrun = irrigationController.SSGList.Count - accSSGs.Count
            End If

            'adjust for any SSGS made master
            If (overrun > 0) Then
                ' When the controller reports fewer groups, only the surplus entries at the end
                ' are removed. Walking backward keeps RemoveAt from shifting the indexes still to be
                ' visited.
                For removeIndex = irrigationController.SSGList.Count - 1 To irrigationController.SSGList.Count - overrun Step -1
                    irrigationController.SSGList.RemoveAt(removeIndex)
                Next
            End If

            For Each accSSG As AccSvrCore.structSingleSSG In accSSGs.SSG
                ' Matching is by controller group number against the model's local ID. A reported
                ' group with no model match is skipped, not created.
                programSSG = irrigationController.SSGList.GetByLocalID(accSSG.Number)
                If (programSSG IsNot Nothing) Then
                    ' Clearing first means the stations added below replace any earlier membership
                    ' instead of appending to it.
                    programSSG.Clear()
                    programSSG.Controller = irrigationController
                    programSSG.Name = accSSG.Name
                    ' All eight station slots are passed through as reported. AddStationToSSG
                    ' decides what each slot index means for membership.
                    Dim stationIndex As Integer = accSSG.Station1
                    AddStationToSSG(irrigationController, stationIndex, programSSG)
                    stationIndex = accSSG.Station2
                    AddStationToSSG(irrigationController, stationIndex, programSSG)
                    stationIndex = accSSG.Station3
                    AddStationToSSG(irrigationController, stationIndex, programSSG)
                    stationIndex = accSSG.Station4
                    AddStationToSSG(irrigationController, stationIndex, programSSG)
                    stationIndex = accSSG.Station5
                    AddStationToSSG(irrigationController, stationIndex, programSSG)
                    stationIndex = accSSG.Station6
                    AddStationToSSG(irrigationController, stationIndex, programSSG)
                    stationIndex = accSSG.Station7
                    AddStationToSSG(irrigationController, stationIndex, programSSG)
                    stationIndex = accSSG.Station8
                    AddStationToSSG(irrigationController, stationIndex, programSSG)
                    programSSG.SoakTime = accSSG.SoakTime
                    programSSG.CycleTime = accSSG.CycleTime
                End If
                contIndex += 1
            Next
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies station parameters by position: entry i of stationParams updates StationList(i) and
    ''' gets LocalID i+1. Example: index 0 becomes local ID 1.
    ''' </summary>
    Private Sub ResolveStations(ByVal irrigationController As ACCController, ByRef stationParams As AccSvrCore.structStationParameters, ByVal programIndex As Integer)

        Dim contIndex As Integer

        Try
            For Each accStation As AccSvrCore.structSingleStationParameters In stationParams.Station
                ' Parameter entries beyond the end of StationList are ignored. Model stations past
                ' the last parameter entry keep their current values.
                If (contIndex <= irrigationController.StationList.Count - 1) Then
                    CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.Station).CycleTime = stationParams.Station(contIndex).CycleTime
                    CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.StationACC).FlowAlarmDelay = stationParams.Station(contIndex).FlowDelay
                    Dim learnedFlag As AccSvrCore.enumLearnedFlow = stationParams.Station(contIndex).UseLearnedFlow
                    ' NewFlow marks the flow as not learned, and Delete marks flow data as
                    ' ignored. OnMaintenance, and any value not handled here, leaves
                    ' FlowDesignation and WaterFlow as they were.
                    If (learnedFlag = AccSvrCore.enumLearnedFlow.NewFlow) Then
                        CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.StationACC).FlowDesignation = ACCFlowDesignation_e.FlowNotLearned
                    ElseIf (learnedFlag = AccSvrCore.enumLearnedFlow.Delete) Then
                        CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.StationACC).FlowDesignation = ACCFlowDesignation_e.IgnoreFlowData
                    ElseIf (learnedFlag <> AccSvrCore.enumLearnedFlow.OnMaintenance) Then
                        If (learnedFlag = AccSvrCore.enumLearnedFlow.UseLearnedFlow) Then
                            ' The learned flow is divided by 10. Example: a reported 125 becomes a
                            ' WaterFlow of 12.5.
                            CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.StationACC).WaterFlow = CSng(stationParams.Station(contIndex).LearnedFlow / 10)
                            CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.StationACC).FlowDesignation = ACCFlowDesignation_e.UseLearnedFlow
                        End If 'Learned Flow Designation
                    End If 'Learned Flow Designation
                    CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.StationACC).FlowLimitPercentage = stationParams.Station(contIndex).MaxOverflowPercentage
                    CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.Station).LocalID = CShort(contIndex + 1)
                    CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.StationACC).MasterValve = stationParams.Station(contIndex).UsePump1
                    CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.StationACC).MasterValve2 = stationParams.Station(contIndex).UsePump2
                    CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.Station).Name = stationParams.Station(contIndex).Name
                    CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.Station).SoakTime = stationParams.Station(contIndex).SoakTime
                    ' Flow units are chosen from the shared emulation options, not from the
                    ' station parameters.
                    If (Not m_AccEmulationOptions.UseMetric) Then
                        'Use non metric
                        CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.Station).WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPM
                        CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.Station).WaterFlowUnit = ControllerEmulation.FlowUnit_e.GPM
                    Else
                        'Use metric
                        CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.Station).WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.LPM
                        CType(irrigationController.StationList(contIndex), IMSCore.CoreFramework.Station).WaterFlowUnit = ControllerEmulation.FlowUnit_e.LPM
                    End If
                End If

                contIndex += 1

            Next
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' For every program index and every sensor, picks the action column that matches the sensor's
    ''' number (1 to 4) and maps it to that program's response: Leave becomes Ignore, Skip becomes
    ''' Suspend, PauseProgram becomes Pause. Sensors with other numbers, and action values outside
    ''' these three, leave the response unchanged.
    ''' </summary>
    Private Sub ResolveSensorResponses(ByVal irrigationController As ACCController, ByVal sensorActions As AccSvrCore.structSensorOperation)

        Dim programCount As Integer
        Dim sensorCount As Integer

        Try
            For programCount = 0 To irrigationController.ProgramsList.Count - 1
                For sensorCount = 0 To irrigationController.Sensors.Count - 1
                    ' programCount indexes both sensorActions.SensorAction and
                    ' sensor.SensorResponses, so each must hold at least ProgramsList.Count
                    ' entries. A shorter array throws, and the handler then stops all remaining
                    ' updates.
                    Dim sensor As SensorACC = CType(irrigationController.Sensors(sensorCount), SensorACC)
                    Select Case sensor.SensorNumber
                        Case 1

                            Select Case sensorActions.SensorAction(programCount).Sensor1_Action
                                Case AccSvrCore.enumSensorOperation.Leave
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Ignore
                                Case AccSvrCore.enumSensorOperation.Skip
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Suspend
                                Case AccSvrCore.enumSensorOperation.PauseProgram
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Pause
                            End Select

                        Case 2


                            Select Case sensorActions.SensorAction(programCount).Sensor2_Action
                                Case AccSvrCore.enumSensorOperation.Leave
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Ignore
                                Case AccSvrCore.enumSensorOperation.Skip
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Suspend
                                Case AccSvrCore.enumSensorOperation.PauseProgram
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Pause
                            End Select
                        Case 3

                            Select Case sensorActions.SensorAction(programCount).Sensor3_Action
                                Case AccSvrCore.enumSensorOperation.Leave
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Ignore
                                Case AccSvrCore.enumSensorOperation.Skip
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Suspend
                                Case AccSvrCore.enumSensorOperation.PauseProgram
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Pause
                            End Select
                        Case 4


                            Select Case sensorActions.SensorAction(programCount).Sensor4_Action
                                Case AccSvrCore.enumSensorOperation.Leave
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Ignore
                                Case AccSvrCore.enumSensorOperation.Skip
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Suspend
                                Case AccSvrCore.enumSensorOperation.PauseProgram
                                    sensor.SensorResponses(programCount).ProgramResponse = eACCSensorResponse.Pause
                            End Select
                    End Select 'Sensor Number
                Next 'Sensor Controllers
            Next 'Programs List
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the controller's first flow sensor settings onto the controller's flow meter,
    ''' creating the meter if there is none. The meter is always set to port A.
    ''' </summary>
    Private Sub ResolveControllerFlowSensor(ByVal irrigationController As ACCController, ByVal controllerFlow1Sensor As AccSvrCore.structControllerFlowSensor)

        Try
            'now set the flow sensor
            If (irrigationController.FlowMeter IsNot Nothing) Then
                irrigationController.FlowMeter.FlowMeterType = controllerFlow1Sensor.Type
                irrigationController.FlowMeter.Address = controllerFlow1Sensor.Address
                irrigationController.FlowMeter.IsPortA = True
                ' KFactor and Offset are copied only for K-factor sensors. For other types an
                ' existing meter keeps its previous values.
                If (controllerFlow1Sensor.Type = AccSvrCore.enumSensorType.K_Factor) Then
                    irrigationController.FlowMeter.KFactor = controllerFlow1Sensor.KFactor
                    irrigationController.FlowMeter.Offset = controllerFlow1Sensor.Offset
                End If

                ' A sensor on a decoder is placed at ADM1; otherwise it is located on the
                ' controller.
                If (controllerFlow1Sensor.OnDecoder = True) Then
                    irrigationController.FlowMeter.SensorLocation = ControllerEmulation.SharedLib.SensorLocationType.ADM1
                Else
                    irrigationController.FlowMeter.SensorLocation = ControllerEmulation.SharedLib.SensorLocationType.Controller
                End If
            Else
                'flow meter does not exist for this sensor so add one.
                irrigationController.FlowMeter = New FlowMeter
                irrigationController.FlowMeter.FlowMeterType = controllerFlow1Sensor.Type
                irrigationController.FlowMeter.IsPortA = True
                If (controllerFlow1Sensor.Type = AccSvrCore.enumSensorType.K_Factor) Then
                    irrigationController.FlowMeter.KFactor = controllerFlow1Sensor.KFactor
                    irrigationController.FlowMeter.Offset = controllerFlow1Sensor.Offset
                End If
                irrigationController.FlowMeter.Address = controllerFlow1Sensor.Address
                If (controllerFlow1Sensor.OnDecoder = True) Then
                    irrigationController.FlowMeter.SensorLocation = ControllerEmulation.SharedLib.SensorLocationType.ADM1
                Else
                    irrigationController.FlowMeter.SensorLocation = ControllerEmulation.SharedLib.SensorLocationType.Controller
                End If
                ' The new meter takes the site's next flow-meter ID and the counter is then
                ' advanced. Example: NextID 7 gives the meter ID 7 and leaves the counter at 8.
                irrigationController.FlowMeter.ID = irrigationController.Site.System.NextID(TableType.eFlowMeterTable)
                'increment the ID
                irrigationController.Site.System.NextID(TableType.eFlowMeterTable) += 1
            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Copies both PMV location and state values straight onto the controller with no mapping or
    ''' validation.
    ''' </summary>
    Private Sub ResolveControllerPMV(ByVal irrigationController As ACCController, ByVal controllerPMV As AccSvrCore.structPMVOperation)

        Try

            irrigationController.PMV1LocationType = controllerPMV.PMV1Location
            irrigationController.PMV1SettingType = controllerPMV.PMV1State
            irrigationController.PMV2LocationType = controllerPMV.PMV2Location
            irrigationController.PMV2SettingType = controllerPMV.PMV2State

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the reported stack mode onto the controller mode: StackOverlap becomes Cascade,
    ''' SmartStack becomes Smartstack, SSG_Smartstack becomes SSG. Any other stack mode leaves
    ''' ControllerMode unchanged.
    ''' </summary>
    Private Sub ResolveControllerStartTimeOptions(ByVal irrigationController As ACCController, ByVal controllerStartTimeOptions As AccSvrCore.structControllerStartTimeOptions)

        Try
            'set operation mode options

            Select Case controllerStartTimeOptions.StackMode
                Case AccSvrCore.enumControllerMode.StackOverlap
                    irrigationController.ControllerMode = ControllerEmulation.ControllerMode_e.CascadeMode
                Case AccSvrCore.enumControllerMode.SmartStack
                    irrigationController.ControllerMode = ControllerEmulation.ControllerMode_e.SmartstackMode
                Case AccSvrCore.enumControllerMode.SSG_Smartstack
                    irrigationController.ControllerMode = ControllerEmulation.ControllerMode_e.SSGMode
            End Select

            'set SmartStack Threshold option
            irrigationController.SmartstackSSGMode = CType(CInt(controllerStartTimeOptions.SSGThreshold), ControllerEmulation.ACCSmartstackSSGMode_e)

            ' The SSG threshold line above converts by numeric value, so it relies on both
            ' enumerations sharing the same values. The stack threshold is copied as is.
            irrigationController.SmartStackProgrammableStations = controllerStartTimeOptions.StackThreshold

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub


#End Region ' Utility Functions

#Region "Event Utility Functions"

    ''' <summary>
    ''' Wraps the given object in a new EventLogEntryDecodeOptions. If construction throws, the
    ''' handler runs and the function returns Nothing.
    ''' </summary>
    Public Function GetEventLogEntryDecodeOptions(ByVal obj As Object) As IMSCore.CoreFramework.EventLogEntryDecodeOptions
        Try
            Dim decodeOptions As New EventLogEntryDecodeOptions(obj)
            Return decodeOptions
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

#End Region 'Event Utility Functions

End Class 'ACCComManager
