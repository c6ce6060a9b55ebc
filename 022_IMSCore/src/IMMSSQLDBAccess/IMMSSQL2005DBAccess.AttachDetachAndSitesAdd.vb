' Shared database helpers that attach or detach a database's data and log files through the master
' catalog, and write in-memory system, site and controller objects through insert stored
' procedures. AttachDB and DetachDB build and dispose their own connection from a server name.
' SaveIMMSObj, AddSite and AddController instead take the caller's connection, open it if it is
' closed, and leave it open for the next call. Each insert fills one SqlCommand with named
' parameters, runs it, then sets the object's DataStatus to Processed. AddSite and AddController
' also copy the generated @NewID back unless the record is being transferred.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports ControllerEmulation
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports GenericCommManager.CommunicationDevice
Imports GenericCommManager.CommunicationDeviceData
Imports GenericCommManager.frmIMMSPhoneList
Imports GenericCommManager.mdlApplicationFeatures

Imports BellaNia
Imports IMSCore.IMMSStatus
Imports L337Toolkit
Imports System.Security
Imports DraraRen
Imports DraraRen.ServiceStation
Imports DraraRen.GlobalUtility
Imports System.IO


Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess
        ''' <summary>
        ''' Returns False without contacting the server when dbname.mdf or dbname.ldf is missing
        ''' from the Data folder under the common application data path. Otherwise it asks the
        ''' server to attach those two files under the name dbname.
        ''' </summary>
        Public Shared Function AttachDB(ByVal dbname As String, ByVal serverName As String) As Boolean
            Dim exHandler As New UnexpectedExceptionHandler("AttachDB")

            Try
                ' For example, dbname "Site" needs both ...\Data\Site.mdf and ...\Data\Site.ldf to
                ' exist. If either is absent the method returns False, so sp_attach_db is never
                ' given a missing file.
                If Not File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbname & ".mdf") Then return False
                If Not File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbname & ".ldf") Then return False

                ' The command runs against master with integrated Windows security, because
                ' attaching works at server level and not inside the target database. The
                ' connection string passes through ConvertConnString before it is used.
                Using conn As New SqlConnection(ApplicationFeaturesManager.ConvertConnString("Data Source=" & serverName & "; Integrated Security=SSPI; Pooling='true'; Initial Catalog=master"))
                    Using cmd As New SqlCommand
                        cmd.CommandTimeout = IMMSCommandTimeout

                        ' The connection was created just above, so it is still closed and this
                        ' line always opens it.
                        If conn.State = ConnectionState.Closed Then conn.Open()

                        cmd.Connection = conn
                        ' These paths must be built exactly like the existence checks above. If
                        ' one is changed, the others must change with it, or the check and the
                        ' attach will look at different files.
                        Dim dbfilename As String = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbname & ".mdf"
                        Dim logfilename As String = mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & dbname & ".ldf"
                        Dim sql As String = "sp_attach_db"

                        cmd.CommandType = CommandType.StoredProcedure
                        ' For sp_attach_db, @dbname is the name the attached database takes,
                        ' @filename1 is the data file and @filename2 is the log file.
                        cmd.Parameters.Add(New SqlParameter("@dbname", dbname))
                        cmd.Parameters.Add(New SqlParameter("@filename1", dbfilename))
                        cmd.Parameters.Add(New SqlParameter("@filename2", logfilename))
                        cmd.CommandText = sql
                        cmd.CommandTimeout = IMMSCommandTimeout
                        cmd.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using

                ' Reached only if ExecuteNonQuery finished without throwing.
                Return True

            Catch ex As Exception
                ' The Catch has no Return, so after the handler runs the function ends and yields
                ' the Boolean default, False.
                exHandler.HandleException(ex, True) ' Must discuss before changing to False
            End Try

        End Function

        ''' <summary>
        ''' Runs sp_detach_db on master for the named database, which removes it from the server
        ''' instance but keeps its files on disk. Returns True on success and False after any
        ''' exception has gone through the handler.
        ''' </summary>
        Public Shared Function DetachDB(ByVal dbname As String, ByVal serverName As String) As Boolean
            Dim exhandler As New UnexpectedExceptionHandler("DetachDB")

            Try
                Using conn As New SqlConnection(ApplicationFeaturesManager.ConvertConnString("Data Source=" & serverName & "; Integrated Security=SSPI; Pooling='true'; Initial Catalog=master"))
                    Using cmd As New SqlCommand
                        If conn.State = ConnectionState.Closed Then conn.Open()

                        cmd.Connection = conn
                        ' This is the same IMMSCommandTimeout that AttachDB uses without
                        ' parentheses. In VB both forms call the same member.
                        cmd.CommandTimeout = IMMSCommandTimeout()
                        cmd.CommandType = CommandType.StoredProcedure
                        cmd.Parameters.Add(New SqlParameter("@dbname", dbname))
                        cmd.CommandText = "sp_detach_db"
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
                Return True

            Catch ex As Exception
                exhandler.HandleException(ex, True)
                Return False
            End Try

        End Function

        'Procedure to do a raw insert of a Master (the IMMS) object.
        'To maximize the effeciency of the db import operation, we will want
        'to do a massive amount of raw inserts, then hit the database once with a Save or an AcceptAll
        Public Shared Function SaveIMMSObj(ByVal conn As SqlConnection, ByRef priam As CoreFramework.IMMSSystem) As Boolean
            ' SaveIMMSObj empties Systems and inserts one row built from priam, so afterwards the
            ' table holds only this system. Returns True on success and the Boolean default False
            ' when an exception is handled.
            Dim exHandler As New UnexpectedExceptionHandler("SaveIMMSObj")
            Dim cmd As New SqlCommand


            Try


                ' The connection belongs to the caller. It is opened here if needed but never
                ' closed, so several inserts can share it.
                If conn.State = ConnectionState.Closed Then conn.Open()
                cmd.Connection = conn
                cmd.CommandTimeout = IMMSCommandTimeout()

                'Delete systems table before inserting data

                Dim delString As String
                ' The delete runs as plain text, the default CommandType, and before any
                ' parameters are added. Only after it finishes is the same command switched over
                ' to the stored procedure.
                delString = "DELETE FROM Systems"
                cmd.CommandText = delString

                cmd.Connection = conn

                cmd.ExecuteNonQuery()

                cmd.CommandType = System.Data.CommandType.StoredProcedure

                'Create the parameters
                With cmd.Parameters
                    .Add(New SqlParameter("@SystemID", priam.SystemID))
                    .Add(New SqlParameter("@SystemName", priam.SystemName))
                    ' Several object properties map to procedure parameters under different names.
                    ' @BaseUnitPort comes from CCCPort and @SyncPeriod from SyncInterval, and the
                    ' same pattern holds for the alarm sync fields below.
                    .Add(New SqlParameter("@BaseUnitPort", priam.CCCPort))
                    .Add(New SqlParameter("@ModemPort", priam.ModemPort))
                    .Add(New SqlParameter("@SyncPeriod", priam.SyncInterval))
                    ' Every date and time value goes through SQLDateTimeValue instead of being
                    ' passed raw, and the same holds in AddSite and AddController.
                    .Add(New SqlParameter("@SyncStartTime", SQLDateTimeValue(priam.SyncStartTime)))
                    .Add(New SqlParameter("@LastSyncDate", SQLDateTimeValue(priam.LastSyncDate)))
                    .Add(New SqlParameter("@LastSyncTime", SQLDateTimeValue(priam.LastSyncTime)))
                    .Add(New SqlParameter("@SpecialistName", priam.SpecialistName))
                    .Add(New SqlParameter("@SpecialistAccount", priam.SpecialistAccount))
                    .Add(New SqlParameter("@SpecialistAddress", priam.SpecialistAddress))
                    .Add(New SqlParameter("@SpecialistPhone", priam.SpecialistPhone))
                    .Add(New SqlParameter("@SpecialistFax", priam.SpecialistFax))
                    .Add(New SqlParameter("@SpecialistEmail", priam.SpecialistEMail))

                    .Add(New SqlParameter("@AccHardwirePort", priam.ACCHardwirePort))
                    .Add(New SqlParameter("@AlarmSyncPeriod", priam.AlarmSyncInterval))
                    .Add(New SqlParameter("@AlarmSyncStartTime", SQLDateTimeValue(priam.AlarmSyncStartTime)))
                    .Add(New SqlParameter("@LastAlarmSyncDate", SQLDateTimeValue(priam.LastAlarmSyncDate)))
                    .Add(New SqlParameter("@LastAlarmSyncTime", SQLDateTimeValue(priam.LastAlarmSyncTime)))
                    .Add(New SqlParameter("@WaterFlowUnit", priam.WaterFlowUnit))
                    .Add(New SqlParameter("@BackupTime", SQLDateTimeValue(priam.BackupTime)))
                    .Add(New SqlParameter("@GetFlowTotalsAtAlarmSync", priam.GetFlowTotalsAtAlarmSync))
                    .Add(New SqlParameter("@RootMapURI", priam.GetRootMapURI))
                End With
                cmd.CommandText = "spInsert_System"
                cmd.CommandType = CommandType.StoredProcedure
                cmd.ExecuteNonQuery()
                ' The status is set only after the insert has succeeded. If an exception occurs,
                ' priam keeps its earlier status.
                priam.DataStatus = DataStatus_e.Processed
                cmd.Dispose()

                Return True

            Catch ex As Exception
                exHandler.HandleException(ex, True)
            End Try
        End Function


        Public Shared Function AddSite(ByVal conn As SqlConnection, ByRef sit As CoreFramework.SiteBase, Optional ByVal isTransferring As Boolean = False) As Boolean
            Dim exHandler As New UnexpectedExceptionHandler("AddSite")
            Dim cmd As New SqlCommand

            'Define the out going parameter first since I use its value after execute
            Dim outparam As SqlParameter

            Try
                If conn.State = ConnectionState.Closed Then conn.Open()
                cmd.CommandTimeout = IMMSCommandTimeout()

                cmd.Connection = conn
                cmd.CommandType = CommandType.StoredProcedure
                ' The output parameter is created before the With block so it can be read after
                ' ExecuteNonQuery. Its Value is filled in only once the command has run.
                outparam = New SqlParameter("@NewID", SqlDbType.Int)
                outparam.Direction = ParameterDirection.Output

                'Create the parameters
                With cmd.Parameters
                    ' For a StoredProcedure command, SqlClient matches parameters by name, so
                    ' these names must match spInsert_Site exactly. The order in which they are
                    ' added does not matter.
                    .Add(New SqlParameter("@Transferring", isTransferring))
                    .Add(New SqlParameter("@LocationID", sit.SiteID))
                    .Add(New SqlParameter("@LocalID", sit.LocalID))
                    .Add(New SqlParameter("@SystemID", sit.SystemID))
                    .Add(New SqlParameter("@LocationName", sit.SiteName))
                    .Add(New SqlParameter("@RFID", sit.RFID))
                    'Fixed with ET patch 3.0.1
                    If sit.Description Is Nothing Then
                        ' SqlClient treats a parameter whose Value is Nothing as not supplied, and
                        ' the call then fails. An empty string keeps Description present.
                        ' PhoneNumber and IPAddress below follow the same rule.
                        .Add(New SqlParameter("@Description", ""))
                    Else
                        .Add(New SqlParameter("@Description", sit.Description))
                    End If
                    .Add(New SqlParameter("@WaterFlow", sit.MaxWaterFlow))
                    .Add(New SqlParameter("@WaterFlowUnits", sit.WaterFlowUnits))
                    .Add(New SqlParameter("@CommType", sit.CommType))
                    If sit.PhoneNumber Is Nothing Then 'fixed with ET patch 3.0.1
                        .Add(New SqlParameter("@PhoneNumber", ""))
                    Else
                        .Add(New SqlParameter("@PhoneNumber", sit.PhoneNumber))
                    End If
                    .Add(New SqlParameter("@RepairFlag", sit.RepairFlag))

                    .Add(New SqlParameter("@DamagedDate", SQLDateTimeValue(sit.DamagedDate)))
                    .Add(New SqlParameter("@DamagedTime", SQLDateTimeValue(sit.DamagedTime)))
                    .Add(New SqlParameter("@StartFlag", sit.StartFlag))
                    ' SiteACC instances are stored as AccSite_e with their own UseWriteDelay.
                    ' Every other site type is stored as ConventionalSite_e with UseWriteDelay 0.
                    ' The enum is cast to Integer so the database receives its numeric value.
                    If TypeOf sit Is SiteACC Then
                        .Add(New SqlParameter("@SiteType", CType(SiteType_e.AccSite_e, Integer)))
                        .Add(New SqlParameter("@UseWriteDelay", CType(sit, SiteACC).UseWriteDelay))
                    Else
                        .Add(New SqlParameter("@SiteType", CType(SiteType_e.ConventionalSite_e, Integer)))
                        .Add(New SqlParameter("@UseWriteDelay", 0))
                    End If

                    .Add(New SqlParameter("@CommEnabled", sit.CommEnabled))

                    .Add(New SqlParameter("@MapID", sit.MapID))

                    'ONLY PUT HERE STUFF THAT THE INFRA PEOPLE NOT PUT INTO THE SITE BASE 
                    If Not sit.IPAddress Is Nothing Then 'fixed with ET patch 3.0.1
                        .Add(New SqlParameter("@IPAddress", sit.IPAddress))
                    Else
                        .Add(New SqlParameter("@IPAddress", ""))
                    End If

                    .Add(New SqlParameter("@IPPort", sit.IPPort))

                    .Add(New SqlParameter("@ComPort", sit.ComPort))
                    ' @NewID is added last with the other parameters. Because matching is by name,
                    ' its position makes no difference.
                    .Add(outparam)
                End With
                cmd.CommandText = "spInsert_Site"
                cmd.CommandType = CommandType.StoredProcedure

                cmd.ExecuteNonQuery()
                'Take the new ID unless the site is being transferred
                If isTransferring = False Then
                    ' If the procedure leaves @NewID null, this cast throws. The method then
                    ' returns False through the handler, even though the insert has already run.
                    sit.SiteID = CType(outparam.Value, Integer)
                End If
                ' When transferring, SiteID keeps the value that was passed in. The status still
                ' becomes Processed.
                sit.DataStatus = DataStatus_e.Processed
                cmd.Dispose()

                Return True

            Catch ex As Exception
                exHandler.HandleException(ex, True)
                Return False
            End Try
        End Function


        ''' <summary>
        ''' The function is declared without a return type, so it returns Object holding True or
        ''' False. Its Transferring and ID handling matches AddSite. For a new controller it also
        ''' adds the ET manual irrigation rule once the ID is known.
        ''' </summary>
        Public Shared Function AddController(ByVal conn As SqlConnection, ByRef ctl As CoreFramework.ControllerBase, Optional ByVal isTransferring As Boolean = False)
            Dim exHandler As New UnexpectedExceptionHandler("AddACCController")

            Try
                If conn.State = ConnectionState.Closed Then conn.Open()

                ' SmartStackProgrammableStations is read once, before the command is built, and
                ' sent later as @MaxRunningPrograms.
                Dim nSSPS As Integer = ctl.SmartStackProgrammableStations
                Using cmd As New SqlCommand

                    cmd.Connection = conn
                    cmd.CommandTimeout = IMMSCommandTimeout()
                    cmd.CommandType = CommandType.StoredProcedure

                    Dim outparam As New SqlParameter("@NewID", SqlDbType.Int)
                    outparam.Direction = ParameterDirection.Output
                    'Create the parameters
                    With cmd.Parameters
                        .Add(New SqlParameter("@Transferring", isTransferring))
                        .Add(New SqlParameter("@ControllerID", ctl.ControllerID))
                        .Add(New SqlParameter("@LocalID", ctl.LocalID))
                        ' ctl.Site must be set. Its SiteID should already be the database ID, so
                        ' for a brand-new site, AddSite should run first so that SiteID holds the
                        ' value from @NewID.
                        .Add(New SqlParameter("@LocationID", ctl.Site.SiteID))
                        .Add(New SqlParameter("@ControllerName", ctl.ControllerName))
                        ' Comparing a String to Nothing with = is also True for an empty string.
                        ' In both cases an empty Description is sent.
                        If (ctl.Description = Nothing) Then
                            .Add(New SqlParameter("@Description", ""))
                        Else
                            .Add(New SqlParameter("@Description", ctl.Description))
                        End If
                        .Add(New SqlParameter("@Type", ctl.ControllerType))
                        ' The station count is taken from the live StationList rather than from a
                        ' stored field. For example, a list of 12 stations sends 12.
                        .Add(New SqlParameter("@NumberOfStations", ctl.StationList.Count))
                        .Add(New SqlParameter("@WaterFlow", ctl.MaxWaterFlow))
                        .Add(New SqlParameter("@WaterFlowUnits", ctl.WaterFlowUnits))
                        ' Sensors 0 to 2 are read for every controller, so Sensors needs at least
                        ' three entries. An ACCController also needs a fourth, at index 3.
                        .Add(New SqlParameter("@Sensor1Response", ctl.Sensors(0).SensorResponse))
                        .Add(New SqlParameter("@Sensor1Type", ctl.Sensors(0).SensorType))
                        .Add(New SqlParameter("@Sensor1TriggerDelay", ctl.Sensors(0).SensorTriggerDelay))
                        .Add(New SqlParameter("@Sensor1ShutdownTime", ctl.Sensors(0).SensorShutdownTime))
                        .Add(New SqlParameter("@Sensor2Response", ctl.Sensors(1).SensorResponse))
                        .Add(New SqlParameter("@Sensor2Type", ctl.Sensors(1).SensorType))
                        .Add(New SqlParameter("@Sensor2TriggerDelay", ctl.Sensors(1).SensorTriggerDelay))
                        .Add(New SqlParameter("@Sensor2ShutdownTime", ctl.Sensors(1).SensorShutdownTime))
                        .Add(New SqlParameter("@Sensor3Response", ctl.Sensors(2).SensorResponse))
                        .Add(New SqlParameter("@Sensor3Type", ctl.Sensors(2).SensorType))
                        .Add(New SqlParameter("@Sensor3TriggerDelay", ctl.Sensors(2).SensorTriggerDelay))
                        .Add(New SqlParameter("@Sensor3ShutdownTime", ctl.Sensors(2).SensorShutdownTime))
                        .Add(New SqlParameter("@SeasonAdjust", ctl.SeasonAdjust))
                        .Add(New SqlParameter("@ValveDelay", ctl.ValveDelay))

                        ' For an ACCController, the repair and damage fields are fixed at False or
                        ' an empty date, and its own ACC-only settings are sent. Any other
                        ' controller is cast to BController. If it is not one, the cast throws and
                        ' the method returns False.
                        If TypeOf ctl Is CoreFramework.ACCController Then
                            .Add(New SqlParameter("@RepairFlag", False))

                            .Add(New SqlParameter("@DamagedDate", SQLDateTimeValue(Nothing)))
                            .Add(New SqlParameter("@DamagedTime", SQLDateTimeValue(Nothing)))
                            .Add(New SqlParameter("@NewICCFlag", False))

                            .Add(New SqlParameter("@Sensor4Response", ctl.Sensors(3).SensorResponse))
                            .Add(New SqlParameter("@Sensor4Type", ctl.Sensors(3).SensorType))
                            .Add(New SqlParameter("@Sensor4TriggerDelay", ctl.Sensors(3).SensorTriggerDelay))
                            .Add(New SqlParameter("@Sensor4ShutdownTime", ctl.Sensors(3).SensorShutdownTime))
                            .Add(New SqlParameter("@PMV1SettingType", CType(ctl, ACCController).PMV1SettingType))
                            .Add(New SqlParameter("@PMV2SettingType", CType(ctl, ACCController).PMV2SettingType))
                            .Add(New SqlParameter("@ControllerAddress", CType(ctl, ACCController).ControllerAddress))
                            .Add(New SqlParameter("@IsMasterACC", CType(ctl, ACCController).IsMasterController))
                            .Add(New SqlParameter("@PMV1LocationType", CType(ctl, ACCController).PMV1LocationType))
                            .Add(New SqlParameter("@PMV2LocationType", CType(ctl, ACCController).PMV2LocationType))
                            .Add(New SqlParameter("@ContactInfo1", CType(ctl, ACCController).ContactInfo(0)))
                            .Add(New SqlParameter("@ContactInfo2", CType(ctl, ACCController).ContactInfo(1)))
                            .Add(New SqlParameter("@ContactInfo3", CType(ctl, ACCController).ContactInfo(2)))
                            .Add(New SqlParameter("@ContactInfo4", CType(ctl, ACCController).ContactInfo(3)))

                            .Add(New SqlParameter("@RetrievedTime", SQLDateTimeValue(CType(ctl, ACCController).RetrievalTime)))
                            .Add(New SqlParameter("@UseDaylightSavingsTime", CType(ctl, ACCController).UseDaylightSavings))
                        Else
                            ' BController supplies its real repair state and damage dates here,
                            ' instead of the fixed values used for ACC.
                            .Add(New SqlParameter("@RepairFlag", CType(ctl, BController).RepairFlag))
                            .Add(New SqlParameter("@DamagedDate", SQLDateTimeValue(CType(ctl, BController).DamagedDate)))
                            .Add(New SqlParameter("@DamagedTime", SQLDateTimeValue(CType(ctl, BController).DamagedTime)))
                            .Add(New SqlParameter("@NewICCFlag", CType(ctl, BController).NewICCFlag))

                            ' ACC-only parameters still have to be supplied for non-ACC
                            ' controllers, so they are filled with fixed values. Most are 0, while
                            ' ControllerAddress and IsMasterACC use -1.
                            .Add(New SqlParameter("@Sensor4Response", 0))
                            .Add(New SqlParameter("@Sensor4Type", 0))
                            .Add(New SqlParameter("@Sensor4TriggerDelay", 0))
                            .Add(New SqlParameter("@Sensor4ShutdownTime", 0))
                            .Add(New SqlParameter("@PMV1SettingType", 0))
                            .Add(New SqlParameter("@PMV2SettingType", 0))
                            .Add(New SqlParameter("@ControllerAddress", -1))
                            .Add(New SqlParameter("@IsMasterACC", -1))
                            .Add(New SqlParameter("@PMV1LocationType", 0))
                            .Add(New SqlParameter("@PMV2LocationType", 0))

                            ' The following need to be something else instead of null since it is a byte() in DB table.  Do not call the constructor. "NULL" ok and length(15)

                            .Add(New SqlParameter("@ContactInfo1", "NULL"))
                            .Add(New SqlParameter("@ContactInfo2", "NULL"))
                            .Add(New SqlParameter("@ContactInfo3", "NULL"))
                            .Add(New SqlParameter("@ContactInfo4", "NULL"))

                            .Add(New SqlParameter("@RetrievedTime", SQLDateTimeValue(Nothing)))
                            .Add(New SqlParameter("@UseDaylightSavingsTime", False))
                        End If
                        ' From this point on, every parameter applies to both controller kinds.
                        .Add(New SqlParameter("@PowerState", ctl.PowerState))
                        .Add(New SqlParameter("@RainOffDays", ctl.RainOffDays))
                        .Add(New SqlParameter("@OffDate", SQLDateTimeValue(ctl.OffDate)))
                        .Add(New SqlParameter("@UpdateDate", SQLDateTimeValue(ctl.UpdateDate)))
                        .Add(New SqlParameter("@UpdateTime", SQLDateTimeValue(ctl.UpdateTime)))
                        ' Every inserted controller is written with KillFlag False and
                        ' ModifiedFlag True, whatever state it had in memory.
                        .Add(New SqlParameter("@KillFlag", False))
                        .Add(New SqlParameter("@ModifiedFlag", True))
                        .Add(New SqlParameter("@ACCMode", ctl.ControllerMode))
                        .Add(New SqlParameter("@MaxRunningPrograms", nSSPS))
                        .Add(New SqlParameter("@SmartStackSSGMode", ctl.SmartstackSSGMode))

                        .Add(New SqlParameter("@CommEnabled", ctl.CommEnabled))
                        .Add(New SqlParameter("@ETSourceID", ctl.ETSourceID))
                        .Add(New SqlParameter("@IsETConnected", ctl.IsETConnected))
                        .Add(New SqlParameter("@Rain", ctl.Rainthreshold))
                        .Add(New SqlParameter("@Wind", ctl.Windthreshold))
                        .Add(New SqlParameter("@Temp", ctl.Tempthreshold))

                        ' ETandRainRetrievalPoint must not be null, because its retrieval time,
                        ' its last accumulations and its totals since the last ET sync are all
                        ' read here.
                        .Add(New SqlParameter("@LastETRetrieveTime", SQLDateTimeValue(ctl.ETandRainRetrievalPoint.RetrievalTime)))
                        .Add(New SqlParameter("@ETMode ", ctl.ETMode))
                        .Add(New SqlParameter("@ETCoast", ctl.ETCoast))
                        ' @ETManual is taken from ETRate24Hour.
                        .Add(New SqlParameter("@ETManual", ctl.ETRate24Hour))
                        .Add(New SqlParameter("@LastETAccumulation", ctl.ETandRainRetrievalPoint.LastETAccumulation))
                        .Add(New SqlParameter("@LastRainAccumulation", ctl.ETandRainRetrievalPoint.lastRainAccumulation))
                        .Add(New SqlParameter("@ETAccumulationSinceLastETSync", ctl.ETandRainRetrievalPoint.CumulativeET))
                        .Add(New SqlParameter("@RainAccumulationSinceLastETSync", ctl.ETandRainRetrievalPoint.CumulativeRainfall))

                        .Add(New SqlParameter("@LockWithETSource", ctl.LockWithETSource))
                        .Add(New SqlParameter("@FirmwareVersion", ctl.FirmwareVersion))
                        .Add(New SqlParameter("@EngineeringVersion", ctl.EngineeringVersion))
                        .Add(New SqlParameter("@DepletionPercentage", ctl.AllowableDepletionPercentage))
                        .Add(New SqlParameter("@ETRateMinMaxEnforced", ctl.ETRateMinMaxEnforced))
                        .Add(New SqlParameter("@ETRateMin", ctl.ETRateMin))
                        .Add(New SqlParameter("@ETRateMax", ctl.ETRateMax))
                        .Add(New SqlParameter("@SendContactInfo", ctl.SendContactInfo))
                        .Add(New SqlParameter("@SendPMVSettings", ctl.SendPMVSettings))
                        .Add(New SqlParameter("@MapID", ctl.MapID))

                        .Add(outparam)
                    End With

                    cmd.CommandText = "spInsert_Controller"
                    cmd.CommandType = CommandType.StoredProcedure

                    cmd.ExecuteNonQuery()

                    ' The new ControllerID has to be assigned before AddETManualIrrRule runs on
                    ' the same connection, since the rule is created for this controller.
                    ' Transferred controllers keep their ID and get no rule added here.
                    If isTransferring = False Then
                        ctl.ControllerID = CType(outparam.Value, Integer)
                        AddETManualIrrRule(conn, ctl)
                    End If

                    ' This is set inside the Using block, after the insert and any rule creation
                    ' have succeeded.
                    ctl.DataStatus = DataStatus_e.Processed
                End Using
                Return True

            Catch ex As exception
                ' The handler runs, and then the method reports False.
                exHandler.HandleException(ex, True)
                Return False
            End Try
        End function

    End Class
End Namespace
