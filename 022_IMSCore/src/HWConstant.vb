' Moves the database schema forward one step per version. Each UpdateNNN method on the partial
' DBVersionUpdate class opens the shared connection m_DBConn if it is closed. It then either drops
' a stored procedure and runs SQL text from the project resources, or, in Update186, adds
' Locations columns and runs two resource scripts. Finally it records its version through
' UpdatingDBVersion and returns that call's result. A failing SQL batch is reported to
' ehl.HandleException and skipped, while a failure outside the batch loop ends the step before the
' version is recorded. The two modules after it declare delegate types taking a ControllerBase,
' and enums whose alias members reuse existing numbers so other parts can use their own names.
Imports DraraRen

Partial Public Module SQLVersionUpdate
    Partial Public Class DBVersionUpdate

        ''' <summary>
        ''' Update186 records this value instead of a literal, so the constant and the newest update
        ''' step move together; every earlier step passes its own literal version text.
        ''' </summary>
        Public Const CURRENT_VERSION As String = "1.86"


#Region "v 1.79 Update"
        ''' <summary>
        ''' Drops spInsert_ETDataPoint if it exists, runs the spInsert_ETDataPoint resource batch by
        ''' batch and then records version 1.79. The return value is whatever UpdatingDBVersion
        ''' returns. If an exception reaches the outer Catch, no Return runs, so the function yields
        ''' Nothing. A failing batch does not stop the version from being recorded.
        ''' </summary>
        Function Update179() As String
            Try

                ' Only a Closed connection is reopened; an open m_DBConn is reused as is, and the
                ' same connection is shared by every update step.
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()

                Using cmd As New SqlClient.SqlCommand
                    ' Each command in the 1.79 to 1.85 steps uses the program-wide timeout instead
                    ' of the SqlCommand default.
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = m_DBConn
                    ' Repeats the earlier state check after the command is wired to the
                    ' connection, opening it only if it is closed at this point.
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    Dim cmdText As String = ""

                    ' The IF EXISTS guard turns the drop into a no-op when the procedure is
                    ' absent, so the step runs on databases with or without it; type P or PC
                    ' matches SQL and CLR stored procedures.
                    cmdText = "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[spInsert_ETDataPoint]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[spInsert_ETDataPoint]"
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    ' The drop has no handler of its own, so if it fails control jumps to the
                    ' outer Catch, and both the resource script and the version record are
                    ' skipped.
                    cmd.ExecuteNonQuery()

                    ' The procedure text comes from the project resources; an empty resource skips
                    ' the loop and the version is still recorded.
                    cmdText = My.Resources.spInsert_ETDataPoint
                    If Len(cmdText) > 0 Then
                        ' ExecuteNonQuery takes one batch at a time and GO is not T-SQL, so the
                        ' script is cut at each occurrence of the exact text GO; any GO inside a
                        ' statement is cut as well. RemoveEmptyEntries drops empty pieces, so
                        ' "xGOGOy" gives the two commands "x" and "y".
                        Dim SQL As String() = cmdText.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim sqlLine As String
                        For Each sqlLine In SQL
                            ' One command object serves every batch; only CommandText changes, and
                            ' the connection, timeout and Text command type stay as set above.
                            cmd.CommandText = sqlLine
                            Try
                                ' Each batch has its own handler, so a failed batch goes to
                                ' ehl.HandleException and the loop moves on to the next one.
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next sqlLine
                    End If
                End Using
                ' Reached once all batches have run, whether or not some failed.
                Return UpdatingDBVersion("1.79")
            Catch ex As Exception
                ' Catches failures in opening the connection, in the drop or in recording the
                ' version; after it the function ends without a Return and so returns Nothing.
                ehl.HandleException(ex, True)
            End Try
        End Function
#End Region

#Region "v 1.80 Update"
        ''' <summary>
        ''' Runs the same drop and the same spInsert_ETDataPoint resource as Update179, then records
        ''' 1.80. The IF EXISTS guard lets the drop succeed whether or not the 1.79 step left the
        ''' procedure in place.
        ''' </summary>
        Function Update180() As String
            Try

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()

                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = m_DBConn
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    Dim cmdText As String = ""

                    cmdText = "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[spInsert_ETDataPoint]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[spInsert_ETDataPoint]"
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    ' As in Update179, a failure here skips the resource batches and the 1.80
                    ' record alike.
                    cmd.ExecuteNonQuery()

                    cmdText = My.Resources.spInsert_ETDataPoint
                    If Len(cmdText) > 0 Then
                        Dim SQL As String() = cmdText.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim sqlLine As String
                        For Each sqlLine In SQL
                            cmd.CommandText = sqlLine
                            Try
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next sqlLine
                    End If
                End Using
                ' The stored version still moves forward by one step, even though the schema work
                ' matches 1.79.
                Return UpdatingDBVersion("1.80")
            Catch ex As Exception
                ' Same exit as the other steps: the error is reported and Nothing is returned.
                ehl.HandleException(ex, True)
            End Try
        End Function
#End Region

#Region "v 1.81 Update"
        ''' <summary>
        ''' Drops spGet_AlarmCounts and runs the Create_spGet_AlarmCounts resource, then records
        ''' 1.81, with the same open, batch and failure handling as Update179.
        ''' </summary>
        Function Update181() As String
            Try

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()

                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = m_DBConn
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    Dim cmdText As String = ""

                    ' The name inside OBJECT_ID and the one after DROP PROCEDURE must match for
                    ' the guard to protect the drop; both here are spGet_AlarmCounts.
                    cmdText = "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[spGet_AlarmCounts]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[spGet_AlarmCounts]"
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()

                    ' The resource name differs from the procedure name; the script inside decides
                    ' what is created.
                    cmdText = My.Resources.Create_spGet_AlarmCounts
                    If Len(cmdText) > 0 Then
                        Dim SQL As String() = cmdText.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim sqlLine As String
                        For Each sqlLine In SQL
                            cmd.CommandText = sqlLine
                            Try
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next sqlLine
                    End If
                End Using
                ' Records 1.81 after the batches, whatever their individual outcome.
                Return UpdatingDBVersion("1.81")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function
#End Region

#Region "v 1.82 Update"
        ''' <summary>
        ''' Does the same work as Update181 and records 1.82, so the alarm-count procedure is
        ''' dropped and the same resource is run again.
        ''' </summary>
        Function Update182() As String
            Try

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()

                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = m_DBConn
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    Dim cmdText As String = ""

                    ' Same drop text as Update181: on a database that takes both steps, whatever
                    ' 1.81 created is dropped here before the resource runs again.
                    cmdText = "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[spGet_AlarmCounts]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[spGet_AlarmCounts]"
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()

                    cmdText = My.Resources.Create_spGet_AlarmCounts
                    If Len(cmdText) > 0 Then
                        Dim SQL As String() = cmdText.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim sqlLine As String
                        For Each sqlLine In SQL
                            cmd.CommandText = sqlLine
                            Try
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next sqlLine
                    End If
                End Using
                ' Records 1.82 once the batches have run.
                Return UpdatingDBVersion("1.82")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function
#End Region

#Region "v 1.83 Update"
        ''' <summary>
        ''' Drops spClearAlarmsByController, runs the Create_spClearAlarmsByController resource and
        ''' records 1.83.
        ''' </summary>
        Function Update183() As String
            Try

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()

                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = m_DBConn
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    Dim cmdText As String = ""


                    ' Without the guard, dropping a missing procedure would raise an error, which
                    ' would end the step at the outer Catch before the version is recorded.
                    cmdText = "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[spClearAlarmsByController]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[spClearAlarmsByController]"
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()

                    ' An empty resource here still lets the 1.83 record go ahead, with only the
                    ' drop applied.
                    cmdText = My.Resources.Create_spClearAlarmsByController
                    If Len(cmdText) > 0 Then
                        Dim SQL As String() = cmdText.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim sqlLine As String
                        For Each sqlLine In SQL
                            cmd.CommandText = sqlLine
                            Try
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next sqlLine
                    End If
                End Using
                ' Records 1.83 through the shared connection.
                Return UpdatingDBVersion("1.83")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function
#End Region


#Region "v 1.84 Update"
        ''' <summary>
        ''' Drops spGetAlarmsByController, runs the Create_spGetAlarmsByController resource and
        ''' records 1.84.
        ''' </summary>
        Function Update184() As String
            Try

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()

                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = m_DBConn
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    Dim cmdText As String = ""


                    ' This guard names spGetAlarmsByController, which is a different procedure
                    ' from the spClearAlarmsByController handled in Update183.
                    cmdText = "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[spGetAlarmsByController]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[spGetAlarmsByController]"
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()

                    ' The batches in this resource run in their written order, each with its own
                    ' handler.
                    cmdText = My.Resources.Create_spGetAlarmsByController
                    If Len(cmdText) > 0 Then
                        Dim SQL As String() = cmdText.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim sqlLine As String
                        For Each sqlLine In SQL
                            cmd.CommandText = sqlLine
                            Try
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next sqlLine
                    End If
                End Using
                ' Records 1.84 once the loop ends.
                Return UpdatingDBVersion("1.84")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function
#End Region

#Region "v 1.85 Update"
        ''' <summary>
        ''' Drops spGet_AlarmCountsForRange, runs the Create_spGet_AlarmCountsForRange resource and
        ''' records 1.85.
        ''' </summary>
        Function Update185() As String
            Try

                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()

                Using cmd As New SqlClient.SqlCommand
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = m_DBConn
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    Dim cmdText As String = ""

                    ' The guard keeps a database that never had spGet_AlarmCountsForRange from
                    ' failing here.
                    cmdText = "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[spGet_AlarmCountsForRange]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[spGet_AlarmCountsForRange]"
                    cmd.CommandText = cmdText
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()

                    ' Supplies the new definition, which is split at GO and run piece by piece
                    ' like the other steps.
                    cmdText = My.Resources.Create_spGet_AlarmCountsForRange
                    If Len(cmdText) > 0 Then
                        Dim SQL As String() = cmdText.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim sqlLine As String
                        For Each sqlLine In SQL
                            cmd.CommandText = sqlLine
                            Try
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next sqlLine
                    End If
                End Using
                ' Records 1.85, the last step that passes a literal version.
                Return UpdatingDBVersion("1.85")
            Catch ex As Exception
                ehl.HandleException(ex, True)
            End Try
        End Function
#End Region

#Region "v 1.86 Update"
        ''' <summary>
        ''' Adds IPAddress, IPPort and ComPort to Locations through isColumnExist, then runs the
        ''' Alter_spInsert_Site3 and Alter_spUpdate_Site3 resources batch by batch and records
        ''' CURRENT_VERSION. Unlike the earlier steps, it drops nothing first: the resource scripts
        ''' run as written.
        ''' </summary>
        Function Update186() As String
            Try

                ' Declared at method level because it is reused by the two resource blocks outside
                ' the first Using.
                Dim cmdText As String = ""
                If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                Using cmd As New SqlClient.SqlCommand
                    ' Only this first command gets the program-wide timeout; the two resource
                    ' commands below keep the SqlCommand default of 30 seconds.
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    cmd.Connection = m_DBConn
                    ' Each column is added only when the table lacks it. IPAddress is CHAR(45), which
                    ' is long enough for the longest IPv6 text form with an embedded IPv4 address.
                    ' CHAR pads shorter values with trailing spaces.
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()

                    '
                    'Locations
                    '
                    isColumnExist("Locations", "IPAddress", "CHAR(45)")
                    ' The connection is reopened between column calls, so the next call finds it
                    ' open whatever the previous isColumnExist left.
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' The third argument gives the column's SQL type; IPPort and ComPort are both
                    ' INTEGER.
                    isColumnExist("Locations", "IPPort", "INTEGER")
                    If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                    ' ComPort is the last of the three Locations columns; all three are handled
                    ' before either stored procedure script runs.
                    isColumnExist("Locations", "ComPort", "INTEGER")

                End Using

                '
                'spInsert_Site3
                '
                cmdText = My.Resources.Alter_spInsert_Site3
                ' An empty Alter_spInsert_Site3 resource skips this block; the step still goes on
                ' to spUpdate_Site3 and the version record.
                If Len(cmdText) > 0 Then
                    Using cmd As New SqlClient.SqlCommand
                        ' No CommandTimeout is set here, and CommandType stays at its default of
                        ' Text.
                        cmd.Connection = m_DBConn
                        If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                        ' Same GO splitting as the earlier steps, so each piece runs as its own
                        ' batch.
                        Dim SQL As String() = cmdText.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim sqlLine As String
                        For Each sqlLine In SQL
                            cmd.CommandText = sqlLine
                            Try
                                ' A failed batch is reported and the loop goes on, as in the other
                                ' steps.
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next sqlLine
                    End Using
                End If

                '
                'spUpdate_Site3
                '
                cmdText = My.Resources.Alter_spUpdate_Site3
                ' Handled apart from the spInsert_Site3 block, so an empty resource in one does
                ' not affect the other.
                If Len(cmdText) > 0 Then
                    ' Created outside a Using block; the Finally below disposes it, which gives
                    ' the same lifetime as the Using form above.
                    Dim cmd As New SqlClient.SqlCommand
                    Try
                        cmd.Connection = m_DBConn
                        If m_DBConn.State = ConnectionState.Closed Then m_DBConn.Open()
                        ' This block splits on GO the same way, and its batches share the one
                        ' command object.
                        Dim SQL As String() = cmdText.Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
                        Dim sqlLine As String
                        For Each sqlLine In SQL
                            cmd.CommandText = sqlLine
                            Try
                                ' Each batch runs under its own handler, so one failure does not
                                ' stop the rest.
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                ehl.HandleException(ex, True)
                            End Try
                        Next sqlLine
                    Finally
                        ' Disposes the command whether the loop finishes or an exception leaves
                        ' the Try.
                        If cmd IsNot Nothing Then DirectCast(cmd, IDisposable).Dispose()
                    End Try
                End If

                ' Records "1.86" through CURRENT_VERSION. This is reached even if individual
                ' batches failed, as long as nothing escaped to the outer Catch.
                Return UpdatingDBVersion(CURRENT_VERSION)
            Catch ex As Exception
                ' Catches failures from opening the connection, the column calls or the version
                ' record; the function then returns Nothing.
                ehl.HandleException(ex, True)
            End Try
        End Function
#End Region

    End Class

End Module

''' <summary>
''' Delegate types for methods that take a ControllerBase, so callers can pass such a method around
''' or invoke it asynchronously.
''' </summary>
Public Module IMMSDelegates

    ''' <summary>
    ''' Matches any Sub taking just a ControllerBase.
    ''' </summary>
    Public Delegate Sub ControllerEmulatorDelegate(ByVal ctlr As CoreFramework.ControllerBase)
    ''' <summary>
    ''' Adds an EmulationOptions_e argument to the controller, so the target receives an emulation
    ''' choice along with it.
    ''' </summary>
    Public Delegate Sub AnalysisOverviewEmulatorDelegate(ByVal ctlr As CoreFramework.ControllerBase, ByVal emuOpt As ControllerEmulation.EmulationOptions_e)
End Module

''' <summary>
''' Members without an initializer take the previous member's number plus one, counting from 0.
''' Inserting a member in such a run therefore shifts every later number, which matters wherever
''' these values are stored or compared as numbers. Members written as Name = OtherMember share that
''' member's number, so comparisons treat them as equal, and ToString on a shared number may return
''' any of its names.
''' </summary>
Public Module IMMSEnums

    'new enums to designate which ACC program and flow calculation type to use when calculating analysis graph volumes
    'ACC Flow Designation Enum
    Public Enum ACCFlowDesignation_e
        ''' <summary>
        ''' Zero selects the learned flow; the other three members carry fixed written numbers, so
        ''' reordering the lines does not change them.
        ''' </summary>
        UseLearnedFlow = 0
        IgnoreFlowData = 65519
        FlowNotMonitored = 65520
        FlowNotLearned = 65535
    End Enum


    ''' <summary>
    ''' A is 0 and B is 1.
    ''' </summary>
    Public Enum ACCSensorPort_e
        A
        B
    End Enum

    ''' <summary>
    ''' Normally_Closed is 0 and Normally_On is 1.
    ''' </summary>
    Public Enum ACCPMVSettingType_e
        Normally_Closed 'this relay is off- potentially shutting down or has never been turned on. Toggled to ON when a station turns on and vice versa
        Normally_On 'this relay is on - normally pressurizing or no need to shutdown the system unless emergency occurs. Toggled to OFF when a station turns on and vice versa
    End Enum

    ''' <summary>
    ''' Minutes_e is 0 and Seconds_e is 1.
    ''' </summary>
    Public Enum ACCRuntimeResolution_e
        Minutes_e
        Seconds_e
    End Enum

    ''' <summary>
    ''' Once, Weekly, Monthly and Yearly are 0 to 3; None and Onetime are also 0, so a stored 0 may
    ''' read back under any of the three names.
    ''' </summary>
    Public Enum EnumNoteRecurrence
        Once
        Weekly
        Monthly
        Yearly
        ' Other spellings the other parts use for the same values
        [None] = Once
        Onetime = Once
    End Enum

    ''' <summary>
    ''' Starting at 1 makes each number equal the sensor's position, Sensor4 being 4; there is no
    ''' member for 0, which is the value of an unassigned variable of this type.
    ''' </summary>
    Public Enum EnumSensorNum
        Sensor1 = 1
        Sensor2
        Sensor3
        Sensor4    'fourth sensor
    End Enum

    ''' <summary>
    ''' Water_Filter is 0 and Non_Water_Filter is 3.
    ''' </summary>
    Public Enum OverviewFilter_e
        Water_Filter
        Alarm_Filter
        Notes_Filter
        Non_Water_Filter ' enable ability to filter non-water window
    End Enum

    ''' <summary>
    ''' none is 0; the aliases below map other names onto standard (1), alarm (2) and verification
    ''' (3).
    ''' </summary>
    Public Enum MenuType_e
        none
        standard
        alarm
        verification
        ' Other spellings the other parts use for the same values
        FolderMenu = standard
        IMMSItem = standard
        ItemMenu = alarm
        ItemMenuHome = standard
        RequestReport = verification
        SiteOrControllerAlarm = alarm
    End Enum

    ''' <summary>
    ''' eNoAlarm is 0 and the unnumbered members after it count up, so eAlarmSens1 is 1 and
    ''' eAlarmHubInterference is 8.
    ''' </summary>
    Public Enum EnumAlarmType
        eNoAlarm = 0
        eAlarmSens1   'newly added sensor alarms
        eAlarmSens2   'newly added sensor alarms
        eAlarmSens3   'newly added sensor alarms
        eAlarmIFFailure
        eAlarmHubFailure
        eAlarmStartIF  'IF Initiation Alarm
        eAlarmStartHub 'Hub Initiation Alarm
        eAlarmHubInterference 'enhancement 6: display alarm regarding hub interference(I or II receptions)
        ''' <summary>
        ''' The cleared sensor alarms sit 128 above the alarms of the same sensor: eAlarmSens1 is 1
        ''' and eAlarmSens1Clear is 129.
        ''' </summary>
        eAlarmSens1Clear = 129  'tfs3461 - network downlaods/upload required
        eAlarmSens2Clear = 130      'tfs3461 - network downlaods/upload required
        eAlarmSens3Clear = 131      'tfs3461 - network downlaods/upload required
        ''' <summary>
        ''' 132 has no member; 133 is written explicitly, so the run that follows counts on from it.
        ''' </summary>
        eAlarmHubCommunicating = 133    'tfs3461 - network downlaods/upload required
        ' Used by the other parts, each a value of its own
        HighTemperatureAdvisory
        ''' <summary>
        ''' HighTemperatureAdvisory follows 133 and so is 134; the six advisory members run from 134
        ''' to 139, ending at LowTemperatureAdvisoryCleared.
        ''' </summary>
        HighTemperatureAdvisoryCleared
        LowDOAdvisory
        LowDOAdvisoryCleared
        LowTemperatureAdvisory
        LowTemperatureAdvisoryCleared
    End Enum

    ''' <summary>
    ''' eSunday to eSaturday are 0 to 6, the same numbering as System.DayOfWeek; eEvenDay, eOddDay
    ''' and eIntervalDay follow as 7, 8 and 9.
    ''' </summary>
    Public Enum EnumDayNames
        eSunday
        eMonday
        eTuesday
        eWednesday
        eThursday
        eFriday
        eSaturday
        eEvenDay
        eOddDay
        eIntervalDay
        ''' <summary>
        ''' Jumps to 90, so 10 to 89 have no name.
        ''' </summary>
        eNeverDay = 90
    End Enum

    ''' <summary>
    ''' No_Controller is 0 and the others count up to Other_Controller at 7, with ACC_Controller at
    ''' 4 and ACCDecoder_Controller at 6.
    ''' </summary>
    Public Enum ControllerType_e
        No_Controller = 0
        SRC_Controller
        ICC_Controller
        ProC_Controller
        ACC_Controller
        eSRRCommand  'command set
        ACCDecoder_Controller
        Other_Controller
        ' Other spellings the other parts use for the same values
        ACC = ACC_Controller
        ACCDecoder = ACCDecoder_Controller
        ControllerType_ICC = ICC_Controller
        ControllerType_SRC = SRC_Controller
        ICC = ICC_Controller
        ''' <summary>
        ''' INVALID_CONTROLLER, None, NullEntry, Unknown and Unknown_e all equal No_Controller (0),
        ''' so these cannot be told apart by value.
        ''' </summary>
        INVALID_CONTROLLER = No_Controller
        [None] = No_Controller
        NullEntry = No_Controller
        [Other] = Other_Controller
        PROC = ProC_Controller
        SRC = SRC_Controller
        SRRCommander = eSRRCommand
        [Unknown] = No_Controller
        Unknown_e = No_Controller
    End Enum

    ''' <summary>
    ''' Hardwire is 0 and GPRS is 3.
    ''' </summary>
    Public Enum CommType_e
        Hardwire
        Modem
        TCPIP
        GPRS    'enable ability to communicate with controller over GPRS network
    End Enum

    ''' <summary>
    ''' AddNone_e is 0 and the Add alias below shares it. AddSite_e, AddController_e and
    ''' AddStations_e are 1, 2 and 3.
    ''' </summary>
    Public Enum IMMSAddType
        AddNone_e
        AddSite_e
        AddController_e
        AddStations_e
        ' Other spellings the other parts use for the same values
        [Add] = AddNone_e
        [Controller] = AddController_e
        controllerAdd = AddController_e
        IMMS_ADD_CONTROLLER = AddController_e
        [Site] = AddSite_e
        siteAdd = AddSite_e
        [Station] = AddStations_e
        stationAdd = AddStations_e
    End Enum

    ''' <summary>
    ''' None_e, System_e, Site_e and Controller_e carry the written numbers 0, 1, 2 and 4.
    ''' </summary>
    Public Enum IMMSCommandType_e
        None_e = 0
        System_e = 1
        Site_e = 2
        Controller_e = 4
        ' Used by the other parts, each a value of its own
        Commander
        ''' <summary>
        ''' Commander counts on from Controller_e and so is 5, which makes Manual 6, mSubRoutine 7,
        ''' outputx 8 and Synchro_e 9.
        ''' </summary>
        Manual
        mSubRoutine
        outputx
        Synchro_e
        ' Other spellings the other parts use for the same values
        [Controller] = Controller_e
        ''' <summary>
        ''' Every alias below equals one of the four written values: ControllerProgramming_e, Device
        ''' and mController are 4, and mUnknown is 0.
        ''' </summary>
        ControllerControl = Controller_e
        ControllerProgramming_e = Controller_e
        ControllerType = Controller_e
        [Device] = Controller_e
        IMMS_CONTROLLER = Controller_e
        IMMS_SITE = Site_e
        IMMS_SYSTEM = System_e
        mController = Controller_e
        mSite = Site_e
        msys = System_e
        mUnknown = None_e
        [Site] = Site_e
        SiteControl = Site_e
        SiteProgramming_e = Site_e
        SiteType = Site_e
        STSystem = System_e
        [System] = System_e
        SystemControl = System_e
        SystemProgramming_e = System_e
    End Enum

    ''' <summary>
    ''' DeleteSite_e is 0, one lower than AddSite_e in IMMSAddType, so add and delete choices do not
    ''' line up by number.
    ''' </summary>
    Public Enum IMMSDeleteType
        DeleteSite_e
        DeleteController_e
        DeleteStations_e
    End Enum

    ''' <summary>
    ''' NONE is 0, the ten HFS members are 1 to 10 and OTHER is 11.
    ''' </summary>
    Public Enum FlowMeterType_e
        NONE
        HFSFCT100  'naming convention: HFS full name is HFS__-___  where first 3 digits of type number is the size in mm and last three digits of type number is the nominal flow across the sensor measured in gallons per minute
        HFSFCT150
        HFSFCT158
        HFSFCT200
        HFSFCT208
        HFSFCT250
        HFSFCT258
        HFSFCT300
        HFSFCT308
        HFSFCT400
        OTHER
    End Enum

    ''' <summary>
    ''' Ignore is 0, Suspend is 1 and Pause is 2.
    ''' </summary>
    Public Enum eACCSensorResponse
        Ignore
        Suspend
        Pause
    End Enum

    ''' <summary>
    ''' ControllerGlobals is 0 and SafeNames is 9, with ten members in all.
    ''' </summary>
    Public Enum ControllerProperties_e
        ControllerGlobals
        ContactInformation
        ProgramNames
        StationAndSSGParameters
        PMVOperation
        SensorsAndOperation
        ProgramHeaders
        StationAndSSGRuntimes
        CustomManualPrograms
        SafeNames
    End Enum

    ''' <summary>
    ''' ControllerLevel is 0 and ProgramLevel is 1.
    ''' </summary>
    Public Enum ControllerPropertyLevel_e
        ControllerLevel
        ProgramLevel
    End Enum

    'Holds whether controller properties are exactly the same or not
    Public Enum ControllerPropertyComparisonResult_e
        ''' <summary>
        ''' Same is 0 and Different is 1.
        ''' </summary>
        Same
        Different
    End Enum

    'used in formcontrollersense
    Public Enum SensorResponse_e
        ''' <summary>
        ''' Report_Only is 0 and Shutdown_Site is 2.
        ''' </summary>
        Report_Only
        Shutdown_Controller
        Shutdown_Site
    End Enum

    'useage in formcontrollersense, site selection form, map database
    Public Enum SensorTypes_e
        ''' <summary>
        ''' None is 0 and Flow_Clik is 5.
        ''' </summary>
        None
        Rain_Clik
        Freeze_Clik
        Wind_Clik
        MWS
        Flow_Clik                   'flow clik sensor
    End Enum

    'odd & even day exclusion
    Public Enum OddEvenDayExclusion
        ''' <summary>
        ''' None, Odd and Even are 0, 1 and 2; each alias below equals one of these, so NotSet is 0
        ''' and NoWaterOnOddDAys is 1.
        ''' </summary>
        None
        Odd
        Even
        ' Other spellings the other parts use for the same values
        EvenDays = Even
        ExcludeEven = Even
        ExcludeOdd = Odd
        NoExclusion = [None]
        NotSet = [None]
        NoWaterOnEvenDays = Even
        NoWaterOnOddDAys = Odd
        OddDays = Odd
        UseEvenDays = Even
        UseNoCalendar = [None]
        UseOddDays = Odd
    End Enum

    Public Enum ControlUsage_e
        ''' <summary>
        ''' NormalMode is 0 and RetrieveMode is 1.
        ''' </summary>
        NormalMode
        RetrieveMode
    End Enum

    Public Enum RetrieveViewMode_e
        ''' <summary>
        ''' ActiveController is 0 and RetrievedController is 1; NotSet_e and Observe_e share the 0.
        ''' </summary>
        ActiveController
        RetrievedController
        ' Other spellings the other parts use for the same values
        CurrentOnly = ActiveController
        NotRetrieving = ActiveController
        NotSet_e = ActiveController
        Observe_e = ActiveController
        ProjectInformation = RetrievedController
        Retrieve = RetrievedController
        RetrieveView = RetrievedController
        Retrieving = RetrievedController
    End Enum

    Public Enum AnalysisType_e
        ''' <summary>
        ''' Flow is 0, WaterCost 1 and Time 2; OVERALL_MIN shares the 0 with Flow.
        ''' </summary>
        Flow
        WaterCost
        Time
        ' Other spellings the other parts use for the same values
        FLOW_TOTALS = Flow
        OVERALL_MIN = Flow
        TIME_ESTIMATES = Time
        WATER_COST = WaterCost
        WATER_COSTS = WaterCost
    End Enum

    ''' <summary>
    ''' The log type stored with an alarm that does not come from an ACC log.
    ''' </summary>
    Public Enum LogType
        ''' <summary>
        ''' The only member; a stored number other than 0 has no name in this enum.
        ''' </summary>
        eTwoWire = 0
    End Enum

    Public Enum SiteType_e
        ''' <summary>
        ''' ConventionalSite_e is 0 and AccSite_e is 1.
        ''' </summary>
        ConventionalSite_e
        AccSite_e
        ' Other spellings the other parts use for the same values
        ACC = AccSite_e
        Conventional = ConventionalSite_e
        SiteACC = AccSite_e
    End Enum

    Public Enum ScheduleMode
        weekday_sm
        odd_sm
        even_sm
        interval_sm
        ' Used by the other parts, each a value of its own
        Off
        ' Other spellings the other parts use for the same values
        Custom_Daily = weekday_sm
        ''' <summary>
        ''' weekday_sm, odd_sm, even_sm and interval_sm are 0 to 3, and Off follows as 4. Every
        ''' alias takes one of the first four numbers, so OddEvenXDay is 1 and Custom_Monthly is 3.
        ''' </summary>
        Custom_Monthly = interval_sm
        DayOfWeek = weekday_sm
        [Even] = even_sm
        EvenDays = even_sm
        [Interval] = interval_sm
        [Normal] = weekday_sm
        [Odd] = odd_sm
        OddDays = odd_sm
        OddEven = odd_sm
        OddEvenDay = odd_sm
        OddEvenXDay = odd_sm
        WaterInterval = interval_sm
        [Week] = weekday_sm
        Weekday = weekday_sm
    End Enum

    Public Enum IMMSMenuCommand_e

        ' no command selected
        None_e

        ' Navigate to
        NavToOverview_e
        ''' <summary>
        ''' None_e is 0 and the navigation commands are 1 to 4, with NavToAlarms_e at 2.
        ''' </summary>
        NavToAlarms_e
        NavToConfigureHardware
        NavToScheduling

        ' System Commands
        CommSystemDateTime_e
        ''' <summary>
        ''' The system commands run from 5 (CommSystemDateTime_e) to 13
        ''' (CommSystemRetrieveETandRainAccumulations_e).
        ''' </summary>
        CommSystemSeasonAdjust_e
        CommSystemRainOff_e
        CommSystemOnOff_e
        CommSystemSynch_e
        CommSystemReportModeAlarms_e
        CommSystemRetrieveAll_e
        CommSystemStopStations_e
        CommSystemRetrieveETandRainAccumulations_e

        ' Site Commands
        CommSiteDateTime_e
        ''' <summary>
        ''' The site commands run from 14 (CommSiteDateTime_e) to 25 (CommSiteSynch_e).
        ''' </summary>
        CommSiteSeasonAdjust_e
        CommSiteRainOff_e
        CommSiteOnOff_e
        CommSiteProgrammableOff_e
        CommSiteCancelProgrammableOff_e
        CommSiteStopIrrigation_e
        CommSiteReportModeAlarms_e
        CommSiteCommCheck_e
        CommSiteRetrieveAll_e
        CommSiteRetrieveSiteETandRainAccumulations_e
        CommSiteSynch_e

        ' Controller Commands
        CommControllerDateTime_e
        ''' <summary>
        ''' The controller commands run from 26 (CommControllerDateTime_e) to 57
        ''' (CommControllerRetrieveAll).
        ''' </summary>
        CommControllerContactInfo_e
        CommControllerSeasonAdjust_e
        CommControllerRainOff_e
        CommControllerProgrammableOff_e
        CommControllerCancelProgrammableOff_e
        CommControllerSetPauseMode_e
        CommControllerCancelPauseMode_e
        CommControllerClearDisplayMessages_e
        CommControllerOnOff_e
        CommControllerSynch_e
        CommControllerRunProgram_e
        CommControllerRunStation_e
        CommControllerStopStations_e
        CommControllerRepair_e
        CommControllerResetSensors_e
        CommControllerStartCustomManual_e
        CommControllerRunCustomManual_e
        CommControllerSendCustomManual_e
        CommControllerRetrieveCustomManual_e
        CommControllerGetCurrentFlow_e
        CommControllerGetFlowDetailData_e
        CommControllerReportModeAlarms
        CommControllerReportActivityStatus
        CommControllerRetrieveETandRainAccumulations
        CommControllerConfigure_e
        CommControllerConfigureFlowSensor_e
        CommControllerConfigureFlowSensorAndSensorOperation_e
        CommControllerSendETSensorConfiguration_e
        CommControllerCommCheck_e
        CommControllerRetrieveAlarmsAndStatus
        CommControllerRetrieveAll

        ' Add New Entity
        AddSite_e
        ''' <summary>
        ''' AddSite_e, AddController_e and AddStations_e are 58, 59 and 60 here but 1, 2 and 3 in
        ''' IMMSAddType, so the two enums cannot be converted by number.
        ''' </summary>
        AddController_e
        AddStations_e

        ' Delete Current Entity
        DeleteSite_e
        ''' <summary>
        ''' The delete commands are 61 to 63, while IMMSDeleteType numbers the same names 0 to 2.
        ''' </summary>
        DeleteController_e
        DeleteStations_e

        ' Alarm entits
        ViewAlarms
        ''' <summary>
        ''' ViewAlarms is 64, and this run ends at CommAutoSync_e with 69.
        ''' </summary>
        ClearAlarms
        Verification
        CommControllerSendCustomManuals_e
        ControllerReport                'display controller report
        CommAutoSync_e
        ' Used by the other parts, each a value of its own
        AcknowledgeAlarm
        ''' <summary>
        ''' AcknowledgeAlarm counts on from CommAutoSync_e as 70, so this run goes up by one per
        ''' line to WeatherSenDayOff at 177.
        ''' </summary>
        [Add]
        Add_
        Add_Flow_Alarm
        AddEquipment
        [Advance]
        AWT
        btnAddSensor
        btnAllMasterON
        btnAllMasterONSys
        btnClearAllET_SiteHiFlowLock_SensorDeviceAlerts
        btnClearAllFaults
        btnClearETHiFlowMP
        btnClearSiteHiFlow
        btnClickDoorLatch
        btnCntrlProgAdvance
        btnCntrlReadCurrents
        btnCntrSetClockBy
        btnCntrVarySystemVoltage
        btnCommStat
        btnDiagFlow
        btnDiagnostic
        btnEnableET
        btnEnableFlow
        btnEnablePressure
        btnEnableSensor
        btnFloMV
        btnHIstop
        btnImmediate
        btnMasterVOnOFF
        btnPurgeSystem
        btnResetPumpDelay
        btnRTuploadAll
        btnRTuploading
        btnSetAlert
        btnSetClock
        btnSetStartTime
        btnShowFlowPoints
        btnSiteClearFaults
        btnSiteLockOffDays
        btnSiteReadCurrents
        BypassPoint
        Calculate_All
        Calibration
        [Cancel]
        ClearField
        CManage
        Communicate
        ControllerFlowTotals
        CutTraffic
        CutTrafficWithExceptions
        [Delete]
        DeleteDevice
        DeleteEquipment
        DisplayChannelTiming
        DisplayRationData
        DisplayStationTiming
        ExportConfig
        Flow_Override
        FlowCmd
        FlowConfig
        GetNewStation
        GetNewStationExpert
        ImportConfig
        MasterValveCancel
        MoistureSensorOverrideCancel
        NOTMaster
        OneValveMonitorCancel
        OneValveNormalCancel
        PreExpertControllerCmd
        PreExpertStationCmd
        PrintConfig
        ProgramValveCancel
        PumpStartCancel
        PumpStopCancel
        RainStatus
        ReadDeviceTiming
        ReadDynamicStatus2
        ReadFuseStatus
        ReadProgramStepTiming
        ReadSiteFlow
        ReadStationTiming
        ReadStationType
        ReadStatus
        ReadWhoHasSWFW
        RepeatLastCommand
        RestoreTraffic
        RetrieveHistoricalAlarms
        RetrieveHistoricalData
        RetrieveHistoricalData_FirstPass
        RetrieveHistoricalData_SecondPass
        RetrieveHistoricalEventData
        ReturnToService
        SensorInput
        SetContrast
        SetDeviceTiming
        SetReleaseSWFW
        [Signature]
        SmartFlow
        StartNewController
        StartNewSite
        StationAdjCmd
        SuppressRainShutdown
        Sync_Now
        TestValve
        ViewSettings
        WaterBudget
        WeatherSenDayOff
        ' Other spellings the other parts use for the same values
        ACC_FLOW_SENSOR_CONFIG = CommControllerConfigureFlowSensor_e
        Add_Controller = AddController_e
        Add_Site = AddSite_e
        Add_Station = AddStations_e
        ''' <summary>
        ''' Aliases take their target's number, so Add_Controller, AddController and NEW_CONTROLLER
        ''' are all 59.
        ''' </summary>
        AddController = AddController_e
        AddSite = AddSite_e
        AddStation = AddStations_e
        AlarmInfo = AcknowledgeAlarm
        Alarms = ViewAlarms
        Breikeeper = CommSiteCommCheck_e
        btnAllStop = CommSiteOnOff_e
        btnAllStopACC = CommControllerStopStations_e
        btnAllStopSys = CommSystemStopStations_e
        btnClearETFault = CommControllerResetSensors_e
        btnCntrlCommOnOff = CommControllerOnOff_e
        btnCntrLockOffDays = WeatherSenDayOff
        btnCntrlOffDays = CommControllerProgrammableOff_e
        btnCntrlSeasonalAdjust = CommControllerSeasonAdjust_e
        btnCntrReqTest = CommControllerCommCheck_e
        btnCntrSetClockTo = CommControllerDateTime_e
        btnDiagProgram = CommControllerRunProgram_e
        btnDiagStation = CommControllerRunStation_e
        btnGoOut = CommSiteRainOff_e
        btnGOut1 = CommSystemRainOff_e
        btnGOut2 = CommSiteProgrammableOff_e
        btnGOut3 = CommSystemOnOff_e
        btnPOut2 = CommSiteSeasonAdjust_e
        btnReadFloMV = CommControllerGetCurrentFlow_e
        btnSeasonalAdjust = CommSystemSeasonAdjust_e
        btnSyncAddr = CommSystemSynch_e
        btnSynch = CommAutoSync_e
        CancelControllerOffDays = CommControllerCancelProgrammableOff_e
        CancelPause = CommControllerCancelPauseMode_e
        Cancels = CommSiteCancelProgrammableOff_e
        CancelSiteOffDays = CommSiteCancelProgrammableOff_e
        ClearAlarm = ClearAlarms
        ClearMessages = CommControllerClearDisplayMessages_e
        CommCheck = CommControllerCommCheck_e
        Configuration = ViewSettings
        ControllerEntityEditor = CommControllerOnOff_e
        ControllerETRain = CommControllerRetrieveETandRainAccumulations
        ControllerOffDays = CommControllerProgrammableOff_e
        ControllerOnOff = CommControllerOnOff_e
        ControllerRainOff = CommControllerRainOff_e
        ControllerSetDateTime = CommControllerDateTime_e
        ControllerSynchronize = CommControllerSynch_e
        ContSeasonAdjust = CommControllerSeasonAdjust_e
        CRepair = CommControllerRepair_e
        CurrentFlow = CommControllerGetCurrentFlow_e
        CurrentFLowDetailData = CommControllerGetCurrentFlow_e
        Delete_Controller = DeleteController_e
        Delete_site = DeleteSite_e
        Delete_Station = DeleteStations_e
        DeleteController = DeleteController_e
        DeleteSite = DeleteSite_e
        DeleteStation = DeleteStations_e
        FlowDetail = CommControllerGetFlowDetailData_e
        FLowDetailData = CommControllerGetFlowDetailData_e
        NEW_CONTROLLER = AddController_e
        Overview = NavToOverview_e
        [Pause] = CommControllerSetPauseMode_e
        PauseIrrigation = CommControllerSetPauseMode_e
        ProgramDayOff = CommControllerProgrammableOff_e
        Programming = NavToScheduling
        ProgramRun = CommControllerRunProgram_e
        Pump = CommSiteRainOff_e
        RainOff = CommSystemRainOff_e
        ResetSensors = CommControllerResetSensors_e
        RESPONSE_RUN_CUSTOM_MANUAL = CommControllerSendCustomManuals_e
        RESPONSE_RUN_CUSTOM_RESPONSE = CommControllerRunCustomManual_e
        RESPONSE_RUN_PROGRAM = CommControllerRunProgram_e
        RESPONSE_SEND_CUSTOM_MANUAL = CommControllerSendCustomManual_e
        ResumeIrrigation = CommControllerCancelPauseMode_e
        RunProgram = CommControllerRunProgram_e
        RunStation = CommControllerRunStation_e
        SEND_ALL_SETTINGS = CommControllerConfigure_e
        SetControllerGlobals = CommControllerConfigure_e
        SetDateTime = CommControllerDateTime_e
        SetSiteDateTime = CommSiteDateTime_e
        SiteACCOnOff = CommSiteOnOff_e
        SiteCommCheck = CommSiteCommCheck_e
        SiteOffDays = CommSiteProgrammableOff_e
        SiteOnOff = CommSiteOnOff_e
        SiteRainOff = CommSiteRainOff_e
        SiteSeasonAdjust = CommSiteSeasonAdjust_e
        SiteSetDateTime = CommSiteDateTime_e
        SiteStopIrrigation = CommSiteStopIrrigation_e
        SiteStopStations = CommSiteStopIrrigation_e
        SiteSynchronize = CommSiteSynch_e
        START_SYSTEM = CommAutoSync_e
        StartCustomManual = CommControllerStartCustomManual_e
        StationRun = CommControllerRunStation_e
        [STOP] = CommControllerStopStations_e
        StopIrrigation = CommControllerStopStations_e
        Synchronize_e = CommAutoSync_e
        SyncroController = CommControllerSynch_e
        SyncroSite = CommSiteSynch_e
        SystemOnOff = CommSystemOnOff_e
        SystemSeasonAdjust = CommSystemSeasonAdjust_e
        SystemSetDateTime = CommSystemDateTime_e
        SystemStopStations = CommSystemStopStations_e
        SystemSynchronize = CommSystemSynch_e
        ViewOverview = NavToOverview_e
        ViewPrograms = NavToScheduling
        WeatherSenDayOn = CommControllerCancelProgrammableOff_e
    End Enum

    'retrieve station/SSG control mode
    Public Enum RetrieveStationSSGDisplayType_e
        ''' <summary>
        ''' NoSelection, AllStations and BasicSettings all equal Both (0), so making no selection
        ''' means the same as choosing both.
        ''' </summary>
        Both
        StationParameters
        SSGParameters
        ' Other spellings the other parts use for the same values
        AllStations = Both
        BasicSettings = Both
        NoSelection = Both
        RetrieveSSGParameters = SSGParameters
        RetrieveSSGStations = SSGParameters
        RetrieveStations = StationParameters
        [Station] = StationParameters
    End Enum
    '
    ' ACC Program Summary
    '
    Public Enum ACCSeasonAdjustMode
        ''' <summary>
        ''' ControllerLevelSeasonAdjust_e is 0 and ProgramLevelSeasonAdjust_e is 1; UseGlobal and
        ''' UseLocalValue share those numbers.
        ''' </summary>
        ControllerLevelSeasonAdjust_e      'Season Adjust - Color Code
        ProgramLevelSeasonAdjust_e      'Season Adjust - Mode Code
        ' Other spellings the other parts use for the same values
        GlobalSetting = ControllerLevelSeasonAdjust_e
        UseGlobal = ControllerLevelSeasonAdjust_e
        UseLocalValue = ProgramLevelSeasonAdjust_e
    End Enum
    '
    ' IMMS Table Enumeration (used with Sync Service)
    ' NOTE: TableType type must be 28 or less (due to current keyword compartment)
    '
    Public Enum TableType
        ''' <summary>
        ''' The 23 table members run from Systems_tt_e at 0 to ACCFlowTotals_tt_e at 22, within the
        ''' limit of 28 noted above, which leaves 23 to 28 for six more.
        ''' </summary>
        Systems_tt_e
        Controllers_tt_e
        Sites_tt_e
        OffDates_tt_e
        Notes_tt_e
        Events_tt_e
        Alarm_tt_e
        NonWaterWindow_tt_e
        Programs_tt_e
        Stations_tt_e
        RunTimes_tt_e
        StartTimes_tt_e
        SSGs_tt_e
        CustMans_tt_e
        CustMansEvents_tt_e
        ACCNonWaterWindow_tt_e
        RunTimesSSGs_tt_e
        ACCSensors_tt_e
        ACCSensorResponses_tt_e
        SSGMembers_tt_e
        FlowSensors_tt_e
        Maps_tt_e
        ACCFlowTotals_tt_e
        ' Other spellings the other parts use for the same values
        SMMapReference = Maps_tt_e
        ''' <summary>
        ''' SMMapReference, SMMapReferences, Maps, SMMapList and tblMap all equal Maps_tt_e, which
        ''' is 21.
        ''' </summary>
        SMMapReferences = Maps_tt_e
        [Alarm] = Alarm_tt_e
        eAlarmSensor = ACCSensorResponses_tt_e
        eController = Controllers_tt_e
        eFlowMeterTable = FlowSensors_tt_e
        eRuntime = RunTimes_tt_e
        eSensor = ACCSensors_tt_e
        eSite = Sites_tt_e
        eSSG = SSGs_tt_e
        eSSGRuntime = RunTimesSSGs_tt_e
        eStation = Stations_tt_e
        Maps = Maps_tt_e
        NonWaterWindow = NonWaterWindow_tt_e
        Note_tt = Notes_tt_e
        OverviewRuntimes = RunTimes_tt_e
        RuntimesSSGs_O = RunTimesSSGs_tt_e
        RuntimeSta = RunTimes_tt_e
        SMMapList = Maps_tt_e
        SSGRuntimes = RunTimesSSGs_tt_e
        SSGs_O = SSGs_tt_e
        [Station] = Stations_tt_e
        tblMap = Maps_tt_e
    End Enum

End Module
