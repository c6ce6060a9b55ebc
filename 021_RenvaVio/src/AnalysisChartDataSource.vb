' Builds the per-day table behind a column chart of irrigation flow, run time or water cost, and
' binds that table to an UltraChart. CreateDataSet walks each day of the analysis range, up to 31
' days. For days before today it reads each included controller's historical events from the
' database and totals them through AccumulateTotalFlow. For today and later days it totals the
' emulator's start-time bands through CalculateWaterFlow. Each day becomes one row of the
' two-column table that CreateDataTable builds, and that table is kept for the DataSource property
' whenever data was found. Option Compare Text makes string comparisons in this file
' case-insensitive.
Option Compare Text
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Text
Imports RenvaVio.ctlAnalysisReports
Imports IMSCore
Imports IMSCore.IMMSEnums
Imports IMSCore.CoreFramework
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.Win.UltraWinTree
Imports ControllerEmulation

Public Class AnalysisChartDataSource
    ''' <summary>
    ''' Holds the table that CreateDataSet last bound when it found data, and Nothing after a run
    ''' with no data. DataSource returns this value.
    ''' </summary>
    Private mobjDS As Object

    ''' <summary>
    ''' The public methods and CalculateWaterFlow pass their caught exceptions to this handler.
    ''' GetProgramIndexString and AccumulateTotalFlow swallow their exceptions instead.
    ''' </summary>
    Private mErrorHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlAnalysis")
    Public ReadOnly Property DataSource()
        Get
            Try
                Return mobjDS
            Catch ex As Exception
                mErrorHandler.HandleException(ex, True)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Column 0 holds the Single value, named after the analysis type, and column 1 holds the date
    ''' as a string. CreateDataSet adds rows as two-element arrays by position and reads its labels
    ''' from Item(1), so this column order must be kept.
    ''' </summary>
    Public Function CreateDataTable(ByVal analType As AnalysisType_e) As DataTable
        Try
            Dim objRow As DataRow
            Dim dt As New DataTable("Analysis")
            Dim column As DataColumn
            Select Case analType
                Case AnalysisType_e.OVERALL_MIN
                    column = New DataColumn("TotalFlow", Type.GetType("System.Single"))
                Case AnalysisType_e.TIME
                    column = New DataColumn("TotalTime", Type.GetType("System.Single"))
                Case AnalysisType_e.WATER_COST
                    column = New DataColumn("TotalCost", Type.GetType("System.Single"))
            End Select
            dt.Columns.Add(column)
            column = New DataColumn("DateValue", Type.GetType("System.String"))
            dt.Columns.Add(column)
            Return dt
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns a one-row table with a value of 0 and today's short date. The function has no
    ''' declared return type, so the caller receives it as Object.
    ''' </summary>
    Public Function CreateEmptyDataSet(ByVal analMGR As AnalysisManager)
        Dim dt As DataTable = CreateDataTable(analMGR.AnalysisType)
        Try
            Dim strUnits As String
            If analMGR Is Nothing Then Exit Function
            Dim objRow As DataRow
            Dim aobjRowCollection As DataRowCollection
            Dim varArray(1) As Object
            If Not dt Is Nothing Then
                aobjRowCollection = dt.Rows
                ' The array elements must follow the column order from CreateDataTable: the value
                ' first, then the date string.
                varArray(0) = 0
                varArray(1) = Now.ToShortDateString()
                objRow = aobjRowCollection.Add(varArray)
            End If
            ' Marks the placeholder row as unchanged, as CreateDataSet does with its own table.
            dt.AcceptChanges()


            Return dt
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Volume of one simulated sub-event in the system flow unit. Duration is divided by 3600 for m
    ''' and for a non-ACC station's gallons per hour, and by 60 otherwise. Example, non-ACC m: 5400 s
    ''' at 2 gives 5400 / 3600 * 2 = 3. ACC programs apply a fixed factor for m and litres; other
    ''' controllers use the stored rate unchanged.
    ''' </summary>
    Private Function CalculateWaterFlow(ByVal subEvent As EMUSubEvent, ByVal flowUnit As FlowUnit_e) As Single
        Try
            Dim stm As IStationDevice
            Dim prg As ProgramBase
            stm = subEvent.ParentRuntTime.StationDevice
            prg = subEvent.ParentRuntTime.Program
            If subEvent.ParentRuntTime Is Nothing Then
                Return 0
            End If
            Dim strFlowText As String
            Dim strFlowUnit As String
            Dim fltConversionFactor As Single
            Dim fltValue As Single
            ' The program type, not the station, decides whether the ACC conversion factors apply.
            If TypeOf (prg) Is ACCProgram Then
                Select Case flowUnit
                    Case flowUnit.CubicMeters
                        fltConversionFactor = 0.2271247
                        strFlowUnit = I18n.GetString("CTLA_CUBICME_1214") 'M
                        fltValue = subEvent.Duration / 3600.0 * subEvent.ParentRuntTime.StationDevice.WaterFlow * fltConversionFactor
                        strFlowText = GenericCommManager.I18n.GetString("CTLA_MHR_1270")
                    Case flowUnit.GALLONS
                        strFlowUnit = I18n.GetString("EMUD_GALLONS_140") 'Gallons
                        If stm.WaterFlowSetting = WaterFlowSetting_e.GPH Then
                            ' Duration is multiplied by the rate and then divided by 60. Example:
                            ' 120 s at 30 gives 120 * 30 / 60 = 60.
                            fltConversionFactor = 1 / 60.0F
                            strFlowText = "gpm"
                            fltValue = subEvent.Duration * subEvent.ParentRuntTime.StationDevice.WaterFlow * fltConversionFactor
                        Else
                            fltConversionFactor = 1.0F
                            strFlowText = "gpm"
                            fltValue = subEvent.Duration / 60.0 * subEvent.ParentRuntTime.StationDevice.WaterFlow * fltConversionFactor
                        End If
                    Case flowUnit.LITERS
                        ' Example: 600 s at 4 gives 600 / 60 * 4 * 3.785 = 151.4.
                        fltConversionFactor = 3.785
                        strFlowUnit = I18n.GetString("EMUD_LITERS_141") 'Liters
                        fltValue = subEvent.Duration / 60.0 * subEvent.ParentRuntTime.StationDevice.WaterFlow * fltConversionFactor
                        strFlowText = GenericCommManager.I18n.GetString("CTLA_LMIN_1271")
                End Select
            Else
                Select Case flowUnit
                    Case flowUnit.CubicMeters
                        fltConversionFactor = 1.0F
                        strFlowUnit = I18n.GetString("CTLA_CUBICME_1214") 'M
                        fltValue = subEvent.Duration / 3600.0 * subEvent.ParentRuntTime.StationDevice.WaterFlow * fltConversionFactor
                        strFlowText = GenericCommManager.I18n.GetString("CTLA_MHR_1270")
                    Case flowUnit.GALLONS
                        strFlowUnit = I18n.GetString("EMUD_GALLONS_140") 'Gallons
                        If stm.WaterFlowSetting = WaterFlowSetting_e.GPH Then
                            ' Example: 7200 s at 15 gives 7200 / 3600 * 15 = 30.
                            fltConversionFactor = 1.0F
                            strFlowText = "gpm"
                            fltValue = subEvent.Duration / 3600.0 * subEvent.ParentRuntTime.StationDevice.WaterFlow * fltConversionFactor
                        Else
                            fltConversionFactor = 1.0F
                            strFlowText = "gpm"
                            fltValue = subEvent.Duration / 60.0 * subEvent.ParentRuntTime.StationDevice.WaterFlow * fltConversionFactor
                        End If
                    Case flowUnit.LITERS
                        fltConversionFactor = 1.0F
                        strFlowUnit = I18n.GetString("EMUD_LITERS_141") 'Liters
                        fltValue = subEvent.Duration / 60.0 * subEvent.ParentRuntTime.StationDevice.WaterFlow * fltConversionFactor
                        strFlowText = GenericCommManager.I18n.GetString("CTLA_LMIN_1271")
                End Select
            End If
            ' Only fltValue is returned. A flow unit outside the three cases leaves it at 0.
            Return fltValue
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Maps program index 1 to 6 to localized program names. Any other index, or an exception,
    ''' returns Nothing. AccumulateTotalFlow uses this only when no program name could be read.
    ''' </summary>
    Private Function GetProgramIndexString(ByVal i As Integer) As String
        Try
            Select Case i
                Case 1
                    Return I18n.GetString("SYNC_PROGRAM_698") 'Program A"
                Case 2
                    Return I18n.GetString("SYNC_PROGRAM_699") 'Program B"
                Case 3
                    Return I18n.GetString("SYNC_PROGRAM_700") 'Program C"
                Case 4
                    Return I18n.GetString("SYNC_PROGRAM_701") 'Program D"
                Case 5
                    Return I18n.GetString("SYNC_PROGRAM_702") 'Program E"
                Case 6
                    Return I18n.GetString("SYNC_PROGRAM_703") 'Program F"
            End Select
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Adds one historical event row's volume, rounded to one decimal, to TotalFlow and the row's
    ''' duration to TotalDuration. Both are ByRef, so CreateDataSet's daily totals build up across
    ''' rows and controllers. Any exception is swallowed, and a failure before the last two
    ''' statements means the row adds nothing to either total.
    ''' </summary>
    Private Sub AccumulateTotalFlow(ByVal objRow As DataRow, ByVal AnalMGR As AnalysisManager, ByRef TotalFlow As Single, ByRef TotalDuration As Integer)
        Try
            Dim sngConvFactor As Double
            Dim oCntrl As ControllerBase
            Dim dblFlow As Double
            Dim histData As New HistoricalIrrigationEvent
            Dim intDuration As Integer
            Dim dtStartTime As DateTime
            Dim strConvString As String
            Dim CntrlName As String
            Dim SiteName As String
            Dim StationName As String
            Dim stnHist As Object
            Dim WaterFlowPressureComp As String
            Dim S As SiteBase
            Dim dtEventDate As Date
            Dim fuFlowUnit As FlowUnit_e
            Dim objHist As ProgramBase
            Dim vPrg As ProgramBase
            Dim myStn As Station
            Dim strProgramName As String
            Dim strProgramSafeName As String
            ' Each listed column must exist in the row. A missing column or a failed conversion
            ' ends the method through the outer Catch.
            histData.HistID = objRow.Item("HistID")
            histData.ControllerID = objRow.Item("LocalID")
            histData.ProgramLocalID = objRow.Item("ProgramLocalID")
            histData.StationID = objRow.Item("StationID")
            histData.StartTime = objRow.Item("StartTime")
            histData.Duration = objRow.Item("Duration")
            histData.WaterFlow = objRow.Item("WaterFlow")
            histData.EventDate = objRow.Item("EventDate")
            histData.WaterFlowSettings = objRow.Item("WaterFlowSetting")
            histData.SSGID = objRow.Item("SSGID")
            SiteName = ""
            CntrlName = ""
            StationName = ""
            sngConvFactor = 1.0#
            strProgramName = ""
            strProgramSafeName = ""
            ' When the controller is found, its program and station lists resolve the live
            ' objects. Otherwise the names come from the row's own columns in the Else branch.
            oCntrl = AnalMGR.SystemObject.GetControllerByID(histData.ControllerID)
            If Not oCntrl Is Nothing Then
                S = oCntrl.Site
                ' The first program whose ProgramID matches is used. When none matches, objHist
                ' stays Nothing and the name fallbacks below take over.
                For Each vPrg In oCntrl.ProgramsList
                    If vPrg.ProgramID = histData.ProgramLocalID Then
                        objHist = vPrg
                        Exit For
                    End If
                Next
                For Each myStn In oCntrl.StationList
                    If myStn.StationID = histData.StationID Then
                        stnHist = myStn
                        Exit For
                    End If
                Next
                SiteName = S.FullName
                CntrlName = oCntrl.FullName
                ' The live station's name is preferred, then the row's StationName column. An
                ' error on either path leaves StationName empty.
                Try
                    If Not stnHist Is Nothing Then
                        StationName = stnHist.Name
                    Else
                        Try
                            StationName = objRow.Item("StationName")
                        Catch ex As Exception
                        End Try

                    End If
                Catch ex As Exception
                End Try
                dtEventDate = histData.EventDate
                strConvString = dtEventDate.ToShortDateString

                dtStartTime = histData.StartTime
                WaterFlowPressureComp = dtStartTime.ToShortTimeString
                ' Splits the seconds into hours and minutes. Example: 5400 gives "1:30". Only
                ' dblFlow reaches the totals.
                strConvString = Format(histData.Duration \ 3600, "0") & ":" & Format((histData.Duration Mod 3600) \ 60, "00")

                ' These reads are wrapped because objHist is Nothing when no program matched.
                Try
                    strProgramName = objHist.ProgramName
                Catch ex As Exception
                End Try

                Try
                    strProgramSafeName = objHist.SafeName
                Catch ex As Exception
                End Try

                ' Fallback order for an empty name: the index string when the program was found,
                ' otherwise the row's ProgramName column.
                If Len(strProgramName) = 0 Then
                    If Not objHist Is Nothing Then
                        strProgramName = GetProgramIndexString(objHist.ProgramIndex)
                    Else
                        Try
                            strProgramName = objRow.Item("ProgramName")
                        Catch ex As Exception
                        End Try

                    End If
                End If

                ' The flow unit comes from the controller's site's system, not from the analysis
                ' manager.
                fuFlowUnit = oCntrl.Site.System.WaterFlowUnit
                ' A volume is computed only when the station was found. Without it, dblFlow stays
                ' 0, but the row's duration is still added.
                If Not stnHist Is Nothing Then
                    If TypeOf stnHist.Controller Is ACCController Then
                        Select Case fuFlowUnit
                            Case FlowUnit_e.CubicMeters
                                sngConvFactor = 0.22712470704
                                WaterFlowPressureComp = GenericCommManager.I18n.GetString("CTLA_CUBICME_1214") 'M3
                                ' Volume = Duration / 3600 * rate * factor. Example: 1800 s at 10
                                ' gpm gives about 1.14 m3.
                                dblFlow = histData.Duration / 3600 * histData.WaterFlow * sngConvFactor
                                strConvString = GenericCommManager.I18n.GetString("CTLA_MHR_1270")
                            Case FlowUnit_e.GALLONS
                                WaterFlowPressureComp = GenericCommManager.I18n.GetString("EMUD_GALLONS_140") 'Gallons
                                ' Example: 120 s at 30 gives 120 * 30 * (1 / 60) = 60.
                                If stnHist.WaterFlowSetting = WaterFlowSetting_e.GPH Then
                                    sngConvFactor = 1 / 60
                                    strConvString = "gpm"
                                    dblFlow = histData.Duration * histData.WaterFlow * sngConvFactor
                                Else
                                    sngConvFactor = 1
                                    strConvString = "gpm"
                                    dblFlow = histData.Duration / 60 * histData.WaterFlow * sngConvFactor
                                End If
                            Case FlowUnit_e.LITERS
                                ' Example: 600 s at 4 gives 600 / 60 * 4 * 3.785 = 151.4.
                                sngConvFactor = 3.785
                                WaterFlowPressureComp = GenericCommManager.I18n.GetString("EMUD_LITERS_141") 'Liters
                                dblFlow = histData.Duration / 60 * histData.WaterFlow * sngConvFactor
                                strConvString = GenericCommManager.I18n.GetString("CTLA_LMIN_1271")
                        End Select
                    Else
                        Select Case fuFlowUnit
                            Case FlowUnit_e.CubicMeters
                                sngConvFactor = 1
                                WaterFlowPressureComp = GenericCommManager.I18n.GetString("CTLA_CUBICME_1214") 'M3
                                dblFlow = histData.Duration / 3600 * histData.WaterFlow * sngConvFactor
                                strConvString = GenericCommManager.I18n.GetString("CTLA_MHR_1270")
                            Case FlowUnit_e.GALLONS
                                WaterFlowPressureComp = GenericCommManager.I18n.GetString("EMUD_GALLONS_140") 'Gallons
                                ' Here Duration is multiplied by the rate with no divisor.
                                ' Example: 60 s at 2 gives 120.
                                If stnHist.WaterFlowSetting = WaterFlowSetting_e.GPH Then
                                    sngConvFactor = 1
                                    strConvString = "gpm"
                                    dblFlow = histData.Duration * histData.WaterFlow * sngConvFactor
                                Else
                                    sngConvFactor = 1
                                    strConvString = "gpm"
                                    dblFlow = histData.Duration / 60 * histData.WaterFlow * sngConvFactor
                                End If
                            Case FlowUnit_e.LITERS
                                sngConvFactor = 1
                                WaterFlowPressureComp = GenericCommManager.I18n.GetString("EMUD_LITERS_141") 'Liters
                                dblFlow = histData.Duration / 60 * histData.WaterFlow * sngConvFactor
                                strConvString = GenericCommManager.I18n.GetString("CTLA_LMIN_1271")
                        End Select
                    End If
                End If
            Else
                ' A NULL column becomes an empty string.
                SiteName = IIf(objRow.IsNull("SiteName"), "", objRow.Item("SiteName"))
                CntrlName = IIf(objRow.IsNull("ControllerName"), "", objRow.Item("ControllerName"))
                StationName = IIf(objRow.IsNull("StationName"), "", objRow.Item("StationName"))
                strProgramName = IIf(objRow.IsNull("ProgramName"), "", objRow.Item("ProgramName"))
                strProgramSafeName = IIf(objRow.IsNull("SafeName"), "", objRow.Item("SafeName"))
                ' In this branch sngConvFactor stays at 1.0. Example: 3600 s at 2 in m gives 2,
                ' and 300 s at 5 in any other unit gives 25.
                fuFlowUnit = AnalMGR.SystemObject.WaterFlowUnit

                Select Case fuFlowUnit
                    Case FlowUnit_e.GALLONS
                        strConvString = "gpm"
                    Case FlowUnit_e.LITERS
                        strConvString = GenericCommManager.I18n.GetString("CTLA_LMIN_1271")
                    Case FlowUnit_e.CubicMeters
                        strConvString = GenericCommManager.I18n.GetString("CTLA_MHR_1270")
                End Select
                If fuFlowUnit = FlowUnit_e.CubicMeters Then
                    dblFlow = histData.Duration / 3600 * histData.WaterFlow * sngConvFactor
                Else
                    dblFlow = histData.Duration / 60 * histData.WaterFlow * sngConvFactor
                End If
            End If

            ' Each row is rounded before it is summed, so the daily total is a sum of rounded
            ' values. Example: 1.14 adds 1.1.
            dblFlow = Math.Round(dblFlow, 1)
            TotalFlow += dblFlow
            ' The unrounded seconds are added. The name lookup finds the Duration column
            ' regardless of case.
            TotalDuration += objRow.Item("duration")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills _dt with one row per day and builds the labels, units text and chart title, then binds
    ''' the chart. It returns True when any historical row or emulator band was found. The caller
    ''' supplies lblReportType, which is cleared here.
    ''' </summary>
    Public Function CreateDataSet(ByVal analMGR As AnalysisManager, ByVal chartObj As UltraChart, ByRef labels() As String,
                                  ByRef _dt As DataTable, ByRef _strUnits As String, ByRef lblReportType As Windows.Forms.Label) As Boolean
        lblReportType.Text = ""
        _dt = CreateDataTable(analMGR.AnalysisType)
        Dim HasData As Boolean
        Dim intDuration As Integer
        Dim conSite As SqlConnection
        Dim lValue As Object
        Dim oCntrl As ControllerBase
        Dim dtDate As DateTime
        Dim dtStartDate As Date
        Dim dtStartTime As DateTime
        Dim fuFlowUnit As FlowUnit_e
        Dim numDays As Integer
        Dim i As Integer
        Dim objType As Object
        Dim TotalUnit As Single
        Dim strStartDate As String
        Dim dailyFlow As Single
        Dim totalDailyFlow As Single
        Dim dailyFlowDollar As Single
        Dim totalFlowDollar As Single
        Dim sngCostFactor As Single
        Dim dblCost As Double
        Dim intTotalSeconds As Integer
        Dim intTotalMinutes As Integer
        Dim labelNum As Integer
        Dim oProg As ProgramBase
        Dim dtStartDate2 As Date
        Dim runTimeDuration As Integer
        Dim dt As DataTable
        Dim objRow As DataRow
        Dim aobjRowCollection As DataRowCollection
        Dim varArray() As Object
        Dim obj As Object
        Try
            ' A missing manager returns False without touching the chart.
            If analMGR Is Nothing Then Exit Function
            ' The Using block disposes the connection. Only the historical queries use it.
            conSite = New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
            Using conSite
                ' The absolute difference in days sets the row count, clamped to between 1 and 31.
                ' Example: a start and end 10 days apart give rows for the start day and the 9
                ' days after it.
                numDays = Math.Abs(DateDiff(DateInterval.Day, analMGR.StartDate, analMGR.EndDate))
                If numDays > 31 Then numDays = 31
                If numDays <= 0 Then numDays = 1
                dtStartDate = analMGR.StartDate
                dtStartDate2 = dtStartDate.Date
                fuFlowUnit = analMGR.SystemObject.WaterFlowUnit


                ' The same offset r also selects the emulator's band collection, so offset 0 pairs
                ' with the start day.
                For r As Integer = 0 To numDays - 1
                    dtDate = dtStartDate2.AddDays(r)
                    dtStartDate = dtDate

                    ' These totals reset for each day and sum across every included controller.
                    runTimeDuration = 0
                    dailyFlow = 0
                    dailyFlowDollar = 0
                    For Each oCntrl In analMGR.InludedControllers

                        ' Days strictly before today use recorded history. Today and later days
                        ' use the emulator's schedule.
                        If dtDate < Now.Date Then
                            dt = oCntrl.GetHistoricalIrrigationEventsForDay(dtDate, oCntrl.ControllerID, conSite, False)
                            ' HasData is set only when a day actually returned rows.
                            If dt.Rows.Count > 0 Then
                                For Each objRow In dt.Rows
                                    AccumulateTotalFlow(objRow, analMGR, dailyFlow, runTimeDuration)
                                Next
                                HasData = True
                            End If
                        Else
                            Dim band As StartTimeProgramBand
                            ' Run time comes from each band's Duration, and flow from the band's
                            ' sub-events. A single band is enough to set HasData.
                            For Each band In oCntrl.Emulator.BandCollectionsByDay(r)
                                runTimeDuration += band.Duration
                                Dim subEvent As EMUSubEvent
                                For Each subEvent In band.SubEvents
                                    dailyFlow += CalculateWaterFlow(subEvent, fuFlowUnit)
                                Next
                                HasData = True
                            Next
                        End If

                    Next

                    Try
                        ' Cost is divided by CostFactor to give a price per unit. Example: Cost 2
                        ' and CostFactor 1000 turn a flow of 500 into 1.
                        dailyFlowDollar = dailyFlow * (analMGR.Cost / analMGR.CostFactor)
                    Catch ex As DivideByZeroException
                        ' On DivideByZeroException the factor is taken as 1. Any other exception
                        ' leaves dailyFlowDollar at 0.
                        dailyFlowDollar = dailyFlow * (analMGR.Cost / 1.0F)
                    Catch ex As Exception

                    End Try
                    ' The analysis type picks the day's value, the caption word used in the title,
                    ' and the units text.
                    Select Case analMGR.AnalysisType
                        Case AnalysisType_e.OVERALL_MIN
                            lValue = dailyFlow
                            strStartDate = I18n.GetString("FRMD_FLOW_332") 'Flow
                            Select Case fuFlowUnit
                                Case FlowUnit_e.CubicMeters
                                    _strUnits = I18n.GetString("CTLA_M_1272")  'm
                                Case FlowUnit_e.GALLONS
                                    _strUnits = I18n.GetString("EMUD_GALLONS_140") 'Gallons
                                Case FlowUnit_e.LITERS
                                    _strUnits = I18n.GetString("EMUD_LITERS_141") 'Liters
                            End Select
                        Case AnalysisType_e.TIME
                            Dim conversionFactor As Integer
                            If analMGR.TimeUnit = TimeUnit_e.HOUR Then
                                conversionFactor = 3600
                                _strUnits = I18n.GetString("CTLA_HOURS_1251") '"Hours"
                            Else
                                conversionFactor = 60
                                _strUnits = I18n.GetString("CTLA_MINUTES_1252") '"Minutes"
                            End If
                            ' runTimeDuration is in seconds. Example: 5400 s in hours gives 1.5.
                            lValue = runTimeDuration / conversionFactor
                            strStartDate = I18n.GetString("CTLL_TIME_262")
                        Case AnalysisType_e.WATER_COST
                            lValue = dailyFlowDollar
                            strStartDate = I18n.GetString("CTLA_WATERCO_1247") 'Cost
                            _strUnits = ""
                    End Select
                    ' The running total feeds the bottom title.
                    TotalUnit = TotalUnit + lValue
                    ReDim varArray(1)
                    If Not _dt Is Nothing Then
                        aobjRowCollection = _dt.Rows
                        varArray(0) = lValue
                        varArray(1) = dtStartDate.ToShortDateString
                        ' The value goes first and the date string second, matching the column
                        ' order from CreateDataTable.
                        objRow = aobjRowCollection.Add(varArray)
                    End If
                Next
                _dt.AcceptChanges()


                ' One label per row, taken from the date column and padded with trailing spaces.
                ReDim labels(_dt.Rows.Count - 1)
                labelNum = 0
                For Each objRow In _dt.Rows
                    labels(labelNum) = objRow.Item(1) & "            "
                    labelNum += 1
                Next
                ' Without data, both the chart and mobjDS are cleared and the empty-chart text is
                ' shown instead.
                If HasData Then
                    mobjDS = _dt
                    chartObj.ChartType = ChartType.ColumnChart

                    chartObj.Axis.X.Labels.SeriesLabels.Orientation = TextOrientation.Horizontal
                    chartObj.DataSource = _dt
                Else
                    mobjDS = Nothing
                    chartObj.EmptyChartText = I18n.GetString("FRMD_NOTOTAL_163")
                    chartObj.DataSource = Nothing

                End If

                ' Every column label is an empty string, one per row. The row labels carry the
                ' dates.
                Dim stypeArray(_dt.Rows.Count - 1) As String
                labelNum = 0
                For Each txt As String In stypeArray
                    stypeArray(labelNum) = ""
                    labelNum += 1
                Next
                chartObj.Data.SetColumnLabels(stypeArray)
                chartObj.Data.SetRowLabels(labels)
                ' The title combines the caption word, the total formatted with "N" and the units
                ' text.
                chartObj.TitleBottom.Text = String.Format(I18n.GetString("CTLA_TOTAL01_1274"), strStartDate, Format(TotalUnit, "N"), _strUnits)
                chartObj.DataBind()
            End Using
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
        ' Also reached after an exception, returning whatever HasData held at that point.
        Return HasData
    End Function

End Class
