Option Explicit On

Imports System.Text
Imports System.IO
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel
Imports L337Toolkit
Imports System.Math
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework

Imports System.Windows.Forms

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer

#Region " Member Vars "

#End Region

    ''' <summary>
    ''' Turns each alarm event log entry into an AlarmACC on the controller's AlarmList. A Nothing
    ''' or empty array does nothing. Entries dated on or before 01/01/2001 are dropped.
    ''' </summary>
    Private Sub ProcessAlarmEventLog(ByVal accController As IMSCore.CoreFramework.ACCController, ByVal AlarmEventLogArray() As AccServerCore.AccCoreFramework.structAlarmEventLog)
        Try
            If Not AlarmEventLogArray Is Nothing AndAlso AlarmEventLogArray.Length > 0 Then

                Dim intAlarmEventLogLoop As Integer
                Dim oAlarmEventLogEntry As AccServerCore.AccCoreFramework.structAlarmEventLog

                For intAlarmEventLogLoop = 0 To AlarmEventLogArray.Length - 1
                    oAlarmEventLogEntry = AlarmEventLogArray(intAlarmEventLogLoop)

                    'Check for bad dates (probably due to facepack reset during alarm) as case dev-555 indicates that alarm event log entries were added
                    'and then the facepack was reset by a battery change.  During alarm.  A facepack reset doesn't clear the log.  It has a bad event date
                    'and this resulted in the op date for the alarm (nightly comm) entry to be an invalid date.  Which threw off etos import because it picked the first
                    'entry for the date on the date list for the nightly comm entry to be the import date.  Which caused no alarms and no irrigation to be imported
                    'since the job crashed on start up or termination.
                    If DateTime.Compare(oAlarmEventLogEntry.EventDate, DateValue("01/01/2001")) <= 0 Then
                        Continue For
                    End If

                    Dim oAlarm As New AlarmACC

                    ' Read the shared counter before bumping it, so each alarm takes the current
                    ' value and the next one gets the following number. With NextID at 100, this
                    ' alarm gets 100 and the counter becomes 101. Entries skipped by the date
                    ' check above never use up an ID.
                    oAlarm.AlarmID = accController.Site.System.NextID(IMSCore.IMMSEnums.TableType.Alarm_tt_e)
                    accController.Site.System.NextID(IMSCore.IMMSEnums.TableType.Alarm_tt_e) += 1

                    ' If decoding or a cast fails, the alarm is still added with its ID and
                    ' whatever fields were set before the failure.
                    Try
                        'Error handling strategy:
                        'We will not prevent the alarm from being created, we'll just leave the reason as NoReasonIndex
                        'If we reach the level where we need to create the substitute description and reason ID's, we do it
                        'here and don't change it anywhere else.  Change what needs to be changed for this Alarm at this level.
                        Dim commManagerDecode As IMSCore.CoreFramework.EventLogEntryDecodeOptions
                        commManagerDecode = Me.GetEventLogEntryDecodeOptions(oAlarmEventLogEntry)
                        oAlarm.LogType = AccServerCore.AccCoreFramework.enumLogType.AlarmEventLog 'event log type
                        oAlarm.Controller = accController
                        oAlarm.StartTime = oAlarmEventLogEntry.EventDate
                        oAlarm.AlarmDate = oAlarmEventLogEntry.EventDate
                        oAlarm.EventDate_ACC = oAlarmEventLogEntry.EventDate
                        oAlarm.Mode_ACC = oAlarmEventLogEntry.ModeID
                        oAlarm.Description_ACC = oAlarmEventLogEntry.Description
                        oAlarm.Reason_ACC = oAlarmEventLogEntry.Reason
                        oAlarm.Address = oAlarmEventLogEntry.StationNo
                        oAlarm.ProgramIndex = oAlarmEventLogEntry.ProgramNo
                        oAlarm.AddressType = commManagerDecode.AddressType
                        oAlarm.SSGNumber = oAlarmEventLogEntry.SSGNo
                        ' If ControllerGlobals does not hold this structure, the cast throws. The
                        ' remaining fields and ignore flags are then skipped, but the alarm is
                        ' still added.
                        oAlarm.FacepackFirmwareVersion = CType(accController.ControllerGlobals, AccServerCore.AccCoreFramework.structEventModeGlobals).FirmwareVersion
                        oAlarm.FacepackEngineeringVersion = CType(accController.ControllerGlobals, AccServerCore.AccCoreFramework.structEventModeGlobals).EngineeringRevision

                        ' A description of 0 carries the sensor type in place of a program number.
                        ' This runs before the ignore flags, so Ignore_Program still overrides it.
                        If oAlarmEventLogEntry.Description = 0 Then 'NO DATA = 0
                            'No Data Description - address contains the SensorType and station contains nothing
                            oAlarm.ProgramIndex = oAlarmEventLogEntry.SensorType 'This will be a valid Flow Sensor 1 index
                        End If

                        ' The ignore flags run last so they override every value set above. -1
                        ' marks a field as not applicable.
                        If commManagerDecode.Ignore_StaAdd Then
                            oAlarm.Address = -1
                        End If
                        If commManagerDecode.Ignore_Program Then
                            oAlarm.ProgramIndex = -1
                        End If
                        If commManagerDecode.Ignore_Reason Then
                            oAlarm.Reason_ACC = -1
                        End If
                        If commManagerDecode.Ignore_Runtime Then
                            oAlarm.Duration = -1
                        End If

                    Catch ex As Exception
                        mUnknownExceptionHandler.HandleException(ex, True)
                    End Try

                    'adds the alarm to the controller's alarm list
                    accController.AlarmList.Add(oAlarm)

                Next
            End If
        Catch ex As Exception
            ' Anything thrown outside the inner Try, such as the ID lookup or the list add, stops
            ' processing of the remaining entries. Alarms already added stay in the list.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a log item for every valid, well-dated station entry and saves them all to the
    ''' database after the loop. When HandleWaterApplied is True, it also adds runtimes to the
    ''' station and group totals and logs a per-station summary.
    ''' </summary>
    Private Sub ProcessStationLog(ByVal accController As IMSCore.CoreFramework.ACCController, ByVal StationEventLogArray() As AccServerCore.AccCoreFramework.structStationEventLog, ByVal HandleWaterApplied As Boolean)
        Try
            Dim CollectionOfACCStationLogItems As New Collection(Of ACCStationLogItem)

            Dim ProcessStationLogItemWriteAllStatements_Flag As Boolean
            Dim ShowStationRuntimeTotals_Flag As Boolean

            Dim InvalidRecordCount As Integer = 0

            ' Passed to every detailed Writemsg call in this method.
            ProcessStationLogItemWriteAllStatements_Flag = accController.HasSeparateDebugFile

            If Not StationEventLogArray Is Nothing AndAlso StationEventLogArray.Length > 0 Then
                'For CoreProcessing functions
                WriteToCommLog(String.Concat(accController.Site.FullName, ", ", accController.FullName, ": Processing Station Log entries.  Total count = ", StationEventLogArray.Length), False, ProcessStationLogItemWriteAllStatements_Flag)

                Dim intStationEventLogLoop As Integer
                Dim oStationEventLogEntry As AccServerCore.AccCoreFramework.structStationEventLog
                Dim ExecuteRuntimeProcessing_Flag As Boolean = True

                For intStationEventLogLoop = 0 To StationEventLogArray.Length - 1
                    ' Reset for every entry, so a manual-mode exclusion on one entry never carries
                    ' over to the next.
                    ExecuteRuntimeProcessing_Flag = True

                    oStationEventLogEntry = StationEventLogArray(intStationEventLogLoop)

                    ' Invalid entries are only counted. They create no item and use up no alarm
                    ' ID.
                    If oStationEventLogEntry.IsValid Then

                        'Check for bad dates (probably due to facepack reset during alarm) as case dev-555 indicates that alarm event log entries were added
                        'and then the facepack was reset by a battery change.  During alarm.  A facepack reset doesn't clear the log.  It has a bad event date
                        'and this resulted in the op date for the alarm (nightly comm) entry to be an invalid date.  Which threw off etos import because it picked the first
                        'entry for the date on the date list for the nightly comm entry to be the import date.  Which caused no alarms and no irrigation to be imported
                        'since the job crashed on start up or termination.
                        If DateTime.Compare(oStationEventLogEntry.EventDate, DateValue("01/01/2001")) <= 0 Then
                            Continue For
                        End If

                        Dim oStationAlarm As New ACCStationLogItem

                        'We will blindly add the alarm.  Any values we will not want in reports, we will set the appropriate indexes to zero upon creation.
                        'This may create some discrepancies in the information which comes up on the reports, but it will guarantee that the alarm gets
                        'created, and well-documented conditions will be noticed.

                        oStationAlarm.AlarmID = accController.Site.System.NextID(IMSCore.IMMSEnums.TableType.Alarm_tt_e)
                        accController.Site.System.NextID(IMSCore.IMMSEnums.TableType.Alarm_tt_e) += 1

                        Try
                            'Error handling strategy:
                            'We will not prevent the alarm from being created, we'll just leave the reason as NoReasonIndex
                            'If we reach the level where we need to create the substitute description and reason ID's, we do it
                            'here and don't change it anywhere else.  Change what needs to be changed for this Alarm at this level.
                            Dim commManagerDecode As IMSCore.CoreFramework.EventLogEntryDecodeOptions
                            commManagerDecode = Me.GetEventLogEntryDecodeOptions(oStationEventLogEntry)
                            ' EventDate is taken as the end of the run, so the start is found by
                            ' subtracting RunTime seconds: an entry at 06:30:00 with RunTime 900
                            ' starts at 06:15:00. All three date fields below get this start time,
                            ' while the alarm and system logs store the raw EventDate.
                            Dim vCalculatedStartDate = oStationEventLogEntry.EventDate.AddSeconds(-1 * oStationEventLogEntry.RunTime)
                            oStationAlarm.LogType = AccServerCore.AccCoreFramework.enumLogType.StationEventLog 'event log type
                            oStationAlarm.Controller = accController
                            oStationAlarm.StartTime = vCalculatedStartDate
                            oStationAlarm.AlarmDate = vCalculatedStartDate
                            oStationAlarm.EventDate_ACC = vCalculatedStartDate
                            oStationAlarm.Mode_ACC = oStationEventLogEntry.ModeID
                            oStationAlarm.Description_ACC = oStationEventLogEntry.Description
                            ' Station entries never carry a reason.
                            oStationAlarm.Reason_ACC = -1
                            ' ProgramNo is 1-based and ProgramIndex is 0-based: program 1 is
                            ' stored as 0.
                            oStationAlarm.ProgramIndex = oStationEventLogEntry.ProgramNo - 1
                            oStationAlarm.Address = oStationEventLogEntry.Station
                            oStationAlarm.Duration = oStationEventLogEntry.RunTime
                            oStationAlarm.FacepackFirmwareVersion = CType(accController.ControllerGlobals, AccServerCore.AccCoreFramework.structEventModeGlobals).FirmwareVersion
                            oStationAlarm.FacepackEngineeringVersion = CType(accController.ControllerGlobals, AccServerCore.AccCoreFramework.structEventModeGlobals).EngineeringRevision
                            oStationAlarm.SSGNumber = oStationEventLogEntry.SSG

                            ' For each manual mode, the runtime counts toward water applied only
                            ' when the matching ETManualIrrigationDeficitRules flag is set. Single
                            ' station, SSG and timed manual runs also drop the program index to
                            ' -1. Program-based manual runs keep it. Modes not listed here are
                            ' always counted.
                            Select Case oStationEventLogEntry.ModeID

                                Case AccServerCore.AccCoreFramework.enumModeID.ManualOneStationMode
                                    oStationAlarm.ProgramIndex = -1
                                    If Not accController.ETManualIrrigationDeficitRules.MaintenanceRadioManualSingleStationMode Then
                                        ExecuteRuntimeProcessing_Flag = False
                                    End If

                                Case AccServerCore.AccCoreFramework.enumModeID.manualrun_ssg
                                    oStationAlarm.ProgramIndex = -1
                                    If Not accController.ETManualIrrigationDeficitRules.MaintenanceRadioManualSSGMode Then
                                        ExecuteRuntimeProcessing_Flag = False
                                    End If

                                Case AccServerCore.AccCoreFramework.enumModeID.ICRManualSingleStationMode 'ICR Single Station
                                    oStationAlarm.ProgramIndex = -1
                                    If Not accController.ETManualIrrigationDeficitRules.ICRManualSingleStationMode Then
                                        ExecuteRuntimeProcessing_Flag = False
                                    End If

                                Case AccServerCore.AccCoreFramework.enumModeID.manualrun_timed
                                    oStationAlarm.ProgramIndex = -1

                                    If Not accController.ETManualIrrigationDeficitRules.ManualOneStationMode Then
                                        ExecuteRuntimeProcessing_Flag = False
                                    End If

                                Case AccServerCore.AccCoreFramework.enumModeID.ManualProgramMode
                                    If Not accController.ETManualIrrigationDeficitRules.ManualProgramMode Then
                                        ExecuteRuntimeProcessing_Flag = False
                                    End If

                                Case AccServerCore.AccCoreFramework.enumModeID.ICRManualProgramMode
                                    If Not accController.ETManualIrrigationDeficitRules.ICRManualProgramMode Then
                                        ExecuteRuntimeProcessing_Flag = False
                                    End If

                                Case AccServerCore.AccCoreFramework.enumModeID.CustomManualProgramMode
                                    If Not accController.ETManualIrrigationDeficitRules.CustomManualProgramMode Then
                                        ExecuteRuntimeProcessing_Flag = False
                                    End If

                            End Select

                            ' Only these start and complete descriptions add runtime. Any of them
                            ' turns on the runtime summary header, even when the runtime itself is
                            ' excluded by mode or HandleWaterApplied is False.
                            Select Case oStationEventLogEntry.Description
                                Case AccServerCore.AccCoreFramework.enumStationEventLog.programruntimecomplete, _
                                    AccServerCore.AccCoreFramework.enumStationEventLog.manualruncomplete, _
                                    AccServerCore.AccCoreFramework.enumStationEventLog.customrevstart, _
                                    AccServerCore.AccCoreFramework.enumStationEventLog.customrevstartcomplete, _
                                    AccServerCore.AccCoreFramework.enumStationEventLog.customrev_custommanualprogstart, _
                                    AccServerCore.AccCoreFramework.enumStationEventLog.customrev_custommanualprogcomplete

                                    ShowStationRuntimeTotals_Flag = True

                                    Try

                                        If HandleWaterApplied Then

                                            Try

                                                Dim accStation As IMSCore.CoreFramework.Station

                                                'we need this here to validate the station number read in the comlink file.
                                                'Current existing code can break if the station number is invalid.

                                                accStation = accController.StationList.Item(oStationEventLogEntry.Station)

                                                If Not accStation Is Nothing Then
                                                    ' A station with SSGID above zero belongs to a
                                                    ' group. Its runtime is added to both the group
                                                    ' total and the station total. If the group lookup
                                                    ' returns Nothing, the station still gets its
                                                    ' minutes.
                                                    If accController.StationList.Item(oStationEventLogEntry.Station).SSGID > 0 Then

                                                        Dim ssgID As Integer = accController.StationList.Item(oStationEventLogEntry.Station).SSGID
                                                        Dim accSSG As IMSCore.CoreFramework.SSG = accController.GetSSGByID(ssgID)

                                                        If accSSG IsNot Nothing Then
                                                            If ExecuteRuntimeProcessing_Flag Then
                                                                ' RunTime is in seconds, and VB "/" gives a Double,
                                                                ' so 900 s adds 15 minutes and 90 s adds 1.5 rather
                                                                ' than being truncated.
                                                                accSSG.WaterAppliedMinutes += oStationEventLogEntry.RunTime / 60

                                                                WriteToCommLog(String.Concat(accController.Site.FullName, ", ", accController.FullName, ": WaterAppliedMinutes increased by ", Round(oStationEventLogEntry.RunTime / 60, 1), " (min) for <ssg> ", accSSG.NumberAndName, ": Cummulative Total = ", Round(accSSG.WaterAppliedMinutes, 1)), False, ProcessStationLogItemWriteAllStatements_Flag)
                                                            End If
                                                        End If

                                                        If ExecuteRuntimeProcessing_Flag Then
                                                            'Add the ssg runtime to the station run time and get a cummulative total
                                                            'when we display the minutes run by ssg
                                                            accController.StationList.Item(oStationEventLogEntry.Station).WaterAppliedMinutes += oStationEventLogEntry.RunTime / 60

                                                            WriteToCommLog(String.Concat(accController.Site.FullName, ", ", accController.FullName, ": WaterAppliedMinutes increased by ", Round(oStationEventLogEntry.RunTime / 60, 1), " (min) for <station> ", accController.StationList.Item(oStationEventLogEntry.Station).FullName, ": Total = ", Round(accController.StationList.Item(oStationEventLogEntry.Station).WaterAppliedMinutes, 1)), False, ProcessStationLogItemWriteAllStatements_Flag)
                                                        End If

                                                    Else

                                                        If ExecuteRuntimeProcessing_Flag Then
                                                            accController.StationList.Item(oStationEventLogEntry.Station).WaterAppliedMinutes += oStationEventLogEntry.RunTime / 60

                                                            WriteToCommLog(String.Concat(accController.Site.FullName, ", ", accController.FullName, ": WaterAppliedMinutes increased by ", Round(oStationEventLogEntry.RunTime / 60, 1), " (min) for <station> ", accController.StationList.Item(oStationEventLogEntry.Station).FullName, ": Cummulative Total = ", Round(accController.StationList.Item(oStationEventLogEntry.Station).WaterAppliedMinutes, 1)), False, ProcessStationLogItemWriteAllStatements_Flag)
                                                        End If
                                                    End If
                                                Else
                                                    WriteToCommLog("ProcessStationLog: Invalid station number of " & CStr(oStationEventLogEntry.Station), False, accController.HasSeparateDebugFile)
                                                    ' This leaves only this inner Try. The entry still
                                                    ' becomes a log item and is saved below.
                                                    Exit Try
                                                End If

                                            Catch ex As Exception
                                                WriteToCommLog("ProcessStationLog Error: Line 4046 Catch block", False, accController.HasSeparateDebugFile)
                                                mUnknownExceptionHandler.HandleException(ex, True)
                                            End Try


                                        End If

                                    Catch ex As Exception
                                        mUnknownExceptionHandler.HandleException(ex, True)
                                    End Try

                            End Select

                            ' The ignore flags are applied after the water-applied step. They
                            ' change only the stored item, so a Duration of -1 here does not undo
                            ' minutes already added to the station or group totals.
                            If commManagerDecode.Ignore_StaAdd Then
                                oStationAlarm.Address = -1
                            End If
                            If commManagerDecode.Ignore_Program Then
                                oStationAlarm.ProgramIndex = -1
                            End If
                            If commManagerDecode.Ignore_Reason Then
                                oStationAlarm.Reason_ACC = -1
                            End If
                            If commManagerDecode.Ignore_Runtime Then
                                oStationAlarm.Duration = -1
                            End If

                        Catch ex As Exception
                            ' The item is still added to the collection after a failure here.
                            mUnknownExceptionHandler.HandleException(ex, True)
                        End Try

                        CollectionOfACCStationLogItems.Add(oStationAlarm)

                    Else

                        InvalidRecordCount += 1

                    End If

                Next

                'Save the alarms to the database
                If CollectionOfACCStationLogItems.Count > 0 Then
                    ' One connection is shared by every write and is disposed on leaving the Using
                    ' block, even when a write throws. A throw stops the remaining writes and
                    ' skips the runtime summary.
                    Using SqlConnection As New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

                        For Each ACCStationLogItem As ACCStationLogItem In CollectionOfACCStationLogItems
                            ACCStationLogItem.WriteToDB(SqlConnection)
                        Next

                    End Using
                End If

                ' The totals are read from the station objects, which this method only ever adds
                ' to. Any minutes already held before this call are listed too.
                If HandleWaterApplied Then
                    'Listing of station runtime totals.
                    'Displays just the records with an entry.
                    'To begin the listing a record with this message is written to the log:
                    'Listing station runtime totals-- > Sta#-Minutes

                    Dim listOfWaterAppliedMinutes As New List(Of String)
                    Dim WateredStationsCount As Integer

                    For Each accStation As IMSCore.CoreFramework.Station In accController.StationList

                        ' The header is written only while passing the station with LocalID 1. If
                        ' no station has that ID, the header is never written.
                        If accStation.LocalID = 1 Then
                            If ShowStationRuntimeTotals_Flag Then
                                UpdateGUI(GenericCommManager.I18n.GetString("SYNC_LISTING_548"), CommMSGType_e.MSG_EVNT, accController.Site, accController, False)
                            End If
                        End If

                        If accStation.WaterAppliedMinutes > 0 Then
                            Dim numberAndWateredMinutes As String

                            ' Show one decimal when a second decimal adds nothing, otherwise two.
                            ' 12.5 shows as 12.5, and 12.333 shows as 12.33. Math.Round uses
                            ' banker's rounding, so 12.25 rounds to 12.2 at one decimal, differs
                            ' from 12.25, and is shown as 12.25.
                            Dim roundOff1 As Double = Math.Round(accStation.WaterAppliedMinutes, 1)
                            Dim roundOff2 As Double = Math.Round(accStation.WaterAppliedMinutes, 2)
                            Dim selectedRoundOff As Double

                            If roundOff1 = roundOff2 Then
                                selectedRoundOff = Math.Round(accStation.WaterAppliedMinutes, 1)
                            Else
                                selectedRoundOff = Math.Round(accStation.WaterAppliedMinutes, 2)
                            End If

                            ' LocalID is padded to two digits, so station 7 with 12.5 minutes
                            ' gives "07-12.5". Station 105 stays "105".
                            numberAndWateredMinutes = String.Concat(Format(accStation.LocalID, "00"), "-", selectedRoundOff)

                            listOfWaterAppliedMinutes.Add(numberAndWateredMinutes)

                            WateredStationsCount += 1
                        End If

                    Next


                    Dim arrWaterAppliedMinutes() As String

                    ' The array is filled only when the list has entries, and it is read only
                    ' under that same condition below.
                    If listOfWaterAppliedMinutes.Count > 0 Then
                        arrWaterAppliedMinutes = listOfWaterAppliedMinutes.ToArray
                    End If

                    If listOfWaterAppliedMinutes.Count > 0 Then
                        UpdateGUI(String.Concat(" --> ", Join(arrWaterAppliedMinutes, ",")), CommMSGType_e.MSG_EVNT, accController.Site, accController, False)
                        WriteToCommLog(String.Concat(accController.Site.FullName, ", ", accController.FullName, ": Listing station runtime totals --> Sta#-Minutes"), False, ProcessStationLogItemWriteAllStatements_Flag)
                        WriteToCommLog(String.Concat(accController.Site.FullName, ", ", accController.FullName, " --> ", Join(arrWaterAppliedMinutes, ",")), False, ProcessStationLogItemWriteAllStatements_Flag)

                    End If

                End If

            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Turns each system event log entry into an AlarmACC with mode 0, and with reason, address and
    ''' address type set to -1. A syncfinished entry is built and takes an alarm ID, but it is not
    ''' added to the list.
    ''' </summary>
    Private Sub ProcessSystemEventLog(ByVal accController As IMSCore.CoreFramework.ACCController, ByVal SystemEventLogArray() As AccServerCore.AccCoreFramework.structSystemEventLog)
        Try
            If Not SystemEventLogArray Is Nothing AndAlso SystemEventLogArray.Length > 0 Then

                Dim intSystemEventLogLoop As Integer
                Dim oSystemEventLogEntry As AccServerCore.AccCoreFramework.structSystemEventLog

                For intSystemEventLogLoop = 0 To SystemEventLogArray.Length - 1

                    oSystemEventLogEntry = SystemEventLogArray(intSystemEventLogLoop)


                    'Check for bad dates (probably due to facepack reset during alarm) as case dev-555 indicates that alarm event log entries were added
                    'and then the facepack was reset by a battery change.  During alarm.  A facepack reset doesn't clear the log.  It has a bad event date
                    'and this resulted in the op date for the alarm (nightly comm) entry to be an invalid date.  Which threw off etos import because it picked the first
                    'entry for the date on the date list for the nightly comm entry to be the import date.  Which caused no alarms and no irrigation to be imported
                    'since the job crashed on start up or termination.
                    If DateTime.Compare(oSystemEventLogEntry.EventDate, DateValue("01/01/2001")) <= 0 Then
                        Continue For
                    End If

                    Dim oAlarm As New AlarmACC

                    oAlarm.AlarmID = accController.Site.System.NextID(IMSCore.IMMSEnums.TableType.Alarm_tt_e)
                    accController.Site.System.NextID(IMSCore.IMMSEnums.TableType.Alarm_tt_e) += 1

                    Try
                        'Error handling strategy:
                        'We will not prevent the alarm from being created, we'll just leave the reason as NoReasonIndex
                        'If we reach the level where we need to create the substitute description and reason ID's, we do it
                        'here and don't change it anywhere else.  Change what needs to be changed for this Alarm at this level.
                        Dim commManagerDecode As IMSCore.CoreFramework.EventLogEntryDecodeOptions
                        commManagerDecode = Me.GetEventLogEntryDecodeOptions(oSystemEventLogEntry)
                        oAlarm.LogType = AccServerCore.AccCoreFramework.enumLogType.SystemEventLog 'event log type
                        oAlarm.Controller = accController
                        oAlarm.StartTime = oSystemEventLogEntry.EventDate
                        oAlarm.AlarmDate = oSystemEventLogEntry.EventDate
                        oAlarm.EventDate_ACC = oSystemEventLogEntry.EventDate
                        oAlarm.Mode_ACC = 0
                        oAlarm.Description_ACC = oSystemEventLogEntry.Description

                        Select Case oSystemEventLogEntry.Description
                            'MAM Timeout 
                            Case AccServerCore.AccCoreFramework.enumSystemEventLog.mammodeexit, AccServerCore.AccCoreFramework.enumSystemEventLog.mammodetimeout

                                ' For a mode exit or timeout, Duration is MAMTime, and AlarmDate
                                ' is ChangedTime plus MAMTime minutes: a change at 08:00 with
                                ' MAMTime 30 gives 08:30. StartTime keeps the EventDate.
                                oAlarm.Duration = oSystemEventLogEntry.MAMTime
                                oAlarm.AlarmDate = DateAdd(DateInterval.Minute, oSystemEventLogEntry.MAMTime, oSystemEventLogEntry.ChangedTime)
                                oAlarm.ProgramIndex = -1

                                'Manual Program Start
                            Case AccServerCore.AccCoreFramework.enumSystemEventLog.manualstp_start, AccServerCore.AccCoreFramework.enumSystemEventLog.manualrun_start
                                ' A manual program start stores ProgramNo exactly as given.
                                oAlarm.ProgramIndex = oSystemEventLogEntry.ProgramNo
                            Case Else
                                oAlarm.ProgramIndex = -1
                        End Select

                        oAlarm.Reason_ACC = -1
                        oAlarm.Address = -1
                        oAlarm.AddressType = -1


                        If commManagerDecode.Ignore_StaAdd Then
                            oAlarm.Address = -1
                        End If
                        If commManagerDecode.Ignore_Program Then
                            oAlarm.ProgramIndex = -1
                        End If
                        If commManagerDecode.Ignore_Reason Then
                            oAlarm.Reason_ACC = -1
                        End If
                        If commManagerDecode.Ignore_Runtime Then
                            oAlarm.Duration = -1
                        End If

                    Catch ex As Exception
                        mUnknownExceptionHandler.HandleException(ex, True)
                    End Try

                    ' Each version is set in its own Try, so a failed cast loses only that field.
                    ' These run even when the block above failed.
                    Try
                        oAlarm.FacepackEngineeringVersion = CType(accController.ControllerGlobals, AccServerCore.AccCoreFramework.structEventModeGlobals).EngineeringRevision
                    Catch ex As Exception
                        mUnknownExceptionHandler.HandleException(ex, True)
                    End Try

                    Try
                        oAlarm.FacepackFirmwareVersion = CType(accController.ControllerGlobals, AccServerCore.AccCoreFramework.structEventModeGlobals).FirmwareVersion
                    Catch ex As Exception
                        mUnknownExceptionHandler.HandleException(ex, True)
                    End Try

                    'Don't add the sync complete message
                    If oAlarm.Description_ACC <> AccServerCore.AccCoreFramework.enumSystemEventLog.syncfinished Then
                        accController.AlarmList.Add(oAlarm)
                    End If

                Next

            End If
        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' The alarm log is handled before the system log, so its entries get the lower alarm IDs and
    ''' come first in AlarmList.
    ''' </summary>
    Private Sub ProcessEvents(ByVal accController As IMSCore.CoreFramework.ACCController, ByVal AlarmEventLogArray() As AccServerCore.AccCoreFramework.structAlarmEventLog, ByVal StationEventLogArray() As AccServerCore.AccCoreFramework.structStationEventLog, ByVal SystemEventLogArray() As AccServerCore.AccCoreFramework.structSystemEventLog)
        Try

            ProcessAlarmEventLog(accController, AlarmEventLogArray)

            ProcessSystemEventLog(accController, SystemEventLogArray)

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' ProgramNo is 1-based, so program 3 maps to ProgramsList item 2. A missing program is
    ''' skipped.
    ''' </summary>
    Private Sub ProcessPrograms(ByVal accController As IMSCore.CoreFramework.ACCController, ByVal program As AccServerCore.AccCoreFramework.structFCPProgram)
        Try

            Dim acp As IMSCore.CoreFramework.ACCProgram = accController.ProgramsList.Item(program.ProgramNo - 1)

            If Not acp Is Nothing Then
                ProcessCoreProgramData(program, acp)
            End If

        Catch ex As Exception
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try

    End Sub


End Class
