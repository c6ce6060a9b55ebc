' Inserts new programs, ET retrieval events, ET data points, plants, stations and program-station
' runtimes into SQL Server, calling one insert stored procedure per record type. Each record
' insert follows the same path: it makes sure a connection is open and fills a stored-procedure
' command with values read from the domain object. It then adds an output @NewID parameter and
' executes the command. Unless transferring, it copies the generated key back into the ByRef
' object, and in every successful case it marks the object's DataStatus OK. AddStation gets its
' ET-related parameters from AddETStationParams, which appends them to the command it is given.
' Exceptions go to an UnexpectedExceptionHandler and reach the caller only as a False result.
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Linq
Imports L337Toolkit
Imports GenericCommManager.BaseStationManagerNameSpace
Imports GenericCommManager.ControllerManagerNameSpace
Imports DraraRen
Imports GenericCommManager.mdlConstants
Imports IMSCore.IMMSEnums
Imports GenericCommManager.mdlTypeDefinitions
Imports ControllerEmulation.SharedLib
Imports GenericCommManager
Imports GenericCommManager.FactoryNameSpace
Imports IMSCore.CoreFramework
Imports GenericCommManager.mdlApplicationFeatures

Namespace IMMSSQLDBAccess
Partial Public Class IMMSSQL2005DBAccess



#Region "CREATE"
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Adds a program to the DB. This method should NOT be used in sites where
    ''' other applications (sprinklers,etc) are connected to the same database.
    ''' Those applications assume the program id is the controller program index.
    ''' </summary>
    ''' <param name="prog">The program to add.</param>
    ''' <returns>Returns True if the program was added.</returns>
    ''' ----------------------------------------------------------------------
    Public Shared Function AddProgram(ByVal conn As SqlConnection, _
                                      ByRef prog As ProgramBase, Optional ByVal isTransferring As Boolean = False) As Object
        ' Begin Exception Handling
        Dim ExHandler As New UnexpectedExceptionHandler("AddProgram")
        ' Returns a boxed Boolean: True once spInsert_Program has run, or False after any
        ' exception has been passed to the handler. When isTransferring is True, prog.ProgramID is
        ' sent as it stands and kept. Otherwise the procedure's @NewID replaces it.
        Dim command As New SqlCommand
        Try

            ' Prepare the connection.
            ' -----------------------
            If conn.State = ConnectionState.Closed Then
                ' An already open connection is used as it stands. No method here closes a
                ' connection it was given, so the caller controls how long conn stays open.
                conn.Open()
            End If

            ' Prepare the command.
            ' --------------------
            command.Connection = conn
            ' The timeout comes from one shared setting, so every command built in this class
            ' waits the same length of time.
            command.CommandTimeout = GlobalUtility.IMMSCommandTimeout
            command.CommandType = CommandType.StoredProcedure


            ' Prepare the parameter for the new record's database generated key.
            ' -----------------------------
            Dim inParm As New System.Data.SqlClient.SqlParameter("@NewID", SqlDbType.Int)
            ' Output direction lets the procedure write the generated key into this parameter. Its
            ' Value is read only after ExecuteNonQuery returns.
            inParm.Direction = ParameterDirection.Output



            ' Add parameters.
            ' ---------------
            With command.Parameters
                ' @Transferring is sent on every call, False by default, together with the
                ' caller's own @ProgramID. This is the value that decides below whether that ID is
                ' kept.
                .Add(New SqlParameter("@Transferring", isTransferring))
                .Add(New SqlParameter("@ProgramID", prog.ProgramID))
                ' @LocalID carries ProgramIndex, kept separate from the database key sent in
                ' @ProgramID.
                .Add(New SqlParameter("@LocalID", prog.ProgramIndex))
                .Add(New SqlParameter("@ControllerID", prog.Controller.ControllerID))
                ' Every-other-day scheduling is always sent as False by this method, whatever the
                ' schedule holds.
                .Add(New SqlParameter("@EveryOtherDay", False))



                ' Exactly one of the four mode flags is True, matching SchedMode. For example,
                ' interval_sm sends WeekDay False, Interval True, Odd False, Even False. If
                ' SchedMode is none of these four values, no mode flag parameter is added at all.
                Select Case prog.ProgramSchedule.SchedMode
                    Case IMMSEnums.ScheduleMode.weekday_sm
                        .Add(New SqlParameter("@WeekDay", True))
                        .Add(New SqlParameter("@Interval", False))
                        .Add(New SqlParameter("@Odd", False))
                        .Add(New SqlParameter("@Even", False))
                    Case IMMSEnums.ScheduleMode.interval_sm
                        .Add(New SqlParameter("@WeekDay", False))
                        .Add(New SqlParameter("@Interval", True))
                        .Add(New SqlParameter("@Odd", False))
                        .Add(New SqlParameter("@Even", False))
                    Case IMMSEnums.ScheduleMode.even_sm
                        .Add(New SqlParameter("@WeekDay", False))
                        .Add(New SqlParameter("@Interval", False))
                        .Add(New SqlParameter("@Odd", False))
                        .Add(New SqlParameter("@Even", True))
                    Case IMMSEnums.ScheduleMode.odd_sm
                        .Add(New SqlParameter("@WeekDay", False))
                        .Add(New SqlParameter("@Interval", False))
                        .Add(New SqlParameter("@Odd", True))
                        .Add(New SqlParameter("@Even", False))
                End Select

                ' Schedule Fields
                ' ---------------
                .Add(New SqlParameter("@Sunday", prog.ProgramSchedule.dayOfWeek(0)))
                ' dayOfWeek is read from index 0 to 6, with index 0 bound to @Sunday and index 6
                ' to @Saturday. Every day flag is sent whatever the schedule mode.
                .Add(New SqlParameter("@Monday", prog.ProgramSchedule.dayOfWeek(1)))
                .Add(New SqlParameter("@Tuesday", prog.ProgramSchedule.dayOfWeek(2)))
                .Add(New SqlParameter("@Wednesday", prog.ProgramSchedule.dayOfWeek(3)))
                .Add(New SqlParameter("@Thursday", prog.ProgramSchedule.dayOfWeek(4)))
                .Add(New SqlParameter("@Friday", prog.ProgramSchedule.dayOfWeek(5)))
                .Add(New SqlParameter("@Saturday", prog.ProgramSchedule.dayOfWeek(6)))
                ' IntervalLength is sent for every schedule mode, so a weekday schedule still
                ' stores its interval length.
                .Add(New SqlParameter("@IntervalDays", prog.ProgramSchedule.IntervalLength))
                .Add(New SqlParameter("@FirstDate", SQLDateTimeValue(prog.FirstDate)))

                'This program has not been initialized, thus it is
                'not modified, since no device has yet received it.
                .Add(New SqlParameter("@ModifiedFlag", False))

                'ET Fields
                Dim seasonadj As Integer
                ' A BProgram carries no ACC season, name or pattern data, so this branch sends
                ' fixed values. These are season adjust 100, start mode 0 and the controller-level
                ' season adjust mode. Station delay and exclusion are 0, and the names and
                ' patterns all get the same two-single-quote text.
                If TypeOf (prog) Is IMSCore.CoreFramework.BProgram Then
                    seasonadj = 100
                    .Add(New SqlParameter("@SeasonAdjust", seasonadj))
                    .Add(New SqlParameter("@StartMode", 0))
                    .Add(New SqlParameter("@SeasonAdjustMode", IMMSEnums.ACCSeasonAdjustMode.ControllerLevelSeasonAdjust_e))
                    .Add(New SqlParameter("@Name", "''"))
                    .Add(New SqlParameter("@SafeName", "''"))
                    .Add(New SqlParameter("@StationDelay", 0))

                    .Add(New SqlParameter("@IntervalOnOffPattern", "''"))

                    .Add(New SqlParameter("@OddEvenOnOffPattern", "''"))

                    .Add(New SqlParameter("@IntervalOddEvenExclusion", 0))
                Else
                    ' Every program that is not a BProgram is cast to ACCProgram. A program of any
                    ' other type throws InvalidCastException here, before the command runs, so the
                    ' Catch returns False and nothing is inserted.
                    seasonadj = CType(prog, ACCProgram).SeasonAdjust
                    .Add(New SqlParameter("@SeasonAdjust", seasonadj))
                    .Add(New SqlParameter("@StartMode", CType(prog, ACCProgram).ProgramStackOverlapSetting))
                    .Add(New SqlParameter("@SeasonAdjustMode", CType(prog, ACCProgram).SeasonAdjustMode))

                    .Add(New SqlParameter("@Name", CType(prog, ACCProgram).ProgramName))
                    .Add(New SqlParameter("@SafeName", CType(prog, ACCProgram).SafeName))
                    .Add(New SqlParameter("@StationDelay", CType(prog, ACCProgram).StationDelay))

                    .Add(New SqlParameter("@IntervalOnOffPattern", prog.ProgramSchedule.IntervalOnOffPattern))

                    .Add(New SqlParameter("@OddEvenOnOffPattern", prog.ProgramSchedule.OddEvenOnOffPattern))

                    .Add(New SqlParameter("@IntervalOddEvenExclusion", prog.ProgramSchedule.IntervalOddEvenExclusion))

                End If

                ' The ET flag and the three Send flags are read from ProgramBase, so they are sent
                ' for both program branches.
                .Add(New SqlParameter("@IsETProg", prog.IsETProgram))

                .Add(New SqlParameter("@SendHeader", prog.SendHeader))
                .Add(New SqlParameter("@SendRuntimes", prog.SendRuntimes))
                .Add(New SqlParameter("@SendProgramName", prog.SendProgramName))

                ' @NewID is added last. With CommandType.StoredProcedure, SqlClient binds
                ' parameters by name, so their order in the collection does not matter.
                .Add(inParm)
            End With

            ' CommandText is set after the parameters are filled; it only has to be in place
            ' before ExecuteNonQuery.
            command.CommandText = "spInsert_Program"
            command.CommandType = CommandType.StoredProcedure

            ' Execute Stored Procedure.
            ' -------------------------
            command.ExecuteNonQuery()

            ' During a transfer the @NewID output is never read, so prog keeps the ID it was sent
            ' with.
            If Not isTransferring Then
                ' Update the program object with the DB provided ID.
                ' --------------------------------------------------
                prog.ProgramID = CType(inParm.Value, Integer)
            End If

            ' Set the object's data status
            prog.DataStatus = DataStatus_e.OK


            ' Finished with Command
            command.Dispose()
            Return True

        Catch ex As Exception
            ' The exception is handed to the handler and then turned into a False result, so it
            ' never propagates to the caller.
            ExHandler.HandleException(ex, True)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Inserts one ET retrieval event through spInsert_ETRetrievalEvent and writes the generated
    ''' key into retEve.ID. Returns a boxed True on success, or False when opening, binding or
    ''' executing fails.
    ''' </summary>
    Public Shared Function AddETRetrievalEvent(ByVal conn As SqlConnection, ByRef retEve As ETRetrivalEvent) As Object
        Dim exHandler As New UnexpectedExceptionHandler("AddETRetrievalEvent")

        Try
            ' A separate connection is built from
            ' ApplicationFeaturesManager.CurrentConnectionString and owned by this Using block.
            ' Disposal at End Using closes it even when the inner Catch returns early.
            Using localConn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                ' The inner Try covers opening the connection and running the command. The outer
                ' Try only sees failures in building or disposing the connection itself.
                Try
                    localConn.Open()

                    Using cmd As New SqlCommand
                        cmd.Connection = localConn
                        cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                        cmd.CommandType = CommandType.StoredProcedure

                        ' Prepare the parameter for the new record's database generated key.
                        ' -----------------------------
                        Dim inParm As System.Data.SqlClient.SqlParameter
                        inParm = New SqlParameter("@NewID", SqlDbType.Int)
                        inParm.Direction = ParameterDirection.Output

                        With cmd.Parameters
                            ' retEve.Controller must be set, since its ControllerID is read here.
                            ' A Nothing controller raises an exception, which the inner Catch
                            ' reports before returning False.
                            .Add(New SqlParameter("@ControllerID", retEve.Controller.ControllerID))
                            .Add(New SqlParameter("@ETMode", retEve.ETMode))
                            .Add(New SqlParameter("@RetrievalTime", retEve.RetrieveTime))
                            .Add(New SqlParameter("@ETAccumulation", retEve.ETAccumulation))
                            .Add(New SqlParameter("@RainAccumulation", retEve.RainAccumulation))
                            .Add(New SqlParameter("@RollingETRate", retEve.RollingETRate))
                            .Add(New SqlParameter("@CommActionType", retEve.CommActionType))
                            .Add(New SqlParameter("@Temp", retEve.Temp))
                            .Add(New SqlParameter("@Humidity", retEve.Humidity))
                            .Add(New SqlParameter("@Solar", retEve.Solar))
                            .Add(New SqlParameter("@WindHour", retEve.WindHour))
                            .Add(New SqlParameter("@WindMinute", retEve.WindMinute))
                            .Add(New SqlParameter("@Revision", retEve.Revision))
                            ' @IsValid is always True for an event inserted by this method.
                            .Add(New SqlParameter("@IsValid", True))


                            .Add(inParm)
                        End With

                        cmd.CommandText = "spInsert_ETRetrievalEvent"
                        cmd.CommandType = CommandType.StoredProcedure

                        ' Execute Stored Procedure.
                        ' -------------------------
                        cmd.ExecuteNonQuery()

                        ' There is no transfer mode here, so the generated key always replaces
                        ' retEve.ID.
                        retEve.ID = CType(inParm.Value, Integer)

                        retEve.DataStatus = DataStatus_e.OK


                    End Using

                Catch ex As Exception
                    exHandler.HandleException(ex, True)
                    Return False
                End Try
                ' This explicit Close runs only on the success path. End Using closes the
                ' connection in either case.
                localConn.Close()
            End Using

            Return True

        Catch ex As Exception
            exHandler.HandleException(ex, True)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Inserts one ET detail point through spInsert_ETDataPoint on its own connection, in the same
    ''' shape as AddETRetrievalEvent. Returns True with etpt.ID set to the generated key, or False
    ''' after the handler has seen the exception.
    ''' </summary>
    Public Shared Function AddETDataPoint(ByVal conn As SqlConnection, ByRef etpt As ETDetailDataPoint) As Boolean
        Dim exHandler As New UnexpectedExceptionHandler("AddETDataPoint")

        Try
            Using localConn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                Try
                    localConn.Open()

                    Using cmd As New SqlCommand
                        cmd.Connection = localConn
                        cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                        cmd.CommandType = CommandType.StoredProcedure

                        ' Prepare the parameter for the new record's database generated key.
                        ' -----------------------------
                        Dim inParm As System.Data.SqlClient.SqlParameter
                        inParm = New SqlParameter("@NewID", SqlDbType.Int)
                        inParm.Direction = ParameterDirection.Output

                        With cmd.Parameters
                            .Add(New SqlParameter("@ControllerID", etpt.Controller.ControllerID))
                            ' The controller's name is stored alongside its ID, so etpt.Controller
                            ' must not be Nothing for either line.
                            .Add(New SqlParameter("@ControllerName", etpt.Controller.ControllerName))
                            ' DateMarker and HourMarker are sent as two separate parameters; they
                            ' are not combined into one value here.
                            .Add(New SqlParameter("@DateMarker", etpt.DateMarker))
                            .Add(New SqlParameter("@HourMarker", etpt.HourMarker))
                            .Add(New SqlParameter("@ET", etpt.ET))
                            .Add(New SqlParameter("@Solar", etpt.Solar))
                            .Add(New SqlParameter("@Temp", etpt.Temp))
                            .Add(New SqlParameter("@Humidity", etpt.Humidity))
                            .Add(New SqlParameter("@Rain", etpt.Rain))
                            .Add(New SqlParameter("@Wind", etpt.Wind))

                            .Add(inParm)
                        End With

                        cmd.CommandText = "spInsert_ETDataPoint"
                        cmd.CommandType = CommandType.StoredProcedure

                        ' Execute Stored Procedure.
                        ' -------------------------
                        cmd.ExecuteNonQuery()

                        ' If the procedure leaves @NewID as DBNull, this CType throws
                        ' InvalidCastException. The inner Catch reports it and the method returns
                        ' False.
                        etpt.ID = CType(inParm.Value, Integer)

                        etpt.DataStatus = DataStatus_e.OK

                    End Using

                Catch ex As Exception
                    exHandler.HandleException(ex, True)
                    Return False
                End Try
                localConn.Close()
            End Using

            Return True

        Catch ex As Exception
            exHandler.HandleException(ex, True)
            Return False

        End Try
    End Function

    'Note that plant types and varieties are not yet integrated into the UI 
    Public Shared Function AddPlant(ByVal conn As SqlConnection, _
                                    ByRef plt As Plant) As Boolean
        ' Begin Exception Handling
        Dim ExHandler As New UnexpectedExceptionHandler("AddPlant")
        ' Inserts a plant through spInsert_Plant on the caller's connection and stores the
        ' generated key in plt.PlantID. Returns True on success, or False after the handler has
        ' seen any exception.
        Dim command As New SqlCommand
        Try
            ' Prepare the connection.
            ' -----------------------
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            ' Prepare the command.
            ' --------------------
            command.Connection = conn
            command.CommandTimeout = GlobalUtility.IMMSCommandTimeout
            command.CommandType = CommandType.StoredProcedure

            ' Prepare the parameter for the new record's database generated key.
            ' -----------------------------
            Dim inParm As New System.Data.SqlClient.SqlParameter("@NewID", SqlDbType.Int)
            inParm.Direction = ParameterDirection.Output

            ' Add parameters.
            ' ---------------
            With command.Parameters
                .Add(New SqlParameter("@Name", plt.Name))
                .Add(New SqlParameter("@Type", plt.Type))
                .Add(New SqlParameter("@Variety", plt.Variety))
                .Add(New SqlParameter("@CropCoefficient", plt.CustomKc))
                .Add(New SqlParameter("@RootDepth", plt.RootDepth))
                .Add(New SqlParameter("@IsInUse", plt.IsInUse))
                .Add(New SqlParameter("@IsFullET", plt.IsFullET))
                .Add(inParm)
            End With

            command.CommandText = "spInsert_Plant"
            command.CommandType = CommandType.StoredProcedure

            ' Execute Stored Procedure.
            ' -------------------------
            command.ExecuteNonQuery()

            ' Update the plant object with the DB provided ID.
            ' --------------------------------------------------
            plt.PlantID = CType(inParm.Value, Integer)

            ' Set the object's data status
            plt.DataStatus = DataStatus_e.OK


            command.Dispose()
            Return True

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
            Return False

        End Try
    End Function

    Public Shared Function AddETStationParams(ByVal cmd As SqlCommand, ByRef sta As Station) As Object
        Try
            With cmd
                ' A station with no plant is stored with a null PlantID, which loads as the
                ' default plant; its other ET parameters are still sent.
                If sta.Plant Is Nothing Then
                    .Parameters.Add(New SqlParameter("@PlantID", DBNull.Value))
                Else
                    .Parameters.Add(New SqlParameter("@PlantID", sta.Plant.PlantID))
                End If
                .Parameters.Add(New SqlParameter("@Maturity", sta.Maturity))
                .Parameters.Add(New SqlParameter("@Slope", sta.Slope))
                .Parameters.Add(New SqlParameter("@SunExposure", sta.Sun))
                .Parameters.Add(New SqlParameter("@SoilType", sta.Soil))
                .Parameters.Add(New SqlParameter("@SprinklerType", sta.SprinklerType))
                .Parameters.Add(New SqlParameter("@Precip", sta.PrecipRate))
                .Parameters.Add(New SqlParameter("@Deficit", sta.Deficit))
                ' @Program receives the station's ProgramIndex, the same kind of index AddProgram
                ' sends as @LocalID, not a database ProgramID.
                .Parameters.Add(New SqlParameter("@Program", sta.ProgramIndex))
                .Parameters.Add(New SqlParameter("@Pct", sta.PctETAdjustment))
                .Parameters.Add(New SqlParameter("@ETAmount", sta.ETAmount))
                .Parameters.Add(New SqlParameter("@Efficiency", sta.Efficiency))
                .Parameters.Add(New SqlParameter("@SlopePct", sta.SlopePct))
                .Parameters.Add(New SqlParameter("@CycleSoadMode", sta.CycleSoadMode))
            End With
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its original stack trace.
            ' AddStation's Catch therefore receives it exactly as it was raised.
            Throw
        End Try
    End Function

#End Region

#Region "Station CRUD"
    ''' <summary>
    ''' Adds a station to the database. 
    ''' </summary>
    Public Shared Function AddStation(ByVal conn As SqlConnection, _
                                      ByRef sta As Station, _
                                      Optional ByVal isTransferring As Boolean = False) As Object

        ' Begin Exception Handling
        Dim ExHandler As New UnexpectedExceptionHandler("AddStation")

        ' Inserts a station through spInsert_Station on the caller's connection. With
        ' isTransferring False the generated key replaces sta.StationID; otherwise the StationID
        ' that was sent is kept. Returns a boxed True on success, or False after any exception.
        Try

            ' Prepare the connection.
            ' -----------------------
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            ' Using disposes the command whether the insert succeeds or throws.
            Using command As New SqlCommand()

                ' Prepare the command.
                ' --------------------
                command.Connection = conn
                command.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                command.CommandType = CommandType.StoredProcedure

                ' Prepare the parameter for the new record's database generated key.
                ' -----------------------------
                Dim inParm As New System.Data.SqlClient.SqlParameter("@NewID", SqlDbType.Int)
                inParm.Direction = ParameterDirection.Output

                ' Add parameters.
                ' ---------------
                With command.Parameters
                    .Add(New SqlParameter("@Transferring", isTransferring))
                    .Add(New SqlParameter("@StationID", sta.StationID))
                    .Add(New SqlParameter("@LocalID", sta.LocalID))
                    .Add(New SqlParameter("@ControllerID", sta.Controller.ControllerID))
                    .Add(New SqlParameter("@StationName", sta.Name))
                    ' A Nothing SafeName is sent as an empty string, not as a parameter with no
                    ' value.
                    .Add(New SqlParameter("@SafeName", IIf(sta.SafeName Is Nothing, "", sta.SafeName)))
                    .Add(New SqlParameter("@WaterFlow", sta.WaterFlow))
                    .Add(New SqlParameter("@WaterFlowUnits", sta.WaterFlowSetting))
                    .Add(New SqlParameter("@MasterValve", sta.MasterValve))
                    .Add(New SqlParameter("@CycleTime", sta.CycleTime))
                    .Add(New SqlParameter("@SoakTime", sta.SoakTime))
                    .Add(New SqlParameter("@ActiveFlag", sta.ActiveFlag))
                    .Add(New SqlParameter("@ModifiedFlag", sta.ModifiedFlag))
                    'new params
                    If TypeOf (sta.Controller) Is ACCController Then
                        .Add(New SqlParameter("@Delay", CType(sta, StationACC).FlowAlarmDelay))
                        .Add(New SqlParameter("@Limit", CType(sta, StationACC).FlowLimitPercentage))
                        .Add(New SqlParameter("@MV2", CType(sta, StationACC).MasterValve2))
                        .Add(New SqlParameter("@DecPF", CType(sta, StationACC).DecoderPowerFactor))
                        .Add(New SqlParameter("@FlowDesignation", CType(sta, StationACC).FlowDesignation))
                    Else
                        ' For any other controller type, each of these five parameters is given
                        ' the station's SoakTime. The same parameter names are therefore sent
                        ' whatever the controller type.
                        .Add(New SqlParameter("@Delay", sta.SoakTime))
                        .Add(New SqlParameter("@Limit", sta.SoakTime))
                        .Add(New SqlParameter("@MV2", sta.SoakTime))
                        .Add(New SqlParameter("@DecPF", sta.SoakTime))
                        .Add(New SqlParameter("@FlowDesignation", sta.SoakTime))
                    End If

                    'Add ET Station params
                    AddETStationParams(command, sta)

                    ' By this point AddETStationParams has already appended its ET parameters to
                    ' the collection. Any exception it raised has been rethrown into this method's
                    ' Catch.
                    .Add(New SqlParameter("@SendStationParameters", sta.SendStationParameters))
                    .Add(inParm)
                End With

                command.CommandText = "spInsert_Station"
                command.CommandType = CommandType.StoredProcedure

                ' Execute Stored Procedure.
                ' -------------------------
                command.ExecuteNonQuery()

                ' During a transfer, the caller's StationID went out as @StationID and stays in
                ' sta; the @NewID output is ignored.
                If Not isTransferring Then
                    ' Update the sta object with the DB provided ID.
                    ' --------------------------------------------------
                    sta.StationID = CType(inParm.Value, Integer)
                End If

                ' Set the object's data status
                sta.DataStatus = DataStatus_e.OK

                ' Finished with Command
            End Using

            Return True

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
            Return False

        End Try
    End Function

#End Region

#Region "RunTime CRUD"
    ''' <summary>
    ''' Adds/Updates a runtime entry to the database. It relates a program with a station in a single
    ''' program step. The station is represented in this context as a device within the controller.
    ''' Station devices from a SSG are not required to be represented on the master controller.
    ''' See AddRunTimeSSG.
    ''' </summary>
    Public Shared Function AddNewRunTime(ByVal conn As SqlConnection, _
                                         ByRef rt As RuntimeBase, _
                                         Optional ByVal isTransferring As Boolean = False) As Object

        ' Begin Exception Handling
        Dim ExHandler As New UnexpectedExceptionHandler("AddRunTime")

        ' Inserts a runtime through spInsert_Runtime, always with @SSGID -1 and @ModifiedFlag
        ' True. The station is identified by its device LocalID and the program by ProgramID, so
        ' rt.StationDevice and rt.Program must both be set.
        Try

            ' Prepare the connection.
            ' -----------------------
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            Using command As New SqlCommand()

                ' Prepare the command.
                ' --------------------
                command.Connection = conn
                command.CommandType = CommandType.StoredProcedure

                ' Prepare the parameter for the new record's database generated key.
                ' -----------------------------
                Dim inParm As New System.Data.SqlClient.SqlParameter("@NewID", SqlDbType.Int)
                inParm.Direction = ParameterDirection.Output

                ' Add parameters.
                ' ---------------
                With command.Parameters
                    .Add(New SqlParameter("@Transferring", isTransferring))
                    .Add(New SqlParameter("@RunTimeID", rt.ID))
                    .Add(New SqlParameter("@LocalID", rt.StationDevice.LocalID))
                    .Add(New SqlParameter("@ProgramID", rt.Program.ProgramID))

                    ' For a BProgram, the duration is sent multiplied by 10 with @X10 True; for
                    ' example, Duration 5 is sent as 50. Every other program type sends Duration
                    ' unchanged with @X10 False.
                    If TypeOf (rt.Program) Is BProgram Then
                        .Add(New SqlParameter("@Runtime", rt.Duration * 10))
                        .Add(New SqlParameter("@X10", True))
                    Else
                        .Add(New SqlParameter("@Runtime", rt.Duration))
                        .Add(New SqlParameter("@X10", False))
                    End If

                    .Add(New SqlParameter("@ModifiedFlag", True))
                    ' -1 is the SSGID sent for every runtime inserted by this method.
                    ' AddRunTimeSSG sends the station device's own SSGID instead.
                    .Add(New SqlParameter("@SSGID", -1))
                    .Add(inParm)
                End With

                command.CommandText = "spInsert_Runtime"
                command.CommandType = CommandType.StoredProcedure
                ' Here the timeout is set after CommandText; it only has to be in place before
                ' ExecuteNonQuery.
                command.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                ' Execute Stored Procedure.
                ' -------------------------
                command.ExecuteNonQuery()

                ' The generated key replaces rt.ID only outside a transfer. During a transfer, the
                ' ID sent as @RunTimeID is kept.
                If Not isTransferring Then
                    ' Update the runtime object with the DB provided ID.
                    ' --------------------------------------------------
                    rt.ID = CType(inParm.Value, Integer)
                End If

                ' Set the object's data status
                rt.DataStatus = DataStatus_e.OK


                ' Finished with Command
            End Using

            Return True

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Adds a SSG station runtime entry to the database. These runtimes server the same purpose as
    ''' regular runtimes, but are flagged with an actual SSGID value.
    ''' </summary>
    Public Shared Function AddRunTimeSSG(ByVal conn As SqlConnection, _
                                         ByRef rt As RuntimeBase, _
                                         Optional ByVal isTransferring As Boolean = False) As Object

        ' Begin Exception Handling
        Dim ExHandler As New UnexpectedExceptionHandler("AddRunTimeSSG")
        ' Follows the same insert path as AddNewRunTime, but through spInsert_RunTimeSSG and with
        ' a command created before the Try. Duration is sent unchanged for every program type, and
        ' no @X10 parameter is added.
        Dim command As New SqlCommand
        Try

            ' Prepare the connection.
            ' -----------------------
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If

            ' Prepare the command.
            ' --------------------
            command.Connection = conn
            command.CommandType = CommandType.StoredProcedure

            ' Prepare the parameter for the new record's database generated key.
            ' -----------------------------
            Dim inParm As New System.Data.SqlClient.SqlParameter("@NewID", SqlDbType.Int)
            inParm.Direction = ParameterDirection.Output

            ' Add parameters.
            ' ---------------
            With command.Parameters
                .Add(New SqlParameter("@Transferring", isTransferring))
                .Add(New SqlParameter("@RunTimeID", rt.ID))
                .Add(New SqlParameter("@LocalID", rt.StationDevice.LocalID))
                .Add(New SqlParameter("@ProgramID", rt.Program.ProgramID))
                .Add(New SqlParameter("@Runtime", rt.Duration))
                .Add(New SqlParameter("@ModifiedFlag", True))
                ' The SSGID is read from the station device, so this row is tied to that device's
                ' SSG rather than to -1.
                .Add(New SqlParameter("@SSGID", rt.StationDevice.SSGID))
                .Add(inParm)
            End With

            command.CommandText = "spInsert_RunTimeSSG"
            command.CommandType = CommandType.StoredProcedure
            command.CommandTimeout = GlobalUtility.IMMSCommandTimeout

            ' Execute Stored Procedure.
            ' -------------------------
            command.ExecuteNonQuery()

            ' Outside a transfer, the generated key replaces rt.ID. A DBNull @NewID makes this
            ' cast throw, and the method then returns False.
            If Not isTransferring Then
                ' Update the runtime object with the DB provided ID.
                ' --------------------------------------------------
                rt.ID = CType(inParm.Value, Integer)
            End If

            ' Set the object's data status
            rt.DataStatus = DataStatus_e.OK

            ' Finished with Command
            command.Dispose()
            Return True

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
            Return False

        End Try
    End Function
#End Region

End Class
End Namespace
