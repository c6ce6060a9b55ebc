' Reads alarm, non-water-window and historical-event data from SQL Server into controller objects,
' and sends one historical-event update back. Alarms are read by two routes with the same
' per-field rules. GetAlarms builds its own SELECT and appends each row to ctrl.AlarmList.
' GetAlarmsByControllerAndDate runs a stored procedure and gets a new list from fillAlarms. Both
' choose the alarm object type from the controller type, replace null columns with fixed sentinel
' values, and may recover a program index through GetProgramNumberFromID. Errors go to an
' UnexpectedExceptionHandler, and when the handler returns, most functions fall through to their
' return type's default value.
Option Strict Off
Option Explicit On
#Region " Imports "
Imports L337Toolkit
Imports AccServerCore.AccCoreFramework
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Threading
Imports AccServerCore
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures
Imports DraraRen
#End Region

Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess
        ''' <summary>
        ''' Loads the non-water windows stored for ctrl and attaches each one to the matching
        ''' program in ctrl.ProgramsList. It returns True once every row has been walked. On
        ''' failure, once the handler returns, the function ends with the Boolean default False. idb
        ''' is passed ByRef but is only handed on to GetDataTable here.
        ''' </summary>
        Public Shared Function GetACCNonWaterWindows(ByRef idb As System.Data.IDbConnection, ByVal ctrl As IMSCore.CoreFramework.ACCController) As Boolean
            Dim uhe As New UnexpectedExceptionHandler("GetACCNonWaterWindows")

            Dim dt As DataTable
            Try
                ' The join limits rows to ctrl.ControllerID inside its ON clause, and the ID is
                ' concatenated into the SQL text. Ordering by Programs.localID fixes the order in
                ' which rows are applied to programs.
                Dim strSQLCmd As String = "SELECT * FROM ACCNonWaterWindows INNER JOIN Programs on Programs.ProgramID = ACCNonWaterWindows.ProgramID AND ACCNonWaterWindows.ControllerID = " & ctrl.ControllerID & " ORDER By Programs.localID"
                dt = GetDataTable(idb, strSQLCmd)
                For Each dr As DataRow In dt.Rows
                    ' A new window object is made for every row before any program match is known,
                    ' so a row whose ProgramID matches no program in the list is read and then
                    ' dropped.
                    Dim nonACC As New IMSCore.CoreFramework.NonWaterWindowACC

                    Dim ProgID As Integer = CInt(dr.Item("ProgramID"))
                    'find the program that is associated with this ProgramID
                    For Each p As IMSCore.CoreFramework.ACCProgram In ctrl.ProgramsList
                        ' This is a linear search over the controller's programs. A match
                        ' overwrites that program's NonWaterWindowACC, so if two rows name the
                        ' same program, the later row in localID order is the one kept.
                        If p.ProgramID = ProgID Then
                            With nonACC
                                .NonWaterWindowID = CInt(dr.Item("id"))
                                .StartTime = CDate(dr.Item("starttime"))
                                .EndTime = CDate(dr.Item("endtime"))

                                If dr.IsNull("notes") Then
                                    .Note = ""
                                Else
                                    .Note = CStr(dr.Item("notes"))
                                End If
                                ' Notes longer than 250 characters are cut, so a 300-character
                                ' note keeps its first 250. A null note has already become an
                                ' empty string here, so Len always gets a string.
                                If Len(nonACC.Note) > 250 Then
                                    nonACC.Note = Left(nonACC.Note, 250)
                                End If
                                If dr.IsNull("dailyschedule") Then
                                    ' A null schedule becomes a seven-character string of N.
                                    .DailySchedule = "NNNNNNN"
                                Else
                                    .DailySchedule = CStr(dr.Item("dailyschedule"))
                                End If
                                If dr.IsNull("ReferenceDate") Then
                                    ' A null reference date becomes today with no time part. It is
                                    ' made by formatting Now as a short date string and parsing it
                                    ' back in the current culture.
                                    .ReferenceDate = CDate(Now.ToShortDateString)
                                Else
                                    .ReferenceDate = CDate(dr.Item("ReferenceDate"))
                                End If
                                ' Program and DeviceRef both point at the same program object,
                                ' which links the window back to its owner.
                                .Program = p
                                .DeviceRef = p

                                ' A null InUse column is read as False rather than converted.
                                If Not dr.IsNull("InUse") Then
                                    nonACC.InUse = CBool(dr.Item("InUse"))
                                Else
                                    nonACC.InUse = False
                                End If

                                ' DataStatus is set only after every field is filled, as the alarm
                                ' readers below also do before handing an object over.
                                .DataStatus = ControllerEmulation.SharedLib.DataStatus_e.boolValue

                                p.NonWaterWindowACC = nonACC

                            End With
                        End If
                    Next
                Next
                Return True
            Catch ex As Exception
                uhe.HandleException(ex, True)
            Finally
                Try
                    ' The table is disposed on both the success and the failure path. An error
                    ' while disposing goes to the same handler instead of escaping from Finally.
                    If dt IsNot Nothing Then dt.Dispose()
                Catch ex As Exception
                    uhe.HandleException(ex, True)
                End Try
            End Try
        End Function
        ''' <summary>
        ''' Modifies the Historical Event.
        ''' </summary>
        ''' <param name="ctlr">Controller that owns this event</param>
        ''' <param name="histID">Historical Event ID</param>
        ''' <param name="wdr">Water Deficit Reconciled Value</param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Shared Function ModifyHistoricalEvent(ByVal ctlr As CoreFramework.ControllerBase, ByVal histID As Integer, _
                                       ByVal wdr As StationWaterDeficitReconciled) As Boolean
            ' Sends the reconciled water-deficit value for one historical event through
            ' spUpdate_HistoricalEvents. It uses its own connection, built from the current
            ' connection string, so no caller connection is touched. ctlr is not read. The
            ' function returns True after the procedure runs, and on failure, once the handler
            ' returns, it yields False.
            Try
                ' Using disposes the command and the connection, which closes the connection even
                ' when the procedure throws.
                Using cn As New SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    Using sCmd As New SqlCommand
                        With sCmd

                            .CommandTimeout = GlobalUtility.IMMSCommandTimeout
                            .Connection = cn

                            ' A newly made SqlConnection starts Closed, so this branch opens it
                            ' before the parameters are added.
                            If .Connection.State = ConnectionState.Closed Then
                                .Connection.Open()
                            End If
                            .Parameters.Add(New SqlClient.SqlParameter("@HistID", histID))
                            ' wdr is passed as the parameter value, and SqlParameter infers the
                            ' SQL type from that value.
                            .Parameters.Add(New SqlClient.SqlParameter("@WaterDeficitReconciled", wdr))

                            .CommandText = "spUpdate_HistoricalEvents"
                            .CommandType = CommandType.StoredProcedure

                        End With
                        sCmd.ExecuteNonQuery()
                        Return True
                    End Using
                End Using
            Catch ex As Exception
                Dim uhe As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
                uhe.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Is used to retrieve the alarm count at a given level ( sending object or receiving object)
        ''' </summary>
        ''' <param name="cn"></param>
        ''' <param name="iLevel"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetAlarmCounts(ByVal cn As SqlClient.SqlConnection, ByVal iLevel As Integer) As DataTable
            ' Runs spGet_AlarmCounts with iLevel as @Level on the caller's connection. It opens
            ' that connection if needed and leaves it open afterwards. The result table comes from
            ' I18n.DBGetDataTable, and on failure the function returns Nothing.
            Try
                Dim uhe As New UnexpectedExceptionHandler("GetAlarms")
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using sCmd As New SqlClient.SqlCommand("spGet_AlarmCounts", cn)
                    sCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                    sCmd.CommandType = CommandType.StoredProcedure

                    Dim sParamLevel As New SqlParameter("@Level", SqlDbType.Int)

                    sParamLevel.Value = iLevel
                    sCmd.Parameters.Add(sParamLevel)

                    ' Assigning to the function name sets the return value; the Using block then
                    ' disposes the command after the table has been built.
                    GetAlarmCounts = I18n.DBGetDataTable(cn, sCmd, sCmd.CommandText, "I'm Not Used.")


                End Using
            Catch ex As Exception
                Dim uhe As New UnexpectedExceptionHandler("GetAlarms")
                uhe.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        '''     Reads the alarms of a controller from a data reader into a new list.
        ''' </summary>
        ''' <param name="dr">A SqlDataReader to read the alarm data from</param>
        ''' <param name="ctrlr">The controller that owns the alarms</param>
        ''' <returns>The list of alarms read, or Nothing if it fails.</returns>
        ''' <remarks></remarks>
        Private Shared Function fillAlarms(ByVal dr As SqlClient.SqlDataReader, ByVal ctrlr As CoreFramework.ControllerBase) As List(Of CoreFramework.Alarm)
            ' One handler serves both the per-field Try blocks and the outer Try. A bad firmware,
            ' version or date column is therefore reported while the row is still added, but an
            ' error outside those blocks ends the whole read.
            Dim uhe As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
            Try
                Dim lstAlarms As New List(Of CoreFramework.Alarm)
                ' A missing reader or an empty result gives an empty list, never Nothing. Nothing
                ' comes back only when an exception reaches the outer handler, so callers can tell
                ' "no alarms" apart from a failure.
                If dr Is Nothing OrElse Not dr.HasRows Then Return lstAlarms
                While dr.Read
                    Dim al As CoreFramework.Alarm
                    ' check to see if controller
                    If TypeOf (ctrlr) Is CoreFramework.ACCController Then ' this is an IMMSc
                        ' The object type is chosen here from the controller type. The ACC branch
                        ' below casts al back to AlarmACC and relies on this choice having made
                        ' one.
                        al = New CoreFramework.AlarmACC
                    Else ' this is an IMMS400
                        al = New CoreFramework.Alarm
                    End If

                    ' The fields shared by both alarm kinds are read first, by column name,
                    ' through GetReaderItem.
                    al.AlarmID = GetReaderItem(dr, "AlarmID", True, 0)
                    al.LocalID = GetReaderItem(dr, "LocalID", True, 0)
                    al.Controller = ctrlr
                    al.AlarmType = GetReaderItem(dr, "Type", True, 0)


                    al.AlarmDate = GetReaderItem(dr, "Date", True, Nothing)
                    al.StartTime = GetReaderItem(dr, "StartTime", True, Nothing)
                    al.Duration = GetReaderItem(dr, "Duration", True, 0)
                    ' The flag value is tested and mapped to an explicit True or False rather than
                    ' assigned straight to the property.
                    If GetReaderItem(dr, "CompleteFlag", True, False) Then
                        al.CompleteFlag = True
                    Else : al.CompleteFlag = False
                    End If
                    If GetReaderItem(dr, "NotReadFlag", True, False) Then
                        al.NotReadFlag = True
                    Else : al.NotReadFlag = False
                    End If

                    ' Only BController alarms take this short branch. Every other controller type
                    ' falls into the ACC branch and is treated as an AlarmACC.
                    If TypeOf (ctrlr) Is CoreFramework.BController Then ' this is IMMS400, so add to list
                        al.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.boolValue
                        lstAlarms.Add(al)


                    Else ' this is an ACCController
                        Dim alacc As CoreFramework.AlarmACC = CType(al, CoreFramework.AlarmACC)
                        alacc.Mode_ACC = CInt(GetReaderItem(dr, "ACCModeCode", True, 0))
                        alacc.Reason_ACC = CInt(GetReaderItem(dr, "ACCReasonCode", True, 0))
                        alacc.Controller = ctrlr
                        ' Each facepack version is read in its own Try. A bad value in one column
                        ' leaves that field unset but still lets the row and the other version
                        ' through.
                        Try
                            alacc.FacepackFirmwareVersion = CInt(GetReaderItem(dr, "FacepackFirmwareVersion", True, 0))
                        Catch ex As Exception
                            uhe.HandleException(ex, True)
                        End Try
                        Try
                            alacc.FacepackEngineeringVersion = CInt(GetReaderItem(dr, "FacepackEngineeringVersion", True, 0))
                        Catch ex As Exception
                            uhe.HandleException(ex, True)
                        End Try

                        Try
                            ' Date, StartTime and Duration are read again with explicit
                            ' conversions. If any of them throws, only the rest of this block is
                            ' skipped, for this row alone.
                            alacc.AlarmDate = CDate(GetReaderItem(dr, "Date", True, Nothing))
                            alacc.EventDate_ACC = CDate(GetReaderItem(dr, "StartTime", True, Nothing))
                            alacc.Duration = CInt(GetReaderItem(dr, "Duration", True, 0))
                            ' An event date earlier than the fixed cutoff literal is treated as
                            ' unusable, so StartTime and EventDate_ACC both take the alarm date
                            ' instead. An alarm whose stored start holds a very old value ends up
                            ' with its start and event date equal to its Date column.
                            If alacc.EventDate_ACC < #1/1/2004# Then
                                alacc.StartTime = al.AlarmDate
                                alacc.EventDate_ACC = alacc.AlarmDate
                            End If
                        Catch ex As Exception
                            uhe.HandleException(ex, True)
                        End Try
                        ' This if is needed because alarm logtype and address were added late to identify faceplate or controller based
                        ' 'on log type in accs log we will ignore start time and duration however since it also 
                        'applies to new ims and acc
                        If Not dr.Item("LogType") Is DBNull.Value Then
                            ' From here on, each nullable column is checked against DBNull before
                            ' it is read. Reading dr.Item by name needs the column to exist in the
                            ' result; a missing column throws to the outer handler, and the call
                            ' then yields Nothing.
                            alacc.LogType = CInt(GetReaderItem(dr, "LogType", False, 0))
                        Else
                            ' A null LogType is given the fixed value 3.
                            alacc.LogType = 3
                        End If


                        If Not dr.Item("Address") Is DBNull.Value Then
                            alacc.Address = GetReaderItem(dr, "Address", False, 0)
                        Else
                            ' Null address fields get the sentinels -1 and
                            ' AddressType.NotApplicable, so later code can tell "no address" from
                            ' address 0.
                            alacc.Address = -1
                        End If

                        If Not dr.Item("AddressType") Is DBNull.Value Then
                            alacc.AddressType = GetReaderItem(dr, "AddressType", False, 0)
                        Else
                            alacc.AddressType = CoreFramework.AddressType.NotApplicable
                        End If


                        If Not dr.Item("ProgramIndex") Is DBNull.Value Then
                            alacc.ProgramIndex = CInt(GetReaderItem(dr, "ProgramIndex", False, 0))
                        Else
                            alacc.ProgramIndex = -1
                        End If
                        ' A ProgramIndex of -1, whether stored that way or set because the column
                        ' was null, triggers a lookup. The ACCProgramID column is then used to
                        ' find the program through GetProgramNumberFromID.
                        If alacc.ProgramIndex = -1 Then 'sometimes its set to -1 but has a ProgramID so check that and use it to get the program index
                            If Not dr.Item("ACCProgramID") Is DBNull.Value Then
                                Dim pid As Integer = CInt(GetReaderItem(dr, "ACCProgramID", False, 0))
                                If pid > 0 Then
                                    'need to get a program index!
                                    Dim i As Integer = GetProgramNumberFromID(ctrlr, pid)
                                    ' The number found is lowered by one and kept only if the
                                    ' result lies from 1 to 5. A lookup of 3 gives index 2, while
                                    ' a lookup of 1 gives 0 and a lookup of 7 gives 6, both
                                    ' rejected, which leaves -1. A lookup result of 0, which means
                                    ' no match, is skipped by the first test.
                                    If i > 0 Then
                                        i -= 1
                                        If i > 0 And i < 6 Then
                                            alacc.ProgramIndex = i
                                        End If
                                    End If
                                End If

                            End If
                        End If

                        ' The description code is staged in a local and assigned once, with -1
                        ' standing in for null.
                        Dim iDescription As Integer
                        If Not dr.Item("ACCDescriptionCode") Is DBNull.Value Then
                            iDescription = CInt(GetReaderItem(dr, "ACCDescriptionCode", False, 0))
                        Else : iDescription = -1
                        End If
                        alacc.Description_ACC = iDescription

                        If Not dr.Item("SSGNumber") Is DBNull.Value Then
                            alacc.SSGNumber = CInt(GetReaderItem(dr, "SSGNumber", False, 0))
                        Else
                            ' A null SSGNumber becomes -1, the same "not set" sentinel used for
                            ' address, program index and description.
                            alacc.SSGNumber = -1
                        End If

                        ' DataStatus is set last, after every ACC field is filled, and only then
                        ' does the alarm join the list.
                        al.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.boolValue
                        lstAlarms.Add(al)


                    End If
                End While
                ' The reader is closed after the loop ends, and again in Finally on every path.
                dr.Close()
                Return lstAlarms
            Catch ex As Exception
                uhe.HandleException(ex, True)
            Finally
                ' Because the reader is closed here, it is finished once this function returns,
                ' and callers must not read from it again.
                If dr IsNot Nothing Then dr.Close()
            End Try
        End Function
        ''' <summary>
        ''' Runs spGetAlarmsByController for one controller and date range on the caller's
        ''' connection, opening it when needed. The reader is handed to fillAlarms, which reads and
        ''' closes it. The function returns fillAlarms' list, or Nothing if the command fails and
        ''' the handler returns.
        ''' </summary>
        Public Shared Function GetAlarmsByControllerAndDate(ByVal cn As IDbConnection, ByVal ctl As IMSCore.CoreFramework.ControllerBase, ByVal dtStart As Date, ByVal dtEnd As Date) As List(Of CoreFramework.Alarm)
            Dim uhe As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
            Try
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using sCmd As New SqlClient.SqlCommand("spGetAlarmsByController", cn)
                    sCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    sCmd.CommandType = CommandType.StoredProcedure

                    Dim sParamCtrlID As New SqlClient.SqlParameter("@ControllerID", SqlDbType.Int)
                    sParamCtrlID.Value = ctl.ControllerID
                    sCmd.Parameters.Add(sParamCtrlID)

                    Dim sParamDateStart As New SqlClient.SqlParameter("@DateStart", SqlDbType.DateTime)
                    ' The start is cut to midnight; the end is sent with its time, so an end of
                    ' 23:59:59 takes in the whole day.
                    sParamDateStart.Value = dtStart.Date
                    sCmd.Parameters.Add(sParamDateStart)

                    Dim sParamDateEnd As New SqlClient.SqlParameter("@DateEnd", SqlDbType.DateTime)
                    sParamDateEnd.Value = dtEnd
                    sCmd.Parameters.Add(sParamDateEnd)

                    Dim dr As SqlDataReader = sCmd.ExecuteReader()
                    ' The empty list made here is replaced right away by the list fillAlarms
                    ' returns.
                    Dim lstAlarms As New List(Of CoreFramework.Alarm)
                    lstAlarms = fillAlarms(dr, ctl)

                    Return lstAlarms
                End Using
            Catch ex As Exception
                uhe.HandleException(ex, True)
            End Try
        End Function
        ''' <summary>
        ''' Counts a controller's alarms in a range through spGet_AlarmCountsForRange and returns
        ''' the scalar as an Integer. With Option Strict Off, the Object from ExecuteScalar is
        ''' converted implicitly on assignment. On failure the function yields 0, the same value as
        ''' a range with no alarms.
        ''' </summary>
        Public Shared Function GetAlarmsByControllerByRange(ByVal cn As IDbConnection, ByVal ctl As IMSCore.CoreFramework.ControllerBase, ByVal dtStart As Date, ByVal dtEnd As Date) As Integer
            Dim uhe As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
            Try
                If cn.State <> ConnectionState.Open Then cn.Open()
                Using sCmd As New SqlClient.SqlCommand("spGet_AlarmCountsForRange", cn)
                    sCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    sCmd.CommandType = CommandType.StoredProcedure

                    Dim sParamCtrlID As New SqlClient.SqlParameter("@ControllerID", SqlDbType.Int)
                    sParamCtrlID.Value = ctl.ControllerID
                    sCmd.Parameters.Add(sParamCtrlID)

                    Dim sParamDateStart As New SqlClient.SqlParameter("@StartDate", SqlDbType.DateTime)
                    ' Only the date part of dtStart is sent, so a start of 14:30 still counts from
                    ' midnight that day, while dtEnd keeps its time of day.
                    sParamDateStart.Value = dtStart.Date
                    sCmd.Parameters.Add(sParamDateStart)

                    Dim sParamDateEnd As New SqlClient.SqlParameter("@EndDate", SqlDbType.DateTime)
                    sParamDateEnd.Value = dtEnd
                    sCmd.Parameters.Add(sParamDateEnd)

                    Dim iCount As Integer = sCmd.ExecuteScalar
                    Return iCount
                End Using
            Catch ex As Exception
                uhe.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        '''     Fills either an IMMS40 or IMMSc Controller's Alarm list from a resultset in the database.
        ''' </summary>
        ''' <param name="idb"></param>
        ''' <param name="blnAll"></param>
        ''' <returns>Boolean True when successful or false when not</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAlarms(ByVal idb As IDbConnection, ByVal ctrl As IMSCore.CoreFramework.ControllerBase, ByVal blnAll As Boolean) As Boolean
            ' Reads a controller's alarms and appends them to ctrl.AlarmList instead of returning
            ' a list. Nothing here clears that list first, so repeated calls add to whatever it
            ' already holds. blnAll selects all alarms, or only those with NotReadFlag = 1. The
            ' per-field rules match fillAlarms, including the cutoff date, the null sentinels and
            ' the program-index fallback.
            Dim uhe As New UnexpectedExceptionHandler("GetAlarms")

            Dim dr As SqlClient.SqlDataReader = Nothing

            Try
                Dim strSQLCmd As String
                ' Build the SQL command
                If blnAll = True Then
                    ' The controller ID is concatenated into the SQL text in both branches; the
                    ' unread-only form adds one more condition.
                    strSQLCmd = "SELECT * FROM Alarms WHERE ControllerID=" & ctrl.ControllerID
                Else
                    strSQLCmd = "SELECT * FROM Alarms WHERE ControllerID=" & ctrl.ControllerID & " AND NotReadFlag = 1"
                End If

                ' The reader comes from GetDataReader on idb, and this method closes and disposes
                ' it in Finally whether the loop completes or fails.
                dr = GetDataReader(idb, strSQLCmd)

                While dr.Read


                    Dim al As CoreFramework.Alarm
                    ' check to see if controller
                    If TypeOf (ctrl) Is CoreFramework.ACCController Then ' this is an IMMSc
                        al = New CoreFramework.AlarmACC
                    Else ' this is an IMMS400
                        al = New CoreFramework.Alarm
                    End If

                    al.AlarmID = GetReaderItem(dr, "AlarmID", True, 0)
                    al.LocalID = GetReaderItem(dr, "LocalID", True, 0)
                    al.Controller = ctrl
                    al.AlarmType = GetReaderItem(dr, "Type", True, 0)


                    al.AlarmDate = GetReaderItem(dr, "Date", True, Nothing)
                    al.StartTime = GetReaderItem(dr, "StartTime", True, Nothing)
                    al.Duration = GetReaderItem(dr, "Duration", True, 0)
                    If GetReaderItem(dr, "CompleteFlag", True, False) Then
                        al.CompleteFlag = True
                    Else : al.CompleteFlag = False
                    End If
                    If GetReaderItem(dr, "NotReadFlag", True, False) Then
                        al.NotReadFlag = True
                    Else : al.NotReadFlag = False
                    End If

                    ' BController alarms are added at once; all other controllers take the ACC
                    ' path and are cast to AlarmACC.
                    If TypeOf (ctrl) Is CoreFramework.BController Then ' this is IMMS400, so add to list
                        al.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.boolValue
                        ctrl.AlarmList.Add(al)

                    Else ' this is an ACCController
                        Dim alacc As CoreFramework.AlarmACC = CType(al, CoreFramework.AlarmACC)
                        ' Values from GetReaderItem are assigned here without CInt; Option Strict
                        ' Off lets the conversion happen implicitly on assignment.
                        alacc.Mode_ACC = GetReaderItem(dr, "ACCModeCode", True, 0)
                        alacc.Reason_ACC = GetReaderItem(dr, "ACCReasonCode", True, 0)
                        alacc.Controller = ctrl
                        Try
                            alacc.FacepackFirmwareVersion = GetReaderItem(dr, "FacepackFirmwareVersion", True, 0)
                        Catch ex As Exception
                            uhe.HandleException(ex, True)
                        End Try
                        Try
                            alacc.FacepackEngineeringVersion = GetReaderItem(dr, "FacepackEngineeringVersion", True, 0)
                        Catch ex As Exception
                            uhe.HandleException(ex, True)
                        End Try

                        Try
                            alacc.AlarmDate = GetReaderItem(dr, "Date", True, Nothing)
                            alacc.EventDate_ACC = GetReaderItem(dr, "StartTime", True, Nothing)

                            alacc.Duration = GetReaderItem(dr, "Duration", True, 0)
                            ' This is the same cutoff rule as in fillAlarms: an event date before
                            ' the literal is replaced by AlarmDate, and StartTime follows it.
                            If alacc.EventDate_ACC < #1/1/2004# Then
                                alacc.StartTime = al.AlarmDate
                                alacc.EventDate_ACC = alacc.AlarmDate
                            End If
                        Catch ex As Exception
                            uhe.HandleException(ex, True)
                        End Try
                        ' This if is needed because alarm logtype and address were added late to identify faceplate or controller based
                        ' 'on log type in accs log we will ignore start time and duration however since it also 
                        'applies to new ims and acc
                        If Not dr.Item("LogType") Is DBNull.Value Then
                            alacc.LogType = GetReaderItem(dr, "LogType", True, 0)
                        Else
                            alacc.LogType = 3
                        End If


                        If Not dr.Item("Address") Is DBNull.Value Then
                            alacc.Address = GetReaderItem(dr, "Address", True, 0)
                        Else
                            alacc.Address = -1
                        End If

                        If Not dr.Item("AddressType") Is DBNull.Value Then
                            alacc.AddressType = GetReaderItem(dr, "AddressType", True, 0)
                        Else
                            alacc.AddressType = CoreFramework.AddressType.NotApplicable
                        End If


                        If Not dr.Item("ProgramIndex") Is DBNull.Value Then
                            alacc.ProgramIndex = GetReaderItem(dr, "ProgramIndex", True, 0)
                        Else
                            alacc.ProgramIndex = -1
                        End If
                        ' ctrl is cast to ACCController for the lookup. The index rule is the same
                        ' as in fillAlarms: a program number n is stored as n - 1 only when that
                        ' result falls from 1 to 5.
                        If alacc.ProgramIndex = -1 Then 'sometimes its set to -1 but has a ProgramID so check that and use it to get the program index
                            If Not dr.Item("ACCProgramID") Is DBNull.Value Then
                                Dim pid As Integer = GetReaderItem(dr, "ACCProgramID", True, 0)
                                If pid > 0 Then
                                    'need to get a program index!
                                    Dim i As Integer = GetProgramNumberFromID(CType(ctrl, IMSCore.CoreFramework.ACCController), pid)
                                    If i > 0 Then
                                        i -= 1
                                        If i > 0 And i < 6 Then
                                            alacc.ProgramIndex = i
                                        End If
                                    End If
                                End If

                            End If
                        End If

                        Dim iDescription As Integer
                        If Not dr.Item("ACCDescriptionCode") Is DBNull.Value Then
                            iDescription = GetReaderItem(dr, "ACCDescriptionCode", True, 0)
                        Else : iDescription = -1
                        End If
                        alacc.Description_ACC = iDescription

                        If Not dr.Item("SSGNumber") Is DBNull.Value Then
                            alacc.SSGNumber = GetReaderItem(dr, "SSGNumber", True, 0)
                        Else
                            alacc.SSGNumber = -1
                        End If

                        al.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.boolValue
                        ctrl.AlarmList.Add(al)

                    End If
                End While

                ' True means the reader was read to its end. The explicit False in the Catch block
                ' is the failure result.
                Return True
            Catch ex As Exception
                uhe.HandleException(ex, True)
                Return False

            Finally
                ' The reader is closed and disposed in nested Try blocks, so a failing Close is
                ' reported and Dispose still runs.
                Try
                    If dr IsNot Nothing Then
                        Try
                            dr.Close()
                        Catch ex As Exception
                            uhe.HandleException(ex, True)
                        End Try
                        dr.Dispose()
                    End If

                Catch ex As Exception
                    uhe.HandleException(ex, True)
                End Try

            End Try

        End Function
        ''' <summary>
        ''' Returns the ProgramIndex of the first program in ctlr.ProgramsList whose ProgramID
        ''' equals progID. If nothing matches, or after an exception the handler returns from, it
        ''' falls off the end and yields 0, which the alarm readers treat as not found.
        ''' </summary>
        Public Overloads Shared Function GetProgramNumberFromID(ByVal ctlr As CoreFramework.ACCController, ByVal progID As Integer) As Integer
            Dim uhe As New UnexpectedExceptionHandler("GetProgramNumberFromID")
            Try
                For Each lp As CoreFramework.ACCProgram In ctlr.ProgramsList
                    If lp.ProgramID = progID Then Return lp.ProgramIndex
                Next

            Catch ex As Exception
                uhe.HandleException(ex, True)
            End Try


        End Function
        ''' <summary>
        ''' Determines the controller's historical events from DB for a particular date.
        ''' </summary>
        ''' <param name="stDate"></param>
        ''' <param name="ctlrID"></param>
        ''' <param name="conn"></param>
        ''' <param name="blnTopRecord"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetControllerHistoricalEvents(ByVal stDate As DateTime, ByVal ctlrID As Integer, ByVal conn As SqlConnection, Optional ByVal blnTopRecord As Boolean = True) As DataTable


            ' Reads HistoricalEvents rows whose LocalID equals ctlrID and whose EventDate exactly
            ' equals stDate, sorted by start time. blnTopRecord is True by default and keeps only
            ' the earliest row. The function returns Nothing on failure.
            Try
                Dim strQuery As String
                Dim dtTableData As DataTable

                If blnTopRecord Then
                    ' stDate is written with the sortable pattern, the fixed year-month-day-T-time
                    ' form, so the SQL literal does not depend on regional date order. The time
                    ' part is included, so EventDate must match to the second.
                    strQuery = "SELECT Top 1 * FROM HistoricalEvents WHERE (LocalID =" & ctlrID & ") AND (EventDate = '" & Format(stDate, Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "') order by starttime asc"

                Else
                    strQuery = "SELECT * FROM HistoricalEvents WHERE (LocalID =" & ctlrID & ") AND (EventDate = '" & Format(stDate, Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "') order by starttime asc"
                End If


                Dim strConn As SqlConnection = conn
                Dim strCmd As New SqlClient.SqlCommand(strQuery, conn)
                strCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                ' The table is fetched by GetDataTable from the given connection and the query
                ' text built above.
                dtTableData = GetDataTable(strConn, strQuery)

                Return dtTableData


            Catch ex As Exception
                Dim uhe As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")
                uhe.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Copies the reader's current row into ctl.ETManualIrrigationDeficitRules. It never calls
        ''' Read, so the caller must already have moved dr onto a row. A Nothing reader or
        ''' controller makes it return with no changes.
        ''' </summary>
        Private Shared Sub fillSimFlowDeviationRules(ByVal dr As SqlClient.SqlDataReader, ByVal ctl As CoreFramework.ControllerBase)
            Try
                If dr Is Nothing Then Exit Sub
                If ctl Is Nothing Then Exit Sub
                ctl.ETManualIrrigationDeficitRules.ID = GetReaderItem(dr, "ID", True, 0)
                ' The last argument passed is True for the single-station and SSG mode columns and
                ' False for the three program-mode columns that follow.
                ctl.ETManualIrrigationDeficitRules.MaintenanceRadioManualSingleStationMode = GetReaderItem(dr, "MaintenanceRadioManualSingleStationMode", True, True)
                ctl.ETManualIrrigationDeficitRules.MaintenanceRadioManualSSGMode = GetReaderItem(dr, "MaintenanceRadioManualSSGMode", True, True)
                ctl.ETManualIrrigationDeficitRules.ICRManualSingleStationMode = GetReaderItem(dr, "ICRManualSingleStationMode", True, True)
                ctl.ETManualIrrigationDeficitRules.ManualOneStationMode = GetReaderItem(dr, "ManualOneStationMode", True, True)
                ctl.ETManualIrrigationDeficitRules.ManualProgramMode = GetReaderItem(dr, "ManualProgramMode", True, False)
                ctl.ETManualIrrigationDeficitRules.ICRManualProgramMode = GetReaderItem(dr, "ICRManualProgramMode", True, False)
                ctl.ETManualIrrigationDeficitRules.CustomManualProgramMode = GetReaderItem(dr, "CustomManualProgramMode", True, False)
            Catch ex As Exception
                ' A failure partway through leaves the fields read so far already set on the rules
                ' object, and the rest keep their earlier values.
                Dim uhe As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")
                uhe.HandleException(ex, True)
            End Try

        End Sub
    End Class
End Namespace
