' Saves edits to irrigation objects held in memory (ET manual deficit rules, ET retrieval events,
' ET data points, plants, stations, programs and runtimes) to SQL Server, running one update or
' delete stored procedure per object. The executing methods open the supplied connection when
' needed and build a SqlCommand with named parameters taken from the object's properties. They
' then run ExecuteNonQuery and, except for the delete, set the object's DataStatus to OK once the
' call returns. ModifyStation depends on ModifyETStationParams, which only adds ET parameters to
' the caller's command and never executes it. No method closes the connection. Exceptions are
' caught and passed to UnexpectedExceptionHandler, and the return value (Boolean, Object or none)
' differs from method to method.
Imports IMSCore.CoreFramework

Imports GenericCommManager
Imports L337Toolkit
Imports L337Toolkit.DirectoryUtilities
Imports System.Data.SqlClient
Imports DraraRen

Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports SMAccessServer



Namespace IMMSSQLDBAccess

	Partial Public Class IMMSSQL2005DBAccess

#Region "----ET Manual Deficit Rule Data Access Functions"

        ''' <summary>
        ''' Declared without a return type and with no Return statement, so it always returns
        ''' Nothing. A caller can only detect success through
        ''' ETManualIrrigationDeficitRules.DataStatus, which becomes OK after the update runs.
        ''' </summary>
        Public Shared Function ModifyETManualIrrRules(ByVal idb As System.Data.IDbConnection, ByVal ctl As ControllerBase)
            Try
                'this function will modify a existing ET Manual Irrigation Deficit Rules object   
                Using cmd As New SqlClient.SqlCommand
                    ' Any state other than Open, such as Closed or Broken, triggers Open. The
                    ' connection is left open afterwards, so closing it is the caller's job.
                    If Not idb.State = ConnectionState.Open Then idb.Open()
                    ' The cast succeeds only for a SqlConnection. Any other IDbConnection throws
                    ' InvalidCastException, which lands in the Catch below before anything is
                    ' sent.
                    cmd.Connection = CType(idb, SqlClient.SqlConnection)
                    ' Every method in this file takes its timeout from the same global setting, so
                    ' changing GlobalUtility.IMMSCommandTimeout affects all of these updates.
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                    'parameters for stored procedure
                    With cmd.Parameters
                        ' The procedure locates the row through this ID. The remaining seven
                        ' values are mode settings that overwrite the stored ones.
                        .Add(New SqlClient.SqlParameter("@ID", ctl.ETManualIrrigationDeficitRules.ID)) ' PK, not modifiable
                        .Add(New SqlClient.SqlParameter("@MaintenanceRadioManualSingleStationMode", ctl.ETManualIrrigationDeficitRules.MaintenanceRadioManualSingleStationMode))
                        .Add(New SqlClient.SqlParameter("@MaintenanceRadioManualSSGMode", ctl.ETManualIrrigationDeficitRules.MaintenanceRadioManualSSGMode))
                        .Add(New SqlClient.SqlParameter("@ManualOneStationMode", ctl.ETManualIrrigationDeficitRules.ManualOneStationMode))
                        .Add(New SqlClient.SqlParameter("@ManualProgramMode", ctl.ETManualIrrigationDeficitRules.ManualProgramMode))
                        .Add(New SqlClient.SqlParameter("@ICRManualSingleStationMode", ctl.ETManualIrrigationDeficitRules.ICRManualSingleStationMode))
                        .Add(New SqlClient.SqlParameter("@ICRManualProgramMode", ctl.ETManualIrrigationDeficitRules.ICRManualProgramMode))
                        .Add(New SqlClient.SqlParameter("@CustomManualProgramMode", ctl.ETManualIrrigationDeficitRules.CustomManualProgramMode))
                    End With

                    'set up SQL command to execute stored procedure
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = "spUpdate_ETManualIrrigationDeficitRules"

                    'execute the stored procedure
                    cmd.ExecuteNonQuery()

                    ' Set only after ExecuteNonQuery returns without throwing. On failure
                    ' DataStatus keeps its previous value, so the object still looks unsaved.
                    ctl.ETManualIrrigationDeficitRules.DataStatus = DataStatus_e.OK
                End Using
            Catch ex As Exception
                ' This handler is tagged with the class name, whereas the other methods in this
                ' file tag theirs with the method name.
                Dim ueh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
                ueh.HandleException(ex)
            End Try
        End Function


        ''' <summary>
        ''' Deletes the row whose ID matches ctl.ETManualIrrigationDeficitRules.ID. It does not
        ''' change DataStatus and, having no return type or Return, always returns Nothing.
        ''' </summary>
        Public Shared Function DeleteETManualIrrRule(ByVal idb As System.Data.IDbConnection, ByVal ctl As ControllerBase)

            Try
                'This function will delete an existing ET Manual Irrigation Deficit Rules based on the primary key
                Using comm As New SqlClient.SqlCommand

                ' Opens the connection only when it is Closed. Unlike ModifyETManualIrrRules, a
                ' connection in any other non-open state reaches ExecuteNonQuery unchanged, and
                ' the failure is handled in the Catch.
                If idb.State = ConnectionState.Closed Then idb.Open()
                ' Assigning an IDbConnection to SqlCommand.Connection compiles only through an
                ' implicit narrowing conversion. A connection that is not a SqlConnection fails
                ' here at run time.
                comm.Connection = idb

                With comm
                    .CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    .Connection = idb
                    .Parameters.Add(New SqlClient.SqlParameter("@ID", ctl.ETManualIrrigationDeficitRules.ID))
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "spDelete_ETManualIrrigationDeficitRules"
                End With

                comm.CommandType = CommandType.StoredProcedure
                comm.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                Dim ueh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
                ' Unlike the other handlers in this file, this one passes True as the second
                ' argument to HandleException.
                ueh.HandleException(ex, True)
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Executes nothing. It appends fourteen ET-related parameters to a command its caller has
        ''' already prepared (ModifyStation). Its parameter names must not duplicate names the
        ''' caller adds, and it always returns Nothing.
        ''' </summary>
        Public Shared Function ModifyETStationParams(ByVal cmd As SqlClient.SqlCommand, ByRef sta As Station)
            ' The handler is created before the Try, so it is available if any of the Adds throws.
            Dim ueh As New UnexpectedExceptionHandler("ModifyETStationParams")
            Try
                With cmd
                    ' If sta.Plant is Nothing this first Add throws, and the remaining thirteen
                    ' parameters are skipped. The exception is caught here, not in ModifyStation,
                    ' which then goes on to execute its command with whatever has been added so
                    ' far.
                    .Parameters.Add(New SqlClient.SqlParameter("@PlantID", sta.Plant.PlantID))
                    .Parameters.Add(New SqlClient.SqlParameter("@Maturity", sta.Maturity))
                    .Parameters.Add(New SqlClient.SqlParameter("@Slope", sta.Slope))
                    .Parameters.Add(New SqlClient.SqlParameter("@SunExposure", sta.Sun))
                    .Parameters.Add(New SqlClient.SqlParameter("@SoilType", sta.Soil))
                    .Parameters.Add(New SqlClient.SqlParameter("@SprinklerType", sta.SprinklerType))
                    ' Precip rate, deficit and ET amount are stored per station. Each call to
                    ' ModifyStation therefore rewrites them along with the station's ordinary
                    ' settings.
                    .Parameters.Add(New SqlClient.SqlParameter("@Precip", sta.PrecipRate))
                    .Parameters.Add(New SqlClient.SqlParameter("@Deficit", sta.Deficit))
                    ' The station's program link is sent as ProgramIndex, which is the same value
                    ' ModifyProgram sends as @LocalID, not the database ProgramID.
                    .Parameters.Add(New SqlClient.SqlParameter("@Program", sta.ProgramIndex))
                    .Parameters.Add(New SqlClient.SqlParameter("@Pct", sta.PctETAdjustment))
                    .Parameters.Add(New SqlClient.SqlParameter("@ETAmount", sta.ETAmount))
                    .Parameters.Add(New SqlClient.SqlParameter("@Efficiency", sta.Efficiency))
                    .Parameters.Add(New SqlClient.SqlParameter("@SlopePct", sta.SlopePct))
                    ' The parameter name and the property name are spelled CycleSoadMode here. The
                    ' name must match the one spUpdate_Station declares.
                    .Parameters.Add(New SqlClient.SqlParameter("@CycleSoadMode", sta.CycleSoadMode))
                End With
            Catch ex As Exception
                ueh.HandleException(ex)
            End Try
        End Function


        ''' <summary>
        ''' Returns True when the update runs and False when an exception is handled. Unlike the
        ''' methods that use Using, it disposes its command explicitly in the Finally block.
        ''' </summary>
        Public Shared Function ModifyETRetrievalEvent(ByVal conn As SqlClient.SqlConnection, ByRef etre As CoreFramework.ETRetrivalEvent) As Boolean
            'This function will modify a existing ET Retrieval Event
            Dim ueh As New UnexpectedExceptionHandler("ModifyETRetrievalEvent")
            ' Created outside the Try so that the Finally block can dispose it on the success path
            ' and the failure path alike.
            Dim cmd As New SqlClient.SqlCommand
            Try
                'establish database connection
                If Not conn.State = ConnectionState.Open Then conn.Open()
                cmd.Connection = conn
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                'parameters for stored procedure
                With cmd.Parameters
                    ' The ID comes from SQL Server when the event is first inserted. An event that
                    ' has never been saved carries no such ID for this update to match.
                    .Add(New SqlClient.SqlParameter("@ID", etre.ID)) ' PK, generated by SQL Server
                    ' etre.Controller must be set. If it is Nothing, a NullReferenceException is
                    ' raised here and the method returns False.
                    .Add(New SqlClient.SqlParameter("@ControllerID", etre.Controller.ControllerID))
                    .Add(New SqlClient.SqlParameter("@ETMode", etre.ETMode))
                    .Add(New SqlClient.SqlParameter("@RetrievalTime", etre.RetrieveTime))
                    .Add(New SqlClient.SqlParameter("@ETAccumulation", etre.ETAccumulation))
                    .Add(New SqlClient.SqlParameter("@RainAccumulation", etre.RainAccumulation))
                    .Add(New SqlClient.SqlParameter("@RollingETRate", etre.RollingETRate))
                    .Add(New SqlClient.SqlParameter("@CommActionType", etre.CommActionType))

                End With

                'set up SQL command to execute stored procedure
                cmd.CommandText = "spUpdate_ETRetrievalEvent"
                cmd.CommandType = CommandType.StoredProcedure

                'execute stored procedure
                cmd.ExecuteNonQuery()
                'update datastatus
                etre.DataStatus = DataStatus_e.OK
                'return a status
                Return True
            Catch ex As Exception
                ' After the handler runs, etre.DataStatus is left untouched, so callers can test
                ' both the False return and the status.
                ueh.HandleException(ex)
                Return False
            Finally
                ' Runs after either Return statement, so the command is always released before the
                ' caller receives the result.
                cmd.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Sends no row ID. The procedure receives only the controller's ID and name, the date and
        ''' hour markers, and the six weather readings. Returns True on success and False after a
        ''' handled exception.
        ''' </summary>
        Public Shared Function ModifyETDataPoint(ByVal conn As SqlClient.SqlConnection, ByRef etpt As ETDetailDataPoint) As Boolean
            'This function will modify a the ET Detail DataPoint
            Dim cmd As New SqlClient.SqlCommand
            Dim ueh As New UnexpectedExceptionHandler("ModifyETDataPoint")
            Try
                'establish database connection
                If Not conn.State = ConnectionState.Open Then conn.Open()
                cmd.Connection = conn
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                'parameters for stored procedure
                With cmd.Parameters
                    ' etpt.Controller is read twice, once for its ID and once for its name, so it
                    ' must not be Nothing.
                    .Add(New SqlClient.SqlParameter("@CtlID", etpt.Controller.ControllerID))
                    .Add(New SqlClient.SqlParameter("@ControllerName", etpt.Controller.ControllerName))
                    ' The date and hour markers are sent as separate parameters, so one day holds
                    ' a separate data point for each hour marker.
                    .Add(New SqlClient.SqlParameter("@DateMarker", etpt.DateMarker))
                    .Add(New SqlClient.SqlParameter("@HourMarker", etpt.HourMarker))
                    .Add(New SqlClient.SqlParameter("@ET", etpt.ET))
                    .Add(New SqlClient.SqlParameter("@Solar", etpt.Solar))
                    .Add(New SqlClient.SqlParameter("@Temp", etpt.Temp))
                    .Add(New SqlClient.SqlParameter("@Humidity", etpt.Humidity))
                    .Add(New SqlClient.SqlParameter("@Rain", etpt.Rain))
                    .Add(New SqlClient.SqlParameter("@Wind", etpt.Wind))
                End With

                'set up SQL command to execute stored procedure
                cmd.CommandText = "spUpdate_ETDataPoint"
                cmd.CommandType = CommandType.StoredProcedure

                'execute stored procedure
                cmd.ExecuteNonQuery()

                'update datastatus
                etpt.DataStatus = DataStatus_e.OK
                'return a status
                Return True
            Catch ex As Exception
                ueh.HandleException(ex)
                Return False
            Finally
                ' Disposes only the command, never the connection, which the caller still owns.
                cmd.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' Updates one plant row and returns True on success or False after a handled exception,
        ''' leaving DataStatus unchanged on failure.
        ''' </summary>
        Public Shared Function ModifyPlant(ByVal conn As SqlClient.SqlConnection, ByRef plt As Plant) As Boolean
            'This function will modify a existing Plant
            Dim cmd As New SqlClient.SqlCommand
            Dim ueh As New UnexpectedExceptionHandler("ModifyPlant")

            Try
                'establish database connection
                If Not conn.State = ConnectionState.Open Then conn.Open()
                cmd.Connection = conn
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                'parameters for stored procedure
                With cmd.Parameters
                    ' This is the only parameter in the file whose name has no leading @. The
                    ' remaining parameters use the @ form.
                    .Add(New SqlClient.SqlParameter("PlantID", plt.PlantID))
                    .Add(New SqlClient.SqlParameter("@Name", plt.Name))
                    .Add(New SqlClient.SqlParameter("@Type", plt.Type))
                    .Add(New SqlClient.SqlParameter("@Variety", plt.Variety))
                    ' The plant's CustomKc value is what the database stores as its crop
                    ' coefficient.
                    .Add(New SqlClient.SqlParameter("@CropCoefficient", plt.CustomKc))
                    .Add(New SqlClient.SqlParameter("@RootDepth", plt.RootDepth))
                    ' IsInUse and IsFullET are written back as they stand on the object. This
                    ' method does not work them out from any station data.
                    .Add(New SqlClient.SqlParameter("@IsInUse", plt.IsInUse))
                    .Add(New SqlClient.SqlParameter("@IsFullET", plt.IsFullET))
                End With

                'set up SQL command to execute stored procedure
                cmd.CommandText = "spUpdate_Plant"
                cmd.CommandType = CommandType.StoredProcedure

                'execute stored procedure
                cmd.ExecuteNonQuery()
                'update datastatus
                plt.DataStatus = DataStatus_e.OK
                'return a status
                Return True
            Catch ex As Exception
                ueh.HandleException(ex)
                Return False
            Finally
                cmd.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Declared without a return type, so it returns Object: True after a successful update
        ''' and 0 after a handled exception, which converts to False in a Boolean test.
        ''' </summary>
        Public Shared Function ModifyStation(ByVal idb As System.Data.IDbConnection, ByRef sta As Station)
            'this function will modify a existing station
            Dim ueh As New UnexpectedExceptionHandler("ModifyStation")
            ' The connection is opened inside the Try, so a failure to open is handled like any
            ' other failure and yields the 0 return.
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()

                ' Using disposes the command on every path, including the early Return True inside
                ' the block.
                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    ' The same implicit IDbConnection to SqlConnection conversion as in
                    ' DeleteETManualIrrRule, so a non-SQL connection fails here.
                    cmd.Connection = idb

                    'parameters for stored procedure
                    With cmd.Parameters
                        ' Both the database StationID and the controller-local LocalID are sent,
                        ' together with ControllerID, so the procedure receives every identifier
                        ' the station carries.
                        .Add(New SqlClient.SqlParameter("@StationID", sta.StationID)) ' pk from sql
                        .Add(New SqlClient.SqlParameter("@LocalID", sta.LocalID)) ' pk from sql
                        .Add(New SqlClient.SqlParameter("@ControllerID", sta.Controller.ControllerID))
                        .Add(New SqlClient.SqlParameter("@StationName", sta.Name))
                        .Add(New SqlClient.SqlParameter("@SafeName", sta.SafeName))
                        .Add(New SqlClient.SqlParameter("@WaterFlow", sta.WaterFlow))
                        .Add(New SqlClient.SqlParameter("@WaterFlowUnits", sta.WaterFlowSetting))
                        .Add(New SqlClient.SqlParameter("@MasterValve", sta.MasterValve))
                        .Add(New SqlClient.SqlParameter("@CycleTime", sta.CycleTime))
                        .Add(New SqlClient.SqlParameter("@SoakTime", sta.SoakTime))
                        .Add(New SqlClient.SqlParameter("@ActiveFlag", sta.ActiveFlag))
                        .Add(New SqlClient.SqlParameter("@ModifiedFlag", sta.ModifiedFlag))
                        ' Which flow parameters are sent depends on the controller's type, not the
                        ' station's. For a station on an ACCController, the casts below require it
                        ' to be a StationACC. If it is not, InvalidCastException is raised and the
                        ' method returns 0.
                        If TypeOf sta.Controller Is CoreFramework.ACCController Then
                            .Add(New SqlClient.SqlParameter("@Delay", CType(sta, CoreFramework.StationACC).FlowAlarmDelay))
                            .Add(New SqlClient.SqlParameter("@Limit", CType(sta, CoreFramework.StationACC).FlowLimitPercentage))
                            .Add(New SqlClient.SqlParameter("@MV2", CType(sta, CoreFramework.StationACC).MasterValve2))
                            .Add(New SqlClient.SqlParameter("@DecPF", CType(sta, CoreFramework.StationACC).DecoderPowerFactor))
                            .Add(New SqlClient.SqlParameter("@FlowDesignation", CType(sta, CoreFramework.StationACC).FlowDesignation))
                        Else
                            ' For controllers that are not ACC, the five ACC-only parameters are
                            ' filled with the station's SoakTime value. spUpdate_Station is
                            ' therefore called with the same parameter names whatever the
                            ' controller type.
                            .Add(New SqlClient.SqlParameter("@Delay", sta.SoakTime))
                            .Add(New SqlClient.SqlParameter("@Limit", sta.SoakTime))
                            .Add(New SqlClient.SqlParameter("@MV2", sta.SoakTime))
                            .Add(New SqlClient.SqlParameter("@DecPF", sta.SoakTime))
                            .Add(New SqlClient.SqlParameter("@FlowDesignation", sta.SoakTime))
                        End If
                        ' Adds the ET parameters to this same collection. SqlClient binds
                        ' stored-procedure parameters by name, so inserting them between other
                        ' Adds does not affect the result.
                        ModifyETStationParams(cmd, sta)
                        ' Added after the ET parameters. Its name must stay distinct from the
                        ' fourteen that ModifyETStationParams adds.
                        .Add(New SqlClient.SqlParameter("@SendStationParameters", sta.SendStationParameters))
                    End With

                    'set up SQL command to execute stored procedure
                    cmd.CommandText = "spUpdate_Station"
                    cmd.CommandType = CommandType.StoredProcedure

                    'execute the stored procedure
                    cmd.ExecuteNonQuery()

                    'update datastatus
                    sta.DataStatus = DataStatus_e.OK
                    ' Returning inside Using still disposes the command before control reaches the
                    ' caller.
                    Return True

                End Using

            Catch ex As Exception
                ueh.HandleException(ex)
                ' The failure result is the Integer 0, not False. A caller comparing the result
                ' with False by reference or by type will not see a match.
                Return 0
            End Try

        End Function


        ''' <summary>
        ''' Declared without a return type, so it returns Object: True after a successful update
        ''' and False after a handled exception.
        ''' </summary>
        Public Shared Function ModifyProgram(ByVal idb As System.Data.IDbConnection, ByRef prog As CoreFramework.ProgramBase)
            'this function will modify a existing program
            Dim ueh As New UnexpectedExceptionHandler("ModifyProgram")
            ' Every step, including opening the connection and the casts further down, sits inside
            ' the Try, so any failure is handled the same way and yields False.
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                ' Holds the season adjust value for whichever branch below runs, fixed for
                ' BProgram or copied from the program for ACCProgram.
                Dim intSeasonAdjust As Int32

                Using cmd As New SqlClient.SqlCommand()
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = idb
                    'parameters for stored procedure
                    With cmd.Parameters

                        .Add(New SqlClient.SqlParameter("@ProgramID", prog.ProgramID)) ' pk from sql
                        .Add(New SqlClient.SqlParameter("@LocalID", prog.ProgramIndex))
                        .Add(New SqlClient.SqlParameter("@ControllerID", prog.Controller.ControllerID))

                        ' Always False. Every-other-day scheduling is never written by this
                        ' method.
                        .Add(New SqlClient.SqlParameter("@EveryOtherDay", False))

                        ' Exactly one of the four schedule flags is True for the four recognised
                        ' modes. For example, interval_sm sends WeekDay False, Interval True, Odd
                        ' False, Even False. Any other SchedMode value adds none of these four
                        ' parameters.
                        Select Case prog.ProgramSchedule.SchedMode
                            Case IMMSEnums.ScheduleMode.weekday_sm
                                .Add(New SqlClient.SqlParameter("@WeekDay", True))
                                .Add(New SqlClient.SqlParameter("@Interval", False))
                                .Add(New SqlClient.SqlParameter("@Odd", False))
                                .Add(New SqlClient.SqlParameter("@Even", False))
                            Case IMMSEnums.ScheduleMode.interval_sm
                                .Add(New SqlClient.SqlParameter("@WeekDay", False))
                                .Add(New SqlClient.SqlParameter("@Interval", True))
                                .Add(New SqlClient.SqlParameter("@Odd", False))
                                .Add(New SqlClient.SqlParameter("@Even", False))
                            Case IMMSEnums.ScheduleMode.even_sm
                                .Add(New SqlClient.SqlParameter("@WeekDay", False))
                                .Add(New SqlClient.SqlParameter("@Interval", False))
                                .Add(New SqlClient.SqlParameter("@Odd", False))
                                .Add(New SqlClient.SqlParameter("@Even", True))
                            Case IMMSEnums.ScheduleMode.odd_sm
                                .Add(New SqlClient.SqlParameter("@WeekDay", False))
                                .Add(New SqlClient.SqlParameter("@Interval", False))
                                .Add(New SqlClient.SqlParameter("@Odd", True))
                                .Add(New SqlClient.SqlParameter("@Even", False))

                        End Select

                        ' dayOfWeek is read with index 0 as Sunday through index 6 as Saturday.
                        ' The array must hold at least seven entries, or an
                        ' IndexOutOfRangeException sends the method to its Catch.
                        .Add(New SqlClient.SqlParameter("@Sunday", prog.ProgramSchedule.dayOfWeek(0)))
                        .Add(New SqlClient.SqlParameter("@Monday", prog.ProgramSchedule.dayOfWeek(1)))
                        .Add(New SqlClient.SqlParameter("@Tuesday", prog.ProgramSchedule.dayOfWeek(2)))
                        .Add(New SqlClient.SqlParameter("@Wednesday", prog.ProgramSchedule.dayOfWeek(3)))
                        .Add(New SqlClient.SqlParameter("@Thursday", prog.ProgramSchedule.dayOfWeek(4)))
                        .Add(New SqlClient.SqlParameter("@Friday", prog.ProgramSchedule.dayOfWeek(5)))
                        .Add(New SqlClient.SqlParameter("@Saturday", prog.ProgramSchedule.dayOfWeek(6)))

                        ' Sent whatever the schedule mode, so the interval length is stored even
                        ' for weekday or odd/even schedules.
                        .Add(New SqlClient.SqlParameter("@IntervalDays", prog.ProgramSchedule.IntervalLength))

                        ' FirstDate goes through SQLDateTimeValue before binding, rather than
                        ' being passed directly.
                        .Add(New SqlClient.SqlParameter("@FirstDate", SQLDateTimeValue(prog.FirstDate)))
                        ' Programs are saved with ModifiedFlag False, while both runtime methods
                        ' below send True.
                        .Add(New SqlClient.SqlParameter("@ModifiedFlag", False))

                        ' BProgram has no per-program name, station delay or season adjust in this
                        ' code. Fixed values are sent for those fields, and the schedule's
                        ' interval pattern and exclusion are still taken from the program.
                        If TypeOf prog Is CoreFramework.BProgram Then
                            Dim bprog As CoreFramework.BProgram = CType(prog, CoreFramework.BProgram)
                            ' Always 100 for a BProgram. For example, a BProgram and an ACCProgram
                            ' whose SeasonAdjust is 80 store 100 and 80 respectively.
                            intSeasonAdjust = 100
                            ' CoreFramework programs are scaled x10
                            .Add(New SqlClient.SqlParameter("@SeasonAdjust", intSeasonAdjust))
                            ' these are controller level adjusts, not program, so we're reloading these params at this level to prevent mucking up of the controller level settings
                            .Add(New SqlClient.SqlParameter("@StartMode", CInt(0))) ' start at start
                            .Add(New SqlClient.SqlParameter("@SeasonAdjustMode", IMMSEnums.ACCSeasonAdjustMode.ControllerLevelSeasonAdjust_e))
                            ' "''" in Visual Basic is a two-character string of apostrophes.
                            ' Because it is bound as a parameter value, those two characters are
                            ' what get stored, here and for OddEvenOnOffPattern and SafeName.
                            .Add(New SqlClient.SqlParameter("@Name", "''"))
                            .Add(New SqlClient.SqlParameter("@StationDelay", 0))
                            .Add(New SqlClient.SqlParameter("@IntervalOnOffPattern", prog.ProgramSchedule.IntervalOnOffPattern))
                            .Add(New SqlClient.SqlParameter("@OddEvenOnOffPattern", "''"))
                            .Add(New SqlClient.SqlParameter("@IntervalOddEvenExclusion", prog.ProgramSchedule.IntervalOddEvenExclusion))
                            .Add(New SqlClient.SqlParameter("@SafeName", "''"))
                        Else
                            ' Any ProgramBase that is not a BProgram is cast to ACCProgram. A
                            ' third program type would throw InvalidCastException, causing a False
                            ' return with DataStatus unchanged.
                            Dim acc_prog As CoreFramework.ACCProgram = CType(prog, CoreFramework.ACCProgram)
                            intSeasonAdjust = acc_prog.SeasonAdjust
                            .Add(New SqlClient.SqlParameter("@SeasonAdjust", intSeasonAdjust))
                            ' The ACC program's stack overlap setting is what the database stores
                            ' as StartMode.
                            .Add(New SqlClient.SqlParameter("@StartMode", acc_prog.ProgramStackOverlapSetting))
                            .Add(New SqlClient.SqlParameter("@SeasonAdjustMode", acc_prog.SeasonAdjustMode))
                            .Add(New SqlClient.SqlParameter("@Name", acc_prog.ProgramName))
                            .Add(New SqlClient.SqlParameter("@StationDelay", acc_prog.StationDelay))
                            .Add(New SqlClient.SqlParameter("@IntervalOnOffPattern", prog.ProgramSchedule.IntervalOnOffPattern))
                            .Add(New SqlClient.SqlParameter("@OddEvenOnOffPattern", prog.ProgramSchedule.OddEvenOnOffPattern))
                            .Add(New SqlClient.SqlParameter("@IntervalOddEvenExclusion", prog.ProgramSchedule.IntervalOddEvenExclusion))
                            .Add(New SqlClient.SqlParameter("@SafeName", acc_prog.SafeName))

                        End If
                        ' These four parameters are common to both branches and are added last,
                        ' after the type-specific values.
                        .Add(New SqlClient.SqlParameter("@IsETProg", prog.IsETProgram))
                        .Add(New SqlClient.SqlParameter("@SendHeader", prog.SendHeader))
                        .Add(New SqlClient.SqlParameter("@SendRuntimes", prog.SendRuntimes))
                        .Add(New SqlClient.SqlParameter("@SendProgramName", prog.SendProgramName))

                    End With

                    'set up SQL command to execute stored procedure
                    cmd.CommandText = "spUpdate_Program"
                    cmd.CommandType = CommandType.StoredProcedure

                    'execute the stored procedure
                    cmd.ExecuteNonQuery()

                    'update datastatus
                    prog.DataStatus = DataStatus_e.OK
                    ' DataStatus becomes OK only on this path. Every failure before
                    ' ExecuteNonQuery returns leaves it as it was.
                    Return True

                End Using

            Catch ex As Exception
                ueh.HandleException(ex)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Declared without a return type, so it returns Object: True after a successful update
        ''' and 0 after a handled exception, which converts to False in a Boolean test.
        ''' </summary>
        Public Shared Function ModifyRunTime(ByVal idb As System.Data.IDbConnection, ByRef rt As RuntimeBase)
            'this function will modify a existing program runtime
            Dim ueh As New UnexpectedExceptionHandler("ModifyRunTime")
            ' Returns True after a successful update or the Integer 0 after a handled exception,
            ' matching ModifyStation rather than ModifyProgram.
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()

                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = idb

                    'parameters for stored procedure
                    With cmd.Parameters
                        ' rt.Program must be set, since its ProgramID and its type are both read
                        ' below.
                        .Add(New SqlClient.SqlParameter("@RunTimeID", rt.ID)) ' pk from sql
                        .Add(New SqlClient.SqlParameter("@ProgramID", rt.Program.ProgramID))
                        ' Runtimes for a BProgram are stored ten times larger and flagged with
                        ' @X10 True. For example, Duration 12 is sent as 120 for a BProgram but as
                        ' 12 with @X10 False for any other program type.
                        If TypeOf rt.Program Is CoreFramework.BProgram Then
                            .Add(New SqlClient.SqlParameter("@Runtime", rt.Duration * 10))
                            .Add(New SqlClient.SqlParameter("@X10", True))
                        Else
                            .Add(New SqlClient.SqlParameter("@Runtime", rt.Duration))
                            .Add(New SqlClient.SqlParameter("@X10", False))
                        End If

                        ' Each runtime update is saved as modified, unlike ModifyProgram, which
                        ' sends False.
                        .Add(New SqlClient.SqlParameter("@ModifiedFlag", True))
                        ' Always -1 here. ModifyRunTimeSSG sends the station device's SSGID
                        ' instead, and that value is the only thing separating the two kinds of
                        ' runtime row in these calls.
                        .Add(New SqlClient.SqlParameter("@SSGID", -1))
                    End With

                    'set up SQL command to execute stored procedure
                    cmd.CommandText = "spUpdate_RunTime"
                    cmd.CommandType = CommandType.StoredProcedure

                    'execute the stored procedure
                    cmd.ExecuteNonQuery()

                    'update datastatus
                    rt.DataStatus = DataStatus_e.OK
                    Return True

                End Using

            Catch ex As Exception
                ueh.HandleException(ex)
                Return 0
            End Try

        End Function

        ''' <summary>
        ''' Declared without a return type, so it returns Object: True after a successful update
        ''' and False after a handled exception.
        ''' </summary>
        Public Shared Function ModifyRunTimeSSG(ByVal idb As System.Data.IDbConnection, ByRef rt As RuntimeBase)
            'this function will modify a existing program runtime
            Dim ueh As New UnexpectedExceptionHandler("ModifyRunTimeSSG")
            ' The same flow as ModifyRunTime, but it targets the runtime of one SSG child and
            ' returns False, not 0, on failure.
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()

                Using cmd As New SqlClient.SqlCommand()
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = idb

                    'parameters for stored procedure
                    With cmd.Parameters
                        ' same for all station types
                        .Add(New SqlClient.SqlParameter("@RunTimeID", rt.ID)) ' pk from sql
                        .Add(New SqlClient.SqlParameter("@ProgramID", rt.Program.ProgramID))
                        ' Duration is sent unscaled and no @X10 parameter is added, even when
                        ' rt.Program is a BProgram, unlike ModifyRunTime.
                        .Add(New SqlClient.SqlParameter("@Runtime", rt.Duration))
                        .Add(New SqlClient.SqlParameter("@ModifiedFlag", True))

                        ' rt.StationDevice must be set. If it is Nothing, a NullReferenceException
                        ' is raised and the method returns False with DataStatus unchanged.
                        .Add(New SqlClient.SqlParameter("@SSGID", rt.StationDevice.SSGID)) 'SSGID used here to determine which ssg (child) to modify
                    End With

                    'set up SQL command to execute stored procedure
                    cmd.CommandText = "spUpdate_RunTimeSSG"
                    cmd.CommandType = CommandType.StoredProcedure

                    'execute the stored procedure
                    cmd.ExecuteNonQuery()

                    'update datastatus
                    rt.DataStatus = DataStatus_e.OK
                    ' As in the other runtime update, Return inside Using disposes the command
                    ' before the result is returned.
                    Return True

                End Using

            Catch ex As Exception
                ueh.HandleException(ex)
                Return False
            End Try

        End Function

    End Class

End Namespace
