' Loads irrigation station and SSG records for one controller from SQL Server tables into the
' controller's in-memory objects. GetStations opens its own connection from the application's
' current connection string and reads the controller's Stations rows in localid order. For each
' row it builds a Station, or a StationACC for an ACC controller, fills it through the typed
' column helpers and GetETStationParams, and appends it to ctrl.StationList. GetSSGs reads the
' SSGs rows through the caller's connection and writes each row onto the SSG already in
' ctrl.SSGList that has the same local id; it then fills ET parameters and loads members. The
' typed helpers share one pattern: look up the column by name, return a default for a null value,
' and on any exception report through a handler and return the type's default instead of throwing.
' Plant selection uses the same fallback for stations and SSGs: the system's full-ET plant when it
' exists, otherwise the first entry of PlantsObj.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Text
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Environment
Imports System.Collections.Generic
Imports GenericCommManager
Imports GenericCommManager.Communication
Imports IMSCore.CoreFramework
Imports SMGraphicDatabase
Imports L337Toolkit
Imports IMSCore.IMMSSQLDBAccess
Imports BellaNia
Imports ControllerEmulation

Namespace IMMSSQLDBAccess
Partial Public Class IMMSSQL2005DBAccess

#Region " Private Members and Variables"
    ''' <summary>
    ''' Shared handler for the private column helpers. The public loaders create their own handler,
    ''' named after the method, so reports show which entry point failed.
    ''' </summary>
    Private Shared _UnexpectedExHandler As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")

#End Region

#Region " Public Functions"

    ''' <summary>
    ''' Fills a station's plant and ET-calculation settings from the reader's current row, so dr
    ''' must already be positioned on a row, as GetStations does before calling it. Each null column
    ''' gets a fixed default, so even a row with every ET column null yields a complete station. If
    ''' an exception reaches the outer Catch, it is reported and the function returns the Boolean
    ''' default, False.
    ''' </summary>
    Public Shared Function GetETStationParams(ByVal dr As SqlDataReader, ByVal sta As Station) As Boolean
        Dim h As New UnexpectedExceptionHandler("GetETStationParams")
        Dim ret As Boolean

        Try
            ' Clearing the plant first lets the later Nothing check tell whether any lookup
            ' succeeded, rather than seeing a plant left over from an earlier load.
            sta.Plant = Nothing
            ' When the system has a full-ET plant, every fallback below prefers it. The first
            ' entry of PlantsObj is used only when this is Nothing.
            Dim plt As Plant = sta.Controller.Site.System.GetFULLETPlant

            If IsDBNull(dr("PlantID")) = False Then
                Dim id As Integer = CInt(dr("PlantID"))

                ' A stored PlantID of zero skips the search and goes straight to the fallback
                ' chain.
                If id = 0 Then
                    Try
                        If plt IsNot Nothing Then
                            sta.Plant = plt
                            sta.Plant.IsInUse = True
                        Else
                            ' Indexing the first plant throws if PlantsObj is empty. The inner Try
                            ' reports this and leaves Plant as Nothing, so the remaining ET
                            ' columns are still read.
                            sta.Plant = sta.Controller.Site.System.PlantsObj(0)
                            sta.Plant.IsInUse = True
                        End If
                    Catch ex As Exception
                        h.HandleException(ex, True)
                    End Try
                Else
                    ' Linear search on PlantID; the first match wins and is flagged IsInUse. For
                    ' example, id 7 with no plant whose PlantID is 7 leaves Plant as Nothing, and
                    ' the block below then applies the fallback.
                    For Each p As Plant In sta.Controller.Site.System.PlantsObj
                        If p.PlantID = id Then
                            sta.Plant = p
                            sta.Plant.IsInUse = True
                            Exit For
                        End If
                    Next
                End If

                ' This covers an unmatched id and also a zero id whose fallback failed; in the
                ' second case the fallback is attempted a second time.
                If (sta.Plant Is Nothing) Then
                    Try
                        If plt IsNot Nothing Then
                            sta.Plant = plt
                        Else
                            sta.Plant = sta.Controller.Site.System.PlantsObj(0)
                        End If
                        sta.Plant.IsInUse = True
                    Catch clserr As Exception
                        h.HandleException(clserr, True)
                    End Try
                End If
            Else
                ' A null PlantID takes the same fallback chain as a stored zero.
                Try
                    If plt IsNot Nothing Then
                        sta.Plant = plt
                        sta.Plant.IsInUse = True
                    Else
                        sta.Plant = sta.Controller.Site.System.PlantsObj(0)
                        sta.Plant.IsInUse = True
                    End If
                Catch clserr As Exception
                    h.HandleException(clserr, True)
                End Try
            End If

            ' Enum columns are cast straight from the stored number with no range check here. A
            ' value outside the enum is kept as that number.
            If IsDBNull(dr("Maturity")) = False Then
                sta.Maturity = CType(dr("Maturity"), ETCalc.ETCalc.eMaturity)
            Else
                sta.Maturity = ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT
            End If

            If IsDBNull(dr("SunExposure")) = False Then
                sta.Sun = CType(dr("SunExposure"), ETCalc.ETCalc.eSunExposure)
            Else
                sta.Sun = ETCalc.ETCalc.eSunExposure.SUN_FULL
            End If

            If IsDBNull(dr("SoilType")) = False Then
                sta.Soil = CType(dr("SoilType"), ETCalc.ETCalc.eSoilType)
            Else
                sta.Soil = ETCalc.ETCalc.eSoilType.SOIL_LOAM
            End If

            If IsDBNull(dr("SprinklerType")) = False Then
                sta.SprinklerType = CType(dr("SprinklerType"), ETCalc.ETCalc.eSprinklerType)
            Else
                sta.SprinklerType = ETCalc.ETCalc.eSprinklerType.Spray
            End If

            ' Defaults for null numeric columns: precipitation rate 1.6, ET adjustment 80 percent,
            ' efficiency 0.8, and zero for deficit, program, ET amount and slope.
            If IsDBNull(dr("PrecipRate")) = False Then
                sta.PrecipRate = Convert.ToDouble(dr("PrecipRate"))
            Else
                sta.PrecipRate = 1.6
            End If

            If IsDBNull(dr("Deficit")) = False Then
                sta.Deficit = Convert.ToDouble(dr("Deficit"))
            Else
                sta.Deficit = 0
            End If

            ' Station rows keep the program in a column named Program, while GetSSGETParams reads
            ' ProgramIndex for SSGs.
            If IsDBNull(dr("Program")) = False Then
                sta.ProgramIndex = CInt(dr("Program"))
            Else
                sta.ProgramIndex = 0
            End If

            If IsDBNull(dr("ETAdjustPct")) = False Then
                sta.PctETAdjustment = CInt(dr("ETAdjustPct"))
            Else
                sta.PctETAdjustment = 80
            End If

            If IsDBNull(dr("ETAmount")) = False Then
                sta.ETAmount = Convert.ToDouble(dr("ETAmount"))
            Else
                sta.ETAmount = 0
            End If

            If IsDBNull(dr("Efficiency")) = False Then
                sta.Efficiency = Convert.ToDouble(dr("Efficiency"))
            Else
                sta.Efficiency = 0.8
            End If

            If IsDBNull(dr("SlopePct")) = False Then
                sta.SlopePct = CInt(dr("SlopePct"))
            Else
                sta.SlopePct = 0
            End If
            ' Station rows use a column named CycleSoadMode, while GetSSGETParams reads
            ' CycleSoakMode from SSG rows.
            If IsDBNull(dr("CycleSoadMode")) = False Then
                sta.CycleSoadMode = CType(dr("CycleSoadMode"), ControllerEmulation.SharedLib.CycleSoakMode)
            Else
                sta.CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto
            End If
            Return True
        Catch ex As Exception
            h.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns whether the named column is DBNull in the current row. All the typed getters use it,
    ''' and the loaders call it directly to pick defaults. For an unknown column name, GetOrdinal
    ''' throws, the error is reported, and False is returned; the caller's own ordinal lookup then
    ''' fails as well and yields its default.
    ''' </summary>
    Private Shared Function IsDataNull(ByVal rdr As SqlDataReader, ByVal colName As String) As Boolean
        Try
            Dim ordinal As Integer = rdr.GetOrdinal(colName)
            If rdr.IsDBNull(ordinal) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns the column position. For an unknown name the error is reported and the Integer
    ''' default, 0, is returned.
    ''' </summary>
    Private Shared Function GetColumnOrdinal(ByVal rdr As SqlDataReader, ByVal colName As String) As Integer
        Try
            Dim ordinal As Integer = rdr.GetOrdinal(colName)
            Return ordinal
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Each typed getter resolves the ordinal first. When blnCheckNull is True, a null column
    ''' returns the default; otherwise the value is read directly, and the reader throws on a null.
    ''' Every exception, including an unknown name or a type mismatch, is reported through the
    ''' shared handler, and the getter returns False here rather than propagating the error.
    ''' </summary>
    Private Shared Function GetBoolData(ByVal rdr As SqlDataReader, ByVal colName As String, Optional ByVal blnCheckNull As Boolean = True, Optional ByVal blnDefaultData As Boolean = False) As Boolean
        Try
            Dim ordinal As Integer = rdr.GetOrdinal(colName)

            If blnCheckNull Then
                If IsDataNull(rdr, colName) = False Then
                    Return rdr.GetBoolean(ordinal)
                Else
                    Return blnDefaultData
                End If
            Else
                Return rdr.GetBoolean(ordinal)
            End If
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' GetInt32 does not convert between SQL integer sizes, so the column must be SQL int; a
    ''' mismatch is reported and gives 0. The null case returns intDefaultData, which the loaders
    ''' leave at 0.
    ''' </summary>
    Private Shared Function GetIntData(ByVal rdr As SqlDataReader, ByVal colName As String, Optional ByVal blnCheckNull As Boolean = True, Optional ByVal intDefaultData As Integer = 0) As Integer
        Try
            Dim ordinal As Integer = rdr.GetOrdinal(colName)
            If blnCheckNull Then
                If IsDataNull(rdr, colName) = False Then
                    ' The null check goes through IsDataNull, which looks up the ordinal by name a
                    ' second time.
                    Return rdr.GetInt32(ordinal)
                Else
                    Return intDefaultData
                End If
            Else
                Return rdr.GetInt32(ordinal)
            End If
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other getters, the Catch returns an explicit empty string, so name fields receive
    ''' "" on failure rather than Nothing.
    ''' </summary>
    Private Shared Function GetStringData(ByVal rdr As SqlDataReader, ByVal colName As String, Optional ByVal blnCheckNull As Boolean = True, Optional ByVal strDefaultData As String = "") As String
        Try
            Dim ordinal As Integer = rdr.GetOrdinal(colName)
            If blnCheckNull Then
                If IsDataNull(rdr, colName) = False Then
                    Return rdr.GetString(ordinal)
                Else
                    Return strDefaultData
                End If
            Else
                Return rdr.GetString(ordinal)
            End If
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' A null gives Decimal.Zero. Unlike the Boolean, Integer and String getters, there is no
    ''' caller-supplied default.
    ''' </summary>
    Private Shared Function GetDecimalData(ByVal rdr As SqlDataReader, ByVal colName As String, Optional ByVal blnCheckNull As Boolean = True) As Decimal
        Try
            Dim ordinal As Integer = rdr.GetOrdinal(colName)
            If blnCheckNull Then
                If IsDataNull(rdr, colName) = False Then
                    Return rdr.GetDecimal(ordinal)
                Else
                    Return Decimal.Zero
                End If
            Else
                Return rdr.GetDecimal(ordinal)
            End If
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' A null gives 0; GetByte requires a tinyint column.
    ''' </summary>
    Private Shared Function GetByteData(ByVal rdr As SqlDataReader, ByVal colName As String, Optional ByVal blnCheckNull As Boolean = True) As Byte
        Try
            Dim ordinal As Integer = rdr.GetOrdinal(colName)
            If blnCheckNull Then
                If IsDataNull(rdr, colName) = False Then
                    Return rdr.GetByte(ordinal)
                Else
                    Return CByte(0)
                End If
            Else
                Return rdr.GetByte(ordinal)
            End If
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Reads a SQL real column as Single, and a null gives 0.0. Both loaders use it for the flow
    ''' value.
    ''' </summary>
    Private Shared Function GetFloatData(ByVal rdr As SqlDataReader, ByVal colName As String, Optional ByVal blnCheckNull As Boolean = True) As Single
        Try
            Dim ordinal As Integer = rdr.GetOrdinal(colName)
            If blnCheckNull Then
                If IsDataNull(rdr, colName) = False Then
                    Return rdr.GetFloat(ordinal)
                Else
                    Return 0.0
                End If
            Else
                Return rdr.GetFloat(ordinal)
            End If
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' defaultDate is an Object, so callers can pass nothing, a Date, or text. On a null it is
    ''' returned only when IsDate accepts it; otherwise the result is the default Date value. An
    ''' exception caught here also yields the default Date.
    ''' </summary>
    Private Shared Function GetDateTimeData(ByVal rdr As SqlDataReader, ByVal colName As String, Optional ByVal blnCheckNull As Boolean = True, Optional ByVal defaultDate As Object = Nothing) As Date
        Dim ordinal As Integer
        Try
            ordinal = rdr.GetOrdinal(colName)
            If blnCheckNull Then
                If IsDataNull(rdr, colName) = False Then
                    Return rdr.GetDateTime(ordinal)
                Else
                    If defaultDate IsNot Nothing Then
                        If IsDate(defaultDate) Then
                            Return CDate(defaultDate)
                        Else
                            ' Returning Nothing from a Date function gives the Date type's default
                            ' value, not a null reference.
                            Return Nothing
                        End If
                    Else
                        Return Nothing
                    End If
                End If
            Else
                Return rdr.GetDateTime(ordinal)
            End If
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Reads a SQL float column as Double, and a null gives 0.0.
    ''' </summary>
    Private Shared Function GetDoubleData(ByVal rdr As SqlDataReader, ByVal colName As String, Optional ByVal blnCheckNull As Boolean = True) As Double
        Try
            Dim ordinal As Integer = rdr.GetOrdinal(colName)
            If blnCheckNull Then
                If IsDataNull(rdr, colName) = False Then
                    Return rdr.GetDouble(ordinal)
                Else
                    Return 0.0
                End If
            Else
                Return rdr.GetDouble(ordinal)
            End If
        Catch ex As Exception
            _UnexpectedExHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Appends one station per Stations row to ctrl.StationList on top of whatever the list already
    ''' holds. It returns True after the last row, and False after an exception has been reported.
    ''' The reader is closed in Finally whether or not the loop completes.
    ''' </summary>
    Public Shared Function GetStations(ByVal idb As IDbConnection, ByVal ctrl As ControllerBase) As Boolean
        Dim rdr As SqlDataReader
        Dim h As New UnexpectedExceptionHandler("GetStations")

        Try
            ' The controller id is concatenated into the SQL text. Sorting by localid decides
            ' which rows survive when the MaxStations cap below stops adding stations.
            Dim strSQL As String = "SELECT * FROM Stations WHERE ControllerID = " & ctrl.ControllerID & " order by localid asc"

            ' The connection comes from the application's current connection string, not from idb.
            ' Using closes it when the block ends, including when an exception is thrown.
            Using sqlConn As New SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                If sqlConn.State <> ConnectionState.Open Then
                    sqlConn.Open()
                End If
                rdr = GetDataReader(sqlConn, strSQL)

                While rdr.Read
                    Dim sta As Station
                    ' ACC controllers get a StationACC so the decoder and flow-alarm fields can be
                    ' filled; the TypeOf test further down depends on this choice.
                    If TypeOf ctrl Is ACCController Then
                        sta = New StationACC()
                    Else
                        sta = New Station()
                    End If

                    sta.StationID = GetIntData(rdr, "StationID")
                    ' CShort narrows the stored local id. A value above 32767 throws an overflow,
                    ' which ends the whole load through the outer Catch.
                    sta.LocalID = CShort(GetIntData(rdr, "LocalID"))

                    sta.Controller = ctrl

                    sta.Name = GetStringData(rdr, "StationName")
                    ' IIf evaluates both arguments, so GetStringData runs even for a null
                    ' SafeName; in that case it returns its own "" default, matching the chosen
                    ' branch.
                    sta.SafeName = CStr(IIf(IsDataNull(rdr, "SafeName"), "", GetStringData(rdr, "SafeName")))

                    ' The site's flow unit overrides the stored setting. A Liters site forces
                    ' every station to LPM. A Gallons site keeps GPM or GPH and turns anything
                    ' else into GPH. A CubicMeters site keeps the stored setting as read.
                    sta.WaterFlowSetting = GetIntData(rdr, "WaterFlowUnits")

                    'ACC MC Update
                    Select Case ctrl.Site.System.WaterFlowUnit
                        ' A site unit that matches no Case leaves the station's WaterFlowUnit
                        ' unchanged, while the stored WaterFlowSetting stays as read.
                        Case FlowUnit_e.Liters
                            sta.WaterFlowUnit = FlowUnit_e.Liters
                            If sta.WaterFlowSetting <> WaterFlowSetting_e.LPM Then
                                sta.WaterFlowSetting = WaterFlowSetting_e.LPM
                            End If
                        Case FlowUnit_e.Gallons
                            sta.WaterFlowUnit = FlowUnit_e.Gallons
                            If Not (sta.WaterFlowSetting = WaterFlowSetting_e.GPM Or sta.WaterFlowSetting = WaterFlowSetting_e.GPH) Then
                                sta.WaterFlowSetting = WaterFlowSetting_e.GPH
                            End If
                        Case FlowUnit_e.CubicMeters
                            sta.WaterFlowUnit = FlowUnit_e.CubicMeters
                    End Select

                    sta.MasterValve = GetBoolData(rdr, "MasterValve")
                    sta.CycleTime = GetIntData(rdr, "CycleTime")
                    sta.SoakTime = GetIntData(rdr, "SoakTime")

                    sta.ActiveFlag = GetBoolData(rdr, "ActiveFlag")
                    sta.ModifiedFlag = GetBoolData(rdr, "ModifiedFlag")

                    ' A null SendStationParameters defaults to True, unlike the other Boolean
                    ' columns, which default to False through GetBoolData.
                    If IsDataNull(rdr, "SendStationParameters") = False Then
                        sta.SendStationParameters = GetBoolData(rdr, "SendStationParameters")
                    Else
                        sta.SendStationParameters = True
                    End If

                    ' Names keep only their first 12 characters; for example, "North Lawn Zone 3"
                    ' becomes "North Lawn Z".
                    If Len(sta.Name) > 12 Then
                        sta.Name = Left(sta.Name, 12)
                    End If

                    If TypeOf sta Is StationACC Then
                        If IsDataNull(rdr, "DecPF") = False Then
                            ' blnCheckNull is False because IsDataNull has already been tested. A
                            ' null power factor defaults to 2.0.
                            CType(sta, StationACC).DecoderPowerFactor = GetIntData(rdr, "DecPF", False)
                        Else
                            CType(sta, StationACC).DecoderPowerFactor = 2.0
                        End If

                        If IsDataNull(rdr, "MV2") = False Then
                            CType(sta, StationACC).MasterValve2 = GetBoolData(rdr, "MV2", False)
                        Else
                            CType(sta, StationACC).MasterValve2 = False
                        End If

                        If IsDataNull(rdr, "Limit") = False Then
                            CType(sta, StationACC).FlowLimitPercentage = GetIntData(rdr, "Limit", False)
                        Else
                            ' A null limit percentage defaults to 115 for stations, whereas
                            ' GetSSGs uses 0 for the same column.
                            CType(sta, StationACC).FlowLimitPercentage = 115
                        End If

                        If IsDataNull(rdr, "Delay") = False Then
                            CType(sta, StationACC).FlowAlarmDelay = GetIntData(rdr, "Delay", False)
                        Else
                            CType(sta, StationACC).FlowAlarmDelay = 0
                        End If

                        'Here, we will add the flow designation enum which indicates
                        'whether or not the flow is learned or not.
                        If IsDataNull(rdr, "FlowDesignation") = False Then
                            ' Three stored values map to enum members: 16383 and 65519 become
                            ' FlowNotLearned, and 32767 becomes FlowNotMonitored. Any other
                            ' integer is assigned as read. Each comparison calls GetIntData again,
                            ' so the column can be read up to four times per row.
                            If GetIntData(rdr, "FlowDesignation", False) = 16383 Then
                                CType(sta, StationACC).FlowDesignation = IMMSEnums.ACCFlowDesignation_e.FlowNotLearned
                            ElseIf GetIntData(rdr, "FlowDesignation", False) = 32767 Then
                                CType(sta, StationACC).FlowDesignation = IMMSEnums.ACCFlowDesignation_e.FlowNotMonitored
                            ElseIf GetIntData(rdr, "FlowDesignation", False) = 65519 Then
                                CType(sta, StationACC).FlowDesignation = IMMSEnums.ACCFlowDesignation_e.FlowNotLearned
                            Else
                                CType(sta, StationACC).FlowDesignation = GetIntData(rdr, "FlowDesignation", False)
                            End If
                        Else
                            'If the flow designation was set back to null.
                            CType(sta, StationACC).FlowDesignation = IMMSEnums.ACCFlowDesignation_e.FlowNotLearned
                        End If
                    End If

                    ' GetFloatData gives 0.0 for a null flow.
                    sta.WaterFlow = GetFloatData(rdr, "WaterFlow")

                    ' This must run after sta.Controller is set, because the plant lookup goes
                    ' through sta.Controller.Site.System. Its Boolean result is not checked, so a
                    ' failure inside still lets the station be added with whatever ET fields were
                    ' filled.
                    GetETStationParams(rdr, sta)

                    ' Without Rules every row is added. With Rules, rows beyond MaxStations are
                    ' read and dropped; for example, starting from an empty list with MaxStations
                    ' 48 and 50 rows, the first 48 in localid order are kept.
                    If ctrl.Rules IsNot Nothing Then
                        If ctrl.StationList.Count < ctrl.Rules.MaxStations Then
                            ' mark the data status as DATA_CURRENT and add
                            ' the instance to the list
                            sta.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.DATA_CURRENT
                            ctrl.StationList.add(sta)
                        End If
                    Else
                        ' mark the data status as DATA_CURRENT and add
                        ' the instance to the list
                        sta.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.DATA_CURRENT
                        ctrl.StationList.add(sta)
                    End If
                End While
            End Using

            Return True
        Catch ex As Exception
            h.HandleException(ex, True)
            Return False
        Finally
            ' The close is wrapped on its own so a close error is swallowed and Dispose still
            ' runs. An error from Dispose is reported rather than thrown.
            Try
                If rdr IsNot Nothing Then
                    Try
                        rdr.Close()
                    Catch ex As Exception
                        ' absorbing any close errors
                    End Try

                    rdr.Dispose()
                End If
            Catch ex As Exception
                h.HandleException(ex, True)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Writes SSGs table rows onto SSGs already held in ctrl.SSGList, matching them by local id. It
    ''' never creates or adds an SSG. Unlike GetStations, it reads through the caller's idb
    ''' connection. It returns True after the last row, and False after an exception has been
    ''' reported.
    ''' </summary>
    Public Shared Function GetSSGs(ByVal idb As IDbConnection, ByVal ctrl As ACCController) As Boolean
        Dim i As Integer
        Dim h As New UnexpectedExceptionHandler("GetSSGs")
        Dim rdr As SqlDataReader

        Try
            Dim flowUnit As Integer
            Dim cycleTime As Integer
            Dim soakTime As Integer
            Dim name As String = String.Empty
            Dim safeName As String = String.Empty
            Dim mv As Boolean = False
            Dim mv2 As Boolean = False
            Dim flowAlarmLimit As Integer
            Dim flowAlarmDelay As Integer
            Dim decPowerFactor As Single
            Dim ssg As SSG

            Dim strSQL As String = "SELECT * FROM SSGs WHERE ControllerID = " & ctrl.ControllerID & " order by localid asc"

            rdr = GetDataReader(idb, strSQL)

            While rdr.Read
                'If the ssg preexists in the list, then we will not add
                'another ssg to the list.  This will ensure that the 
                'flow members are retained their association to the 
                'SSG.
                Dim lid As Integer = GetIntData(rdr, "localid")
                ' Each row's localid must resolve to an SSG already in SSGList. All fields below
                ' are written onto that existing instance.
                ssg = ctrl.SSGList.GetByLocalID(lid)

                If IsDataNull(rdr, "SSGName") = False Then
                    name = Trim(GetStringData(rdr, "SSGName"))
                Else
                    ' A null name takes a localized default text from I18N.
                    name = I18N.GetString("IMMS_SSG_1960")
                End If

                If IsDataNull(rdr, "SafeName") = False Then
                    safeName = Trim(GetStringData(rdr, "SafeName"))
                Else
                    safeName = "SafeName"
                End If

                ' Null numeric columns default to 0 for flow units, cycle time, soak time, alarm
                ' limit and delay. DecPF defaults to 2.0.
                If IsDataNull(rdr, "WaterFlowUnits") = False Then
                    flowUnit = GetIntData(rdr, "WaterFlowUnits")
                Else
                    flowUnit = 0
                End If

                If IsDataNull(rdr, "CycleTime") = False Then
                    cycleTime = GetIntData(rdr, "CycleTime")
                Else
                    cycleTime = 0
                End If

                If IsDataNull(rdr, "SoakTime") = False Then
                    soakTime = GetIntData(rdr, "SoakTime")
                Else
                    soakTime = 0
                End If

                If IsDataNull(rdr, "DecPF") = False Then
                    decPowerFactor = GetIntData(rdr, "DecPF")
                Else
                    decPowerFactor = 2.0
                End If

                If IsDataNull(rdr, "Limit") = False Then
                    flowAlarmLimit = GetIntData(rdr, "Limit")
                Else
                    flowAlarmLimit = 0
                End If

                If IsDataNull(rdr, "Delay") = False Then
                    flowAlarmDelay = GetIntData(rdr, "Delay")
                Else
                    flowAlarmDelay = 0
                End If

                If IsDataNull(rdr, "MasterValve") = False Then
                    mv = GetBoolData(rdr, "MasterValve")
                Else
                    mv = False
                End If

                If IsDataNull(rdr, "MV2") = False Then
                    mv2 = GetBoolData(rdr, "MV2")
                Else
                    mv2 = False
                End If

                ' A null SendSSGParameters defaults to True, as it does for stations.
                If IsDataNull(rdr, "SendSSGParameters") = False Then
                    ssg.SendSSGParameters = GetBoolData(rdr, "SendSSGParameters")
                Else
                    ssg.SendSSGParameters = True
                End If

                ssg.Name = name
                ssg.MasterValve = mv
                ssg.MasterValve2 = mv2

                ssg.SSGID = GetIntData(rdr, "ssgid")

                ssg.Controller = ctrl

                i = i + 1
                ' LocalID is set from the stored localid used for the lookup, so gaps such as
                ' stored ids 1, 2, 5 are kept as 1, 2, 5.
                ssg.LocalID = lid
                ' The stored flow unit is assigned as read; unlike stations, there is no override
                ' from the site's unit.
                ssg.WaterFlowUnit = flowUnit
                ssg.CycleTime = cycleTime
                ssg.SoakTime = soakTime
                ' SSG rows keep their flow in a column named flow, whereas station rows use
                ' WaterFlow.
                ssg.WaterFlow = GetFloatData(rdr, "flow")

                GetSSGETParams(rdr, ssg)
                ' mark the data status as DATA_CURRENT and add
                ' the instance to the list
                GetSSGMembers(idb, ssg, CType(ctrl, ACCController))
                ssg.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.DATA_CURRENT
            End While

            Return True
        Catch ex As Exception
            h.HandleException(ex, True)
            Return False
        Finally
            Try
                If rdr IsNot Nothing Then
                    Try
                        rdr.Close()
                    Catch ex As Exception
                        ' absorbing any close errors
                    End Try

                    rdr.Dispose()
                End If
            Catch ex As Exception
                h.HandleException(ex, True)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Fills an SSG's plant and ET settings with the same fallbacks and defaults as
    ''' GetETStationParams, except that the chosen plant is not flagged IsInUse. The chosen plant is
    ''' then copied to every station in the SSG. Errors are reported through a local handler rather
    ''' than thrown.
    ''' </summary>
    Public Shared Function GetSSGETParams(ByVal dr As DataRow, ByVal ssg As SSG) As Boolean
        Dim h As New UnexpectedExceptionHandler("GetETStationParams")
        Dim ret As Boolean

        Try
            ssg.Plant = Nothing
            Dim plt As Plant = ssg.Controller.Site.System.GetFULLETPlant

            ' One Try wraps the whole plant lookup. If indexing an empty PlantsObj fails, it is
            ' reported here, Plant stays Nothing, and the member update below is skipped.
            Try
                If dr.IsNull("PlantID") = False Then
                    Dim id As Integer = CInt(dr("PlantID"))

                    If id = 0 Then
                        If plt IsNot Nothing Then
                            ssg.Plant = plt
                        Else
                            ssg.Plant = ssg.Controller.Site.System.PlantsObj(0)
                        End If
                    Else
                        ' The first PlantID match wins. An unmatched id leaves Plant as Nothing
                        ' and uses the same fallback as stations.
                        For Each p As Plant In ssg.Controller.Site.System.PlantsObj
                            If p.PlantID = id Then
                                ssg.Plant = p
                                Exit For
                            End If
                        Next
                    End If

                    If (ssg.Plant Is Nothing) Then
                        If plt IsNot Nothing Then
                            ssg.Plant = plt
                        Else
                            ssg.Plant = ssg.Controller.Site.System.PlantsObj(0)
                        End If
                    End If
                Else
                    If plt IsNot Nothing Then
                        ssg.Plant = plt
                    Else
                        ssg.Plant = ssg.Controller.Site.System.PlantsObj(0)
                    End If
                End If
            Catch clserr As Exception
                h.HandleException(clserr, True)
            End Try

            'Here if parent ssg has a plant assigned to it then set all member stations to that plant
            If ssg.Plant IsNot Nothing Then
                ' Enumerating the SSG yields its member stations. Each one's plant is replaced
                ' with the SSG's plant, whatever it held before.
                For Each sta As Station In ssg
                    sta.Plant = ssg.Plant
                Next
            End If


            If dr.IsNull("Maturity") = False Then
                ssg.Maturity = CType(dr("Maturity"), ETCalc.ETCalc.eMaturity)
            Else
                ssg.Maturity = ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT
            End If

            If dr.IsNull("SunExposure") = False Then
                ssg.Sun = CType(dr("SunExposure"), ETCalc.ETCalc.eSunExposure)
            Else
                ssg.Sun = ETCalc.ETCalc.eSunExposure.SUN_FULL
            End If

            If dr.IsNull("SoilType") = False Then
                ssg.Soil = CType(dr("SoilType"), ETCalc.ETCalc.eSoilType)
            Else
                ssg.Soil = ETCalc.ETCalc.eSoilType.SOIL_LOAM
            End If

            If dr.IsNull("SprinklerType") = False Then
                ssg.SprinklerType = CType(dr("SprinklerType"), ETCalc.ETCalc.eSprinklerType)
            Else
                ssg.SprinklerType = ETCalc.ETCalc.eSprinklerType.Spray
            End If

            If dr.IsNull("PrecipRate") = False Then
                ssg.PrecipRate = CDbl(dr("PrecipRate"))
            Else
                ssg.PrecipRate = 1.6
            End If

            If dr.IsNull("Deficit") = False Then
                ssg.Deficit = CDbl(dr("Deficit"))
            Else
                ssg.Deficit = 0
            End If

            If dr.IsNull("ProgramIndex") = False Then
                ssg.ProgramIndex = CInt(dr("ProgramIndex"))
            Else
                ssg.ProgramIndex = 0
            End If

            If dr.IsNull("ETAdjustPct") = False Then
                ssg.PctETAdjustment = CInt(dr("ETAdjustPct"))
            Else
                ssg.PctETAdjustment = 80
            End If

            ' Unlike stations, no ETAmount or SlopePct is read for an SSG.
            If dr.IsNull("Efficiency") = False Then
                ssg.Efficiency = CDbl(dr("Efficiency"))
            Else
                ssg.Efficiency = 0.8
            End If

            If dr.IsNull("CycleSoakMode") = False Then
                ssg.CycleSoadMode = CType(dr("CycleSoakMode"), ControllerEmulation.SharedLib.CycleSoakMode)
            Else
                ssg.CycleSoadMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto
            End If

        Catch ex As Exception
            ' An exception on any ET column is reported, and the fields after the failing one keep
            ' their earlier values.
            h.HandleException(ex, True)
        End Try
    End Function

#End Region


End Class
End Namespace
