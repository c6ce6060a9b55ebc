' Builds two views of an irrigation system for the overview calendar. BuildTree fills tvwOverview
' with the system, its sites and their controllers. DisplayReport fills the ten-column lvwReport
' from the per-day views, alarms, non-water windows and notes, then sorts it. Each row's
' ImageIndex records its event type (0 irrigation, 1 alarm, 2 non-water window, 3 note), and
' IrrigationSummaryReport reads that index and the ten columns back to copy the rows into the
' OVERVIEWREPORT table, so DisplayReport must run first. Option Compare Text makes the plain
' string comparisons in this file case-insensitive.
Option Compare Text
Option Explicit On
Imports IMSCore.IMMSEnums
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports DraraRen

Partial Public Class ctlOverviewCalendar
    Inherits UserControl

    ''' <summary>
    ''' Shared by every method here: each Catch passes its exception to this handler with True and
    ''' then returns normally, so callers never see the exception.
    ''' </summary>
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlOverviewCalendar")
    ''' <summary>
    ''' Created on first use in DisplayReport and reattached to lvwReport after each rebuild, so one
    ''' comparer instance persists across refreshes.
    ''' </summary>
    Private m_ReportSorter As ListViewItemComparer
    ''' <summary>
    ''' Column, order and date flag for the comparer. DisplayReport copies them onto m_ReportSorter
    ''' only when the list has rows.
    ''' </summary>
    Private m_ReportSortColumn As Short
    Private m_ReportSortOrder As SortOrder
    Private m_bReportSortOnDate As Boolean
    ''' <summary>
    ''' Maps a day's Date with no time part to its ctlSingleDayView. DisplayReport looks up each
    ''' calendar day by cd.Date, so keys that carry a time would never match.
    ''' </summary>
    Private m_htDayViewsByDate As New Hashtable
    Private bpu As CommanderTreenode
    Private bqd As frmOverviewReport

    ''' <summary>
    ''' Rebuilds the tree from scratch: one root node for m_IMMSSystem, one child per site in
    ''' SystemSites order, and controller children added by AddSiteControllerNodes.
    ''' </summary>
    Private Sub BuildTree()
        Dim site As SiteBase
        Dim siteNode As CommanderTreenode
        Dim rootNode As CommanderTreenode
        Try
            ' BeginUpdate suspends redraw while nodes are cleared and added. Both the early exit
            ' and the normal path call EndUpdate.
            tvwOverview.BeginUpdate()
            'Add root (system) node
            tvwOverview.Nodes.Clear()
            ' With no system loaded, the tree is left empty after the Clear above.
            If m_IMMSSystem Is Nothing Then
                tvwOverview.EndUpdate()
                Exit Sub
            End If
            rootNode = New CommanderTreenode(m_IMMSSystem)
            tvwOverview.Nodes.Add(rootNode)
            ' The node keeps a reference to the object it shows in IMMSItem, so code that handles
            ' the node can reach the system, site or controller behind it.
            rootNode.IMMSItem = m_IMMSSystem
            For Each site In m_IMMSSystem.SystemSites
                siteNode = New CommanderTreenode(site)
                rootNode.Nodes.Add(siteNode)
                siteNode.IMMSItem = site
                AddSiteControllerNodes(site, siteNode)
            Next
            tvwOverview.EndUpdate()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one node per controller of the site, in SiteControllers order, and passes each node on
    ''' to AddStationNodes to set its label.
    ''' </summary>
    Private Sub AddSiteControllerNodes(ByRef site As SiteBase, ByRef siteNode As CommanderTreenode)
        Dim cont As ControllerBase
        Dim controllerNode As CommanderTreenode
        Try
            For Each cont In site.SiteControllers
                ' Controllers whose type is None get no node. The GoTo jumps to the label at the
                ' end of the loop body and acts as a continue.
                If cont.ControllerType = ControllerType_e.None Then GoTo NextSCNode
                controllerNode = New CommanderTreenode(cont)
                siteNode.Nodes.Add(controllerNode)
                controllerNode.IMMSItem = cont
                AddStationNodes(cont, controllerNode)
NextSCNode:
            Next

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Only relabels the controller node with the controller's FullName, overriding the text the
    ''' node was given when it was constructed.
    ''' </summary>
    Private Sub AddStationNodes(ByRef cont As ControllerBase, ByRef controllerNode As CommanderTreenode)
        Try
            'no station nodes
            controllerNode.Text = cont.FullName
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#Region " DropMasterLibrary Functions "

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal: it's becomes
    ''' it''s. Len returns 0 for both an empty string and Nothing, so either input returns an empty
    ''' string.
    ''' </summary>
    Public Shared Function ReplaceSingleQuote(ByVal strValue As String) As String
        If Len(strValue) > 0 Then
            ReplaceSingleQuote = Replace(strValue, "'", "''")
        Else
            ReplaceSingleQuote = ""
        End If
    End Function

#End Region
    ''' <summary>
    ''' When SummaryReport is set, empties OVERVIEWREPORT, writes one row per lvwReport item in the
    ''' list's current order, and then shows m_frmReport modally. The function result is never
    ''' assigned, so callers receive False.
    ''' </summary>
    Public Function IrrigationSummaryReport(ByVal filename As String) As Boolean

        Dim itemCount As Int32

        ' Neither command is used; under Mono an OleDbCommand throws from its finalizer and ends
        ' the program, so none is made.
        Dim TotalCommand As OleDb.OleDbCommand
        TotalCommand = Nothing
        Dim selectionCommand As OleDb.OleDbCommand
        selectionCommand = Nothing
        ' Holds the ten column texts of the current row. Index k is bound to parameter @Pk, so the
        ' order here must match the column list in the INSERT statements.
        Dim strCommand(9) As Object
        Dim strIrrigated As String
        Dim strValues As String
        Try
            If SummaryReport Then
                'clear overviewreport in database at first
                Using newCon As New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                    If newCon.State <> ConnectionState.Open Then newCon.Open()
                    Using TransactionCommand As New SqlClient.SqlCommand()
                        TransactionCommand.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                        'write into sql
                        strIrrigated = "DELETE FROM [OVERVIEWREPORT] "
                        TransactionCommand.Connection = newCon
                        TransactionCommand.CommandText = strIrrigated
                        TransactionCommand.ExecuteNonQuery()
                    End Using
                End Using

                'insert into sql database
                Dim itemlist As New OverviewReportItems
                ' A second connection is used for the identity setting and all the inserts. SET
                ' IDENTITY_INSERT applies only to the session that issued it, so every insert must
                ' use this same cn.
                Dim cn As New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                Dim columnIndex As Integer

                Dim singleItem As OverviewReportItem
                Dim cmd As SqlClient.SqlCommand
                Dim item4 As ListViewItem
                Try
                    If cn.State <> ConnectionState.Open Then cn.Open()
                    ' Allows explicit values in the identity column ID, which each insert fills
                    ' from the row index.
                    strIrrigated = "SET IDENTITY_INSERT OVERVIEWREPORT ON "
                    Using TransactionCommand As New SqlClient.SqlCommand(strIrrigated)
                        TransactionCommand.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                        TransactionCommand.Connection = cn
                        TransactionCommand.CommandText = strIrrigated
                        TransactionCommand.ExecuteNonQuery()
                    End Using
                    ' Rows are read in the list's current display order after sorting, so the IDs
                    ' 0 to Count-1 follow what the user sees.
                    For itemCount = 0 To lvwReport.Items.Count - 1
                        item4 = lvwReport.Items(itemCount)
                        singleItem = New OverviewReportItem
                        ' SubItems(0) is the item's own text (Site). Every item needs at least ten
                        ' subitems, otherwise an exception ends the copy and any rows already
                        ' inserted stay in the table.
                        strCommand(0) = item4.SubItems(0).Text
                        strCommand(1) = item4.SubItems(1).Text
                        strCommand(2) = item4.SubItems(2).Text
                        strCommand(3) = item4.SubItems(3).Text
                        strCommand(4) = item4.SubItems(4).Text
                        strCommand(5) = item4.SubItems(5).Text
                        strCommand(6) = item4.SubItems(6).Text
                        strCommand(7) = item4.SubItems(7).Text
                        strCommand(8) = item4.SubItems(8).Text
                        strCommand(9) = item4.SubItems(9).Text
                        singleItem.SiteName = CType(strCommand(0), String)
                        singleItem.ControllerName = CType(strCommand(1), String)
                        singleItem.StationName = CType(strCommand(2), String)
                        singleItem.StartDate = CType(strCommand(3), String)
                        singleItem.StartTime = CType(strCommand(4), String)
                        singleItem.EndTime = CType(strCommand(5), String)
                        singleItem.RunTime = CType(strCommand(6), String)
                        singleItem.Description = CType(strCommand(7), String)
                        singleItem.Mode = CType(strCommand(8), String)
                        singleItem.EstimatedFlow = CType(strCommand(9), String)

                        strValues = "@P0,@P1,@P2,@P3,@P4,@P5,@P6,@P7,@P8,@P9"
                        ' The icon index chosen by DisplayReport or LoadAlarms picks the EventType
                        ' literal. Irrigation rows are stored as 'Water' in the table, while the
                        ' in-memory item is tagged "Irrigation".
                        Select Case item4.ImageIndex
                            Case 0  'Irrigation Event
                                strIrrigated = "INSERT INTO [OVERVIEWREPORT] (ID,EventType,SiteName,ControllerName,StationName,StartDate,StartTime,EndTime,RunTime,Description,Mode,EstimatedFlow) VALUES (@ID,'Water'," & strValues & ")"
                                singleItem.EventType = "Irrigation"
                            Case 1  'Alarm
                                strIrrigated = "INSERT INTO [OVERVIEWREPORT] (ID,EventType, SiteName,ControllerName,StationName,StartDate,StartTime,EndTime,RunTime,Description,Mode,EstimatedFlow) VALUES (@ID,'Alarm'," & strValues & ")"
                                singleItem.EventType = "Alarm"
                            Case 2  'non water window
                                strIrrigated = "INSERT INTO [OVERVIEWREPORT] (ID,EventType, SiteName,ControllerName,StationName,StartDate,StartTime,EndTime,RunTime,Description,Mode,EstimatedFlow) VALUES (@ID,'NonWW'," & strValues & ")"
                                singleItem.EventType = "NonWW"
                            Case 3  'note
                                strIrrigated = "INSERT INTO [OVERVIEWREPORT] (ID,EventType, SiteName,ControllerName,StationName,StartDate,StartTime,EndTime,RunTime,Description,Mode,EstimatedFlow) VALUES (@ID,'Note'," & strValues & ")"
                                singleItem.EventType = "Note"
                        End Select
                        ' itemlist collects an OverviewReportItem for each row alongside the table
                        ' insert.
                        itemlist.Add(singleItem)
                        cmd = New SqlClient.SqlCommand(strIrrigated)
                        Try
                            cmd.Connection = cn
                            cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                            ' @ID is the zero-based list position. Because of the DELETE above,
                            ' these IDs cannot collide with rows left from an earlier run.
                            cmd.Parameters.AddWithValue("@ID", itemCount)
                            For columnIndex = 0 To 9
                                ' Binds @P0 to @P9 to the column texts as strings, in the same
                                ' order as SiteName through EstimatedFlow in the column list.
                                cmd.Parameters.AddWithValue("@P" & columnIndex, strCommand(columnIndex))
                            Next columnIndex
                            cmd.ExecuteNonQuery()
                        Finally
                            ' Each row's command is disposed after it runs, whether or not the
                            ' insert succeeded.
                            If cmd IsNot Nothing Then CType(cmd, IDisposable).Dispose()
                        End Try
                    Next

                Finally
                    ' Disposing cn closes it and ends the session that holds the IDENTITY_INSERT
                    ' setting.
                    If cn IsNot Nothing Then CType(cn, IDisposable).Dispose()
                End Try
                ' The report form is given the system and opened only after every row has been
                ' written. ShowDialog blocks until the user closes it.
                m_frmReport.SystemObj = m_IMMSSystem
                m_frmReport.ShowDialog()
            End If
        Catch Exc As Exception
            ' Any failure in the deletes, the inserts or the dialog goes to the handler, and the
            ' dialog is not shown if the failure came first.
            _exceptionHandler.HandleException(Exc, True)

        End Try
    End Function

    ''' <summary>
    ''' Rebuilds lvwReport for the range calendarStartDate to calendarEndDate. The Filters flags
    ''' choose which event kinds are added: irrigation from the day views, then alarms, non-water
    ''' windows and notes. Rows are added in that order and sorted once at the end.
    ''' </summary>
    Public Sub DisplayReport()
        Dim dailyTotalWaterVolume As Double
        Dim strUnit As String
        Dim dblStationEMUWaterVolume As Double

        Try
            ' Called from a worker thread, it re-invokes itself on the UI thread and returns, so
            ' the body below only ever runs on the control's own thread.
            If Me.InvokeRequired Then
                Me.Invoke(New ShowProgDelegate(AddressOf Me.DisplayReport))
                Exit Sub
            End If

            lvwReport.BeginUpdate()

            ' When IsReport is false the rows are left as they are, but the sorter is still
            ' reapplied below.
            If IsReport Then
                ' Sorting is switched off while rows are added, so the list does not re-sort on
                ' every Add. The one sort happens after EndUpdate.
                lvwReport.Sorting = System.Windows.Forms.SortOrder.None
                lvwReport.ListViewItemSorter = Nothing
                lvwReport.Items.Clear()
                Dim cd As Date
                Dim iDay As Integer
                Dim idx As Integer
                Dim controllerCollection As Collections.ICollection
                controllerCollection = Me.AddControllersUpToCollection()
                Dim SingledayView As ctlSingleDayView
                Dim cont As ControllerBase

                ' iDay counts whole days from calendarStartDate to calendarEndDate, and the loop takes
                ' idx 1 to iDay, so calendarEndDate itself is excluded. For a range of day 1 to day 4,
                ' iDay is 3 and days 1, 2 and 3 are checked. If calendarEndDate is not after
                ' calendarStartDate, no day is checked.
                iDay = DateDiff(DateInterval.Day, calendarStartDate, calendarEndDate)

                ' One connection serves the per-day history queries and every AddAlarmRows call,
                ' and it is disposed when the report is built.
                Using sqlCon As New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                    'loop through days to check for irrigation events
                    If Filters.WaterFilter Then
                        For idx = 1 To iDay
                            cd = calendarStartDate.AddDays(idx - 1)
                            ' m_htDayViewsByDate is keyed by date without time. Days with no entry are skipped.
                            If m_htDayViewsByDate.ContainsKey(cd.Date) Then
                                ' DateValue(cd) gives the same date-only key as cd.Date above, so
                                ' the lookup finds the entry just tested.
                                SingledayView = CType(m_htDayViewsByDate.Item(DateValue(cd)), ctlSingleDayView)
                                ' With no irrigation for the day, the day view is marked as having
                                ' none and the controllers' history for that day is checked until one has some.
                                If SingledayView.IrrigationForDay Is Nothing OrElse SingledayView.IrrigationForDay.Count = 0 Then
                                    'Do historical data check here
                                    SingledayView.HasIrrigationEvents = False
                                    'See if any historical events can be shown
                                    If controllerCollection.Count > 0 Then
                                        Dim q As Int32
                                        For q = 0 To controllerCollection.Count - 1
                                            ' The cast requires AddControllersUpToCollection
                                            ' to return an ArrayList.
                                            cont = CType(controllerCollection, ArrayList).Item(q)
                                            Dim historydt As System.Data.DataTable
                                            ' Asks the controller for its stored irrigation events
                                            ' on this day, using the shared connection.
                                            historydt = cont.GetHistoricalIrrigationEventsForDay(cd.Date, cont.ControllerID, sqlCon, True)
                                            If historydt.Rows.Count > 0 Then
                                                'this controller has historical data. Don't need to set HasHistoricalEvents to false
                                                SingledayView.HasHistoricalEvents = True
                                                Exit For
                                            Else
                                                SingledayView.HasHistoricalEvents = False
                                            End If
                                        Next q
                                    End If
                                Else
                                    'sort the run times at this site by start time.
                                    Dim colRunTimes As New ControllerEmulation.EMUSubEvents
                                    Dim stp As ControllerEmulation.StartTimeProgramBand
                                    Dim rt As ControllerEmulation.EMUSubEvent
                                    For Each stp In SingledayView.IrrigationForDay
                                        If stp.SubEvents.Count > 0 Then
                                            For Each rt In stp.SubEvents
                                                colRunTimes.Add(rt)
                                            Next
                                        End If
                                    Next
                                    colRunTimes.Sort(Nothing)
                                    For Each rt In colRunTimes
                                        'ensure that the run date = the current date before adding to report.
                                        If IsDate(rt.ParentStartTimeBand.RunDate) Then
                                            If DateValue(rt.ParentStartTimeBand.RunDate) = DateValue(cd) Then
                                                Dim newrunitem As New ListViewItem
                                                Dim wtrProg As ProgramBase
                                                wtrProg = rt.ParentStartTime.ParentProgram
                                                Dim SiteString As String
                                                Dim ControllerString As String
                                                Dim StationString As String
                                                Dim ProgString As String
                                                Dim TimeString As String
                                                Dim TotStartTime As String
                                                Dim EndTime As String
                                                Dim RunTime As TimeSpan
                                                Dim i As Int32

                                                i = wtrProg.Controller.Site.System.SystemSites.IndexOf(wtrProg.Controller.Site)
                                                SiteString = wtrProg.Controller.Site.SiteName
                                                ControllerString = wtrProg.Controller.FullName

                                                i = rt.ParentRuntTime.StationDevice.LocalID
                                                If i < 10 Then
                                                    StationString = rt.ParentRuntTime.StationDevice.Name
                                                Else
                                                    StationString = rt.ParentRuntTime.StationDevice.Name
                                                End If

                                                ' Worked example: Duration 5400 seconds makes
                                                ' RunTime 1:30:00, so TimeString is "1:30". A start
                                                ' of 23:30:00 plus 3600 seconds gives an EndTime of
                                                ' 00:30:00, shown with no date.
                                                Dim startDateString As String = rt.StartDate.ToShortDateString
                                                TotStartTime = Format(rt.StartTimeEmulated, "Long time")
                                                RunTime = TimeSpan.FromSeconds(rt.Duration)
                                                TimeString = Format(RunTime.Hours, "0") & ":" & Format(RunTime.Minutes, "00")
                                                ' EndTime parses the formatted start time back into
                                                ' a Date before adding the duration, so it depends
                                                ' on CDate accepting the "Long time" text under the
                                                ' current culture.
                                                EndTime = Format(CDate(TotStartTime).Add(TimeSpan.FromSeconds(rt.Duration)), "Long time")
                                                ProgString = wtrProg.ProgramName
                                                ' Programs without a name are shown by their letter
                                                ' instead.
                                                If Len(ProgString) = 0 Then ProgString = wtrProg.ProgramLetter
                                                'get estimated flow
                                                Dim strFlowUnit As String
                                                Dim unitScalar As Double
                                                Dim tempflowUnit As ControllerEmulation.FlowUnit_e
                                                Dim dev As Object
                                                ' dev is typed Object, so dev.controller and
                                                ' dev.WaterFlowSetting are resolved at run time.
                                                ' When there is no station device the flow
                                                ' calculation is skipped.
                                                dev = rt.ParentRuntTime.StationDevice
                                                If Not dev Is Nothing Then
                                                    tempflowUnit = (CType(dev.controller, ControllerBase)).Site.System.WaterFlowUnit
                                                    If TypeOf dev.Controller Is ACCController Then
                                                        Select Case tempflowUnit
                                                            Case ControllerEmulation.FlowUnit_e.CubicMeters
                                                                unitScalar = 0.22712470704
                                                                strFlowUnit = I18n.GetString("CTLA_CUBICME_1214")
                                                                ' Duration is in seconds (see FromSeconds above), so
                                                                ' Duration / 3600 is hours times the station flow,
                                                                ' which the scalar turns from gpm into m3/h.
                                                                ' 1800 seconds at a flow of 10 gives 0.5 * 10 = 5
                                                                ' before the scalar. For ACC controllers the flow is
                                                                ' scaled by a factor that depends on the unit.
                                                                dblStationEMUWaterVolume = (rt.Duration / 3600.0) * rt.ParentRuntTime.StationDevice.WaterFlow * unitScalar
                                                                strUnit = I18n.GetString("CTLA_MHR_1270")
                                                            ' With GPH the flow is divided by 60 and multiplied
                                                            ' by seconds: 1800 seconds at a flow of 120 gives
                                                            ' 1800 * 120 / 60 = 3600. Otherwise minutes times
                                                            ' flow: 1800 seconds at 10 gives 30 * 10 = 300.
                                                            Case ControllerEmulation.FlowUnit_e.GALLONS
                                                                strFlowUnit = I18n.GetString("EMUD_GALLONS_140")
                                                                If dev.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPH Then
                                                                    unitScalar = 1 / 60
                                                                    strUnit = "gpm"
                                                                    dblStationEMUWaterVolume = rt.Duration * rt.ParentRuntTime.StationDevice.WaterFlow * unitScalar
                                                                Else
                                                                    unitScalar = 1.0
                                                                    strUnit = "gpm"
                                                                    dblStationEMUWaterVolume = (rt.Duration / 60.0) * rt.ParentRuntTime.StationDevice.WaterFlow * unitScalar
                                                                End If
                                                            ' Minutes times flow times the scalar: 600 seconds
                                                            ' at a flow of 2 gives 10 * 2 * 3.785 = 75.7.
                                                            Case ControllerEmulation.FlowUnit_e.liters
                                                                unitScalar = 3.785
                                                                strFlowUnit = I18n.GetString("EMUD_LITERS_141")
                                                                dblStationEMUWaterVolume = (rt.Duration / 60.0) * rt.ParentRuntTime.StationDevice.WaterFlow * unitScalar
                                                                strUnit = I18n.GetString("CTLA_LMIN_1271")
                                                        End Select

                                                    Else
                                                        ' Controllers that are not ACC use a scalar of 1, so
                                                        ' the volume is just time times flow, in hours for
                                                        ' cubic meters and in minutes for liters.
                                                        Select Case tempflowUnit
                                                            Case ControllerEmulation.FlowUnit_e.CubicMeters
                                                                unitScalar = 1.0
                                                                strFlowUnit = I18n.GetString("CTLA_CUBICME_1214")
                                                                dblStationEMUWaterVolume = (rt.Duration / 3600.0) * rt.ParentRuntTime.StationDevice.WaterFlow * unitScalar
                                                                strUnit = I18n.GetString("CTLA_MHR_1270")
                                                            Case ControllerEmulation.FlowUnit_e.GALLONS
                                                                strFlowUnit = I18n.GetString("EMUD_GALLONS_140")

                                                                ' Here GPH divides by 3600 instead: 7200 seconds at
                                                                ' a flow of 30 gives 2 * 30 = 60. The non-GPH branch
                                                                ' uses minutes, as in the ACC branch.
                                                                If dev.WaterFlowSetting = ControllerEmulation.WaterFlowSetting_e.GPH Then
                                                                    unitScalar = 1.0
                                                                    strUnit = "gpm"
                                                                    dblStationEMUWaterVolume = (rt.Duration / 3600.0) * rt.ParentRuntTime.StationDevice.WaterFlow * unitScalar
                                                                Else
                                                                    unitScalar = 1.0
                                                                    strUnit = "gpm"
                                                                    dblStationEMUWaterVolume = (rt.Duration / 60.0) * rt.ParentRuntTime.StationDevice.WaterFlow * unitScalar
                                                                End If
                                                            Case ControllerEmulation.FlowUnit_e.liters
                                                                unitScalar = 1.0
                                                                strFlowUnit = I18n.GetString("EMUD_LITERS_141")
                                                                dblStationEMUWaterVolume = (rt.Duration / 60.0) * rt.ParentRuntTime.StationDevice.WaterFlow * unitScalar
                                                                strUnit = "l/min"
                                                        End Select
                                                    End If

                                                End If
                                                ' Column order is fixed: Site, Controller, Station,
                                                ' Start Date, Start Time, End Time, Run time,
                                                ' program in the Description column, Mode and
                                                ' Estimated Flow. IrrigationSummaryReport reads the
                                                ' columns back by these positions.
                                                newrunitem = New ListViewItem(SiteString) 'Site
                                                ' The row keeps its sub-event in Tag, so code
                                                ' holding the row can get back to the run it came
                                                ' from.
                                                newrunitem.Tag = rt
                                                newrunitem.SubItems.Add(ControllerString) 'Controller
                                                newrunitem.SubItems.Add(StationString) 'Station
                                                newrunitem.SubItems.Add(startDateString) 'Start Date
                                                newrunitem.SubItems.Add(TotStartTime) 'Start Time
                                                newrunitem.SubItems.Add(EndTime) 'End Time
                                                newrunitem.SubItems.Add(TimeString) 'Total Run time
                                                newrunitem.SubItems.Add(ProgString) 'PG
                                                newrunitem.SubItems.Add("----")   'Mode
                                                ' The volume is rounded to one decimal and followed
                                                ' by the unit label, so this column holds text, not
                                                ' a number.
                                                newrunitem.SubItems.Add(CStr(System.Math.Round(dblStationEMUWaterVolume, 1)) & " " & strFlowUnit) 'Estimated Flow
                                                dailyTotalWaterVolume = dailyTotalWaterVolume + dblStationEMUWaterVolume
                                                lvwReport.Items.Add(newrunitem)
                                                ' Icon 0 marks the row as irrigation.
                                                ' IrrigationSummaryReport stores such rows with
                                                ' EventType 'Water'.
                                                newrunitem.ImageIndex = 0
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                    'loop through days to check for alarms
                    If Filters.AlarmFilter AndAlso Not controllerCollection Is Nothing AndAlso controllerCollection.Count > 0 Then
                        For Each obj As Object In controllerCollection
                            If TypeOf obj Is ControllerBase Then
                                cont = CType(obj, ControllerBase)
                                If TypeOf cont Is BController Then
                                    ' The whole range and the shared connection are passed, so the
                                    ' alarm rows for the period come from that call and not from
                                    ' the per-day loop above.
                                    AddAlarmRows(sqlCon, CType(cont, BController), calendarStartDate, calendarEndDate)
                                Else
                                    AddAlarmRows(sqlCon, CType(cont, ACCController), calendarStartDate, calendarEndDate)
                                End If
                            End If
                        Next
                    End If
                    'loop through days to check for non-water window
                    If Filters.NonWaterWindowFilter AndAlso Not controllerCollection Is Nothing AndAlso controllerCollection.Count > 0 Then
                        For Each obj As Object In controllerCollection
                            If TypeOf obj Is ControllerBase Then
                                cont = CType(obj, ControllerBase)
                                If TypeOf cont Is BController Then
                                    AddNonWaterWindowRows(CType(cont, BController))
                                Else
                                    AddNonWaterWindowRows(CType(cont, ACCController))
                                End If
                            End If
                        Next
                    End If
                    'loop through days to check for notes
                    If Filters.NotesFilter AndAlso controllerCollection.Count > 0 Then
                        If m_IMMSSystem.NotesList.Count > 0 Then
                            Dim curNote As Note
                            For Each curNote In m_IMMSSystem.NotesList
                                ' AndAlso binds tighter than OrElse, so a note is listed when it
                                ' falls inside the range, or when it is earlier than calendarStartDate and
                                ' recurs. A recurring note still shows its original date in the
                                ' Start date column, and notes after calendarEndDate are never listed.
                                If curNote.NoteDate >= calendarStartDate AndAlso curNote.NoteDate <= calendarEndDate OrElse
                                        curNote.NoteDate < calendarStartDate AndAlso curNote.Recurrence <> EnumNoteRecurrence.None Then
                                    Dim newnitem As New ListViewItem
                                    newnitem.Text = I18n.GetString("CTLO_SPECIAL_1563")  'Site column = "Special"
                                    newnitem.SubItems.Add("----")  'Controller column = "----"
                                    newnitem.SubItems.Add("----")  'Station column = "----"
                                    newnitem.SubItems.Add(Format(curNote.NoteDate, "Short date"))   'Start date column = Date of note
                                    newnitem.SubItems.Add("----")   'Start time column = "----"
                                    newnitem.SubItems.Add("----")  'End time column = "----"
                                    newnitem.SubItems.Add("----")   'Total runtime column = "----"
                                    newnitem.SubItems.Add(curNote.NoteMessage)  'Description column = note text
                                    newnitem.SubItems.Add("----")  'Mode column = "----"
                                    newnitem.SubItems.Add("----")  'Estimated flow column = "----"
                                    lvwReport.Items.Add(newnitem)
                                    ' Icon 3 marks the row as a note, stored as 'Note' by
                                    ' IrrigationSummaryReport.
                                    newnitem.ImageIndex = 3
                                End If
                            Next
                        End If
                    End If

                    ' Shades every other row, counting back from the last one. With 5 rows,
                    ' indices 4, 2 and 0 are shaded, and with 4 rows, indices 3 and 1. This
                    ' happens before the sort below, so the colors follow the insertion order.
                    If lvwReport.Items.Count > 0 Then
                        For idx = lvwReport.Items.Count - 1 To 0 Step -2
                            lvwReport.Items(idx).BackColor = Color.LightSlateGray
                        Next idx
                    End If
                End Using
            End If

            ' Ends the batch begun above. It runs whether or not IsReport was set.
            lvwReport.EndUpdate()

            ' The sorter is created on first use. It takes its settings from m_ReportSortColumn, m_ReportSortOrder and m_bReportSortOnDate only
            ' when there are rows, and is then reattached and applied.
            If m_ReportSorter Is Nothing Then m_ReportSorter = New ListViewItemComparer
            If lvwReport.Items.Count > 0 Then
                If Not m_ReportSorter Is Nothing Then
                    m_ReportSorter.ColumnNumber = m_ReportSortColumn
                    m_ReportSorter.SortOrder = m_ReportSortOrder
                    m_ReportSorter.ObjectIsDate = m_bReportSortOnDate
                End If
            End If
            lvwReport.ListViewItemSorter = m_ReportSorter
            lvwReport.Sort()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one alarm row for an ACC controller, in the same ten-column layout that DisplayReport
    ''' uses, and marks it with icon 1.
    ''' </summary>
    Private Sub LoadAlarms(ByVal controller As ACCController, ByVal alarm As AlarmACC)
        Dim strDesc As String
        Dim strMode As String
        Try
            Dim eventdate As DateTime = alarm.EventDate_ACC
            Dim i As Int32
            Dim newrunitem As New ListViewItem
            i = controller.Site.System.SystemSites.IndexOf(controller.Site)
            ' The site label uses a one-based position padded to two digits: index 0 gives "(01)
            ' Name" and index 11 gives "(12) Name". If the site is not in the system's list, the
            ' row is still added, but with no text and no subitems.
            If i >= 0 Then
                i = i + 1
                If i < 10 Then
                    newrunitem.Text = String.Concat("(", Format(i, "00"), ") ", controller.Site.SiteName) 'SiteName
                Else
                    newrunitem.Text = String.Concat("(", CStr(i), ") ", controller.Site.SiteName) 'SiteName
                End If
                i = controller.Site.SiteControllers.IndexOf(controller)
                newrunitem.SubItems.Add(controller.FullName) 'Controllername
                newrunitem.SubItems.Add("----") 'n/a
                eventdate = alarm.EventDate_ACC
                ' Date and time come from EventDate_ACC and are formatted with the current
                ' culture's short date and long time patterns.
                newrunitem.SubItems.Add(eventdate.ToShortDateString) 'date
                newrunitem.SubItems.Add(eventdate.ToLongTimeString) 'time
                newrunitem.SubItems.Add("----") 'n/a
                newrunitem.SubItems.Add("----") 'n/a
                strDesc = alarm.DescriptionText
                strMode = alarm.ModeText
                newrunitem.SubItems.Add(strDesc) 'Description 
                newrunitem.SubItems.Add(strMode) 'Mode 
                newrunitem.SubItems.Add("----") 'Estimated Flow
            End If
            lvwReport.Items.Add(newrunitem)
            ' Icon 1 marks the row as an alarm, so IrrigationSummaryReport stores it with
            ' EventType 'Alarm'.
            newrunitem.ImageIndex = 1
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
