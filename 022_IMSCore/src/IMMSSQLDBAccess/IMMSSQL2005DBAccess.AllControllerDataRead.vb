' Reads controller data from SQL Server tables into the core framework objects, as part of the
' shared IMMSSQL2005DBAccess class. GetAllControllerData is the entry point: it loads stations,
' SSGs, custom manuals, programs, alarms, non-water windows, sensors and the flow meter in a fixed
' order. Later steps depend on earlier ones; for example, sensor responses are built from the
' program list that GetPrograms fills. Records missing from the database are created in memory.
' Each one gets a new ID taken from, and advanced on, the site's shared NextID counters. Most
' methods catch their own exceptions and report them through an UnexpectedExceptionHandler instead
' of rethrowing.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports GenericCommManager
Imports TimeZones
Imports IMSCore.IMMSEnums
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib


Namespace IMMSSQLDBAccess
Partial Public Class IMMSSQL2005DBAccess
    ''' <summary>
    ''' Shared handler used only by GetACCManualIrrDeficitRules; the other methods create a local
    ''' handler named after themselves for each call.
    ''' </summary>
    Private Shared mUnexpected As L337Toolkit.UnexpectedExceptionHandler

    ''' <summary>
    ''' Returns the valid ET retrieval rows for one controller between dtStart and the end of
    ''' dtEnd's day, ordered by time. Passing "*" returns every measurement column, converted to
    ''' metric units when the system is set to metric. Any other fieldName returns RetrievalTime
    ''' plus that single field or expression, with no conversion added here.
    ''' </summary>
    Public Shared Function GetETRetrievalEventsByController(ByVal idb As System.Data.IDbConnection, ByVal ctlr As IMSCore.CoreFramework.ACCController, ByVal dtStart As Date, ByVal dtEnd As Date, ByVal fieldName As String) As System.Data.DataTable
        Dim dt As System.Data.DataTable

        Try
            Dim sSql As String
            ' Both factors default to 1, so in imperial mode the multiplications in the SQL leave
            ' values unchanged.
            Dim flowFactor As Single = 1
            Dim tempConversionText As String
            Dim tempFactor As Single = 1

            ' Under Option Strict Off, WaterFlowUnit is evaluated as a Boolean; any true or
            ' non-zero value selects metric output.
            If ctlr.Site.System.WaterFlowUnit Then
                flowFactor = CoreFramework.ControllerBase.InchesToMillimeters(1)
                tempFactor = CoreFramework.ControllerBase.MphToKph(1)
                ' 5T/9 - 17.7777 is the Fahrenheit-to-Celsius formula (T - 32) * 5/9 expanded, so
                ' 50 gives about 10.
                tempConversionText = "(((5 * Temp)/9)-17.7777) as Temp"
            Else
                tempConversionText = "Temp"
            End If
            ' The factors are formatted with en-US so the SQL always gets a '.' decimal separator;
            ' a factor of 25.4 becomes "25.400" whatever the thread culture is.
            Dim cultureInfo As New CultureInfo("en-US")
            Dim et_Factor As String = String.Format(cultureInfo, "{0:0.000}", flowFactor)
            Dim wind_Factor As String = String.Format(cultureInfo, "{0:0.000}", tempFactor)
            ' Adding 1439 minutes moves a midnight end date to 23:59 of the same day, so that
            ' whole day is included. A dtEnd that already has a time component moves into the next
            ' day.
            Dim dtEndAdjusted As Date = DateAdd(DateInterval.Minute, 1439, dtEnd)
            If fieldName = "*" Then
                ' Rain accumulation is scaled by the same length factor as ET; wind uses its own
                ' factor.
                sSql = "SELECT RetrievalTime, " &
                       "(EtAccumulation * " & et_Factor & ") as ETAccumulation, " &
                       "(RainAccumulation * " & et_Factor & ") as RainAccumulation,"
                sSql = sSql & tempConversionText

                sSql = sSql & ", (WindHour * " & wind_Factor & ") as WindHour, " &
                       "(WindMinute * " & wind_Factor & ") as WindMinute, " &
                       "Solar FROM ETRetrievalEvent " &
                       "WHERE IsValid is not null and IsValid <> 0 and ControllerID = " & ctlr.ControllerID & " and " &
                       "RetrievalTime >= '" & Format(dtStart, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' and " &
                       "RetrievalTime <= '" & Format(dtEndAdjusted, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' " &
                       "order by RetrievalTime asc"
            Else
                Dim columnName As String
                ' The caller's field is a column or the unit expression the ET report builds
                ' ("(ETAccumulation * 25.400) as [ET]"), so it is checked rather than bracketed as
                ' one column name.
                CheckFieldExpression(fieldName)
                columnName = fieldName
                sSql = "SELECT RetrievalTime, " & columnName & " " &
                       "FROM ETRetrievalEvent " &
                       "where IsValid is not null and IsValid <> 0 and ControllerID = " & ctlr.ControllerID & " and " &
                       "RetrievalTime >= '" & Format(dtStart, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' and " &
                       "RetrievalTime <= '" & Format(dtEndAdjusted, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' " &
                       "order by RetrievalTime asc"
            End If
            ' If building or running the query throws, dt stays Nothing and the handler reports
            ' the error, so callers must allow for a Nothing result.
            dt = GetDataTable(idb, sSql)
        Catch ex As Exception
            Dim eh As New L337Toolkit.UnexpectedExceptionHandler("GetETRetrievalEvents")
            eh.HandleException(ex, True)
        End Try

        Return dt

    End Function


    ''' <summary>
    ''' Builds one ACCFlowDataPoints entry for each day of the current month up to today and appends
    ''' each to ctrl.ArchivedFlowDetails, even when that day has no rows. Returns True on success
    ''' and False if an exception was handled.
    ''' </summary>
    Public Shared Function GetACCFlowDetailPoints(ByVal idb As IDbConnection, ByVal ctrl As IMSCore.CoreFramework.ACCController) As Boolean
        ' iRowLimit is checked after each Add, so a day holds at most 1452 points: after the
        ' 1452nd add the count is 1452, which is greater than 1451, and the loop exits.
        Const MAX_POINTS_PER_DAY As Integer = 1451
        Dim dt As DataTable
        Dim iRowLimit As Integer
        Dim uh As New L337Toolkit.UnexpectedExceptionHandler("GetACCFlowDetailPoints")

        Dim dRetrievalDate As Date
        Dim accFlowDataPoints As New ControllerEmulation.SharedLib.ACCFlowDataPoints
        Dim iFlow As Integer
        Dim iMinute As Integer
        Dim bEndPoints As Boolean
        Try

            ' One query loads the rows for all controllers from the first of the month onward;
            ' each day's rows for this controller are then picked out in memory with
            ' DataTable.Select. This avoids one database call per day.
            Dim sSQL As String = "SELECT * FROM ACCFlowDetailPoints where " &
                                 "ReportDate >= '" &
                                 Format(New Date(Now.Year, Now.Month, 1),
                                        Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.
                                        SortableDateTimePattern) & "'"

            dt = GetDataTable(idb, sSQL)
            Dim sSort As String = "ControllerID ASC, ReportDate ASC, MinuteVal ASC"

            ' With Now.Day = 5, days 1 through 5 are visited and five entries are appended.
            For i As Integer = 1 To Now.Day

                dRetrievalDate = New Date(Now.Year, Now.Month, i)
                accFlowDataPoints = New ControllerEmulation.SharedLib.ACCFlowDataPoints
                accFlowDataPoints.RetrievalDate = dRetrievalDate
                iRowLimit = 0

                Dim dr() As DataRow
                ' The filter compares ReportDate to the day at midnight, so only rows stored with
                ' a zero time part match. The rows are sorted by minute so points are added in
                ' time order.
                dr = dt.Select("(ControllerID = " & ctrl.ControllerID & ") AND " &
                               "ReportDate = '" & Format(dRetrievalDate,
                                        Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.
                                        SortableDateTimePattern) & "'", sSort)

                For Each row As DataRow In dr
                    Dim flow As New ControllerEmulation.SharedLib.FlowPoint
                    Dim istation As Integer
                    accFlowDataPoints.RetrievalDate = dRetrievalDate

                    ''code the entries

                    istation = row.Item("PointID")
                    ' A null Flow or MinuteVal is stored as 0, not skipped, so every matched row
                    ' adds exactly one point.
                    If Not row.IsNull("Flow") Then
                        iFlow = row.Item("Flow")

                    Else : iFlow = 0
                    End If

                    If Not row.IsNull("MinuteVal") Then
                        iMinute = row.Item("MinuteVal")
                    Else : iMinute = 0
                    End If


                    flow.Flow = iFlow
                    flow.MinuteVal = iMinute

                    accFlowDataPoints.Add(flow)
                    ' iRowLimit is reset at the start of each day, so the limit applies to each
                    ' day separately.
                    iRowLimit += 1
                    If (iRowLimit > MAX_POINTS_PER_DAY) Then
                        Exit For
                    End If


                Next
                ' Added after the inner loop, so a day cut short by the row limit still keeps the
                ' points collected up to that moment.
                ctrl.ArchivedFlowDetails.Add(accFlowDataPoints)
            Next

            'in an acc there will be more records then the dr.rows.count.

            bEndPoints = True

        Catch ex As Exception
            ' Entries appended before the failure stay in ArchivedFlowDetails; only the return
            ' value reports the failure.
            uh.HandleException(ex, True)
            bEndPoints = False
        Finally
            Try
                ' dt is Nothing if GetDataTable threw before it was assigned.
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If
            Catch ex As Exception
                uh.HandleException(ex, True)
            End Try

        End Try
        Return bEndPoints
    End Function


    ''' <summary>
    ''' Loads every ETManualIrrigationDeficitRules row and applies it to the matching controller in
    ''' dicCtlrs. No return value is set, so callers get Nothing.
    ''' </summary>
    Public Shared Function GetACCManualIrrDeficitRules(ByVal idb As IDbConnection, ByRef dicCtlrs As Dictionary(Of Integer, CoreFramework.ControllerBase))
        Dim ctrl As CoreFramework.ControllerBase
        Dim dt As DataTable
        Dim iid As Integer
        Dim sSql As String

        Try

            sSql = "SELECT * FROM ETManualIrrigationDeficitRules "

            dt = GetDataTable(idb, sSql)

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For Each Row As DataRow In dt.Rows
                        iid = Row.Item("ControllerID")
                        ' The dictionary indexer throws for a ControllerID that is not in
                        ' dicCtlrs. The outer Catch then handles it, and the rows after it are not
                        ' applied.
                        ctrl = dicCtlrs(iid)
                        SetETManIrrRules_Values(Row, ctrl)
                        ' Marked Clean after loading so the values just read are not treated as
                        ' unsaved changes.
                        ctrl.ETManualIrrigationDeficitRules.DataStatus = DataStatus_e.Clean
                    Next
                End If
            End If
            ' Disposal errors are swallowed so that a failed cleanup cannot override the loaded
            ' rules.
            Try
                dt.Dispose()
            Catch ex As Exception


            End Try

        Catch ex As Exception
            mUnexpected.HandleException(ex, True)

        End Try

    End Function


    ''' <summary>
    ''' Fills one controller from the database. Stations come first, then the ACC-only SSGs and
    ''' custom manuals, then programs. Alarms, non-water windows, sensors and the flow meter follow.
    ''' Any exception is reported, and the steps after it are skipped.
    ''' </summary>
    Public Shared Function GetAllControllerData(ByVal idb As IDbConnection, ByRef ctrl As CoreFramework.ControllerBase)
        Dim uhThisMethod As New L337Toolkit.UnexpectedExceptionHandler("GetAllControllerData")
        Try

            GetStations(idb, ctrl)

            Dim itype As Integer


            ' itype is passed only to GetPrograms: 10 for both ACC types, 8 for ICC, and 4 for
            ' every other controller type.
            Select Case ctrl.ControllerType
                Case ControllerType_e.ACC_Controller, ControllerType_e.ACCDecoder_Controller
                    itype = 10
                Case ControllerType_e.ICC_Controller
                    itype = 8
                Case Else
                    itype = 4
            End Select

            If TypeOf ctrl Is CoreFramework.ACCController Then

                'create the default SSGs before getting the SSGs,
                'since the SSGs from the db may
                'be fewer than 16
                CType(ctrl, CoreFramework.ACCController).CreateDefaultSSGs(False)
                ' GetSSGs fills or overwrites the defaults just created. Any default with no
                ' database row keeps SSGID -1 and gets a new ID in the loop below.
                Call GetSSGs(idb, ctrl)

                Dim ssg As CoreFramework.SSG
                For Each ssg In CType(ctrl, CoreFramework.ACCController).SSGList
                    If ssg.SSGID = -1 Then
                        ' Takes the current counter value, then advances it, so two unsaved SSGs
                        ' get consecutive IDs such as 40 and 41.
                        ssg.SSGID = CType(ctrl, CoreFramework.ACCController).Site.System.NextID(TableType.SSGs_tt_e)
                        CType(ctrl, CoreFramework.ACCController).Site.System.NextID(TableType.SSGs_tt_e) += 1
                    End If
                Next

                Call GetCustomManuals(idb, CType(ctrl, CoreFramework.ACCController))

                ' An empty list is replaced with the full default set; with one to three entries,
                ' only the missing ones are added.
                If CType(ctrl, CoreFramework.ACCController).CustomManualList.Count() = 0 Then
                    CType(ctrl, CoreFramework.ACCController).CreateDefaultCustomManuals()
                ElseIf CType(ctrl, CoreFramework.ACCController).CustomManualList.Count() < 4 Then
                    CType(ctrl, CoreFramework.ACCController).AddMissingCustomManuals()
                End If

            End If

            ' Must run before GetACCSensors, which builds one sensor response per program in
            ' ProgramsList.
            GetPrograms(idb, ctrl, itype)

            If TypeOf ctrl Is CoreFramework.ACCController Then
                ' Defaults are created before GetACCNonWaterWindows runs below, so any windows not
                ' stored in the database still exist.
                CType(ctrl, CoreFramework.ACCController).CreateDefaultNonWaterWindows()
            End If

            Call GetAlarms(idb, ctrl, True)

            ctrl.ControllerNonWaterWindows = GetNonWaterWindows(idb, ctrl, GenericCommManager.DeviceType_e.NonWaterWindows)
            ' The returned collection gets its Parent set here, since it is assigned after the
            ' call returns.
            ctrl.ControllerNonWaterWindows.Parent = ctrl

            If TypeOf ctrl Is CoreFramework.ACCController Then
                Call GetACCNonWaterWindows(idb, CType(ctrl, CoreFramework.ACCController))
                Call GetACCSensors(idb, ctrl)
                Call GetFlowMeter(idb, ctrl)
                ' GetFlowMeter sets Controller only on a meter loaded from a row; setting it here
                ' also covers a newly created meter.
                ctrl.FlowMeter.Controller = ctrl
            End If

        Catch ex As Exception
            uhThisMethod.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Loads the controller's flow meter from FlowMeters, or creates a new one with a fresh ID when
    ''' there is no row. Returns False if an exception was handled.
    ''' </summary>
    Public Shared Function GetFlowMeter(ByVal idb As IDbConnection, ByRef Ctrl As CoreFramework.ControllerBase) As Boolean
        Dim dt As DataTable
        Dim userNotice As New L337Toolkit.UnexpectedExceptionHandler("GetFlowMeter")

        Try
            Dim sSql As String = "SELECT * FROM FlowMeters WHERE ControllerID = " & Ctrl.ControllerID()
            dt = GetDataTable(idb, sSql)
            If dt.Rows.Count > 0 Then
                For Each Row As DataRow In dt.Rows
                    Dim fm As New CoreFramework.FlowMeter

                    fm.ID = Row.Item("ID")
                    ' Trim removes the padding that fixed-width character columns can return.
                    fm.FlowMeterName = Trim(Row.Item("flowmetername"))
                    fm.FlowMeterType = Row.Item("flowmetertype")
                    fm.PipeSize = Row.Item("pipesize")
                    fm.Delay = Row.Item("Delay")
                    ' Nullable numeric columns default to 0; ID, name, type, pipe size and delay
                    ' are read without a null check.
                    If Not Row.IsNull("Address") Then
                        fm.Address = Row.Item("Address")
                    Else
                        fm.Address = 0
                    End If
                    If Not Row.IsNull("DomId") Then
                        fm.DomID = Row.Item("DomId")
                    Else
                        fm.DomID = 0
                    End If
                    If Not Row.IsNull("SensorLocation") Then
                        fm.SensorLocation = Row.Item("SensorLocation")
                    Else
                        fm.SensorLocation = 0
                    End If
                    If Not Row.IsNull("Offset") Then
                        fm.Offset = Row.Item("Offset")
                    Else
                        fm.Offset = 0
                    End If
                    If Not Row.IsNull("KFactor") Then
                        fm.KFactor = Row.Item("KFactor")
                    Else
                        fm.KFactor = 0
                    End If
                    ' ADM1-located meters never keep an address and are always marked
                    ' port-not-set. For other meters, only addresses 1 to 5 count as a set port A.
                    ' An address of 7, for example, becomes 0 and is left not set.
                    If fm.SensorLocation = SensorLocationType.ADM1 Then
                        fm.Address = 0
                        fm.PortNotSet = True
                    Else
                        If fm.Address > 5 Then
                            fm.Address = 0
                        End If
                        If fm.Address > 0 And fm.Address <= 5 Then
                            fm.PortNotSet = False
                            fm.IsPortA = True
                        Else
                            fm.PortNotSet = True
                            fm.IsPortA = True
                        End If
                    End If
                    ' A null SendFlowSensor defaults to True, unlike the numeric columns, which
                    ' default to 0.
                    If Not Row.IsNull("SendFlowSensor") Then
                        fm.SendFlowSensor = CType(Row.Item("SendFlowSensor"), Boolean)
                    Else
                        fm.SendFlowSensor = True
                    End If
                    fm.Controller = Ctrl
                    fm.DataStatus = DataStatus_e.Clean
                    Ctrl.FlowMeter = fm
                    ' Only the first row is used; any further rows for the controller are ignored.
                    Exit For
                Next
            Else
                Ctrl.FlowMeter = New CoreFramework.FlowMeter
                ' The new meter takes the next FlowSensors ID, and the counter is advanced so the
                ' next new meter gets a different one.
                Ctrl.FlowMeter.ID = Ctrl.Site.System.NextID(TableType.FlowSensors_tt_e)
                Ctrl.Site.System.NextID(TableType.FlowSensors_tt_e) += 1
            End If


            Return True
        Catch ex As Exception
            userNotice.HandleException(ex, True)
            Return False
        Finally
            Try
                If dt IsNot Nothing Then
                    dt.Dispose()
                End If
            Catch ex As Exception
                userNotice.HandleException(ex, True)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds ctlr.Sensors with four default sensors, each with one response per program, then
    ''' overwrites them from ACCSensors rows. Finally it assigns new IDs to anything still marked
    ''' -1.
    ''' </summary>
    Public Shared Function GetACCSensors(ByVal idb As IDbConnection, ByRef ctlr As CoreFramework.ACCController)
        Dim uhThisMethod As New L337Toolkit.UnexpectedExceptionHandler("GetACCSensors")
        Dim dr As SqlClient.SqlDataReader = Nothing
        Try

            Dim iid As Integer
            Dim sensor As CoreFramework.SensorACC
            'make sure all the sensors in the controller are created. If not
            'this is handled in the parse.
            ctlr.Sensors = New CoreFramework.Sensors
            'get the four ACC Sensors always
            Dim prog As CoreFramework.ACCProgram
            ' Sensor numbers 1 to 4 sit at list indexes 0 to 3; database rows are matched to them
            ' through LocalID - 1.
            For i As Integer = 1 To 4

                Dim sen_temp As New CoreFramework.SensorACC

                sen_temp.SensorID = -1
                sen_temp.Controller = ctlr
                sen_temp.SensorNumber = i
                sen_temp.SensorResponse = SensorResponse_e.Report_Only

                sen_temp.SensorType = SensorTypes_e.None


                Dim senRespcoll As New CoreFramework.ACCSensorResponses
                Dim senrspn As CoreFramework.ACCSensorResponse

                ' Response LocalIDs run from 1 to the program count and point to ProgramsList(j -
                ' 1), so programs must already be loaded.
                For j = 1 To ctlr.ProgramsList.Count
                    senrspn = New CoreFramework.ACCSensorResponse


                    senrspn.ID = -1
                    senrspn.SensorInput = i
                    senrspn.LocalID = j
                    senrspn.Program = ctlr.ProgramsList(j - 1)
                    senrspn.DataStatus = DataStatus_e.Clean

                    sen_temp.SensorResponses.add(senrspn)
                Next
                ctlr.Sensors.add(sen_temp)

            Next
            '
            Dim sSql As String = "SELECT * FROM ACCSensors WHERE ControllerID = " & ctlr.ControllerID() & " order by localid asc"

            dr = GetDataReader(idb, sSql)
            '
            While dr.Read()

                ' LocalID is both the sensor's index + 1 and, below, its SensorNumber.
                iid = GetReaderItem(dr, "LocalID", True, 0)
                '
                Try
                    ' Reset before each lookup so that a LocalID outside 1 to 4, which makes the
                    ' indexer throw, leaves sensor as Nothing and the row is skipped.
                    sensor = Nothing
                    sensor = ctlr.Sensors(iid - 1)
                Catch ex As Exception

                End Try

                '
                If Not sensor Is Nothing Then
                    sensor.SensorID = GetReaderItem(dr, "SensorID", True, 0)
                    sensor.SensorNumber = GetReaderItem(dr, "LocalID", True, 0)

                    sensor.SensorResponse = GetReaderItem(dr, "SensorResponse", True, 0)
                    sensor.SensorShutdownTime = GetReaderItem(dr, "SensorShutdownTime", True, 0)
                    sensor.SensorTriggerDelay = GetReaderItem(dr, "SensorTriggerDelay", True, 0)
                    sensor.SensorType = GetReaderItem(dr, "SensorType", True, 0)


                    sensor.SensorLocation = CType(GetReaderItem(dr, "SensorLocation", True, 0), SensorLocationType)
                    sensor.Address = GetReaderItem(dr, "Address", True, 0)
                    ' DOM_ID comes from the row only for ADM1 sensors; controller sensors get 0
                    ' and every other location gets 1.
                    If sensor.SensorLocation = SensorLocationType.ADM1 Then
                        sensor.DOM_ID = GetReaderItem(dr, "DomId", True, 0)
                    ElseIf sensor.SensorLocation = SensorLocationType.Controller Then
                        sensor.DOM_ID = 0
                    Else
                        sensor.DOM_ID = 1
                    End If
                    ''set the port
                    If FieldHasValue(dr, "Port") Then
                        ' A stored NotSet changes only PortNotSet and keeps the default IsPortA
                        ' value; a missing Port column value gives port A, not set.
                        Dim accPortType = CType(GetReaderItem(dr, "Port", False, 0), SensorPort_e)
                        Select Case accPortType
                            Case SensorPort_e.A
                                sensor.IsPortA = True
                                sensor.PortNotSet = False
                            Case SensorPort_e.B
                                sensor.IsPortA = False
                                sensor.PortNotSet = False
                            Case SensorPort_e.NotSet
                                sensor.PortNotSet = True
                        End Select
                    Else
                        sensor.IsPortA = True
                        sensor.PortNotSet = True
                    End If
                    ' Like the flow meter, a sensor that is not on the controller never keeps an
                    ' address or port.
                    If sensor.SensorLocation <> SensorLocationType.Controller Then
                        sensor.Address = 0
                        sensor.PortNotSet = True
                    End If


                    sensor.SensorName = GetReaderItem(dr, "SensorName", True, "")
                    sensor.SendSensor = GetReaderItem(dr, "SendSensor", True, True)


                    'Loading Sensor Responses in Sensor Collection
                    GetACCSensorResponses(idb, sensor, prog, ctlr)
                    sensor.DataStatus = DataStatus_e.Clean

                End If

            End While

            Try
                dr.Close()
                dr.Dispose()
            Catch ex As Exception

            End Try

            ' Rows that were missing or skipped leave IDs at -1. Each one takes the current
            ' counter value and sets the counter to that value + 1.
            For Each sen As CoreFramework.SensorACC In ctlr.Sensors
                If sen.SensorID = -1 Then
                    sen.SensorID = ctlr.Site.System.NextID(TableType.ACCSensors_tt_e)
                    ctlr.Site.System.NextID(TableType.ACCSensors_tt_e) = sen.SensorID + 1
                End If
                For Each senresp As CoreFramework.ACCSensorResponse In sen.SensorResponses
                    If senresp.ID = -1 Then
                        senresp.ID = ctlr.Site.System.NextID(TableType.ACCSensorResponses_tt_e)
                        ctlr.Site.System.NextID(TableType.ACCSensorResponses_tt_e) = senresp.ID + 1
                    End If

                Next
                ' Every sensor is marked Clean, including new ones, so the defaults just created
                ' are not flagged as changes.
                sen.DataStatus = DataStatus_e.Clean
            Next


        Catch ex As Exception
            uhThisMethod.HandleException(ex, True)
        Finally
            Try
                ' The reader may already be closed by the normal path; this covers exits caused by
                ' an exception.
                If dr IsNot Nothing AndAlso Not dr.IsClosed Then
                    dr.Close()
                End If
            Catch ex As Exception
                uhThisMethod.HandleException(ex, True)
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Overwrites sen's default responses with the ACCSensorResponses rows for its sensor input,
    ''' matching each row by LocalID. Returns False if an exception was handled.
    ''' </summary>
    Public Shared Function GetACCSensorResponses(ByVal idb As IDbConnection, ByVal sen As CoreFramework.SensorACC, ByVal Prog As CoreFramework.ACCProgram, ByVal ctlr As CoreFramework.ACCController) As Boolean
        Dim uhThisMethod As New L337Toolkit.UnexpectedExceptionHandler("GetACCSensorResponses")
        Dim dr As SqlClient.SqlDataReader = Nothing
        Try

            Dim iid As Integer
            Dim sensorResponse As CoreFramework.ACCSensorResponse

            Dim sSql As String = "SELECT * FROM ACCSensorResponses WHERE ControllerID=" & ctlr.ControllerID & " AND SensorInput=" & sen.SensorNumber & "ORDER BY LocalID ASC"
            '
            dr = GetDataReader(idb, sSql)

            While dr.Read()
                sensorResponse = Nothing
                ' LocalID N maps to SensorResponses(N - 1). An index out of range is caught, and
                ' that row is skipped.
                iid = GetReaderItem(dr, "LocalID", True, 0)
                '
                Try
                    sensorResponse = sen.SensorResponses(iid - 1)
                Catch ex As Exception
                    sensorResponse = Nothing
                End Try
                If Not sensorResponse Is Nothing Then
                    sensorResponse.ID = GetReaderItem(dr, "ACCSensorResponseID", True, 0)
                    sensorResponse.SensorInput = GetReaderItem(dr, "SensorInput", True, 0)
                    Try
                        ' The program comes from the response's own LocalID. If that index is out
                        ' of range, the error is swallowed and Prog keeps its previous value.
                        Prog = ctlr.ProgramsList(sensorResponse.LocalID - 1)
                    Catch ex As Exception

                    End Try

                    If Not Prog Is Nothing Then
                        sensorResponse.Program = Prog
                        sensorResponse.SiteResponse = GetReaderItem(dr, "SiteResponse", True, 0)
                        sensorResponse.ControllerResponse = GetReaderItem(dr, "ControllerResponseMode", True, 0)
                        sensorResponse.ProgramResponse = GetReaderItem(dr, "ProgramResponse", True, 0)

                        ' A null SendSensorOperation defaults to True; the numeric response modes
                        ' default to 0.
                        sensorResponse.SendSensorOperation = GetReaderItem(dr, "SendSensorOperation", True, True)


                        sensorResponse.DataStatus = DataStatus_e.Clean
                    End If

                End If
            End While
            Try
                dr.Close()
                dr.Dispose()
            Catch ex As Exception
            End Try
            ' The reader is closed before True is returned; the Finally block closes it only if it
            ' is still open.
            Return True

        Catch ex As Exception
            uhThisMethod.HandleException(ex, True)
            Return False
        Finally
            Try
                If dr IsNot Nothing AndAlso Not dr.IsClosed Then
                    dr.Close()
                End If
            Catch ex As Exception
                uhThisMethod.HandleException(ex, True)
            End Try
        End Try
    End Function

End Class
End Namespace
