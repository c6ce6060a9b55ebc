' Inserts program start times, non-water windows, ACC sensors and sensor responses, station log
' items, alarms and communication reports into SQL Server, one stored procedure per record type.
' Most methods follow the same steps: open the caller's connection if it is closed, fill
' parameters from the object, add an @NewID output parameter, execute, then copy the new ID back
' and mark the object Loaded. Most methods take an isTransferring flag, which is passed to the
' procedure and, when True, keeps the object's existing ID. On failure, most methods hand the
' exception to an UnexpectedExceptionHandler and return False instead of throwing. AddCommReports
' writes the report header first and then passes the same report object to three child-insert
' methods.
Imports System.Data.SqlClient
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.mdlDeclarations
Imports Infragistics.Win.UltraWinGrid
Imports IMSCore.CoreFramework
Imports SMGraphicObjects.Classes
Imports SMGraphicObjects.FlowClasses
Imports DraraRen.GlobalUtility
Imports L337Toolkit
Imports ControllerEmulation

Namespace IMMSSQLDBAccess
Partial Public Class IMMSSQL2005DBAccess

#Region "Program History"
#Region "Add Program History"

    ''' <summary>
    ''' Writes one program start time through spInsert_StartTime and returns True on success. The
    ''' time is reduced to hour and minute text, so any seconds and the date part of the value are
    ''' not stored.
    ''' </summary>
    Public Shared Function AddStartTime(ByVal conn As SqlConnection,
                                        ByRef st As StartTime,
                                        Optional ByVal isTransferring As Boolean = False)
        ' The handler is named after the method and is used only in the Catch below.
        Dim [Error] As New L337Toolkit.UnexpectedExceptionHandler("AddStartTime")

        Dim oCommand As New SqlCommand
        Try
            ' Only a Closed connection is opened here. A connection in any other non-open state is
            ' passed on as is, and the execute then fails into the Catch. The connection is left
            ' open for the caller after the method returns.
            If conn.State = ConnectionState.Closed Then conn.Open()
            oCommand.Connection = conn
            oCommand.CommandType = CommandType.StoredProcedure
            ' The procedure fills this output parameter with the row's ID. It is read only after
            ' ExecuteNonQuery.
            Dim RetParam As New SqlParameter("@NewID", SqlDbType.Int)
            RetParam.Direction = ParameterDirection.Output
            With oCommand.Parameters
                ' The flag goes to the procedure unchanged. The same flag decides below whether
                ' the returned ID overwrites st.ID.
                .Add(New SqlParameter("@Transferring", isTransferring))
                .Add(New SqlParameter("@StartTimeID", st.ID))
                .Add(New SqlParameter("@LocalID", st.LocalID))
                ' ParentProgram must be set. If it is Nothing, the NullReferenceException lands in
                ' the Catch and nothing is written.
                .Add(New SqlParameter("@ProgramID", st.ParentProgram.ProgramID))
                Dim s As String
                ' IsDate accepts a Date or any string that parses as one. Any other value is
                ' stored as the literal "OFF". Example: 05:07 gives "5:07" because "H" has no
                ' leading zero, and 17:30 gives "17:30".
                If IsDate(st.StartTime) Then
                    s = Format(CType(st.StartTime, Date), "H:mm")
                    .Add(New SqlParameter("@StartTime", s))
                Else
                    .Add(New SqlParameter("@StartTime", "OFF"))
                End If
                ' Every start time inserted through this method is flagged as modified.
                .Add(New SqlParameter("@ModifiedFlag", True))
                .Add(RetParam)
            End With
            oCommand.CommandText = "spInsert_StartTime"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.CommandTimeout = IMMSCommandTimeout
            oCommand.ExecuteNonQuery()
            ' When not transferring, the procedure's ID replaces the local one. CInt fails on a
            ' DBNull output, and that failure goes to the Catch after the row has already been
            ' executed.
            If Not isTransferring Then st.ID = CInt(RetParam.Value)
            ' The status changes only on this success path. A failed insert leaves DataStatus as
            ' it was.
            st.DataStatus = SharedLib.DataStatus_e.Loaded
            oCommand.Dispose()
            Return True
        Catch err As Exception
            ' Callers learn of the failure only through the False result, because the exception is
            ' not rethrown here.
            [Error].HandleException(err, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one non-water window through spInsert_NWW. Unlike the ACC version below, it sends
    ''' StartTime, EndTime and Note exactly as the object holds them, with no substitution for
    ''' Nothing.
    ''' </summary>
    Public Shared Function AddNonWaterWindow(ByVal conn As SqlConnection,
                                             ByRef nww As NonWaterWindow,
                                             Optional ByVal isTransferring As Boolean = False)
        Dim [Error] As New L337Toolkit.UnexpectedExceptionHandler("AddNonWaterWindow")

        Dim oCommand As New SqlCommand
        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            oCommand.Connection = conn
            oCommand.CommandType = CommandType.StoredProcedure
            Dim RetParam As New SqlParameter("@NewID", SqlDbType.Int)
            RetParam.Direction = ParameterDirection.Output
            With oCommand.Parameters
                .Add(New SqlParameter("@Transferring", isTransferring))
                .Add(New SqlParameter("@NonWWID", nww.NonWaterWindowID))
                .Add(New SqlParameter("@DeviceID", nww.DeviceId))
                .Add(New SqlParameter("@DeviceType", nww.DeviceType))
                .Add(New SqlParameter("@StartTime", nww.StartTime))
                .Add(New SqlParameter("@EndTime", nww.EndTime))
                .Add(New SqlParameter("@Repeat", nww.RepeatType))
                .Add(New SqlParameter("@Note", nww.Note))
                .Add(RetParam)
            End With
            oCommand.CommandText = "spInsert_NWW"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.CommandTimeout = IMMSCommandTimeout
            oCommand.ExecuteNonQuery()
            ' When transferring, the window keeps its existing NonWaterWindowID. Otherwise the
            ' database's new ID replaces it.
            If Not isTransferring Then nww.NonWaterWindowID = CInt(RetParam.Value)
            nww.DataStatus = SharedLib.DataStatus_e.Loaded
            oCommand.Dispose()
            Return True
        Catch err As Exception
            [Error].HandleException(err, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one ACC non-water window through spInsert_ACCNWW. Only the hour and minute of
    ''' StartTime and EndTime are kept, rebuilt on today's date with seconds set to zero.
    ''' </summary>
    Public Shared Function AddACCNonWaterWindow(ByVal conn As SqlConnection,
                                                ByRef accnww As NonWaterWindowACC,
                                                Optional ByVal isTransferring As Boolean = False)
        Dim [Error] As New L337Toolkit.UnexpectedExceptionHandler("AddACCNonWaterWindow")

        Dim oCommand As New SqlCommand
        Dim _date As Date = Now
        ' These dates are built before the Try, so a Nothing accnww or a Nothing StartTime throws
        ' to the caller instead of reaching the handler. Example: a StartTime of 22:15:40 on any
        ' day becomes today at 22:15:00.
        Dim st As New Date(_date.Year, Now.Month, Now.Day, accnww.StartTime.Hour, accnww.StartTime.Minute, 0)
        Dim et As New Date(Now.Year, Now.Month, Now.Day, accnww.EndTime.Hour, accnww.EndTime.Minute, 0)


        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            oCommand.Connection = conn
            oCommand.CommandType = CommandType.StoredProcedure

            Dim RetParam As New SqlParameter("@NewID", SqlDbType.Int)
            RetParam.Direction = ParameterDirection.Output
            With oCommand.Parameters
                .Add(New SqlParameter("@Transferring", isTransferring))
                .Add(New SqlParameter("@ID", accnww.NonWaterWindowID))
                ' Both Program and Program.Controller must be set, because their IDs are read
                ' while the parameters are built.
                .Add(New SqlParameter("@ProgramID", accnww.Program.ProgramID))
                ' Nothing is replaced with an empty string so that the parameter always carries a
                ' value. The same is done for DailySchedule.
                If accnww.Note Is Nothing Then
                    .Add(New SqlParameter("@Notes", ""))
                Else
                    .Add(New SqlParameter("@Notes", accnww.Note))
                End If
                .Add(New SqlParameter("@StartTime", st))
                .Add(New SqlParameter("@EndTime", et))
                If accnww.DailySchedule Is Nothing Then
                    .Add(New SqlParameter("@DailySchedule", ""))
                Else
                    .Add(New SqlParameter("@DailySchedule", accnww.DailySchedule))
                End If
                .Add(New SqlParameter("@ReferenceDate", accnww.ReferenceDate))
                .Add(New SqlParameter("@ControllerID", accnww.Program.Controller.ControllerID))
                .Add(New SqlParameter("@InUse", accnww.InUse))
                .Add(RetParam)
            End With
            oCommand.CommandText = "spInsert_ACCNWW"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.CommandTimeout = IMMSCommandTimeout
            oCommand.ExecuteNonQuery()
            ' When transferring, the caller's NonWaterWindowID is kept. In this method the command
            ' is disposed before the status is updated.
            If Not isTransferring Then accnww.NonWaterWindowID = CInt(RetParam.Value)


            oCommand.Dispose()
            accnww.DataStatus = SharedLib.DataStatus_e.Loaded

            Return True
        Catch err As Exception
            [Error].HandleException(err, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one ACC sensor through spInsert_ACCSensor. Two port flags are folded into one
    ''' SensorPort_e value, and a Nothing name is sent as an empty string.
    ''' </summary>
    Public Shared Function AddACCSensor(ByVal conn As SqlConnection,
                                         ByRef accsen As SensorACC,
                                        Optional ByVal isTransferring As Boolean = False)
        Dim [Error] As New L337Toolkit.UnexpectedExceptionHandler("AddACCSensor")

        Dim oCommand As New SqlCommand
        Try

            If conn.State = ConnectionState.Closed Then conn.Open()
            oCommand.Connection = conn
            oCommand.CommandType = CommandType.StoredProcedure

            Dim RetParam As New SqlParameter("@NewID", SqlDbType.Int)
            RetParam.Direction = ParameterDirection.Output
            With oCommand.Parameters
                .Add(New SqlParameter("@Transferring", isTransferring))
                .Add(New SqlParameter("@SensorID", accsen.SensorID))

                ' Controller must be set. SensorNumber is the value sent as @LocalID.
                .Add(New SqlParameter("@ControllerID", accsen.Controller.ControllerID))
                .Add(New SqlParameter("@LocalID", accsen.SensorNumber))
                .Add(New SqlParameter("@SensorType", accsen.SensorType))
                .Add(New SqlParameter("@SensorResponse", accsen.SensorResponse))
                .Add(New SqlParameter("@SensorTriggerDelay", accsen.SensorTriggerDelay))
                .Add(New SqlParameter("@SensorShutdownTime", accsen.SensorShutdownTime))
                If accsen.SensorName Is Nothing Then
                    .Add(New SqlParameter("@SensorName", ""))
                Else
                    .Add(New SqlParameter("@SensorName", accsen.SensorName))
                End If
                .Add(New SqlParameter("@SensorLocation", accsen.SensorLocation))
                .Add(New SqlParameter("@Address", accsen.Address))
                .Add(New SqlParameter("@DomId", accsen.DOM_ID))
                ' PortNotSet takes priority over IsPortA. Example: with PortNotSet False and
                ' IsPortA False, @Port is B; with PortNotSet True, @Port is NotSet whatever
                ' IsPortA holds.
                If accsen.PortNotSet Then
                    .Add(New SqlParameter("@Port", SharedLib.SensorPort_e.NotSet))
                Else
                    If accsen.IsPortA = True Then
                        .Add(New SqlParameter("@Port", SharedLib.SensorPort_e.A))
                    Else
                        .Add(New SqlParameter("@Port", SharedLib.SensorPort_e.B))
                    End If
                End If
                .Add(New SqlParameter("@SendSensor", accsen.SendSensor))

                .Add(RetParam)
            End With
            oCommand.CommandText = "spInsert_ACCSensor"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.CommandTimeout = IMMSCommandTimeout
            oCommand.ExecuteNonQuery()
            ' The new SensorID is copied back only when not transferring. DataStatus is set to
            ' Loaded in both cases.
            If Not isTransferring Then accsen.SensorID = CInt(RetParam.Value)
            accsen.DataStatus = SharedLib.DataStatus_e.Loaded

            oCommand.Dispose()
            Return True
        Catch err As Exception
            [Error].HandleException(err, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one ACC sensor response row through spInsert_ACCSensorResponse. Each property maps
    ''' straight to a parameter, with no substitution for Nothing values.
    ''' </summary>
    Public Shared Function AddACCSensorResponse(ByVal conn As SqlConnection,
                                                ByRef senresp As ACCSensorResponse,
                                                Optional ByVal isTransferring As Boolean = False)
        Dim [Error] As New L337Toolkit.UnexpectedExceptionHandler("AddACCSensorResponse")

        Dim oCommand As New SqlCommand
        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            oCommand.Connection = conn
            oCommand.CommandType = CommandType.StoredProcedure
            Dim RetParam As New SqlParameter("@NewID", SqlDbType.Int)
            RetParam.Direction = ParameterDirection.Output
            With oCommand.Parameters
                .Add(New SqlParameter("@Transferring", isTransferring))
                .Add(New SqlParameter("@ACCSensorResponseID", senresp.ID))
                .Add(New SqlParameter("@LocalID", senresp.LocalID))
                .Add(New SqlParameter("@ControllerID", senresp.ControllerID))
                .Add(New SqlParameter("@SensorInput", senresp.SensorInput))
                ' The object's ProgramID is sent under the parameter name @ProgramNumber.
                ' Likewise, ControllerResponse is sent as @ControllerResponseMode.
                .Add(New SqlParameter("@ProgramNumber", senresp.ProgramID))
                .Add(New SqlParameter("@SiteResponse", senresp.SiteResponse))
                .Add(New SqlParameter("@ControllerResponseMode", senresp.ControllerResponse))
                .Add(New SqlParameter("@ProgramResponse", senresp.ProgramResponse))
                .Add(New SqlParameter("@SendSensorOperation", senresp.SendSensorOperation))

                .Add(RetParam)
            End With
            oCommand.CommandText = "spInsert_ACCSensorResponse"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.CommandTimeout = IMMSCommandTimeout
            oCommand.ExecuteNonQuery()
            If Not isTransferring Then senresp.ID = CInt(RetParam.Value)
            senresp.DataStatus = SharedLib.DataStatus_e.Loaded
            oCommand.Dispose()
            Return True
        Catch err As Exception
            [Error].HandleException(err, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one ACC station log item through spInsert_StationLogItems. The conn argument is not
    ''' used. The method opens its own connection from
    ''' ApplicationFeaturesManager.CurrentConnectionString, and Using disposes both that connection
    ''' and the command on every path.
    ''' </summary>
    Public Shared Function AddStationLogItem(ByVal conn As SqlConnection,
                                         ByRef alm As ACCStationLogItem)
        ' The handler is named "AddStationLogItems", in the plural, which differs from the method
        ' name.
        Dim [Error] As New L337Toolkit.UnexpectedExceptionHandler("AddStationLogItems")
        Try
            Using oConn As New SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                Try
                    ' A failure to open ends the method at once. No command is built, and the
                    ' handler is not called.
                    If oConn.State = ConnectionState.Closed Then oConn.Open()
                Catch ex As Exception
                    Exit Function
                End Try
                Using oCommand As New SqlClient.SqlCommand
                    oCommand.Connection = oConn
                    oCommand.CommandType = CommandType.StoredProcedure
                    Dim RetParam As New SqlClient.SqlParameter("@NewID", SqlDbType.Int)
                    RetParam.Direction = ParameterDirection.Output
                    With alm
                        Dim pid As Integer
                        If .ProgramIndex > 0 Then
                            pid = .Controller.ProgramsList(.ProgramIndex).ProgramID
                        Else
                            pid = -1
                        End If
                        ' SSGNumber counts from 1, but the procedure receives a 0-based index,
                        ' with -1 standing for none. Example: SSGNumber 3 sends 2, and SSGNumber 0
                        ' or below sends -1.
                        Dim ssgIndex As Integer = -1
                        If (.SSGNumber >= 1) Then
                            ssgIndex = .SSGNumber - 1
                        End If
                        With oCommand.Parameters
                            .Add(New SqlClient.SqlParameter("@ControllerID", alm.ControllerID))
                            ' Address is sent as @StationIndex, EventDate_ACC as @StartTime, and
                            ' AddressType as @DeviceType.
                            .Add(New SqlClient.SqlParameter("@StationIndex", alm.Address))
                            .Add(New SqlClient.SqlParameter("@StartTime", alm.EventDate_ACC))
                            .Add(New SqlClient.SqlParameter("@Duration", alm.Duration))

                            .Add(New SqlClient.SqlParameter("@Description", alm.Description_ACC))
                            .Add(New SqlClient.SqlParameter("@Mode", alm.Mode_ACC))
                            .Add(New SqlClient.SqlParameter("@ProgramIndex", alm.ProgramIndex))
                            .Add(New SqlClient.SqlParameter("@DeviceType", alm.AddressType))
                            .Add(New SqlClient.SqlParameter("@FacepackFirmwareVersion", alm.FacepackFirmwareVersion))
                            .Add(New SqlClient.SqlParameter("@FacepackEngineeringVersion", alm.FacepackEngineeringVersion))

                            .Add(New SqlClient.SqlParameter("@SSGIndex", ssgIndex))

                            .Add(RetParam)
                        End With
                        oCommand.CommandText = "spInsert_StationLogItems"
                        oCommand.CommandType = CommandType.StoredProcedure
                        oCommand.CommandTimeout = IMMSCommandTimeout
                        oCommand.ExecuteNonQuery()
                        ' There is no transfer mode here, so AlarmID is always replaced. Processed
                        ' is set to True only after a successful execute.
                        alm.AlarmID = CInt(RetParam.Value)
                        alm.DataStatus = SharedLib.DataStatus_e.Loaded
                        alm.Processed = True
                    End With
                End Using
            End Using
            ' This Return is reached only after both Using blocks have ended.
            Return True
        Catch Err As Exception
            [Error].HandleException(Err, True)
        End Try
    End Function

    ''' <summary>
    ''' Writes one alarm through spInsert_Alarm using a single parameter list. AlarmACC instances
    ''' fill that list from their own ACC fields. Any other Alarm fills the ACC-only slots with
    ''' fixed values: -1, 0, LogType.eTwoWire and AddressType.NotApplicable.
    ''' </summary>
    Public Shared Function AddAlarm(ByVal conn As SqlConnection,
                                    ByRef alm As Alarm,
                                    Optional ByVal isTransferring As Boolean = False)
        Dim [Error] As New L337Toolkit.UnexpectedExceptionHandler("AddAlarm")

        Dim oCommand As New SqlCommand
        Try
            If conn.State = ConnectionState.Closed Then conn.Open()
            oCommand.Connection = conn
            oCommand.CommandType = CommandType.StoredProcedure
            Dim RetParam As New SqlParameter("@NewID", SqlDbType.Int)
            RetParam.Direction = ParameterDirection.Output
            If TypeOf alm Is AlarmACC Then
                Dim accAlm As AlarmACC = CType(alm, AlarmACC)
                Dim pid As Integer
                ' A ProgramIndex above zero is resolved to that program's ProgramID in the
                ' controller's ProgramsList. Zero or below sends -1. Example: ProgramIndex 2 sends
                ' ProgramsList(2).ProgramID as @ACCProgramID.
                If accAlm.ProgramIndex > 0 Then
                    pid = accAlm.Controller.ProgramsList(accAlm.ProgramIndex).ProgramID
                Else
                    pid = -1
                End If

                With oCommand.Parameters
                    .Add(New SqlParameter("@Transferring", isTransferring))
                    .Add(New SqlParameter("@AlarmID", accAlm.AlarmID))
                    .Add(New SqlParameter("@LocalID", accAlm.LocalID))
                    .Add(New SqlParameter("@ControllerID", accAlm.ControllerID))
                    .Add(New SqlParameter("@Type", accAlm.AlarmType))
                    ' Only description codes 42 and 43 take @Date from AlarmDate. Every other code
                    ' uses EventDate_ACC, which is also always the value sent as @StartTime.
                    If accAlm.Description_ACC = 43 Or accAlm.Description_ACC = 42 Then
                        .Add(New SqlParameter("@Date", accAlm.AlarmDate))
                    Else
                        .Add(New SqlParameter("@Date", accAlm.EventDate_ACC))
                    End If
                    .Add(New SqlParameter("@StartTime", accAlm.EventDate_ACC))
                    .Add(New SqlParameter("@Duration", accAlm.Duration))

                    .Add(New SqlParameter("@CompleteFlag", accAlm.CompleteFlag))
                    .Add(New SqlParameter("@NotReadFlag", accAlm.NotReadFlag))
                    .Add(New SqlParameter("@LocationID", accAlm.SiteID))
                    .Add(New SqlParameter("@ACCProgramID", pid))
                    .Add(New SqlParameter("@ACCDescriptionCode", accAlm.Description_ACC))
                    .Add(New SqlParameter("@ACCReasonCode", accAlm.Reason_ACC))
                    .Add(New SqlParameter("@ACCModeCode", accAlm.Mode_ACC))
                    .Add(New SqlParameter("@LogType", accAlm.LogType))
                    .Add(New SqlParameter("@Address", accAlm.Address))
                    .Add(New SqlParameter("@AddressType", accAlm.AddressType))
                    .Add(New SqlParameter("@ProgramIndex", accAlm.ProgramIndex))
                    .Add(New SqlParameter("@FacepackFirmwareVersion", accAlm.FacepackFirmwareVersion))
                    .Add(New SqlParameter("@FacepackEngineeringVersion", accAlm.FacepackEngineeringVersion))
                    ' The SSG number is sent as held, unlike AddStationLogItem, which converts it
                    ' to a 0-based index.
                    .Add(New SqlParameter("@SSGNumber", accAlm.SSGNumber))
                    .Add(RetParam)
                End With
            Else
                With oCommand.Parameters
                    .Add(New SqlParameter("@Transferring", isTransferring))
                    .Add(New SqlParameter("@AlarmID", alm.AlarmID))
                    .Add(New SqlParameter("@LocalID", alm.LocalID))
                    .Add(New SqlParameter("@ControllerID", alm.ControllerID))
                    .Add(New SqlParameter("@Type", alm.AlarmType))
                    .Add(New SqlParameter("@Date", alm.AlarmDate))
                    ' Date.MinValue is treated as no start time, so AlarmDate is sent instead.
                    ' MinValue also lies below the SQL Server datetime range.
                    If alm.StartTime.Equals(Date.MinValue) Then
                        .Add(New SqlParameter("@StartTime", alm.AlarmDate))
                    Else
                        .Add(New SqlParameter("@StartTime", alm.StartTime))
                    End If
                    .Add(New SqlParameter("@Duration", alm.Duration))
                    .Add(New SqlParameter("@CompleteFlag", alm.CompleteFlag))
                    .Add(New SqlParameter("@NotReadFlag", alm.NotReadFlag))
                    .Add(New SqlParameter("@LocationID", alm.SiteID))
                    .Add(New SqlParameter("@ACCProgramID", -1))
                    .Add(New SqlParameter("@ACCDescriptionCode", -1))
                    .Add(New SqlParameter("@ACCReasonCode", -1))
                    .Add(New SqlParameter("@ACCModeCode", -1))
                    .Add(New SqlParameter("@LogType", LogType.eTwoWire))
                    .Add(New SqlParameter("@Address", -1))
                    .Add(New SqlParameter("@AddressType", AddressType.NotApplicable))
                    .Add(New SqlParameter("@ProgramIndex", -1))
                    .Add(New SqlParameter("@FacepackFirmwareVersion", 0))
                    .Add(New SqlParameter("@FacepackEngineeringVersion", 0))
                    .Add(New SqlParameter("@SSGNumber", -1))
                    .Add(RetParam)
                End With
            End If

            oCommand.CommandText = "spInsert_Alarm"
            oCommand.CommandType = CommandType.StoredProcedure
            oCommand.CommandTimeout = IMMSCommandTimeout
            oCommand.ExecuteNonQuery()
            ' When transferring, the alarm keeps its existing AlarmID. Otherwise the new ID
            ' replaces it.
            If Not isTransferring Then alm.AlarmID = CInt(RetParam.Value)
            alm.DataStatus = SharedLib.DataStatus_e.Loaded

            oCommand.Dispose()
            Return True
        Catch err As Exception
            [Error].HandleException(err, True)
            Return False
        End Try
    End Function
#End Region
#End Region

#Region "IMPULSE"

    ''' <summary>
    ''' Inserts one communication report header, then its listener items, failure items and simple
    ''' summaries, in that order. The connection is never opened here, so the caller must pass one
    ''' that is already open.
    ''' </summary>
    Public Shared Function AddCommReports(conn As SqlClient.SqlConnection, ByRef commRPT As CommTransmissionReport) As Boolean
        Dim [Error] As New L337Toolkit.UnexpectedExceptionHandler("AddCommReports")
        Dim RetParam As SqlClient.SqlParameter
        Dim Description As String
        Try
            ' The inner Catch returns False without calling the handler. Failures in the header
            ' insert or the three follow-up calls are therefore not reported through it.
            Try
                Using oCommand As New SqlClient.SqlCommand
                    oCommand.Connection = conn
                    RetParam = New SqlClient.SqlParameter("@NewID", SqlDbType.Int)
                    RetParam.Direction = ParameterDirection.Output
                    ' When a SimpleSummary exists, its MainCommand is stored as the description.
                    ' Otherwise the report's own Description is stored.
                    If Not commRPT.SimpleSummary Is Nothing Then
                        Description = commRPT.SimpleSummary.MainCommand
                    Else
                        Description = commRPT.Description
                    End If

                    With oCommand.Parameters
                        .Add(New SqlClient.SqlParameter("@ReportDate", commRPT.ReportDate))
                        .Add(New SqlClient.SqlParameter("@ReportTime", commRPT.ReportTime))
                        .Add(New SqlClient.SqlParameter("@Description", Description))
                        .Add(New SqlClient.SqlParameter("@TransmissionType", commRPT.TransmissionType))

                        .Add(RetParam)
                    End With
                    oCommand.CommandText = "spInsert_CommReports"
                    oCommand.CommandType = CommandType.StoredProcedure
                    oCommand.CommandTimeout = IMMSCommandTimeout
                    oCommand.ExecuteNonQuery()
                    ' The ID is set before the three follow-up calls, which receive this same
                    ' report object.
                    commRPT.ID = CInt(RetParam.Value)
                End Using
                ' The results of these three calls are not checked. True is returned once all of
                ' them return without throwing.
                AddCommListenerItems(conn, commRPT)
                AddCommFailureItems(conn, commRPT)
                AddCommSimpleSummaries(conn, commRPT)
                Return True
            Catch ex As Exception
                Return False
            End Try
        Catch err As Exception
            [Error].HandleException(err, True)
            Return False
        End Try
    End Function

#End Region

End Class

End Namespace
