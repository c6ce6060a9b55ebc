Option Compare Text

Imports IMSCore.CoreFramework
Imports System.Drawing
Imports System.Data
Imports System.Collections
Imports System.Windows.Forms
Imports IMSCore
Imports ControllerEmulation
Imports System.Data.SqlClient


Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

Imports System.Text
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinTree

Partial Public Class ctlOverviewCalendar
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
    Private excepMGR As New L337Toolkit.UnexpectedExceptionHandler("ctlOverviewCalendar")


    Private lvwrptSortOrder As System.Windows.Forms.SortOrder

    'For the List View report...
    Private lvwrptSortingOnDate As Boolean

    ''' <summary>
    ''' Day views, keyed by date with no time part.
    ''' </summary>
    Private analysisDelegate As IMMSDelegates.AnalysisOverviewEmulatorDelegate

    Private lvwrptColumnHeader_Sorting As ColumnHeader

    Private calendarStartDate As DateTime
    Private calendarEndDate As DateTime

#End Region

    Private Sub UpdateDisplay()
        Try
            Me.SuspendLayout()


            Dim entry As DictionaryEntry
            Dim ctlIthSdv As ctlSingleDayView

            'First clear everything...
            For Each entry In Me.m_htDayViewsByDate
                ' Records are appended with AddRecord, so every day view has to be cleared first.
                ' Otherwise a second update would show each window and note twice.
                ctlIthSdv = CType(entry.Value, ctlSingleDayView)
                ctlIthSdv.ClearDataSources()
            Next

            Dim currentDate As DateTime
            Dim maxNumberOfDaysDisplayd As Integer

            ' The range is inclusive of both ends. A start on the 1st and an end on the 7th gives
            ' 7 days.
            maxNumberOfDaysDisplayd = CInt(DateDiff(DateInterval.Day, Me.calendarStartDate, Me.calendarEndDate) + 1)

            Dim conn As New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)


            'Now do set the information...
            Using conn
                For Each ithController As ControllerBase In Me.AnalysisMGR.InludedControllers
                    For i As Integer = 1 To maxNumberOfDaysDisplayd
                        currentDate = Me.calendarStartDate.AddDays(i - 1)

                        ' Keys are date-only values. Days in the range without a day view are
                        ' skipped.
                        If Me.m_htDayViewsByDate.ContainsKey(currentDate.Date) Then
                            ctlIthSdv = CType(Me.m_htDayViewsByDate.Item(DateValue(CStr(currentDate))), ctlSingleDayView)

                            'Parametres for SP
                            Dim start_date As DateTime = currentDate
                            Dim end_date As DateTime = currentDate.AddSeconds(86399)
                            'this is 23 hours, 59 minutes, 59 seconds

                            Dim alarm_count As Integer

                            alarm_count = IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetAlarmsByControllerByRange(conn, ithController, start_date, end_date)


                            ' This only ever sets the flag. With several controllers, one
                            ' controller with an alarm marks the whole day.
                            If alarm_count > 0 Then
                                ctlIthSdv.HasAlarms = True
                            End If

                            '5/15/2012
                            'We handle determining what to show on the daily view differently if the 
                            'date is something AFTER today (upcoming events only) or before today (historic actual
                            'data.

                            If Not (ithController.Emulator Is Nothing) Then
                                Try
                                    ' DateValue(CStr(Now())) is today at midnight, so today counts
                                    ' as planned and not historic.
                                    If currentDate >= DateValue(CStr(Now())) Then
                                        'Planned events...
                                        Dim irr_bands As StartTimeProgramBands = ithController.Emulator.BandCollectionsByDay(CInt(i - 1))

                                        If Not (irr_bands Is Nothing) Then

                                            If irr_bands.Count > 0 Then
                                                Dim irr As StartTimeProgramBand
                                                For Each irr In irr_bands
                                                    If irr.Duration > 0 Then
                                                        'NEW: 9/25/08
                                                        'Only record a flag if a positive duration event exists on
                                                        'a day.
                                                        ctlIthSdv.HasIrrigationEvents = True
                                                        ctlIthSdv.IrrigationForDay.Add(irr)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Else
                                        'Replace the data with the available historical water records
                                        ctlIthSdv.HasIrrigationEvents = False

                                        Dim eventDT As DataTable = ithController.GetHistoricalIrrigationEventsForDay(currentDate, ithController.ControllerID, conn, True)

                                        ' This is set only when rows exist; an empty table leaves
                                        ' the flag as it was.
                                        If eventDT.Rows.Count > 0 Then
                                            ctlIthSdv.HasHistoricalEvents = True
                                        End If
                                    End If

                                    ' B and ACC controllers add their own non-water windows the
                                    ' same way. Other controller types add none at controller
                                    ' level.
                                    If TypeOf ithController Is BController Then
                                        For Each nonWaterWin As NonWaterWindow In ithController.ControllerNonWaterWindows
                                            If nonWaterWin.RepeatType = NonWaterWindow.RepeatType_rt.Once Then
                                                If DateValue(CStr(nonWaterWin.StartTime)) = currentDate.Date Then
                                                    ctlIthSdv.AddRecord(nonWaterWin)
                                                End If
                                            Else
                                                If DateInTheRepeatPattern(nonWaterWin, currentDate.Date) Then
                                                    ctlIthSdv.AddRecord(nonWaterWin)
                                                End If
                                            End If
                                        Next

                                    'ACC STUFF
                                    ElseIf TypeOf ithController Is ACCController Then

                                        For Each nonWaterWin As NonWaterWindow In ithController.ControllerNonWaterWindows

                                            If nonWaterWin.RepeatType = NonWaterWindow.RepeatType_rt.Once Then
                                                If DateValue(CStr(nonWaterWin.StartTime)) = currentDate.Date Then
                                                    ctlIthSdv.AddRecord(nonWaterWin)
                                                End If
                                            Else
                                                If DateInTheRepeatPattern(nonWaterWin, currentDate.Date) Then
                                                    ctlIthSdv.AddRecord(nonWaterWin)
                                                End If
                                            End If
                                        Next

                                        'NOTE: we include in the record set the first program start time for later programs...
                                        For Each ithProgram As ACCProgram In CType(ithController, ACCController).ProgramsList
                                            ' "NONE" means the program has no next watering date.
                                            ' It has to be tested before DateValue, which cannot
                                            ' parse it.
                                            If ithProgram.NextWaterDate(CStr(currentDate)) <> "NONE" Then
                                                If DateValue(ithProgram.NextWaterDate(CStr(currentDate))).Date = currentDate.Date Then
                                                    Dim nww As NonWaterWindowACC = ithProgram.NonWaterWindowACC
                                                    If Not (nww Is Nothing) AndAlso nww.InUse Then
                                                        ctlIthSdv.AddRecord(nww)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If

                                    Dim ithNote As Note

                                    'Only walk the notes list if a note exists on this date.
                                    ithNote = ithController.Site.System.NotesList.GetNoteByDate(currentDate)
                                    If Not (ithNote Is Nothing) Then
                                        For Each ithNote In ithController.Site.System.NotesList
                                            If ithNote.NoteDate.Date = currentDate.Date Then
                                                ctlIthSdv.AddRecord(ithNote)
                                            End If
                                        Next
                                    End If

                                    Dim recurring_notes As NotesList
                                    recurring_notes = ithController.Site.System.NotesList.GetRecurranceNotes(currentDate)
                                    If recurring_notes.Count > 0 Then
                                        For Each ithNote In recurring_notes
                                            ctlIthSdv.AddRecord(ithNote)
                                        Next
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                Next
            End Using

            'Then handle the nonwaterwindows by walking down the site (system)
            'tree once more (none before a system is loaded: the designer sets System_IMMS to Nothing)
            For i As Integer = 1 To maxNumberOfDaysDisplayd
                currentDate = Me.calendarStartDate.AddDays(i - 1)
                If Me.m_htDayViewsByDate.ContainsKey(currentDate.Date) AndAlso Me.AnalysisMGR.SystemObject IsNot Nothing Then
                    ctlIthSdv = CType(Me.m_htDayViewsByDate.Item(DateValue(CStr(currentDate))), ctlSingleDayView)
                    PassThroughSystem(Me.AnalysisMGR.SystemObject, CDate(currentDate), ctlIthSdv)
                End If
            Next

            Me.ResumeLayout()
        Catch ex As Exception
            excepMGR.HandleException(ex, True)
        End Try

    End Sub


    Private Sub PassThroughSystem(ByVal q As IMSCore.CoreFramework.IMMSSystem, ByVal r As Date, ByVal s As ctlSingleDayView)
        Try
            For Each sb As SiteBase In q.SystemSites
                Dim u As Integer = 0
                For Each cb As ControllerBase In sb.SiteControllers
                    If (Me.AnalysisMGR.InludedControllers.Contains(cb)) Then
                        u += 1
                    End If
                Next
                ' Site windows are shown only when every controller of the site is in the
                ' analysis. A site with no controllers gives 0 = 0, so its windows are always
                ' shown.
                If u = sb.SiteControllers.Count Then
                    For Each n As NonWaterWindow In sb.SiteNonWaterWindows
                        If (n.RepeatType = NonWaterWindow.RepeatType_rt.Once) Then
                            If DateValue(CStr(n.StartTime)) = r.Date Then
                                s.AddRecord(n)
                            End If
                        Else
                            If DateInTheRepeatPattern(n, r.Date) Then
                                s.AddRecord(n)
                            End If
                        End If
                    Next
                End If
            Next
            ' System-wide windows are shown only when the included count equals the system's total
            ' controller count. Partial selections never show them.
            If Me.AnalysisMGR.InludedControllers.Count = q.GetTotalControllerCount(IMSCore.IMMSEnums.ControllerType_e.No_Controller) Then
                For Each n As NonWaterWindow In q.NonWaterWindows
                    If (n.RepeatType = NonWaterWindow.RepeatType_rt.Once) Then
                        If DateValue(CStr(n.StartTime)) = r.Date Then
                            s.AddRecord(n)
                        End If
                    Else
                        If DateInTheRepeatPattern(n, r.Date) Then
                            s.AddRecord(n)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            excepMGR.HandleException(ex, True)
        End Try
    End Sub

    Private Function DateInTheRepeatPattern(ByVal q As NonWaterWindow, ByVal r As Date) As Boolean
        Try
            'Whether the window should be shown on that particualr day or not.
            Dim s As DateTime
            s = q.StartTime.Date
            ' Once falls through and returns False; callers test Once against the start
            ' date themselves. Daily and weekly windows match any date with no lower bound,
            ' including dates before the start.
            Select Case q.RepeatType
                Case NonWaterWindow.RepeatType_rt.Once
                    'In this case, we simply use the start date exact match (excluding time of day)
                Case NonWaterWindow.RepeatType_rt.Daily
                    Return True
                Case NonWaterWindow.RepeatType_rt.Weekly
                    If s.DayOfWeek = r.DayOfWeek Then
                        Return True
                    End If
                Case NonWaterWindow.RepeatType_rt.Monthly
                    'by day
                    'Description: repeats on the same day of the month.
                    'if the original date is the 12th, then this pattern will repeat on the 12th.
                    If DateValue(CStr(r)) = DateValue(CStr(s)) Then
                        Return True
                    End If

                    ' A monthly window matches when the day of month is equal and neither the
                    ' month nor the year is earlier than the start's. A start on the 31st
                    ' therefore never matches a month with fewer days.
                    If Month(r) >= Month(s) And Year(r) >= Year(s) AndAlso Microsoft.VisualBasic.Day(r) = Microsoft.VisualBasic.Day(s) Then
                        Return True
                    End If
                Case NonWaterWindow.RepeatType_rt.Anually
                    'This indicates points which will repeat every year on the same day.
                    If Year(r) >= Year(s) AndAlso (Month(r) = Month(s) And Microsoft.VisualBasic.Day(r) = Microsoft.VisualBasic.Day(s)) Then
                        Return True
                    End If
            End Select
        Catch ex As Exception
            excepMGR.HandleException(ex, True)
        End Try

        Return False
    End Function


    Private Function AddControllersUpToCollection() As System.Collections.ICollection
        Try
            ' An empty tree leaves the function before the Clear below, so the controllers from
            ' the previous analysis stay in InludedControllers. The caller gets Nothing.
            If Me.tvwOverview.Nodes.Count = 0 Then
                Exit Try
            End If

            'Also need to handle the special case when the "SITE" node itself is
            'checked AND all of the controllers below it are checked, too.
            'For each checked treeview node, we need to add the controller in question to 
            'the analysis manager so that we can the guide the user as to the number of 
            'instances of taht controller anbout to be really "used" in the analysis.
            Dim inst As New ArrayList

            ' Only the third tree level is read: children of the children of the first root node.
            ' Checked states on the root and site nodes are ignored, and a controller checked
            ' twice is added once.
            Dim topNode As CommanderTreenode = CType(Me.tvwOverview.Nodes(0), CommanderTreenode)
            Dim tnc As TreeNodeCollection = topNode.Nodes
            Dim ctn As CommanderTreenode
            For Each ctn In tnc
                Dim ctn2 As CommanderTreenode
                For Each ctn2 In ctn.Nodes
                    If ctn2.Checked Then
                        If Not inst.Contains(ctn2.IMMSItem) Then
                            inst.Add(ctn2.IMMSItem)
                        End If
                    End If
                Next
            Next

            'We want to clear before we add to be sure we don't 
            'get units from earlier analyses.
            AnalysisMGR.InludedControllers.Clear()
            If inst.Count > 0 Then
                AnalysisMGR.InludedControllers.AddRange(inst)
            End If

            Return inst
        Catch ex As Exception
            excepMGR.HandleException(ex, True)
        End Try
        Return Nothing
    End Function
    Private m_bAnalysisRun As Boolean
    Public Property AnalysisRun() As Boolean
        Get
            Return Me.m_bAnalysisRun
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bAnalysisRun = Value
        End Set
    End Property
    Public Sub UpdateOverview()
        Try
            ' Calls from another thread are marshalled to the UI thread. The Finally below also
            ' runs on that path and resets the cursor.
            If Me.InvokeRequired Then
                Dim d As New UpdateInvokeDelegate(AddressOf Me.UpdateOverview)
                Me.Invoke(d)
            Else
                AnalysisRun = True
                Me.Cursor = Cursors.WaitCursor

                'Generate and rerun the water data automatically (but never the actual data)...

                'Also need to handle the special case when the "SITE" node itself is
                'checked AND all of the controllers below it are checked, too.
                'For each checked treeview node, we need to add the controller in question to 
                'the analysis manager so that we can the guide the user as to the number of 
                'instances of taht controller anbout to be really "used" in the analysis.
                Dim ic As ICollection = AddControllersUpToCollection()

                Dim runOption As ControllerEmulation.EmulationOptions_e
                runOption = EmulationOptions_e.OverviewCalc    'This prevents an unneccessary delete overhead on the DB for older entries...

                If Me.IsReport Then
                    runOption = EmulationOptions_e.DistributionUniformity
                End If


                If Me.Filters.WaterFilter Then
                    ' ic is Nothing when the tree is empty or the controller gathering failed. In
                    ' that case no forecast runs, but the display is still redrawn.
                    If Not (ic Is Nothing) AndAlso ic.Count > 0 Then
                        If calendarStartDate >= DateValue(CStr(Now())) Then
                            'Update next day forecasting data range...
                            Me.AnalysisMGR.InitAndRun(System_IMMS, calendarStartDate, calendarEndDate, ic, Me.analysisDelegate, runOption)    'calls the run for the water data
                        Else
                            ' A start date before today reruns the forecast only if it lies in the
                            ' current month and year. Ranges starting in earlier months skip the
                            ' run and show only stored history.
                            If Month(calendarStartDate) = Month(DateValue(CStr(Now))) _
                            AndAlso Year(calendarStartDate) = Year(DateValue(CStr(Now))) Then

                                'Update historical "live" data range.
                                Me.AnalysisMGR.InitAndRun(System_IMMS, calendarStartDate, calendarEndDate, ic, Me.analysisDelegate, runOption)    'calls the run for the water data
                            End If
                        End If
                    End If
                End If

                '** Note that we DO fill the data in and we DO draw it.
                '** Note however that we do NOT hook up the analyzer
                '*** The analyzer is hooked up at a higher level.
                ctlSingleDayView.AnalysisMGR = Me.AnalysisMGR
                UpdateDisplay()
            End If
        Catch ex As Exception
            excepMGR.HandleException(ex, True)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub GenerateAndDisplay()
        Try
            If Me.InvokeRequired Then
                Dim d As New UpdateInvokeDelegate(AddressOf Me.GenerateAndDisplay)
                Me.Invoke(d)
            Else
                Me.UpdateOverview()

                If IsReport Then
                    DisplayReport()
                    ' Printing is enabled only after a report has been displayed.
                    btnPrint.Enabled = True
                Else
                    btnPrint.Enabled = False
                End If
            End If
        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub

    Private Function DateSettingsAreValid() As Boolean
        Try
            Dim monthDayCount As Integer
            Dim stDate As Date
            Dim eDate As Date

            stDate = Me.dtpStartDate.Value.Date
            eDate = Me.dtpEnddate.Value.Date

            monthDayCount = Date.DaysInMonth(stDate.Year, stDate.Month)
            Dim firstDayOfMonth As New Date(stDate.Year, stDate.Month, 1)

            ' An end date before the start date is rejected before the month check.
            If eDate < stDate Then
                MsgBox(GenericCommManager.I18n.GetString("CTLO_THEENDD_1565"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, GenericCommManager.I18n.GetString("CTLO_INVALID_1566"))
                Return False
            End If
            ' The end date has to fall inside the start date's month. Example: a start of 15 Mar
            ' gives monthDayCount 31 and firstDayOfMonth 1 Mar. An end of 31 Mar gives 30, which
            ' is accepted; an end of 1 Apr gives 31, which is rejected.
            If DateDiff("d", firstDayOfMonth, eDate) >= monthDayCount Then
                MsgBox(GenericCommManager.I18n.GetString("CTLO_THEENDD_1567"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, GenericCommManager.I18n.GetString("CTLO_INVALID_1568"))
                Return False
            End If
            Return True
        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
            Return False
        End Try
    End Function


    Private Sub btnUpdateOverview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateOverview.Click
        Try
            ' Nothing is generated unless the date range passes validation.
            If DateSettingsAreValid() Then
                GenerateAndDisplay()
            End If
        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CalendarItemAddEdit_NoteEdited(ByVal sender As System.Object, ByVal editedNote As IMSCore.CoreFramework.Note)
        Try
            If Not (editedNote Is Nothing) Then
                ' Notes are matched by NoteID, and the copied fields update the list's own
                ' instance. The display is redrawn for each match.
                For Each ithNote As IMSCore.CoreFramework.Note In Me.System_IMMS.NotesList
                    If ithNote.NoteID = editedNote.NoteID Then
                        ithNote.NoteDate = editedNote.NoteDate
                        ithNote.NoteMessage = editedNote.NoteMessage
                        ithNote.Recurrence = editedNote.Recurrence
                        Me.UpdateDisplay()
                        Me.Refresh()
                    End If
                Next
            End If
        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CalendarItemAddEdit_NoteAdded(ByVal sender As System.Object, ByVal addedNote As IMSCore.CoreFramework.Note)
        Try
            If Not (addedNote Is Nothing) Then
                ' The ID is taken from the counter before the counter is incremented. Swapping the
                ' two lines would give the note the next note's ID.
                addedNote.NoteID = Me.System_IMMS.NextID(IMMSEnums.TableType.Note_tt)
                Me.System_IMMS.NextID(IMMSEnums.TableType.Note_tt) += 1
                Me.System_IMMS.NotesList.Add(addedNote)
                Me.UpdateDisplay()
                Me.Refresh()
            End If
        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CalendarItemAddEdit_NoteDeleted(ByVal sender As System.Object, ByVal deletedNote As IMSCore.CoreFramework.Note)
        Try
            If Not (deletedNote Is Nothing) Then
                ' The note is removed from the system list and the calendar is redrawn without it.
                Me.System_IMMS.NotesList.Remove(deletedNote)
                Me.UpdateDisplay()
                Me.Refresh()
            End If
        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub

#Region "New Menu Code"

    ''' <summary>
    ''' Wired to btnHideAll; it unchecks every top-level node and leaves the filters as they are.
    ''' </summary>
    Private Sub MenuItemShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHideAll.Click
        Try
            Dim ithNode As TreeNode
            For Each ithNode In Me.tvwOverview.Nodes
                ithNode.Checked = False
            Next

        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Wired to btnViewAll; it checks every top-level node and turns on all four filters.
    ''' </summary>
    Private Sub MenuItemHideAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewAll.Click
        Try
            Dim ithNode As TreeNode
            For Each ithNode In Me.tvwOverview.Nodes
                ithNode.Checked = True
            Next
            m_OverviewFilters.WaterFilter = True
            m_OverviewFilters.AlarmFilter = True
            m_OverviewFilters.NotesFilter = True
            m_OverviewFilters.NonWaterWindowFilter = True
        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "List View Report"

    Private Sub lvwReport_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwReport.ColumnClick
        Dim i As Integer
        Try
            'Should/ must sort the standard list view.

            '   lvwrptColumnHeader_Sorting  lvwrptSortOrder 
            '   No             N            Nothing        
            '   N              Yes          Ascending         
            '   N              NO           Descending

            '   Yes            N            Nothing        
            '   Yes            Yes          Ascending         
            '   Yes            NO           Descending

            Dim ch As ColumnHeader = lvwReport.Columns(e.Column)

            If lvwrptColumnHeader_Sorting Is Nothing Then
                'Current there is no sorting
                'And we are pressing a sort by column.
                lvwrptSortOrder = System.Windows.Forms.SortOrder.None
            Else
                'UI note -- once the header text is > or <, then that column is being currently sorted (in one of two ways--> ASC or DESC
                'When you select ANOTHER column, the old column header just reverts back to no sorting, no matter what the status is.

                'Check to see if the column that we clicked on currently has the > on it.                    
                If ch.Equals(lvwrptColumnHeader_Sorting) Then
                    'Then we clicked on the same column which is currently sorted [ASC].

                    'Then flip the sort order.
                    lvwrptSortOrder = If(lvwrptColumnHeader_Sorting.Text.StartsWith("> "), _
                                            System.Windows.Forms.SortOrder.Ascending, _
                                            System.Windows.Forms.SortOrder.None)
                Else
                    'The column we clicked WAS different from the column we clicked before.
                    lvwrptSortOrder = System.Windows.Forms.SortOrder.None
                End If
                'Regardless, we must strip off the sort indicator of the old column.
                lvwrptColumnHeader_Sorting.Text = lvwrptColumnHeader_Sorting.Text.Substring(2)
            End If

            lvwrptColumnHeader_Sorting = ch

            'Add the relevatn indicator to the selected Columnheader
            If lvwrptSortOrder = System.Windows.Forms.SortOrder.None Then
                'sorting ASC
                lvwrptColumnHeader_Sorting.Text = "> " & lvwrptColumnHeader_Sorting.Text
            Else
                'sorting DESC
                lvwrptColumnHeader_Sorting.Text = "< " & lvwrptColumnHeader_Sorting.Text
            End If

            'Some fields (text, numerics) are fine and can be handled just using text.  but if we are ordering by dates (mm/dd/yyyy), then we 
            'should use a SPECIALIZED COMPARER which can narrow down each sub-segment of the text (month, day, year) and compare them piece by piece 
            'numerically.
            If ch Is chStarttime OrElse ch Is chEndtime OrElse ch Is chStartdate Then

                lvwrptSortingOnDate = True
            Else
                lvwrptSortingOnDate = False
            End If

            Dim oscCompare As New ListViewItemComparer
            oscCompare.ColumnNumber = e.Column
            oscCompare.SortOrder = lvwrptSortOrder
            oscCompare.ObjectIsDate = lvwrptSortingOnDate

            Me.lvwReport.ListViewItemSorter = oscCompare
            lvwReport.Sort()

            'BACKCOLOR-Specific initialization code

            'Overall, we need to set every OTHER row's object properties accordingly.

            If lvwReport.Items.Count > 0 Then
                For i = 0 To lvwReport.Items.Count - 1
                    lvwReport.Items(i).BackColor = Color.White
                Next i
            End If


            If lvwReport.Items.Count > 0 Then
                ' Shading counts back from the last item, so the last row is always gray. With 5
                ' items, indexes 4, 2 and 0 are gray; with 4 items, indexes 3 and 1.
                For i = lvwReport.Items.Count - 1 To 0 Step -2
                    lvwReport.Items(i).BackColor = Color.LightSlateGray
                Next i
            End If

        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub

#End Region

    Private Sub SP24CalendarObjectDisplay_DateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStartDate.ValueChanged
        Try
            ' calendarStartDate changes only when the picked range is valid. Otherwise UpdateDate
            ' is called with the last accepted start date.
            If Me.dtpStartDate.Value.Date > Me.dtpEnddate.Value.Date Then
                'Then reset the date tp be the current incorrect date value
                Me.UpdateDate(Me.calendarStartDate, True, True)
            Else
                Me.calendarStartDate = Me.dtpStartDate.Value.Date
            End If
        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub

    Private Sub dtpEnddate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpEnddate.ValueChanged
        Try
            ' This is the same start-after-end check as in the start date handler. calendarEndDate
            ' is kept only when the range is valid.
            If Me.dtpStartDate.Value.Date > Me.dtpEnddate.Value.Date Then
                Me.UpdateDate(Me.calendarStartDate, True, True)
            Else
                Me.calendarEndDate = Me.dtpEnddate.Value.Date
            End If
        Catch ex As Exception
            Me.excepMGR.HandleException(ex, True)
        End Try
    End Sub


End Class
