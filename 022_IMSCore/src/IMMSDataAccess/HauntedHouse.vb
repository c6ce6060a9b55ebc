' Loads a system's whole object graph from an OleDb or SQL Server database into an IMMSSystem: the
' single systems row, then its sites, each site's controllers, and each controller's stations,
' programs, runtimes, start times, alarms, sensors, groups, manuals, flow data and non-water
' windows. ExploreSystemTable is the entry point. It calls LoadSites, which calls LoadControllers
' per site, which hands each filled controller to a BumpInTheNight instance that reads whole child
' tables once and then filters them per controller by ControllerID. Legacy flow-unit and cost
' settings come from the registry, and when the stored unit is unknown and the user picks a
' different one, flows are converted only after everything is loaded. Objects with no stored ID
' take the next value from the system's per-table counters, which ExploreSystemTable seeds through
' PopulateNextIDs before any loader runs, and loaded objects are marked Unmodified.
Option Explicit On
Imports System.Collections.Generic
Imports System.Data
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports System.Windows.Forms
Imports IMMSEnums
Imports AccServerCore
Imports AccServerCore.AccCoreFramework
Imports GenericCommManager
Imports L337Toolkit

Namespace IMMSDataAccess
''' <summary>
''' Reads one system and its children into memory; each public loader takes the open connection and
''' the parent object it fills. The sqlZomby and ueh fields are created in the constructor and
''' shared by the instance loaders, while the Shared CheckForLegacyFlowUnits builds its own handler
''' because it has no instance.
''' </summary>
Public Class HauntedHouse
    Dim sqlZomby As ZombieIsland
    Const REGSUBKEY_ROOT As String = "Software"
    ''' <summary>
    ''' HKLM path read by both legacy registry readers; each opens its Settings subkey by name
    ''' beneath this path instead of using REGSUBKEY_SETTINGSSUB.
    ''' </summary>
    Const REGSUBKEY_IMMS As String = "Software\GarviNia\IMMS"
    Const REGSUBKEY_DEBUG As String = "Software\GarviNia\IMS Development"
    Const REGSUBKEY_SETTINGS As String = "Software\GarviNia\IMMS"
    Const REGSUBKEY_SETTINGSSUB As String = "Software\GarviNia\IMMS\Settings"
    Const REGSUBKEY_SECURITY As String = "Software\GarviNia\IMMS\Security"

    Dim ueh As UnexpectedExceptionHandler

    ''' <summary>
    ''' Each instance gets its own data helper and exception handler; BumpInTheNight creates a
    ''' separate HauntedHouse of its own only to reach the non-water-window loaders.
    ''' </summary>
    Sub New()
        sqlZomby = New ZombieIsland()
        ueh = New UnexpectedExceptionHandler("IMMSDataAccess")
    End Sub

    ''' <summary>
    ''' Reads one named value from a key that is already open. An empty name yields Nothing without
    ''' touching the key. Any exception, including the one raised when rkey is Nothing, goes to the
    ''' handler, and if the handler returns, the function ends without a Return and so yields
    ''' Nothing, which the callers treat like a missing value.
    ''' </summary>
    Private Function QueryRegistry(ByVal rkey As RegistryKey, ByVal keyvalue As String) As Object
        Dim retv As Object
        Try
            If Len(keyvalue) = 0 Then
                Return Nothing
            End If
            retv = rkey.GetValue(keyvalue)
            Return retv
        Catch e As Exception
            Me.ueh.HandleException(e, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns the flow unit kept under the registry Settings key, or GPM when the value is missing
    ''' or will not convert. The keys are opened read-only. If an open throws, the exception is
    ''' swallowed before GPM is assigned, and the function returns the enum's zero value.
    ''' </summary>
    Private Function GetLegacyWaterFlowUnits() As ControllerEmulation.FlowUnit_e
        Dim v As Object
        Dim pcf As FlowUnit_e
        Try

            Dim rKey As RegistryKey = Registry.LocalMachine.OpenSubKey(REGSUBKEY_IMMS, False)

            ' The result is set to GPM before the key check, so a missing IMMS key also gives GPM
            ' rather than the enum's zero value.
            GetLegacyWaterFlowUnits = FlowUnit_e.GPM
            If Not rKey Is Nothing Then
                ' The Settings child is opened from rKey before the parent handle is closed; a
                ' child RegistryKey stays usable after its parent closes, and rKey now refers to
                ' Settings or to Nothing when that subkey is absent.
                Dim pKey As RegistryKey = rKey
                rKey = rKey.OpenSubKey("Settings")
                pKey.Close()
                pcf = FlowUnit_e.GPM
                v = QueryRegistry(rKey, "WaterFlowSetting")
                If Not v Is Nothing Then
                    Try
                        ' A value that cannot convert throws here; pcf then still holds GPM and
                        ' the Finally block stores that as the result.
                        pcf = CType(v, FlowUnit_e)
                    Catch e As Exception
                    Finally
                        GetLegacyWaterFlowUnits = pcf
                    End Try
                End If
                ' Closes the Settings handle only when it was found; the parent was closed
                ' already.
                If Not rKey Is Nothing Then rKey.Close()

            End If
        Catch e As Exception

        End Try
    End Function

    ''' <summary>
    ''' Copies water cost, cost unit size and baud rate from the Settings registry subkey onto the
    ''' system. Each value follows one pattern: present and convertible is used, present but
    ''' unconvertible falls through to the Finally block with a fallback, absent sets a fixed
    ''' default. When the IMMS key itself is missing nothing is written, so the system keeps the
    ''' values it already had.
    ''' </summary>
    Private Sub GetLegacySettings(ByVal priam As IMSCore.CoreFramework.IMMSSystem)
        Dim wc As Single
        Dim wcu As Single
        Try
            Dim rKey As RegistryKey = Registry.LocalMachine.OpenSubKey(REGSUBKEY_IMMS, False)

            If Not rKey Is Nothing Then
                Dim pKey As RegistryKey = rKey
                rKey = rKey.OpenSubKey("Settings")
                pKey.Close()
                Dim bps As Integer = 1200
                Dim pcf As FlowUnit_e = FlowUnit_e.GPM
                Dim v As Object = QueryRegistry(rKey, "WaterFlowSetting")
                If Not v Is Nothing Then
                    Try
                        pcf = CType(v, FlowUnit_e)
                    Catch e As Exception
                    End Try

                End If
                v = QueryRegistry(rKey, "WaterFlowUnitCost")
                If Not v Is Nothing Then
                    Try
                        ' If the conversion throws, wc keeps its initial 0, so the Finally block
                        ' still writes a cost of 0.
                        wc = CType(v, Single)
                    Catch e As Exception
                    Finally
                        priam.WaterCost = wc

                    End Try
                Else
                    priam.WaterCost = 0
                End If
                v = QueryRegistry(rKey, "WaterFlowUnitSize")
                If Not v Is Nothing Then
                    Try
                        wcu = CType(v, Single)
                    Catch e As Exception
                    Finally
                        ' CInt rounds the Single to the nearest even integer on a half, e.g. 2.5
                        ' becomes 2 and 3.5 becomes 4, before it is stored as the unit size; an
                        ' unconvertible value leaves wcu at 0.
                        priam.WaterCostUnitSize = CInt(wcu)
                    End Try
                Else
                    priam.WaterCostUnitSize = 0
                End If
                v = QueryRegistry(rKey, "BaudRate")
                If Not v Is Nothing Then
                    Try
                        bps = CType(v, Integer)
                    Catch e As Exception
                        ' A stored value that cannot become an Integer resets bps to 1200 here;
                        ' the Finally block then writes whichever value bps holds, so a missing or
                        ' bad value both end as 1200.
                        bps = 1200
                    Finally
                        priam.BaudRateFromRegistry = bps
                    End Try
                Else
                    priam.BaudRateFromRegistry = bps
                End If
                ' Reached only when the IMMS key existed; any failure before this point goes to
                ' the outer handler with the Settings handle still open.
                rKey.Close()
            End If
        Catch e As Exception
            Me.ueh.HandleException(e, True)
        End Try
    End Sub
    ''' <summary>
    ''' THIS FUNCTION CHECKS THE DATA ASSOCIATED WITH A SYSTEM TO SEE IF IT 
    ''' IS VIABLE. WITH DB UPGRADES IN VERSION EARLIER THAN 1.8 JUST ADDING
    ''' A SYSTEM DIDN'T MEAN YOU WOULAD HAVE DATA. THIS FUNCTION IS USED 
    ''' TO CHECK PROPERTIES AND SEE IF THEY ARE OK IF NOT SOMETHING IS DONE
    ''' TO CORRECT THEM.
    ''' </summary>
    ''' <param name="priam"></param>
    ''' <param name="idb"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckForLegacyFlowUnits(ByRef priam As IMSCore.CoreFramework.IMMSSystem, _
                                                   ByRef idb As IDbConnection) As Boolean

        ' Being Shared, the function cannot use the instance ueh and creates a handler of its own.
        Dim ueh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
        ' One timestamp is taken up front so every log row written below carries the same
        ' ChangeDate.
        Dim UpdateTime As Date = Now
        ' retv stays False unless the whole conversion block below is reached and finished.
        Dim retv As Boolean

        Try

            ' Conversion is only considered when the loaded system unit is GPM; any other unit
            ' returns False without touching the database.
            If priam.WaterFlowUnit = FlowUnit_e.GPM Then
                ' Val reads the leading number of the version text, e.g. "1.05" gives 1.05 and
                ' "1.1b" gives 1.1; text with no leading digits gives 0, which also passes the
                ' test below.
                Dim version As Double = Val(IMMSTools._currentDBVersion)
                Dim fs As String
                Dim sql As String
                ' On databases at or below 1.1, Locations, Controllers and Stations are each
                ' remapped in two steps, code 1 to 0 and then code 2 to 1. The order matters:
                ' doing 2 to 1 first would let the 1 to 0 step catch those rows too, so a row
                ' holding 2 would end at 0 instead of 1.
                If version <= 1.1 Then
                    ' DO THE CONVERSION
                    ' THIS OCCURS IN LESS THAN 1.1 b/c WE DID NOT EVEN CONSIDER FLOW LEVEL OF METRIC
                    ' AND WE COULD ACTUALLY POST CORRECT BUT INFINITELY PRECISE VALUES
                    Dim comm As New System.Data.OleDb.OleDbCommand()
                    ' Each table step has its own Try, so a failed update or log insert is handed
                    ' to the handler and the remaining steps still run.
                    Try
                        comm.CommandText = "Update Locations Set WaterFlowUnits = 0 where WaterFlowUnits = 1 "
                        comm.CommandType = System.Data.CommandType.Text
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.ExecuteNonQuery()
                        ' Join builds the VALUES list from the quoted timestamp, the quoted table
                        ' name, the old code and the new code, e.g. '<timestamp>', 'Locations', 1,
                        ' 0; the timestamp text follows the current culture's date format.
                        fs = Join(New Object() {"'" & UpdateTime & "'", "'Locations'", 1, 0}, ", ")
                        sql = "INSERT INTO [FlowUnitsChangeLog] ([ChangeDate], [TableName], [OldUnits], [NewUnits]) " & _
                                " VALUES (" & fs & ")"
                        comm.CommandText = sql
                        comm.CommandType = CommandType.Text
                        comm.Connection = CType(idb, OleDbConnection)
                        ' A log row is written only after its update succeeds, because an update
                        ' failure jumps straight to the Catch.
                        comm.ExecuteNonQuery()
                    Catch ee As Exception
                        ueh.HandleException(ee, True)
                    End Try
                    Try
                        ' Second step for Locations; rows that held 1 before are already 0, so
                        ' only rows that held 2 change here.
                        comm.CommandText = "Update Locations Set WaterFlowUnits = 1 where WaterFlowUnits = 2 "
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.CommandType = System.Data.CommandType.Text
                        comm.ExecuteNonQuery()

                        fs = Join(New Object() {"'" & UpdateTime & "'", "'Locations'", 2, 1}, ", ")
                        sql = "INSERT INTO [FlowUnitsChangeLog] ([ChangeDate], [TableName], [OldUnits], [NewUnits]) " & _
                                " VALUES (" & fs & ")"
                        comm.CommandText = sql
                        comm.CommandType = CommandType.Text
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.ExecuteNonQuery()

                    Catch ee As Exception
                        ueh.HandleException(ee, True)
                    End Try

                    Try
                        ' Same two-step remap and logging, now for Controllers.
                        comm.CommandText = "Update Controllers Set WaterFlowUnits = 0 where WaterFlowUnits = 1 "
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.CommandType = System.Data.CommandType.Text

                        comm.ExecuteNonQuery()
                        fs = Join(New Object() {"'" & UpdateTime & "'", "'Controllers'", 1, 0}, ", ")
                        sql = "INSERT INTO [FlowUnitsChangeLog] ([ChangeDate], [TableName], [OldUnits], [NewUnits]) " & _
                                " VALUES (" & fs & ")"
                        comm.CommandText = sql
                        comm.CommandType = CommandType.Text
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.ExecuteNonQuery()
                    Catch ee As Exception
                        ueh.HandleException(ee, True)
                    End Try
                    Try
                        comm.CommandText = "Update Controllers Set WaterFlowUnits = 1 where WaterFlowUnits = 2 "
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.CommandType = System.Data.CommandType.Text

                        comm.ExecuteNonQuery()
                        fs = Join(New Object() {"'" & UpdateTime & "'", "'Controllers'", 2, 1}, ", ")
                        sql = "INSERT INTO [FlowUnitsChangeLog] ([ChangeDate], [TableName], [OldUnits], [NewUnits]) " & _
                                " VALUES (" & fs & ")"
                        comm.CommandText = sql
                        comm.CommandType = CommandType.Text
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.ExecuteNonQuery()
                    Catch ee As Exception
                        ueh.HandleException(ee, True)
                    End Try
                    Try
                        ' Same two-step remap and logging for Stations, the last table.
                        comm.CommandText = "Update Stations Set WaterFlowUnits = 0 where WaterFlowUnits = 1 "
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.CommandType = System.Data.CommandType.Text

                        comm.ExecuteNonQuery()
                        fs = Join(New Object() {"'" & UpdateTime & "'", "'Stations'", 1, 0}, ", ")
                        sql = "INSERT INTO [FlowUnitsChangeLog] ([ChangeDate], [TableName], [OldUnits], [NewUnits]) " & _
                                " VALUES (" & fs & ")"
                        comm.CommandText = sql
                        comm.CommandType = CommandType.Text
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.ExecuteNonQuery()
                    Catch ee As Exception
                        ueh.HandleException(ee, True)
                    End Try
                    Try
                        comm.CommandText = "Update Stations Set WaterFlowUnits = 1 where WaterFlowUnits = 2 "
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.CommandType = System.Data.CommandType.Text

                        comm.ExecuteNonQuery()
                        fs = Join(New Object() {"'" & UpdateTime & "'", "'Stations'", 2, 1}, ", ")
                        sql = "INSERT INTO [FlowUnitsChangeLog] ([ChangeDate], [TableName], [OldUnits], [NewUnits]) " & _
                                " VALUES (" & fs & ")"
                        comm.CommandText = sql
                        comm.CommandType = CommandType.Text
                        comm.Connection = CType(idb, OleDbConnection)
                        comm.ExecuteNonQuery()
                    Catch ee As Exception
                        ueh.HandleException(ee, True)
                    End Try
                    ' Set even when some steps failed, since each failure was handled inside its
                    ' own Try; it only tells the caller that the conversion path ran.
                    retv = True

                End If
            End If
        Catch e As Exception
            ueh.HandleException(e, True)
        End Try
        Return retv
    End Function
    ''' <summary>
    ''' Entry point for loading: replaces priam with a fresh system, reads the first systems row,
    ''' settles the flow unit, then loads sites, global non-water windows, notes and, on OleDb only,
    ''' historical events. retV starts True and only the missing-row path sets it False, so a
    ''' failure handled by the outer Catch still returns True with priam possibly only partly
    ''' filled.
    ''' </summary>
    Public Function ExploreSystemTable(ByRef idb As System.Data.IDbConnection, ByRef priam As IMSCore.CoreFramework.IMMSSystem, ByVal dbm As DBMagic) As Boolean
        Dim ueh As New UnexpectedExceptionHandler("OpenTables.OpenSystemTable")
        Dim retV As Boolean = True
        Dim flowunitexception As Boolean = False
        Dim retrieveConversion As Boolean = False

        Try


            Dim sysTBL As DataTable
            Dim sysROW As DataRow
            Dim dbcmd As System.Data.IDbCommand
            Dim sql As String
            Dim flowUnitsLegacy As FlowUnit_e
            Dim flowUnits As FlowUnit_e

            ' The command type follows the connection: an OleDb command for OleDbConnection, a
            ' SqlClient command for any other connection.
            If TypeOf idb Is OleDbConnection Then
                dbcmd = New OleDbCommand
            Else
                dbcmd = New SqlClient.SqlCommand
            End If


            ' priam is ByRef, so the caller's variable now points at the new system and whatever
            ' it held before is no longer filled by this load.
            priam = Nothing
            priam = New IMSCore.CoreFramework.IMMSSystem

            ' Counters are set up before any loader runs because sensors, SSGs, runtimes, manual
            ' events and flow meters with no stored ID take their IDs from priam's per-table
            ' counters during loading.
            dbm.PopulateNextIDs(priam, idb)

            ' RETRIEVE SYSTEM DATA FROM DATABASE

            sql = "select top 1 * from systems"
            dbcmd.Connection = idb
            dbcmd.CommandText = sql

            sysTBL = sqlZomby.DBGetDataTable(idb, dbcmd)
            ' An empty systems table shows a localised message and returns False before any site
            ' is loaded.
            If sysTBL.Rows.Count = 0 Then

                MessageBox.Show(I18n.GetString("IMMS_THEREIS_1955"), I18n.GetString("IMMS_MISSING_1956"))
                retV = False
                Return retV
            End If

            ' Only the first row is used; top 1 keeps the query to a single row on both Access and
            ' SQL Server.
            sysROW = sysTBL.Rows(0)

            ' TRANSFER DATA FROM RECORDSET TO DATASTORE OBJECT
            With sysROW
                'SET SYSTEM PROPERTIES
                priam.SystemID = CInt(.Item("SystemID"))
                priam.SystemName = CStr(.Item("SystemName")) 'system name is scrunched
                ' These first fields have no null check; a null SystemID, port or sync period
                ' makes CInt throw and ends the load in the outer Catch.
                priam.CCCPort = CType(CInt(.Item("BaseUnitPort")), CommPort_e)
                priam.ModemPort = CType(CInt(.Item("ModemPort")), CommPort_e)
                priam.SyncInterval = CType(CInt(.Item("SyncPeriod")), SyncInterval_e)

                ' Sync start time is normalised through TimeValue and stored as text; a null or
                ' unparseable value falls back to midnight written as "12:00 AM".
                Try

                    If Not .IsNull("SyncStartTime") Then
                        priam.SyncStartTime = CStr(TimeValue(CStr(.Item("SyncStartTime"))))

                    Else
                        priam.SyncStartTime = "12:00 AM"
                    End If
                Catch ex As InvalidCastException
                    priam.SyncStartTime = "12:00 AM"
                Catch ex As Exception
                    priam.SyncStartTime = "12:00 AM"
                End Try

                '' DATABASES BEFORE 1.9 DON'T HAVE THIS STARTIME IN THE DB BY DEFAULT, BUT RATHER A LEGACY KEY IN
                '' TE SYSTEM WHERE IT SETTING THE FIELD IS SIMULATED.
                '' WE HAVE TO TEST FOR THAT DB IN THE QUESTION IF WE ARE RUNNING A PRE 1.9 DB W/ 
                '' AN OVER 1.9 VERSION OF THE SOFTWARE. OTHERWISE A NULL VALUE WILL BE DECALRED HERE
                '' IF WE DNE'T PUT THAT CHECK.

                Try
                    ' Only the time part is kept; a null, unparseable or otherwise failing value
                    ' becomes midnight.
                    If Not .IsNull("LastSyncTime") Then

                        priam.LastSyncTime = CDate(TimeValue(CStr(.Item("LastSyncTime"))))
                    Else

                        priam.LastSyncTime = CDate(TimeValue("12:00 AM"))
                    End If
                Catch ex As InvalidCastException

                    priam.LastSyncTime = CDate(TimeValue("12:00 AM"))
                Catch ex As Exception

                    priam.LastSyncTime = CDate(TimeValue("12:00 AM"))
                End Try

                Try
                    ' A value that fails to convert falls back to today's date, unlike a null
                    ' column, which goes through the DateValue call of the Else branch instead.
                    If Not .IsNull("LastSyncDate") Then

                        priam.LastSyncDate = CDate(DateValue(CStr(.Item("LastSyncDate"))))
                    Else
                        priam.LastSyncDate = CDate(DateValue("12:00 AM"))
                    End If
                Catch ex As InvalidCastException
                    priam.LastSyncDate = CDate(DateValue(CStr(Now)))
                Catch ex As Exception
                    priam.LastSyncDate = CDate(DateValue(CStr(Now)))
                End Try

                ' A null hardwire port maps to enum value 0.
                If Not .IsNull("AccHardwirePort") Then
                    priam.ACCHardwirePort = CType(CInt(.Item("AccHardwirePort")), CommPort_e)
                Else
                    priam.ACCHardwirePort = CType(0, CommPort_e)
                End If

                ' The alarm sync and backup fields below each sit in their own Try with an empty
                ' Catch: a value that fails to convert leaves that property at whatever the new
                ' system object holds, and loading continues.
                Try
                    If Not .IsNull("AlarmSyncPeriod") Then
                        priam.AlarmSyncInterval = CType(CInt(.Item("AlarmSyncPeriod")), AlarmSyncInterval_e)
                    Else

                        priam.AlarmSyncInterval = CType(0, AlarmSyncInterval_e)

                    End If
                Catch ex As Exception

                End Try

                Try
                    If Not .IsNull("AlarmSyncStartTime") Then
                        priam.AlarmSyncStartTime = CStr(.Item("AlarmSyncStartTime"))
                    Else
                        priam.AlarmSyncStartTime = "12:00 AM"
                    End If
                Catch ex As Exception

                End Try

                Try
                    If Not .IsNull("LastAlarmSyncDate") Then
                        priam.LastAlarmSyncDate = CDate(.Item("LastAlarmSyncDate"))
                    Else
                        priam.LastAlarmSyncDate = CDate(DateValue("12:00 AM"))
                    End If
                Catch ex As Exception

                End Try

                Try
                    If Not .IsNull("LastAlarmSyncTime") Then
                        priam.LastAlarmSyncTime = CDate(.Item("LastAlarmSyncTime"))
                    Else
                        priam.LastAlarmSyncTime = CDate(TimeValue("12:00 AM"))
                    End If
                Catch ex As Exception

                End Try

                Try
                    If Not .IsNull("BackupTime") Then
                        priam.BackupTime = CDate(.Item("BackupTime"))
                    Else
                        ' A null backup time defaults to 5:00 AM.
                        priam.BackupTime = CDate(TimeValue("5:00 AM"))
                    End If

                Catch ex As Exception

                End Try

                ' Stored codes 0, 1 and 2 map to GPM, LPM and CubicMeters. Any other number or a
                ' null sets flowunitexception so the user is asked below; if reading the column
                ' throws, the flag stays False and WaterFlowUnit keeps the new object's value.
                Try
                    If Not .IsNull("WaterFlowUnit") Then
                        Select Case CType(.Item("WaterFlowUnit"), Integer)
                            Case 0
                                priam.WaterFlowUnit = FlowUnit_e.GPM
                            Case 1
                                priam.WaterFlowUnit = FlowUnit_e.LPM
                            Case 2
                                priam.WaterFlowUnit = FlowUnit_e.CubicMeters
                            Case Else
                                flowunitexception = True
                        End Select
                    Else
                        flowunitexception = True
                    End If
                Catch ex As Exception

                End Try


                ' The specialist fields are converted with CStr and no null check; CStr of a
                ' DBNull throws, which ends the load in the outer Catch.
                priam.SpecialistAccount = CStr(.Item("SpecialistAccount"))
                priam.SpecialistAddress = CStr(.Item("SpecialistAddress"))
                priam.SpecialistEMail = CStr(.Item("SpecialistEmail"))
                priam.SpecialistFax = CStr(.Item("SpecialistFax"))
                priam.SpecialistName = CStr(.Item("SpecialistName"))
                priam.SpecialistPhone = CStr(.Item("SpecialistPhone"))

                ' Marks the system as freshly loaded so its own fields are not treated as edits
                ' when saving.
                priam.DataStatus = DataStatus_e.Unmodified
            End With

            ' Settles an unknown flow unit: the registry's legacy unit is written into Systems and
            ' seeds the dialog, and the user's choice becomes the system unit. When the choice
            ' differs from the legacy unit, retrieveConversion makes the flows loaded below get
            ' converted from the legacy unit to the chosen one.
            If flowunitexception = True Then

                Dim FLUD As New frmFlowUnitDialog
                flowUnitsLegacy = GetLegacyWaterFlowUnits()
                Dim tmpZomby As New ZombieIsland
                Dim cmd As IDbCommand = idb.CreateCommand()
                ' The UPDATE has no WHERE clause, so every row of Systems gets the legacy code,
                ' written as the enum's integer value.
                cmd.CommandText = "Update Systems Set WaterFlowUnit = " & CInt(flowUnitsLegacy)

                ' A failed update is ignored; the dialog still opens with the legacy unit.
                Try
                    tmpZomby.DBExecuteSQL(idb, cmd, False)
                Catch ex As Exception

                End Try
                FLUD.Init(flowUnitsLegacy)

                FLUD.StartPosition = FormStartPosition.CenterScreen
                ' ShowDialog blocks until the user closes the form; FlowUnit is read afterwards,
                ' and the form is disposed only after both reads and the comparison.
                FLUD.ShowDialog()
                priam.WaterFlowUnit = FLUD.FlowUnit
                flowUnits = FLUD.FlowUnit


                If flowUnitsLegacy <> FLUD.FlowUnit Then
                    retrieveConversion = True
                End If
                FLUD.Dispose()


            End If


            ' Runs after the unit is settled, so a unit just chosen in the dialog decides whether
            ' the database is remapped; its Boolean result is not used here.
            CheckForLegacyFlowUnits(priam, idb)

            ' Registry cost, unit size and baud rate are applied before sites load.
            GetLegacySettings(priam)

            ' LOAD SITES
            ' While a conversion is pending, sites load against the legacy unit so that the
            ' conversion at the end still sees each controller's source unit.
            If retrieveConversion Then priam.WaterFlowUnit = flowUnitsLegacy
            LoadSites(idb, priam, True)
            If retrieveConversion Then priam.WaterFlowUnit = flowUnits
            ' LOAD GLOBAL NON WATER WINDOWS
            priam.NonWaterWindows = LoadNonWaterWindows(idb, priam, CType(0, DeviceType_e))

            'LOAD NOTES
            LoadNotes(idb, priam)

            ' LOAD HistoricalEvents
            If TypeOf idb Is OleDbConnection Then
                ' Historical events run after LoadSites because station events find their
                ' station's unit through the loaded sites and controllers.
                LoadHistoricalEvents(CType(idb, OleDbConnection), priam)
            End If

            ' Conversion runs last so sites, controllers and stations are all in memory, each
            ' still labelled with its source unit.
            If retrieveConversion Then
                Me.RetrieveFlowUnitConversion(priam, flowUnits, flowUnitsLegacy)
            End If

        Catch e As Exception
            ueh.HandleException(e, True)

        End Try
        Return retV
    End Function

    ''' <summary>
    ''' Converts every site's and controller's maximum flow, and on conventional sites each
    ''' station's flow, into the target unit, then relabels them. Each value is converted according
    ''' to its object's own unit label, so objects already labelled in the target unit keep their
    ''' numbers. Controllers take the site's new label through wwf once their value is converted.
    ''' </summary>
    Private Sub RetrieveFlowUnitConversion(ByVal priam As IMSCore.CoreFramework.IMMSSystem, ByVal targetUnits As ControllerEmulation.FlowUnit_e, ByVal legacyUnits As ControllerEmulation.FlowUnit_e)
        Dim wwf As WaterFlowSetting_e
        Try
            ' Equal units leave every site, controller and station untouched.
            If targetUnits <> legacyUnits Then

                priam.WaterFlowUnit = targetUnits

                Try

                Catch el As Exception
                End Try
                'now, we have to convert the water flows of all the sites, controllers, and runtimes
                ' hopefully our property flags and dirty flags are all still intact.
                For Each site As IMSCore.CoreFramework.SiteBase In priam.SystemSites
                    ' The branch is chosen from the system unit just set, so every site lands in
                    ' the same target family.
                    Select Case priam.WaterFlowUnit
                        Case FlowUnit_e.LPM

                            Select Case site.WaterFlowUnits
                                Case WaterFlowSetting_e.GPM
                                    ' GPM to LPM: 10 GPM times 3.785 gives 37.85 LPM.
                                    site.MaxWaterFlow = CSng(site.MaxWaterFlow * 3.785)
                                Case WaterFlowSetting_e.GPH
                                    ' GPH to LPM is 3.785 divided by 60: 100 GPH gives about 6.31
                                    ' LPM.
                                    site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.0630901964)
                                Case WaterFlowSetting_e.M3PH
                                    ' Cubic metres per hour to LPM is 1000 litres over 60 minutes:
                                    ' 3 m3/h gives 50 LPM.
                                    site.MaxWaterFlow = CSng(site.MaxWaterFlow * 16.6666666666667)
                                Case WaterFlowSetting_e.LPM
                            End Select
                            site.WaterFlowUnits = WaterFlowSetting_e.LPM
                            wwf = site.WaterFlowUnits
                            ' CONVERT ALL CONTROLLERS' FLOWS IN THE SITE TO LITERS
                            For Each ctrlr As IMSCore.CoreFramework.ControllerBase In site.SiteControllers
                                Select Case ctrlr.WaterFlowUnits
                                    Case WaterFlowSetting_e.GPM
                                        ctrlr.MaxWaterFlow = CSng(ctrlr.MaxWaterFlow * 3.785)
                                    Case WaterFlowSetting_e.GPH
                                        ctrlr.MaxWaterFlow = CSng(ctrlr.MaxWaterFlow * 0.0630901964)
                                    Case WaterFlowSetting_e.M3PH
                                        ctrlr.MaxWaterFlow = CSng(ctrlr.MaxWaterFlow * 16.6666666666667)
                                    Case WaterFlowSetting_e.LPM
                                End Select
                                ctrlr.WaterFlowUnits = wwf
                                ' CONVERT ALL OF THE STATIONS IN THE CONTROLLER TO LITERS
                                If TypeOf (site) Is IMSCore.CoreFramework.SiteConventional Then
                                    For Each sta As IMSCore.CoreFramework.Station In ctrlr.StationList
                                        Select Case sta.WaterFlowSetting
                                            Case WaterFlowSetting_e.GPH
                                                sta.WaterFlow = CSng(sta.WaterFlow * 0.0630901964)
                                                sta.WaterFlowSetting = WaterFlowSetting_e.LPM
                                            Case WaterFlowSetting_e.GPM
                                                sta.WaterFlow = CSng(sta.WaterFlow * 3.785)
                                                sta.WaterFlowSetting = WaterFlowSetting_e.LPM
                                            Case WaterFlowSetting_e.M3PH
                                                sta.WaterFlow = CSng(sta.WaterFlow * 16.6666666666667)
                                                sta.WaterFlowSetting = WaterFlowSetting_e.LPM
                                            Case WaterFlowSetting_e.LPM

                                        End Select
                                    Next
                                End If
                            Next
                        Case FlowUnit_e.GPM

                            Select Case site.WaterFlowUnits
                                Case WaterFlowSetting_e.GPM
                                Case WaterFlowSetting_e.GPH
                                Case WaterFlowSetting_e.M3PH
                                    ' m3/h to GPM: 2 m3/h times 4.40286753930247 gives about 8.81
                                    ' GPM.
                                    site.MaxWaterFlow = CSng(site.MaxWaterFlow * 4.40286753930247)

                                Case WaterFlowSetting_e.LPM
                                    ' LPM to GPM is the inverse of 3.785: 37.85 LPM gives 10 GPM.
                                    site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.2642007926023778)
                            End Select
                            site.WaterFlowUnits = WaterFlowSetting_e.GPM
                            wwf = site.WaterFlowUnits
                            For Each ctrlr As IMSCore.CoreFramework.ControllerBase In site.SiteControllers
                                Select Case ctrlr.WaterFlowUnits
                                    Case WaterFlowSetting_e.GPM
                                    Case WaterFlowSetting_e.GPH
                                    Case WaterFlowSetting_e.M3PH
                                        ctrlr.MaxWaterFlow = CSng(ctrlr.MaxWaterFlow * 4.40286753930247)

                                    Case WaterFlowSetting_e.LPM
                                        ctrlr.MaxWaterFlow = CSng(ctrlr.MaxWaterFlow * 0.2642007926023778)
                                End Select
                                ctrlr.WaterFlowUnits = wwf
                                ' CONVERT ALL OF THE STATIONS IN THE CONTROLLER TO GALLONS
                                If TypeOf (site) Is IMSCore.CoreFramework.SiteConventional Then
                                    For Each sta As IMSCore.CoreFramework.Station In ctrlr.StationList
                                        ' THE SIZE OF THE RUNTIME IS STORED IN THE SITE CONFIG

                                        Select Case sta.WaterFlowSetting
                                            Case WaterFlowSetting_e.GPH
                                            Case WaterFlowSetting_e.GPM
                                            Case WaterFlowSetting_e.M3PH
                                                sta.WaterFlow = CSng(sta.WaterFlow * 4.40286753930247)
                                                sta.WaterFlowSetting = WaterFlowSetting_e.GPM
                                            Case WaterFlowSetting_e.LPM
                                                sta.WaterFlow = CSng(sta.WaterFlow * 0.2642007926023778)
                                                sta.WaterFlowSetting = WaterFlowSetting_e.GPM
                                        End Select

                                    Next
                                End If
                            Next
                        Case FlowUnit_e.CubicMeters

                            Select Case site.WaterFlowUnits
                                Case WaterFlowSetting_e.GPM
                                    ' GPM to m3/h is 3.785 litres times 60 minutes over 1000: 10
                                    ' GPM gives about 2.27 m3/h.
                                    site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.22712470704)
                                Case WaterFlowSetting_e.GPH
                                    ' GPH to m3/h is 3.785 litres over 1000: 500 GPH gives about
                                    ' 1.89 m3/h.
                                    site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.003785411784)
                                Case WaterFlowSetting_e.M3PH
                                Case WaterFlowSetting_e.LPM
                                    ' LPM to m3/h is 60 minutes over 1000: 50 LPM gives 3 m3/h.
                                    site.MaxWaterFlow = CSng(site.MaxWaterFlow * 0.06)
                            End Select
                            site.WaterFlowUnits = WaterFlowSetting_e.M3PH
                            wwf = site.WaterFlowUnits
                            For Each ctrlr As IMSCore.CoreFramework.ControllerBase In site.SiteControllers
                                Select Case ctrlr.WaterFlowUnits
                                    Case WaterFlowSetting_e.GPM
                                        ctrlr.MaxWaterFlow = CSng(ctrlr.MaxWaterFlow * 0.22712470704)
                                    Case WaterFlowSetting_e.GPH
                                        ctrlr.MaxWaterFlow = CSng(ctrlr.MaxWaterFlow * 0.003785411784)
                                    Case WaterFlowSetting_e.M3PH
                                    Case WaterFlowSetting_e.LPM
                                        ctrlr.MaxWaterFlow = CSng(ctrlr.MaxWaterFlow * 0.06)
                                End Select
                                ctrlr.WaterFlowUnits = wwf
                                ' CONVERT ALL OF THE STATIONS IN THE CONTROLLER TO CUBIC METERS
                                If TypeOf (site) Is IMSCore.CoreFramework.SiteConventional Then
                                    For Each sta As IMSCore.CoreFramework.Station In ctrlr.StationList
                                        Select Case sta.WaterFlowSetting
                                            Case WaterFlowSetting_e.GPH
                                                sta.WaterFlow = CSng(sta.WaterFlow * 0.003785411784)
                                                sta.WaterFlowSetting = WaterFlowSetting_e.M3PH
                                            Case WaterFlowSetting_e.GPM
                                                sta.WaterFlow = CSng(sta.WaterFlow * 0.22712470704)
                                                sta.WaterFlowSetting = WaterFlowSetting_e.M3PH
                                            Case WaterFlowSetting_e.M3PH
                                                sta.WaterFlowSetting = WaterFlowSetting_e.M3PH
                                            Case WaterFlowSetting_e.LPM
                                                sta.WaterFlow = CSng(sta.WaterFlow * 0.06)
                                                sta.WaterFlowSetting = WaterFlowSetting_e.M3PH
                                        End Select
                                    Next
                                End If
                            Next ' controllers
                    End Select                           ' End Select WaterFlow
                Next 'site
            End If
        Catch ex As Exception
            ' Any failure stops the walk; objects already converted keep their new values and
            ' labels.
            Me.ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' THIS EXPLORES THE HISTORICALEVENTS TABLE AND LOADS THEM INTO THE SYSTEM VAIRABLE
    ''' 'priam.HistoricalEventsConverted' WHICH IS A LIST OF HISTORICALEVNET OBJECTS.
    ''' THE OBJECTS ARE STRICT DATA SO A FLAG MUST BE SET UP SO THAT A WRAPPER CLASS CAN
    ''' QUERY THEM UPON STARTUP AND START PERFORMING CONVERSIONS.
    ''' </summary>
    ''' <param name="idb"></param>
    ''' <param name="priam"></param>
    ''' <remarks></remarks>
    Public Sub LoadHistoricalEvents(ByVal idb As OleDb.OleDbConnection, ByVal priam As IMSCore.CoreFramework.IMMSSystem)
        Try
            Dim converted As Boolean
            Dim comm As System.Data.OleDb.OleDbCommandBuilder
            Dim catid As Integer
            Dim dataAdap As OleDb.OleDbDataAdapter
            Dim dt As DataTable
            Dim esql As String
            Dim ecmd As OleDb.OleDbCommand
            Dim wf As Single
            Dim pid As Integer
            Dim sid As Integer
            ' QUERY ALL OF THE HISETORICALEVENTS IN THE TABLE INTO THE IMMSSYSTEM VARIABLE
            esql = "SELECT * FROM HistoricalEvents order by localid asc"
            ecmd = New OleDbCommand
            dt = New DataTable("HistoricalEvents")

            dataAdap = New OleDbDataAdapter
            comm = New OleDbCommandBuilder

            ecmd.Connection = idb
            ecmd.CommandText = esql
            dataAdap.SelectCommand = ecmd
            ' Events are read in localid order through a data adapter into a table named
            ' HistoricalEvents.
            dataAdap.Fill(dt)
            ' An empty table returns before the list is cleared, so any events already on the
            ' system stay in place.
            If dt.Rows.Count = 0 Then
                ' WE'RE DONE.HOORAY
                Return
            End If
            comm.DataAdapter = dataAdap

            ' Cleared only when rows exist, then refilled with one event per row in the order
            ' read.
            priam.HistoricalEventsConverted.Clear()
            Dim hist As ControllerEmulation.HistoricalIrrigationEvent
            For Each row As DataRow In dt.Rows

                hist = New HistoricalIrrigationEvent
                hist.HistID = CInt(row("HistID"))
                hist.ControllerID = CInt(row("localid"))
                hist.WaterFlow = CSng(row("waterflow"))
                hist.ProgramLocalID = CInt(row.Item("ProgramLocalID"))
                hist.StationID = CInt(row.Item("StationID"))
                ' OldWaterFlow keeps the raw stored flow, while WaterFlow may be replaced below by
                ' a converted value.
                hist.OldWaterFlow = CSng(row("waterflow"))
                hist.EventDate = CDate(row("EventDate"))
                hist.StartTime = CDate(row("StartTime"))
                catid = hist.ControllerID
                wf = hist.WaterFlow
                pid = hist.ProgramLocalID
                sid = hist.StationID
                ' Every event is labelled GPM, whether or not its flow needed converting.
                hist.WaterFlowSettings = WaterFlowSetting_e.GPM

                ' IF WE HAVE A FLOW THAT HAS NOT BEEN CONVERTED YET
                If wf <> 0 AndAlso row.Item("WaterFlowSetting") = -1 Then

                    converted = True

                    'if we are dealing with a station then we need to locate it through the controllers
                    '    of the conventional sites; otherwise the system flow unit is used.
                    If sid <> 0 Then
                        For Each site As IMSCore.CoreFramework.SiteBase In priam.SystemSites
                            If TypeOf (site) Is IMSCore.CoreFramework.SiteConventional Then
                                For Each controller As IMSCore.CoreFramework.ControllerBase In site.SiteControllers
                                    Dim sta As IMSCore.CoreFramework.Station = controller.GetStationByID(sid)
                                    If Not sta Is Nothing Then
                                        Select Case sta.WaterFlowSetting
                                            Case WaterFlowSetting_e.GPH
                                                ' GPH to GPM divides by 60: 120 GPH gives 2 GPM.
                                                wf = CSng(wf * 0.016666666666666666)
                                            Case WaterFlowSetting_e.GPM
                                            Case WaterFlowSetting_e.LPM
                                                ' LPM to GPM: 37.85 LPM gives 10 GPM; the m3/h case
                                                ' below uses 4.40286753930247, so 1 m3/h gives about
                                                ' 4.4 GPM.
                                                wf = CSng(wf * 0.2642007926023778)
                                            Case WaterFlowSetting_e.M3PH
                                                wf = CSng(wf * 4.40286753930247)
                                        End Select

                                        hist.WaterFlow = wf
                                    End If
                                Next
                            End If
                        Next
                    Else
                        ' Events not tied to a station convert from the system unit, so the result
                        ' again lands in GPM.
                        Select Case priam.WaterFlowUnit
                            Case FlowUnit_e.GPM
                                ' WE WANT NOTHING TO CONVERT HERE
                            Case FlowUnit_e.LPM
                                wf = CSng(wf * 0.2642007926023778)
                            Case FlowUnit_e.CubicMeters
                                wf = CSng(wf * 4.40286753930247)
                        End Select
                        hist.WaterFlow = wf

                    End If
                End If
                ' Every row is added, converted or not.
                priam.HistoricalEventsConverted.Add(hist)
            Next

        Catch e As Exception
            Me.ueh.HandleException(e, True)
        End Try
    End Sub
    ''' <summary>
    ''' LOADS THE LIST OF PROJECT NOTES FROM THE DATABASE INTO THE SYSTEM ITSELF
    ''' </summary>
    ''' <param name="idb">The database store containing the notes table.</param>
    ''' <param name="priam">The system that will have all the notes added to its note list</param>
    ''' <remarks></remarks>
    Public Sub LoadNotes(ByRef idb As IDbConnection, ByVal priam As IMSCore.CoreFramework.IMMSSystem)
        Dim ueh As New UnexpectedExceptionHandler("HauntedHouse.LoadNotes")
        ' Notes are gathered into a fresh list that replaces NotesList only after every row is
        ' read, so a row that fails to convert leaves the system's previous list in place.
        Dim nl As New IMSCore.CoreFramework.Notes
        Try
            Dim dt As DataTable
            Dim dbc As IDbCommand
            If TypeOf idb Is OleDbConnection Then
                dbc = New OleDbCommand
            Else
                dbc = New SqlClient.SqlCommand
            End If
            Dim sql As String
            sql = "SELECT * FROM Notes"

            dbc.CommandText = sql
            dbc.Connection = idb
            dt = sqlZomby.DBGetDataTable(idb, dbc)

            Dim row As DataRow
            Dim note As IMSCore.CoreFramework.Note

            For Each row In dt.Rows
                note = New IMSCore.CoreFramework.Note
                With note
                    ' Columns are converted without null checks; a null id, date, message or
                    ' recurrence makes the conversion throw into the Catch.
                    .NoteID = CInt(row.Item("noteid"))
                    .NoteDate = CDate(row.Item("date"))
                    .NoteMessage = CStr(row.Item("message"))
                    .Recurrence = CType(row.Item("recurrence"), EnumNoteRecurrence)
                    ' Each note points back at the system it belongs to.
                    .SystemDevice = priam
                End With
                nl.Add(note)
            Next
            priam.NotesList = nl


        Catch e As Exception
            ueh.HandleException(e, True)
        End Try

    End Sub

    ''' <summary>
    ''' Loads every location row of the system, builds a conventional or ACC site per row, loads its
    ''' controllers and non-water windows, and appends it to SystemSites. A Nothing system is raised
    ''' as NullReferenceException and rethrown to the caller instead of being handled here. Sites
    ''' appended by an earlier call stay in SystemSites, and the renumbering at the end walks all of
    ''' them.
    ''' </summary>
    Public Sub LoadSites(ByRef idb As System.Data.IDbConnection, ByVal priam As IMSCore.CoreFramework.IMMSSystem, Optional ByVal withHammer As Boolean = False)
        Dim ueh As New UnexpectedExceptionHandler("HauntedHouse.LoadSites")

        Try

            If (priam Is Nothing) Then
                Throw New NullReferenceException
            End If


            Dim sql As String
            Dim rskt As Hashtable
            Dim locRS As DataTable
            Dim locROW As DataRow
            Dim cmd As IDbCommand

            If TypeOf idb Is OleDbConnection Then
                cmd = New OleDbCommand
            Else
                cmd = New SqlClient.SqlCommand
            End If


            ' SystemID is concatenated into the SQL text; rows come back in localid then
            ' locationid order, which is the order sites are appended.
            sql = "Select * from locations " & _
                        "where systemid = " & CStr(priam.SystemID) & " order by systemid, localid, locationid asc"
            cmd.CommandText = sql
            cmd.Connection = idb

            locRS = sqlZomby.DBGetDataTable(idb, cmd)
            Dim bsort As Boolean
            Dim site As IMSCore.CoreFramework.SiteBase
            Dim conv As IMSCore.CoreFramework.SiteConventional
            Dim acc As IMSCore.CoreFramework.SiteACC
            rskt = New Hashtable

            For Each locROW In locRS.Rows
                ' A SiteType of 0 or a null gives a conventional site; any other value gives an
                ' ACC site.
                If Not locROW.IsNull("SiteType") Then
                    If locROW("SiteType") = 0 Then
                        conv = New IMSCore.CoreFramework.SiteConventional
                        site = conv
                    Else
                        acc = New IMSCore.CoreFramework.SiteACC
                        site = acc
                    End If
                Else
                    conv = New IMSCore.CoreFramework.SiteConventional
                    site = conv

                End If

                ' THIS CAN BE NULLZOR
                If Not locROW.IsNull("CommEnabled") Then
                    ' Zero disables communication; any other value, or a null, enables it.
                    If locROW("CommEnabled") = 0 Then
                        site.CommEnabled = False
                    Else
                        site.CommEnabled = True
                    End If
                Else
                    site.CommEnabled = True
                End If

                With site
                    .SiteID = CInt(locROW("LocationID"))
                    .SiteName = CStr(locROW("LocationName"))
                    'Set a link to the system
                    .System = priam
                    .CommType = CType(CInt(locROW("Commtype")), CommType_e)
                    .RFID = CInt(locROW("RFID"))
                    If Not locROW.IsNull("PhoneNumber") Then
                        .PhoneNumber = CStr(locROW("PhoneNumber"))
                    End If
                    .LocalID = CInt(locROW.Item("LocalID"))
                    ' A stored LocalID of 0 is treated as 1 before the duplicate check.
                    If site.LocalID = 0 Then
                        site.LocalID = 1
                    End If
                    ' rskt only records LocalIDs already seen; a repeat sets bsort so every site
                    ' is renumbered after the loop. For example stored LocalIDs 1, 1, 2 end as 1,
                    ' 2, 3 in load order.
                    If Not rskt.ContainsKey(site.LocalID) Then
                        rskt.Add(site.LocalID, site)
                    Else
                        bsort = True
                    End If

                    ' The unit and flow columns are converted without null checks, so a null in
                    ' either throws into the handler and no further sites load.
                    .WaterFlowUnits = CType(CInt(locROW("WaterFlowUnits")), WaterFlowSetting_e)
                    .MaxWaterFlow = CSng(locROW("WaterFlow"))

                    ' Damage date and time are set only when present and accepted by IsDate;
                    ' otherwise the site keeps its default.
                    If Not locROW.IsNull("DamagedDate") AndAlso IsDate(locROW.Item("DamagedDate")) Then
                        .DamagedDate = CDate(locROW("DamagedDate"))
                    End If

                    If Not locROW.IsNull("DamagedTime") AndAlso IsDate(locROW.Item("DamagedTime")) Then
                        .DamagedTime = CDate(locROW("DamagedTime"))
                    End If

                    If Not locROW.IsNull("Description") Then
                        .Description = CStr(locROW("Description"))
                    End If

                    ' A repair flag that cannot convert, including a null, is skipped.
                    Try
                        .RepairFlag = CBool(locROW.Item("RepairFlag"))
                    Catch ex As Exception

                    End Try

                End With
                If Not site Is Nothing Then
                    ' Controllers load before the site's own windows and before the site joins
                    ' SystemSites.
                    LoadControllers(idb, site, withHammer)

                    If TypeOf site Is IMSCore.CoreFramework.SiteConventional Then
                        ' Conventional sites read windows with device type 1, ACC sites with
                        ' cOMPUTER_SITE; the site's DeviceID selects the rows.
                        site.SiteNonWaterWindows = LoadNonWaterWindows(idb, site, CType(1, DeviceType_e))
                    Else
                        site.SiteNonWaterWindows = LoadNonWaterWindows(idb, site, DeviceType_e.cOMPUTER_SITE)
                    End If


                    priam.SystemSites.Add(site)
                End If
                site.DataStatus = DataStatus_e.Unmodified
            Next 'locRowNext

            ' Renumbering gives every site in SystemSites a LocalID counting from 1 in list order.
            If bsort Then
                Dim fcount As Integer = 1
                For Each cent As IMSCore.CoreFramework.SiteBase In priam.SystemSites
                    cent.LocalID = fcount
                    fcount = fcount + 1
                Next
            End If
        Catch ee As NullReferenceException
            ' Rethrown so a missing system surfaces at the caller rather than in this method's
            ' handler.
            Throw ee
        Catch e As Exception
            ueh.HandleException(e, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the controllers of one site from rows with its LocationID, in localid order, and adds
    ''' them to SiteControllers. ACC sites get ACCController objects and conventional sites
    ''' BController objects. Each filled controller is handed to one BumpInTheNight created per
    ''' call, so that instance reads its child tables once and reuses them for every controller of
    ''' this site.
    ''' </summary>
    Public Sub LoadControllers(ByRef idb As IDbConnection, ByRef immsSite As IMSCore.CoreFramework.SiteBase, Optional ByVal withHammer As Boolean = False)
        Dim ueh As New UnexpectedExceptionHandler("_ZI.LoadControllers")
        Dim converted As Boolean
        Try
            Dim ctrldevice As IMSCore.CoreFramework.ControllerBase
            Dim dt As DataTable

            Dim dbcmd As IDbCommand
            Dim tabler As New BumpInTheNight
            Dim actrl As IMMSEnums.ControllerType_e

            If TypeOf idb Is OleDbConnection Then
                dbcmd = New OleDbCommand
            Else
                dbcmd = New SqlClient.SqlCommand
            End If

            Dim sqlStatement As String = "SELECT * FROM controllers " & _
                 "WHERE LocationID =" & immsSite.SiteID & " order by localid"
            Dim row As DataRow
            dbcmd.Connection = idb
            dbcmd.CommandText = sqlStatement
            ' ALL WE DO IS BUILD THE LIST OF CONTROLLERS, THE BUILD
            ' IMSSYSTEM SUB WILL HANDLE THE STATION LISTS.
            dt = sqlZomby.DBGetDataTable(idb, dbcmd)
            Dim lid As Integer = 1
            ' After this scan converted holds the state of the last row read, with a null counted
            ' as True; a table without the FlowConverted column also gives True.
            If dt.Columns.Contains("FlowConverted") Then
                For Each row In dt.Rows
                    Try
                        If Not row.IsNull("FlowConverted") Then
                            Dim nb As Boolean = CBool(row.Item("FlowConverted"))
                            If nb Then
                                converted = True
                            Else
                                converted = False
                            End If
                        Else
                            converted = True
                        End If
                    Catch ex As Exception

                    End Try

                Next
            Else
                converted = True
            End If

            For Each row In dt.Rows

                'ok, this is all revolving around the actrl.
                If row.IsNull("Type") Then
                    ' A null Type becomes No_Controller, and the controller object is still built
                    ' with it.
                    actrl = IMMSEnums.ControllerType_e.No_Controller
                Else
                    actrl = CType(row.Item("Type"), IMMSEnums.ControllerType_e)
                End If

                If TypeOf (immsSite) Is IMSCore.CoreFramework.SiteACC Then
                    ctrldevice = New IMSCore.CoreFramework.ACCController(actrl)
                ElseIf TypeOf (immsSite) Is IMSCore.CoreFramework.SiteConventional Then
                    ctrldevice = New IMSCore.CoreFramework.BController(actrl)
                End If

                ' Station and program loaders later reach the system's unit and ID counters
                ' through this Site link.
                ctrldevice.Site = immsSite

                With ctrldevice
                    If row.IsNull("CommEnabled") Then
                        .CommEnabled = True
                    Else
                        .CommEnabled = CBool(row.Item("CommEnabled"))
                    End If
                    .ControllerID = CInt(row.Item("ControllerID"))
                    ' ControllerAddress starts as LocalID; ACC controllers overwrite it below from
                    ' the ControllerAddress column, with 0 for null.
                    .ControllerAddress = CInt(row.Item("LocalID"))
                    .ControllerName = CStr(row.Item("ControllerName"))
                    .Description = CStr(row.Item("Description"))
                    .SeasonAdjust = CInt(row.Item("SeasonAdjust"))
                    .ValveDelay = CInt(row.Item("ValveDelay"))
                    .LocalID = CInt(row.Item("LocalID"))
                    .PowerState = CBool(row.Item("Powerstate"))
                    .WaterFlowUnits = CType(row.Item("Waterflowunits"), WaterFlowSetting_e)
                    ' Forces the controller's unit label into the system's family without changing
                    ' MaxWaterFlow: cubic metres gives M3PH, LPM gives LPM, and GPM keeps GPH or
                    ' GPM and maps anything else to GPM. During a pending conversion the system
                    ' unit here is still the legacy one, so labels stay in the legacy family.
                    Select Case immsSite.System.WaterFlowUnit
                        Case FlowUnit_e.CubicMeters
                            If ctrldevice.WaterFlowUnits <> WaterFlowSetting_e.M3PH Then
                                ctrldevice.WaterFlowUnits = WaterFlowSetting_e.M3PH

                            End If
                        Case FlowUnit_e.GPM
                            If Not (ctrldevice.WaterFlowUnits = WaterFlowSetting_e.GPH Or _
                            ctrldevice.WaterFlowUnits = WaterFlowSetting_e.GPM) Then
                                ctrldevice.WaterFlowUnits = WaterFlowSetting_e.GPM

                            End If
                        Case FlowUnit_e.LPM

                            If ctrldevice.WaterFlowUnits <> WaterFlowSetting_e.LPM Then
                                ctrldevice.WaterFlowUnits = WaterFlowSetting_e.LPM

                            End If

                    End Select
                    converted = False

                    .MaxWaterFlow = CSng(row.Item("WaterFlow"))

                    If Not row.IsNull("UpdateDate") Then

                        .UpdateDate = CDate(row.Item("UpdateDate"))
                    Else
                        ' A missing update date becomes today with no time part; a missing update
                        ' time becomes the current moment.
                        .UpdateDate = CDate(Now.ToShortDateString)
                    End If

                    If Not row.IsNull("UpdateTime") Then
                        .UpdateTime = CDate(row.Item("UpdateTime"))
                    Else
                        .UpdateTime = CDate(Now)
                    End If

                    ' ACC-only fields: each stored value is tried and, if it is null or cannot
                    ' convert, a fixed default is used instead.
                    If TypeOf ctrldevice Is IMSCore.CoreFramework.ACCController Then
                        Try
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).ControllerMode = CType(CByte(row.Item("ACCMode")), ControllerEmulation.ControllerMode_e)
                        Catch ex As Exception
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).ControllerMode = CType(0, ControllerEmulation.ControllerMode_e)

                        End Try

                        Try
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).IsMasterController = CBool(row.Item("IsMasterACC"))
                        Catch ex As Exception
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).IsMasterController = False

                        End Try

                        Try
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).PMV1SettingType = CType(CInt(row.Item("PMV1SettingType")), ACCPMVSettingType_e)
                        Catch ex As Exception
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).PMV1SettingType = ACCPMVSettingType_e.Normally_Closed
                        End Try

                        Try
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).PMV2SettingType = CType(CInt(row.Item("PMV2SettingType")), ACCPMVSettingType_e)
                        Catch ex As Exception
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).PMV2SettingType = ACCPMVSettingType_e.Normally_Closed

                        End Try
                        Try
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).PMV1LocationType = CType(CInt(row.Item("PMV1LocationType")), ControllerEmulation.SharedLib.SensorLocationType)
                        Catch ex As Exception
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).PMV1LocationType = CType(0, ControllerEmulation.SharedLib.SensorLocationType)

                        End Try

                        Try
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).PMV2LocationType = CType(CInt(row.Item("PMV2LocationType")), ControllerEmulation.SharedLib.SensorLocationType)
                        Catch ex As Exception
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).PMV2LocationType = CType(0, ControllerEmulation.SharedLib.SensorLocationType)

                        End Try

                        ' A null MaxRunningPrograms gives 2 programmable stations; a null SSG mode
                        ' gives enum value 0.
                        If row.IsNull("MaxRunningPrograms") Then
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).SmartStackProgrammableStations = 2
                        Else
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).SmartStackProgrammableStations = CInt(row.Item("MaxRunningPrograms"))

                        End If
                        If row.IsNull("SmartStackSSGMode") Then
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).SmartstackSSGMode = CType(0, ACCSmartstackSSGMode_e)
                        Else
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).SmartstackSSGMode = CType(CByte(row.Item("SmartStackSSGMode")), ACCSmartstackSSGMode_e)

                        End If
                        'COntroller Address table added.
                        If Not row.IsNull("ControllerAddress") Then
                            .ControllerAddress = CInt(row.Item("ControllerAddress"))
                        Else
                            .ControllerAddress = 0
                        End If

                        ' The four contact lines go into the controller's default indexer at
                        ' positions 0 to 3; a null line takes fixed default text.
                        If Not row.IsNull("ContactInfo1") Then

                            CType(ctrldevice, IMSCore.CoreFramework.ACCController)(0) = CStr(row.Item("ContactInfo1"))
                        Else
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController)(0) = I18n.GetString("IMMS_HUNTERI_1957")
                        End If
                        If Not row.IsNull("ContactInfo2") Then

                            CType(ctrldevice, IMSCore.CoreFramework.ACCController)(1) = CStr(row.Item("ContactInfo2"))
                        Else
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController)(1) = I18n.GetString("IMMS_SANMARC_1958")
                        End If
                        If Not row.IsNull("ContactInfo3") Then
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController)(2) = CStr(row.Item("ContactInfo3"))
                        Else
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController)(2) = "    800-555-0100    "
                        End If
                        If Not row.IsNull("ContactInfo4") Then

                            CType(ctrldevice, IMSCore.CoreFramework.ACCController)(3) = CStr(row.Item("ContactInfo4"))
                        Else
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController)(3) = "VENDOR.EXAMPLE"
                        End If


                        ' The retrieval time is always going to be 0000-00-00.
                        ' it is never selected in setup and at the time of retrieval a retrieval date
                        ' is set.
                        If Not row.IsNull("RetrievedTime") Then
                            ' Only values IsDate accepts are applied; otherwise RetrievalTime
                            ' keeps its default.
                            If IsDate(row.Item("RetrievedTime")) Then
                                Try
                                    CType(ctrldevice, IMSCore.CoreFramework.ACCController).RetrievalTime = CDate(row.Item("RetrievedTime"))
                                Catch ex As Exception

                                End Try
                            End If
                        End If

                        If Not row.IsNull("UseDaylightSavingsTime") Then
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).UseDaylightSavings = CBool(row.Item("UseDaylightSavingsTime"))
                        Else
                            CType(ctrldevice, IMSCore.CoreFramework.ACCController).UseDaylightSavings = False
                        End If
                    Else

                        ' Non-ACC controllers get empty sensors first, then each is filled from
                        ' columns named by its position counting from 1, e.g. sensor1response,
                        ' sensor1shutdowntime, sensor1triggerdelay and sensor1type for the first.
                        CType(ctrldevice, IMSCore.CoreFramework.BController).CreateEmptySensors()
                        Dim d As Integer = 1
                        Dim senstring As String
                        For Each sensor As IMSCore.CoreFramework.Sensor In ctrldevice.Sensors
                            senstring = "sensor" & CStr(d)
                            sensor.SensorResponse = CType(row.Item(senstring & "response"), SensorResponse_e)
                            ' Only the controller with LocalID 1 keeps a site-wide shutdown
                            ' response; on any later controller that response is narrowed to
                            ' shutting down the controller.
                            If ctrldevice.LocalID > 1 AndAlso sensor.SensorResponse = SensorResponse_e.Shutdown_Site Then
                                sensor.SensorResponse = SensorResponse_e.Shutdown_Controller
                            End If

                            sensor.SensorNumber = d

                            sensor.SensorShutdownTime = CInt(row.Item(senstring & "shutdowntime"))

                            sensor.SensorTriggerDelay = CInt(row.Item(senstring & "triggerdelay"))

                            sensor.SensorType = CType(row.Item(senstring & "type"), SensorTypes_e)
                            d = d + 1
                        Next
                    End If

                    ' BY GOING THROUGH ALL OF THE CONTROLLERS IN THIS MANNER AND PASSING ONLY OUR CONTROLLER DATAROWS
                    ' WE ALLOW ALL OF THE METHODS TO RUN ON THEIR RESPECTIVE CONTROLLERS AS SOON AS THEY LOAD.

                    .DataStatus = DataStatus_e.Unmodified
                End With

                ' Children load after the controller's own fields are set and before the
                ' controller joins the site's list.
                tabler.EnterTheGraveyard(idb, ctrldevice, converted)
                immsSite.SiteControllers.Add(ctrldevice)


            Next ' Row
        Catch e As Exception
            ueh.HandleException(e, True)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the windows whose DeviceID and DeviceType match the given device and returns them in a
    ''' new collection, each window pointing back at the device. On any error the handler runs and
    ''' an empty collection is returned, so every path gives the caller an object to assign.
    ''' </summary>
    Public Function LoadNonWaterWindows(ByRef idb As System.Data.IDbConnection, _
                                        ByVal iSysDev As GenericCommManager.ISystemDevice, _
                                        ByVal deviceType As DeviceType_e) As IMSCore.CoreFramework.NonWaterWindows

        Dim ueh As New UnexpectedExceptionHandler("HH.LoadNonWaterWindows")
        Dim nonwws As New IMSCore.CoreFramework.NonWaterWindows

        Try

            Dim deviceID As Integer
            Dim dt As DataTable
            Dim dbc As IDbCommand
            Dim sql As String
            Dim row As DataRow
            Dim nonww As IMSCore.CoreFramework.NonWaterWindow

            ' DeviceID comes through ISystemDevice, so the same query serves the system, sites and
            ' controllers.
            deviceID = iSysDev.DeviceID
            If TypeOf idb Is OleDbConnection Then
                dbc = New OleDbCommand
            Else
                dbc = New SqlClient.SqlCommand
            End If

            sql = "SELECT * FROM NonWaterWindows WHERE DeviceID = " & _
                  deviceID & " AND DeviceType = " & CInt(deviceType)

            dbc.CommandText = sql
            dbc.Connection = idb
            dt = sqlZomby.DBGetDataTable(idb, dbc)

            For Each row In dt.Rows
                nonww = New IMSCore.CoreFramework.NonWaterWindow
                With nonww
                    .DeviceRef = iSysDev
                    .NonWaterWindowID = CInt(row.Item("nonwwid"))
                    .Note = CStr(row.Item("note"))
                    .StartTime = CDate(row.Item("starttime"))
                    .EndTime = CDate(row.Item("endtime"))
                    ' The repeat column is cast straight to the window's RepeatType_rt enum.
                    .RepeatType = CType(row.Item("repeat"), IMSCore.CoreFramework.NonWaterWindow.RepeatType_rt)
                End With

                nonww.DataStatus = DataStatus_e.Unmodified
                nonwws.Add(nonww)

            Next row
            Return nonwws

        Catch e As Exception
            ueh.HandleException(e, True)
            Return (New IMSCore.CoreFramework.NonWaterWindows)
        End Try

    End Function
    ''' <summary>
    ''' Joins ACCNonWaterWindows to Programs for one controller and attaches each window to the
    ''' program whose ProgramID matches. ProgramsList must already be loaded; rows whose program is
    ''' not in it are dropped. A later row for the same program replaces an earlier one because each
    ''' match overwrites prog.NonWaterWindowACC.
    ''' </summary>
    Public Sub LoadACCNonWaterWindows(ByRef idb As System.Data.IDbConnection, _
                                        ByVal ctrl As IMSCore.CoreFramework.ACCController)

        Dim ueh As New UnexpectedExceptionHandler("HH.LoadACCNonWaterWindows")
        ' for the controller level units all of the nonwws are loaded with the controller and are 
        ' put into the correct locations, but we still need a join query to reach the program
        ' each window belongs to.

        Try
            Dim dt As DataTable
            Dim dbc As IDbCommand
            Dim sql As String
            Dim row As DataRow
            Dim nonww As IMSCore.CoreFramework.NonWaterWindowACC
            Dim index As Integer
            If TypeOf idb Is OleDbConnection Then
                dbc = New OleDbCommand
            Else
                dbc = New SqlClient.SqlCommand
            End If
            sql = "SELECT * FROM ACCNonWaterWindows INNER JOIN Programs " & _
                    "on Programs.ProgramID = ACCNonWaterWindows.ProgramID " & _
                    "WHERE ACCNonWaterWindows.ControllerID = " & ctrl.ControllerID & " ORDER By Programs.localID"

            dbc.CommandText = sql
            dbc.CommandType = CommandType.Text
            dbc.Connection = idb

            dt = sqlZomby.DBGetDataTable(idb, dbc)
            For Each row In dt.Rows
                nonww = New IMSCore.CoreFramework.NonWaterWindowACC
                ' JUST AFTER CREATING THE NEW COMPLEX TYPE WE FIRST GET INDEX INTO THE PROG WE WANT
                index = CInt(row.Item("ACCNonWaterWindows.ProgramID"))
                For Each prog As IMSCore.CoreFramework.ACCProgram In ctrl.ProgramsList
                    If prog.ProgramID = index Then
                        With nonww
                            .NonWaterWindowID = CInt(row.Item("id"))
                            .StartTime = CDate(row.Item("starttime"))
                            .EndTime = CDate(row.Item("endtime"))
                            If row.IsNull("notes") Then
                                .Note = ""
                            Else
                                .Note = CStr(row.Item("notes"))
                            End If
                            ' Notes are cut to 250 characters.
                            If Len(nonww.Note) > 250 Then
                                nonww.Note = Left(nonww.Note, 250)
                            End If
                            If row.IsNull("dailyschedule") Then
                                ' A null schedule becomes seven "N" characters.
                                .DailySchedule = "NNNNNNN"
                            Else
                                .DailySchedule = CStr(row.Item("dailyschedule"))
                            End If
                            If row.IsNull("ReferenceDate") Then
                                ' A null reference date becomes today with no time part.
                                .ReferenceDate = CDate(Now.ToShortDateString)
                            Else
                                .ReferenceDate = CDate(row.Item("ReferenceDate"))
                            End If
                            .Program = prog
                            If Not row.IsNull("InUse") Then
                                nonww.InUse = CBool(row.Item("InUse"))
                            Else
                                nonww.InUse = False
                            End If
                            .DataStatus = DataStatus_e.Unmodified
                            prog.NonWaterWindowACC = nonww
                        End With
                    End If
                Next
            Next

        Catch e As Exception
            ueh.HandleException(e, True)
        End Try

    End Sub

    Public Sub EnterTheScreamingHouse(ByRef idb As System.Data.IDbConnection, ByRef immssys As IMSCore.CoreFramework.IMMSSystem)
        Dim ueh As New UnexpectedExceptionHandler("HauntedHouse.EnterTheScreamingHouse")

        Try

        Catch e As Exception
            ueh.HandleException(e, True)
        End Try

    End Sub
    ''' <summary>
    ''' Loads a controller's children. The first EnterTheGraveyard call reads whole tables into the
    ''' DataTable fields; later calls on the same instance filter those cached rows by ControllerID
    ''' instead of querying again, so rows written to the database after the first call are not seen
    ''' by this instance.
    ''' </summary>
    Friend Class BumpInTheNight
        Dim ueh As New UnexpectedExceptionHandler("BumpInTheNight")
        ''' <summary>
        ''' Each cached table holds the rows of every controller; the loaders below pick out one
        ''' controller's rows with DataTable.Select.
        ''' </summary>
        Private dtStations As DataTable
        Private dtPrograms As DataTable
        Private dtEvents As DataTable
        Private dtNonWWs As DataTable
        Private dtStartTimes As DataTable
        Private dtRuntimes As DataTable
        Private dtRs_ssg As DataTable
        Private dtSensors As DataTable
        Private dtSResponses As DataTable
        Private dtALM As DataTable
        Private dtSSGs As DataTable
        Private dtMembers As DataTable
        Private custDefMan As DataTable
        Private custDefManEvs As DataTable
        Private dtNonWaterWindows As DataTable
        Private dtFlowDevices As DataTable
        Private dtNotes As DataTable
        Private dtFlowDetails As DataTable
        Dim sqlZomby As New ZombieIsland
        ''' <summary>
        ''' Used only to reach the window loaders, which query the connection directly instead of
        ''' using the cached tables.
        ''' </summary>
        Dim nonWaterWindowLoader As New HauntedHouse
        ''' <summary>
        ''' Set only after every table has loaded, so a failure part way through leads to a full
        ''' reload on the next call.
        ''' </summary>
        Private firstpass As Boolean = False

        Public Sub EnterTheGraveyard(ByRef idb As System.Data.IDbConnection, _
                                      ByRef ctrldevice As IMSCore.CoreFramework.ControllerBase, _
                                      ByVal needsToConvert As Boolean)
            Dim dbcmd As IDbCommand

            Try
                If Not firstpass Then
                    If TypeOf idb Is OleDbConnection Then
                        dbcmd = New OleDbCommand
                    Else
                        dbcmd = New SqlClient.SqlCommand
                    End If

                    ' One command object is reused for every query; DBGetDataTable receives the
                    ' connection as its own argument.
                    dbcmd.CommandText = "SELECT * FROM Stations"
                    dtStations = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM Programs"
                    dtPrograms = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM Events"
                    dtEvents = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM NonWaterWindows"
                    dtNonWWs = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM StartTimes"
                    dtStartTimes = sqlZomby.DBGetDataTable(idb, dbcmd)
                    ' NOTE: THE RUNTIMES HERE ARE ALL OF THE RUNTIMES OF A NORMAL LOAD
                    dbcmd.CommandText = "SELECT * FROM RunTimes order by LocalID"
                    dtRuntimes = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM RunTimesSSGs order by LocalID"
                    dtRs_ssg = sqlZomby.DBGetDataTable(idb, dbcmd)

                    dbcmd.CommandText = "SELECT * FROM ACCSensors"
                    dtSensors = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM ACCSensorResponses"
                    dtSResponses = sqlZomby.DBGetDataTable(idb, dbcmd)

                    dbcmd.CommandText = "SELECT * FROM Alarms"
                    dtALM = sqlZomby.DBGetDataTable(idb, dbcmd)

                    dbcmd.CommandText = "SELECT * FROM SSGs"
                    dtSSGs = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM SSGMembers"
                    dtMembers = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM CustomManuals order by controllerid asc, localid asc"
                    custDefMan = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM CustomManualEvents"
                    custDefManEvs = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM ACCNonWaterWindows"
                    dtNonWaterWindows = sqlZomby.DBGetDataTable(idb, dbcmd)
                    dbcmd.CommandText = "SELECT * FROM FlowMeters"
                    dtFlowDevices = sqlZomby.DBGetDataTable(idb, dbcmd)

                    dbcmd.CommandText = "SELECT * FROM Notes"
                    dtNotes = sqlZomby.DBGetDataTable(idb, dbcmd)
                    ' Flow detail rows are limited to dates on or after the first day of the
                    ' current month, written into the SQL as the Date's string form.
                    dbcmd.CommandText = "SELECT * FROM ACCFlowDetailPoints where ReportDate >= " & CStr(New Date(Now.Year, Now.Month, 1))
                    dtFlowDetails = sqlZomby.DBGetDataTable(idb, dbcmd)

                    firstpass = True
                End If
                ' Runs on every call, whether the cache was just filled or not.
                EnterTheLivingQuarters(idb, ctrldevice, needsToConvert)

            Catch e As System.Exception
                ueh.HandleException(e, True)
            End Try
        End Sub

        ''' <summary>
        ''' Fills one controller from the cached tables. Stations come first because runtimes, SSG
        ''' members and manual events look stations up; SSGs come before programs because ACC
        ''' programs add a runtime per SSG; programs come before alarms, ACC windows and sensors
        ''' because those map program IDs or create one response per program.
        ''' </summary>
        Private Sub EnterTheLivingQuarters(ByRef Conn As System.Data.IDbConnection, ByRef Ctrlr As IMSCore.CoreFramework.ControllerBase, ByVal converted As Boolean)
            Try

                Dim itemrow() As DataRow
                Dim snum As Integer
                itemrow = dtStations.Select("ControllerID = " & CStr(Ctrlr.ControllerID))

                LoadCtrlrStations(itemrow, Ctrlr, converted)
                ' snum is the start time limit per program: 10 for both ACC types, 8 for ICC and 4
                ' for the rest; it reaches LoadCtrlrConfigs as MaxTimes.
                Select Case Ctrlr.ControllerType
                    Case IMMSEnums.ControllerType_e.ACC_Controller
                        snum = 10
                    Case IMMSEnums.ControllerType_e.ACCDecoder_Controller
                        snum = 10
                    Case IMMSEnums.ControllerType_e.ICC_Controller
                        snum = 8
                    Case Else
                        snum = 4
                End Select
                If TypeOf Ctrlr Is IMSCore.CoreFramework.ACCController Then
                    Dim sort As String = "ControllerID ASC, ReportDate ASC, MinuteVal ASC"

                    Dim cdt As Date
                    Dim i As Integer
                    ' Looks up flow details day by day from the 1st to today; each day with rows
                    ' becomes one archive entry. On the 15th, for example, 15 filters run against
                    ' the cache.
                    For i = 1 To Now.Day
                        cdt = New Date(Now.Year, Now.Month, i)
                        ' The date is embedded as the Date's string form inside quotes in the
                        ' DataTable filter.
                        itemrow = dtFlowDetails.Select("(ControllerID = " & Ctrlr.ControllerID & ") AND ReportDate = '" & cdt & "'", sort)
                        If itemrow.Length > 0 Then
                            LoadControllerFlowPoints(itemrow, CType(Ctrlr, IMSCore.CoreFramework.ACCController), cdt)

                        End If
                    Next

                End If
                If TypeOf Ctrlr Is IMSCore.CoreFramework.ACCController Then
                    itemrow = dtSSGs.Select("ControllerID = " & CStr(Ctrlr.ControllerID), "LocalID ASC")
                    ' Default SSGs are created first and stored rows are then written onto them by
                    ' local ID.
                    CType(Ctrlr, IMSCore.CoreFramework.ACCController).CreateDefaultSSGs(False)
                    SyncSsgWDB(itemrow, CType(Ctrlr, IMSCore.CoreFramework.ACCController))
                    ' WE HAVE TO MATCH OUR SSGS PROP LIST TO THE SSGS IN THE DB. 
                    For Each ssg As IMSCore.CoreFramework.SSG In CType(Ctrlr, IMSCore.CoreFramework.ACCController).SSGList
                        If ssg.SSGID = -1 Then
                            ' SSGs not found in the database take the current SSGs counter value,
                            ' and the counter moves up by one for each.
                            ssg.SSGID = CType(Ctrlr, IMSCore.CoreFramework.ACCController).Site.System(TableType.SSGs_tt_e)
                            CType(Ctrlr, IMSCore.CoreFramework.ACCController).Site.System(TableType.SSGs_tt_e) += 1
                        End If
                    Next
                    itemrow = custDefMan.Select("ControllerID = " & CStr(Ctrlr.ControllerID))
                    LoadCustomManual(itemrow, CType(Ctrlr, IMSCore.CoreFramework.ACCController))
                    ' No stored manuals gives the default set; one to three stored gives the
                    ' missing ones added; four or more are kept as loaded.
                    If CType(Ctrlr, IMSCore.CoreFramework.ACCController).CustomManualList.Count = 0 Then
                        CType(Ctrlr, IMSCore.CoreFramework.ACCController).CreateDefaultCustomManuals()
                    ElseIf CType(Ctrlr, IMSCore.CoreFramework.ACCController).CustomManualList.Count < 4 Then
                        CType(Ctrlr, IMSCore.CoreFramework.ACCController).AddMissingCustomManuals()
                    End If

                End If

                itemrow = dtPrograms.Select("ControllerID=" & Ctrlr.ControllerID)
                LoadCtrlrConfigs(itemrow, Ctrlr, snum)
                If TypeOf Ctrlr Is IMSCore.CoreFramework.ACCController Then
                    CType(Ctrlr, IMSCore.CoreFramework.ACCController).CreateDefaultNonWaterWindows()

                End If

                itemrow = dtALM.Select("ControllerID=" & Ctrlr.ControllerID)
                LoadCtrlrAlarms(itemrow, Ctrlr)

                ' LOAD NON STATION DEVICE NON WATER WINDOWS
                Ctrlr.ControllerNonWaterWindows = nonWaterWindowLoader.LoadNonWaterWindows(Conn, Ctrlr, GenericCommManager.DeviceType_e.cONTROLLER)
                ' Parent is set after assignment so the returned collection knows its owning
                ' controller.
                Ctrlr.ControllerNonWaterWindows.Parent = Ctrlr

                ' LOAD STATION DEVICE SPECIFIC NONWATERWINDOWS
                If TypeOf Ctrlr Is IMSCore.CoreFramework.ACCController Then
                    nonWaterWindowLoader.LoadACCNonWaterWindows(Conn, CType(Ctrlr, IMSCore.CoreFramework.ACCController))

                    itemrow = dtSensors.Select("ControllerID=" & CStr(Ctrlr.ControllerID))
                    LoadSensorFunctions(itemrow, dtSResponses, Ctrlr)
                    itemrow = dtFlowDevices.Select("ControllerID = " & CStr(Ctrlr.ControllerID))
                    ' The first matching flow meter row is used; with none, a fresh meter takes
                    ' the next FlowSensors counter value.
                    If itemrow.Length > 0 Then
                        LoadControllerFlowDevice(itemrow, Ctrlr)
                    Else
                        ' NO FLOW METER IN THE DB YET, SO WE CREATE ONE WITH THE NEXT FREE ID.
                        Ctrlr.FlowMeter = New IMSCore.CoreFramework.FlowMeter
                        Ctrlr.FlowMeter.ID = Ctrlr.Site.System(TableType.FlowSensors_tt_e)
                        Ctrlr.Site.System(TableType.FlowSensors_tt_e) += 1
                    End If
                    ' Both paths end with the meter pointing back at its controller.
                    Ctrlr.FlowMeter.Controller = Ctrlr

                End If

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub


        ''' <summary>
        ''' Builds a flow meter from the first row only and leaves through Exit Sub; an empty array
        ''' leaves ctrl.FlowMeter unchanged. Null address, DomId and location fall back to 0, and
        ''' the meter is set to port A.
        ''' </summary>
        Private Sub LoadControllerFlowDevice(ByVal itemrows() As DataRow, ByRef ctrl As IMSCore.CoreFramework.ControllerBase)
            Dim fm As IMSCore.CoreFramework.FlowMeter
            Try

                ' THERE IS NO DIRTY FLAG FOR FLOW SENSOR.
                For Each itemrow As DataRow In itemrows

                    fm = New IMSCore.CoreFramework.FlowMeter

                    fm.ID = CInt(itemrow.Item("ID"))

                    fm.FlowMeterName = Trim(CStr(itemrow.Item("flowmetername")))
                    fm.FlowMeterType = CType(CInt(itemrow.Item("flowmetertype")), FlowMeterType_e)

                    fm.PipeSize = CInt(itemrow.Item("pipesize"))
                    fm.Delay = CInt(itemrow.Item("Delay"))
                    If Not itemrow.IsNull("Address") Then
                        fm.Address = CInt(itemrow.Item("Address"))
                    Else
                        fm.Address = 0
                    End If

                    If Not itemrow.IsNull("DomId") Then
                        fm.DomID = CInt(itemrow.Item("DomId"))
                    Else
                        fm.DomID = 0
                    End If

                    If Not itemrow.IsNull("SensorLocation") Then
                        fm.SensorLocation = CType(CInt(itemrow.Item("SensorLocation")), ControllerEmulation.SharedLib.SensorLocationType)
                    Else
                        fm.SensorLocation = CType(0, ControllerEmulation.SharedLib.SensorLocationType)
                    End If
                    fm.IsPortA = True
                    fm.Controller = ctrl

                    fm.DataStatus = DataStatus_e.Unmodified
                    ctrl.FlowMeter = fm
                    Exit Sub
                Next itemrow

            Catch e As Exception
                ueh.HandleException(e, True)
                Exit Sub
            End Try

        End Sub


        ''' <summary>
        ''' Creates a runtime for the given device and program with idnum as its ID, then advances
        ''' idnum by one through ByRef so the caller can write it back to the system counter. If
        ''' building fails and the handler returns, the result is Nothing, which the caller checks.
        ''' </summary>
        Private Function NextRuntime(ByRef idnum As Integer, ByVal cdev As ControllerEmulation.IStationDevice, ByVal prog As IMSCore.CoreFramework.ProgramBase) As IMSCore.CoreFramework.RuntimeBase
            Try
                Dim runt As New IMSCore.CoreFramework.RuntimeBase

                runt.ID = idnum
                runt.StationDevice = cdev
                runt.ProgramIndex = prog.ProgramIndex
                runt.Program = prog
                idnum = idnum + 1
                Return runt

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Function


        ''' <summary>
        ''' Fills the pre-created event slots of a manual: a row with localid n goes into slot n-1.
        ''' A positive station ID wins over an SSG ID; if neither is positive the slot keeps no
        ''' device. Afterwards each slot still holding EventID -1 takes the next CustMansEvents
        ''' counter value, so unsaved slots get distinct IDs.
        ''' </summary>
        Private Sub LoadCustomManualEvents(ByVal ManEvsdRow() As DataRow, ByVal custMan As IMSCore.CoreFramework.CustomManual, ByVal ctrlr As IMSCore.CoreFramework.ACCController)
            Try

                Dim ManEv As IMSCore.CoreFramework.CustomManualEvent
                For Each itemrow As DataRow In ManEvsdRow
                    ManEv = custMan.CustomManualEvents( _
                            CInt((itemrow.Item("localid") - 1)))
                    If Not ManEv Is Nothing Then
                        ManEv.EventID = CInt(itemrow.Item("EventID"))
                        ManEv.LocalID = CInt(itemrow.Item("LocalID"))
                        ManEv.CustomManual = custMan
                        ManEv.Runtime = CInt(itemrow.Item("runtime"))
                        If itemrow.Item("stationid") > 0 Then
                            ManEv.StationDevice = ctrlr.GetStationByID(CInt(itemrow.Item("stationid")))
                        ElseIf itemrow.Item("ssgid") > 0 Then
                            ManEv.StationDevice = ctrlr.GetSSGByID(CInt(itemrow.Item("ssgid")))
                        End If

                    End If
                Next
                For Each man As IMSCore.CoreFramework.CustomManualEvent In custMan.CustomManualEvents
                    If man.EventID = -1 Then
                        man.EventID = ctrlr.Site.System(TableType.CustMansEvents_tt_e)
                        ctrlr.Site.System(TableType.CustMansEvents_tt_e) += 1
                    End If
                Next
            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub

        ''' <summary>
        ''' Creates one manual per row, gives it empty event slots through CreateCMESlots before
        ''' filling them from the cached event rows, and appends it to the controller's list.
        ''' </summary>
        Private Sub LoadCustomManual(ByVal CustManRow() As DataRow, ByVal ctrl As IMSCore.CoreFramework.ACCController)
            Try
                Dim ConvCustMan As IMSCore.CoreFramework.CustomManual
                Dim itemrow() As DataRow

                For Each row As DataRow In CustManRow
                    ConvCustMan = New IMSCore.CoreFramework.CustomManual
                    ConvCustMan.ID = CInt(row.Item("CustomManualID"))
                    ConvCustMan.LocalID = CInt(row.Item("LocalID"))
                    ConvCustMan.Name = CStr(row.Item("Name"))
                    ConvCustMan.UseStationCycleAndSoak = CBool(row.Item("UseStationCycleAndSoak"))
                    ConvCustMan.Controller = ctrl

                    itemrow = custDefManEvs.Select("CustomManualID = " & CStr(ConvCustMan.ID))

                    ConvCustMan.CreateCMESlots(False)
                    LoadCustomManualEvents(itemrow, ConvCustMan, ctrl)
                    ConvCustMan.DataStatus = DataStatus_e.Unmodified

                    ctrl.CustomManualList.Add(ConvCustMan)
                Next

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub

        ''' <summary>
        ''' Adds each station named by a member row to the SSG and records the member row's ID on
        ''' the station. It does nothing when the SSG is Nothing or the controller has no stations
        ''' yet, and skips member rows whose station cannot be found.
        ''' </summary>
        Private Sub LoadSSGMembers(ByVal ssgMemberRow() As DataRow, ByVal ssg As IMSCore.CoreFramework.SSG, ByVal ctrl As IMSCore.CoreFramework.ACCController)
            Dim stat As IMSCore.CoreFramework.Station

            Try

                If ssg Is Nothing Then
                    Exit Sub
                End If
                If ctrl.StationList.Count <= 0 OrElse ssg Is Nothing Then
                    Exit Sub
                End If
                For Each itemrow As DataRow In ssgMemberRow
                    stat = ctrl.GetStationByID(CInt(itemrow.Item("stationid")))
                    If Not stat Is Nothing Then
                        stat.SSGMemberID = CInt(itemrow.Item("SSGMemberID"))
                        ssg.Add(stat)
                    End If
                Next

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub
        ''' <summary>
        ''' Collects one day's points into an ACCFlowDataPoints dated that day and adds it to the
        ''' controller's archive; a null flow or minute reads as 0.
        ''' </summary>
        Private Sub LoadControllerFlowPoints(ByVal points() As DataRow, ByVal ctler As IMSCore.CoreFramework.ACCController, ByVal today As Date)
            Try
                Dim FDP As New ACCFlowDataPoints
                Dim it As Integer
                Dim itemrow As DataRow
                Dim fp As FlowPoint
                Dim ID As Integer
                Dim flow As Integer
                Dim minute As Integer
                For Each itemrow In points
                    fp = New FlowPoint
                    FDP.RetrievalDate = today
                    ID = CInt(itemrow.Item("PointID"))
                    If Not itemrow.IsNull("Flow") Then
                        flow = CInt(itemrow.Item("Flow"))
                    Else
                        flow = 0
                    End If
                    If Not itemrow.IsNull("MinuteVal") Then
                        minute = CInt(itemrow.Item("MinuteVal"))
                    Else
                        minute = 0
                    End If
                    fp.Flow = flow
                    fp.MinuteVal = minute
                    FDP.Add(fp)
                    it = it + 1
                    ' it counts points added, so the loop stops after the 1452nd point, when it
                    ' reaches 1452 and exceeds 1451.
                    If it > 1451 Then
                        'we've added all of the detail points, if there are more in the table they are not expected
                        ' it would indicate an error
                        Exit For
                    End If
                Next
                ' Added even when the loop stopped early; the caller only calls with a non-empty
                ' array.
                ctler.ArchivedFlowDetails.Add(FDP)
            Catch e As Exception
                ueh.HandleException(e, True)
            End Try
        End Sub
        ''' <summary>
        ''' Writes stored SSG rows onto the default SSGs already created for the controller, matched
        ''' by the row's localid. Each SSG's LocalID is then renumbered 1, 2, 3 in row order through
        ''' the local ssgid counter rather than copied from the row, and its members are loaded from
        ''' the cached SSGMembers table.
        ''' </summary>
        Private Sub SyncSsgWDB(ByVal itemrow() As DataRow, ByVal ctrl As IMSCore.CoreFramework.ACCController)
            Try
                Dim flow, decpf As Single

                Dim cyct, soakt, limit, delay, ssgid, lid, runmode As Integer
                Dim master, master2 As Boolean

                Dim row As DataRow

                Dim ssgname As String = ""
                Dim convSSG As IMSCore.CoreFramework.SSG
                Dim ssgdr() As DataRow

                For Each row In itemrow
                    lid = CInt(row.Item("localid"))
                    convSSG = ctrl.SSGList.GetByLocalID(lid)

                    ' A null name takes a localised default; null waterflowunits, cycle and soak
                    ' times become 0.
                    If Not row.IsNull("ssgname") Then
                        ssgname = Trim(CStr(row.Item("ssgname")))
                    Else
                        ssgname = I18n.GetString("IMMS_SSG_1960")
                    End If
                    If Not row.IsNull("waterflowunits") Then
                        runmode = CInt(row.Item("waterflowunits"))
                    Else
                        runmode = 0
                    End If
                    If Not row.IsNull("cycletime") Then
                        cyct = CInt(row.Item("cycletime"))
                    Else
                        cyct = 0
                    End If
                    If Not row.IsNull("soaktime") Then
                        soakt = CInt(row.Item("soaktime"))
                    Else
                        soakt = 0
                    End If
                    If Not row.IsNull("decpf") Then
                        decpf = CSng(row.Item("decpf"))
                    Else
                        decpf = CSng(2)
                    End If
                    If Not row.IsNull("Limit") Then
                        limit = CInt(row.Item("Limit"))
                    Else
                        limit = 0
                    End If
                    If Not row.IsNull("Delay") Then
                        delay = CInt(row.Item("Delay"))
                    Else
                        delay = 0
                    End If
                    If Not row.IsNull("MasterValve") Then
                        master = CBool(row.Item("MasterValve"))
                    Else
                        master = False
                    End If

                    If Not row.IsNull("MV2") Then
                        master2 = CBool(row.Item("mv2"))
                    Else
                        master2 = False
                    End If
                    convSSG.Name = ssgname
                    convSSG.MasterValve = master
                    convSSG.MasterValve2 = master2
                    convSSG.SSGID = CInt(row.Item("ssgid"))
                    convSSG.Controller = ctrl
                    ssgid = ssgid + 1
                    convSSG.LocalID = CShort(ssgid)
                    ' The stored waterflowunits integer is cast straight to FlowUnit_e.
                    convSSG.WaterFlowUnit = CType(runmode, FlowUnit_e)
                    convSSG.CycleTime = cyct
                    convSSG.SoakTime = soakt
                    ' Flow is converted with no null check, so a null flow throws and the handler
                    ' ends the sync for the remaining rows.
                    convSSG.WaterFlow = CSng(row.Item("flow"))

                    ssgdr = dtMembers.Select("SSGID = " & convSSG.SSGID)

                    LoadSSGMembers(ssgdr, convSSG, ctrl)
                    convSSG.DataStatus = DataStatus_e.Unmodified

                Next

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub

        ''' <summary>
        ''' Builds one program per row, as ACCProgram or BProgram by controller type, then loads its
        ''' schedule, stored station runtimes, gap-filling runtimes, SSG runtimes for ACC, and start
        ''' times before appending it to ProgramsList. maxruntPerConf is the start time limit from
        ''' snum.
        ''' </summary>
        Private Sub LoadCtrlrConfigs(ByVal itemrow() As DataRow, ByVal ctl As IMSCore.CoreFramework.ControllerBase, ByVal maxruntPerConf As Integer)
            Dim conf As IMSCore.CoreFramework.ProgramBase

            Try
                Dim r As Integer
                Dim runtims() As DataRow, strtprow() As DataRow
                Dim runt As IMSCore.CoreFramework.RuntimeBase
                Dim nextID As Integer
                For Each temp As DataRow In itemrow
                    If TypeOf ctl Is IMSCore.CoreFramework.ACCController Then
                        conf = New IMSCore.CoreFramework.ACCProgram(ctl, CInt(temp.Item("LocalID")))
                    Else
                        conf = New IMSCore.CoreFramework.BProgram(ctl, ctl.ControllerType, CInt(temp.Item("LocalID")))
                    End If
                    With conf
                        .ProgramStartTimes.MaxTimes = maxruntPerConf
                        .ProgramID = CInt(temp.Item("ProgramID"))

                        .ProgramIndex = CInt(temp.Item("LocalID"))

                        .FirstDate = CDate(temp.Item("FirstDate"))

                        If Not temp.IsNull("Name") Then
                            .ProgramName = Trim(CStr(temp.Item("Name")))
                        Else
                            .ProgramName = ""
                        End If

                        ' Program names are cut to 12 characters.
                        If Len(conf.ProgramName) > 12 Then
                            conf.ProgramName = Left(conf.ProgramName, 12)
                        End If
                        If TypeOf conf Is IMSCore.CoreFramework.ACCProgram Then
                            If Not temp.IsNull("SeasonAdjust") Then
                                CType(conf, IMSCore.CoreFramework.ACCProgram).SeasonAdjust = CInt(temp.Item("SeasonAdjust"))
                            Else
                                ' A null season adjust gives 100, a null station delay 0, a null
                                ' start mode 1 and a null season adjust mode the program-level
                                ' mode.
                                CType(conf, IMSCore.CoreFramework.ACCProgram).SeasonAdjust = 100

                            End If
                            If Not temp.IsNull("StationDelay") Then
                                CType(conf, IMSCore.CoreFramework.ACCProgram).StationDelay = CInt(temp.Item("StationDelay"))
                            Else
                                CType(conf, IMSCore.CoreFramework.ACCProgram).StationDelay = 0
                            End If
                            If Not temp.IsNull("StartMode") Then
                                .ProgramStackOverlapSetting = CType(CByte(temp.Item("StartMode")), ProgramStackOverlapSetting)
                            Else
                                .ProgramStackOverlapSetting = CType(1, ProgramStackOverlapSetting)
                            End If

                            If Not temp.IsNull("SeasonAdjustMode") Then
                                'FROM HERE ON THIS WILL BE STOREED IN ACCCTRLR TBL TO COORDINAE WITH TEH CTRLR
                                CType(conf, IMSCore.CoreFramework.ACCProgram).SeasonAdjustMode = CType(CInt(temp.Item("SeasonAdjustMode")), ACCSeasonAdjustMode)

                            Else
                                CType(conf, IMSCore.CoreFramework.ACCProgram).SeasonAdjustMode = IMMSEnums.ACCSeasonAdjustMode.ProgramLevelSeasonAdjust_e
                            End If

                        End If
                        SetCtrlrProgramType(temp, conf)

                        runtims = dtRuntimes.Select("ProgramID = " & CStr(conf.ProgramID))

                        LoadCtrlrProgramRuntimes(runtims, conf, ctl)
                        ' HERE WE FILTER THROUGH THE UNCLAIMED RUNTIMES AND CLAIM THEM AS OUR OWN
                        If conf.Runtimes.Count <> ctl.StationList.Count Then
                            r = conf.Runtimes.Count

                            For stationIndex As Integer = r To ctl.StationList.Count - 1
                                Dim dev As ControllerEmulation.IStationDevice = ctl.StationList(stationIndex)
                                ' STATIONS IN THE STATIONLIST THAT ARE NOT CLAIMED BY RUNTIMES GET NEW RUNTIMES WITH NEW ID'S.
                                nextID = ctl.Site.System(TableType.RunTimes_tt_e)
                                runt = Nothing
                                runt = NextRuntime(nextID, dev, conf)
                                If Not runt Is Nothing Then
                                    ctl.Site.System(TableType.RunTimes_tt_e) = nextID
                                    conf.Runtimes.Add(runt)
                                End If

                            Next

                        End If

                        If TypeOf conf Is IMSCore.CoreFramework.BProgram Then
                            If conf.Runtimes.Count <> ctl.StationDevices.Count Then


                            End If

                        Else
                            ' NOW, LOAD THE SSGS (ALL OF THEM, ALL THE TIME) THAT WAY 
                            ' WHEN WE GET A CONFIG OUT OF ACC RTS OR OTHERWISE WE KNOW THAT WE ARE GETTING
                            ' ALL VALUES IN ABSOLUTION.
                            For Each ssg As IMSCore.CoreFramework.SSG In CType(ctl, IMSCore.CoreFramework.ACCController).SSGList
                                ' Every SSG gets a runtime slot on the program before stored SSG
                                ' runtimes are applied, so LoadProgSSGRuntimes can index slots by
                                ' localid.
                                CType(conf, IMSCore.CoreFramework.ACCProgram).AddSSGRuntime(CType(conf, IMSCore.CoreFramework.ACCProgram), ssg, False)
                            Next

                            ' BP AND NON SSG AWARE CONTROLLERS - RUNTIMES ARE STATION LEVEL ONLY
                            ' ACC - RUNTIME IS LVL ONE AND SSG LEVEL FOR DETAILED CONTROL.

                            runtims = dtRs_ssg.Select("ProgramID = " & CStr(conf.ProgramID))
                            LoadProgSSGRuntimes(runtims, conf)
                            If CType(conf, IMSCore.CoreFramework.ACCProgram).Runtimes.Count + _
                                CType(conf, IMSCore.CoreFramework.ACCProgram).RuntimesSSGs.Count _
                                <> ctl.StationDevices.Count Then


                            End If
                        End If


                        ' NOW WE ARE GOING TO DO THE VITAL START TIMES
                        strtprow = dtStartTimes.Select("ProgramID = " & conf.ProgramID)

                        LoadProgStartTimes(strtprow, conf)

                        .DataStatus = DataStatus_e.Unmodified
                    End With

                    ' Programs are appended in row order, and sensors later pair responses with
                    ' programs by this position.
                    ctl.ProgramsList.Add(conf)

                Next
            Catch e As Exception
                ueh.HandleException(e, True)
            End Try


        End Sub

        ''' <summary>
        ''' Builds stations from the controller's rows in row order, aligns each station's unit
        ''' label with the system unit, fills ACC-only settings, and adds it to StationList only
        ''' while the list is below Rules.MaxStations.
        ''' </summary>
        Private Sub LoadCtrlrStations(ByVal itemrow() As DataRow, ByVal Ctl As IMSCore.CoreFramework.ControllerBase, ByVal dirty As Boolean)
            Dim TheControl As IMSCore.CoreFramework.Station
            Try

                Dim lid As Integer

                For Each row As DataRow In itemrow
                    If TypeOf Ctl Is IMSCore.CoreFramework.ACCController Then
                        TheControl = New IMSCore.CoreFramework.StationACC
                    Else
                        TheControl = New IMSCore.CoreFramework.Station
                    End If
                    TheControl.StationID = CInt(row.Item("StationID"))
                    TheControl.LocalID = CShort(row.Item("LocalID"))
                    TheControl.Controller = Ctl
                    TheControl.Name = CStr(row.Item("StationName"))

                    TheControl.WaterFlowSetting = CType(CInt(row.Item("WaterFlowUnits")), WaterFlowSetting_e)

                    ' SYNC SOME OPTIONS WITH OUR SYSTEM SELECTION
                    Select Case Ctl.Site.System.WaterFlowUnit

                        ' Cubic metres forces M3PH; GPM keeps GPH or GPM and maps anything else to
                        ' GPM; LPM sets the unit but leaves the stored setting label as read.
                        ' WaterFlow itself is not converted here.
                        Case FlowUnit_e.CubicMeters
                            TheControl.WaterFlowUnit = FlowUnit_e.CubicMeters

                            If TheControl.WaterFlowSetting <> WaterFlowSetting_e.M3PH Then
                                TheControl.WaterFlowSetting = WaterFlowSetting_e.M3PH

                            End If
                        Case FlowUnit_e.GPM
                            TheControl.WaterFlowUnit = FlowUnit_e.GPM

                            If Not (TheControl.WaterFlowSetting = WaterFlowSetting_e.GPH Or _
                            TheControl.WaterFlowSetting = WaterFlowSetting_e.GPM) Then
                                TheControl.WaterFlowSetting = WaterFlowSetting_e.GPM

                            End If
                        Case FlowUnit_e.LPM
                            TheControl.WaterFlowUnit = FlowUnit_e.LPM

                    End Select

                    TheControl.MasterValve = CBool(row.Item("MasterValve"))
                    TheControl.CycleTime = CInt(row.Item("CycleTime"))
                    TheControl.SoakTime = CInt(row.Item("SoakTime"))
                    TheControl.ActiveFlag = CBool(row.Item("ActiveFlag"))
                    TheControl.ModifiedFlag = CBool(row.Item("ModifiedFlag"))

                    ' add this control to the station list for the selected controller

                    lid = lid + 1
                    ' The row's LocalID is replaced by position: the first station read becomes 1,
                    ' the next 2, and so on, closing gaps in stored IDs. A station later dropped
                    ' by the limit check still used up a number.
                    TheControl.LocalID = CShort(lid)
                    ' Station names are cut to 12 characters.
                    If Len(TheControl.Name) > 12 Then
                        TheControl.Name = Left(TheControl.Name, 12)
                    End If
                    If TypeOf TheControl Is IMSCore.CoreFramework.StationACC Then

                        If Not row.IsNull("DecPF") Then
                            CType(TheControl, IMSCore.CoreFramework.StationACC).DecoderPowerFactor = CSng(row.Item("DecPF"))
                        Else
                            ' A null DecPF gives 2, a null Limit 115, a null Delay 0 and a null
                            ' MV2 False.
                            CType(TheControl, IMSCore.CoreFramework.StationACC).DecoderPowerFactor = CSng(2)
                        End If

                        If Not row.IsNull("MV2") Then
                            CType(TheControl, IMSCore.CoreFramework.StationACC).MasterValve2 = CBool(row.Item("MV2"))
                        Else
                            CType(TheControl, IMSCore.CoreFramework.StationACC).MasterValve2 = False
                        End If

                        If Not row.IsNull("Limit") Then
                            CType(TheControl, IMSCore.CoreFramework.StationACC).FlowLimitPercentage = CInt(row.Item("Limit"))
                        Else
                            CType(TheControl, IMSCore.CoreFramework.StationACC).FlowLimitPercentage = 115
                        End If

                        If Not row.IsNull("Delay") Then
                            CType(TheControl, IMSCore.CoreFramework.StationACC).FlowAlarmDelay = CInt(row.Item("Delay"))
                        Else
                            CType(TheControl, IMSCore.CoreFramework.StationACC).FlowAlarmDelay = 0
                        End If

                        If Not row.IsNull("FlowDesignation") Then
                            ' Stored values 16383 and &HFFEF both load as FlowNotLearned and 32767
                            ' as FlowNotMonitored; any other number is cast straight to the enum,
                            ' and a null gives FlowNotLearned.
                            If row.Item("FlowDesignation") = 16383 Then
                                CType(TheControl, IMSCore.CoreFramework.StationACC).FlowDesignation = ACCFlowDesignation_e.FlowNotLearned
                            ElseIf row.Item("FlowDesignation") = 32767 Then
                                CType(TheControl, IMSCore.CoreFramework.StationACC).FlowDesignation = ACCFlowDesignation_e.FlowNotMonitored
                            ElseIf row.Item("FlowDesignation") = &HFFEF Then
                                CType(TheControl, IMSCore.CoreFramework.StationACC).FlowDesignation = ACCFlowDesignation_e.FlowNotLearned
                            Else
                                CType(TheControl, IMSCore.CoreFramework.StationACC).FlowDesignation = CType(CInt(row.Item("FlowDesignation")), ACCFlowDesignation_e)

                            End If
                        Else
                            CType(TheControl, IMSCore.CoreFramework.StationACC).FlowDesignation = ACCFlowDesignation_e.FlowNotLearned
                        End If

                    End If

                    TheControl.WaterFlow = CSng(row.Item("WaterFlow"))

                    ' HERE IS THE MAX STATION CHECK 
                    ' FOR VERSION 2.0 WE CAN SILENTLY DROP STATIONS THAT GO BEYOND THE LIMIT

                    If Ctl.StationList.Count < CInt(Ctl.Rules.MaxStations) Then

                        TheControl.DataStatus = DataStatus_e.Unmodified
                        Ctl.StationList.add(TheControl)

                    End If

                Next

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try


        End Sub


        ''' <summary>
        ''' Creates one alarm per row. B controllers keep only alarms whose type is not eNoAlarm;
        ''' ACC alarms are all kept and also carry description, mode and reason codes and a program
        ''' index.
        ''' </summary>
        Private Sub LoadCtrlrAlarms(ByVal itemrow() As DataRow, ByVal ctl As IMSCore.CoreFramework.ControllerBase)
            Dim alm As IMSCore.CoreFramework.Alarm
            Try

                For Each temp As DataRow In itemrow
                    If TypeOf ctl Is IMSCore.CoreFramework.ACCController Then
                        alm = New IMSCore.CoreFramework.AlarmACC
                    Else
                        alm = New IMSCore.CoreFramework.Alarm
                    End If
                    alm.AlarmID = CInt(temp.Item("AlarmID"))
                    alm.LocalID = CInt(temp.Item("LocalID"))
                    alm.Controller = ctl

                    alm.AlarmType = CType(CInt(temp.Item("Type")), EnumAlarmType)
                    alm.AlarmDate = CDate(temp.Item("Date"))
                    alm.StartTime = CDate(temp.Item("StartTime"))
                    alm.Duration = CInt(temp.Item("Duration"))
                    'Old D2000000 schema compatability
                    If temp.Item("CompleteFlag") = True Then
                        alm.CompleteFlag = True
                    Else
                        alm.CompleteFlag = False
                    End If
                    If temp.Item("NotReadFlag") = True Then
                        alm.NotReadFlag = True
                    Else
                        alm.NotReadFlag = False
                    End If

                    If TypeOf ctl Is IMSCore.CoreFramework.BController Then
                        alm.DataStatus = DataStatus_e.Unmodified
                        If alm.AlarmType <> EnumAlarmType.eNoAlarm Then
                            ctl.AlarmList.Add(alm)
                        End If
                    Else
                        Dim oBasedAlarm As IMSCore.CoreFramework.AlarmACC = _
                                CType(alm, IMSCore.CoreFramework.AlarmACC)
                        Dim alarmDesc As enumAlarmEventLog = _
                                CType(CInt(temp.Item("ACCDescriptionCode")), enumAlarmEventLog)
                        oBasedAlarm.LogType = 3
                        oBasedAlarm.Description_ACC = CType(alarmDesc, Integer)

                        Dim modeID As enumModeID = _
                                CType(CInt(temp.Item("ACCModeCode")), enumModeID)
                        oBasedAlarm.Mode_ACC = CType(modeID, Integer)

                        Dim alarmReason As enumAlarmReason = _
                                CType(CInt(temp.Item("ACCReasonCode")), enumAlarmReason)
                        oBasedAlarm.Reason_ACC = CType(alarmReason, Integer)

                        oBasedAlarm.Controller = ctl

                        Try
                            oBasedAlarm.EventDate_ACC = CDate(temp.Item("StartTime"))
                        Catch ex As Exception

                        End Try

                        Dim accProgID As Integer = CInt(temp.Item("ACCProgramID"))
                        ' -1 means no program; otherwise the program ID is mapped to its index. An
                        ' ID missing from ProgramsList yields Nothing from GetProgIndex, which
                        ' CInt turns into 0 and the next line into -1.
                        If accProgID = -1 Then
                            oBasedAlarm.ProgramIndex = -1
                        Else
                            Dim progIndex As Integer = CInt(GetProgIndex(CType(ctl, IMSCore.CoreFramework.ACCController), accProgID))
                            If progIndex = 0 Then progIndex = -1
                            oBasedAlarm.ProgramIndex = progIndex
                        End If

                        alm.DataStatus = DataStatus_e.Unmodified
                        ctl.AlarmList.Add(alm)
                    End If

                Next

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub

        ''' <summary>
        ''' Returns the ProgramIndex of the program with the given ID, searching ProgramsList in
        ''' order; ProgramsList must already be loaded. With no As clause the result is an Object,
        ''' and when nothing matches the function ends without a Return and yields Nothing.
        ''' </summary>
        Private Function GetProgIndex(ByVal ctrl As IMSCore.CoreFramework.ACCController, ByVal programID As Integer)
            'Used only for ACC controllers
            Try


                Dim prog As IMSCore.CoreFramework.ACCProgram
                For Each prog In ctrl.ProgramsList
                    If prog.ProgramID = programID Then
                        Return prog.ProgramIndex
                    End If
                Next
            Catch e As Exception
                ueh.HandleException(e, True)
            End Try
        End Function
        ''' <summary>
        ''' Builds the four sensors of an ACC controller with one response per program and
        ''' then fills them from the sensor rows and the sensor response table.
        ''' </summary>
        ''' <param name="SensResponse"></param>
        ''' <param name="allctrls"></param>
        ''' <param name="sens"></param>
        ''' <remarks></remarks>

        Private Sub LoadSensorFunctions(ByVal SensResponse() As DataRow, ByVal allctrls As DataTable, ByRef sens As IMSCore.CoreFramework.ACCController)
            Try

                Dim programNumber As Integer
                Dim sr As IMSCore.CoreFramework.ACCSensorResponse
                Dim responses As IMSCore.CoreFramework.ACCSensorResponses
                ' Any existing sensors are replaced; every new sensor and response starts with ID
                ' -1, and responses follow ProgramsList, so programs must be loaded first.
                sens.Sensors = New IMSCore.CoreFramework.Sensors

                For ge As Integer = 1 To 4
                    Dim sensor As IMSCore.CoreFramework.SensorACC
                    sensor = New IMSCore.CoreFramework.SensorACC
                    sensor.Controller = sens
                    sensor.SensorID = -1
                    sensor.Controller = sens
                    sensor.SensorNumber = ge

                    sensor.SensorResponse = SensorResponse_e.Report_Only
                    sensor.SensorType = SensorTypes_e.None
                    responses = New IMSCore.CoreFramework.ACCSensorResponses

                    For programNumber = 1 To sens.ProgramsList.Count
                        sr = New IMSCore.CoreFramework.ACCSensorResponse()
                        sr.ID = -1
                        sr.SensorInput = CShort(ge)
                        sr.LocalID = CShort(programNumber)
                        ' Response n points at ProgramsList item n-1, so a response's LocalID is
                        ' its program's position plus one.
                        sr.Program = CType(sens.ProgramsList.Item(programNumber - 1), IMSCore.CoreFramework.ACCProgram)
                        sr.DataStatus = DataStatus_e.Unmodified
                        sensor.SensorResponses.add(sr)
                    Next
                    sens.Sensors.add(sensor)
                Next

                ' SensResponse holds this controller's sensor rows and allctrls the whole response
                ' table; each row updates the sensor whose number equals its LocalID.
                For Each itemrow1 As DataRow In SensResponse
                    For Each snsr As IMSCore.CoreFramework.SensorACC In sens.Sensors
                        If (itemrow1("LocalID") = snsr.SensorNumber) Then
                            snsr.SensorID = itemrow1.Item("sensorid")
                            snsr.SensorNumber = itemrow1.Item("LocalID")
                            snsr.SensorResponse = itemrow1.Item("sensorresponse")
                            snsr.SensorShutdownTime = itemrow1.Item("SensorShutdownTime")
                            snsr.SensorTriggerDelay = itemrow1.Item("SensorTriggerDelay")
                            snsr.SensorType = itemrow1.Item("sensortype")

                            If Not itemrow1.IsNull("SensorLocation") Then
                                snsr.SensorLocation = CType(CInt(itemrow1.Item("SensorLocation")), ControllerEmulation.SharedLib.SensorLocationType)
                            Else
                                snsr.SensorLocation = CType(0, ControllerEmulation.SharedLib.SensorLocationType)
                            End If

                            If Not itemrow1.IsNull("Address") Then
                                snsr.Address = CInt(itemrow1("Address"))
                            Else
                                snsr.Address = 0
                            End If

                            ' DOM_ID comes from the row only for controller-located sensors; ADM1
                            ' gives 0 and any other location gives 1.
                            If snsr.SensorLocation = ControllerEmulation.SharedLib.SensorLocationType.Controller Then
                                If Not itemrow1.IsNull("DomId") Then
                                    snsr.DOM_ID = CInt(itemrow1("DomId"))
                                Else
                                    snsr.DOM_ID = 0
                                End If
                            ElseIf snsr.SensorLocation = ControllerEmulation.SharedLib.SensorLocationType.ADM1 Then
                                snsr.DOM_ID = 0
                            Else
                                snsr.DOM_ID = 1
                            End If

                            If Not itemrow1.IsNull("Port") Then
                                Dim port As SensorPort_e = CType(CInt(itemrow1("Port")), SensorPort_e)
                                ' Port A or a null port sets IsPortA; any other port clears it.
                                If port = SensorPort_e.A Then
                                    snsr.IsPortA = True
                                Else
                                    snsr.IsPortA = False
                                End If
                            Else
                                snsr.IsPortA = True
                            End If

                            If Not itemrow1.IsNull("sensorname") Then
                                snsr.SensorName = Trim(CStr(itemrow1.Item("sensorname")))
                            End If

                            ' Response rows for this controller and sensor input, in LocalID
                            ' order; each row updates the response at LocalID minus one.
                            Dim cRows As DataRow() = allctrls.Select("ControllerID=" & CStr(sens.ControllerID) & "AND SensorInput=" & CStr(snsr.SensorNumber), "LocalID ASC")
                            For Each row As DataRow In cRows
                                sr = Nothing
                                Try

                                    sr = snsr.SensorResponses(CInt(row("LocalID") - 1))


                                Catch ex As Exception
                                    ' An index outside the response list leaves sr Nothing and
                                    ' ends the scan of this sensor's response rows.
                                    If sr Is Nothing Then
                                        Exit For
                                    End If

                                End Try
                                sr.ID = CInt(row("ACCSensorResponseID"))
                                sr.SensorInput = CShort(row("SensorInput"))
                                Dim iacctrl As IMSCore.CoreFramework.ACCProgram = Nothing

                                Try
                                    iacctrl = CType(sens.ProgramsList(sr.LocalID - 1), IMSCore.CoreFramework.ACCProgram)
                                Catch ex As Exception
                                    ' A response whose LocalID has no matching program ends this
                                    ' sensor's response scan.
                                    Exit For
                                End Try
                                sr.Program = iacctrl

                                If row.IsNull("SiteResponse") Then
                                    ' Null site, controller or program response modes become
                                    ' Ignore.
                                    sr.SiteResponse = IMMSEnums.eACCSensorResponse.Ignore
                                Else
                                    sr.SiteResponse = CType(row("SiteResponse"), IMMSEnums.eACCSensorResponse)
                                End If

                                If row.IsNull("ControllerResponseMode") Then
                                    sr.ControllerResponse = IMMSEnums.eACCSensorResponse.Ignore
                                Else
                                    sr.ControllerResponse = CType(row("ControllerResponseMode"), IMMSEnums.eACCSensorResponse)
                                End If

                                If row.IsNull("ProgramResponse") Then
                                    sr.ProgramResponse = IMMSEnums.eACCSensorResponse.Ignore
                                Else
                                    sr.ProgramResponse = CType(row("ProgramResponse"), IMMSEnums.eACCSensorResponse)
                                End If

                                sr.DataStatus = DataStatus_e.Unmodified

                            Next


                        End If
                        snsr.DataStatus = DataStatus_e.Unmodified

                    Next snsr
                Next itemrow1
                ' Sensors and responses not found in the database still hold -1 and take the next
                ' ACCSensors or ACCSensorResponses counter value; with the counter at 40, two new
                ' sensors get 40 and 41 and the counter ends at 42.
                For Each itemrow2 As IMSCore.CoreFramework.SensorACC In sens.Sensors
                    If (itemrow2.SensorID = -1) Then
                        itemrow2.SensorID = sens.Site.System(TableType.ACCSensors_tt_e)
                        sens.Site.System(TableType.ACCSensors_tt_e) = itemrow2.SensorID + 1

                    End If
                    For Each cfds As IMSCore.CoreFramework.ACCSensorResponse In itemrow2.SensorResponses
                        If cfds.ID = -1 Then
                            cfds.ID = sens.Site.System(TableType.ACCSensorResponses_tt_e)
                            sens.Site.System(TableType.ACCSensorResponses_tt_e) = cfds.ID + 1
                        End If
                    Next
                    itemrow2.DataStatus = DataStatus_e.Unmodified
                Next


            Catch e As Exception
                ueh.HandleException(e, True)
            End Try
        End Sub

        ''' <summary>
        ''' Creates a runtime per row whose LocalID maps to a loaded station, capping each duration
        ''' and the count of runtimes per controller type; rows for stations not in StationList are
        ''' skipped.
        ''' </summary>
        Private Sub LoadCtrlrProgramRuntimes(ByVal runtimes() As DataRow, ByRef pro As IMSCore.CoreFramework.ProgramBase, ByRef ctl As IMSCore.CoreFramework.ControllerBase)
            ' WE ONLY NEED PASS A CONTROLLER TO THIS SUB TO LOOK UP ITS STATIONS

            Try

                Dim row As DataRow
                Dim station As IMSCore.CoreFramework.Station
                Dim runt As IMSCore.CoreFramework.RuntimeBase
                Dim rt As Double
                For Each row In runtimes
                    runt = New IMSCore.CoreFramework.RuntimeBase
                    station = ctl.StationList.StationFromLocalID(CInt(row.Item("LocalID")))

                    ' WE CAME ACROSS A BUG WHERE A USER HAD DELETED A STATION IN
                    ' IMMS FOR EXAMPLE AND IN USE IN A CONTROLLER PROGRAM TIME AND 
                    ' WAS LEFT IN A FLOATING STATE. THIS CODE PROTECTS AGAINST THAT.

                    If Not station Is Nothing Then

                        runt.ID = CInt(row.Item("RuntimeID"))
                        runt.StationDevice = station
                        runt.ProgramIndex = pro.ProgramIndex

                        runt.Program = pro
                        rt = CDbl(row.Item("RunTime"))
                        Try
                            ' The x10 flag marks a value stored in tenths: 455 with x10 set loads
                            ' as 45.5. A missing column or unconvertible flag leaves the value as
                            ' stored.
                            If Not row.IsNull("x10") AndAlso CBool(row.Item("x10")) Then
                                rt = CDbl(rt / 10.0)
                            End If
                        Catch e1 As Exception

                        End Try

                        ' For now we will just allow all runtimes and we will cut any
                        ' ICC station's runtime short if it is out of range.
                        ' MAX RUNTIME CODE 

                        If pro.Controller.ControllerType = IMMSEnums.ControllerType_e.ICC_Controller Then
                            ' ICC controllers cap only program index 4, at 720; other types cap at
                            ' Rules.MaxRuntime times 60, so a MaxRuntime of 240 caps at 14400.
                            If pro.ProgramIndex = 4 AndAlso rt > 720 Then
                                rt = 720
                            End If

                        Else
                            If rt > (pro.Controller.Rules.MaxRuntime * 60) Then
                                rt = pro.Controller.Rules.MaxRuntime * 60
                            End If
                        End If
                        runt.Duration = rt
                        ' Per-program runtime limits by numeric controller type: type 1 keeps up
                        ' to 9, type 2 up to 48, type 3 up to 15, any other type has no limit;
                        ' extra rows are dropped.
                        Select Case CInt(pro.Controller.ControllerType)
                            Case 1
                                If pro.Runtimes.Count < 9 Then
                                    pro.Runtimes.Add(runt)
                                End If

                            Case 2
                                If pro.Runtimes.Count < 48 Then
                                    pro.Runtimes.Add(runt)
                                End If

                            Case 3
                                If pro.Runtimes.Count < 15 Then
                                    pro.Runtimes.Add(runt)
                                End If

                            Case Else
                                pro.Runtimes.Add(runt)
                        End Select

                    End If
                Next

            Catch ie As IndexOutOfRangeException
                ' An IndexOutOfRangeException shows a localised message instead of going to the
                ' handler, and the remaining rows for this program are not read.
                MessageBox.Show(I18n.GetString("IMMS_ARUNTIM_1959"))
            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub

        ''' <summary>
        ''' Fills the SSG runtime slots created for every SSG in LoadCtrlrConfigs: a row with
        ''' localid n updates slot n-1 with its duration, ID, SSG and program. Slots no row filled
        ''' keep ID -1 and then take the next RunTimesSSGs counter value.
        ''' </summary>
        Private Sub LoadProgSSGRuntimes(ByVal runtimes() As DataRow, ByRef pro As IMSCore.CoreFramework.ACCProgram)
            ' REMEMBER THIS IS NOT FOR ANY NON-SSG CONTROLLER, THESE ARE ONLY FOR SSG CONTOLLERS
            Try
                ' ALWAYS REMEMBER THAT WHEN PARCELING OUT OBJECTS THE KEY REFERENCES YOU HOLD ARE 
                ' ALL LOCAL I'd's.
                Dim r As DataRow
                For Each r In runtimes
                    Dim runtimesetting As IMSCore.CoreFramework.RuntimeBase = pro.RuntimesSSGs(CInt(r("localid") - 1))
                    If Not runtimesetting Is Nothing Then
                        runtimesetting.Duration = CDbl(r("RunTime"))
                        runtimesetting.ID = CInt(r("RuntimeID"))
                        runtimesetting.StationDevice = CType(pro.Controller, IMSCore.CoreFramework.ACCController).GetSSGByID(CInt(r("SSGID")))
                        runtimesetting.Program = pro
                        runtimesetting.DataStatus = DataStatus_e.Unmodified

                    End If
                Next
                For Each runtimesetting As IMSCore.CoreFramework.RuntimeBase In pro.RuntimesSSGs
                    If runtimesetting.ID = -1 Then
                        runtimesetting.ID = pro.Controller.Site.System(TableType.RunTimesSSGs_tt_e)

                        pro.Controller.Site.System(TableType.RunTimesSSGs_tt_e) += 1
                    End If
                Next
            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub

        ''' <summary>
        ''' Adds a start time per row with a non-null StartTime. LocalID is the row position plus
        ''' one and counts skipped rows, so rows 08:00, null, 14:00 give LocalIDs 1 and 3. The
        ''' trimmed text is stored as both StartTime and EmulatedStart.
        ''' </summary>
        Private Sub LoadProgStartTimes(ByVal startrows() As DataRow, ByRef prog As IMSCore.CoreFramework.ProgramBase)
            Dim stime As IMSCore.CoreFramework.StartTimeIMMS
            Try
                Dim i As Integer

                For Each Row As DataRow In startrows
                    If Not Row.IsNull("StartTime") Then
                        stime = New IMSCore.CoreFramework.StartTimeIMMS
                        stime.ParentProgram = prog
                        stime.LocalID = i + 1
                        stime.ID = CInt(Row.Item("Starttimeid"))

                        If Not Row.IsNull("starttime") Then
                            stime.StartTime = Trim(CStr(Row.Item("Starttime")))
                            stime.EmulatedStart = Trim(CStr(Row.Item("Starttime")))
                        End If

                        stime.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Unmodified
                        prog.ProgramStartTimes.Add(stime)

                    End If
                    i = i + 1
                Next

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub

        Private Sub SetCtrlrProgramType(ByVal row As DataRow, ByRef Conf As IMSCore.CoreFramework.ProgramBase)

            Try
                ' CONTROLLERS MAY HAVE MORE THAN ONE SCHEDULE FLAG SET; ONLY THE FIRST ONE THAT IS SET IS USED.
                If CBool(row.Item("Weekday")) Then
                    Conf.ProgramSchedule.SchedMode = ScheduleMode.weekday_sm

                    Conf.ProgramSchedule.dayOfWeek(0) = CBool(row.Item("Sunday"))
                    Conf.ProgramSchedule.dayOfWeek(1) = CBool(row.Item("Monday"))
                    Conf.ProgramSchedule.dayOfWeek(2) = CBool(row.Item("Tuesday"))
                    Conf.ProgramSchedule.dayOfWeek(3) = CBool(row.Item("Wednesday"))
                    Conf.ProgramSchedule.dayOfWeek(4) = CBool(row.Item("Thursday"))
                    Conf.ProgramSchedule.dayOfWeek(5) = CBool(row.Item("Friday"))
                    Conf.ProgramSchedule.dayOfWeek(6) = CBool(row.Item("Saturday"))

                ElseIf CBool(row.Item("Interval")) Then
                    Conf.ProgramSchedule.SchedMode = ScheduleMode.interval_sm
                    Conf.ProgramSchedule.IntervalLength = CInt(row.Item("IntervalDays"))

                ElseIf CBool(row.Item("Odd")) Then
                    Conf.ProgramSchedule.SchedMode = ScheduleMode.odd_sm

                ElseIf CBool(row.Item("Even")) Then
                    Conf.ProgramSchedule.SchedMode = ScheduleMode.even_sm

                End If
                Dim rs As String
                If Not row.IsNull("FirstDate") Then
                    Try
                    Catch e As Exception
                    End Try

                End If
                If row.IsNull("IntervalOnOffPattern") Then
                    ' A null pattern becomes seven "Y" characters; a stored one is trimmed and
                    ' padded by ScrubFTSTRING.
                    rs = "YYYYYYY"
                Else
                    rs = ScrubFTSTRING(CStr(row.Item("IntervalOnOffPattern")))
                End If
                Conf.ProgramSchedule.IntervalOnOffPattern = rs
                If row.IsNull("OddEvenOnOffPattern") Then
                    rs = "YYYYYYY"
                Else
                    rs = ScrubFTSTRING(CStr(row.Item("OddEvenOnOffPattern")))
                End If
                If row.IsNull("IntervalOddEvenExclusion") Then
                    ' A null exclusion gives None.
                    Conf.ProgramSchedule.IntervalOddEvenExclusion = OddEvenDayExclusion.None

                Else
                    Conf.ProgramSchedule.IntervalOddEvenExclusion = CType(CInt(row.Item("IntervalOddEvenExclusion")), OddEvenDayExclusion)
                End If
                Conf.ProgramSchedule.OddEvenOnOffPattern = rs
                ' Links the schedule back to its program.
                Conf.ProgramSchedule.Program = Conf

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Sub
        ''' <summary>
        ''' Trims the pattern, returns seven "Y" characters for blank input, and pads a shorter
        ''' pattern with "Y" until it has seven characters, e.g. "NYN" becomes "NYNYYYY". Input of
        ''' exactly seven characters after trimming is returned unchanged.
        ''' </summary>
        Private Function ScrubFTSTRING(ByVal stg As String) As String
            Try
                Dim tstg As String
                tstg = Trim(stg)
                If Len(tstg) = 0 Then
                    Return "YYYYYYY"
                End If
                Do
                    If tstg.Length = 7 Then
                        Return tstg
                    Else
                        tstg = tstg & "Y"
                    End If

                Loop

            Catch e As Exception
                ueh.HandleException(e, True)
            End Try

        End Function

    End Class

End Class
End Namespace
