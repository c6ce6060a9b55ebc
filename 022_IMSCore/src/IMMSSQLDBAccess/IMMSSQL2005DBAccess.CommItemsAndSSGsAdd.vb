Imports System.Data.SqlClient
Imports IMSCore.CoreFramework

Imports ControllerEmulation.SharedLib
Imports DraraRen.GlobalUtility
Imports L337Toolkit
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.mdlDeclarations

Namespace IMMSSQLDBAccess
Partial Public Class IMMSSQL2005DBAccess
    ''' <summary>
    ''' Inserts one row per listener item of the report through spInsert_CommListenerItems. It
    ''' returns False after the first failing item.
    ''' </summary>
    Public Shared Function AddCommListenerItems(ByVal conn As SqlClient.SqlConnection, ByRef commRPT As CommTransmissionReport) As Boolean
        Dim eh As New UnexpectedExceptionHandler("AddCommListenerItems")
        Dim localID As Integer = 1
        Try
            'If the connection is closed, open it
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            'Now, create a SqlCommand object for the connection, so we can perform SQL 2005 operations
            Using cmd As New SqlCommand()
                cmd.Connection = conn
                'Cycle through listener items
                For i = 0 To commRPT.ListenerItems.Count - 1
                    Dim itm As CommListenerItem = commRPT.ListenerItems(i)
                    'Reconstruct the itm.Time 
                    itm.Time = New Date(commRPT.ReportDate.Year, commRPT.ReportDate.Month, commRPT.ReportDate.Day, itm.Time.Hour, itm.Time.Minute, itm.Time.Second)
                    With cmd.Parameters
                        ' LocalID numbers the items from 1 in list order, so the third item gets
                        ' 3. It restarts at 1 on every call.
                        .Add(New SqlClient.SqlParameter("@LocalID", localID))
                        .Add(New SqlClient.SqlParameter("@CommReportID", commRPT.ID))
                        .Add(New SqlClient.SqlParameter("@CommMSGType", itm.CommMSGType))
                        .Add(New SqlClient.SqlParameter("@ItemTime", itm.Time))
                        .Add(New SqlClient.SqlParameter("@SiteID", itm.SiteID))
                        .Add(New SqlClient.SqlParameter("@ControllerID", itm.ControllerID))
                        .Add(New SqlClient.SqlParameter("@SiteName", itm.SiteName))
                        .Add(New SqlClient.SqlParameter("@ControllerName", itm.ControllerName))
                        .Add(New SqlClient.SqlParameter("@ItemText", itm.Message))
                        .Add(New SqlClient.SqlParameter("@Indentation", itm.Indent))
                    End With
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = "spInsert_CommListenerItems"
                    ' Every call shares the same command timeout setting.
                    cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    cmd.ExecuteNonQuery()

                    ' The same command is reused for every item. Clearing the parameters here
                    ' stops the next pass from adding a second set with the same names, which
                    ' would break the next call.
                    cmd.Parameters.Clear()
                    'Increment the localID
                    localID += 1
                Next
            End Using
            ' An empty list skips the loop and still returns True. Rows inserted before a failure
            ' are not undone here, because no transaction is used.
            Return True
        Catch ex As Exception
            ' Errors are reported through the handler instead of being thrown, so callers must
            ' check the returned value.
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Inserts one row per communication failure of the report through spInsert_CommFailureItems,
    ''' with the same numbering and time rules as the listener items.
    ''' </summary>
    Public Shared Function AddCommFailureItems(ByVal conn As SqlClient.SqlConnection, ByRef commRPT As CommTransmissionReport) As Boolean
        Dim eh As New UnexpectedExceptionHandler("AddCommFailureItems")
        Dim localID As Integer = 1
        Try
            'If the connection is closed, open it
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            'Now, create a SqlCommand object for the connection, so we can perform SQL 2005 operations
            Using cmd As New SqlCommand()
                cmd.Connection = conn

                'Cycle through failure items
                For i = 0 To commRPT.CommFailures.Count - 1
                    Dim itm As CommFailureItem = commRPT.CommFailures(i)
                    'Reconstruct the itm.Time 
                    itm.Time = New Date(commRPT.ReportDate.Year, commRPT.ReportDate.Month, commRPT.ReportDate.Day, itm.Time.Hour, itm.Time.Minute, itm.Time.Second)
                    With cmd.Parameters
                        .Add(New SqlClient.SqlParameter("@LocalID", localID))
                        .Add(New SqlClient.SqlParameter("@CommReportID", commRPT.ID))
                        .Add(New SqlClient.SqlParameter("@ItemTime", itm.Time))
                        .Add(New SqlClient.SqlParameter("@Command", itm.Command))
                        ' The item's Message is the value sent as @RootCommand.
                        .Add(New SqlClient.SqlParameter("@RootCommand", itm.Message))
                        .Add(New SqlClient.SqlParameter("@SiteID", itm.SiteID))
                        .Add(New SqlClient.SqlParameter("@ControllerID", itm.ControllerID))
                        .Add(New SqlClient.SqlParameter("@SiteName", itm.SiteName))
                        .Add(New SqlClient.SqlParameter("@ControllerName", itm.ControllerName))
                    End With
                    cmd.CommandText = "spInsert_CommFailureItems"
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                    cmd.ExecuteNonQuery()

                    cmd.Parameters.Clear()
                    'Increment the localID
                    localID += 1
                Next
            End Using
            Return True
        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Inserts a single summary row for the report, whether or not it has a simple summary.
    ''' </summary>
    Public Shared Function AddCommSimpleSummaries(ByVal conn As SqlClient.SqlConnection, ByRef commRPT As CommTransmissionReport) As Boolean
        Dim eh As New UnexpectedExceptionHandler("AddCommSimpleSummaries")
        Try
            'If the connection is closed, open it
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            'Now, create a SqlCommand object for the connection, so we can perform SQL 2005 operations
            Using cmd As New SqlCommand()
                cmd.Connection = conn
                With cmd.Parameters
                    Dim command As String = ""
                    Dim isAutoSync As Boolean = False
                    ' Without a simple summary, the report description is sent as the main
                    ' command, and IsAutoSync stays False.
                    If commRPT.SimpleSummary IsNot Nothing Then
                        command = commRPT.SimpleSummary.MainCommand
                        isAutoSync = commRPT.SimpleSummary.IsAutoSync
                    Else
                        ' This path only applies when SimpleSummary is Nothing.
                        command = commRPT.Description
                    End If
                    .Add(New SqlClient.SqlParameter("@CommReportID", commRPT.ID))
                    .Add(New SqlClient.SqlParameter("@IsAutoSync", isAutoSync))
                    .Add(New SqlClient.SqlParameter("@MainCommand", command))
                    ' TotalFailures is the number of failure items in the report, not a value
                    ' taken from the summary.
                    .Add(New SqlClient.SqlParameter("@TotalFailures", commRPT.CommFailures.Count))
                End With
                cmd.CommandText = "spInsert_CommSimpleSummaries"
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Inserts a custom manual program and marks it in sync. The result is True or False, depending
    ''' on whether an exception was raised and handled.
    ''' </summary>
    Public Shared Function AddCustomManual(ByVal conn As SqlClient.SqlConnection, ByRef cm As CustomManual, Optional ByVal isTransferring As Boolean = False)
        Dim eh As New UnexpectedExceptionHandler("AddCustomManual")
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim param_NewID As SqlClient.SqlParameter
        Try
            'If the connection is closed, open it
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            ' Define the Sql command to execute
            sqlCmd.Connection = conn
            ' Add Stored procedure parameters
            sqlCmd.CommandType = CommandType.StoredProcedure

            param_NewID = New SqlClient.SqlParameter( _
                   "@NewID", SqlDbType.Int)
            param_NewID.Direction = ParameterDirection.Output

            'Add all parameters required to insert a custom manual into the database
            With sqlCmd.Parameters
                .Add(New SqlClient.SqlParameter("@Transferring", isTransferring))
                .Add(New SqlClient.SqlParameter("@CustomManualID", cm.ID))
                .Add(New SqlClient.SqlParameter("@LocalID", cm.LocalID))
                .Add(New SqlClient.SqlParameter("@Name", cm.Name))
                .Add(New SqlClient.SqlParameter("@SafeName", cm.SafeName))
                .Add(New SqlClient.SqlParameter("@ControllerID", cm.Controller.ControllerID))
                .Add(New SqlClient.SqlParameter("@UseStationCycleAndSoak", cm.UseStationCycleAndSoak))
                .Add(param_NewID) 'Need to define a return parameter if we want the new ID
            End With
            sqlCmd.CommandText = "spInsert_CustomManual"
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
            sqlCmd.ExecuteNonQuery()

            ' When transferring, the caller's ID was sent in and is kept. Otherwise the database's
            ' @NewID replaces it. If @NewID comes back null, the conversion throws and the method
            ' returns False after the insert has run.
            If (Not isTransferring) Then
                'Grab the new ID
                cm.ID = CType(param_NewID.Value, Integer)
            End If

            'Set the status to be in sync
            cm.DataStatus = DataStatus_e.InSync

            sqlCmd.Dispose()
            AddCustomManual = True 'Return indicator of success
        Catch ex As Exception
            eh.HandleException(ex, True)
            AddCustomManual = False
        End Try
    End Function
    ''' <summary>
    ''' Inserts one event of a custom manual and marks it in sync.
    ''' </summary>
    Public Shared Function AddCustomManualEvent(ByVal conn As SqlClient.SqlConnection, ByRef cme As CustomManualEvent, Optional ByVal isTransferring As Boolean = False)
        Dim eh As New UnexpectedExceptionHandler("AddCustomManualEvent")
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim param_NewID As SqlClient.SqlParameter
        Try
            'If the connection is closed, open it
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            ' Define the Sql command to execute
            sqlCmd.Connection = conn
            ' Add Stored procedure parameters
            sqlCmd.CommandType = CommandType.StoredProcedure

            param_NewID = New SqlClient.SqlParameter( _
                   "@NewID", SqlDbType.Int)
            param_NewID.Direction = ParameterDirection.Output

            'Add all parameters required to insert a custom manual event into the database
            With sqlCmd.Parameters
                .Add(New SqlClient.SqlParameter("@Transferring", isTransferring))
                .Add(New SqlClient.SqlParameter("@EventID", cme.EventID))
                .Add(New SqlClient.SqlParameter("@LocalID", cme.LocalID))
                ' This uses cme.CustomManual.ID, which AddCustomManual overwrites with the
                ' database ID. The manual must therefore be saved before its events.
                .Add(New SqlClient.SqlParameter("@CustomManualID", cme.CustomManual.ID))
                ' An event with no station device is sent with StationID 0 and SSGID 0 rather than
                ' nulls.
                If cme.StationDevice IsNot Nothing Then
                    .Add(New SqlClient.SqlParameter("@StationID", cme.StationDevice.StationID))
                    .Add(New SqlClient.SqlParameter("@SSGID", cme.StationDevice.SSGID))
                Else
                    .Add(New SqlClient.SqlParameter("@StationID", 0))
                    .Add(New SqlClient.SqlParameter("@SSGID", 0))
                End If
                .Add(New SqlClient.SqlParameter("@Runtime", cme.Runtime))
                .Add(param_NewID) 'Need to define a return parameter if we want the new ID
            End With
            sqlCmd.CommandText = "spInsert_CustomManualEvent"
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
            sqlCmd.ExecuteNonQuery()

            ' When transferring, the event keeps the ID it was sent with. Otherwise the ID from
            ' @NewID is written back.
            If (Not isTransferring) Then
                'Grab the new ID
                cme.EventID = CType(param_NewID.Value, Integer)
            End If

            'Set the status to be in sync
            cme.DataStatus = DataStatus_e.InSync

            sqlCmd.Dispose()
            AddCustomManualEvent = True 'Return indicator of success
        Catch ex As Exception
            eh.HandleException(ex, True)
            AddCustomManualEvent = False
        End Try
    End Function
    ''' <summary>
    ''' Inserts a note and marks it in sync.
    ''' </summary>
    Public Shared Function AddNote(ByVal conn As SqlClient.SqlConnection, ByRef nt As IMSCore.CoreFramework.Note, Optional ByVal isTransferring As Boolean = False)
        Dim eh As New UnexpectedExceptionHandler("AddNote")
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim param_NewID As SqlClient.SqlParameter
        Try
            'If the connection is closed, open it
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            ' Define the Sql command to execute
            sqlCmd.Connection = conn
            ' Add Stored procedure parameters
            sqlCmd.CommandType = CommandType.StoredProcedure

            param_NewID = New SqlClient.SqlParameter( _
                   "@NewID", SqlDbType.Int)
            param_NewID.Direction = ParameterDirection.Output

            'Add all parameters required to insert a note into the database
            With sqlCmd.Parameters
                .Add(New SqlClient.SqlParameter("@Transferring", isTransferring))
                .Add(New SqlClient.SqlParameter("@NoteID", nt.NoteID))
                .Add(New SqlClient.SqlParameter("@Date", nt.NoteDate))
                .Add(New SqlClient.SqlParameter("@Message", nt.NoteMessage))
                .Add(New SqlClient.SqlParameter("@Recurrence", nt.Recurrence))
                .Add(param_NewID) 'Need to define a return parameter if we want the new ID
            End With
            sqlCmd.CommandText = "spInsert_Note"
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
            sqlCmd.ExecuteNonQuery()

            ' The returned @NewID replaces NoteID only when not transferring.
            If (Not isTransferring) Then
                'Grab the new ID
                nt.NoteID = CType(param_NewID.Value, Integer)
            End If

            'Set the status to be in sync
            nt.DataStatus = DataStatus_e.InSync

            sqlCmd.Dispose()
            AddNote = True 'Return indicator of success
        Catch ex As Exception
            eh.HandleException(ex, True)
            AddNote = False
        End Try
    End Function
    ''' <summary>
    ''' Inserts a station group with its flow, cycle and soak, and ET settings, and marks it in
    ''' sync.
    ''' </summary>
    Public Shared Function AddSSG(ByVal conn As SqlClient.SqlConnection, ByRef ssg As IMSCore.CoreFramework.SSG, Optional ByVal isTransferring As Boolean = False)
        Dim eh As New UnexpectedExceptionHandler("AddSSG")
        Dim param_NewID As SqlClient.SqlParameter
        Try
            'If the connection is closed, open it
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            'Now, create a SqlCommand object for the connection, so we can perform SQL 2005 operations
            Using cmd As New SqlCommand()
                cmd.Connection = conn
                cmd.CommandType = CommandType.StoredProcedure

                'Strip a trailing "(SafeName)" from the name
                If ssg.Name.EndsWith("(" & ssg.SafeName & ")") Then
                    ' The check against 0 keeps a name that is only "(SafeName)" unchanged, so
                    ' stripping can never leave an empty name. For example, "Front Lawn(FL)" with
                    ' SafeName "FL" becomes "Front Lawn".
                    Dim lastIndexOf As Integer = ssg.Name.LastIndexOf("(" & ssg.SafeName & ")")
                    If lastIndexOf <> 0 Then
                        Dim newName = ssg.Name.Remove(lastIndexOf)
                        ssg.Name = newName
                    End If

                End If

                param_NewID = New SqlClient.SqlParameter( _
                     "@NewID", SqlDbType.Int)
                param_NewID.Direction = ParameterDirection.Output

                With cmd.Parameters
                    .Add(New SqlClient.SqlParameter("@Transferring", isTransferring))
                    .Add(New SqlClient.SqlParameter("@SSGID", ssg.SSGID))
                    .Add(New SqlClient.SqlParameter("@LocalID", ssg.LocalID))
                    .Add(New SqlClient.SqlParameter("@ControllerID", ssg.ControllerID))
                    .Add(New SqlClient.SqlParameter("@FLOW", ssg.WaterFlow))
                    .Add(New SqlClient.SqlParameter("@SSGName", ssg.Name))
                    .Add(New SqlClient.SqlParameter("@SafeName", ssg.SafeName))
                    .Add(New SqlClient.SqlParameter("@WaterFlowUnits", ssg.WaterFlowSetting))
                    .Add(New SqlClient.SqlParameter("@CycleTime", ssg.CycleTime))
                    .Add(New SqlClient.SqlParameter("@SoakTime", ssg.SoakTime))
                    .Add(New SqlClient.SqlParameter("@DecPF", ssg.DecoderPowerFactor))
                    .Add(New SqlClient.SqlParameter("@Delay", ssg.FlowAlarmDelay))
                    .Add(New SqlClient.SqlParameter("@Limit", ssg.FlowLimitPercentage))
                    .Add(New SqlClient.SqlParameter("@MV2", ssg.MasterValve2))
                    .Add(New SqlClient.SqlParameter("@MasterValve", ssg.MasterValve))
                    ' The ET parameters are appended to the same command. Stored procedure
                    ' parameters bind by name, so their position among the others does not matter,
                    ' but they must be added before ExecuteNonQuery.
                    AddSSGETParams(cmd, ssg)
                    .Add(New SqlClient.SqlParameter("@SendSSGParameters", ssg.SendSSGParameters))
                    .Add(param_NewID)
                End With
                cmd.CommandText = "spInsert_SSG"
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                cmd.ExecuteNonQuery()

                ' ssg.SSGID takes the database ID here. Members saved later read it through
                ' AddSSGMember, so save the group first.
                If (Not isTransferring) Then
                    ssg.SSGID = CType(param_NewID.Value, Integer)
                End If


                'Set the status to be in sync
                ssg.DataStatus = DataStatus_e.InSync
            End Using
            AddSSG = True 'Return indicator of success
        Catch ex As Exception
            eh.HandleException(ex, True)
            AddSSG = False
        End Try
    End Function
    ''' <summary>
    ''' This adds the ET and planting parameters of a station group to a command that someone else
    ''' builds and runs. It does not execute anything or touch the connection. An error is passed on
    ''' to the caller, which then does not run the command.
    ''' </summary>
    Public Shared Function AddSSGETParams(ByVal cmd As SqlClient.SqlCommand, ByRef sg As SSG)
        Try

            'Add all parameters required to insert a ET data into the database
            With cmd
                ' A group with no plant is stored with a null PlantID, which loads as the
                ' default plant; its other ET parameters are still sent.
                If sg.Plant Is Nothing Then
                    .Parameters.Add(New SqlClient.SqlParameter("@PlantID", DBNull.Value))
                Else
                    .Parameters.Add(New SqlClient.SqlParameter("@PlantID", sg.Plant.PlantID))
                End If
                .Parameters.Add(New SqlClient.SqlParameter("@Maturity", sg.Maturity))
                .Parameters.Add(New SqlClient.SqlParameter("@Slope", sg.Slope))
                .Parameters.Add(New SqlClient.SqlParameter("@SunExposure", sg.Sun))
                .Parameters.Add(New SqlClient.SqlParameter("@SoilType", sg.Soil))
                .Parameters.Add(New SqlClient.SqlParameter("@SprinklerType", sg.SprinklerType))
                .Parameters.Add(New SqlClient.SqlParameter("@Precip", sg.PrecipRate))
                .Parameters.Add(New SqlClient.SqlParameter("@Deficit", sg.Deficit))
                .Parameters.Add(New SqlClient.SqlParameter("@ProgramIndex", sg.ProgramIndex))
                .Parameters.Add(New SqlClient.SqlParameter("@Pct", sg.PctETAdjustment))
                .Parameters.Add(New SqlClient.SqlParameter("@Efficiency", sg.Efficiency))
                .Parameters.Add(New SqlClient.SqlParameter("@CycleSoakMode", sg.CycleSoadMode))
            End With

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Inserts one station as a member of a station group.
    ''' </summary>
    Public Shared Function AddSSGMember(ByVal conn As SqlClient.SqlConnection, ByRef ssg As IMSCore.CoreFramework.SSG, ByRef sta As StationACC, Optional ByVal isTransferring As Boolean = False) As Boolean
        Dim eh As New UnexpectedExceptionHandler("AddSSGMember")
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim param_NewID As SqlClient.SqlParameter
        Try
            'If the connection is closed, open it
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            ' Define the Sql command to execute
            sqlCmd.Connection = conn
            ' Add Stored procedure parameters
            sqlCmd.CommandType = CommandType.StoredProcedure

            param_NewID = New SqlClient.SqlParameter( _
                   "@NewID", SqlDbType.Int)
            param_NewID.Direction = ParameterDirection.Output

            'Add all parameters required to insert a station group member into the database
            With sqlCmd.Parameters
                .Add(New SqlClient.SqlParameter("@Transferring", isTransferring))
                .Add(New SqlClient.SqlParameter("@SSGMemberID", sta.SSGMemberID))
                ' The member is linked through ssg.SSGID and ssg.ControllerID. Outside a transfer,
                ' the group must already have been saved so that SSGID holds the database ID.
                .Add(New SqlClient.SqlParameter("@SSGID", ssg.SSGID))
                .Add(New SqlClient.SqlParameter("@StationID", sta.StationID))
                .Add(New SqlClient.SqlParameter("@ControllerID", ssg.ControllerID))
                .Add(param_NewID) 'Need to define a return parameter if we want the new ID
            End With
            sqlCmd.CommandText = "spInsert_SSGMember"
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
            sqlCmd.ExecuteNonQuery()

            ' Only the member's SSGMemberID is replaced. The station's other fields stay as they
            ' were.
            If (Not isTransferring) Then
                'Grab the new ID
                sta.SSGMemberID = CType(param_NewID.Value, Integer)
            End If

            'Set the status to be in sync
            sta.DataStatus = DataStatus_e.InSync

            sqlCmd.Dispose()
            AddSSGMember = True 'Return indicator of success
        Catch ex As Exception
            eh.HandleException(ex, True)
            AddSSGMember = False
        End Try
    End Function
    ''' <summary>
    ''' Inserts a flow sensor and marks it in sync.
    ''' </summary>
    Public Shared Function AddACCFlowSensor(ByVal conn As SqlClient.SqlConnection, ByRef fm As FlowMeter, Optional ByVal isTransferring As Boolean = False)
        Dim eh As New UnexpectedExceptionHandler("AddACCFlowSensor")
        Dim sqlCmd As New SqlClient.SqlCommand
        Dim param_NewID As SqlClient.SqlParameter
        Try
            'If the connection is closed, open it
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            ' Define the Sql command to execute
            sqlCmd.Connection = conn
            ' Add Stored procedure parameters
            sqlCmd.CommandType = CommandType.StoredProcedure

            param_NewID = New SqlClient.SqlParameter( _
                   "@NewID", SqlDbType.Int)
            param_NewID.Direction = ParameterDirection.Output

            Dim port As SensorPort_e
            'Add all parameters required to insert a FlowMeter into the database
            With sqlCmd.Parameters
                .Add(New SqlClient.SqlParameter("@Transferring", isTransferring))
                .Add(New SqlClient.SqlParameter("@ID", fm.ID))
                ' Every flow sensor is sent with LocalID 1, whatever the sensor.
                .Add(New SqlClient.SqlParameter("@LocalID", 1))
                .Add(New SqlClient.SqlParameter("@FlowMeterName", fm.FlowMeterName))
                .Add(New SqlClient.SqlParameter("@ControllerID", fm.Controller.ControllerID))
                .Add(New SqlClient.SqlParameter("@FlowMeterType", fm.FlowMeterType))
                .Add(New SqlClient.SqlParameter("@PipeSize", fm.PipeSize))
                .Add(New SqlClient.SqlParameter("@Delay", fm.Delay))
                .Add(New SqlClient.SqlParameter("@Address", fm.Address))
                .Add(New SqlClient.SqlParameter("@DomId", fm.DomID))
                .Add(New SqlClient.SqlParameter("@SensorLocation", fm.SensorLocation))
                .Add(New SqlClient.SqlParameter("@Offset", fm.Offset))
                .Add(New SqlClient.SqlParameter("@KFactor", fm.KFactor))
                'If there is no port, then the port is not set
                If fm.PortNotSet Then
                    port = SensorPort_e.NotSet
                Else
                    If fm.IsPortA Then
                        port = SensorPort_e.A
                    Else
                        port = SensorPort_e.B
                    End If
                End If
                .Add(New SqlClient.SqlParameter("@Port", port))
                .Add(New SqlClient.SqlParameter("@SendFlowSensor", fm.SendFlowSensor))
                .Add(param_NewID) 'Need to define a return parameter if we want the new ID
            End With
            sqlCmd.CommandText = "spInsert_FlowMeter"
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCmd.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
            sqlCmd.ExecuteNonQuery()

            If (Not isTransferring) Then
                'Grab the new ID
                fm.ID = CType(param_NewID.Value, Integer)
            End If

            'Set the status to be in sync
            fm.DataStatus = DataStatus_e.InSync

            sqlCmd.Dispose()
            AddACCFlowSensor = True 'Return indicator of success
        Catch ex As Exception
            eh.HandleException(ex, True)
            AddACCFlowSensor = False
        End Try
    End Function
    ''' <summary>
    ''' Inserts the eight controller-level flow totals from the last communication.
    ''' </summary>
    Public Shared Function AddACCControllerLevelFlowHistories(ByVal conn As SqlClient.SqlConnection, ByRef ctl As ACCController) As Boolean
        Dim eh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
        Try

            Dim connectionString As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString
            ' This ignores the conn argument. It opens its own connection from the current
            ' connection string, and the Using block closes it again, even on failure.
            Using sqlConnection As New SqlClient.SqlConnection(connectionString)
                Try
                    sqlConnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand
                        ' Define the Sql command to execute
                        sqlCommand.Connection = sqlConnection

                        'Add all parameters required to insert the controller-level flow histories into the database
                        With sqlCommand.Parameters
                            ' CommDate keeps only the date part of the last communication time.
                            ' CommTime passes the full value.
                            .Add(New SqlClient.SqlParameter("@CommDate", ctl.LastCommTimeRaw.Date))
                            .Add(New SqlClient.SqlParameter("@CommTime", ctl.LastCommTimeRaw))
                            .Add(New SqlClient.SqlParameter("@ControllerID", ctl.ControllerID))
                            ' FlowTotals must hold at least 8 entries, in the order today,
                            ' yesterday, this week, last week, this month, last month, this year,
                            ' last year. A shorter array throws, and the method returns False.
                            .Add(New SqlClient.SqlParameter("@TodayFlow", ctl.FlowTotals(0)))
                            .Add(New SqlClient.SqlParameter("@YesterdayFlow", ctl.FlowTotals(1)))
                            .Add(New SqlClient.SqlParameter("@ThisWeekFlow", ctl.FlowTotals(2)))
                            .Add(New SqlClient.SqlParameter("@LastWeekFlow", ctl.FlowTotals(3)))
                            .Add(New SqlClient.SqlParameter("@ThisMonthFlow", ctl.FlowTotals(4)))
                            .Add(New SqlClient.SqlParameter("@LastMonthFlow", ctl.FlowTotals(5)))
                            .Add(New SqlClient.SqlParameter("@ThisYearFlow", ctl.FlowTotals(6)))
                            .Add(New SqlClient.SqlParameter("@LastYearFlow", ctl.FlowTotals(7)))
                        End With
                        sqlCommand.CommandText = "spInsert_ACCControllerFlowHistories"
                        sqlCommand.CommandType = CommandType.StoredProcedure
                        sqlCommand.CommandTimeout = DraraRen.GlobalUtility.IMMSCommandTimeout
                        sqlCommand.ExecuteNonQuery()

                        'Define that this is now in sync
                        ctl.LastComStatusSnapshot.LastFlowSummary.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.InSync
                    End Using
                Catch ex As Exception
                    ' This inner handler covers open and execute failures. The outer one only
                    ' covers reading the connection string and building the connection.
                    eh.HandleException(ex, True)
                    Return False
                End Try
            End Using
            Return True
        Catch ex As Exception
            eh.HandleException(ex, True)
            Return False
        End Try
    End Function

End Class
End Namespace
