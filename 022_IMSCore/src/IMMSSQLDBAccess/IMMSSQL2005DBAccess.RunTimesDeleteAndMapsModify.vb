' Shared routines that delete or update database rows through SQL Server stored procedures. Most
' take a caller-supplied IDbConnection, open it only if it is closed, and leave it open
' afterwards. The flow-history deletions and ModifySystem instead build their own SqlConnection
' from the current connection string and dispose it when done. Each routine fills a SqlCommand
' with the shared command timeout and with parameters read from the object passed in, then runs
' ExecuteNonQuery. On success it returns True, and the modify and insert routines mark the
' object's DataStatus as stored. Exceptions go to UnexpectedExceptionHandler, AddMap reads a
' generated ID back through an output parameter, and ModifySystem retries on transport-level
' errors.
Imports IMSCore.CoreFramework
Imports IMSCore.Controller
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports L337Toolkit
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports GenericCommManager
Imports DraraRen

Namespace IMMSSQLDBAccess
  Partial Public Class IMMSSQL2005DBAccess
    ''' <summary>
    ''' Removes one alarm by its AlarmID through spDelete_Alarm. Returns True only when the
    ''' procedure runs without throwing. If the exception handler returns normally, control leaves
    ''' the function without a Return, and Visual Basic then yields the Boolean default, False.
    ''' </summary>
    Public Shared Function DeleteAlarm(ByVal idb As System.Data.IDbConnection, ByRef alm As CoreFramework.Alarm) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("DeleteAlarm")
      Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

      Try
        ' Only a Closed connection is opened here. The caller owns idb, and it stays open after
        ' this method returns, so several of these calls can share one open connection.
        If idb.State = ConnectionState.Closed Then idb.Open()
        cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
        With cmd
          ' The cast throws InvalidCastException when idb is not a SqlConnection. That exception
          ' reaches the Catch below like any database error.
          .Connection = CType(idb, SqlConnection)
          .CommandType = CommandType.StoredProcedure
          .Parameters.Add(New SqlParameter("@AlarmID", alm.AlarmID))

          .CommandText = "spDelete_Alarm"
        End With

        cmd.CommandType = CommandType.StoredProcedure

        ' The affected-row count is not read, so a delete that matches no row still returns True.
        cmd.ExecuteNonQuery()

        cmd.Dispose()
        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try

    End Function

    ''' <summary>
    ''' Deletes a single runtime row keyed by rt.ID, with the same open-if-closed connection
    ''' handling and False-on-failure result as DeleteAlarm.
    ''' </summary>
    Public Shared Function DeleteRunTime(ByVal idb As System.Data.IDbConnection, ByRef rt As CoreFramework.RuntimeBase) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("DeleteRunTime")
      Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

      Try
        If idb.State = ConnectionState.Closed Then idb.Open()
        cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
        With cmd
          .Connection = CType(idb, SqlConnection)
          .CommandType = CommandType.StoredProcedure
          .Parameters.Add(New SqlParameter("@RunTimeID", rt.ID))
          .CommandText = "spDelete_RunTime"
        End With

        cmd.CommandType = CommandType.StoredProcedure

        cmd.ExecuteNonQuery()

        cmd.Dispose()
        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try

    End Function

      ''' <summary>
      ''' Removes every runtime belonging to one program in a single call, keyed by ProgramID rather
      ''' than by runtime ID. progID is passed ByRef but is only read.
      ''' </summary>
      Public Shared Function DeleteRunTimes(ByVal idb As System.Data.IDbConnection, ByRef progID As Integer) As Boolean
          Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("DeleteRunTimes")
          Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

          Try
              If idb.State = ConnectionState.Closed Then idb.Open()
              cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
              With cmd
                  .Connection = CType(idb, SqlConnection)
                  .CommandType = CommandType.StoredProcedure
                  .Parameters.Add(New SqlParameter("@ProgramID", progID))
                  .CommandText = "spDelete_RunTimes"
              End With

              cmd.CommandType = CommandType.StoredProcedure

              cmd.ExecuteNonQuery()

              cmd.Dispose()
              Return True
          Catch ex As Exception
              ue.HandleException(ex, True)
          End Try

      End Function

      Public Shared Function DeleteRunTimeSSG(ByVal idb As System.Data.IDbConnection, ByRef rt As CoreFramework.RuntimeBase) As Boolean
          Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("DeleteRunTime")
          Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

          Try
              If idb.State = ConnectionState.Closed Then idb.Open()
              cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
              With cmd
                  .Connection = CType(idb, SqlConnection)
                  .CommandType = CommandType.StoredProcedure
                  .Parameters.Add(New SqlParameter("@RunTimeID", rt.ID))
                  .CommandText = "spDelete_RunTimeSSG"
              End With

              cmd.CommandType = CommandType.StoredProcedure

              cmd.ExecuteNonQuery()

              cmd.Dispose()
              Return True
          Catch ex As Exception
              ue.HandleException(ex, True)
          End Try

      End Function

    ''' <summary>
    ''' Deletes one start time keyed by st.ID, following the same connection and result rules as the
    ''' other single-row deletes.
    ''' </summary>
    Public Shared Function DeleteStartTime(ByVal idb As System.Data.IDbConnection, ByRef st As StartTime) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("DeleteStartTime")
      Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

      Try
        If idb.State = ConnectionState.Closed Then idb.Open()
        cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
        With cmd
          .Connection = CType(idb, SqlConnection)
          .CommandType = CommandType.StoredProcedure
          .Parameters.Add(New SqlParameter("@StartTimeID", st.ID))
          .CommandText = "spDelete_StartTime"
        End With

        cmd.CommandType = CommandType.StoredProcedure

        cmd.ExecuteNonQuery()

        cmd.Dispose()
        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try

    End Function

    ''' <summary>
    ''' Deletes all start times for a program by ProgramID, the start-time counterpart of
    ''' DeleteRunTimes.
    ''' </summary>
    Public Shared Function DeleteStartTimes(ByVal idb As System.Data.IDbConnection, ByRef progID As Integer) As Boolean

      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("DeleteStartTimes")
      Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

      Try
        If idb.State = ConnectionState.Closed Then idb.Open()
        cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
        With cmd
          .Connection = CType(idb, SqlConnection)
          .CommandType = CommandType.StoredProcedure
          .Parameters.Add(New SqlParameter("@ProgramID", progID))
          .CommandText = "spDelete_StartTimes"
        End With

        cmd.CommandType = CommandType.StoredProcedure

        cmd.ExecuteNonQuery()

        cmd.Dispose()
        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try

    End Function

    ''' <summary>
    ''' Deletes controller-level flow history for ctl, scoped by ControllerID and by the calendar
    ''' day of the controller's last communication. It opens its own connection from
    ''' CurrentConnectionString, and the Using block closes and disposes that connection on every
    ''' exit path.
    ''' </summary>
    Public Shared Function DeleteACCCtlerLevelFlowHistories(ByVal conn As SqlClient.SqlConnection, ByRef ctl As ACCController) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSQLDBAccess")
      Try

        ' Reading the connection string and constructing the SqlConnection happen inside the outer
        ' Try. An unusable connection string is therefore reported by the outer Catch, and the
        ' function then ends with the default False.
        Dim connectString As String = mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString
        Using sqlConn As New SqlConnection(connectString)
          Try
            sqlConn.Open()
            Using cmd As New SqlCommand
              With cmd
                .CommandTimeout = GlobalUtility.IMMSCommandTimeout
                .Connection = sqlConn
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(New SqlParameter("ControllerID", ctl.ControllerID))
                ' .Date drops the time of day: a LastCommTimeRaw of 14:30 on a given day is sent
                ' as 00:00 of that same day.
                .Parameters.Add(New SqlParameter("@CommDate", ctl.LastCommTimeRaw.Date))
                .CommandText = "spDelete_CtlLevelFlowHistories"
              End With
              cmd.CommandType = CommandType.StoredProcedure
              cmd.ExecuteNonQuery()
            End Using
          Catch e As Exception
            ue.HandleException(e, True)
            ' Errors while opening the connection or executing the command are handled here and
            ' return False explicitly. Leaving through this Return still disposes sqlConn via the
            ' enclosing Using.
            Return False
          End Try

          sqlConn.Close()

        End Using

        ' Reached only after ExecuteNonQuery completed and the connection was closed.
        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try
    End Function

    ''' <summary>
    ''' Same flow as DeleteACCCtlerLevelFlowHistories, with the same ControllerID and day-only
    ''' CommDate parameters, but it runs spDelete_ACCSSGLevelFlowHistories.
    ''' </summary>
    Public Shared Function DeleteACCSSGFlowHistories(ByVal conn As SqlClient.SqlConnection, ByRef ctl As ACCController) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSQLDBAccess")
      Try
        Dim connectString As String = mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString
        Using sqlConn As New SqlConnection(connectString)
          Try
            sqlConn.Open()

            Using cmd As New SqlCommand
              cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
              With cmd
                .Connection = sqlConn
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(New SqlParameter("ControllerID", ctl.ControllerID))
                .Parameters.Add(New SqlParameter("@CommDate", ctl.LastCommTimeRaw.Date))
                .CommandText = "spDelete_ACCSSGLevelFlowHistories"
              End With
              cmd.CommandType = CommandType.StoredProcedure
              cmd.ExecuteNonQuery()
            End Using
          Catch e As Exception
            ue.HandleException(e, True)
            Return False
          End Try

          sqlConn.Close()

        End Using

        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try
    End Function

    ''' <summary>
    ''' Station-level variant of the controller flow-history delete. It passes the same controller
    ''' key and last-communication day to spDelete_ACCStationLevelFlowHistories.
    ''' </summary>
    Public Shared Function DeleteACCStationLevelFlowHistories(ByVal conn As SqlClient.SqlConnection, ByRef ctl As ACCController) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("DeleteACCStationLevelFlowHistories")
      Try
        Dim connectString As String = mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString
        Using sqlConn As New SqlConnection(connectString)
          Try
            sqlConn.Open()

            Using cmd As New SqlCommand
              cmd.Connection = sqlConn
              cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
              With cmd
                .Connection = sqlConn
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(New SqlParameter("ControllerID", ctl.ControllerID))
                .Parameters.Add(New SqlParameter("@CommDate", ctl.LastCommTimeRaw.Date))
                .CommandText = "spDelete_ACCStationLevelFlowHistories"
              End With
              cmd.CommandType = CommandType.StoredProcedure
              cmd.ExecuteNonQuery()
            End Using
          Catch e As Exception
            ue.HandleException(e, True)
            Return False
          End Try

          sqlConn.Close()

        End Using

        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try
    End Function

    ''' <summary>
    ''' Program-level variant, keyed by prog.ProgramID, with the day taken from the owning
    ''' controller's LastCommTimeRaw. If prog.Controller is Nothing, building the CommDate parameter
    ''' throws inside the inner Try, and the function returns False.
    ''' </summary>
    Public Shared Function DeleteACCProgLevelFlowHistories(ByVal conn As SqlClient.SqlConnection, ByRef prog As ProgramBase) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSQLDBAccess")
      Try

        Dim connectString As String = mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString
        Using sqlConn As New SqlConnection(connectString)
          Try
            sqlConn.Open()

            Using cmd As New SqlCommand
              cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
              With cmd
                .Connection = sqlConn
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(New SqlParameter("@ProgramID", prog.ProgramID))
                .Parameters.Add(New SqlParameter("@CommDate", prog.Controller.LastCommTimeRaw.Date))
                .CommandText = "spDelete_ProgLevelFlowHistories"
              End With
              cmd.CommandType = CommandType.StoredProcedure
              cmd.ExecuteNonQuery()
            End Using
          Catch e As Exception
            ue.HandleException(e, True)
            Return False
          End Try

          sqlConn.Close()

        End Using

        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try
    End Function

    ''' <summary>
    ''' Overwrites every stored field of an existing map, identified by MapID, through spUpdate_Map.
    ''' </summary>
    Public Shared Function ModifyMap(ByVal idb As System.Data.IDbConnection, ByRef mapRef As CoreFramework.SMMapReference) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ModifyMap")
      Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

      Try
        If idb.State = ConnectionState.Closed Then idb.Open()
        With cmd
          .CommandTimeout = GlobalUtility.IMMSCommandTimeout
          .Connection = CType(idb, SqlConnection)
          .Parameters.Add(New SqlParameter("@MapID", mapRef.MapID))
          .Parameters.Add(New SqlParameter("@MapURI", mapRef.MapURI))
          .Parameters.Add(New SqlParameter("@MapType", mapRef.MapType))
          .Parameters.Add(New SqlParameter("@ServerSource", mapRef.MapServerSource))
          .Parameters.Add(New SqlParameter("@MapDesignation", mapRef.MapDesignation))
          .Parameters.Add(New SqlParameter("@NavigationParameters", mapRef.NavParams))
          .Parameters.Add(New SqlParameter("@IsRootMap", mapRef.IsRootMap))
          .CommandText = "spUpdate_Map"
          .CommandType = CommandType.StoredProcedure
        End With

        cmd.ExecuteNonQuery()

        ' DataStatus becomes DataStored only after the update ran without error. A failed save
        ' leaves the earlier status in place.
        mapRef.DataStatus = DataStatus_e.DataStored
        cmd.Dispose()
        Return True

      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try

    End Function

    ''' <summary>
    ''' Deletes a map by MapID. Unlike ModifyMap and AddMap, it leaves mapRef.DataStatus unchanged.
    ''' </summary>
    Public Shared Function DeleteMap(ByVal idb As System.Data.IDbConnection, ByRef mapRef As CoreFramework.SMMapReference) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("DeleteMap")
      Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

      Try
        If idb.State = ConnectionState.Closed Then idb.Open()
        With cmd
          .CommandTimeout = GlobalUtility.IMMSCommandTimeout
          .Connection = CType(idb, SqlConnection)

          .CommandType = CommandType.StoredProcedure
          .Parameters.Add(New SqlParameter("@MapID", mapRef.MapID))
          .CommandText = "spDelete_Map"
        End With

        cmd.CommandType = CommandType.StoredProcedure

        cmd.ExecuteNonQuery()

        cmd.Dispose()
        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try

    End Function

    Public Shared Function AddMap(ByVal idb As System.Data.IDbConnection, ByRef mapRef As CoreFramework.SMMapReference) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ModifyMap")
      Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

      Try
        If idb.State = ConnectionState.Closed Then idb.Open()
        ' @NewID is typed Int and marked Output so that spInsert_Map can hand back the new row's
        ' key once the command has executed.
        Dim auto As System.Data.SqlClient.SqlParameter = New System.Data.SqlClient.SqlParameter("@NewID", Data.SqlDbType.Int)
        auto.Direction = ParameterDirection.Output
        With cmd
          .CommandTimeout = GlobalUtility.IMMSCommandTimeout
          .Connection = CType(idb, SqlConnection)
          .Parameters.Add(New SqlParameter("@MapURI", mapRef.MapURI))
          .Parameters.Add(New SqlParameter("@MapType", mapRef.MapType))
          .Parameters.Add(New SqlParameter("@ServerSource", mapRef.MapServerSource))
          .Parameters.Add(New SqlParameter("@MapDesignation", mapRef.MapDesignation))
          .Parameters.Add(New SqlParameter("@NavigationParameters", mapRef.NavParams))
          .Parameters.Add(New SqlParameter("@IsRootMap", mapRef.IsRootMap))
          .Parameters.Add(auto)
          .CommandText = "spInsert_Map"
          .CommandType = CommandType.StoredProcedure
        End With

        cmd.ExecuteNonQuery()

        ' The output value is available only after ExecuteNonQuery. If the procedure leaves it
        ' NULL, CInt on DBNull throws, and mapRef keeps its old MapID and DataStatus.
        mapRef.MapID = CInt(auto.Value)
        mapRef.DataStatus = DataStatus_e.DataStored
        cmd.Dispose()
        Return True

      Catch ex As Exception
        ue.HandleException(ex, True)
      End Try

    End Function

    ''' <summary>
    ''' Saves system-wide settings in three steps: spUpdate_System for the main row, then two keyed
    ''' rows in SystemValues for water cost and its unit size. Each attempt opens a fresh connection
    ''' from the current connection string rather than using a caller's connection.
    ''' </summary>
    Public Shared Function ModifySystem(ByRef priam As CoreFramework.IMMSSystem) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ModifySystem")
      Dim cmd As System.Data.SqlClient.SqlCommand
      Dim i As Integer
      ' Retry loop in which each pass builds a new command and a new connection. The loop ends
      ' only through Return True, Return False, or Continue Do after a transport-level error.
      Do While True
        cmd = New SqlCommand
        Try

          Using Conn As New System.Data.SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
            If Conn.State <> ConnectionState.Open Then Conn.Open()
            With cmd
              .CommandTimeout = GlobalUtility.IMMSCommandTimeout
              .Connection = Conn
              .CommandType = CommandType.StoredProcedure
              .Parameters.Clear()
              .Parameters.Add(New SqlParameter("@SystemID", priam.SystemID))
              .Parameters.Add(New SqlParameter("@SystemName", priam.SystemName))
              .Parameters.Add(New SqlParameter("@BaseUnitPort", priam.CCCPort))
              .Parameters.Add(New SqlParameter("@ModemPort", priam.ModemPort))
              .Parameters.Add(New SqlParameter("@SyncPeriod", priam.SyncInterval))
              .Parameters.Add(New SqlParameter("@SyncStartTime", SQLDateTimeValue(priam.SyncStartTime)))
              .Parameters.Add(New SqlParameter("@LastSyncDate", SQLDateTimeValue(priam.LastSyncDate)))
              .Parameters.Add(New SqlParameter("@LastSyncTime", SQLDateTimeValue(priam.LastSyncTime)))
              .Parameters.Add(New SqlParameter("@SpecialistName", priam.SpecialistName))
              .Parameters.Add(New SqlParameter("@SpecialistAccount", priam.SpecialistAccount))
              .Parameters.Add(New SqlParameter("@SpecialistAddress", priam.SpecialistAddress))
              .Parameters.Add(New SqlParameter("@SpecialistPhone", priam.SpecialistPhone))
              .Parameters.Add(New SqlParameter("@SpecialistFax", priam.SpecialistFax))
              .Parameters.Add(New SqlParameter("@SpecialistEmail", priam.SpecialistEMail))
              .Parameters.Add(New SqlParameter("@AccHardwirePort", priam.ACCHardwirePort))
              .Parameters.Add(New SqlParameter("@AlarmSyncPeriod", priam.AlarmSyncInterval))
              .Parameters.Add(New SqlParameter("@AlarmSyncStartTime", SQLDateTimeValue(priam.AlarmSyncStartTime)))
              .Parameters.Add(New SqlParameter("@LastAlarmSyncDate", SQLDateTimeValue(priam.LastAlarmSyncDate)))
              .Parameters.Add(New SqlParameter("@LastAlarmSyncTime", SQLDateTimeValue(priam.LastAlarmSyncTime)))
              .Parameters.Add(New SqlParameter("@WaterFlowUnit", priam.WaterFlowUnit))
              .Parameters.Add(New SqlParameter("@BackupTime", SQLDateTimeValue(priam.BackupTime)))
              .Parameters.Add(New SqlParameter("@GetFlowTotalsAtAlarmSync", priam.GetFlowTotalsAtAlarmSync))
              ' The root map URI is obtained from the system object through GetRootMapURI at save
              ' time.
              .Parameters.Add((New SqlParameter("@RootMapURI", priam.GetRootMapURI())))
              .CommandText = "spUpdate_System"
            End With
            cmd.ExecuteNonQuery()

            ' The same command object is reused for plain SQL. CommandType switches to Text and
            ' the procedure parameters are cleared, so only @ItemValue is bound to each UPDATE.
            cmd.CommandType = CommandType.Text
            cmd.Parameters.Clear()
            ' Each SystemValues row is located by a fixed ItemKey, and ItemValue receives text.
            ' Numeric settings therefore pass through CStr, which formats them using the current
            ' culture.
            Dim cmdString As String = "UPDATE [SystemValues] SET ItemValue = @ItemValue Where ItemKey = 'WaterCost'"
            cmd.CommandText = cmdString
            cmd.Parameters.Add(New SqlParameter("@ItemValue", CStr(priam.WaterCost)))
            ' The three statements run as separate commands. A transport-level retry starts again
            ' at spUpdate_System and repeats all of them.
            cmd.ExecuteNonQuery()
            cmdString = "UPDATE [SystemValues] SET ItemValue = @ItemValue Where ItemKey = 'WaterCostUnitSize'"
            cmd.CommandText = cmdString
            cmd.Parameters.Clear()
            cmd.Parameters.Add(New SqlParameter("@ItemValue", CStr(priam.WaterCostUnitSize)))
            cmd.ExecuteNonQuery()

            ' Set only after all three statements have succeeded on this attempt.
            priam.DataStatus = DataStatus_e.DataStored
            cmd.Dispose()

            Return True
          End Using
        Catch ex As Exception
          ' Like with a trailing * matches any message that begins with this text. Trace: the
          ' first and second transport failures raise i to 1 and 2, and the loop tries again. The
          ' third raises i to 3, fails the i < 3 test, and is reported, so there are at most three
          ' attempts. Any other exception is reported at once and returns False.
          If ex.Message Like "A transport-level error has occurred when sending the request to the server*" Then
            i += 1
            If i < 3 Then
              Continue Do
            End If
          End If
          ue.HandleException(ex, True)
          Return False
        End Try
      Loop
    End Function

    ''' <summary>
    ''' Updates one non-water window, keyed by NonWaterWindowID, with its device, time range, repeat
    ''' type and note through spUpdate_NWW.
    ''' </summary>
    Public Shared Function ModifyNonWaterWindow(ByVal idb As System.Data.IDbConnection, ByRef nww As CoreFramework.NonWaterWindow) As Boolean
      Dim ue As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ModifySystemWaterWindow")
      Dim cmd As System.Data.SqlClient.SqlCommand = New SqlCommand

      Try
        If idb.State = ConnectionState.Closed Then idb.Open()
        With cmd
          .Connection = CType(idb, SqlConnection)
          .CommandTimeout = GlobalUtility.IMMSCommandTimeout
          .Parameters.Add(New SqlParameter("@NonWWID", nww.NonWaterWindowID))
          .Parameters.Add(New SqlParameter("@DeviceID", nww.DeviceId))
          .Parameters.Add(New SqlParameter("@DeviceType", nww.DeviceType))
          .Parameters.Add(New SqlParameter("@StartTime", nww.StartTime))
          .Parameters.Add(New SqlParameter("@EndTime", nww.EndTime))
          .Parameters.Add(New SqlParameter("@Repeat", nww.RepeatType))
          .Parameters.Add(New SqlParameter("@Note", nww.Note))
          .CommandText = "spUpdate_NWW"
        End With
        ' StoredProcedure must be set before execution so the bound parameters are passed to
        ' spUpdate_NWW by name. Otherwise the name would be sent as ad hoc SQL text.
        cmd.CommandType = CommandType.StoredProcedure

        cmd.ExecuteNonQuery()

        ' The window is marked stored only after the procedure ran without error.
        nww.DataStatus = DataStatus_e.DataStored
        cmd.Dispose()

        Return True
      Catch ex As Exception
        ue.HandleException(ex, True)
        ' Unlike the other IDbConnection-based routines here, this one returns False explicitly
        ' after the handler instead of relying on the function's default result.
        Return False
      End Try

    End Function

  End Class

End Namespace
