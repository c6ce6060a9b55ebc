#Region " Option Statements "
Option Explicit On 
#End Region

Imports System
Imports GenericCommManager
Imports DraraRen
#Region " Imports "
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.sqlTypes
Imports System.Windows
Imports System.Windows.Forms
#End Region

Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess


        ''' <summary>
        ''' Initializes the values for the system from the database.
        ''' </summary>
        ''' <param name="idb"></param>
        ''' <param name="priam"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetSystem(ByVal idb As IDbConnection, ByRef priam As IMSCore.CoreFramework.IMMSSystem) As Boolean

            ' Replaces priam with a freshly loaded system. It stops the old timer, fills the next
            ' IDs, reads the first systems row and settles the flow unit. It then loads plants,
            ' maps, sites, non-water windows and notes, converts flows if the unit choice changed,
            ' and reads the water cost. Returns False when no systems row exists or on an error
            ' not caught inside.
            Dim unexpectedErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("GetSystem")
            Dim dr As SqlDataReader
            Dim strSQL As String
            Dim unitsChanged As Boolean = False
            Dim unitsSelectionChanged As Boolean = False
            Dim acceptValues As Boolean
            Dim numericValue As Integer
            Dim lastRootMapInfo As IO.FileInfo
            Dim oldFlowUnits As ControllerEmulation.FlowUnit_e
            Dim newGPMUnits As ControllerEmulation.FlowUnit_e
            Dim frmFlowUnits As frmFlowUnitDialog
            Dim dbAccess As IMMSDataAccess.ZombieIsland

            Try

                priam.SignalDBLoading(priam)

                If priam IsNot Nothing Then
                    If priam.ComMGR IsNot Nothing Then
                        If priam.ComMGR.TaskMGR IsNot Nothing Then
                            ' The outgoing system's task timer is stopped before its reference is
                            ' dropped just below.
                            priam.ComMGR.TaskMGR.StopTimer()
                        End If
                    End If
                End If

                ' priam is ByRef, so the caller's reference is replaced here. On any later
                ' failure, including a missing systems row, the caller keeps this new, partly
                ' loaded object.
                priam = Nothing
                priam = New IMSCore.CoreFramework.IMMSSystem

                Call UpdateDBVersion(CType(idb, SqlConnection))

                '
                ' Get system row
                '
                HandleFlowTotals()
                ' Next IDs are filled before the systems row is read, so they are set even when
                ' that row is missing.
                PopulateNextIDs(priam, idb)

                ' With top 1 the loop body runs at most once, and acceptValues records whether any
                ' row existed.
                strSQL = "select top 1 * from systems"
                dr = GetDataReader(idb, strSQL)

                acceptValues = False
                While dr.Read = True
                    acceptValues = True
                    priam.SystemID = CInt(GetReaderItem(dr, "SystemID", True, 0))
                    priam.SystemName = CStr(GetReaderItem(dr, "SystemName", True, ""))
                    ' CType from the stored number to these enums does not check that the number
                    ' is a defined member.
                    priam.CCCPort = CType(GetReaderItem(dr, "BaseUnitPort", True, 0), CommPort_e)
                    priam.ModemPort = CType(GetReaderItem(dr, "ModemPort", True, 0), CommPort_e)
                    priam.SyncInterval = CType(GetReaderItem(dr, "SyncPeriod", True, 0), SyncInterval_e)
                    priam.GetFlowTotalsAtAlarmSync = CBool(GetReaderItem(dr, "GetFlowTotalsAtAlarmSync", True, False))
                    priam.LastRootMapURI = CStr(GetReaderItem(dr, "RootMapURI", True, ""))

                    '
                    ' If we have a path read in from the database
                    '
                    If Len(priam.LastRootMapURI) > 0 Then

                        ' Check to see if the root map has been moved from a previous database location
                        ' This is a failsafe in the event that it has been moved - it could have been passed through
                        ' annual maintenance for example.

                        ' Creat a file info based on the value read in from the database
                        lastRootMapInfo = New IO.FileInfo(priam.LastRootMapURI)

                        '
                        ' Now test to see if the path to this file no longer equals the currently configured
                        ' common application data path plus the current database path.
                        '
                        If ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & _
                           ApplicationFeaturesManager.ActiveDatabase & "\" & IO.Path.GetFileName(priam.LastRootMapURI) <> _
                           priam.LastRootMapURI Then

                            ' Only the file name is kept; the folder becomes the common data
                            ' folder plus \Data\Maps\ plus the active database name. Example: a
                            ' stored ...\Old\Site.map becomes <common data
                            ' folder>\Data\Maps\<active database>\Site.map.
                            priam.LastRootMapURI = _
                            ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & _
                            ApplicationFeaturesManager.ActiveDatabase & "\" & IO.Path.GetFileName(priam.LastRootMapURI)
                        End If

                    End If
                    ' as this data is time, we only want the time part of the date check
                    priam.SyncStartTime = CStr(GetReaderItem(dr, "SyncStartTime", True, "12:00 AM"))
                    priam.LastSyncTime = TimeValue(CStr(GetReaderItem(dr, "LastSyncTime", True, "12:00 AM")))
                    priam.LastSyncDate = DateValue(CStr(GetReaderItem(dr, "LastSyncDate", True, "12:00 AM")))

                    priam.ACCHardwirePort = CType(GetReaderItem(dr, "AccHardwirePort", True, 0), CommPort_e)
                    priam.AlarmSyncInterval = CType(GetReaderItem(dr, "AlarmSyncPeriod", True, 0), AlarmSyncInterval_e)

                    ' please note if we ever change from 24HR time, u must change database data
                    priam.AlarmSyncStartTime = CDate(GetReaderItem(dr, "AlarmSyncStartTime", True, "12:00 AM")).ToString("t")

                    priam.LastAlarmSyncDate = CType(GetReaderItem(dr, "LastAlarmSyncDate", True, DateValue("12:00 AM")), Date)
                    priam.LastAlarmSyncTime = CType(GetReaderItem(dr, "LastAlarmSyncTime", True, TimeValue("12:00 AM")), Date)

                    priam.BackupTime = CType(GetReaderItem(dr, "BackupTime", True, TimeValue("10:00 AM")), Date)

                    '
                    ' Gather the water flow units for the system from the database
                    '
                    numericValue = CInt(GetReaderItem(dr, "WaterFlowUnit", True, -1))

                    ' -1 is the default passed to GetData. A stored 0, 1 or 2 maps to GPM, lperm
                    ' or m3perhr. -1 or any other number sets unitsChanged, which later asks the
                    ' user for the unit.
                    If numericValue <> -1 Then

                        Select Case numericValue
                            Case 0
                                priam.WaterFlowUnit = ControllerEmulation.FlowUnit_e.GPM
                            Case 1
                                priam.WaterFlowUnit = ControllerEmulation.FlowUnit_e.Liters
                            Case 2
                                priam.WaterFlowUnit = ControllerEmulation.FlowUnit_e.CubicMeters
                            Case Else
                                unitsChanged = True
                        End Select

                    Else

                        unitsChanged = True

                    End If 'Valid water flow units available from the databased

                    priam.SpecialistAccount = CStr(GetReaderItem(dr, "SpecialistAccount", True, ""))
                    priam.SpecialistAddress = CStr(GetReaderItem(dr, "SpecialistAddress", True, ""))
                    priam.SpecialistEMail = CStr(GetReaderItem(dr, "SpecialistEmail", True, ""))
                    priam.SpecialistFax = CStr(GetReaderItem(dr, "SpecialistFax", True, ""))
                    priam.SpecialistName = CStr(GetReaderItem(dr, "SpecialistName", True, ""))
                    priam.SpecialistPhone = CStr(GetReaderItem(dr, "SpecialistPhone", True, ""))

                End While

                ' The reader must be closed before other commands run on this connection, because
                ' a SqlConnection allows one open reader at a time unless MARS is enabled. Errors
                ' from closing are ignored.
                Try
                    dr.Close()
                    dr.Dispose()
                Catch ex As Exception

                End Try

                ' With no systems row the user is told, and False is returned with priam already
                ' replaced by the new, empty system.
                If acceptValues = False Then
                    MessageBox.Show( _
                      I18n.GetString("IMMS_THEREIS_1955"), _
                      I18n.GetString("IMMS_MISSING_1956"))
                    GetSystem = False
                    Exit Function
                End If

                '
                ' Common application database water flow units
                ' are readonly and can not be changed on the fly from the registry.
                ' These units can only be changed via the database access program.
                ' These units will thus change the behavior of any IMMS application
                ' configured to work with that IMMS database.
                '
                ' The registry gpm readonly value can only be changed from the IMMS Update
                ' program.  It requires physical access to the database directory
                ' being managed in order to allow the use of the IMMS Update program.
                '
                If unitsChanged = True Then
                    frmFlowUnits = New frmFlowUnitDialog

                    ' This is set from the registry.  It influences what
                    ' is displayed and asked for via the splash screen.
                    ' It also will allow a default override in the 
                    ' database open, if it is set.
                    newGPMUnits = GetWaterFlowSettingsReadonly()

                    dbAccess = New IMMSDataAccess.ZombieIsland

                    '
                    ' Also set the database value for the system flow units.
                    '
                    Dim oCommand As New SqlCommand
                    ' The database is set to the registry value before the dialog is shown. The
                    ' stored unit is therefore the registry value even when the user picks another
                    ' one, and the choice only reaches priam.WaterFlowUnit below. A failed update
                    ' is ignored and loading goes on.
                    oCommand.CommandText = "Update Systems Set WaterFlowUnit = " & CInt(newGPMUnits)
                    oCommand.Connection = CType(idb, SqlConnection)
                    Try
                        dbAccess.DBExecuteSQL(idb, oCommand, False)
                    Catch ex As Exception
                    End Try

                    ' The dialog starts from the registry value. If the user picks a different
                    ' unit, unitsSelectionChanged makes the site flows convert once they are
                    ' loaded.
                    frmFlowUnits.Init(newGPMUnits)
                    frmFlowUnits.StartPosition = FormStartPosition.CenterScreen
                    frmFlowUnits.ShowDialog()

                    priam.WaterFlowUnit = frmFlowUnits.FlowUnit

                    oldFlowUnits = frmFlowUnits.FlowUnit

                    ' If this setting changes, then process the gpm units change
                    If newGPMUnits <> frmFlowUnits.FlowUnit Then
                        unitsSelectionChanged = True
                    End If
                    frmFlowUnits.Dispose()
                End If ' units changed = True

                ' Get Sites rows, readable program names

                GetPlants(idb, priam)
                GetMaps(idb, priam)

                ReadRegisValuesReadonly(priam)

                ' While a conversion is pending, sites load against the registry unit so that the
                ' conversion below still sees each controller's and station's source unit.
                If unitsSelectionChanged Then priam.WaterFlowUnit = newGPMUnits
                GetSites(idb, priam, False)
                If unitsSelectionChanged Then priam.WaterFlowUnit = oldFlowUnits
                priam.NonWaterWindows = GetNonWaterWindows(idb, priam, DeviceType_e.None)
                ' Updates to the nonwater windows should occur in the windows overview screen.
                ' It is really a flaw in the structure of the applcation to allow it.
                ' For efficency reasons, it should be modified to remove this archaic way to 
                ' define what is the default action of a nonwater window.

                ' Needed to update interface for refresh_panel's next site button status.
                GetNotes(idb, priam)

                '
                ' Handle the scenergy where the database gpm has changed and the 
                ' system/common application data base water flow setting has been
                ' changed.  This occurrs when a user selects a new database that
                ' requires a change in the gpm setting.
                '
                If unitsSelectionChanged = True Then
                    ' The argument order follows HandleUnitsChange(newUnits, lastUnits).
                    ' oldFlowUnits holds the dialog choice and is the target unit, and newGPMUnits
                    ' is the registry value being left. This call comes after GetSites so that the
                    ' loaded sites, controllers and stations are the ones converted.
                    HandleUnitsChange(priam, oldFlowUnits, newGPMUnits)
                End If

                Dim rsSite As System.Data.SqlClient.SqlCommand = New SqlCommand
                ' ExecuteScalar needs an open connection, so the connection is opened here if it
                ' is closed.
                If (idb.State = ConnectionState.Closed) Then
                    idb.Open()
                End If

                Try
                    With rsSite
                        .Connection = CType(idb, SqlConnection)
                        .CommandTimeout = GlobalUtility.IMMSCommandTimeout()
                        .CommandType = CommandType.Text

                        ' Read the WaterCost value from the System Values table
                        .CommandText = "SELECT ItemValue from [SystemValues] where ItemKey = 'WaterCost'"
                        ' ExecuteScalar returns Nothing when no row matches, and CSng(Nothing) is
                        ' 0. A NULL ItemValue throws instead; the error is reported and
                        ' WaterCostUnitSize is then not read.
                        priam.WaterCost = CSng(.ExecuteScalar())

                        .CommandText = "SELECT ItemValue from [SystemValues] where ItemKey = 'WaterCostUnitSize'"
                        ' CInt rounds half to even: a stored 100.5 gives 100 and 101.5 gives 102.
                        priam.WaterCostUnitSize = CInt(CSng(.ExecuteScalar()))
                    End With
                Catch ex As Exception
                    unexpectedErrorHandler.HandleException(ex, True)
                End Try

                ' Sets system data to clean
                priam.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.cClean

                Try
                    ' note not sure why I did that, but this construct is needed
                    If priam.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.cInvalid Then
                        priam.WriteToDB(idb)
                    End If
                Catch ex As Exception
                    unexpectedErrorHandler.HandleException(ex, True)
                End Try

                ' Errors reported by the inner handlers above do not change this result.
                Return True

            Catch ex As NullReferenceException
                ' Reported like any other error; the function then returns False, the Boolean default.
                Call unexpectedErrorHandler.HandleException(ex, True)
            Catch ex As Exception
                Call unexpectedErrorHandler.HandleException(ex, True)
                Return False
            Finally
                ' An error while the systems row is read skips the close above.
                Try
                    If dr IsNot Nothing Then dr.Close()
                Catch ex As Exception
                End Try
            End Try

        End Function

        ''' <summary>
        ''' Summary of PopulateNextIDs.
        ''' Due to a flawed database design, we had to 
        ''' do these inserts on the client.
        ''' </summary>
        ''' <param name="priam"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function PopulateNextIDs(ByRef priam As IMSCore.CoreFramework.IMMSSystem, ByVal ptrCon As IDbConnection) As Boolean
            ' Stores the next free ID of each table in priam's indexer, read once here from the
            ' current table contents. GetNextID reports its own errors and returns 0, so one
            ' failing table does not stop the rest. Table names do not always match the enum
            ' member, and each pair must name a real table and its ID column.
            Dim unexpectedErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("PopulateNextIDs")

            Try

                priam(IMMSEnums.TableType.Systems_tt_e) = GetNextID("Systems", "SystemID", ptrCon)
                priam(IMMSEnums.TableType.Controllers_tt_e) = GetNextID("Controllers", "ControllerID", ptrCon)
                priam(IMMSEnums.TableType.Sites_tt_e) = GetNextID("Locations", "LocationID", ptrCon)
                priam(IMMSEnums.TableType.OffDates_tt_e) = GetNextID("OffDates", "OffDateID", ptrCon)
                priam(IMMSEnums.TableType.Notes_tt_e) = GetNextID("Notes", "NoteID", ptrCon)
                priam(IMMSEnums.TableType.Events_tt_e) = GetNextID("Events", "EventID", ptrCon)
                priam(IMMSEnums.TableType.Alarm_tt_e) = GetNextID("Alarms", "AlarmID", ptrCon)
                priam(IMMSEnums.TableType.NonWaterWindow_tt_e) = GetNextID("NonWaterWindows", "NONWWID", ptrCon)
                priam(IMMSEnums.TableType.Programs_tt_e) = GetNextID("Programs", "ProgramID", ptrCon)
                priam(IMMSEnums.TableType.Stations_tt_e) = GetNextID("Stations", "StationID", ptrCon)
                priam(IMMSEnums.TableType.RunTimes_tt_e) = GetNextID("RunTimes", "RunTimeID", ptrCon)
                priam(IMMSEnums.TableType.StartTimes_tt_e) = GetNextID("StartTimes", "StartTimeID", ptrCon)
                priam(IMMSEnums.TableType.SSGs_tt_e) = GetNextID("SSGS", "SSGID", ptrCon)
                priam(IMMSEnums.TableType.CustMans_tt_e) = GetNextID("CUSTOMMANUALS", "CUSTOMMANUALID", ptrCon)
                priam(IMMSEnums.TableType.CustMansEvents_tt_e) = GetNextID("CUSTOMMANUALEVENTS", "EventID", ptrCon)
                priam(IMMSEnums.TableType.ACCNonWaterWindow_tt_e) = GetNextID("ACCNonWaterWindows", "ID", ptrCon)
                priam(IMMSEnums.TableType.RunTimesSSGs_tt_e) = GetNextID("RunTimesSSGs", "RunTimeID", ptrCon)
                priam(IMMSEnums.TableType.ACCSensors_tt_e) = GetNextID("ACCSensors", "SensorID", ptrCon)
                priam(IMMSEnums.TableType.ACCSensorResponses_tt_e) = GetNextID("ACCSensorResponses", "ACCSensorResponseID", ptrCon)
                priam(IMMSEnums.TableType.SSGMembers_tt_e) = GetNextID("SSGMembers", "SSGMemberID", ptrCon)
                priam(IMMSEnums.TableType.FlowSensors_tt_e) = GetNextID("FlowMeters", "ID", ptrCon)
                priam(IMMSEnums.TableType.FlowSensors_tt_e) = GetNextID("FlowMeters", "ID", ptrCon)
                priam(IMMSEnums.TableType.Maps_tt_e) = GetNextID("Maps", "MapID", ptrCon)
                priam(IMMSEnums.TableType.ACCFlowTotals_tt_e) = GetNextID("ACCFlowTotals", "ID", ptrCon)
                Return True

            Catch ex As Exception
                unexpectedErrorHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        Public Shared Function GetNextID(ByVal tableName As String, ByVal idKey As String, ByVal idb As IDbConnection) As Integer

            Dim unexpectedErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("GetNextID")
            Dim strSQL As String
            Dim dt As DataTable
            Dim row As DataRow
            Dim lastID As Integer
            Try
                ' With descending order the first row holds the highest ID. SQL Server sorts NULL
                ' as lowest, so row 0 is NULL only when every ID is NULL. Example: IDs 3, 7 and 5
                ' give 8, and an empty table gives 1. tableName and idKey go into the SQL text as
                ' they are, so each must be a plain table or column name. The whole column is
                ' loaded to read one row.
                strSQL = "select " & idKey & " from " & tableName & " order by " & idKey & " desc"

                dt = GetDataTable(idb, strSQL)

                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        row = dt.Rows(0)
                        If Not row.IsNull(0) Then
                            ' The addition is late bound and CInt follows, so an ID whose next
                            ' value passes Integer.MaxValue (2147483647) throws. The error is
                            ' reported and 0 is returned.
                            lastID = CInt(row(idKey) + 1)
                            If dt IsNot Nothing Then
                                dt.Dispose()
                            End If

                            Return lastID
                        Else
                            ' The first row was null so there wasn't any values in the table
                            Return 1 ' if table is empty
                        End If
                        ' No rows returned
                    Else
                        Return 1 ' if table is empty
                    End If
                Else
                    Return 1 ' if table is empty
                End If

            Catch ex As Exception
                ' After the error is reported the function returns 0, the Integer default, and the
                ' caller stores 0 as that table's next ID.
                unexpectedErrorHandler.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Converts to newUnits every site's MaxWaterFlow, its controllers' MaxWaterFlow and, for
        ''' SiteConventional sites only, each station's WaterFlow. lastUnits is only compared with
        ''' newUnits; the source unit of each value is that object's own setting. Only the system
        ''' units m3perhr, GPM and lperm are handled, and any other value leaves everything
        ''' unchanged. An exception stops the loop and is reported, and sites already converted stay
        ''' converted.
        ''' </summary>
        Public Shared Function HandleUnitsChange(priam As IMSCore.CoreFramework.IMMSSystem, newUnits As ControllerEmulation.FlowUnit_e, lastUnits As ControllerEmulation.FlowUnit_e) As Boolean

            Dim unexpectedErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("HauntedHouse.HandleUnitsChanged")
            Dim siteSetting1 As ControllerEmulation.WaterFlowSetting_e

            Try

                If Not (newUnits = lastUnits) Then

                    priam.WaterFlowUnit = newUnits

                    Try
                    Catch ex As Exception

                    End Try

                    ' Force all of the flow values to the system's defined water flow unit

                    For Each indexSite As IMSCore.CoreFramework.SiteBase In priam.SystemSites

                        Select Case priam.WaterFlowUnit

                            Case ControllerEmulation.FlowUnit_e.CubicMeters

                                Select Case indexSite.WaterFlowUnits

                                    ' These factors use 3.785411784 L per US gallon. GPH times
                                    ' 0.003785411784 divides litres by 1000, GPM times
                                    ' 0.22712470704 also multiplies by 60, and l/min times 0.06 is
                                    ' 60/1000. Example: 50 GPM becomes 11.356 m3/hr.
                                    Case ControllerEmulation.WaterFlowSetting_e.GPH
                                        ' GPH (current) to m3/hr
                                        indexSite.MaxWaterFlow = indexSite.MaxWaterFlow * 0.003785411784

                                    Case ControllerEmulation.WaterFlowSetting_e.GPM
                                        ' GPM (current) to m3/hr
                                        indexSite.MaxWaterFlow = indexSite.MaxWaterFlow * 0.22712470704

                                    Case ControllerEmulation.WaterFlowSetting_e.LPM
                                        ' l/min (current) to m3/hr
                                        indexSite.MaxWaterFlow = indexSite.MaxWaterFlow * 0.06

                                    Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                        ' we are already at the units we need to use

                                End Select

                                ' Update the site setting to match the new value
                                indexSite.WaterFlowUnits = ControllerEmulation.WaterFlowSetting_e.M3PH

                                ' Go handle switching the controllers
                                siteSetting1 = indexSite.WaterFlowUnits

                                ' Run through the site's controllers
                                For Each indexController As IMSCore.CoreFramework.ControllerBase In indexSite.SiteControllers

                                    Select Case indexController.WaterFlowUnits

                                        Case ControllerEmulation.WaterFlowSetting_e.GPH
                                            indexController.MaxWaterFlow = indexController.MaxWaterFlow * 0.003785411784

                                        Case ControllerEmulation.WaterFlowSetting_e.GPM
                                            indexController.MaxWaterFlow = indexController.MaxWaterFlow * 0.22712470704

                                        Case ControllerEmulation.WaterFlowSetting_e.LPM
                                            indexController.MaxWaterFlow = indexController.MaxWaterFlow * 0.06

                                        Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                            ' No operation needed.

                                    End Select

                                    ' Controllers take the site's new unit whatever unit they held
                                    ' before, so their converted value and unit stay in step with
                                    ' the site.
                                    indexController.WaterFlowUnits = siteSetting1

                                    ' Station flows are converted only under SiteConventional
                                    ' sites; stations of any other site type keep their values and
                                    ' units here.
                                    If TypeOf indexSite Is IMSCore.CoreFramework.SiteConventional Then

                                        For Each indexStation As IMSCore.CoreFramework.Station In indexController.StationList
                                            Select Case indexStation.WaterFlowSetting

                                                Case ControllerEmulation.WaterFlowSetting_e.GPH
                                                    indexStation.WaterFlow = indexStation.WaterFlow * 0.003785411784
                                                    indexStation.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH

                                                Case ControllerEmulation.WaterFlowSetting_e.GPM
                                                    indexStation.WaterFlow = indexStation.WaterFlow * 0.22712470704
                                                    indexStation.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH

                                                Case ControllerEmulation.WaterFlowSetting_e.LPM
                                                    indexStation.WaterFlow = indexStation.WaterFlow * 0.06
                                                    indexStation.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH

                                                Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                                    ' do not need to convert 
                                                    indexStation.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.M3PH
                                            End Select
                                        Next ' Each indexstation 
                                    End If   ' ctype indexstation is conventional
                                Next indexController

                            Case ControllerEmulation.FlowUnit_e.GPM

                                ' GPH uses 1/60, l/min uses 1/3.785 and m3/hr uses 1000 / 60 /
                                ' 3.785411784. Example: 120 GPH becomes 2 GPM, 100 l/min becomes
                                ' 26.42 GPM and 10 m3/hr becomes 44.03 GPM.
                                Select Case indexSite.WaterFlowUnits
                                    Case ControllerEmulation.WaterFlowSetting_e.GPH
                                        ' GPH (current) to GPM
                                        indexSite.MaxWaterFlow = indexSite.MaxWaterFlow / 60

                                    Case ControllerEmulation.WaterFlowSetting_e.GPM
                                        ' No operational change needed here

                                    Case ControllerEmulation.WaterFlowSetting_e.LPM
                                        ' l/min (current) to GPM
                                        indexSite.MaxWaterFlow = indexSite.MaxWaterFlow * 0.2642007926023778

                                    Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                        ' m3/hr (current) to GPM
                                        indexSite.MaxWaterFlow = indexSite.MaxWaterFlow * 4.40286753930247
                                End Select

                                indexSite.WaterFlowUnits = ControllerEmulation.WaterFlowSetting_e.GPM

                                siteSetting1 = indexSite.WaterFlowUnits

                                For Each indexController As IMSCore.CoreFramework.ControllerBase In indexSite.SiteControllers

                                    Select Case indexController.WaterFlowUnits

                                        Case ControllerEmulation.WaterFlowSetting_e.GPH
                                            indexController.MaxWaterFlow = indexController.MaxWaterFlow / 60

                                        Case ControllerEmulation.WaterFlowSetting_e.GPM

                                        Case ControllerEmulation.WaterFlowSetting_e.LPM
                                            indexController.MaxWaterFlow = indexController.MaxWaterFlow * 0.2642007926023778

                                        Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                            indexController.MaxWaterFlow = indexController.MaxWaterFlow * 4.40286753930247
                                    End Select

                                    indexController.WaterFlowUnits = siteSetting1

                                    If TypeOf indexSite Is IMSCore.CoreFramework.SiteConventional Then

                                        For Each indexStation As IMSCore.CoreFramework.Station In indexController.StationList

                                            Select Case indexStation.WaterFlowSetting
                                                Case ControllerEmulation.WaterFlowSetting_e.GPH

                                                Case ControllerEmulation.WaterFlowSetting_e.GPM

                                                Case ControllerEmulation.WaterFlowSetting_e.LPM
                                                    indexStation.WaterFlow = indexStation.WaterFlow * 0.2642007926023778
                                                    indexStation.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPM

                                                Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                                    indexStation.WaterFlow = indexStation.WaterFlow * 4.40286753930247
                                                    indexStation.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPM

                                            End Select
                                        Next

                                    End If 'End If Typeof Site Is SiteConventional

                                Next

                                'end gallons switch...

                            Case ControllerEmulation.FlowUnit_e.Liters

                                ' GPM uses 3.785 L per gallon, the same rounded figure behind the
                                ' l/min to GPM factor, while GPH uses 3.785411784 / 60 =
                                ' 0.0630901964. Example: 100 GPM becomes 378.5 l/min, but the same
                                ' 100 GPM in m3/hr is 22.712, which is 378.54 l/min.
                                Select Case indexSite.WaterFlowUnits
                                    Case ControllerEmulation.WaterFlowSetting_e.GPH
                                        ' GPH (current) to l/min
                                        indexSite.MaxWaterFlow = indexSite.MaxWaterFlow * 0.0630901964

                                    Case ControllerEmulation.WaterFlowSetting_e.GPM
                                        ' GPM (current) to l/min
                                        indexSite.MaxWaterFlow = indexSite.MaxWaterFlow * 3.785

                                    Case ControllerEmulation.WaterFlowSetting_e.LPM
                                        ' No conversion needed

                                    Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                        ' 1 m3/hr = 1000/60 l/min
                                        indexSite.MaxWaterFlow = indexSite.MaxWaterFlow * 16.6666666666667
                                End Select

                                indexSite.WaterFlowUnits = ControllerEmulation.WaterFlowSetting_e.LPM

                                siteSetting1 = indexSite.WaterFlowUnits

                                For Each indexController As IMSCore.CoreFramework.ControllerBase In indexSite.SiteControllers

                                    Select Case indexController.WaterFlowUnits
                                        Case ControllerEmulation.WaterFlowSetting_e.GPH
                                            indexController.MaxWaterFlow = indexController.MaxWaterFlow * 0.0630901964

                                        Case ControllerEmulation.WaterFlowSetting_e.GPM
                                            indexController.MaxWaterFlow = indexController.MaxWaterFlow * 3.785

                                        Case ControllerEmulation.WaterFlowSetting_e.LPM

                                        Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                            indexController.MaxWaterFlow = indexController.MaxWaterFlow * 16.6666666666667
                                    End Select
                                    indexController.WaterFlowUnits = siteSetting1

                                    If TypeOf indexSite Is IMSCore.CoreFramework.SiteConventional Then

                                        For Each indexStation As IMSCore.CoreFramework.Station In indexController.StationList

                                            Select Case indexStation.WaterFlowSetting

                                                Case ControllerEmulation.WaterFlowSetting_e.GPH
                                                    indexStation.WaterFlow = indexStation.WaterFlow * 0.0630901964
                                                    indexStation.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.LPM

                                                Case ControllerEmulation.WaterFlowSetting_e.GPM
                                                    indexStation.WaterFlow = indexStation.WaterFlow * 3.785
                                                    indexStation.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.LPM

                                                Case ControllerEmulation.WaterFlowSetting_e.LPM
                                                    'already the correct type, do nothing

                                                Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                                    indexStation.WaterFlow = indexStation.WaterFlow * 16.6666666666667
                                                    indexStation.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.LPM
                                            End Select
                                        Next
                                    End If

                                Next

                        End Select

                    Next

                End If 'unit change else

            Catch ex As Exception
                unexpectedErrorHandler.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' The list is built apart and assigned only after every row converts. A NULL noteid, date,
        ''' message or recurrence throws; the error is reported and priam.NotesList is left as it
        ''' was. Each note is marked clean because it matches its stored row.
        ''' </summary>
        Public Shared Function GetNotes(ByRef idb As IDbConnection, ByVal priam As IMSCore.CoreFramework.IMMSSystem) As Boolean
            Dim unexpectedErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("GetNotes")
            Dim notes As New CoreFramework.Notes()
            Dim strSQL As String
            Dim dataRow As DataRow
            Dim dataTable As DataTable
            Dim note As CoreFramework.Note

            Try
                strSQL = "SELECT * FROM Notes"
                dataTable = GetDataTable(idb, strSQL)
                For Each dataRow In dataTable.Rows
                    note = New CoreFramework.Note()
                    With note
                        .NoteID = CInt(dataRow.Item("noteid"))
                        .NoteDate = CDate(dataRow.Item("date"))
                        .NoteMessage = CStr(dataRow.Item("message"))
                        .Recurrence = CType(CInt(dataRow.Item("recurrence")), IMMSEnums.EnumNoteRecurrence)
                        .SystemDevice = priam
                    End With 'note
                    note.DataStatus = CType(ControllerEmulation.SharedLib.DataStatus_e.cClean, ControllerEmulation.SharedLib.DataStatus_e)
                    notes.Add(note)
                Next dataRow
                priam.NotesList = notes
            Catch ex As Exception
                unexpectedErrorHandler.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Generic Method for obtaining a stationloghistoryitems from a open connection.
        ''' </summary>
        ''' <param name="conn"></param>
        ''' <param name="ct"></param>
        ''' <param name="strSQL"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetStationLogItems(ByRef conn As SqlConnection, ByVal ct As IMSCore.CoreFramework.ControllerBase, _
                                                  ByVal strSQL As String) As DataTable

            ' The query text is run as given. On error the handler reports it and the function
            ' returns Nothing.
            Dim unexpectedErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("GetETRetrivalEvent")
            Dim dt As DataTable

            Try
                dt = GetDataTable(conn, strSQL)

                Return dt

            Catch ex As Exception
                unexpectedErrorHandler.HandleException(ex, True)
            End Try
        End Function

    End Class

End Namespace
