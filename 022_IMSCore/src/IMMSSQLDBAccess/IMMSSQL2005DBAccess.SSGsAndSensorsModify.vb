' Writes edited irrigation objects back to SQL Server: start times, alarms, station groups and
' their members, sensors, sensor responses, custom manuals and their events, notes, off dates and
' flow meters. Each Modify method opens the given connection if it is closed, fills a SqlCommand
' with named parameters taken from the object and runs one update stored procedure. Once that call
' returns without error, the method sets the object's DataStatus to Unmodified. The connection is
' never closed here, so the caller owns its lifetime. ModifySSGETParams executes nothing itself;
' ModifySSG calls it to add further parameters to its own command before running it.
Imports System.Data.SqlClient
Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports DraraRen
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports System.Security.Cryptography

Namespace IMMSSQLDBAccess
Partial Public Class IMMSSQL2005DBAccess
#Region "Modify Data Functions"
    ''' <summary>
    ''' Saves one program start time through spUpdate_StartTime, keyed by its database ID, local ID
    ''' and the ID of its parent program. It returns True on success and False once the exception
    ''' handler has dealt with a failure.
    ''' </summary>
    Public Shared Function ModifyStartTime(ByVal idb As IDbConnection, ByRef st As StartTime)
        Dim expUEH As New UnexpectedExceptionHandler("ModifyStartTime")
        Try
            ' Only a Closed connection is opened. Any other state is passed through unchanged, and
            ' the connection stays open after the method returns.
            If idb.State = ConnectionState.Closed Then idb.Open()
            Using cmd As New SqlClient.SqlCommand
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With cmd
                    .Connection = idb
                    .Parameters.Add(New SqlParameter("@StartTimeID", st.ID))
                    .Parameters.Add(New SqlParameter("@LocalID", st.LocalID))
                    .Parameters.Add(New SqlParameter("@ProgramID", st.ParentProgram.ProgramID))
                    Dim strTime As String
                    ' A start time that does not parse as a date is stored as the literal text
                    ' "OFF", so the column holds either a time string or that marker.
                    If IsDate(st.StartTime) Then
                        ' "H:mm" gives a 24-hour hour with no leading zero, so 7:30 AM becomes
                        ' "7:30" and 6:05 PM becomes "18:05". Seconds and the date part are
                        ' dropped.
                        strTime = Format(CDate(st.StartTime), "H:mm")
                        .Parameters.Add(New SqlParameter("@StartTime", strTime))
                    Else
                        .Parameters.Add(New SqlParameter("@StartTime", "OFF"))
                    End If
                    ' The modified flag is always sent as True, whatever the object's current
                    ' DataStatus is.
                    .Parameters.Add(New SqlParameter("@ModifiedFlag", True))
                    .CommandText = "spUpdate_StartTime"
                    .CommandType = CommandType.StoredProcedure
                End With
                cmd.ExecuteNonQuery()
                ' The status is reset only after ExecuteNonQuery has returned. A failed update
                ' jumps to the Catch block first, so the object keeps its previous status.
                st.DataStatus = DataStatus_e.Unmodified
            End Using
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Updates only an alarm's completion and not-read flags, keyed by AlarmID, through
    ''' spUpdate_Alarm. It returns True on success and False after a handled failure.
    ''' </summary>
    Public Shared Function ModifyAlarm(ByVal idb As IDbConnection, ByRef alm As Alarm)
        Dim expUEH As New UnexpectedExceptionHandler("ModifyAlarm")
        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            Using cmd As New SqlClient.SqlCommand
                cmd.Connection = idb
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With cmd
                    .Connection = idb
                    ' Both branches send the same three parameters. Reading them through the
                    ' AlarmACC-typed variable makes the member lookup use AlarmACC's declarations.
                    ' The values differ from the base branch only if AlarmACC hides those members.
                    If TypeOf alm Is AlarmACC Then
                        Dim accalm As AlarmACC = alm
                        .Parameters.Add(New SqlParameter("@AlarmID", accalm.AlarmID))
                        .Parameters.Add(New SqlParameter("@CompleteFlag", accalm.CompleteFlag))
                        .Parameters.Add(New SqlParameter("@NotReadFlag", accalm.NotReadFlag))
                    Else
                        .Parameters.Add(New SqlParameter("@AlarmID", alm.AlarmID))
                        .Parameters.Add(New SqlParameter("@CompleteFlag", alm.CompleteFlag))
                        .Parameters.Add(New SqlParameter("@NotReadFlag", alm.NotReadFlag))
                    End If
                    .CommandText = "spUpdate_Alarm"
                    .CommandType = CommandType.StoredProcedure
                End With
                cmd.ExecuteNonQuery()
                alm.DataStatus = DataStatus_e.Unmodified
            End Using
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Saves a station group's settings through spUpdate_SSG. Its ET-related parameters come from
    ''' ModifySSGETParams, and all parameters go on the same command before it runs.
    ''' </summary>
    Public Shared Function ModifySSG(ByVal idb As IDbConnection, ByRef ssg As SSG)
        Dim expUEH As New UnexpectedExceptionHandler("ModifySSG")

        'walk ssg name back so that modify will not remove safe name
        'use when modify by name value grid from acclink memeber search 
        If ssg.Name.EndsWith("(" & ssg.SafeName & ")") Then
            Dim idx As Integer = ssg.Name.LastIndexOf("(" & ssg.SafeName & ")")
            ' When the whole name is just the suffix, such as "(Front)", idx is 0 and the name is
            ' left as it is rather than cleared to an empty string.
            If idx <> 0 Then
                ssg.Name = ssg.Name.Remove(idx)
            End If
        End If

        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            Using cmd As New SqlClient.SqlCommand
                cmd.Connection = idb
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With cmd
                    .Parameters.Add(New SqlParameter("@SSGID", ssg.SSGID))
                    .Parameters.Add(New SqlParameter("@LocalID", ssg.LocalID))
                    .Parameters.Add(New SqlParameter("@ControllerID", ssg.ControllerID))
                    .Parameters.Add(New SqlParameter("@FLOW", ssg.WaterFlow))
                    .Parameters.Add(New SqlParameter("@SSGName", ssg.Name))
                    .Parameters.Add(New SqlParameter("@SafeName", ssg.SafeName))
                    ' The WaterFlowSetting property feeds the @WaterFlowUnits parameter, so the
                    ' property name and the parameter name do not line up one to one.
                    .Parameters.Add(New SqlParameter("@WaterFlowUnits", ssg.WaterFlowSetting))
                    .Parameters.Add(New SqlParameter("@CycleTime", ssg.CycleTime))
                    .Parameters.Add(New SqlParameter("@SoakTime", ssg.SoakTime))
                    .Parameters.Add(New SqlParameter("@DecPF", ssg.DecoderPowerFactor))
                    .Parameters.Add(New SqlParameter("@Delay", ssg.FlowAlarmDelay))
                    .Parameters.Add(New SqlParameter("@Limit", ssg.FlowLimitPercentage))
                    .Parameters.Add(New SqlParameter("@MV2", ssg.MasterValve2))
                    .Parameters.Add(New SqlParameter("@MasterValve", ssg.MasterValve))
                    ' This adds twelve more parameters to cmd while it is being built. The
                    ' procedure binds parameters by name, so the order in which they are added
                    ' does not matter.
                    ModifySSGETParams(cmd, ssg)
                    .Parameters.Add(New SqlParameter("@SendSSGParameters", ssg.SendSSGParameters))
                    .CommandText = "spUpdate_SSG"
                    .CommandType = CommandType.StoredProcedure
                End With
                cmd.ExecuteNonQuery()
                ' The group is marked Unmodified only after the stored procedure call returns
                ' without an exception.
                ssg.DataStatus = DataStatus_e.Unmodified
            End Using
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Appends the group's plant, site and ET adjustment values to a command that the caller has
    ''' already created. It neither opens a connection nor executes anything, so its only effect is
    ''' on cmd.Parameters.
    ''' </summary>
    Public Shared Function ModifySSGETParams(ByVal cmd As SqlCommand, ByRef sg As SSG)
        Dim expUEH As New UnexpectedExceptionHandler("ModifySSGETParams")
        Try
            With cmd
                ' sg.Plant is dereferenced to read PlantID. A group with no plant assigned
                ' therefore raises an exception here, which goes to this method's handler.
                .Parameters.Add(New SqlParameter("@PlantID", sg.Plant.PlantID))
                .Parameters.Add(New SqlParameter("@Maturity", sg.Maturity))
                .Parameters.Add(New SqlParameter("@Slope", sg.Slope))
                .Parameters.Add(New SqlParameter("@SunExposure", sg.Sun))
                .Parameters.Add(New SqlParameter("@SoilType", sg.Soil))
                .Parameters.Add(New SqlParameter("@SprinklerType", sg.SprinklerType))
                .Parameters.Add(New SqlParameter("@Precip", sg.PrecipRate))
                .Parameters.Add(New SqlParameter("@Deficit", sg.Deficit))
                .Parameters.Add(New SqlParameter("@ProgramIndex", sg.ProgramIndex))
                .Parameters.Add(New SqlParameter("@Pct", sg.PctETAdjustment))
                .Parameters.Add(New SqlParameter("@Efficiency", sg.Efficiency))
                ' The CycleSoadMode property is read as it is named and sent as @CycleSoakMode.
                .Parameters.Add(New SqlParameter("@CycleSoakMode", sg.CycleSoadMode))
            End With
        Catch exp As Exception
            expUEH.HandleException(exp, True)
        End Try
    End Function
    ''' <summary>
    ''' Saves one station's membership in a group through spUpdate_SSGMember. The membership row ID
    ''' and station ID come from the station, while the group ID and controller ID come from the
    ''' group.
    ''' </summary>
    Public Shared Function ModifySSGMember(ByVal idb As IDbConnection, ByRef sg As SSG, ByRef sta As StationACC)
        Dim expUEH As New UnexpectedExceptionHandler("ModifySSGMember")
        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            Using cmd As New SqlClient.SqlCommand
                cmd.Connection = idb
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With cmd
                    .Parameters.Add(New SqlParameter("@SSGMemberID", sta.SSGMemberID))
                    .Parameters.Add(New SqlParameter("@SSGID", sg.SSGID))
                    .Parameters.Add(New SqlParameter("@StationID", sta.StationID))
                    .Parameters.Add(New SqlParameter("@ControllerID", sg.ControllerID))
                    .CommandText = "spUpdate_SSGMember"
                    .CommandType = CommandType.StoredProcedure
                End With
                cmd.ExecuteNonQuery()
                ' Only the group's DataStatus is reset. The station object is not marked in any
                ' way.
                sg.DataStatus = DataStatus_e.Unmodified
            End Using
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Saves an ACC sensor's settings through spUpdate_ACCSensor. The controller ID is taken from
    ''' the sensor's Controller object, and SensorNumber is sent as the local ID.
    ''' </summary>
    Public Shared Function ModifyACCSensor(ByVal idb As IDbConnection, ByRef accsen As SensorACC)
        Dim expUEH As New UnexpectedExceptionHandler("ModifyACCSensor")
        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            Using cmd As New SqlClient.SqlCommand
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With cmd
                    .Connection = idb
                    .Parameters.Add(New SqlParameter("@SensorID", accsen.SensorID))
                    .Parameters.Add(New SqlParameter("@ControllerID", accsen.Controller.ControllerID))
                    .Parameters.Add(New SqlParameter("@LocalID", accsen.SensorNumber))
                    .Parameters.Add(New SqlParameter("@SensorType", accsen.SensorType))
                    .Parameters.Add(New SqlParameter("@SensorResponse", accsen.SensorResponse))
                    .Parameters.Add(New SqlParameter("@SensorTriggerDelay", accsen.SensorTriggerDelay))
                    .Parameters.Add(New SqlParameter("@SensorShutdownTime", accsen.SensorShutdownTime))
                    ' A missing name is sent as an empty string. In ADO.NET, a parameter whose
                    ' value is Nothing is not passed to the procedure at all.
                    If accsen.SensorName Is Nothing Then
                        .Parameters.Add(New SqlParameter("@SensorName", ""))
                    Else
                        .Parameters.Add(New SqlParameter("@SensorName", accsen.SensorName))
                    End If
                    .Parameters.Add(New SqlParameter("@SensorLocation", accsen.SensorLocation))
                    .Parameters.Add(New SqlParameter("@Address", accsen.Address))
                    .Parameters.Add(New SqlParameter("@DomId", accsen.DOM_ID))
                    ' PortNotSet is tested first, so it wins even when IsPortA is also True.
                    ' Otherwise IsPortA chooses port A, and anything else is sent as port B.
                    If accsen.PortNotSet Then
                        .Parameters.Add(New SqlParameter("@Port", SensorPort_e.NotSet))
                    ElseIf accsen.IsPortA = True Then
                        .Parameters.Add(New SqlParameter("@Port", SensorPort_e.A))
                    Else
                        .Parameters.Add(New SqlParameter("@Port", SensorPort_e.B))
                    End If
                    .Parameters.Add(New SqlParameter("@SendSensor", accsen.SendSensor))
                    .CommandText = "spUpdate_ACCSensor"
                    .CommandType = CommandType.StoredProcedure
                End With
                cmd.ExecuteNonQuery()
                accsen.DataStatus = DataStatus_e.Unmodified
            End Using
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
            Return False
        End Try
    End Function
    Public Shared Function ModifyACCSensorResponse(ByVal idb As IDbConnection, ByRef senresp As ACCSensorResponse)
        Dim expUEH As New UnexpectedExceptionHandler("ModifyACCSensorResponse")
        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            Using cmd As New SqlClient.SqlCommand
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With cmd
                    .Connection = idb
                    .Parameters.Add(New SqlParameter("@ACCSensorResponseID", senresp.ID))
                    .Parameters.Add(New SqlParameter("@LocalID", senresp.LocalID))
                    .Parameters.Add(New SqlParameter("@ControllerID", senresp.ControllerID))
                    .Parameters.Add(New SqlParameter("@SensorInput", senresp.SensorInput))
                    .Parameters.Add(New SqlParameter("@ProgramNumber", senresp.ProgramID))
                    .Parameters.Add(New SqlParameter("@SiteResponse", senresp.SiteResponse))
                    .Parameters.Add(New SqlParameter("@ControllerResponseMode", senresp.ControllerResponse))
                    .Parameters.Add(New SqlParameter("@ProgramResponse", senresp.ProgramResponse))
                    .Parameters.Add(New SqlParameter("@SendSensorOperation", senresp.SendSensorOperation))
                    .CommandText = "spUpdate_ACCSensorResponse"
                    .CommandType = CommandType.StoredProcedure
                End With
                cmd.ExecuteNonQuery()
                senresp.DataStatus = DataStatus_e.Unmodified
            End Using
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Saves a custom manual's name, safe name, controller and cycle-and-soak choice through
    ''' spUpdate_CustomManual, keyed by its ID and local ID.
    ''' </summary>
    Public Shared Function ModifyCustomManual(ByVal idb As IDbConnection, ByRef cm As CustomManual)
        Dim expUEH As New UnexpectedExceptionHandler("ModifyCustomManual")
        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            Using cmd As New SqlClient.SqlCommand
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With cmd
                    .Connection = idb
                    .Parameters.Add(New SqlParameter("@CustomManualID", cm.ID))
                    .Parameters.Add(New SqlParameter("@LocalID", cm.LocalID))
                    .Parameters.Add(New SqlParameter("@Name", cm.Name))
                    .Parameters.Add(New SqlParameter("@SafeName", cm.SafeName))
                    .Parameters.Add(New SqlParameter("@ControllerID", cm.Controller.ControllerID))
                    .Parameters.Add(New SqlParameter("@UseStationCycleAndSoak", cm.UseStationCycleAndSoak))
                    .CommandText = "spUpdate_CustomManual"
                    .CommandType = CommandType.StoredProcedure
                End With
                cmd.ExecuteNonQuery()
                ' The manual is marked Unmodified only after the update returns. True is returned
                ' only on that path.
                cm.DataStatus = DataStatus_e.Unmodified
            End Using
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
        End Try
    End Function
    ''' <summary>
    ''' Saves one custom manual event (its station, group and runtime) through
    ''' spUpdate_CustomManualEvent, keyed by its event ID.
    ''' </summary>
    Public Shared Function ModifyCustomManualEvent(ByVal idb As IDbConnection, ByRef cme As CustomManualEvent)
        Dim expUEH As New UnexpectedExceptionHandler("ModifyCustomManualEvent")
        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            Using cmd As New SqlClient.SqlCommand
                cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With cmd
                    .Connection = idb
                    .Parameters.Add(New SqlParameter("@EventID", cme.EventID))
                    .Parameters.Add(New SqlParameter("@LocalID", cme.LocalID))
                    .Parameters.Add(New SqlParameter("@CustomManualID", cme.CustomManualID))
                    ' When the event has no station device, both @StationID and @SSGID are sent as
                    ' 0 instead of being left out.
                    If (cme.StationDevice IsNot Nothing) Then
                        .Parameters.Add(New SqlParameter("@StationID", cme.StationDevice.StationID))
                        .Parameters.Add(New SqlParameter("@SSGID", cme.StationDevice.SSGID))
                    Else
                        .Parameters.Add(New SqlParameter("@StationID", 0))
                        .Parameters.Add(New SqlParameter("@SSGID", 0))
                    End If
                    .Parameters.Add(New SqlParameter("@Runtime", cme.Runtime))
                    .CommandText = "spUpdate_CustomManualEvent"
                    .CommandType = CommandType.StoredProcedure
                End With
                cmd.ExecuteNonQuery()
                cme.DataStatus = DataStatus_e.Unmodified
            End Using
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
        End Try
    End Function

    ''' <summary>
    ''' Saves a note's date, message and recurrence through spUpdate_Note, keyed by NoteID.
    ''' </summary>
    Public Shared Function ModifyNote(ByVal idb As IDbConnection, ByRef nt As Note)
        ' The command is created outside the Try and disposed in the Finally block.
        Dim cmd As New SqlClient.SqlCommand
        Dim expUEH As New UnexpectedExceptionHandler("ModifyNote")
        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
            With cmd
                .Connection = idb
                .Parameters.Add(New SqlParameter("@NoteID", nt.NoteID))
                .Parameters.Add(New SqlParameter("@Date", nt.NoteDate))
                .Parameters.Add(New SqlParameter("@Message", nt.NoteMessage))
                .Parameters.Add(New SqlParameter("@Recurrence", nt.Recurrence))
                .CommandText = "spUpdate_Note"
                .CommandType = CommandType.StoredProcedure
            End With
            cmd.ExecuteNonQuery()
            nt.DataStatus = DataStatus_e.Unmodified
            ' Returning from inside the Try still runs the Finally block, so the command is
            ' disposed on both the success path and the failure path.
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Saves an off date for a device, identified by device ID and device type, through
    ''' spUpdate_OffDate. Like ModifyNote, it disposes the command in Finally.
    ''' </summary>
    Public Shared Function ModifyOffDate(ByVal idb As IDbConnection, ByRef offdat As OffDate)
        Dim cmd As New SqlClient.SqlCommand
        Dim expUEH As New UnexpectedExceptionHandler("ModifyOffDate")
        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
            With cmd
                .Connection = idb
                .Parameters.Add(New SqlParameter("@OffDateID", offdat.OffDateID))
                .Parameters.Add(New SqlParameter("@DeviceID", offdat.DeviceID))
                .Parameters.Add(New SqlParameter("@DeviceType", offdat.DeviceType))
                .Parameters.Add(New SqlParameter("@Date", offdat.OffDateDate))
                .Parameters.Add(New SqlParameter("@Note", offdat.Note))
                ' The parameter name must match the name declared by spUpdate_OffDate character
                ' for character, because SqlClient binds stored procedure parameters by name.
                .Parameters.Add(New SqlParameter("@Recurrrence", offdat.Recurrence))
                .CommandText = "spUpdate_OffDate"
                .CommandType = CommandType.StoredProcedure
            End With
            cmd.ExecuteNonQuery()
            offdat.DataStatus = DataStatus_e.Unmodified
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
        Finally
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Saves a flow meter's settings through spUpdate_FlowMeter. This includes its type, pipe size,
    ''' delay, address, offset, K factor and port.
    ''' </summary>
    Public Shared Function ModifyACCFlowSensor(ByVal idb As IDbConnection, ByRef fm As FlowMeter)
        Dim cmd As New SqlClient.SqlCommand
        Dim expUEH As New UnexpectedExceptionHandler("ModifyACCFlowSensor")
        Try
            If idb.State = ConnectionState.Closed Then idb.Open()
            cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
            With cmd
                .Connection = idb
                .Parameters.Add(New SqlParameter("@ID", fm.ID))
                ' The local ID is always sent as 1, no matter what the flow meter object holds.
                .Parameters.Add(New SqlParameter("@LocalID", 1))
                .Parameters.Add(New SqlParameter("@FlowMeterName", fm.FlowMeterName))
                .Parameters.Add(New SqlParameter("@ControllerID", fm.Controller.ControllerID))
                .Parameters.Add(New SqlParameter("@FlowMeterType", fm.FlowMeterType))
                .Parameters.Add(New SqlParameter("@PipeSize", fm.PipeSize))
                .Parameters.Add(New SqlParameter("@Delay", fm.Delay))
                .Parameters.Add(New SqlParameter("@Address", fm.Address))
                .Parameters.Add(New SqlParameter("@DomId", fm.DomID))
                .Parameters.Add(New SqlParameter("@SensorLocation", fm.SensorLocation))
                .Parameters.Add(New SqlParameter("@Offset", fm.Offset))
                .Parameters.Add(New SqlParameter("@KFactor", fm.KFactor))
                ' The port is chosen with the same order as in ModifyACCSensor: NotSet first, then
                ' A when IsPortA is True, and B for anything else. Here the result is held in a
                ' local variable before the parameter is added.
                Dim sp As SensorPort_e
                If (fm.PortNotSet) Then
                    sp = SensorPort_e.NotSet
                ElseIf (fm.IsPortA = True) Then
                    sp = SensorPort_e.A
                Else
                    sp = SensorPort_e.B
                End If
                .Parameters.Add(New SqlParameter("@Port", sp))
                .Parameters.Add(New SqlParameter("@SendFlowSensor", fm.SendFlowSensor))

                .CommandText = "spUpdate_FlowMeter"
                .CommandType = CommandType.StoredProcedure
            End With
            cmd.ExecuteNonQuery()
            ' The flow meter is marked Unmodified only when ExecuteNonQuery completes. After that,
            ' the Finally block disposes the command.
            fm.DataStatus = DataStatus_e.Unmodified
            Return True
        Catch exp As Exception
            expUEH.HandleException(exp, True)
        Finally
            cmd.Dispose()
        End Try
    End Function

#End Region

End Class
End Namespace
