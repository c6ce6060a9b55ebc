' Builds and lays out the overview calendar. It fills lvwReport with one row per alarm or
' non-water window that falls inside a date range. It sizes the 6×7 grid of day views and the six
' week panels when the panels resize. It moves the displayed month back or forward and rebuilds
' the date-to-day-view map. It keeps the check boxes of the tree consistent between root, site and
' controller levels. The month handlers share m_dtSelectedDate, the tree handlers share
' m_bHandleAfterCheck, and most failures are passed to _exceptionHandler rather than thrown.
Option Compare Text

Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Runtime.InteropServices
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinGrid
Imports GenericCommManager
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports IMSCore.IMMSSQLDBAccess

Partial Public Class ctlOverviewCalendar
    Inherits System.Windows.Forms.UserControl

#Region " Class Variables "

    'Overview screen Calendar Control 
    Private m_bHandleAfterCheck As Boolean = True


#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Loads the alarms of an ACC controller for the startDate..endDate range and passes each
    ''' qualifying one to LoadAlarms. Nothing is loaded when the query returns Nothing or an empty
    ''' list, or when connection is Nothing.
    ''' </summary>
    Private Sub AddAlarmRows _
      (ByVal connection As Data.SqlClient.SqlConnection, ByVal controller As ACCController, Optional ByVal startDate As Date = Nothing, Optional ByVal endDate As Date = Nothing)


        Try

            ' The list comes from the database query, but each alarm's date is still checked
            ' against the range below before it is used.
            Dim alarms As List(Of Alarm) = IMMSSQL2005DBAccess.GetAlarmsByControllerAndDate(connection, controller, startDate, endDate)
            If Not alarms Is Nothing Then
                If alarms.Count > 0 AndAlso Not connection Is Nothing Then
                    If Not connection.State = ConnectionState.Open Then connection.Open()
                    For Each alarm As Alarm In alarms

                        ' Only AlarmACC instances go on to LoadAlarms; any other Alarm subtype in
                        ' the list is skipped.
                        If TypeOf (alarm) Is AlarmACC Then
                            Dim accAlarm As AlarmACC = CType(alarm, AlarmACC)
                            Dim eventDate As Date = accAlarm.EventDate_ACC
                            ' DateValue drops the time part, so both ends of the range are
                            ' inclusive by whole day: an alarm dated on endDate at 23:59 still
                            ' passes.
                            If DateValue(alarm.AlarmDate) >= startDate AndAlso DateValue(alarm.AlarmDate) <= endDate Then

                                LoadAlarms(controller, CType(alarm, AlarmACC))

                            End If

                        End If

                    Next '  alarm
                End If '  alarms.Count
            End If ' alarms
        Catch ex As Exception
            ' The second argument is passed as True on every handler call in this file.
            _exceptionHandler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Adds one lvwReport row for each non-water window of a standard controller that lies inside
    ''' the calendar range.
    ''' </summary>
    Private Sub AddNonWaterWindowRows(ByVal controller As BController)

        Try
            Dim window As NonWaterWindow
            Dim controllerIndex As Integer
            Dim siteIndex As Integer
            For Each window In controller.ControllerNonWaterWindows
                ' A window is listed only if it lies wholly inside calendarStartDate..calendarEndDate, with both ends
                ' inclusive and compared by date only.
                If window.StartTime.Date >= calendarStartDate Then
                    If window.EndTime.Date <= calendarEndDate Then
                        Dim item As ListViewItem = New ListViewItem
                        'Site
                        siteIndex = controller.Site.System.SystemSites.IndexOf(controller.Site)
                        ' The site label uses the site's 1-based position in its system, padded to
                        ' two digits below 10: index 2 gives "(03) name", and index 11 gives "(12)
                        ' name".
                        If siteIndex >= 0 Then
                            siteIndex += 1
                            If siteIndex < 10 Then
                                item.Text = "(" + Format(siteIndex, "00") + ") " + controller.Site.SiteName
                            Else
                                item.Text = "(" + CStr(siteIndex) + ") " + controller.Site.SiteName
                            End If
                            controllerIndex = controller.Site.SiteControllers.IndexOf(controller)

                            'Controller
                            item.SubItems.Add(CType(controller, BController).FullName)
                            ' Every row shares one column layout: site, controller, date, start,
                            ' end, a type-specific column and unused "----" cells. Window rows
                            ' fill ten sub-items and alarm rows fill nine.
                            item.SubItems.Add("----")
                            item.SubItems.Add(Format(window.StartTime, "Short date"))
                            item.SubItems.Add(Format(window.StartTime, "Long time"))
                            item.SubItems.Add(Format(window.EndTime, "Long time"))
                            item.SubItems.Add("----")
                            Dim repeatName As String
                            ' Enum.GetName returns Nothing when RepeatType has no named member in
                            ' RepeatType_rt.
                            repeatName = [Enum].GetName(GetType(NonWaterWindow.RepeatType_rt), window.RepeatType)
                            item.SubItems.Add(repeatName)
                            item.SubItems.Add("----")
                            item.SubItems.Add("----")
                            item.SubItems.Add("----")


                        End If

                        ' ImageIndex 2 marks window rows in the list, and alarm rows added by
                        ' AddAlarmRow use 1.
                        lvwReport.Items.Add(item)
                        item.ImageIndex = 2                    'Then it has to be a nonwaterwindow (functioncolor)

                    End If
                End If


            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' ACC version: an ACC controller has no window list of its own, so at most one window is taken
    ''' from each of its programs, and only when that window is marked InUse.
    ''' </summary>
    Private Sub AddNonWaterWindowRows(ByVal controller As ACCController)


        Try
            Dim window As NonWaterWindowACC
            Dim controllerIndex As Integer
            Dim siteIndex As Integer
            Dim program As ACCProgram
            For Each program In controller.ProgramsList
                If Not program.NonWaterWindowACC Is Nothing Then
                    window = program.NonWaterWindowACC
                    If window.InUse = True Then
                        ' Unlike the standard version, ReferenceDate is compared with its time
                        ' part intact, not through .Date.
                        If window.ReferenceDate >= calendarStartDate AndAlso window.ReferenceDate <= calendarEndDate Then
                            Dim item As ListViewItem = New ListViewItem
                            'Site
                            siteIndex = controller.Site.System.SystemSites.IndexOf(controller.Site)
                            If siteIndex >= 0 Then
                                siteIndex += 1
                                If siteIndex < 10 Then
                                    item.Text = "(" + Format(siteIndex, "00") + ") " + controller.Site.SiteName
                                Else
                                    item.Text = "(" + CStr(siteIndex) + ") " + controller.Site.SiteName
                                End If
                                controllerIndex = controller.Site.SiteControllers.IndexOf(controller)

                                'Controller
                                item.SubItems.Add(controller.FullName)
                                item.SubItems.Add("----")
                                ' The date column comes from ReferenceDate, while the two time
                                ' columns come from the window's StartTime and EndTime.
                                item.SubItems.Add(Format(window.ReferenceDate, "Short Date"))
                                item.SubItems.Add(Format(window.StartTime, "Long time"))
                                item.SubItems.Add(Format(window.EndTime, "Long time"))
                                item.SubItems.Add("----")
                                Dim repeatName As String
                                repeatName = [Enum].GetName(GetType(NonWaterWindow.RepeatType_rt), window.RepeatType)
                                item.SubItems.Add(repeatName)
                                item.SubItems.Add("----")
                                item.SubItems.Add("----")
                                item.SubItems.Add("----")
                            End If

                            lvwReport.Items.Add(item)
                            item.ImageIndex = 2

                            'Then it has to be a nonwaterwindow (functioncolor)
                        End If
                    End If
                End If

            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a single alarm row for a standard controller. The end column is computed from start
    ''' plus duration, and the sensor column is looked up from the alarm type.
    ''' </summary>
    Private Sub AddAlarmRow(ByVal controller As BController, ByVal alarm As Alarm)


        Try
            Dim sensorName As String
            Dim controllerIndex As Integer
            Dim siteIndex As Integer
            Dim endTime As Date

            Dim item As ListViewItem = New ListViewItem
            'Alarm
            'Site
            siteIndex = controller.Site.System.SystemSites.IndexOf(controller.Site)
            If siteIndex >= 0 Then
                siteIndex += 1
                If siteIndex < 10 Then
                    item.Text = "(" + Format(siteIndex, "00") + ") " + controller.Site.SiteName
                Else
                    item.Text = "(" + CStr(siteIndex) + ") " + controller.Site.SiteName
                End If
                controllerIndex = controller.Site.SiteControllers.IndexOf(controller)

                'Controller
                item.SubItems.Add(controller.FullName)
                item.SubItems.Add("----")
                item.SubItems.Add(Format(alarm.AlarmDate, "Short date"))
                item.SubItems.Add(Format(alarm.StartTime, "Long time"))
                ' Duration is read as TimeSpan text, so a 10:00:00 start with Duration "01:30:00"
                ' gives 11:30:00. The formatted string is converted back to a Date and then to
                ' text again for the column.
                endTime = Format(CDate(alarm.StartTime).Add(TimeSpan.Parse(CType(alarm.Duration, String))), "Long time")
                item.SubItems.Add(CStr(endTime))
                item.SubItems.Add("----")
                ' The alarm type selects a fixed sensor slot: high-temperature alarms use
                ' Sensors(0), low-temperature alarms use Sensors(1), and low-DO alarms use
                ' Sensors(2). The raised and cleared forms share the same slot.
                Select Case alarm.AlarmType
                    Case EnumAlarmType.HighTemperatureAdvisory, EnumAlarmType.HighTemperatureAdvisoryCleared
                        sensorName = controller.Sensors.Item(0).SensorType.ToString
                    Case EnumAlarmType.LowTemperatureAdvisory, EnumAlarmType.LowTemperatureAdvisoryCleared
                        sensorName = controller.Sensors.Item(1).SensorType.ToString
                    Case EnumAlarmType.LowDOAdvisory, EnumAlarmType.LowDOAdvisoryCleared
                        sensorName = controller.Sensors.Item(2).SensorType.ToString

                End Select
                item.SubItems.Add(sensorName)
                item.SubItems.Add("----")
                item.SubItems.Add("----")

            End If

            lvwReport.Items.Add(item)
            ' ImageIndex 1 marks alarm rows.
            item.ImageIndex = 1

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Standard-controller version: every alarm inside the whole-day range goes to AddAlarmRow,
    ''' with no subtype filter. Here the dates are required rather than optional.
    ''' </summary>
    Private Sub AddAlarmRows _
      (ByVal connection As Data.SqlClient.SqlConnection, ByVal controller As BController, ByVal startDate As Date, ByVal endDate As Date)


        Try

            Dim alarms As List(Of Alarm) = IMMSSQL2005DBAccess.GetAlarmsByControllerAndDate(connection, controller, startDate, endDate)
            If Not alarms Is Nothing Then
                If alarms.Count > 0 AndAlso Not connection Is Nothing Then
                    If Not connection.State = ConnectionState.Open Then connection.Open()
                    For Each alarm As Alarm In alarms

                        If DateValue(alarm.AlarmDate) >= startDate AndAlso DateValue(alarm.AlarmDate) <= endDate Then

                            AddAlarmRow(controller, alarm)

                        End If

                    Next '  alarm
                End If '  alarms.Count
            End If ' alarms
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Maps an EnumTimeDown value to its localized text. Any other value, or an exception, ends the
    ''' function without a Return, so it yields Nothing.
    ''' </summary>
    Private Function GetTimeDownText(ByVal timeDown As Integer) As String
        Try
            Select Case timeDown
                Case EnumTimeDown.DAY
                    Return I18n.GetString("SYNC_PROGRAM_698")
                Case EnumTimeDown.WEEK
                    Return I18n.GetString("SYNC_PROGRAM_699")
                Case EnumTimeDown.TWO_WEEKS
                    Return I18n.GetString("SYNC_PROGRAM_700")
                Case EnumTimeDown.MONTH
                    Return I18n.GetString("SYNC_PROGRAM_701")
                Case EnumTimeDown.SIX_MONTHS
                    Return I18n.GetString("SYNC_PROGRAM_702")
                Case EnumTimeDown.WEEK_DAYS
                    Return I18n.GetString("SYNC_PROGRAM_703")
            End Select

        Catch ex As Exception

        End Try
    End Function

    Private Sub pnlWeek1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWeek1.Resize
        ' The "/" operator produces a Double, which is rounded into the Integer, so a width of 703
        ' gives 100 per day. All 42 day views (six weeks of seven) take the width of pnlWeek1.
        Dim dayWidth As Integer = pnlWeek1.Width / 7
        day1.Width = dayWidth
        day2.Width = dayWidth
        day3.Width = dayWidth
        day4.Width = dayWidth
        day5.Width = dayWidth
        day6.Width = dayWidth
        day7.Width = dayWidth
        day8.Width = dayWidth
        day9.Width = dayWidth
        day10.Width = dayWidth
        day11.Width = dayWidth
        day12.Width = dayWidth
        day13.Width = dayWidth
        day14.Width = dayWidth
        day15.Width = dayWidth
        day16.Width = dayWidth
        day17.Width = dayWidth
        day18.Width = dayWidth
        day19.Width = dayWidth
        day20.Width = dayWidth
        day21.Width = dayWidth
        day22.Width = dayWidth
        day23.Width = dayWidth
        day24.Width = dayWidth
        day25.Width = dayWidth
        day26.Width = dayWidth
        day27.Width = dayWidth
        day28.Width = dayWidth
        day29.Width = dayWidth
        day30.Width = dayWidth
        day31.Width = dayWidth
        day32.Width = dayWidth
        day33.Width = dayWidth
        day34.Width = dayWidth
        day35.Width = dayWidth
        day36.Width = dayWidth
        day37.Width = dayWidth
        day38.Width = dayWidth
        day39.Width = dayWidth
        day40.Width = dayWidth
        day41.Width = dayWidth
        day42.Width = dayWidth

    End Sub

    Private Sub pnlWeCanAlwaysUseAMainPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWeCanAlwaysUseAMainPanel.Resize

        ' Each of the six week rows gets one sixth of pnlCalendar's height, so 600 gives 100 each.
        ' The handler is attached to the main panel's Resize, not to pnlCalendar's.
        pnlWeek1.Height = pnlCalendar.Height / 6
        pnlWeek2.Height = pnlCalendar.Height / 6
        pnlWeek3.Height = pnlCalendar.Height / 6
        pnlWeek4.Height = pnlCalendar.Height / 6
        pnlWeek5.Height = pnlCalendar.Height / 6
        pnlweek6.Height = pnlCalendar.Height / 6

    End Sub

    ''' <summary>
    ''' Steps back one month. The only difference from btnForward_Click, apart from the direction,
    ''' is that the third UpdateDate argument is False here and True there.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click

        Try
            ' The month must move before the next call and the redraw, so both see the new m_dtSelectedDate.
            DateChange(-1)
            UpdateDate(m_dtSelectedDate, True, False)
            GenerateAndDisplay()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub btnForward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnForward.Click

        Try

            ' The month must move before the next call and the redraw, so both see the new m_dtSelectedDate.
            DateChange(1)
            UpdateDate(m_dtSelectedDate, True, True)
            GenerateAndDisplay()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Shifts m_dtSelectedDate by amount months, updates the month label, and points the day views
    ''' at the grid's first visible day. It then rebuilds m_htDayViewsByDate from the views' display
    ''' dates.
    ''' </summary>
    Public Sub DateChange(ByVal amount As Integer)


        Try

            ' AddMonths clamps the day to the target month's length: 31 January plus 1 gives 28 or
            ' 29 February.
            m_dtSelectedDate = m_dtSelectedDate.AddMonths(amount)
            lblItsTheMonth.Text = MonthName(m_dtSelectedDate.Month) + " " + m_dtSelectedDate.Year.ToString
            ' First the date goes back to day 1 of the month, then back by DayOfWeek (Sunday is 0)
            ' to the Sunday that starts the grid. For example, if the 1st is a Wednesday (3),
            ' firstDate moves back three days.
            Dim firstDate As Date = m_dtSelectedDate.AddDays((-1 * (m_dtSelectedDate.Day - 1)))
            firstDate = firstDate.AddDays(-1 * firstDate.DayOfWeek)
            ctlSingleDayView.ZeroDate = firstDate
            ctlSingleDayView.ControlDate = m_dtSelectedDate
            day1.UpdateForMonth()

            'OK WE NEED TO ASSIGN A DATE TO EACH IND
            m_htDayViewsByDate.Clear()
            Dim key As String
            For Each dayView As ctlSingleDayView In m_DayViews
                key = CStr(DateValue(dayView.DisplayDate.Date))
                If Not m_htDayViewsByDate.ContainsKey(key) Then m_htDayViewsByDate.Add(DateValue(dayView.DisplayDate.Date), dayView)
            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Searches depth first below node and returns True at the first checked child or grandchild.
    ''' The node's own Checked state is never counted, and a node with no children gives False.
    ''' </summary>
    Private Function HasCheckedDescendant(ByVal node As TreeNode) As Boolean


        If node.Nodes.Count = 0 Then Return False
        Dim child As TreeNode
        For Each child In node.Nodes
            If child.Checked = True Then
                Return True
            End If
            If HasCheckedDescendant(child) = True Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Selects the tree's root node. A call from another thread is re-posted to the control's
    ''' thread through Invoke and waits there.
    ''' </summary>
    Public Sub SelectTopNode()
        Try
            'is this an expensive call?
            If Me.InvokeRequired Then
                Dim invoker As New SelectTopNodeDelegate(AddressOf SelectTopNode)
                Me.Invoke(invoker)
            Else
                ' An empty tree makes Nodes(0) throw, and the exception goes to the handler.
                tvwOverview.SelectedNode = tvwOverview.Nodes(0)
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the tree node that matches selNode's item by type and ID, then selects and checks it.
    ''' Setting Checked raises tvwOverview_AfterCheck, so the check cascades to children and parents
    ''' as it would for a user click.
    ''' </summary>
    Public Sub SelectAndCheckRelatedNode(ByVal selNode As CommanderTreenode)

        Try
            If Me.InvokeRequired Then
                Dim invoker As New SelectAndCheckRelatedNodeDelegate(AddressOf SelectAndCheckRelatedNode)
                Me.Invoke(invoker, New Object() {selNode})
            Else
                Select Case selNode.IMMSItem.IMMSType
                    Case IMMSCommandType_e.Commander
                        Me.tvwOverview.SelectedNode = tvwOverview.Nodes(0)
                        tvwOverview.SelectedNode.Checked = True
                    Case IMMSCommandType_e.Site
                        Dim site As SiteBase = CType(selNode.IMMSItem, SiteBase)
                        ' The loop does not stop at a match, so if several site nodes share the
                        ' SiteID, the last one ends up selected.
                        For Each siteNode As CommanderTreenode In tvwOverview.Nodes(0).Nodes
                            If CType(siteNode.IMMSItem, SiteBase).SiteID = site.SiteID Then
                                tvwOverview.SelectedNode = siteNode
                                tvwOverview.SelectedNode.Checked = True
                            End If
                        Next
                    Case IMMSCommandType_e.Controller
                        Dim controller As ControllerBase = CType(selNode.IMMSItem, ControllerBase)
                        Dim siteId As Integer = (CType(selNode.IMMSItem, ControllerBase).Site.SiteID)
                        If tvwOverview.Nodes(0).Nodes.Count > 0 Then
                            For Each siteNode As CommanderTreenode In tvwOverview.Nodes(0).Nodes
                                If CType(siteNode.IMMSItem, SiteBase).SiteID = siteId Then
                                    For Each controllerNode As CommanderTreenode In siteNode.Nodes
                                        If CType(controllerNode.IMMSItem, ControllerBase).ControllerID = controller.ControllerID Then
                                            tvwOverview.SelectedNode = controllerNode
                                            tvwOverview.SelectedNode.Checked = True
                                            ' Exit For leaves only the controller loop, and the
                                            ' scan of the remaining site nodes goes on.
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End If

                End Select
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Setting Checked on any node raises this event again. m_bHandleAfterCheck gates the handler: it is cleared
    ''' before parents are updated so those changes do not cascade back down, and it is set True
    ''' again at the end.
    ''' </summary>
    Private Sub tvwOverview_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwOverview.AfterCheck

        Try
            ' While m_bHandleAfterCheck is False, this event came from a Checked change made below, so it only
            ' updates the check box.
            If m_bHandleAfterCheck = False Then Exit Sub

            Dim child As TreeNode
            Dim isChecked As Boolean
            Dim node As TreeNode = e.Node
            isChecked = node.Checked

            ' Each child Checked change raises this event again while m_bHandleAfterCheck is still True, so every
            ' level below cascades its own subtree and parents.
            For Each child In e.Node.Nodes
                SetCheckedWithDescendants(child, isChecked)
            Next

            'Deal With The Parent, Call a "Do I have any children checked"
            'function - so if this is checked - call the parents parent and tell him to check himself.
            If Not node.Parent Is Nothing Then
                ' When the parent is the root, only the root is recomputed. It is checked while
                ' any node below it is checked.
                If node.Parent.Parent Is Nothing Then
                    m_bHandleAfterCheck = False
                    If HasCheckedDescendant(node.Parent) Then
                        node.Parent.Checked = True
                    Else
                        node.Parent.Checked = False
                    End If
                Else
                    ' Deeper case: the parent is recomputed first, then the grandparent. For
                    ' example, unchecking the last checked controller of a site unchecks that
                    ' site. The root then stays checked only if another site still has a checked
                    ' controller.
                    m_bHandleAfterCheck = False
                    If HasCheckedDescendant(node.Parent) Then
                        node.Parent.Checked = True
                        If HasCheckedDescendant(node.Parent.Parent) Then
                            node.Parent.Parent.Checked = True
                        Else
                            node.Parent.Parent.Checked = False
                        End If
                    Else
                        node.Parent.Checked = False
                        If HasCheckedDescendant(node.Parent.Parent) Then
                            node.Parent.Parent.Checked = True
                        Else
                            node.Parent.Parent.Checked = False
                        End If
                    End If
                End If
            End If


            ' Re-enables handling so that the next user click cascades again.
            m_bHandleAfterCheck = True
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub


#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Sets node and every node below it to isChecked, parent before children. Each assignment can
    ''' raise tvwOverview_AfterCheck, which cascades further on its own while m_bHandleAfterCheck is
    ''' True.
    ''' </summary>
    Private Sub SetCheckedWithDescendants _
      (ByVal node As TreeNode, _
       ByVal isChecked As Boolean)

        Try
            node.Checked = isChecked
            Dim child As TreeNode
            For Each child In node.Nodes
                SetCheckedWithDescendants(child, isChecked)
            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

End Class
