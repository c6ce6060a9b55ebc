' Builds controller reports and runs right-click menu commands for the main form. A report is
' assembled one section at a time. The programming, station and ET grids on screen are each loaded
' for the chosen controller and exported into the shared report object. A schedule grid is also
' built straight from the controller's programs. The finished report is published to the chosen
' path and opened. Menu commands arrive through the smart menu's publish event, which records the
' clicked tree node, lets HandleMenuCommand take the commands the form handles itself, and passes
' the rest to CommandHandlers; add and delete commands then update the left tree.
Imports IMSCore.CoreFramework
Imports IMSCore.TranslationSupport
Imports IMSCore
Imports GenericCommManager
Imports DraraRen

Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinStatusBar
Imports RenvaVio.ctlProgramming
Imports ValviRex
Imports IMMSGUIEnumerations
Imports ControllerEmulation
Imports RenvaVio.IMMSControlsSupport
Imports IMSCore.IMMSEnums
Imports Infragistics.Win.UltraWinTabControl
Imports SMGraphicObjects
Imports SMapSurface.SMapSurface
Imports IMSCore.IMMSSQLDBAccess
Imports App.Irrigation
Imports Rpt = Infragistics.Documents.Report
Imports Gfx = Infragistics.Documents.Graphics


Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form

    Implements ValviRex.mdlDeclarations.ITimerOwner, GenericCommManager.mdlDeclarations.IMainForm

#Region "Main Splash Elements"

#End Region


#Region "Private Class Members"

    'This is the node associated with the menu commands that are coming from the right-click menu, not the main tool bar

#End Region

#Region "Reports"

    ''' <summary>Builds the controller report document, publishes it and opens it</summary>
    Private Function GenerateControllerReport(ByVal controller As ControllerBase, ByVal reportOptions As ControllerReportObject) As Object
        ' result is never assigned below, so the function returns Nothing; its visible output is
        ' the published file that is opened at the end.
        Dim result As Object = Nothing
        Try
            ' If the controller or options are missing, or none of the three section flags is set,
            ' nothing is built, published or opened.
            If controller IsNot Nothing AndAlso reportOptions IsNot Nothing Then
                If reportOptions.IncludeScheduling Or reportOptions.IncludeStationSSGSettings Or reportOptions.IncludeETSettings Then

                    ' A new report replaces the one held in the _report field on every call, so
                    ' sections from an earlier report never carry over.
                    _report = New Rpt.Report()
                    _report.Preferences.Printing.PaperSize = CType(1, Rpt.Preferences.Printing.PaperSize)
                    _report.Preferences.Printing.PaperOrientation = Rpt.Preferences.Printing.PaperOrientation.Portrait
                    _report.Preferences.Printing.FitToMargins = True

                    If reportOptions.IncludeScheduling Then
                        ' Each section gets 25-unit left and right page paddings and a 25-high
                        ' header whose title text takes 75 percent of the header height; the
                        ' station and ET sections repeat this same layout.
                        Dim scheduleSection As Rpt.Section.ISection = _report.AddSection()
                        scheduleSection.PagePaddings.Left = 25
                        scheduleSection.PagePaddings.Right = 25
                        Dim scheduleBand As Rpt.Band.IBand
                        Dim scheduleHeader As Rpt.Section.ISectionHeader = scheduleSection.AddHeader()
                        ' Repeat is set so the section title is printed again at the top of each
                        ' page the section spans.
                        scheduleHeader.Repeat = True
                        scheduleHeader.Height = 25
                        Dim scheduleTitle As Rpt.Text.IText = scheduleHeader.AddText(0, 0)
                        scheduleTitle.Paddings.All = 5
                        scheduleTitle.Alignment = New Rpt.TextAlignment(Rpt.Alignment.Left, Rpt.Alignment.Middle)
                        scheduleTitle.Height = New Rpt.RelativeHeight(75)
                        scheduleTitle.AddContent(GenericCommManager.I18n.GetString("FRMG_SCHEDUL_940"))
                        ' The runtimes grid is loaded from this controller when it has no data
                        ' source yet or was loaded for another controller. Otherwise its current
                        ' contents are exported as they stand.
                        If CtlProgramming1.CtlRuntimes1.grdStationEvents.DataSource Is Nothing OrElse CtlProgramming1.CtlRuntimes1.Controller IsNot controller Then
                            CtlProgramming1.CtlRuntimes1.Controller = controller
                            CtlProgramming1.Populate(PopulateOptions_e.All)
                        End If
                        ' The exported runtimes grid comes first in the section, then a new band
                        ' below it holds the program schedule grid followed by a gap.
                        _docExp.Export(CtlProgramming1.CtlRuntimes1.grdStationEvents, scheduleSection)
                        scheduleBand = scheduleSection.AddBand()
                        AddProgramScheduleGrid(controller, scheduleBand)
                        scheduleBand.AddGap()
                    End If

                    If reportOptions.IncludeStationSSGSettings Then
                        Dim stationSection As Rpt.Section.ISection = _report.AddSection()
                        stationSection.PagePaddings.Left = 25
                        stationSection.PagePaddings.Right = 25
                        Dim stationHeader As Rpt.Section.ISectionHeader = stationSection.AddHeader()
                        stationHeader.Repeat = True
                        stationHeader.Height = 25
                        Dim stationTitle As Rpt.Text.IText = stationHeader.AddText(0, 0)
                        stationTitle.Paddings.All = 5
                        stationTitle.Alignment = New Rpt.TextAlignment(Rpt.Alignment.Left, Rpt.Alignment.Middle)
                        stationTitle.Height = New Rpt.RelativeHeight(75)
                        stationTitle.AddContent(GenericCommManager.I18n.GetString("FRMG_STATION_941"))
                        ' The controller is assigned before Populate so the control loads this
                        ' controller's stations, and BlastIcons runs before the stations grid is
                        ' exported.
                        CtlStationSettings1.Controller = controller
                        CtlStationSettings1.Populate()
                        CtlStationSettings1.BlastIcons()
                        _docExp.Export(CtlStationSettings1.gridStations, stationSection)
                        ' UpdateFlowRelatedColumns(False) runs after the stations grid is exported
                        ' and before the SSG grid, so it only affects what the SSG export
                        ' contains.
                        CtlStationSettings1.UpdateFlowRelatedColumns(False)
                        _docExp.Export(CtlStationSettings1.grdSSGs, stationSection)
                    End If

                    If reportOptions.IncludeETSettings Then
                        Dim etSection As Rpt.Section.ISection = _report.AddSection()
                        etSection.PagePaddings.Left = 25
                        etSection.PagePaddings.Right = 25
                        Dim etHeader As Rpt.Section.ISectionHeader = etSection.AddHeader()
                        etHeader.Repeat = True
                        etHeader.Height = 25
                        Dim etTitle As Rpt.Text.IText = etHeader.AddText(0, 0)
                        etTitle.Paddings.All = 5
                        etTitle.Alignment = New Rpt.TextAlignment(Rpt.Alignment.Left, Rpt.Alignment.Middle)
                        etTitle.Height = New Rpt.RelativeHeight(75)
                        etTitle.AddContent(GenericCommManager.I18n.GetString("FRMG_ETSETTI_942"))
                        ' The inner Try keeps an ET failure local: the exception is reported and
                        ' the report is still published with the sections already added.
                        Try
                            CtlETSettings1.Controller = controller
                            CtlETSettings1.Populate()
                            _docExp.Export(CtlETSettings1.grdETSettings, etSection)
                        Catch ex As Exception
                            _exceptionHandler.HandleException(ex, True)
                        End Try
                    End If

                    ' Only these three report types publish a file; for any other value nothing is
                    ' published, yet the open step below still runs.
                    If reportOptions.ReportType = ControllerReportType.PDFReport Then
                        _report.Publish(reportOptions.ReportPath, Rpt.FileFormat.PDF)
                    ElseIf reportOptions.ReportType = ControllerReportType.PlainText Then
                        _report.Publish(reportOptions.ReportPath, CType(2, Rpt.FileFormat))
                    ElseIf reportOptions.ReportType = ControllerReportType.XPSReport Then
                        _report.Publish(reportOptions.ReportPath, Rpt.FileFormat.XPS)
                    End If

                    Try
                        ' An empty path skips opening; any failure while opening, including a
                        ' Nothing path, is swallowed here so it never reaches the outer handler.
                        ' Process.Start on a file path opens it in the application associated with
                        ' its type.
                        If reportOptions IsNot Nothing AndAlso reportOptions.ReportPath.Length > 0 Then
                            Process.Start(reportOptions.ReportPath)
                        End If
                    Catch ex As Exception
                    End Try

                End If
            End If
        Catch ex As Exception
            ' Errors from building or publishing are reported through the form's exception handler
            ' and the function still returns Nothing.
            _exceptionHandler.HandleException(ex, True)
        End Try
        Return result
    End Function

    ''' <summary>Adds the program schedule grid and the start times to the report band</summary>
    Private Sub AddProgramScheduleGrid(ByVal controller As ControllerBase, ByVal band As Rpt.Band.IBand)
        Dim maxStartCount As Integer
        Dim startCount As Integer
        Try
            ' Only columnHeaders(0) is read below, as the label cell of the first row; program
            ' columns take their titles from the programs themselves.
            Dim columnHeaders As String() = {
                GenericCommManager.I18n.GetString("FRMG_PROGRAM_943"),
                GenericCommManager.I18n.GetString("FRMG_A_944"),
                GenericCommManager.I18n.GetString("FRMG_B_945"),
                GenericCommManager.I18n.GetString("FRMG_C_946"),
                GenericCommManager.I18n.GetString("FRMG_D_947"),
                GenericCommManager.I18n.GetString("FRMG_D_947"),
                GenericCommManager.I18n.GetString("FRMG_E_949"),
                GenericCommManager.I18n.GetString("FRMG_F_950")}
            ' rowHeaders is indexed by row number 1 to 6 in column 0; its entry 0 is not read
            ' because row 0 uses columnHeaders(0).
            Dim rowHeaders As String() = {
                GenericCommManager.I18n.GetString("FRMG_PROGRAM_943"),
                GenericCommManager.I18n.GetString("FRMG_DAYS_951"),
                GenericCommManager.I18n.GetString("FRMG_NEXTWAT_952"),
                GenericCommManager.I18n.GetString("FRMG_ETMODE_953"),
                GenericCommManager.I18n.GetString("FORM_SEASONA_86"),
                GenericCommManager.I18n.GetString("FRMG_STARTMO_954"),
                GenericCommManager.I18n.GetString("FRMG_STATION_955")}

            ' The grid gets a 2-wide black outer border and a WhiteSmoke background; header and
            ' body cells share 1-wide black borders, 1 by 2 paddings and centred content.
            Dim gridPattern As New Rpt.Grid.GridPattern()
            gridPattern.Borders = New Rpt.Borders(New Gfx.Pen(New Gfx.Color(0, 0, 0), 2))
            gridPattern.Background = New Rpt.Background(Gfx.Brushes.WhiteSmoke)

            Dim headerCellPattern As New Rpt.Grid.GridCellPattern()
            headerCellPattern.Paddings = New Rpt.Paddings(1, 2)
            headerCellPattern.Borders = New Rpt.Borders(New Gfx.Pen(New Gfx.Color(0, 0, 0), 1))
            headerCellPattern.Alignment = New Rpt.ContentAlignment(Rpt.Alignment.Center, Rpt.Alignment.Middle)

            Dim cellPattern As New Rpt.Grid.GridCellPattern()
            cellPattern.Borders = New Rpt.Borders(New Gfx.Pen(New Gfx.Color(0, 0, 0), 1))
            cellPattern.Paddings = New Rpt.Paddings(1, 2)
            cellPattern.Alignment = New Rpt.ContentAlignment(Rpt.Alignment.Center, Rpt.Alignment.Middle)

            Dim grid As Rpt.Grid.IGrid = band.AddGrid()
            grid.ApplyPattern(gridPattern)
            For columnIndex As Integer = 0 To 6
                grid.AddColumn()
            Next

            Dim header As Rpt.Grid.IGridHeader = grid.Header
            Dim headerCell As Rpt.Grid.IGridCell = header.AddCell()
            ' The title cell spans all seven columns added above and the header is fixed at 24
            ' units high.
            headerCell.ColSpan = 7
            header.Height = New Rpt.FixedHeight(24)
            headerCellPattern.Apply(headerCell)
            Dim headerText As Rpt.Text.IText = headerCell.AddText()
            headerText.Alignment = New Rpt.TextAlignment(Rpt.Alignment.Center, Rpt.Alignment.Middle)
            headerText.AddContent("Schedules")

            Dim gridRow As Rpt.Grid.IGridRow
            Dim gridCell As Rpt.Grid.IGridCell
            Dim cellContent As Rpt.Text.IText

            ' Rows 0 to 6 form the fixed block: row 0 names each program, and rows 1 to 6 give
            ' days to water, next water date, ET mode, seasonal adjust, stack or overlap setting
            ' and station delay.
            For rowIndex As Integer = 0 To 6
                gridRow = grid.AddRow()
                ' Each row gets a label cell plus one cell per program, column n showing
                ' ProgramsList item n-1; with 3 programs the loop runs 0 to 3 and adds 4 cells,
                ' and with no programs only the label cell is added.
                For columnIndex As Integer = 0 To controller.ProgramsList.Count
                    gridCell = gridRow.AddCell()
                    cellPattern.Apply(gridCell)
                    ' "<N/A>" remains whenever no case below supplies a value, for example
                    ' seasonal adjust or delay on a controller that is neither an ACCController
                    ' nor a BController.
                    Dim cellText As String = "<N/A>"
                    If rowIndex = 0 Then
                        If columnIndex = 0 Then
                            cellText = columnHeaders(columnIndex)
                        Else
                            ' A program named Lawn with letter A is shown as "Lawn (A)".
                            cellText = controller.ProgramsList.Item(columnIndex - 1).ProgramName & " (" & controller.ProgramsList.Item(columnIndex - 1).ProgramLetter & ")"
                        End If
                    ElseIf columnIndex = 0 Then
                        If rowIndex > 0 Then
                            cellText = rowHeaders(rowIndex)
                        End If
                    Else
                        Select Case rowIndex
                            Case 1
                                cellText = controller.ProgramsList.Item(columnIndex - 1).FormattedDaysToWater
                            Case 2
                                cellText = controller.ProgramsList.Item(columnIndex - 1).NextWaterDate("1/1/1900")
                            Case 3
                                If controller.ProgramsList.Item(columnIndex - 1).IsETProgram Then
                                    cellText = GenericCommManager.I18n.GetString("FRMG_YES_956")
                                Else
                                    cellText = GenericCommManager.I18n.GetString("FRMG_NO_957")
                                End If
                            ' ACC controllers show each program's own seasonal adjust; a
                            ' BController shows the N/A text unless it is an ICC, which shows one
                            ' controller-wide value repeated in every program column.
                            Case 4
                                If TypeOf controller Is ACCController Then
                                    cellText = CType(controller.ProgramsList.Item(columnIndex - 1), ACCProgram).SeasonAdjust & "%"
                                ElseIf TypeOf controller Is BController Then
                                    If controller.ControllerType <> ControllerType_e.ICC Then
                                        cellText = GenericCommManager.I18n.GetString("FRMG_NA_958")
                                    Else
                                        cellText = controller.SeasonAdjust & "%"
                                    End If
                                End If
                            Case 5
                                If TypeOf controller Is ACCController Then
                                    cellText = controller.ProgramsList.Item(columnIndex - 1).ProgramStackOverlapSetting.ToString()
                                Else
                                    cellText = controller.ProgramsList.Item(columnIndex - 1).ProgramStackOverlapSetting.ToString()
                                End If
                            Case 6
                                Dim delay As TimeSpan
                                If TypeOf controller Is ACCController Then
                                    ' StationDelay is read as seconds, so a value of 90 becomes
                                    ' 00:01:30 through TimeSpan.ToString.
                                    delay = TimeSpan.FromSeconds(CType(controller.ProgramsList.Item(columnIndex - 1), ACCProgram).StationDelay)
                                    cellText = delay.ToString()
                                ElseIf TypeOf controller Is BController Then
                                    If controller.ControllerType <> ControllerType_e.ICC Then
                                        cellText = GenericCommManager.I18n.GetString("FRMG_NA_958")
                                    Else
                                        ' For an ICC the delay is the controller's ValveDelay, so
                                        ' every program column shows the same value.
                                        delay = TimeSpan.FromSeconds(CType(controller, BController).ValveDelay)
                                        cellText = delay.ToString()
                                    End If
                                End If
                        End Select
                    End If
                    cellContent = gridCell.AddText()
                    cellContent.AddRichContent(cellText)
                    ' Body text uses the form's font family at size 11, matching the start rows
                    ' below.
                    cellContent.Style.Font = New Gfx.Font(Me.Font.Name, 11)
                Next
            Next

            ' maxStartCount ends as the largest number of non-OFF starts in any single program and
            ' sets how many start rows follow; programs with 2 and 3 active starts give 3 rows.
            For Each program As ProgramBase In controller.ProgramsList
                startCount = 0
                For Each programStart As ControllerEmulation.StartTime In program.ProgramStartTimes
                    If Not programStart.IsOFF() Then
                        startCount += 1
                    End If
                Next
                If startCount > maxStartCount Then
                    maxStartCount = startCount
                End If
            Next

            If maxStartCount > 0 Then
                ' Row n shows the nth active start of each program, so a program with fewer
                ' active starts shows the OFF text. The "Starts" label appears only in
                ' the first row; later rows leave column 0 blank.
                For startIndex As Integer = 0 To maxStartCount - 1
                    gridRow = grid.AddRow()
                    For columnIndex As Integer = 0 To controller.ProgramsList.Count
                        gridCell = gridRow.AddCell()
                        cellPattern.Apply(gridCell)
                        Dim startText As Rpt.Text.IText = gridCell.AddText()
                        startText.Style.Font = New Gfx.Font(Me.Font.Name, 11)
                        If columnIndex = 0 Then
                            If startIndex > 0 Then
                                startText.AddRichContent("")
                            Else
                                startText.AddRichContent(GenericCommManager.I18n.GetString("FRMG_STARTS_959"))
                            End If
                        Else
                            Dim program As ProgramBase = controller.ProgramsList.Item(columnIndex - 1)
                            ' GetActiveStart skips OFF entries, so row n shows the program's nth
                            ' active start even when OFF slots lie between them; once a program
                            ' has no more active starts, Nothing comes back and OFF is printed.
                            Dim programStart As ControllerEmulation.StartTime = GetActiveStart(program, startIndex)
                            If programStart Is Nothing OrElse programStart.IsOFF() Then
                                startText.AddRichContent(GenericCommManager.I18n.GetString("EMUL_OFF_148"))
                            Else
                                startText.AddRichContent(programStart.StartTime)
                                ' Active start cells get a light blue background built from the
                                ' red, green and blue parts of System.Drawing LightBlue.
                                startText.Background = New Rpt.Background(New Gfx.Color(System.Drawing.Color.LightBlue.R, System.Drawing.Color.LightBlue.G, System.Drawing.Color.LightBlue.B))
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            ' An exception stops the grid where it was, is reported, and the caller goes on to the
            ' next report section.
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>Returns the start at the given position among the program's non-OFF starts, or Nothing</summary>
    Private Function GetActiveStart(ByVal program As ProgramBase, ByVal activeIndex As Integer) As ControllerEmulation.StartTime
        ' activeCount counts only the non-OFF starts seen so far, so activeIndex is zero-based
        ' among active starts; with starts OFF, 06:00, OFF, 18:00, index 1 returns 18:00 and index
        ' 2 returns Nothing.
        Dim activeCount As Integer = 0
        For Each programStart As ControllerEmulation.StartTime In program.ProgramStartTimes
            If Not programStart.IsOFF() Then
                If activeCount = activeIndex Then
                    Return programStart
                End If
                activeCount += 1
            End If
        Next
        Return Nothing
    End Function

#End Region

#Region "Menu Commands"

    ''' <summary>Handles the menu commands that the main form processes itself</summary>
    ''' <returns>True if the command was handled</returns>
    Private Function HandleMenuCommand(ByVal command As IMMSCommand, ByVal node As CoreFramework.CommanderTreenode) As Boolean
        ' handled stays False for ControllerReport, Communicate and any unlisted command, so
        ' ExecuteMenuCommand passes those on to CommandHandlers as well; each case sets True as
        ' its last step, so an exception inside a case also returns False.
        Dim handled As Boolean = False
        Try
            Select Case command.Command
                Case IMMSMenuCommand_e.ControllerReport
                    ' The report dialog is created before the node is checked and disposed once
                    ' the case finishes, whether or not the node held a controller.
                    Dim reportForm As New RenvaVio.frmControllerReport()
                    If node.IMMSItem IsNot Nothing Then
                        If TypeOf node.IMMSItem Is ControllerBase Then
                            reportForm.Controller = CType(node.IMMSItem, ControllerBase)
                            reportForm.ShowDialog(GenericCommManager.mdlDeclarations.DocumentReportExportType.PDF)
                            ' Generation uses the controller held by the dialog and runs only when
                            ' the dialog leaves report options set after it closes.
                            If reportForm.ControllerReport IsNot Nothing Then
                                GenerateControllerReport(reportForm.Controller, reportForm.ControllerReport)
                            End If
                        End If
                    End If
                    reportForm.Dispose()

                Case IMMSMenuCommand_e.ViewPrograms
                    DoSelectMenuCommand(GUIMainToolBar_gui.programbutton)
                    handled = True

                Case IMMSMenuCommand_e.ViewOverview
                    DoSelectMenuCommand(GUIMainToolBar_gui.overviewbutton)
                    ' After switching to the overview, the item selected in the left tree is also
                    ' selected and checked in the overview.
                    ovwOverview.SelectAndCheckRelatedNode(ltvLeftTree.IMMSSelected)
                    handled = True

                Case IMMSMenuCommand_e.ViewAlarms
                    DoSelectMenuCommand(GUIMainToolBar_gui.overviewbutton)
                    ' The filters are set so only alarms show and are applied to the overview,
                    ' then the report button is selected before the tree selection is mirrored.
                    _overviewFilters.AlarmFilter = True
                    _overviewFilters.WaterFilter = False
                    _overviewFilters.NonWaterWindowFilter = False
                    _overviewFilters.NotesFilter = False
                    ovwOverview.Filters = _overviewFilters
                    DoSelectMenuCommand(GUIMainToolBar_gui.reportbutton)
                    ovwOverview.SelectAndCheckRelatedNode(ltvLeftTree.IMMSSelected)
                    handled = True

                Case IMMSMenuCommand_e.AlarmInfo
                    ' A previous alarm form is disposed before a new one replaces it, and any
                    ' error while disposing is ignored.
                    If _almForm IsNot Nothing Then
                        Try
                            _almForm.Dispose()
                        Catch ex As Exception
                        End Try
                    End If
                    _almForm = New frmAlarmInfo()
                    _almForm.ShowCustom(CType(command, AlarmCommand), _Priam)
                    handled = True

                Case IMMSMenuCommand_e.ClearAlarms
                    ' Clear the alarms for the controllers at the site or for the single controller
                    If TypeOf CType(command, AlarmCommand).SourceObject Is SiteBase Then
                        ' Pending data is saved first, then one connection from the current
                        ' connection string is opened and reused to clear alarms for every
                        ' controller at the site.
                        SaveDatabase()
                        Using cn As New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                            If cn.State <> ConnectionState.Open Then cn.Open()
                            For Each siteController As ControllerBase In CType(CType(command, AlarmCommand).SourceObject, SiteBase).SiteControllers
                                IMMSSQL2005DBAccess.ClearAlarmsByController(cn, siteController)
                            Next
                        End Using
                    ElseIf TypeOf CType(command, AlarmCommand).SourceObject Is ControllerBase Then
                        ' The single-controller path follows the same order: save, open one
                        ' connection, then clear that controller's alarms.
                        SaveDatabase()
                        Using cn As New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                            If cn.State <> ConnectionState.Open Then cn.Open()
                            Dim cc As ControllerBase = CType(CType(command, AlarmCommand).SourceObject, ControllerBase)
                            IMMSSQL2005DBAccess.ClearAlarmsByController(cn, cc)
                        End Using
                    End If
                    ' The home screen is refreshed after either branch, and also when the alarm
                    ' source is neither a site nor a controller.
                    scrHome.RefreshAfterClearAlarms()
                    handled = True

                Case IMMSMenuCommand_e.ViewSettings
                    ' This needs a node whose IMMSItem is set; a Nothing throws and is caught
                    ' below, leaving the command unhandled. System and Site open tab 1 and
                    ' Controller opens tab 2, while _commandType records which level was chosen.
                    Select Case node.IMMSItem.IMMSType
                        Case IMMSCommandType_e.System
                            _commandType = IMMSCommandType_e.System
                            DoSelectMenuCommand(GUIMainToolBar_gui.programbutton)
                            tabSystemProgramming.Tabs(1).Selected = True
                        Case IMMSCommandType_e.Site
                            _commandType = IMMSCommandType_e.Site
                            DoSelectMenuCommand(GUIMainToolBar_gui.programbutton)
                            tabSiteProgramming.Tabs(1).Selected = True
                        Case IMMSCommandType_e.Controller
                            _commandType = IMMSCommandType_e.Controller
                            ' In home mode the controller path switches through
                            ' DoSelectMenuCommand; otherwise it goes through HandleToolBarClick.
                            If ltvLeftTree.HomeMode Then
                                DoSelectMenuCommand(GUIMainToolBar_gui.programbutton)
                            Else
                                HandleToolBarClick(GUIMainToolBar_gui.programbutton)
                            End If
                            tabControllerProgramming.Tabs(2).Selected = True
                    End Select
                    handled = True

                Case IMMSMenuCommand_e.Add
                    ' Add and Delete run the same three steps in the same order: process the node,
                    ' run the toolbar click, then customise the main toolbar for that button.
                    processControllerAddorDelete(GUIMainToolBar_gui.addbutton, node)
                    HandleToolBarClick(GUIMainToolBar_gui.addbutton)
                    _toolbarmgr.CustomizeMainToolbar(GUIMainToolBar_gui.addbutton)
                    handled = True

                Case IMMSMenuCommand_e.Delete
                    processControllerAddorDelete(GUIMainToolBar_gui.deletebutton, node)
                    HandleToolBarClick(GUIMainToolBar_gui.deletebutton)
                    _toolbarmgr.CustomizeMainToolbar(GUIMainToolBar_gui.deletebutton)
                    handled = True

                Case IMMSMenuCommand_e.Communicate
                    ' Communicate is marked unhandled so it reaches CommandHandlers.
                    handled = False

            End Select
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
        Return handled
    End Function

    ''' <summary>Runs a command published by the right-click menu</summary>
    Private Sub ExecuteMenuCommand(ByVal command As IMMSCommand) Handles _smartMenu.PublishMenuCommand
        ' The menu's node is stored in _commanderTreeNode before any handling, so later handlers
        ' see the node the menu was opened on.
        Dim node As CoreFramework.CommanderTreenode = _smartMenu.CommanderNode
        _commanderTreeNode = node

        ' Commands the form does not handle go on only when a node exists. FlowDetail shows the
        ' flow summary report and sets it up with the node's item as an ACCController. Every other
        ' command goes to CommandHandlers with HandleMenuToolbarCommand_ as its callback.
        If Not HandleMenuCommand(command, node) AndAlso node IsNot Nothing Then
            If command.Command = IMMSMenuCommand_e.FlowDetail Then
                DisplayFlowSummaryReport()
                ctlACCFlowSummaryReport1.InitializeForFlowDetail(CType(node.IMMSItem, ACCController))
            Else
                CommandHandlers.ExecuteCommand(command, _Priam, node, New CommandHandlers.CommandCallback(AddressOf HandleMenuToolbarCommand_), True, ControllerType_e.None, "", 0)
            End If
        End If

        ' This step runs whether or not the command was handled above.
        Select Case command.Command
            Case IMMSMenuCommand_e.AddSite, IMMSMenuCommand_e.AddController
                ' After an add, the builder's new item, when one exists, is selected in the left
                ' tree.
                Dim newItem As Object = SiteControllerBuilder.NewItem
                If newItem IsNot Nothing Then
                    ltvLeftTree.SelectNewAddedItem(SiteControllerBuilder.NewItem)
                End If
            Case IMMSMenuCommand_e.DeleteSite, IMMSMenuCommand_e.DeleteController
                ' The node is removed from the tree only when the last confirmation dialog was
                ' answered Yes.
                If CommandHandlers.LastDialogResult = DialogResult.Yes Then
                    RemoveDeletedNode(node)
                End If
        End Select
    End Sub

#End Region

End Class
