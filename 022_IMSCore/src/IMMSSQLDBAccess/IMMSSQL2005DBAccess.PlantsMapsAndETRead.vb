' Loads plant, map, weather and non-water-window records from SQL Server, either into the
' in-memory system and controller objects or as DataTables. GetPlants and GetMaps fill the
' IMMSSystem passed to them and add default records when the tables lack them. GetPlants writes
' its defaults at once through AddPlant on the same connection. GetMaps only flags new or
' relocated maps through SaveMapsAfterDBLoad, and ValidateMaps runs after it to supply or choose a
' root map. The weather queries build SQL text for one controller over an inclusive date range and
' scale values whenever WaterFlowUnit is anything other than gallons. Every public method hands
' exceptions to an UnexpectedExceptionHandler named after the method or IMMSSQLDBAccess.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports L337Toolkit
Imports GenericCommManager
Imports Fenlazo.Surveyor.SurveyorGraphics

Namespace IMMSSQLDBAccess

    Partial Public Class IMMSSQL2005DBAccess


        ''' <summary>
        ''' Reads every Plants row into a fresh collection, adds defaults where needed, and only
        ''' then replaces priam.PlantsObj. If anything throws, the handler runs and the function
        ''' falls through to its default False, leaving the previous PlantsObj in place.
        ''' </summary>
        Public Shared Function GetPlants(ByRef idb As IDbConnection, ByVal priam As CoreFramework.IMMSSystem) As Boolean
            Dim eh As New UnexpectedExceptionHandler("GetPlants")
            ' Declared outside the Try so the Finally block can close the reader whether the read
            ' loop completes or throws.
            Dim rdr As SqlDataReader = Nothing
            Try

                Dim plants As New CoreFramework.Plants, plant As CoreFramework.Plant
                Dim sql As String

                sql = "SELECT * FROM Plants"
                rdr = GetDataReader(idb, sql)
                While rdr.Read
                    plant = New CoreFramework.Plant

                    With plant
                        .PlantID = GetReaderItem(rdr, "PlantID", True, 0)
                        .Name = GetReaderItem(rdr, "Name", True, "")
                        .Type = GetReaderItem(rdr, "Type", True, 0)
                        .Variety = GetReaderItem(rdr, "Variety", True, 0)
                        .CustomKc = System.Convert.ToDouble(GetReaderItem(rdr, "CropCoefficient", True))
                        .RootDepth = System.Convert.ToDouble(GetReaderItem(rdr, "RootDepth", True))
                        .IsFullET = GetReaderItem(rdr, "IsFullET", True, False)

                        'If its 0 then it had to be created before we added in this new
                        'attribute.
                        If .CustomKc = 0 Then
                            ' For example, a row stored with CropCoefficient 0 loads with CustomKc
                            ' 0.7, while any nonzero stored value is kept unchanged.
                            .CustomKc = 0.7
                        End If

                        'Same reason as above.
                        If .RootDepth = 0 Then
                            .RootDepth = 0.6
                        End If

                        .SystemObj = priam
                    End With

                    ' Marked NewAndSaved because the object was just built from an existing row.
                    plant.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.NewAndSaved

                    plants.Add(plant)
                End While

                ' The reader is closed here, before AddPlant can run, because ADO.NET does not let
                ' another command use a connection while a SqlDataReader on it is open unless
                ' multiple active result sets are enabled. Errors from this early close are
                ' ignored, and the second close in Finally has no further effect.
                If Not rdr Is Nothing Then
                    Try
                        rdr.Close()
                        rdr.Dispose()
                    Catch ex As Exception

                    End Try
                End If

                ' An empty Plants table gets one default fescue grass plant. It is written through
                ' AddPlant before it joins the collection.
                If plants.Count = 0 Then
                    'Warning: plantID can't be 0, it must be non-emulated
                    plant = New CoreFramework.Plant

                    With plant
                        .Name = I18n.GetString("TEST_FESCUE_210")
                        .Type = ETCalc.ETCalc.ePlantType.GRASS
                        .Variety = ETCalc.ETCalc.eVariety.GRASS_FESCUE
                        .SystemObj = priam
                    End With

                    'We need to add this to the plant table
                    AddPlant(CType(idb, SqlConnection), plant)
                    plants.Add(plant)
                End If

                'We need to add "Full Et" as a plant type.
                Dim hasFullEt As Boolean = False
                ' Every plant flagged IsFullET, not just the first, is forced to CustomKc 1 and
                ' RootDepth 0.5 in memory, whatever its row held. For example, a stored full-ET
                ' row with Kc 0.8 and depth 0.6 loads as 1 and 0.5.
                For Each tmpPlant As CoreFramework.Plant In plants
                    If tmpPlant.IsFullET = True Then
                        If tmpPlant.CustomKc <> 1 Then
                            tmpPlant.CustomKc = 1
                        End If

                        If tmpPlant.RootDepth <> 0.5 Then
                            tmpPlant.RootDepth = 0.5
                        End If

                        hasFullEt = True
                    End If
                Next

                'If priam doesn't have the full et plant type.
                If Not hasFullEt Then
                    Dim plantFullEt As New CoreFramework.Plant
                    plantFullEt.Name = I18n.GetString("IMMS_FULLET_2194")
                    plantFullEt.Type = ETCalc.ETCalc.ePlantType.GRASS
                    plantFullEt.Variety = ETCalc.ETCalc.eVariety.GRASS_BERMUDA
                    plantFullEt.CustomKc = 1
                    plantFullEt.RootDepth = 0.5
                    plantFullEt.SystemObj = priam
                    plantFullEt.IsFullET = True

                    'We need to add this to the plant table
                    AddPlant(CType(idb, SqlConnection), plantFullEt)
                    plants.Add(plantFullEt)
                End If

                'Set our plants into the system.
                priam.PlantsObj = plants
                Return True
            Catch ex As Exception
                ' No Return follows the handler, so a failure makes the function return False.
                eh.HandleException(ex, True)
            Finally
                Try
                    If Not rdr Is Nothing Then
                        rdr.Close()
                        rdr.Dispose()
                    End If
                Catch ex As Exception
                    eh.HandleException(ex, True)
                End Try
            End Try
        End Function

        ''' <summary>
        ''' Rebuilds priam.Maps from every Maps row and moves .smp map paths into the active
        ''' database's map folder. It then calls ValidateMaps, which makes sure a root map exists.
        ''' </summary>
        Public Shared Function GetMaps(ByRef idb As IDbConnection, ByVal priam As CoreFramework.IMMSSystem)
            Dim eh As New UnexpectedExceptionHandler("GetMaps")
            Dim rdr As SqlDataReader = Nothing
            Try
                Dim sql As String
                Dim m As CoreFramework.SMMapReference
                ' Starts False and becomes True when any row has IsRootMap set. It is passed to
                ' ValidateMaps by value.
                Dim hasRootMap As Boolean

                sql = "SELECT * FROM Maps"
                rdr = GetDataReader(idb, sql)
                ' The query on the line above runs first, so a failed query leaves Maps untouched.
                ' Clearing before the read makes a repeated call replace the list rather than
                ' append to it.
                priam.Maps.Clear()

                'Loop through all of the maps.
                While rdr.Read
                    m = New CoreFramework.SMMapReference
                    With m
                        .ParentSystem = priam
                        .MapID = GetReaderItem(rdr, "MapID", True, 0)
                        .MapDesignation = GetReaderItem(rdr, "MapDesignation", True, 0)
                        .MapServerSource = GetReaderItem(rdr, "ServerSource", True, 0)
                        .MapType = GetReaderItem(rdr, "MapType", True, 0)
                        .MapURI = GetReaderItem(rdr, "MapURI", True, "")
                        .NavParams = GetReaderItem(rdr, "NavigationParameters", True, "")

                        .IsRootMap = GetReaderItem(rdr, "IsRootMap", True, False)

                        'If this is the root map we need to record it.
                        If .IsRootMap Then
                            hasRootMap = True

                            priam.LastRootMapURI = .MapURI
                        End If
                    End With

                    m.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.NewAndSaved

                    'We need to check below to make sure this map is in the proper folder.
                    If Len(m.MapURI) > 0 Then
                        Try
                            Dim fi As New System.IO.FileInfo(m.MapURI)
                            ' Only URIs with a .smp extension, compared case-insensitively, are
                            ' relocated. Any other URI is kept unchanged.
                            If String.Compare(fi.Extension, ".smp", True) = 0 Then
                                ' Only the file name is kept, placed under
                                ' CommonApplicationDataFolderPath\Data\Maps\<ActiveDatabase>. For
                                ' example, C:\Old\Site.smp with ActiveDatabase Main becomes
                                ' <common folder>\Data\Maps\Main\Site.smp.
                                Dim tmpRoot As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & ApplicationFeaturesManager.ActiveDatabase & "\" & System.IO.Path.GetFileName(fi.FullName)
                                ' When the path already points to that location, nothing changes.
                                ' Otherwise the map is marked Modified and SaveMapsAfterDBLoad is
                                ' raised so the new path can be written back later.
                                If fi.FullName <> tmpRoot Then
                                    m.MapURI = tmpRoot
                                    m.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.Modified)
                                    priam.SaveMapsAfterDBLoad = True
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                    priam.Maps.Add(m)
                End While

                'Now we are going to check to see if we have a root map.
                'if not we are going to add one.
                Call ValidateMaps(priam, hasRootMap)

            Catch ex As Exception
                ' Errors from the query or the loop go to the handler. Maps already added before
                ' the failure stay in priam.Maps, and ValidateMaps is skipped.
                eh.HandleException(ex, True)
            Finally
                Try
                    If Not rdr Is Nothing Then
                        rdr.Close()
                        rdr.Dispose()
                    End If
                Catch ex As Exception
                    eh.HandleException(ex, True)
                End Try
            End Try
        End Function

        ''' <summary>
        ''' An empty map list gets a newly created root map. A non-empty list whose rows had no root
        ''' flag gets one existing map promoted. When maps exist and blnHasRootMap is True, nothing
        ''' changes. Each change raises SaveMapsAfterDBLoad so the maps are saved later.
        ''' </summary>
        Public Shared Sub ValidateMaps(ByRef priam As CoreFramework.IMMSSystem, ByVal blnHasRootMap As Boolean)
            Dim eh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")

            Try
                If priam.Maps.Count = 0 Then
                    'If the array is empty then we need to create a new map.

                    Dim tmpm As CoreFramework.SMMapReference
                    ' The new map file is named after the active database and sits in that
                    ' database's folder, giving the form <common folder>\Data\Maps\<db>\<db>.smp.
                    Dim rootFolder As String = ApplicationFeaturesManager.ActiveDatabase

                    Dim mapPath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & ApplicationFeaturesManager.ActiveDatabase & "\" & rootFolder & ".smp"

                    ' The folder is created first so the map file has a place to go.
                    ' CreateDirectory also builds any missing parent folders.
                    If Not System.IO.Directory.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & ApplicationFeaturesManager.ActiveDatabase) Then
                        System.IO.Directory.CreateDirectory(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" & ApplicationFeaturesManager.ActiveDatabase)
                    End If

                    tmpm = New CoreFramework.SMMapReference
                    With tmpm
                        .ParentSystem = priam
                        ' The ID comes from priam's Maps counter, which is advanced at once so the
                        ' next ID taken from it differs.
                        .MapID = priam(IMMSEnums.TableType.Maps_tt_e)
                        priam(IMMSEnums.TableType.Maps_tt_e) += 1

                        .MapDesignation = Tools.MapDesignation.Global
                        .MapServerSource = Tools.MapServerSource.File

                        .MapType = Tools.MapType.Custom
                        .MapURI = mapPath
                        .IsRootMap = True

                        .NavParams = "zoom=extents"
                    End With

                    priam.SaveMapsAfterDBLoad = True
                    ' Flagged NewAndNotSaved, unlike loaded maps, because no Maps row exists for
                    ' this map yet.
                    tmpm.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.NewAndNotSaved)
                    priam.Maps.Add(tmpm)
                ElseIf blnHasRootMap = False Then
                    'Okay so if its the first time through then we have a bug.
                    'The field asset IM stopped saving out the isrootmapvar.
                    'If we have an isrootmapvar then we just need to set it to true.

                    If Len(priam.LastRootMapURI) > 0 Then
                        Dim m As CoreFramework.SMMapReference

                        'First check the last root map.
                        'Then the prime map.
                        'Then the default map.
                        For Each m In priam.Maps
                            ' The recorded root URI is matched case-insensitively. The first match
                            ' is promoted, marked Modified and flagged for saving, and the method
                            ' returns at once.
                            If String.Compare(m.MapURI, priam.LastRootMapURI, True) = 0 Then
                                blnHasRootMap = True
                                m.IsRootMap = True
                                m.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.Modified)
                                priam.SaveMapsAfterDBLoad = True
                                Exit Sub
                            End If
                        Next

                        ' Falls back to the first map whose MapDesignation is Global. If no map is
                        ' Global, none is promoted and the list stays without a root.
                        For Each m In priam.Maps
                            If m.MapDesignation = Tools.MapDesignation.Global Then
                                m.IsRootMap = True
                                m.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.Modified)
                                priam.SaveMapsAfterDBLoad = True
                                Exit Sub
                            End If
                        Next

                        For Each m In priam.Maps
                            If m.MapDesignation = Tools.MapDesignation.Global Then
                                m.IsRootMap = True
                                m.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.Modified)
                                priam.SaveMapsAfterDBLoad = True
                                Exit Sub
                            End If
                        Next
                    Else
                        ' With no LastRootMapURI recorded, the URI match is skipped and the Global
                        ' designation alone chooses the root.
                        Dim m As CoreFramework.SMMapReference

                        For Each m In priam.Maps
                            If m.MapDesignation = Tools.MapDesignation.Global Then
                                m.IsRootMap = True
                                m.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.Modified)
                                priam.SaveMapsAfterDBLoad = True
                                Exit Sub
                            End If
                        Next

                        For Each m In priam.Maps
                            If m.MapDesignation = Tools.MapDesignation.Global Then
                                m.IsRootMap = True
                                m.SetDataStatus(ControllerEmulation.SharedLib.DataStatus_e.Modified)
                                priam.SaveMapsAfterDBLoad = True
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ' Errors are reported under the name IMMSSQLDBAccess. Any map promoted before the
                ' failure keeps its new flag.
                eh.HandleException(ex, True)
            End Try
        End Sub

        Private Function DoNothing() As Object
            Try
            Catch ex As Exception
            End Try
        End Function


        ''' <summary>
        ''' Returns a one-row table with MaxTemp and MinTemp for the controller over the inclusive
        ''' stDate to endDate range. HourlyDetailData reports read hourly detail points, and every
        ''' other report type reads retrieval events.
        ''' </summary>
        Public Shared Function GetTempHighsAndLows(ByVal idb As IDbConnection, ByVal ctlr As CoreFramework.ACCController, ByVal stDate As Date, ByVal endDate As Date, ByVal repType As AccServerCore.AccCoreFramework.ETReportType) As DataTable
            Dim eh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
            Try
                Dim strTempTotal As Double = 1.0
                Dim strConvertedTempExpression As String
                Dim sql As String
                Dim dtRetVal As DataTable
                ' Any flow unit other than Gallons switches the query to the metric temperature
                ' expression.
                If ctlr.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons Then
                    strTempTotal = CoreFramework.ControllerBase.InchesToMillimeters(1)
                    ' (5 * Temp)/9 - 17.7777 equals (Temp - 32) * 5/9, a Fahrenheit-to-Celsius
                    ' conversion done inside SQL. For example, 212 gives 117.7778 - 17.7777, about
                    ' 100.
                    strConvertedTempExpression = "((5 * Temp)/9)-17.7777"
                    Dim strWindSpeedTotal As Double = CoreFramework.ControllerBase.MphToKph(1)
                Else
                    strConvertedTempExpression = "Temp"
                    Dim strWindSpeedTotal As Double = 1.0
                End If

                If repType = AccServerCore.AccCoreFramework.ETReportType.HourlyDetailData Then
                    ' SortableDateTimePattern is the fixed yyyy-MM-ddTHH:mm:ss form in every
                    ' culture, so SQL Server receives the same literal whatever the UI culture.
                    ' Rows with ET above 2.54, or whose readings all sum to zero, are excluded
                    ' from the max and min.
                    sql = "select max(" & strConvertedTempExpression & ") as MaxTemp, min(" & strConvertedTempExpression & _
                        ") as MinTemp from ETDetailDataPoints WHERE ControllerID = " & ctlr.ControllerID & _
                        " and ET <= 2.54 and (ET + Solar + Temp + Humidity + Rain + Wind) > 0 and datemarker >=" & _
                        " '" & Format(stDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                        "' and datemarker <= '" & Format(endDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "'"
                Else
                    ' Retrieval events apply the same ET ceiling and nonzero filter using
                    ' etAccumulation, RainAccumulation and both wind fields. They are keyed on
                    ' RetrievalTime instead of datemarker.
                    sql = "select max(" & strConvertedTempExpression & ") as MaxTemp, min(" & strConvertedTempExpression & _
                        ") as MinTemp from EtRetrievalEvent WHERE ControllerID = " & ctlr.ControllerID & _
                        " and etAccumulation <= 2.54 and (ETAccumulation + Solar + Temp + Humidity + RainAccumulation + WindHour + WindMinute) > 0 and RetrievalTime >=" & _
                        " '" & Format(stDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                        "' and RetrievalTime <= '" & Format(endDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "'"
                End If

                dtRetVal = GetDataTable(idb, sql)

                Return dtRetVal
            Catch ex As Exception
                ' No Return follows the handler, so callers receive Nothing when the query fails.
                eh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Returns DaysSampled, TotalET and TotalRain for the controller and inclusive date range.
        ''' ET and rain are multiplied by a unit factor inside the SQL.
        ''' </summary>
        Public Shared Function GetETandRainTotals(ByVal idb As IDbConnection, ByVal ctlr As CoreFramework.ACCController, ByVal stDate As Date, ByVal endDate As Date, ByVal repType As AccServerCore.AccCoreFramework.ETReportType) As DataTable
            Dim eh As New UnexpectedExceptionHandler("IMMSSQLDBAccess")
            Try
                Dim strTotalConversion As String

                ' The factor stays 1 for gallons. Otherwise it takes the value of
                ' InchesToMillimeters(1).
                Dim strTotal As Single = 1.0
                If ctlr.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons Then
                    strTotal = CSng(CoreFramework.ControllerBase.InchesToMillimeters(1))
                End If

                Dim culture As New System.Globalization.CultureInfo("en-US")
                ' Formatting with en-US and three decimals writes the factor with a period decimal
                ' separator whatever the UI culture. For example, 25.4 becomes 25.400, which SQL
                ' Server reads as a number.
                strTotalConversion = String.Format(culture, "{0:0.000}", strTotal)

                Dim sql As String
                Dim dtRetVal As DataTable
                If repType = AccServerCore.AccCoreFramework.ETReportType.HourlyDetailData Then
                    ' Hourly rows are counted and divided by 24, so 72 qualifying rows report
                    ' DaysSampled 3.0 and 36 rows report 1.5. The float cast keeps the division
                    ' from truncating. Unlike the temperature query, these queries keep rows whose
                    ' readings all sum to zero, so such rows still add to DaysSampled.
                    sql = "select cast(cast(count(et) as float)/24 as float) as DaysSampled, sum(et * " & strTotalConversion & _
                        ") as TotalET, sum(rain * " & strTotalConversion & ") as TotalRain from ETDetailDataPoints WHERE ControllerID = " & ctlr.ControllerID & _
                        " and ET <= 2.54 and datemarker >= '" & _
                        Format(stDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' and datemarker <= '" & _
                        Format(endDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "'"
                ElseIf repType = AccServerCore.AccCoreFramework.ETReportType.DailySummaryData Then
                    ' DailySummaryData reports read the same hourly table with the same
                    ' count-divided-by-24 day figure.
                    sql = "select cast(cast(count(et) as float)/24 as float) as DaysSampled, sum(et * " & strTotalConversion & _
                        ") as TotalET, sum(rain * " & strTotalConversion & ") as TotalRain from ETDetailDataPoints WHERE ControllerID = " & ctlr.ControllerID & _
                        " and ET <= 2.54 and datemarker >= '" & _
                        Format(stDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' and datemarker <= '" & _
                        Format(endDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "'"
                Else
                    ' Every other report type counts each retrieval event as one sampled day and
                    ' sums the accumulation columns.
                    sql = "select count(etaccumulation) as DaysSampled, sum(etaccumulation * " & strTotalConversion & _
                        ") as TotalET,sum(rainaccumulation * " & strTotalConversion & ") as TotalRain from EtRetrievalEvent WHERE ControllerID = " & _
                         ctlr.ControllerID & " and etAccumulation <= 2.54 and RetrievalTime >= '" & _
                         Format(stDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' and RetrievalTime <= '" & _
                         Format(endDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "'"
                End If

                dtRetVal = GetDataTable(idb, sql)
                Return dtRetVal
            Catch ex As Exception
                ' When the handler runs, the function returns Nothing.
                eh.HandleException(ex, True)
            End Try
        End Function


        ''' <summary>
        ''' The fieldName string must be one of the following constant or one of the field names from the ETDetailDataPoints Table: '*', 'ETSummary'
        ''' </summary>
        ''' <param name="fieldName">The fieldName string must be one of the following constant or one of the field names from the ETDetailDataPoints Table: '*', 'ETSummary'</param>
        ''' <returns>Returns a datatable of weather data (for detail level... a single day).</returns>
        Public Shared Function GetETDataPoints(ByVal idb As IDbConnection, ByVal ctrl As CoreFramework.ACCController, ByVal stDate As Date, ByVal endDate As Date, ByVal fieldName As String) As DataTable
            ' Errors are reported under this method's name, after which the function returns
            ' Nothing.
            Dim eh As New UnexpectedExceptionHandler("GetETDataPoints")
            Try
                Dim cmdString As String

                ' set up a conversion for temperature & Rain...set defaults to english...
                Dim convertedTemp As Single = 1.0
                Dim windSpeedTotal As Single = 1.0
                Dim convertedTempExpression As String

                ' For non-gallon systems, ET and rain are multiplied by the inches-to-millimetres
                ' factor, wind by the mph-to-km/h factor, and temperature is converted to Celsius.
                ' convertedTemp holds the factor applied to ET and rain.
                If ctrl.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons Then
                    convertedTemp = CSng(CoreFramework.ControllerBase.InchesToMillimeters(1))
                    ' The alias sits inside the expression so the converted column keeps the name
                    ' Temp in the "*" result.
                    convertedTempExpression = "(((5 * Temp)/9)-17.7777) as Temp"
                    windSpeedTotal = CSng(CoreFramework.ControllerBase.MphToKph(1))
                Else
                    convertedTempExpression = "Temp"
                End If


                Dim culture As New System.Globalization.CultureInfo("en-US")
                ' en-US formatting keeps a period decimal separator in both factors, as in
                ' GetETandRainTotals.
                Dim strTotal As String = String.Format(culture, "{0:0.000}", convertedTemp)
                Dim strWindSpeedTotal As String = String.Format(culture, "{0:0.000}", windSpeedTotal)

                ' should be in proper units (Std... = inches; Metric = millimeters)
                ' and the return value from the dr is in a string variable set to the proper field name
                Select Case fieldName
                    Case "*"
                        ' Returns every hourly column, with ET, Rain and Wind scaled, ordered by
                        ' date and then hour so rows come back in time order. Rows over the 2.54
                        ' ET ceiling or with all readings zero are left out.
                        cmdString = "Select HourMarker, datemarker as [DetailDate],(ET * " & strTotal & ") as ET,Solar," & _
                               convertedTempExpression & ",Humidity,(Rain * " & strTotal & ") as Rain,(Wind * " & _
                               strWindSpeedTotal & ") as Wind FROM ETDetailDataPoints WHERE ControllerID = " & ctrl.ControllerID & _
                            " and ET <= 2.54 and (et + solar + temp + humidity + rain + wind) > 0 and datemarker >= " & _
                           "'" & Format(stDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                           "' and datemarker <= '" & Format(endDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                           "' order by [DetailDate],[HourMarker] asc "
                    Case "ETSummary"
                        ' Returns one row per datemarker, summing the day's ET and rain first and
                        ' then scaling the sum. For example, hourly ET values 0.01, 0.02 and 0.03
                        ' with factor 25.400 give 0.06 * 25.4 = 1.524 for that day.
                        cmdString = "Select datemarker as [DetailDate], (sum(ET) * " & strTotal & _
                        ") as ET,(Sum(rain) * " & strTotal & _
                    ") as Rain FROM ETDetailDataPoints WHERE ControllerID = " & ctrl.ControllerID & _
                    " and ET <= 2.54 and (et + solar + temp + humidity + rain + wind) > 0 and datemarker >= " & _
                        "'" & Format(stDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                       "' and datemarker <= '" & Format(endDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                       "' group by datemarker order by [DetailDate] asc "
                    Case Else
                        ' fieldName is passed to CheckFieldExpression and then placed directly in
                        ' the select list. The selected column is returned as stored, with no unit
                        ' conversion.
                        CheckFieldExpression(fieldName)
                        cmdString = "Select HourMarker, datemarker as [DetailDate], " & fieldName & " FROM ETDetailDataPoints WHERE ControllerID = " & ctrl.ControllerID & _
                        " and ET <= 2.54 and (et + solar + temp + humidity + rain + wind) > 0 and datemarker >= " & "'" & _
                        Format(stDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                       "' and datemarker <= '" & Format(endDate, System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & _
                       "' order by [DetailDate],[HourMarker] asc "
                End Select
                Dim dtRetVal As DataTable

                dtRetVal = GetDataTable(idb, cmdString)

                Return dtRetVal
            Catch ex As Exception
                eh.HandleException(ex, True)
            End Try
        End Function

        ' I would hope everything in this function gets changed to objects so we don't have to parse.
        Public Shared Function GetNonWaterWindows(ByRef idb As IDbConnection, ByVal iSysDev As GenericCommManager.mdlDeclarations.ISystemDevice, ByVal deviceType As GenericCommManager.mdlDeclarations.DeviceType_e) As CoreFramework.NonWaterWindows
            ' Loads every NonWaterWindows row for one device ID and device type into a new
            ' collection.
            Dim eh As New UnexpectedExceptionHandler("GetNonWaterWindows")
            Dim rdr As SqlDataReader = Nothing
            Try
                Dim retVal As New CoreFramework.NonWaterWindows
                Dim deviceID As Integer = iSysDev.DeviceID
                Dim sql As String = "SELECT * FROM NonWaterWindows WHERE DeviceID = " & deviceID & " AND DeviceType = " & deviceType
                rdr = GetDataReader(idb, sql)
                Dim nww As CoreFramework.NonWaterWindow

                While rdr.Read
                    nww = New CoreFramework.NonWaterWindow

                    With nww
                        ' Each window is marked InUse and linked back to iSysDev through
                        ' DeviceRef.
                        .InUse = True
                        .DeviceRef = iSysDev
                        .NonWaterWindowID = GetReaderItem(rdr, "nonwwid", True, 0)
                        .Note = GetReaderItem(rdr, "Note", True, "")
                        .StartTime = GetReaderItem(rdr, "StartTime", True, Nothing)
                        .EndTime = GetReaderItem(rdr, "EndTime", True, Nothing)
                        .RepeatType = GetReaderItem(rdr, "Repeat", True, 0)
                    End With

                    ' Marked NewAndSaved because the object mirrors a row just read from the
                    ' table.
                    nww.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.NewAndSaved
                    retVal.Add(nww)
                End While

                ' Returning here still runs the Finally block, which closes the reader.
                Return retVal

            Catch ex As Exception
                eh.HandleException(ex, True)
                ' On failure the caller gets an empty collection rather than Nothing, so it can
                ' iterate the result without a null check.
                Return New CoreFramework.NonWaterWindows
            Finally
                Try
                    If Not rdr Is Nothing Then
                        ' The inner Try swallows errors from Close and Dispose, so they never
                        ' reach the outer handler.
                        Try
                            rdr.Close()
                            rdr.Dispose()
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception
                    eh.HandleException(ex, True)
                End Try
            End Try
        End Function

    End Class

End Namespace
