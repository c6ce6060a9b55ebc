' Saves edited controller objects to SQL Server through stored procedures: an ACC non-water
' window, a site, a controller with its manual irrigation deficit rules, and a clear of a
' controller's alarms. Each shared method opens the passed connection only if it is closed, fills
' a SqlCommand with one parameter per field, runs it, and on success sets the object's DataStatus
' to Unchanged. ModifyController hands the rules to AddETManualIrrRule or ModifyETManualIrrRules
' and then reads the rules' DataStatus to learn whether that save worked. Exceptions go to
' UnexpectedExceptionHandler.HandleException, after which a method returns False or, if it returns
' nothing, just ends. The connection is assigned to SqlCommand.Connection, so at run time it must
' be a SqlConnection.
Imports L337Toolkit

Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess

        ''' <summary>
        ''' Saves one ACC non-water window through spUpdate_ACCNWW. It returns True after the update
        ''' runs and the window is marked Unchanged, or False after the exception has gone to the
        ''' handler. The function declares no return type, so the Boolean comes back as an Object.
        ''' </summary>
        Public Shared Function ModifyACCNonWaterWindow(ByVal idb As IDbConnection, ByRef nww As IMSCore.CoreFramework.NonWaterWindowACC)
            Dim ueh As New UnexpectedExceptionHandler("ModifyACCNonWaterWindow")
            Dim sc As New SqlClient.SqlCommand
            Dim startTime As DateTime
            Dim endTime As DateTime

            ' Only the hour and minute of the window are kept, placed on today's date with seconds
            ' zeroed. Example: a StartTime of 22:15:40 saved on any day becomes that day at
            ' 22:15:00, so the stored date part is always the day of the save, not the window's
            ' own date.
            startTime = New DateTime(Now.Year, Now.Month, Now.Day, nww.StartTime.Hour, nww.StartTime.Minute, 0)
            endTime = New DateTime(Now.Year, Now.Month, Now.Day, nww.EndTime.Hour, nww.EndTime.Minute, 0)

            Try
                ' The connection is opened only when it is closed and is left open afterwards, so
                ' the caller keeps ownership of it.
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If
                With sc
                    .CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' @ID picks the existing window row that the procedure updates.
                    .Parameters.Add(New SqlClient.SqlParameter("@ID", nww.NonWaterWindowID))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProgramID", nww.Program.ProgramID))

                    ' A missing note is sent as an empty string, so the parameter always carries a
                    ' value.
                    If nww.Note Is Nothing Then
                        .Parameters.Add(New SqlClient.SqlParameter("@Notes", ""))
                    Else
                        .Parameters.Add(New SqlClient.SqlParameter("@Notes", nww.Note))
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@StartTime", startTime))
                    .Parameters.Add(New SqlClient.SqlParameter("@EndTime", endTime))

                    If nww.DailySchedule Is Nothing Then
                        .Parameters.Add(New SqlClient.SqlParameter("@DailySchedule", ""))
                    Else
                        .Parameters.Add(New SqlClient.SqlParameter("@DailySchedule", nww.DailySchedule))
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@ReferenceDate", nww.ReferenceDate))
                    ' Both Program and Program.Controller must be set, because the controller ID
                    ' is read through the program; a missing one throws and the function returns
                    ' False.
                    .Parameters.Add(New SqlClient.SqlParameter("@ControllerID", nww.Program.Controller.ControllerID))

                    .Parameters.Add(New SqlClient.SqlParameter("@InUse", nww.InUse))


                    .CommandText = "spUpdate_ACCNWW"
                End With

                With sc
                    .CommandType = CommandType.StoredProcedure
                    .ExecuteNonQuery()
                    .Dispose()
                End With

                ' The status is reset only after ExecuteNonQuery returns, so a failed update
                ' leaves the window's earlier status in place.
                nww.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Unchanged
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Writes every field of a site through spUpdate_Site. It returns True once the procedure
        ''' has run, or False after the exception has gone to the handler, in which case the site's
        ''' DataStatus is not touched.
        ''' </summary>
        Public Shared Function ModifySite(ByVal idb As IDbConnection, ByRef sit As IMSCore.CoreFramework.SiteBase) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("ModifySite")
            Dim sc As New SqlClient.SqlCommand
            Dim ipAddress As String

            Try
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If

                With sc
                    .Connection = idb
                    .CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    ' The site's SiteID is sent as @LocationID, the name the procedure uses for
                    ' the same key.
                    .Parameters.Add(New SqlClient.SqlParameter("@LocationID", sit.SiteID))
                    .Parameters.Add(New SqlClient.SqlParameter("@LocalID", sit.LocalID))
                    .Parameters.Add(New SqlClient.SqlParameter("@SystemID", sit.SystemID))
                    .Parameters.Add(New SqlClient.SqlParameter("@LocationName", sit.SiteName))
                    .Parameters.Add(New SqlClient.SqlParameter("@RFID", sit.RFID))

                    ' Description, PhoneNumber and IPAddress are each sent as an empty string when
                    ' they are Nothing.
                    If sit.Description Is Nothing Then
                        .Parameters.Add(New SqlClient.SqlParameter("@Description", ""))
                    Else
                        .Parameters.Add(New SqlClient.SqlParameter("@Description", sit.Description))
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@WaterFlow", sit.MaxWaterFlow))
                    .Parameters.Add(New SqlClient.SqlParameter("@WaterFlowUnits", sit.WaterFlowUnits))
                    .Parameters.Add(New SqlClient.SqlParameter("@CommType", sit.CommType))

                    If sit.PhoneNumber Is Nothing Then
                        .Parameters.Add(New SqlClient.SqlParameter("@PhoneNumber", ""))
                    Else
                        .Parameters.Add(New SqlClient.SqlParameter("@PhoneNumber", sit.PhoneNumber))
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@RepairFlag", sit.RepairFlag))
                    ' Damage date and time are passed through SQLDateTimeValue before binding, the
                    ' same step used for every date value in this class.
                    .Parameters.Add(New SqlClient.SqlParameter("@DamagedDate", SQLDateTimeValue(sit.DamagedDate)))
                    .Parameters.Add(New SqlClient.SqlParameter("@DamagedTime", SQLDateTimeValue(sit.DamagedTime)))
                    .Parameters.Add(New SqlClient.SqlParameter("@StartFlag", sit.StartFlag))


                    ' SiteType tells the procedure which kind of site this is: 1 for SiteACC, 0
                    ' for any other SiteBase. Only SiteACC has UseWriteDelay, so other sites send
                    ' 0.
                    If (TypeOf (sit) Is IMSCore.CoreFramework.SiteACC) Then
                        .Parameters.Add(New SqlClient.SqlParameter("@SiteType", 1))
                        .Parameters.Add(New SqlClient.SqlParameter("@UseWriteDelay", CType(sit, CoreFramework.SiteACC).UseWriteDelay))
                    Else
                        .Parameters.Add(New SqlClient.SqlParameter("@SiteType", 0))
                        .Parameters.Add(New SqlClient.SqlParameter("@UseWriteDelay", 0))
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@CommEnabled", sit.CommEnabled))
                    .Parameters.Add(New SqlClient.SqlParameter("@MapID", sit.MapID))


                    'add ipaddress here 

                    If sit.IPAddress Is Nothing Then
                        ipAddress = ""
                    Else
                        ipAddress = sit.IPAddress
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@IPAddress", ipAddress))
                    .Parameters.Add(New SqlClient.SqlParameter("@IPPort", sit.IPPort))
                    .Parameters.Add(New SqlClient.SqlParameter("@ComPort", sit.ComPort))

                    .CommandText = "spUpdate_Site"
                    .CommandType = CommandType.StoredProcedure
                End With

                sc.ExecuteNonQuery()

                ' The site is marked Unchanged only after the update has returned without an
                ' exception.
                sit.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Unchanged

                sc.Dispose()
                Return True
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes all controller settings through spUpdate_Controller, then saves the controller's
        ''' manual irrigation deficit rules if they have changed. Site, Sensors and
        ''' ETandRainRetrievalPoint must be set. Returns False when an exception reaches the Catch
        ''' or the rules could not be saved.
        ''' </summary>
        Public Shared Function ModifyController(ByVal idb As IDbConnection, ByRef ctl As IMSCore.CoreFramework.ControllerBase) As Boolean

            Dim ueh As New UnexpectedExceptionHandler("ModifyController")

            Try
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If

                ' SmartStackProgrammableStations is the value stored as @MaxRunningPrograms
                ' further down.
                Dim maxprograms As Integer = ctl.SmartStackProgrammableStations

                ' Using disposes the command on every exit from this block, including the early
                ' Return False in the rules step and any exception.
                Using sc As New SqlClient.SqlCommand

                    sc.Connection = idb
                    With sc
                        .Connection = idb
                        .CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        .Parameters.Add(New SqlClient.SqlParameter("@ControllerID", ctl.ControllerID))
                        .Parameters.Add(New SqlClient.SqlParameter("@LocalID", ctl.LocalID))
                        .Parameters.Add(New SqlClient.SqlParameter("@LocationID", ctl.Site.SiteID))
                        .Parameters.Add(New SqlClient.SqlParameter("@ControllerName", ctl.ControllerName))

                        ' In Visual Basic, comparing a String to Nothing with = is also True for
                        ' an empty string, so both a null and an empty description send "".
                        If ctl.Description = Nothing Then
                            .Parameters.Add(New SqlClient.SqlParameter("@Description", ""))
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@Description", ctl.Description))
                        End If

                        .Parameters.Add(New SqlClient.SqlParameter("@Type", ctl.ControllerType))
                        ' The station count is taken from the current StationList at save time.
                        .Parameters.Add(New SqlClient.SqlParameter("@NumberOfStations", ctl.StationList.Count))
                        .Parameters.Add(New SqlClient.SqlParameter("@WaterFlow", ctl.MaxWaterFlow))
                        .Parameters.Add(New SqlClient.SqlParameter("@WaterFlowUnits", ctl.WaterFlowUnits))

                        ' Sensors must hold at least three entries for every controller and four
                        ' for an ACC controller; a shorter list throws and the function returns
                        ' False.
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor1Response", ctl.Sensors(0).SensorResponse))
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor1Type", ctl.Sensors(0).SensorType))
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor1TriggerDelay", ctl.Sensors(0).SensorTriggerDelay))
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor1ShutdownTime", ctl.Sensors(0).SensorShutdownTime))

                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor2Response", ctl.Sensors(1).SensorResponse))
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor2Type", ctl.Sensors(1).SensorType))
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor2TriggerDelay", ctl.Sensors(1).SensorTriggerDelay))
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor2ShutdownTime", ctl.Sensors(1).SensorShutdownTime))

                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor3Response", ctl.Sensors(2).SensorResponse))
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor3Type", ctl.Sensors(2).SensorType))
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor3TriggerDelay", ctl.Sensors(2).SensorTriggerDelay))
                        .Parameters.Add(New SqlClient.SqlParameter("@Sensor3ShutdownTime", ctl.Sensors(2).SensorShutdownTime))

                        .Parameters.Add(New SqlClient.SqlParameter("@SeasonAdjust", ctl.SeasonAdjust))
                        .Parameters.Add(New SqlClient.SqlParameter("@ValveDelay", ctl.ValveDelay))

                        ' ACC controllers send their fourth sensor, PMV, address, contact and
                        ' daylight-saving data, with the repair fields fixed at False and empty
                        ' dates. Every other controller is cast to BController and sends its
                        ' repair data, while the ACC-only fields get placeholders: 0, empty
                        ' strings, and -1 for address and master flag. A controller of neither
                        ' type fails the cast and ends in the Catch.
                        If TypeOf (ctl) Is CoreFramework.ACCController Then
                            .Parameters.Add(New SqlClient.SqlParameter("@RepairFlag", False))
                            .Parameters.Add(New SqlClient.SqlParameter("@DamagedDate", SQLDateTimeValue(Nothing)))
                            .Parameters.Add(New SqlClient.SqlParameter("@DamagedTime", SQLDateTimeValue(Nothing)))

                            .Parameters.Add(New SqlClient.SqlParameter("@NewICCFlag", False))

                            .Parameters.Add(New SqlClient.SqlParameter("@Sensor4Response", ctl.Sensors(3).SensorResponse))
                            .Parameters.Add(New SqlClient.SqlParameter("@Sensor4Type", ctl.Sensors(3).SensorType))
                            .Parameters.Add(New SqlClient.SqlParameter("@Sensor4TriggerDelay", ctl.Sensors(3).SensorTriggerDelay))
                            .Parameters.Add(New SqlClient.SqlParameter("@Sensor4ShutdownTime", ctl.Sensors(3).SensorShutdownTime))

                            .Parameters.Add(New SqlClient.SqlParameter("@PMV1SettingType", CType(ctl, CoreFramework.ACCController).PMV1SettingType))
                            .Parameters.Add(New SqlClient.SqlParameter("@PMV2SettingType", CType(ctl, CoreFramework.ACCController).PMV2SettingType))
                            .Parameters.Add(New SqlClient.SqlParameter("@ControllerAddress", CType(ctl, CoreFramework.ACCController).ControllerAddress))
                            .Parameters.Add(New SqlClient.SqlParameter("@IsMasterACC", CType(ctl, CoreFramework.ACCController).IsMasterController))
                            .Parameters.Add(New SqlClient.SqlParameter("@PMV1LocationType", CType(ctl, CoreFramework.ACCController).PMV1LocationType))
                            .Parameters.Add(New SqlClient.SqlParameter("@PMV2LocationType", CType(ctl, CoreFramework.ACCController).PMV2LocationType))

                            ' contactInfo must have at least four entries, one for each contact
                            ' parameter.
                            .Parameters.Add(New SqlClient.SqlParameter("@ContactInfo1", CType(ctl, CoreFramework.ACCController).contactInfo(0)))
                            .Parameters.Add(New SqlClient.SqlParameter("@ContactInfo2", CType(ctl, CoreFramework.ACCController).contactInfo(1)))
                            .Parameters.Add(New SqlClient.SqlParameter("@ContactInfo3", CType(ctl, CoreFramework.ACCController).contactInfo(2)))
                            .Parameters.Add(New SqlClient.SqlParameter("@ContactInfo4", CType(ctl, CoreFramework.ACCController).contactInfo(3)))
                            .Parameters.Add(New SqlClient.SqlParameter("@RetrievedTime", SQLDateTimeValue(CType(ctl, CoreFramework.ACCController).RetrievalTime)))
                            .Parameters.Add(New SqlClient.SqlParameter("@UseDaylightSavingsTime", CType(ctl, CoreFramework.ACCController).UseDaylightSavings))
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@RepairFlag", CType(ctl, CoreFramework.BController).RepairFlag))
                            .Parameters.Add(New SqlClient.SqlParameter("@DamagedDate", SQLDateTimeValue(CType(ctl, CoreFramework.BController).DamagedDate)))
                            .Parameters.Add(New SqlClient.SqlParameter("@DamagedTime", SQLDateTimeValue(CType(ctl, CoreFramework.BController).DamagedTime)))

                            .Parameters.Add(New SqlClient.SqlParameter("@NewICCFlag", CType(ctl, CoreFramework.BController).NewICCFlag))

                            .Parameters.Add(New SqlClient.SqlParameter("@Sensor4Response", 0))
                            .Parameters.Add(New SqlClient.SqlParameter("@Sensor4Type", 0))
                            .Parameters.Add(New SqlClient.SqlParameter("@Sensor4TriggerDelay", 0))
                            .Parameters.Add(New SqlClient.SqlParameter("@Sensor4ShutdownTime", 0))

                            .Parameters.Add(New SqlClient.SqlParameter("@PMV1SettingType", 0))
                            .Parameters.Add(New SqlClient.SqlParameter("@PMV2SettingType", 0))
                            .Parameters.Add(New SqlClient.SqlParameter("@ControllerAddress", -1))
                            .Parameters.Add(New SqlClient.SqlParameter("@IsMasterACC", -1))
                            .Parameters.Add(New SqlClient.SqlParameter("@PMV1LocationType", 0))
                            .Parameters.Add(New SqlClient.SqlParameter("@PMV2LocationType", 0))

                            .Parameters.Add(New SqlClient.SqlParameter("@ContactInfo1", ""))
                            .Parameters.Add(New SqlClient.SqlParameter("@ContactInfo2", ""))
                            .Parameters.Add(New SqlClient.SqlParameter("@ContactInfo3", ""))
                            .Parameters.Add(New SqlClient.SqlParameter("@ContactInfo4", ""))
                            .Parameters.Add(New SqlClient.SqlParameter("@RetrievedTime", SQLDateTimeValue(Nothing)))
                            .Parameters.Add(New SqlClient.SqlParameter("@UseDaylightSavingsTime", False))
                        End If

                        .Parameters.Add(New SqlClient.SqlParameter("@PowerState", ctl.PowerState))
                        .Parameters.Add(New SqlClient.SqlParameter("@RainOffDays", ctl.RainOffDays))
                        .Parameters.Add(New SqlClient.SqlParameter("@OffDate", SQLDateTimeValue(ctl.OffDate)))

                        .Parameters.Add(New SqlClient.SqlParameter("@UpdateDate", SQLDateTimeValue(ctl.UpdateDate)))
                        .Parameters.Add(New SqlClient.SqlParameter("@UpdateTime", SQLDateTimeValue(ctl.UpdateTime)))

                        .Parameters.Add(New SqlClient.SqlParameter("@KillFlag", False))  'legacy cruft

                        ' An update always sends ModifiedFlag as True.
                        .Parameters.Add(New SqlClient.SqlParameter("@ModifiedFlag", True))
                        .Parameters.Add(New SqlClient.SqlParameter("@ACCMode", ctl.ControllerMode))
                        .Parameters.Add(New SqlClient.SqlParameter("@MaxRunningPrograms", maxprograms))
                        .Parameters.Add(New SqlClient.SqlParameter("@SmartStackSSGMode", ctl.SmartstackSSGMode))
                        .Parameters.Add(New SqlClient.SqlParameter("@CommEnabled", ctl.CommEnabled))

                        .Parameters.Add(New SqlClient.SqlParameter("@ETSourceID", ctl.ETSourceID))
                        .Parameters.Add(New SqlClient.SqlParameter("@IsETConnected", ctl.IsETConnected))
                        .Parameters.Add(New SqlClient.SqlParameter("@Rain", ctl.Rainthreshold))
                        .Parameters.Add(New SqlClient.SqlParameter("@Wind", ctl.Windthreshold))
                        .Parameters.Add(New SqlClient.SqlParameter("@Temp", ctl.Tempthreshold))
                        ' ETandRainRetrievalPoint must be set; the last retrieval time, both last
                        ' accumulations and both cumulative totals since the last sync all come
                        ' from it.
                        .Parameters.Add(New SqlClient.SqlParameter("@LastETRetrieveTime", SQLDateTimeValue(ctl.ETandRainRetrievalPoint.RetrievalTime)))

                        .Parameters.Add(New SqlClient.SqlParameter("@ETMode ", ctl.ETMode))
                        .Parameters.Add(New SqlClient.SqlParameter("@ETCoast", ctl.ETCoast))
                        .Parameters.Add(New SqlClient.SqlParameter("@ETManual", ctl.ETRate24Hour))

                        .Parameters.Add(New SqlClient.SqlParameter("@LastETAccumulation", ctl.ETandRainRetrievalPoint.LastETAccumulation))
                        .Parameters.Add(New SqlClient.SqlParameter("@LastRainAccumulation", ctl.ETandRainRetrievalPoint.lastRainAccumulation))

                        .Parameters.Add(New SqlClient.SqlParameter("@ETAccumulationSinceLastETSync", ctl.ETandRainRetrievalPoint.CumulativeET))
                        .Parameters.Add(New SqlClient.SqlParameter("@RainAccumulationSinceLastETSync", ctl.ETandRainRetrievalPoint.CumulativeRainfall))
                        .Parameters.Add(New SqlClient.SqlParameter("@LockWithETSource", ctl.LockWithETSource))
                        .Parameters.Add(New SqlClient.SqlParameter("@FirmwareVersion", ctl.FirmwareVersion))
                        .Parameters.Add(New SqlClient.SqlParameter("@EngineeringVersion", ctl.EngineeringVersion))
                        .Parameters.Add(New SqlClient.SqlParameter("@DepletionPercentage", ctl.AllowableDepletionPercentage))

                        .Parameters.Add(New SqlClient.SqlParameter("@ETRateMinMaxEnforced", ctl.ETRateMinMaxEnforced))
                        .Parameters.Add(New SqlClient.SqlParameter("@ETRateMin", ctl.ETRateMin))
                        .Parameters.Add(New SqlClient.SqlParameter("@ETRateMax", ctl.ETRateMax))
                        .Parameters.Add(New SqlClient.SqlParameter("@SendContactInfo", ctl.SendContactInfo))
                        .Parameters.Add(New SqlClient.SqlParameter("@SendPMVSettings", ctl.SendPMVSettings))
                        .Parameters.Add(New SqlClient.SqlParameter("@MapID", ctl.MapID))

                        .CommandText = "spUpdate_Controller"

                        .CommandType = CommandType.StoredProcedure
                    End With
                    ' The controller row is written before the rules are looked at, so if the
                    ' rules step fails, the controller is already saved but the function still
                    ' returns False.
                    sc.ExecuteNonQuery()

                    'update et manual sequence table for user setting and 24 hour et days
                    If (ctl.ETManualIrrigationDeficitRules.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified) Then
                        If TypeOf ctl Is IMSCore.CoreFramework.ACCController Then
                            ' ModifyETManualIrrRules gives back no result that is used here;
                            ' success is judged by the rules' DataStatus afterwards. If it is
                            ' still Modified, the function returns False without resetting the
                            ' controller's own DataStatus.
                            ModifyETManualIrrRules(idb, ctl)
                            If ctl.ETManualIrrigationDeficitRules.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified Then
                                Return False
                            End If
                        End If

                    ElseIf (ctl.ETManualIrrigationDeficitRules.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Added) Then
                        If TypeOf ctl Is IMSCore.CoreFramework.ACCController Then
                            ' AddETManualIrrRule catches its own exceptions and marks the rules
                            ' Unchanged only after the insert returns an ID, so a status still
                            ' Added here means the insert did not finish.
                            AddETManualIrrRule(idb, ctl)
                            If ctl.ETManualIrrigationDeficitRules.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Added Then
                                Return False
                            End If
                        End If

                    End If
                End Using

                ' Reached only when the controller update and any rules save both finished.
                ctl.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Unchanged
                Return True
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Clears all alarms for one controller through spClearAlarmsByController. As a Sub it
        ''' reports no result, so a failure shows up only through the exception handler.
        ''' </summary>
        Public Shared Sub ClearAlarmsByController(ByVal idb As IDbConnection, ByVal ctl As IMSCore.CoreFramework.ControllerBase)

            Dim ueh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
            Dim sc As New SqlClient.SqlCommand

            Try
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If
                sc.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout

                With sc
                    .Connection = idb
                    .Parameters.Add(New SqlClient.SqlParameter("@ControllerID", ctl.ControllerID))

                    .CommandText = "spClearAlarmsByController"
                    .CommandType = CommandType.StoredProcedure
                End With

                sc.ExecuteNonQuery()
                sc.Dispose()
            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Sub
        ''' <summary>
        ''' Inserts the controller's manual irrigation deficit rules and stores the new row ID on
        ''' the rules object. It first runs the SQL script held in the resource
        ''' Create_spInsertETManualIrrigationDeficitRules, then calls
        ''' spInsert_ETManualIrrigationDeficitRules. Nothing is returned explicitly, so callers read
        ''' the rules' DataStatus, which becomes Unchanged only on success.
        ''' </summary>
        Public Shared Function AddETManualIrrRule(ByVal idb As IDbConnection, ByVal ctl As IMSCore.CoreFramework.ControllerBase)
            Try
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If

                Using sc As New SqlClient.SqlCommand
                    sc.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    ' The script runs as plain text commands on the same connection. idb is cast
                    ' to SqlConnection, so any other connection type throws here and is handled by
                    ' the outer Catch.
                    sc.CommandType = CommandType.Text
                    sc.Connection = CType(idb, Data.SqlClient.SqlConnection)

                    Dim theSql As String = My.Resources.Create_spInsertETManualIrrigationDeficitRules

                    Dim statements() As String

                    ' An empty resource skips the script and goes straight to the insert.
                    If Len(theSql) > 0 Then
                        ' The script is cut wherever the exact text GO appears, and empty pieces
                        ' are dropped. Each remaining piece runs as its own command, because GO is
                        ' a batch separator for tools and the server does not accept it as a
                        ' statement.
                        statements = theSql.Split(New [String]() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim stmt As String
                        For Each stmt In statements
                            sc.CommandText = stmt
                            ' An exception from one piece is discarded and the next piece still
                            ' runs, so the outcome of the script never stops the insert below.
                            Try
                                sc.ExecuteNonQuery()
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End Using

                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If

                Dim whereParam As New SqlClient.SqlParameter("@NewID", SqlDbType.Int)
                whereParam.Direction = ParameterDirection.Output

                Using sc As New SqlClient.SqlCommand
                    sc.Connection = CType(idb, Data.SqlClient.SqlConnection)
                    sc.CommandText = "spInsert_ETManualIrrigationDeficitRules"
                    Dim NewIDParam As SqlClient.SqlParameter
                    ' The procedure returns the new row's ID through this output parameter, which
                    ' is read after execution.
                    NewIDParam = New SqlClient.SqlParameter("@NewID", SqlDbType.Int)
                    NewIDParam.Direction = ParameterDirection.Output
                    sc.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout

                    With sc.Parameters
                        ' Every rule field is read from the controller's
                        ' ETManualIrrigationDeficitRules, so that object must be set.
                        .Add(New SqlClient.SqlParameter("@ControllerID", ctl.ControllerID))
                        .Add(New SqlClient.SqlParameter("@MaintenanceRadioManualSingleStationMode", ctl.ETManualIrrigationDeficitRules.MaintenanceRadioManualSingleStationMode))
                        .Add(New SqlClient.SqlParameter("@MaintenanceRadioManualSSGMode", ctl.ETManualIrrigationDeficitRules.MaintenanceRadioManualSSGMode))
                        .Add(New SqlClient.SqlParameter("@ManualOneStationMode", ctl.ETManualIrrigationDeficitRules.ManualOneStationMode))
                        .Add(New SqlClient.SqlParameter("@ManualProgramMode", ctl.ETManualIrrigationDeficitRules.ManualProgramMode))
                        .Add(New SqlClient.SqlParameter("@ICRManualSingleStationMode", ctl.ETManualIrrigationDeficitRules.ICRManualSingleStationMode))
                        .Add(New SqlClient.SqlParameter("@ICRManualProgramMode", ctl.ETManualIrrigationDeficitRules.ICRManualProgramMode))
                        .Add(New SqlClient.SqlParameter("@CustomManualProgramMode", ctl.ETManualIrrigationDeficitRules.CustomManualProgramMode))
                        .Add(NewIDParam)
                    End With


                    If idb.State = ConnectionState.Closed Then
                        idb.Open()
                    End If

                    sc.Connection = idb
                    sc.CommandType = CommandType.StoredProcedure
                    sc.ExecuteNonQuery()
                    ' If the procedure leaves @NewID null, converting DBNull to Integer throws.
                    ' The status line below is then skipped and the rules stay Added, which is
                    ' what ModifyController checks.
                    ctl.ETManualIrrigationDeficitRules.ID = CType(NewIDParam.Value, Integer)
                    'set  ID on the object

                    ctl.ETManualIrrigationDeficitRules.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Unchanged
                End Using

            Catch ex As Exception
                ' The exception is only passed to the handler and not returned, which is why
                ' callers check the rules' DataStatus after this call.
                Dim ueh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
                ueh.HandleException(ex, True)
            End Try

        End Function

    End Class
End Namespace
