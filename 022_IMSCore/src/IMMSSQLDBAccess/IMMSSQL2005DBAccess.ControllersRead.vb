' Loads a site's controller records from SQL Server into controller objects, along with the
' helpers that load used along the way. GetControllers reads each controllers row for the site's
' ID and builds an ACC or B controller depending on the site's type. It copies each column in,
' using a fixed default where the value is null, then calls GetETManIrrRules and
' GetAllControllerData for that controller, attaches an Emulator and adds it to the site.
' GetETStationParams fills a station's ET settings from a data row and resolves its plant against
' the system's plant list, and SetETManIrrRules_Values copies the manual-irrigation deficit flags
' from a row onto a controller. Errors are caught and either passed to UnexpectedExceptionHandler
' or ignored, and failure is reported through return values rather than by propagating the
' exception.
#Region " Imports "

Imports L337Toolkit
Imports ETCalc.ETCalc
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports IMMSEnums

Imports System.Data.SqlClient
#End Region

Namespace IMMSSQLDBAccess

    Partial Public Class IMMSSQL2005DBAccess

#Region " Methods "

#Region " Controllers "

        ''' <summary>
        ''' Copies the ID and seven manual-mode flags of a deficit-rules row onto the controller's
        ''' ETManualIrrigationDeficitRules. A Nothing row or a Nothing controller returns at once
        ''' with no change. Each flag column that is DBNull becomes True, so a row holding only an
        ''' ID turns every mode on.
        ''' </summary>
        Private Shared Sub SetETManIrrRules_Values(ByVal drCodes As DataRow,
            ByVal ctlr As CoreFramework.ControllerBase)

            Try

                If drCodes Is Nothing Then
                    Return
                End If

                If ctlr Is Nothing Then
                    Return
                End If

                ' ID is converted with CInt and has no null check, so a DBNull ID throws here,
                ' before any flag is touched, and control goes to the handler.
                ctlr.ETManualIrrigationDeficitRules.ID = CInt(drCodes("ID"))

                ' Every flag below follows one pattern: the stored Boolean when present, otherwise
                ' True. For example, a row with ManualProgramMode = 0 and a null
                ' ICRManualProgramMode gives False and True.
                If Not drCodes.IsNull("MaintenanceRadioManualSingleStationMode") Then
                    ctlr.ETManualIrrigationDeficitRules.MaintenanceRadioManualSingleStationMode =
                        CBool(drCodes("MaintenanceRadioManualSingleStationMode"))
                Else
                    ctlr.ETManualIrrigationDeficitRules.MaintenanceRadioManualSingleStationMode = True
                End If

                If Not drCodes.IsNull("MaintenanceRadioManualSSGMode") Then
                    ctlr.ETManualIrrigationDeficitRules.MaintenanceRadioManualSSGMode = CBool(drCodes("MaintenanceRadioManualSSGMode"))
                Else
                    ctlr.ETManualIrrigationDeficitRules.MaintenanceRadioManualSSGMode = True
                End If

                If Not drCodes.IsNull("ICRManualSingleStationMode") Then
                    ctlr.ETManualIrrigationDeficitRules.ICRManualSingleStationMode = CBool(drCodes("ICRManualSingleStationMode"))
                Else
                    ctlr.ETManualIrrigationDeficitRules.ICRManualSingleStationMode = True
                End If

                If Not drCodes.IsNull("ManualOneStationMode") Then
                    ctlr.ETManualIrrigationDeficitRules.ManualOneStationMode = CBool(drCodes("ManualOneStationMode"))
                Else
                    ctlr.ETManualIrrigationDeficitRules.ManualOneStationMode = True
                End If

                If Not drCodes.IsNull("ManualProgramMode") Then
                    ctlr.ETManualIrrigationDeficitRules.ManualProgramMode = CBool(drCodes("ManualProgramMode"))
                Else
                    ctlr.ETManualIrrigationDeficitRules.ManualProgramMode = True
                End If

                If Not drCodes.IsNull("ICRManualProgramMode") Then
                    ctlr.ETManualIrrigationDeficitRules.ICRManualProgramMode = CBool(drCodes("ICRManualProgramMode"))
                Else
                    ctlr.ETManualIrrigationDeficitRules.ICRManualProgramMode = True
                End If

                If Not drCodes.IsNull("CustomManualProgramMode") Then
                    ctlr.ETManualIrrigationDeficitRules.CustomManualProgramMode = CBool(drCodes("CustomManualProgramMode"))
                Else
                    ctlr.ETManualIrrigationDeficitRules.CustomManualProgramMode = True
                End If

            Catch ex As Exception

                ' Any failure, such as a column missing from the row, goes to the handler. Fields
                ' set before the failing one keep their new values and the rest keep their old
                ' ones.
                Dim UEH As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")

                UEH.HandleException(ex, True)
            End Try

        End Sub

        ''' <summary>
        ''' Looks for a column named strField in the reader's result set. It filters the DefaultView
        ''' of the reader's schema table on its ColumnName column, and a count above zero means the
        ''' column is present. Only schema information is read, so the reader does not need to be
        ''' positioned on a row. If anything throws, the handler runs and the function ends without
        ''' a Return, so Visual Basic yields False.
        ''' </summary>
        Public Shared Function DoesReaderHaveColumn(ByVal rdr As SqlDataReader, ByVal strField As String) As Boolean

            Try

                ' The name is placed in single quotes inside the filter expression, so the view
                ' keeps only the schema row whose ColumnName equals strField. For example, 'MapID'
                ' leaves one row when that column was selected.
                rdr.GetSchemaTable.DefaultView.RowFilter = "ColumnName='" & strField & "' "
                Return rdr.GetSchemaTable.DefaultView.Count > 0

            Catch ex As Exception

                Dim UEH As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")

                UEH.HandleException(ex, True)

            End Try

        End Function


        ''' <summary>
        ''' Does the same schema-table lookup as DoesReaderHaveColumn; the space after the equals
        ''' sign does not change how the filter matches. On an exception the handler runs and False
        ''' is the default result.
        ''' </summary>
        Public Shared Function ColumnExists(ByVal reader As SqlDataReader, ByVal columnName As String) As Boolean
            Try

                reader.GetSchemaTable.DefaultView.RowFilter = "ColumnName= '" & columnName & "'"
                Return reader.GetSchemaTable.DefaultView.Count > 0

            Catch ex As Exception

                Dim UEH As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")

                UEH.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Fills immsSite.SiteControllers from the controllers table and returns True on success.
        ''' Controllers found before an error remain on the site even when False is returned.
        ''' </summary>
        Public Shared Function GetControllers(ByVal idb As IDbConnection, ByRef immsSite As CoreFramework.SiteBase _
                                        , Optional ByVal withHammer As Boolean = False) As Boolean

            ' Created before the Try so the Catch can report through it.
            Dim UEH As New UnexpectedExceptionHandler("GetControllers")
            Dim rdr As SqlDataReader = Nothing

            Try

                Dim ctlrtype As ControllerType_e
                Dim x As Integer = 1
                Dim strField As String
                ' Rows come back ordered by localid, so controllers join SiteControllers in
                ' ascending LocalID order. The site's ID is built straight into the SQL text.
                Dim strSQL As String = "SELECT * FROM controllers WHERE LocationID =" & immsSite.SiteID & " order by localid"
                rdr = IMMSSQL2005DBAccess.GetDataReader(idb, strSQL)

                ' For each row: pick the type, build the controller, copy the columns, load the
                ' rules and further data, then attach an Emulator and add the controller to the
                ' site.
                Do While rdr.Read

                    ' A null Type still produces a controller, typed No_Controller, instead of
                    ' skipping the row.
                    If IsDBN(rdr.Item("Type")) Then
                        ctlrtype = ControllerType_e.No_Controller
                    Else
                        ctlrtype = CType(IMMSSQL2005DBAccess.GetReaderItem(rdr, "Type", True, 0), ControllerType_e)
                    End If

                    Dim ctlr As CoreFramework.ControllerBase

                    ' The site's class decides the controller class: ACC sites get ACCController
                    ' and conventional sites get BController. The later TypeOf ctlr branch relies
                    ' on this pairing.
                    If TypeOf immsSite Is CoreFramework.SiteACC Then
                        ctlr = New CoreFramework.ACCController(ctlrtype)
                    ElseIf TypeOf immsSite Is CoreFramework.SiteConventional Then
                        ctlr = New CoreFramework.BController(ctlrtype)
                    End If
                    ' The rules object is linked back to its owning controller before any field is
                    ' loaded.
                    ctlr.ETManualIrrigationDeficitRules.Controller = ctlr


                    ctlr.Site = immsSite

                    With ctlr

                        ' A null DepletionPercentage falls back to 35.
                        If IsDBN(rdr.Item("DepletionPercentage")) Then
                            .AllowableDepletionPercentage = 35
                        Else
                            .AllowableDepletionPercentage = IMMSSQL2005DBAccess.GetReaderItem(rdr, "DepletionPercentage")
                        End If

                        If IsDBN(rdr.Item("CommEnabled")) Then
                            .CommEnabled = True
                        Else
                            .CommEnabled = IMMSSQL2005DBAccess.GetReaderItem(rdr, "CommEnabled", False, False)
                        End If

                        If IsDBN(rdr.Item("FirmwareVersion")) Then
                            .FirmwareVersion = 0
                        Else
                            .FirmwareVersion = IMMSSQL2005DBAccess.GetReaderItem(rdr, "FirmwareVersion")
                        End If

                        If IsDBN(rdr.Item("EngineeringVersion")) Then
                            .EngineeringVersion = 0
                        Else
                            .EngineeringVersion = IMMSSQL2005DBAccess.GetReaderItem(rdr, "EngineeringVersion")
                        End If

                        ' ControllerAddress is first taken from LocalID. For ACC controllers it is
                        ' replaced further down from the ControllerAddress column.
                        .ControllerID = GetReaderItem(rdr, "ControllerID", True, 0)
                        .ControllerAddress = GetReaderItem(rdr, "LocalID", True, 0)
                        .ControllerName = GetReaderItem(rdr, "ControllerName", True, "")
                        .Description = GetReaderItem(rdr, "Description", True, "")
                        .SeasonAdjust = GetReaderItem(rdr, "SeasonAdjust", True, 0)
                        .ValveDelay = GetReaderItem(rdr, "ValveDelay", True, 0)
                        .LocalID = GetReaderItem(rdr, "LocalID", True, 0)
                        .PowerState = GetReaderItem(rdr, "Powerstate", True, False)
                        ' The stored setting is cast to WaterFlowSetting_e first, and the Select
                        ' below may then replace it so it agrees with the system's unit.
                        .WaterFlowUnits = CType(IMMSSQL2005DBAccess.GetReaderItem(rdr, "Waterflowunits", True, 0), ControllerEmulation.WaterFlowSetting_e)

                        'note: case 1111: if children of immsSite don't match this up, overwrite to that value because it is the safest.
                        'note: this is complex becase the underlying enumerations are purposefully different between immsValues and WaterFlowUnits_e
                        'note: because flow events come over from the controller one way or the other, so it is safest to simply always use this one.
                        Select Case immsSite.System.WaterFlowUnit

                            ' For example, a system in LPM with a stored GPM gets LPM, and a
                            ' stored LPM is left as it is.
                            Case FlowUnit_e.LPM

                                If .WaterFlowUnits <> WaterFlowSetting_e.LPM Then
                                    .WaterFlowUnits = WaterFlowSetting_e.LPM
                                End If

                            ' Gallons accepts either gallon setting. A stored GPH stays GPH, while
                            ' a stored M3PH or LPM becomes GPM.
                            Case FlowUnit_e.Gallons

                                If Not (.WaterFlowUnits = WaterFlowSetting_e.GPM Or .WaterFlowUnits = WaterFlowSetting_e.GPH) Then
                                    .WaterFlowUnits = WaterFlowSetting_e.GPM
                                End If

                            Case FlowUnit_e.CubicMeters

                                If Not .WaterFlowUnits = WaterFlowSetting_e.M3PH Then
                                    .WaterFlowUnits = WaterFlowSetting_e.M3PH
                                End If

                            ' Any other system unit keeps the stored controller setting unchanged.
                            Case Else

                        End Select

                        ' WaterFlow is read with no null check of its own, unlike the fields
                        ' around it.
                        .MaxWaterFlow = GetReaderItem(rdr, "WaterFlow")


                        If Not IsDBN(rdr.Item("UpdateDate")) Then
                            .UpdateDate = GetReaderItem(rdr, "UpdateDate")
                        Else
                            ' ToShortDateString followed by CDate keeps only the date, so a null
                            ' UpdateDate becomes today at midnight. A null UpdateTime, in
                            ' contrast, takes the full current time.
                            .UpdateDate = CDate(Now.ToShortDateString)
                        End If

                        If Not IsDBN(rdr.Item("UpdateTime")) Then
                            .UpdateTime = GetReaderItem(rdr, "UpdateTime")
                        Else
                            .UpdateTime = Now
                        End If

                        If Not IsDBN(rdr.Item("ETSourceID")) Then
                            .ETSourceIDLoaded = GetReaderItem(rdr, "ETSourceID")
                        Else
                            .ETSourceIDLoaded = 0
                        End If

                        If Not IsDBN(rdr.Item("IsETConnected")) Then
                            .IsETConnected = GetReaderItem(rdr, "IsETConnected")
                        Else
                            .IsETConnected = False
                        End If


                        ' The column names must be spelled exactly as written here to match the
                        ' table. The null defaults are 0 for rain, 1 for wind and 20 for
                        ' temperature.
                        If Not IsDBN(rdr.Item("RainShreshold")) Then
                            .Rainthreshold = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "RainShreshold"))
                        Else
                            .Rainthreshold = 0.0
                        End If

                        If Not IsDBN(rdr.Item("WindShreshold")) Then
                            .Windthreshold = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "WindShreshold"))
                        Else
                            .Windthreshold = 1.0
                        End If

                        If Not IsDBN(rdr.Item("TempShreshold")) Then
                            .Tempthreshold = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "TempShreshold"))
                        Else
                            .Tempthreshold = 20.0
                        End If

                        If Not IsDBN(rdr.Item("ETRateMinMaxEnforced")) Then
                            .ETRateMinMaxEnforced = GetReaderItem(rdr, "ETRateMinMaxEnforced")
                        Else
                            .ETRateMinMaxEnforced = False
                        End If

                        If Not IsDBN(rdr.Item("ETRateMin")) Then
                            .ETRateMin = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "ETRateMin"))
                        Else
                            .ETRateMin = 0.0
                        End If

                        If Not IsDBN(rdr.Item("ETRateMax")) Then
                            .ETRateMax = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "ETRateMax"))
                        Else
                            .ETRateMax = 0.0
                        End If

                        If Not IsDBN(rdr.Item("LockWithETSource")) Then
                            .LockWithETSource = GetReaderItem(rdr, "LockWithETSource")
                        Else
                            .LockWithETSource = True
                        End If

                        ' The same stored time goes to both LastRetrievalTime and RetrievalTime.
                        ' Any conversion error is ignored, which leaves whatever had been assigned
                        ' before the failure.
                        If Not IsDBN(rdr.Item("LastETRetrieveTime")) Then
                            Try
                                ctlr.ETandRainRetrievalPoint.LastRetrievalTime = _
                                    IMMSSQL2005DBAccess.GetReaderItem(rdr, "LastETRetrieveTime")
                                ctlr.ETandRainRetrievalPoint.RetrievalTime = _
                                    IMMSSQL2005DBAccess.GetReaderItem(rdr, "LastETRetrieveTime")
                            Catch ex As Exception
                                'ignore
                            End Try
                        End If


                        If Not IsDBN(rdr.Item("ETMode")) Then
                            ctlr.ETMode = CType(IMMSSQL2005DBAccess.GetReaderItem(rdr, "ETMode"), ControllerEmulation.SharedLib.ETMode)
                        Else
                            ctlr.ETMode = ControllerEmulation.SharedLib.ETMode.Historical
                        End If

                        ' ETCoast, ETManual and the four accumulation fields below have no Else
                        ' branch, so a null leaves the value the new controller object already
                        ' holds. ETManual goes into ETRate24Hour.
                        If Not IsDBN(rdr.Item("ETCoast")) Then
                            ctlr.ETCoast = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "ETCoast"))
                        End If

                        If Not IsDBN(rdr.Item("ETManual")) Then
                            ctlr.ETRate24Hour = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "ETManual"))
                        End If

                        If Not IsDBN(rdr.Item("LastETAccumulation")) Then
                            ctlr.ETandRainRetrievalPoint.LastETAccumulation = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "LastETAccumulation"))
                        End If

                        If Not IsDBN(rdr.Item("LastRainAccumulation")) Then
                            ctlr.ETandRainRetrievalPoint.lastRainAccumulation = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "LastRainAccumulation"))
                        End If

                        If Not IsDBN(rdr.Item("ETAccumulationSinceLastETSync")) Then
                            ctlr.ETandRainRetrievalPoint.CumulativeET = CDbl(IMMSSQL2005DBAccess.GetReaderItem(rdr, "ETAccumulationSinceLastETSync"))
                        End If

                        If Not IsDBN(rdr.Item("RainAccumulationSinceLastETSync")) Then
                            ' The rain total since the last ET sync is converted with CSng, while
                            ' the other accumulations use CDbl.
                            ctlr.ETandRainRetrievalPoint.CumulativeRainfall = CSng(IMMSSQL2005DBAccess.GetReaderItem(rdr, "RainAccumulationSinceLastETSync"))
                        End If

                        ' SendContactInfo and SendPMVSettings both default to True when the column
                        ' is null.
                        If Not IsDBN(rdr.Item("SendContactInfo")) Then
                            ctlr.SendContactInfo = GetReaderItem(rdr, "SendContactInfo")
                        Else
                            ctlr.SendContactInfo = True
                        End If


                        If Not IsDBN(rdr.Item("SendPMVSettings")) Then
                            ctlr.SendPMVSettings = GetReaderItem(rdr, "SendPMVSettings")
                        Else
                            ctlr.SendPMVSettings = True
                        End If

                        ' A null MapID gives -1. Any error while reading the column is caught,
                        ' which leaves MapIDForStartup as the constructor set it.
                        Try

                            If Not IsDBN(rdr.Item("MapID")) Then
                                .MapIDForStartup = GetReaderItem(rdr, "MapID")
                            Else
                                .MapIDForStartup = -1
                            End If

                        Catch ex As Exception
                            'temporary catch
                        End Try


                        ' ACC-only settings. The Else branch handles BController sensors instead.
                        If TypeOf ctlr Is CoreFramework.ACCController Then

                            ' Each ACC setting sits in its own Try, so a column that is absent or
                            ' fails to convert falls back to its default without affecting the
                            ' others. The defaults are DateTime mode, not master, Normally_Closed
                            ' for both PMVs and Controller for both PMV locations.
                            Try

                                CType(ctlr, CoreFramework.ACCController).ControllerMode = CType(GetReaderItem(rdr, "ACCMode", True, 0), ControllerEmulation.ControllerMode_e)

                            Catch ex As Exception
                                CType(ctlr, CoreFramework.ACCController).ControllerMode = ControllerEmulation.ControllerMode_e.DateTime
                            End Try

                            Try
                                CType(ctlr, CoreFramework.ACCController).IsMasterController = GetReaderItem(rdr, "IsMasterACC", True, False)

                            Catch ex As Exception
                                CType(ctlr, CoreFramework.ACCController).IsMasterController = False


                            End Try

                            Try

                                CType(ctlr, CoreFramework.ACCController).PMV1SettingType = CType(GetReaderItem(rdr, "PMV1SettingType", True, 0), IMMSEnums.ACCPMVSettingType_e)

                            Catch ex As Exception
                                CType(ctlr, CoreFramework.ACCController).PMV1SettingType = IMMSEnums.ACCPMVSettingType_e.Normally_Closed

                            End Try

                            Try

                                CType(ctlr, CoreFramework.ACCController).PMV2SettingType = CType(GetReaderItem(rdr, "PMV2SettingType", True, 0), IMMSEnums.ACCPMVSettingType_e)

                            Catch ex As Exception
                                CType(ctlr, CoreFramework.ACCController).PMV2SettingType = IMMSEnums.ACCPMVSettingType_e.Normally_Closed

                            End Try

                            Try

                                CType(ctlr, CoreFramework.ACCController).PMV1LocationType = CType(GetReaderItem(rdr, "PMV1LocationType", True, 0), ControllerEmulation.SharedLib.SensorLocationType)

                            Catch ex As Exception
                                CType(ctlr, CoreFramework.ACCController).PMV1LocationType = ControllerEmulation.SharedLib.SensorLocationType.Controller

                            End Try

                            Try

                                CType(ctlr, CoreFramework.ACCController).PMV2LocationType = CType(GetReaderItem(rdr, "PMV2LocationType", True, 0), ControllerEmulation.SharedLib.SensorLocationType)

                            Catch ex As Exception
                                CType(ctlr, CoreFramework.ACCController).PMV2LocationType = ControllerEmulation.SharedLib.SensorLocationType.Controller

                            End Try


                            ' A null MaxRunningPrograms gives 2 SmartStack programmable stations,
                            ' and a null SmartStackSSGMode gives DISABLED.
                            If IsDBN(rdr.Item("MaxRunningPrograms")) Then
                                CType(ctlr, CoreFramework.ACCController).SmartStackProgrammableStations = 2
                            Else
                                CType(ctlr, CoreFramework.ACCController).SmartStackProgrammableStations = GetReaderItem(rdr, "MaxRunningPrograms")
                            End If


                            If IsDBN(rdr.Item("SmartStackSSGMode")) Then
                                CType(ctlr, CoreFramework.ACCController).SmartstackSSGMode = ControllerEmulation.ACCSmartstackSSGMode_e.DISABLED
                            Else
                                CType(ctlr, CoreFramework.ACCController).SmartstackSSGMode = CType(GetReaderItem(rdr, "SmartStackSSGMode"), ControllerEmulation.ACCSmartstackSSGMode_e)
                            End If

                            ' Replaces the LocalID-based address set earlier; a null
                            ' ControllerAddress gives 0.
                            If Not IsDBN(rdr.Item("ControllerAddress")) Then
                                ctlr.ControllerAddress = GetReaderItem(rdr, "ControllerAddress")
                            Else
                                ctlr.ControllerAddress = 0
                            End If

                            ' ContactInfo1 to ContactInfo4 fill ContactInfo indexes 0 to 3. Each
                            ' null line takes its own fixed default text.
                            If Not IsDBN(rdr.Item("ContactInfo1")) Then
                                CType(ctlr, CoreFramework.ACCController).ContactInfo(0) = GetReaderItem(rdr, "ContactInfo1")
                            Else
                                CType(ctlr, CoreFramework.ACCController).ContactInfo(0) = " SAMPLE IRRIGATION  "
                            End If
                            If Not IsDBN(rdr.Item("ContactInfo2")) Then
                                CType(ctlr, CoreFramework.ACCController).ContactInfo(1) = GetReaderItem(rdr, "ContactInfo2")
                            Else
                                CType(ctlr, CoreFramework.ACCController).ContactInfo(1) = "   ANYTOWN, ST.     "
                            End If
                            If Not IsDBN(rdr.Item("ContactInfo3")) Then
                                CType(ctlr, CoreFramework.ACCController).ContactInfo(2) = GetReaderItem(rdr, "ContactInfo3")
                            Else
                                CType(ctlr, CoreFramework.ACCController).ContactInfo(2) = "    555-010-0100    "
                            End If
                            If Not IsDBN(rdr.Item("ContactInfo4")) Then
                                CType(ctlr, CoreFramework.ACCController).ContactInfo(3) = GetReaderItem(rdr, "ContactInfo4")
                            Else
                                CType(ctlr, CoreFramework.ACCController).ContactInfo(3) = "IRRIGATION.EXAMPLE"
                            End If

                            ' RetrievedTime has no Else branch, so a null keeps the controller's
                            ' existing RetrievalTime.
                            If Not IsDBN(rdr.Item("RetrievedTime")) Then
                                CType(ctlr, CoreFramework.ACCController).RetrievalTime = _
                                    IMMSSQL2005DBAccess.GetReaderItem(rdr, "RetrievedTime")
                            End If

                            ' A null UseDaylightSavingsTime turns daylight savings off.
                            If Not IsDBN(rdr.Item("UseDaylightSavingsTime")) Then
                                CType(ctlr, CoreFramework.ACCController).UseDaylightSavings = _
                                    GetReaderItem(rdr, "UseDaylightSavingsTime")
                            Else
                                CType(ctlr, CoreFramework.ACCController).UseDaylightSavings = False
                            End If


                        Else    'bc
                            ' Conventional controllers get their sensor list created empty, and
                            ' each sensor is then filled from columns named by its number. For x =
                            ' 2 these are sensor2response, sensor2shutdowntime,
                            ' sensor2triggerdelay and sensor2type.
                            CType(ctlr, CoreFramework.BController).CreateEmptySensors()

                            ' x is reset for every row so numbering restarts at 1 for each
                            ' controller. The sensor's position in ctlr.Sensors decides which
                            ' columns it reads.
                            x = 1
                            For Each s As CoreFramework.Sensor In ctlr.Sensors

                                strField = "sensor" & x
                                s.SensorResponse = CType(IMMSSQL2005DBAccess.GetReaderItem(rdr, (strField & "response"), True, 0), SensorResponse_e)
                                ' Only the controller with LocalID 1 may keep Shutdown_Site. For
                                ' example, LocalID 3 with Shutdown_Site stored is changed to
                                ' Shutdown_Controller.
                                If ctlr.LocalID > 1 AndAlso s.SensorResponse = SensorResponse_e.Shutdown_Site Then
                                    s.SensorResponse = SensorResponse_e.Shutdown_Controller
                                End If


                                ' SensorNumber matches the column number used above, so sensor 1
                                ' reads the sensor1 columns.
                                s.SensorNumber = x
                                s.SensorShutdownTime = CType(IMMSSQL2005DBAccess.GetReaderItem(rdr, (strField & "shutdowntime"), True, 0), Integer)
                                s.SensorTriggerDelay = CType(IMMSSQL2005DBAccess.GetReaderItem(rdr, (strField & "triggerdelay"), True, 0), Integer)
                                s.SensorType = CType(IMMSSQL2005DBAccess.GetReaderItem(rdr, (strField & "type"), True, 0), SensorTypes_e)
                                x += 1

                            Next

                        End If

                        ' Marked InSync once the row is copied, before the rules and the remaining
                        ' data are loaded.
                        .DataStatus = DataStatus_e.InSync

                        ' GetETManIrrRules swallows its own errors, so a failed rules load does
                        ' not stop this controller from being added.
                        GetETManIrrRules(idb, ctlr)

                    End With

                    ' GetAllControllerData loads further controller properties. The loop continues
                    ' whatever it returns.
                    Dim cp As Boolean = IMMSSQL2005DBAccess.GetAllControllerData(idb, ctlr)  'Controller props

                    '------------------------------------------------
                    ctlr.Emulator = New ControllerEmulation.Emulator(ctlr)

                    ' The Emulator is constructed just before this, after all data is loaded, and
                    ' the controller is added to the site only once it is complete.
                    immsSite.SiteControllers.Add(ctlr)

                Loop

                ' A conventional site with no controller rows gets one No_Controller BController,
                ' reset against the system, so its list is never empty. An ACC site can end with
                ' an empty list.
                If TypeOf immsSite Is CoreFramework.SiteConventional AndAlso immsSite.SiteControllers.Count = 0 Then
                    'fix for blank controller initiation crash
                    Dim nocontroller As New CoreFramework.BController(ControllerType_e.No_Controller)
                    nocontroller.Site = immsSite
                    nocontroller.ResetController(immsSite.System)
                    immsSite.SiteControllers.Add(nocontroller)
                End If

                ' True is also returned when the query found no rows.
                Return True

            Catch ex As Exception

                ' On any exception the handler runs and False is returned. Controllers added for
                ' earlier rows stay in SiteControllers.
                UEH.HandleException(ex, True)
                Return False

            Finally

                ' Close errors are ignored so that Dispose still runs.
                If rdr IsNot Nothing Then
                    Try
                        rdr.Close()
                    Catch
                    End Try
                    rdr.Dispose()
                End If

            End Try

        End Function

        ''' <summary>
        ''' Reads the ETManualIrrigationDeficitRules rows for ctlr.ControllerID and passes each one,
        ''' in reader order, to fillSimFlowDeviationRules together with ctlr. The empty Catch
        ''' swallows any error, so the caller carries on. The function declares no return type and
        ''' has no Return statement, so it yields Nothing.
        ''' </summary>
        Public Shared Function GetETManIrrRules(ByVal idb As IDbConnection, ByVal ctlr As CoreFramework.ControllerBase)
            Dim rdr As SqlDataReader = Nothing
            Try
                With ctlr
                    Dim strSQL As String = _
                           "SELECT * FROM ETManualIrrigationDeficitRules "
                    ' ctlr.ControllerID must already be loaded. GetControllers sets it before
                    ' calling here.
                    strSQL = strSQL + "where ControllerID = " & .ControllerID

                    rdr = IMMSSQL2005DBAccess.GetDataReader(idb, strSQL)

                    Do While rdr.Read

                        fillSimFlowDeviationRules(rdr, ctlr)

                    Loop

                End With
            Catch ex As Exception

            Finally
                ' The reader is closed on every path, also after an exception.
                Try
                    If rdr IsNot Nothing Then
                        rdr.Close()
                        rdr.Dispose()
                    End If
                Catch ex As Exception
                End Try
            End Try
        End Function

        ''' <summary>
        '''     Gets the ET station params.
        ''' </summary>
        ''' <param name="dr">    The data row of the station. </param>
        ''' <param name="sta"> The station. </param>
        Public Shared Function GetETStationParams(ByVal dr As DataRow,
                                                  ByVal sta As CoreFramework.Station) As Boolean
            ' A single handler serves both the inner plant-lookup Catch blocks and the outer one.
            Dim sExcptTrace As New L337Toolkit.UnexpectedExceptionHandler("GetETStationParams")
            Try


                ' Clearing Plant first lets the later Is Nothing test tell whether this call found
                ' a plant, rather than seeing one left from earlier.
                sta.Plant = Nothing
                ' The system's full ET plant is looked up once and used as the preferred fallback.
                ' PlantsObj(0) is used only when that lookup returns Nothing.
                Dim sysETPlant = sta.Controller.Site.System.GetFULLETPlant
                If Not dr.IsNull("PlantID") Then
                    Dim PlantID As Integer = CInt(dr.Item("PlantID"))
                    ' PlantID 0 skips the search and takes the fallback plant directly.
                    If PlantID = 0 Then '---------- Loads PlantID Of 0, Tries Finding GenericController Plant & Assigns It -- Rather Than Plants(0)
                        Try
                            If sysETPlant IsNot Nothing Then
                                sta.Plant = sysETPlant
                                sta.Plant.IsInUse = True
                            Else
                                sta.Plant = sta.Controller.Site.System.PlantsObj(0)
                                sta.Plant.IsInUse = True
                            End If
                        Catch ex As Exception
                            sExcptTrace.HandleException(ex, True)
                        End Try
                    Else
                        ' For a nonzero PlantID, the list is searched linearly and the first plant
                        ' with a matching ID is taken.
                        For Each pl As CoreFramework.Plant In sta.Controller.Site.System.PlantsObj
                            If pl.PlantID = PlantID Then
                                sta.Plant = pl
                                sta.Plant.IsInUse = True
                                Exit For
                            End If
                        Next
                    End If
                    '----------------
                    If sta.Plant Is Nothing Then
                        ' Reached when a nonzero PlantID had no match, or when the zero-ID
                        ' fallback threw before assigning a plant. For example, PlantID 7 with no
                        ' such plant in PlantsObj ends up with the full ET plant, or else the
                        ' first plant.
                        Try
                            If sysETPlant IsNot Nothing Then
                                sta.Plant = sysETPlant
                            Else
                                sta.Plant = sta.Controller.Site.System.PlantsObj(0)
                            End If
                            sta.Plant.IsInUse = True
                        Catch ex As Exception
                            sExcptTrace.HandleException(ex, True)
                        End Try
                    End If
                Else
                    ' A null PlantID uses the same fallback order as PlantID 0.
                    Try
                        If sysETPlant IsNot Nothing Then
                            sta.Plant = sysETPlant
                            sta.Plant.IsInUse = True
                        Else
                            sta.Plant = sta.Controller.Site.System.PlantsObj(0)
                            sta.Plant.IsInUse = True
                        End If
                    Catch ex As Exception
                        sExcptTrace.HandleException(ex, True)
                    End Try
                End If


                ' The enum columns are cast directly from the stored integers. Nulls become
                ' ESTABLISHED_PLANT, SUN_FULL, SOIL_LOAM and ROTOR.
                If Not dr.IsNull("Maturity") Then
                    sta.Maturity = CType(dr.Item("Maturity"), eMaturity)
                Else
                    sta.Maturity = eMaturity.ESTABLISHED_PLANT
                End If
                If Not dr.IsNull("SunExposure") Then
                    sta.Sun = CType(dr.Item("SunExposure"), eSunExposure)
                Else
                    sta.Sun = eSunExposure.SUN_FULL
                End If
                If Not dr.IsNull("SoilType") Then
                    sta.Soil = CType(dr.Item("SoilType"), eSoilType)
                Else
                    sta.Soil = eSoilType.SOIL_LOAM
                End If

                If Not dr.IsNull("SprinklerType") Then
                    sta.SprinklerType = CType(dr.Item("SprinklerType"),
                                              eSprinklerType)
                Else
                    sta.SprinklerType = eSprinklerType.ROTOR
                End If

                ' A null PrecipRate defaults to 1.6.
                If Not dr.IsNull("PrecipRate") Then
                    sta.PrecipRate = CDbl(dr.Item("PrecipRate"))
                Else
                    sta.PrecipRate = 1.6
                End If


                If Not dr.IsNull("Deficit") Then
                    sta.Deficit = CDbl(dr.Item("Deficit"))
                Else
                    sta.Deficit = 0.0
                End If

                ' The Program column loads into ProgramIndex, with 0 when null.
                If Not dr.IsNull("Program") Then
                    sta.ProgramIndex = CInt(dr.Item("Program"))
                Else
                    sta.ProgramIndex = 0
                End If

                ' ETAdjustPct is a whole percentage defaulting to 80, while Efficiency below is a
                ' fraction defaulting to 0.8.
                If Not dr.IsNull("ETAdjustPct") Then
                    sta.PctETAdjustment = CInt(dr.Item("ETAdjustPct"))
                Else
                    sta.PctETAdjustment = 80
                End If
                If Not dr.IsNull("ETAmount") Then
                    sta.ETAmount = CDbl(dr.Item("ETAmount"))
                Else
                    sta.ETAmount = 0.0
                End If
                If Not dr.IsNull("Efficiency") Then

                    sta.Efficiency = CDbl(dr.Item("Efficiency"))


                Else
                    sta.Efficiency = 0.8
                End If
                ' SlopePct is converted with CInt, and a null gives 0.
                If Not dr.IsNull("SlopePct") Then
                    sta.SlopePct = CInt(dr.Item("SlopePct"))
                Else
                    sta.SlopePct = 0
                End If

                ' The column name is spelled CycleSoadMode in both the table and the station
                ' property; a null gives Auto.
                If Not dr.IsNull("CycleSoadMode") Then
                    sta.CycleSoadMode = CType(dr.Item("CycleSoadMode"), CycleSoakMode)
                Else
                    sta.CycleSoadMode = CycleSoakMode.Auto

                End If
                ' True is reached only after every station field has been assigned.
                Return True
            Catch ex As Exception
                ' An error part way through leaves the remaining station fields at their earlier
                ' values, and False is returned.
                sExcptTrace.HandleException(ex, True)
            End Try

        End Function


#End Region

#End Region

    End Class

End Namespace
