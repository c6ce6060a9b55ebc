' Shows a modal dialog that lists one day's overview in a single list view: irrigation events,
' alarms, non-water windows or notes, chosen by the runtime type of DataSource. The caller
' constructs the form with an AnalysisManager and the day, assigns DataSource, then shows it. The
' Load handler calls ImportListviewItems, which builds the columns, runs one Load*ListView
' function that adds the rows and fills the summary labels, keeps the returned print items in
' m_PreparedListToPrint2, and switches the summary panel. The Print button later turns
' m_overviewReportType into column descriptors through PrepareList and hands both lists to the
' report printer control. Option Compare Text makes the string = comparisons in this file ignore
' case.
Option Compare Text

Imports System.Data.SqlClient
Imports ControllerEmulation
Imports System.Globalization
Imports IMSCore
Imports Infragistics.Win.UltraWinGrid
Imports CObjCommon
Imports IMMSACC.ACCObjects
Imports GenericCommManager
''' <summary>
''' ImportListviewItems resets the items, the columns and the row count, but m_flTotalFlow and
''' m_maxTotalColumnPixels keep adding if it runs again. In the shown code it runs only from the
''' Load handler.
''' </summary>
Public Class frmDisplayList

    Public Event NoteAdded(ByVal sender As Object, ByVal noteRef As Object)

    ''' <summary>
    ''' Stores the manager and the day but no list content. DataSource must be assigned before the
    ''' form loads, because only frmDisplayList_Load triggers ImportListviewItems. An exception here
    ''' goes to _exceptionHandler instead of escaping, so the form can still be created with some of
    ''' these values unset.
    ''' </summary>
    Public Sub New(ByVal analysisMGR As IMSCore.AnalysisManager, ByVal cellDT As DateTime)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try

            Me.m_analysisMgr = analysisMGR

            ' Starts as Cancel, so closing the window without pressing a button reports Cancel.
            ' btnOK_Click and btnDelete_Click replace it with OK.
            Me.DialogResult = DialogResult.Cancel

            Me.CellDate = cellDT

            ' The label gets the culture's short date form of the day, so any time part of cellDT
            ' is not shown. The emulated irrigation loader also ignores that time part, because it
            ' compares days with DateValue.
            Me.lblReportDateValue.Text = cellDT.ToShortDateString
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' ImportListviewItems picks one of the first four values from the type of DataSource. NONE is
    ''' the starting value and stays set when DataSource matches no known type; PrepareList then
    ''' returns False, so printing does nothing. UpdateDisplayForOverViewReportType handles Notes
    ''' and NONE through the same Else case.
    ''' </summary>
    Enum OverviewReportType
        Irrigation = 0
        Alarms = 1
        NonWaterWindows = 2
        Notes = 3

        NONE = 10
    End Enum

#Region " Handles "
    ''' <summary>
    ''' Shared by every handler and method in the form. Each Catch passes the exception here with
    ''' True instead of rethrowing, so a failing step ends that method, and the Functions return
    ''' their default value: Nothing, or False for PrepareList.
    ''' </summary>
    Dim _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("frmDisplayList")
    ''' <summary>
    ''' Column descriptors handed to the report printer. ImportListviewItems replaces them with an
    ''' empty set, and PrepareList rebuilds them from scratch on every print.
    ''' </summary>
    Private mcol_SiteInfoColsForPrinting As ControllerEmulation.ColInfoCollection
#End Region

    ''' <summary>
    ''' Backing store for DataSource. Its runtime type alone decides which report the form builds.
    ''' </summary>
    Private mobj_Datasource As Object
    Private m_cellDT As DateTime
    ''' <summary>
    ''' Row counter for whichever report is loaded, not only non-water windows. The alarm, emulated
    ''' irrigation and non-water window loaders add one per row, the historical loader adds every
    ''' table's row count up front, and the notes loader leaves it alone. ImportListviewItems resets
    ''' it to 0.
    ''' </summary>
    Private m_nonWWCount As Integer
    ''' <summary>
    ''' Sum of the already rounded per-row flows from both irrigation loaders. It is held as a
    ''' Single and shown rounded to one decimal in lblTotalFlowValue.
    ''' </summary>
    Private m_flTotalFlow As Single
    ''' <summary>
    ''' The header that currently carries the two-character sort arrow. It is Nothing until the
    ''' first column click, and lvwInformation_ColumnClick relies on its text starting with that
    ''' prefix whenever it is set.
    ''' </summary>
    Private m_columnHeaderSortedBy As ColumnHeader
    ''' <summary>
    ''' Grows by each notes column width as the notes columns are added: 125 + 125 + 300 = 550 on
    ''' one load.
    ''' </summary>
    Private m_maxTotalColumnPixels As Integer
    ''' <summary>
    ''' Set on each selection change from the selected row's Tag. TryCast leaves it Nothing when the
    ''' Tag is not a Note, as in the irrigation views.
    ''' </summary>
    Private mobj_SelectedNote As CoreFramework.Note
    ''' <summary>
    ''' Set to True only by btnOK_Click, just before the dialog closes with OK.
    ''' </summary>
    Private m_isEdit As Boolean = False
    ''' <summary>
    ''' True only when the user answers Yes to the confirmation in btnDelete_Click. The dialog
    ''' result is OK for either answer.
    ''' </summary>
    Private m_isDelete As Boolean = False
    ''' <summary>
    ''' Print rows for the alarm report. Each LoadAlarmListView call replaces it with a new
    ''' collection and returns it as its result.
    ''' </summary>
    Private m_AlarmPrintReportItem As ControllerEmulation.AlarmPrintReportItems
    ''' <summary>
    ''' Print rows returned by the active Load*ListView function. It is Nothing when that function
    ''' failed or did not match, and btnPrint_Click prints only when it holds at least one item.
    ''' </summary>
    Private m_PreparedListToPrint2 As System.Collections.IList
    ''' <summary>
    ''' Set by ImportListviewItems and read by PrepareList, so the print columns follow the list
    ''' that was built.
    ''' </summary>
    Private m_overviewReportType As OverviewReportType = OverviewReportType.NONE
    ''' <summary>
    ''' LoadIrrigationListViewHistorical uses it to look controllers up by ID. It is set by the
    ''' constructor or through the AnalysisMGR property.
    ''' </summary>
    Private m_analysisMgr As AnalysisManager

#Region "Properties"
    ''' <summary>
    ''' Meaningful only in the notes view after a row has been selected. Read it after ShowDialog
    ''' returns, together with IsEdit or IsDelete.
    ''' </summary>
    Public ReadOnly Property SelectedNote() As CoreFramework.Note
        Get
            Return Me.mobj_SelectedNote
        End Get
    End Property
    Public ReadOnly Property IsEdit() As Boolean
        Get
            Return m_isEdit
        End Get
    End Property
    Public ReadOnly Property IsDelete() As Boolean
        Get
            Return m_isDelete
        End Get
    End Property
    ''' <summary>
    ''' Read through SystemObject for controller lookup and the system flow unit. Replacing it after
    ''' the form has loaded does not change rows already built.
    ''' </summary>
    Public Property AnalysisMGR() As AnalysisManager
        Get
            Return Me.m_analysisMgr

        End Get
        Set(ByVal Value As AnalysisManager)
            Me.m_analysisMgr = Value
        End Set
    End Property
    ''' <summary>
    ''' LoadIrrigationListView keeps only events whose band RunDate falls on this calendar day. The
    ''' historical loader does not filter by it.
    ''' </summary>
    Public Property CellDate() As DateTime
        Get
            Return m_cellDT
        End Get
        Set(ByVal Value As DateTime)
            m_cellDT = Value
        End Set
    End Property

#End Region
#Region "Functions"
    ''' <summary>
    ''' Rebuilds the list from scratch: it clears rows and columns, resets the row count and the
    ''' print columns, then checks DataSource against five types in a fixed order and runs the
    ''' matching column set and loader. Each branch sets m_overviewReportType before loading, so
    ''' PrepareList knows which print layout to build. If DataSource is Nothing or matches none of
    ''' the types, the list stays empty and the report type keeps its earlier value, which is NONE
    ''' on the first call.
    ''' </summary>
    Private Sub ImportListviewItems()

        Try
            Me.lvwInformation.Items.Clear()

            Me.lvwInformation.Columns.Clear()

            Me.m_nonWWCount = 0

            Me.mcol_SiteInfoColsForPrinting = New ControllerEmulation.ColInfoCollection

            Me.mcol_SiteInfoColsForPrinting.AutoFitColumns = True

            ' Delete and Cancel are hidden for every report; only the notes branch shows them
            ' again.
            If Not Me.DataSource Is Nothing Then
                Me.btnDelete.Visible = False
                Me.btnCancel.Visible = False
                ' Emulated irrigation: each band holds sub events, which LoadIrrigationListView
                ' flattens and filters by CellDate.
                If TypeOf Me.DataSource Is ControllerEmulation.StartTimeProgramBands Then

                    Me.m_overviewReportType = OverviewReportType.Irrigation

                    ' Nine headings whose positions match the nine values LoadIrrigationListView
                    ' puts in each row. They also match the nine keys of the irrigation case in
                    ' PrepareList, which copies these widths by index, so reordering one of the
                    ' three means reordering all of them.
                    Dim a_colInfo As String() = New String() {I18n.GetString("CTLL_SITE_271"), I18n.GetString("CTLL_CONTROL_272"), I18n.GetString("FRMA_STATION_871"), I18n.GetString("CTLA_DATE_1266"), I18n.GetString("FORM_STARTTI_62"), I18n.GetString("FRMD_DURATIO_1788"), I18n.GetString("CTLA_PROGRAM_1213"), I18n.GetString("FRMD_TOTALFL_1785"), I18n.GetString("FRMD_FLOWUNI_1789")}
                    Dim i As Integer = 0
                    For Each colinfo As String In a_colInfo
                        Dim colHdr As New ColumnHeader
                        ' Widths by position: column 0 is 100 pixels and left aligned, columns 1
                        ' and 6 are 130, column 8 is 82, and the rest are 75. That gives 100 + 130
                        ' + 5 × 75 + 130 + 82 = 817 pixels for the nine columns.
                        Select Case i
                            Case 0
                                colHdr.TextAlign = HorizontalAlignment.Left
                                colHdr.Width = 100
                            Case 1
                                colHdr.Width = 130
                                colHdr.TextAlign = HorizontalAlignment.Center
                            Case 6
                                colHdr.Width = 130
                                colHdr.TextAlign = HorizontalAlignment.Center
                            Case 8
                                colHdr.Width = 82
                                colHdr.TextAlign = HorizontalAlignment.Center
                            Case Else
                                colHdr.Width = 75
                                colHdr.TextAlign = HorizontalAlignment.Center
                        End Select
                        colHdr.Text = colinfo

                        Me.lvwInformation.Columns.Add(colHdr)
                        i += 1
                    Next
                    ' The loader fills the rows, the count and the flow labels. Its returned print
                    ' list is stored before the summary panel is switched.
                    Me.m_PreparedListToPrint2 = LoadIrrigationListView
                    UpdateDisplayForOverViewReportType(OverviewReportType.Irrigation)
                ElseIf TypeOf Me.DataSource Is DataSet Then

                    Me.m_overviewReportType = OverviewReportType.Irrigation

                    Dim a_colInfo As String() = New String() {I18n.GetString("CTLL_SITE_271"), I18n.GetString("CTLL_CONTROL_272"), I18n.GetString("FRMA_STATION_871"), I18n.GetString("CTLA_DATE_1266"), I18n.GetString("FORM_STARTTI_62"), I18n.GetString("FRMD_DURATIO_1788"), I18n.GetString("CTLA_PROGRAM_1213"), I18n.GetString("FRMD_TOTALFL_1785"), I18n.GetString("FRMD_FLOWUNI_1789")}
                    Dim iInit As Integer = 0
                    For Each colinfo As String In a_colInfo
                        Dim colHdr As New ColumnHeader
                        Select Case iInit
                            Case 0
                                colHdr.TextAlign = HorizontalAlignment.Left
                                colHdr.Width = 100
                            Case 1
                                colHdr.Width = 130
                                colHdr.TextAlign = HorizontalAlignment.Center
                            Case 6
                                colHdr.Width = 130
                                colHdr.TextAlign = HorizontalAlignment.Center
                            Case 8
                                colHdr.Width = 82
                                colHdr.TextAlign = HorizontalAlignment.Center
                            Case Else
                                colHdr.Width = 75
                                colHdr.TextAlign = HorizontalAlignment.Center
                        End Select
                        colHdr.Text = colinfo

                        Me.lvwInformation.Columns.Add(colHdr)
                        iInit += 1
                    Next
                    Me.m_PreparedListToPrint2 = LoadIrrigationListViewHistorical

                    UpdateDisplayForOverViewReportType(OverviewReportType.Irrigation)

                ElseIf TypeOf Me.DataSource Is IMMSControlsSupport.AlarmsList Then
                    Me.m_overviewReportType = OverviewReportType.Alarms
                    Dim a_colInfo As String() = New String() {I18n.GetString("CTLL_SITE_271"), I18n.GetString("CTLL_CONTROL_272"), I18n.GetString("CTLH_ADDRESS_1552"), I18n.GetString("CTLA_PROGRAM_1213"), I18n.GetString("FORM_STARTTI_62"), I18n.GetString("FRMD_RESPONS_1790"), I18n.GetString("CTCO_DESCRIP_241"), I18n.GetString("ALAR_REASON_843"), I18n.GetString("FORM_MODE_94")}
                    Dim i As Integer = 0
                    For Each colinfo As String In a_colInfo
                        Dim colHdr As New ColumnHeader
                        ' These widths are provisional: once the rows are added, LoadAlarmListView
                        ' resets every column to an equal share of the list width.
                        Select Case i
                            Case 0
                                colHdr.TextAlign = HorizontalAlignment.Left
                                colHdr.Width = 100
                            Case 1
                                colHdr.Width = 125
                            Case Else
                                colHdr.Width = 75
                        End Select
                        colHdr.TextAlign = HorizontalAlignment.Center
                        colHdr.Text = colinfo

                        Me.lvwInformation.Columns.Add(colHdr)
                        i += 1
                    Next
                    ' The columns must exist before this call, since LoadAlarmListView divides the
                    ' list width by the column count.
                    Me.m_PreparedListToPrint2 = LoadAlarmListView
                    UpdateDisplayForOverViewReportType(OverviewReportType.Alarms)

                ElseIf TypeOf Me.DataSource Is IMMSControlsSupport.NonWaterWindowsList Then
                    Me.m_overviewReportType = OverviewReportType.NonWaterWindows
                    Dim a_colInfo As String() = New String() {I18n.GetString("FRMD_LEVEL_1791"), I18n.GetString("FRMC_NAME_294"), I18n.GetString("FORM_STARTTI_62"), I18n.GetString("CTLO_ENDTIME_1559"), I18n.GetString("FRMD_REPEAT_1792"), I18n.GetString("TOOL_NOTES_1126")}
                    Dim i As Integer = 0
                    For Each colinfo As String In a_colInfo
                        Dim colHdr As New ColumnHeader
                        Select Case i
                            Case 0
                                colHdr.TextAlign = HorizontalAlignment.Left
                                colHdr.Width = 100
                            Case 1
                                colHdr.Width = 125
                            Case Else
                                colHdr.Width = 75
                        End Select
                        colHdr.TextAlign = HorizontalAlignment.Center
                        colHdr.Text = colinfo

                        Me.lvwInformation.Columns.Add(colHdr)
                        i += 1
                    Next
                    Me.m_PreparedListToPrint2 = LoadNonWWListView
                    UpdateDisplayForOverViewReportType(OverviewReportType.NonWaterWindows)
                ElseIf TypeOf Me.DataSource Is CoreFramework.NotesList Then
                    Me.m_overviewReportType = OverviewReportType.Notes
                    Dim a_colInfo As String() = New String() {I18n.GetString("FRMD_DATECRE_1793"), I18n.GetString("CTLH_TYPE_1485"), I18n.GetString("TOOL_NOTES_1126")}
                    Dim i As Integer = 0
                    For Each colinfo As String In a_colInfo
                        Dim colHdr As New ColumnHeader
                        Select Case i
                            Case 0
                                colHdr.TextAlign = HorizontalAlignment.Left
                                colHdr.Width = 125
                            Case 1
                                colHdr.Width = 125
                            Case Else
                                colHdr.Width = 300
                        End Select
                        colHdr.TextAlign = HorizontalAlignment.Center
                        colHdr.Text = colinfo

                        Me.lvwInformation.Columns.Add(colHdr)
                        m_maxTotalColumnPixels += colHdr.Width
                        i += 1
                    Next

                    ' The notes view has no summary, so the whole bottom-left area is hidden. The
                    ' OK button takes the text of the FRMC_EDIT_327 resource key.
                    Me.pnlBottomLeft.Visible = False
                    Me.btnOK.Text = I18n.GetString("FRMC_EDIT_327")
                    ' Delete and Cancel are moved to the vertical position of OK so the three
                    ' buttons line up.
                    Me.btnDelete.Top = Me.btnOK.Top
                    Me.btnCancel.Top = Me.btnOK.Top

                    Me.btnDelete.Visible = True
                    Me.btnCancel.Visible = True
                    ' Both actions stay disabled until lvwInformation_StateChanged or
                    ' ReturnSelectedLvwItem finds a selected row.
                    Me.btnDelete.Enabled = False
                    Me.btnOK.Enabled = False

                    ' LoadNoteListView stores each Note in its row's Tag, which is how the
                    ' selection handler gets SelectedNote back.
                    Me.m_PreparedListToPrint2 = LoadNoteListView
                    UpdateDisplayForOverViewReportType(OverviewReportType.Notes)
                End If

            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the window title and shows at most one of the three summary panels, sized to
    ''' pnlBottomLeft and placed at (0, 0) in its container; the other two are hidden. Any value
    ''' other than Irrigation, Alarms or NonWaterWindows, including NONE, gets the notes title and
    ''' hides all three panels.
    ''' </summary>
    Private Sub UpdateDisplayForOverViewReportType(ByVal reportType As OverviewReportType)
        Try
            Select Case reportType
                Case OverviewReportType.Irrigation

                    Me.Text = I18n.GetString("FRMD_IRRIGAT_1794")


                    Me.pnlNonWaterWindowSummary.Visible = False
                    Me.pnlAlarmSummary.Visible = False

                    Me.pnlIrrigationSummary.Location = New Drawing.Point(0, 0)

                    Me.pnlIrrigationSummary.Width = Me.pnlBottomLeft.Width
                    Me.pnlIrrigationSummary.Height = Me.pnlBottomLeft.Height

                    Me.pnlIrrigationSummary.Visible = True

                Case OverviewReportType.Alarms
                    Me.Text = I18n.GetString("FRMD_ALARMSU_1795")

                    Me.pnlNonWaterWindowSummary.Visible = False
                    Me.pnlIrrigationSummary.Visible = False

                    Me.pnlAlarmSummary.Location = New Drawing.Point(0, 0)

                    Me.pnlAlarmSummary.Width = Me.pnlBottomLeft.Width
                    Me.pnlAlarmSummary.Height = Me.pnlBottomLeft.Height

                    Me.pnlAlarmSummary.Visible = True

                Case OverviewReportType.NonWaterWindows
                    Me.Text = I18n.GetString("FRMD_NONWATE_1796")

                    Me.pnlAlarmSummary.Visible = False
                    Me.pnlIrrigationSummary.Visible = False

                    Me.pnlNonWaterWindowSummary.Location = New Drawing.Point(0, 0)

                    Me.pnlNonWaterWindowSummary.Width = Me.pnlBottomLeft.Width
                    Me.pnlNonWaterWindowSummary.Height = Me.pnlBottomLeft.Height

                    Me.pnlNonWaterWindowSummary.Visible = True
                Case Else
                    Me.Text = I18n.GetString("FRMD_NOTESUM_1797")

                    Me.pnlAlarmSummary.Visible = False
                    Me.pnlIrrigationSummary.Visible = False
                    Me.pnlNonWaterWindowSummary.Visible = False

            End Select

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try


    End Sub
    ''' <summary>
    ''' Builds one row and one print item per non-water window, taking the level and name from the
    ''' type of DeviceRef. It returns Nothing when DataSource is not a NonWaterWindowsList or when
    ''' any window throws. In that case the rows already added stay in the list, but btnPrint_Click
    ''' finds nothing to print.
    ''' </summary>
    Private Function LoadNonWWListView() As System.Collections.IList

        Try
            If TypeOf Me.DataSource Is IMMSControlsSupport.NonWaterWindowsList Then
                Dim nonWWList As IMMSControlsSupport.NonWaterWindowsList = CType(Me.DataSource, IMMSControlsSupport.NonWaterWindowsList)
                Dim printItems As New ControllerEmulation.NonWWPrintReportItems
                For Each nonWW As CoreFramework.NonWaterWindow In nonWWList

                    Dim blnIsAccProg As Boolean = False

                    Dim lvItem As ListViewItem
                    Dim strSiteController As String
                    Dim strName As String
                    Dim strWWLevel As String
                    ' Checked in this order: system, site, controller. Any other DeviceRef is
                    ' taken to be a program window and cast to NonWaterWindowACC. CType throws on
                    ' anything else, which ends the whole load through the outer Catch.
                    If TypeOf nonWW.DeviceRef Is CoreFramework.IMMSSystem Then
                        strName = DirectCast(nonWW.DeviceRef, CoreFramework.IMMSSystem).SystemName
                        strWWLevel = I18n.GetString("FRMV_SYSTEM_1078")

                    ElseIf TypeOf nonWW.DeviceRef Is CoreFramework.SiteBase Then
                        strName = DirectCast(nonWW.DeviceRef, CoreFramework.SiteBase).FullName
                        strWWLevel = I18n.GetString("CTLL_SITE_271")
                    ElseIf TypeOf nonWW.DeviceRef Is CoreFramework.ControllerBase Then
                        strName = DirectCast(nonWW.DeviceRef, CoreFramework.ControllerBase).FullName
                        strWWLevel = I18n.GetString("CTLL_CONTROL_272")
                    Else
                        Dim theNote As CoreFramework.NonWaterWindowACC = CType(nonWW, CoreFramework.NonWaterWindowACC)
                        Dim theProg As CoreFramework.ProgramBase = theNote.Program
                        ' A program with an empty name is shown as the program heading followed by
                        ' its letter; otherwise its own ProgramName is used.
                        If Len(theProg.ProgramName) = 0 Then
                            strName = I18n.GetString("CTLA_PROGRAM_1213") & " " & theProg.ProgramLetter
                            strSiteController = "PROGRAM " & I18n.GetNextProgramIndex + (theProg.ProgramIndex - 1)
                        Else
                            strName = theProg.ProgramName
                            strSiteController = theProg.SafeName
                        End If
                        ' Marks program-level windows, so only their time of day is shown below.
                        blnIsAccProg = True
                        strWWLevel = I18n.GetString("FRMD_ACCPROG_1799")
                    End If
                    lvItem = New ListViewItem(strWWLevel)

                    Dim repItem As New ControllerEmulation.NonWWPrintReportItem

                    repItem.Level = strWWLevel
                    repItem.Name = strName

                    lvItem.SubItems.Add(strName)
                    ' Program windows show StartTime and EndTime as short times. The other levels
                    ' use the full DateTime ToString text, which includes the date in the current
                    ' culture.
                    If blnIsAccProg Then
                        lvItem.SubItems.Add(nonWW.StartTime.ToShortTimeString)
                        lvItem.SubItems.Add(nonWW.EndTime.ToShortTimeString)

                        repItem.StartTime = nonWW.StartTime.ToShortTimeString
                        repItem.EndTime = nonWW.EndTime.ToShortTimeString
                    Else
                        lvItem.SubItems.Add(nonWW.StartTime.ToString)
                        lvItem.SubItems.Add(nonWW.EndTime.ToString)

                        repItem.StartTime = nonWW.StartTime.ToString
                        repItem.EndTime = nonWW.EndTime.ToString

                    End If

                    ' A RepeatType outside these five cases leaves strRepeatType as Nothing in
                    ' both the row and the print item.
                    Dim strRepeatType As String
                    Select Case nonWW.RepeatType
                        Case CoreFramework.NonWaterWindow.RepeatType_rt.Anually
                            strRepeatType = I18n.GetString("FRMD_ANUALLY_1800")
                        Case CoreFramework.NonWaterWindow.RepeatType_rt.DAILY
                            strRepeatType = I18n.GetString("FRMD_DAILY_1801")
                        Case CoreFramework.NonWaterWindow.RepeatType_rt.MONTHLY
                            strRepeatType = I18n.GetString("FRMD_MONTHLY_1802")
                        Case CoreFramework.NonWaterWindow.RepeatType_rt.ONCE
                            strRepeatType = I18n.GetString("FRMD_ONCE_1803")

                        Case CoreFramework.NonWaterWindow.RepeatType_rt.WEEKLY
                            strRepeatType = I18n.GetString("FRMD_WEEKLY_1804")
                    End Select

                    repItem.Repeat = strRepeatType
                    repItem.Note = nonWW.Note
                    lvItem.SubItems.Add(strRepeatType)
                    lvItem.SubItems.Add(nonWW.Note)

                    Me.lvwInformation.Items.Add(lvItem)
                    printItems.Add(repItem)
                    ' Counted once per window, so the label below shows how many windows are
                    ' listed.
                    Me.m_nonWWCount += 1

                Next
                Me.lblTotalNonWaterWindowCount.Text = CStr(Me.m_nonWWCount)
                Return printItems
            End If
        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Fills the notes list and returns the matching print items; each row's Tag keeps the Note
    ''' object for selection. DirectCast throws when DataSource is not a NotesList, and the Catch
    ''' then returns Nothing. An empty list returns an empty collection, which btnPrint_Click treats
    ''' as nothing to print.
    ''' </summary>
    Private Function LoadNoteListView() As System.Collections.IList

        Try


            Dim objNoteList As CoreFramework.NotesList = DirectCast(DataSource, CoreFramework.NotesList)
            Me.lvwInformation.Items.Clear()
            Dim printItems As New ControllerEmulation.NotePrintItems
            If objNoteList.Count > 0 Then
                For Each objNote As CoreFramework.Note In objNoteList

                    Dim printItem As New ControllerEmulation.NotePrintItem

                    ' The first column is NoteDate converted to text by VB's implicit
                    ' Date-to-String rules. The print item below uses only the short date.
                    Dim lvItem As New ListViewItem(objNote.NoteDate)
                    lvItem.Tag = objNote
                    ' The raw enum member name goes to the printed report, while the list shows
                    ' the translated text chosen below. A Recurrence outside the four cases leaves
                    ' strRecurrence as Nothing in the list.
                    Dim str As String = System.Enum.GetName(GetType(IMMSEnums.EnumNoteRecurrence), objNote.Recurrence)
                    Dim strRecurrence As String
                    Select Case objNote.Recurrence
                        Case IMMSEnums.EnumNoteRecurrence.MONTHLY
                            strRecurrence = I18n.GetString("FRMD_MONTHLY_1802")
                        Case IMMSEnums.EnumNoteRecurrence.ONCE
                            strRecurrence = I18n.GetString("FRMD_ONCE_1803")
                        Case IMMSEnums.EnumNoteRecurrence.WEEKLY
                            strRecurrence = I18n.GetString("FRMD_WEEKLY_1804")
                        Case IMMSEnums.EnumNoteRecurrence.YEARLY
                            strRecurrence = I18n.GetString("FRMN_YEARLY_1873")
                    End Select
                    lvItem.SubItems.Add(strRecurrence)
                    lvItem.SubItems.Add(objNote.NoteMessage)
                    Me.lvwInformation.Items.Add(lvItem)

                    printItem.Date = objNote.NoteDate.ToShortDateString
                    printItem.Recurrence = str
                    printItem.Message = objNote.NoteMessage
                    printItems.Add(printItem)

                Next
            End If
            Return printItems
        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)
        End Try

    End Function
    ''' <summary>
    ''' Scans every row and returns the last selected one. It returns Nothing when no row is
    ''' selected or when an exception is handled. As a side effect it enables OK and Delete whenever
    ''' it finds a selected row, as lvwInformation_StateChanged also does.
    ''' </summary>
    Public Function ReturnSelectedLvwItem() As ListViewItem

        Try
            Dim returnValue As ListViewItem

            If Me.lvwInformation.Items.Count > 0 Then
                Dim i As Integer
                For i = 0 To Me.lvwInformation.Items.Count - 1
                    If Me.lvwInformation.Items(i).Selected = True Then
                        Me.btnOK.Enabled = True
                        Me.btnDelete.Enabled = True
                        returnValue = Me.lvwInformation.Items.Item(i)
                    End If
                Next

            End If
            Return returnValue

        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Adds one row and one print item per alarm, then makes all columns the same width. ACC alarms
    ''' take their detail columns from AlarmACC, and other alarms get "-----" in those columns. The
    ''' cast and the locals sit before the Try, so a DataSource that is not an AlarmsList throws out
    ''' to ImportListviewItems, whose own Catch handles it.
    ''' </summary>
    Private Function LoadAlarmListView() As System.Collections.IList


        Dim theList As IMMSControlsSupport.AlarmsList = DirectCast(DataSource, IMMSControlsSupport.AlarmsList)
        Dim siteCulture As New System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        Dim theItem As ListViewItem
        Dim alarmDT As Date
        Dim response, description, mode As String
        Dim theAlarm As CoreFramework.Alarm
        Dim strSite, strController, strAddress, strReason As String
        ' The culture's short date pattern plus its long time pattern, used to round-trip ACC
        ' alarm times for printing.
        Dim strFormat As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern

        Try

            m_AlarmPrintReportItem = New ControllerEmulation.AlarmPrintReportItems

            For Each theAlarm In theList
                ' Each alarm must reach a Controller that has a Site. A Nothing anywhere in this
                ' chain throws and ends the load at that alarm, keeping the earlier rows.
                strSite = "(" & IMSCore.IMMSTools.LocalIDFormat(theAlarm.Controller.Site.LocalID) & ") " & theAlarm.Controller.Site.SiteName
                If TypeOf theAlarm Is CoreFramework.AlarmACC Then

                    Dim aprogStr As String


                    ' A failure reading the program name only replaces it with "-----", so an
                    ' alarm with a bad program still gets a row.
                    Try
                        aprogStr = CType(theAlarm, CoreFramework.AlarmACC).DisplayProgramName
                    Catch ex As Exception
                        aprogStr = "-----"
                    End Try

                    alarmDT = CType(theAlarm, CoreFramework.AlarmACC).EventDate_ACC
                    ' ACC alarms have no response value, so the placeholder is shown in both the
                    ' list and the printout.
                    response = "-----"

                    description = CType(theAlarm, CoreFramework.AlarmACC).DescriptionText
                    strReason = CType(theAlarm, CoreFramework.AlarmACC).ReasonText
                    mode = CType(theAlarm, CoreFramework.AlarmACC).ModeText
                    strAddress = CType(theAlarm, CoreFramework.AlarmACC).DisplayAddress
                    theItem = New ListViewItem(strSite)
                    ' Under Option Compare Text this match ignores case. When the response equals
                    ' the ALAR_SHUTDOW_838 text, the controller column shows the ALAR_ALL_839 text
                    ' instead of one controller's name.
                    If response = I18n.GetString("ALAR_SHUTDOW_838") Then
                        strController = I18n.GetString("ALAR_ALL_839")
                    Else
                        strController = theAlarm.Controller.FullName
                    End If

                    theItem.SubItems.Add(strController)
                    theItem.SubItems.Add(strAddress)
                    theItem.SubItems.Add(aprogStr)
                    ' The Date is added as text by implicit conversion in the current culture.
                    theItem.SubItems.Add(alarmDT)
                    theItem.SubItems.Add(response)
                    theItem.SubItems.Add(description)
                    theItem.SubItems.Add(strReason)
                    theItem.SubItems.Add(mode)

                    Dim newItem As New AlarmPrintReportItem

                    newItem.Site = strSite
                    newItem.Controller = strController
                    ' Formatting through strFormat and parsing back drops anything finer than the
                    ' pattern shows, such as milliseconds: 10:15:30.750 prints as 10:15:30.
                    ' Non-ACC alarms below keep AlarmDate unchanged.
                    newItem.StartTime = CDate(Format(alarmDT, strFormat))
                    newItem.Response = response
                    newItem.Reason = strReason
                    newItem.Mode = mode
                    newItem.Description = description
                    newItem.Program = aprogStr
                    m_AlarmPrintReportItem.Add(newItem)

                Else
                    alarmDT = theAlarm.AlarmDate
                    ' Non-ACC alarms pass response and description to the shared alarm helper
                    ' along with the alarm type and controller. AlarmDescriptionString for the
                    ' same type is then appended to the description.
                    ValviRex.mdlShared.GetAlarmData(response, description, theAlarm.AlarmType, theAlarm.Controller)

                    theItem = New ListViewItem(strSite)

                    If response = I18n.GetString("ALAR_SHUTDOW_838") Then
                        strController = I18n.GetString("ALAR_ALL_839")
                    Else
                        strController = theAlarm.Controller.FullName
                    End If


                    description = description & ValviRex.mdlShared.AlarmDescriptionString(theAlarm.AlarmType)

                    theItem.SubItems.Add(strController)
                    ' Address, program, reason and mode are not known for these alarms, so "-----"
                    ' keeps the nine values aligned with the nine columns.
                    theItem.SubItems.Add("-----")
                    theItem.SubItems.Add("-----")
                    theItem.SubItems.Add(alarmDT)
                    theItem.SubItems.Add(response)
                    theItem.SubItems.Add(description)
                    theItem.SubItems.Add("-----")
                    theItem.SubItems.Add("-----")

                    Dim newItem As New AlarmPrintReportItem
                    newItem.Site = strSite
                    newItem.Controller = strController
                    newItem.StartTime = alarmDT
                    newItem.Response = response
                    newItem.Description = description
                    newItem.Program = "-----"
                    newItem.Reason = "-----"
                    newItem.Mode = "-----"
                    m_AlarmPrintReportItem.Add(newItem)

                End If
                Me.lvwInformation.Items.Add(theItem)
                ' Counted once per alarm for lblAlarmCount.
                Me.m_nonWWCount += 1

            Next
            ' Each column gets the list width divided by the column count, rounded to an Integer.
            ' A 900-pixel list with 9 columns gives 100 each; a 905-pixel list gives 100.56, which
            ' rounds to 101. With no columns, the loop below does nothing.
            Dim columnWidth As Integer
            If Me.lvwInformation.Columns.Count <> 0 Then
                columnWidth = (Me.lvwInformation.Width / (Me.lvwInformation.Columns.Count))
            End If

            For Each column As ColumnHeader In Me.lvwInformation.Columns
                column.Width = columnWidth
            Next

            Me.lblAlarmCount.Text = CStr(Me.m_nonWWCount)
            Return m_AlarmPrintReportItem
        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Builds mcol_SiteInfoColsForPrinting for the current report type. Each column gets a
    ''' descriptor with a key, a caption, a position, the width of the list column at the same
    ''' index, and a date format where needed. It returns False when the type is NONE or when an
    ''' exception is handled, and either stops btnPrint_Click.
    ''' </summary>
    Private Function PrepareList() As Boolean
        Try
            Me.mcol_SiteInfoColsForPrinting = New ControllerEmulation.ColInfoCollection

            Dim siteCulture As New System.Globalization.CultureInfo(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            ' The same short date plus long time pattern as the alarm loader, applied to the date
            ' columns of every report.
            Dim strDateFormat As String = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern

            Dim retVal As Boolean = True

            If Me.m_overviewReportType = OverviewReportType.NONE Then
                '
                '   Clearly, inability to identify the view, would be a ProgrammingLogic error.
                '
                retVal = False
            Else


                Select Case Me.m_overviewReportType


                    Case OverviewReportType.Alarms

                        ' The keys name AlarmPrintReportItem fields such as Site, Controller and
                        ' StartTime, while the captions repeat the list headings.
                        Dim invisibleColumnInfo As String() = New String() {"Site", "Controller", "Address", "Program", "StartTime", "Response", "Description", "Reason", "Mode"}
                        Dim i As Integer
                        Dim visibleColumnInfo As String() = New String() {I18n.GetString("CTLL_SITE_271"), I18n.GetString("CTLL_CONTROL_272"), I18n.GetString("CTLH_ADDRESS_1552"), I18n.GetString("CTLA_PROGRAM_1213"), I18n.GetString("FORM_STARTTI_62"), I18n.GetString("FRMD_RESPONS_1790"), I18n.GetString("CTCO_DESCRIP_241"), I18n.GetString("ALAR_REASON_843"), I18n.GetString("FORM_MODE_94")}
                        For i = 0 To invisibleColumnInfo.Length - 1

                            Dim cInfo As New ColInfoForPrinting
                            ' Choose takes a 1-based index, so i + 1 picks element i of the array
                            ' passed as its parameter list: i = 0 gives "Site".
                            cInfo.ColumnKey = Choose(i + 1, invisibleColumnInfo)
                            cInfo.Caption = Choose(i + 1, visibleColumnInfo)
                            ' Position 4 is StartTime, which the alarm loader stores as a Date, so
                            ' only that column gets the date-time format.
                            If i = 4 Then
                                cInfo.DateTimeFormat = strDateFormat
                            End If
                            cInfo.VisiblePosition = i

                            ' When the list has fewer columns than keys, Item(i) throws, and the
                            ' empty Catch leaves the descriptor's default width.
                            Try
                                cInfo.ColumnWidth = Me.lvwInformation.Columns.Item(i).Width
                            Catch ex As Exception
                            End Try
                            Me.mcol_SiteInfoColsForPrinting.Add(cInfo)
                        Next

                    Case OverviewReportType.Irrigation

                        ' Nine fixed keys serve both irrigation views, in the order the irrigation
                        ' loaders fill IrrigationPrintItem. The loop bound 8 must change with
                        ' them.
                        Dim invisibleColumnInfo As String() = New String() {"Site", "Controller", "Station", "Date", "StartTime", "Duration", "Program", "Flow", "Unit"}
                        Dim i As Integer
                        Dim visibleColumnInfo As String() = New String() {I18n.GetString("CTLL_SITE_271"), I18n.GetString("CTLL_CONTROL_272"), I18n.GetString("FRMA_STATION_871"), I18n.GetString("CTLA_DATE_1266"), I18n.GetString("FORM_STARTTI_62"), I18n.GetString("FRMD_DURATIO_1788"), I18n.GetString("CTLA_PROGRAM_1213"), I18n.GetString("FRMD_FLOW_332"), I18n.GetString("FRMD_UNIT_1805")}
                        For i = 0 To 8

                            Dim cInfo As New ColInfoForPrinting
                            cInfo.ColumnKey = Choose(i + 1, invisibleColumnInfo)

                            ' Only the Date column at position 3 gets the date-time format.
                            Select Case i
                                Case 3
                                    cInfo.DateTimeFormat = strDateFormat
                            End Select
                            cInfo.Caption = Choose(i + 1, visibleColumnInfo)
                            cInfo.VisiblePosition = i

                            Try
                                cInfo.ColumnWidth = Me.lvwInformation.Columns.Item(i).Width
                            Catch ex As Exception
                            End Try
                            Me.mcol_SiteInfoColsForPrinting.Add(cInfo)
                        Next

                    Case OverviewReportType.NonWaterWindows


                        ' Here the keys are resource strings too, so they follow the current
                        ' language, unlike the fixed keys of the other reports. Positions 2 and 3
                        ' are the start and end time columns, which get the date format below.
                        Dim invisibleColumnInfo As String() = New String() {I18n.GetString("FRMD_LEVEL_1791"), I18n.GetString("FRMC_NAME_294"), I18n.GetString("FRMD_STARTTI_1807"), I18n.GetString("FRMD_ENDTIME_1808"), I18n.GetString("FRMD_REPEAT_1792"), I18n.GetString("CTLS_NOTE_1664")}
                        Dim visibleColumnInfo As String() = New String() {I18n.GetString("FRMD_LEVEL_1791"), I18n.GetString("FRMC_NAME_294"), I18n.GetString("FORM_STARTTI_62"), I18n.GetString("CTLO_ENDTIME_1559"), I18n.GetString("FRMD_REPEAT_1792"), I18n.GetString("CTLS_NOTE_1664")}
                        Dim i As Integer
                        For i = 0 To invisibleColumnInfo.Length - 1

                            Dim cInfo As New ColInfoForPrinting
                            cInfo.ColumnKey = Choose(i + 1, invisibleColumnInfo)
                            cInfo.Caption = Choose(i + 1, visibleColumnInfo)
                            Select Case i
                                Case 2, 3
                                    cInfo.DateTimeFormat = strDateFormat

                            End Select
                            Try
                                cInfo.ColumnWidth = Me.lvwInformation.Columns.Item(i).Width
                            Catch ex As Exception
                            End Try
                            cInfo.VisiblePosition = i

                            Me.mcol_SiteInfoColsForPrinting.Add(cInfo)
                        Next

                    Case OverviewReportType.Notes

                        ' Notes use the same three fixed names as keys and as captions, so the
                        ' printout shows "Date", "Recurrence" and "Message" rather than the
                        ' translated list headings.
                        Dim invisibleColumnInfo As String() = New String() {"Date", "Recurrence", "Message"}
                        Dim i As Integer
                        For i = 0 To invisibleColumnInfo.Length - 1

                            Dim cInfo As New ColInfoForPrinting
                            cInfo.ColumnKey = Choose(i + 1, invisibleColumnInfo)
                            cInfo.Caption = Choose(i + 1, invisibleColumnInfo)
                            If i = 0 Then
                                cInfo.DateTimeFormat = strDateFormat
                            End If
                            Try
                                cInfo.ColumnWidth = Me.lvwInformation.Columns.Item(i).Width
                            Catch ex As Exception
                            End Try
                            cInfo.VisiblePosition = i

                            Me.mcol_SiteInfoColsForPrinting.Add(cInfo)
                        Next
                End Select
            End If


            Return retVal


        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)

        End Try
    End Function

    ''' <summary>
    ''' Collects every sub event from every band, sorts them with EMUSubEvents.Sort, and adds a row
    ''' for each event whose band RunDate is a date on CellDate's day. Each row gets site,
    ''' controller, station, date, start time, duration as hours:minutes, program name, and a flow.
    ''' The flow comes from the duration, the station flow and the system flow unit, with factors
    ''' that depend on whether the controller is an ACC controller.
    ''' </summary>
    Private Function LoadIrrigationListView() As System.Collections.IList
        Try
            Dim stationeventsList As New EMUSubEvents

            'possible sort options
            Me.lvwInformation.Sorting = System.Windows.Forms.SortOrder.None

            Dim itemList As ControllerEmulation.IrrigationPrintItems
            Dim itemToDataSource As ControllerEmulation.IrrigationPrintItem

            Dim singlestationevent As ControllerEmulation.EMUSubEvent

            Dim lvwItem As System.Windows.Forms.ListViewItem

            Dim siteString As String
            Dim controllerString As String
            Dim StationString As String
            Dim DateString As String
            Dim Flow As Double

            Dim defaultGUnit As String
            Dim stime As String
            Dim duration As String
            Dim strProgramName As String
            Dim ConvFactor As Double
            Dim FlowString As String
            Dim theProgram As CoreFramework.ProgramBase

            ' DataSource is enumerated as StartTimeProgramBand items; bands with no sub events add
            ' nothing.
            For Each theStartTimeBand As ControllerEmulation.StartTimeProgramBand In DataSource
                If theStartTimeBand.SubEvents.Count > 0 Then

                    For Each theRunTime As EMUSubEvent In theStartTimeBand.SubEvents

                        stationeventsList.Add(theRunTime)
                    Next
                End If
            Next
            ' Sorted before filtering, so the rows appear in the collection's sort order; the list
            ' view itself is left unsorted.
            stationeventsList.Sort()

            itemList = New ControllerEmulation.IrrigationPrintItems
            For Each singlestationevent In stationeventsList

                ' A band whose RunDate is not a recognizable date is skipped without a row or an
                ' error.
                If IsDate(singlestationevent.ParentStartTimeBand.RunDate) = True Then

                    ' DateValue drops the time of both values, so a band running at 06:00 matches
                    ' a CellDate at midnight of the same day.
                    If DateValue(singlestationevent.ParentStartTimeBand.RunDate) = DateValue(Me.CellDate) Then
                        theProgram = singlestationevent.ParentStartTime.ParentProgram
                        siteString = theProgram.Controller.Site.SiteName
                        controllerString = theProgram.Controller.FullName
                        Try

                            If TypeOf singlestationevent.ParentRuntTime.StationDevice Is CoreFramework.Station Then
                                StationString = DirectCast(singlestationevent.ParentRuntTime.StationDevice, CoreFramework.Station).FullName


                            ElseIf TypeOf singlestationevent.ParentRuntTime.StationDevice Is CoreFramework.SSG Then
                                StationString = DirectCast(singlestationevent.ParentRuntTime.StationDevice, CoreFramework.SSG).FullName


                            End If

                        Catch ex As Exception

                        End Try
                        DateString = singlestationevent.StartDate.ToShortDateString
                        stime = singlestationevent.StartTimeEmulated.ToShortTimeString

                        ' Duration is in seconds. For 5430 seconds, 5430 \ 3600 = 1 hour and (5430
                        ' Mod 3600) \ 60 = 30 minutes, shown as "1:30". The hour part is not
                        ' capped, so 90000 seconds shows as "25:00".
                        duration = Format(singlestationevent.Duration \ 3600, "0") & ":" & Format((singlestationevent.Duration Mod 3600) \ 60, "00")

                        strProgramName = theProgram.ProgramName

                        ' Unnamed programs fall back to ProgramNameFromIndex, which returns
                        ' Nothing for an index outside 1 to 6.
                        If Len(strProgramName) = 0 Then
                            strProgramName = ProgramNameFromIndex(theProgram.ProgramIndex)

                        End If
                        ConvFactor = 1.0
                        ' theValue is an Object, so Controller and WaterFlowSetting on it are
                        ' resolved late, at run time. A device without those members throws and
                        ' ends the load through the outer Catch.
                        Dim theValue As Object = singlestationevent.ParentRuntTime.StationDevice
                        Dim flowUnit As FlowUnit_e = CType(theValue.controller, CoreFramework.ControllerBase).Site.System.WaterFlowUnit
                        ' ACC controllers apply the factors below. Other controllers use a factor
                        ' of 1 in every unit, so their value is the station flow times hours for
                        ' cubic meters and for gallons per hour, and times minutes otherwise.
                        If TypeOf theValue.Controller Is IMSCore.CoreFramework.ACCController Then
                            Select Case flowUnit
                                Case FlowUnit_e.CubicMeters
                                    ConvFactor = 0.22712470704
                                    defaultGUnit = I18n.GetString("CTLA_CUBICME_1214")
                                    ' Duration / 3600 turns seconds into hours before multiplying
                                    ' by the station flow and the factor. For example, 1800
                                    ' seconds at a flow of 10 gives 0.5 * 10 * 0.22712470704 =
                                    ' 1.1356..., which is shown as 1.1.
                                    Flow = singlestationevent.Duration / 3600 * singlestationevent.ParentRuntTime.StationDevice.WaterFlow * ConvFactor
                                    FlowString = I18n.GetString("CTLA_MHR_1270")
                                Case FlowUnit_e.Gallons
                                    defaultGUnit = I18n.GetString("EMUD_GALLONS_140")

                                    ' Gallons per hour on an ACC controller multiply the seconds
                                    ' by the flow and by 1/60: 1800 seconds at a flow of 5 gives
                                    ' 1800 × 5 / 60 = 150. The per-minute case gives the same 150
                                    ' as 30 minutes × 5. FlowString is "gpm" in both cases.
                                    If theValue.WaterFlowSetting = WaterFlowSetting_e.GPH Then

                                        ConvFactor = 1.0 / 60
                                        FlowString = "gpm"
                                        Flow = singlestationevent.Duration * singlestationevent.ParentRuntTime.StationDevice.WaterFlow * ConvFactor

                                    Else
                                        ConvFactor = 1.0

                                        FlowString = "gpm"

                                        Flow = singlestationevent.Duration / 60 * singlestationevent.ParentRuntTime.StationDevice.WaterFlow * ConvFactor
                                    End If
                                Case FlowUnit_e.Liters
                                    ' Liters on an ACC controller: 1800 seconds at a flow of 5
                                    ' gives 30 × 5 × 3.785 = 567.75, shown as 567.8.
                                    ConvFactor = 3.785
                                    defaultGUnit = I18n.GetString("EMUD_LITERS_141")

                                    Flow = singlestationevent.Duration / 60 * singlestationevent.ParentRuntTime.StationDevice.WaterFlow * ConvFactor
                                    FlowString = I18n.GetString("CTLA_LMIN_1271")
                            End Select
                        Else

                            Select Case flowUnit
                                Case FlowUnit_e.CubicMeters
                                    ConvFactor = 1
                                    defaultGUnit = I18n.GetString("CTLA_CUBICME_1214")
                                    Flow = singlestationevent.Duration / 3600 * singlestationevent.ParentRuntTime.StationDevice.WaterFlow * ConvFactor
                                    FlowString = I18n.GetString("CTLA_MHR_1270")
                                Case FlowUnit_e.Gallons
                                    defaultGUnit = I18n.GetString("EMUD_GALLONS_140")
                                    ' Gallons per hour on other controllers use hours: 1800
                                    ' seconds at a flow of 5 gives 0.5 × 5 = 2.5.
                                    If theValue.WaterFlowSetting = WaterFlowSetting_e.GPH Then
                                        ConvFactor = 1
                                        FlowString = "gpm"

                                        Flow = singlestationevent.Duration / 3600 * singlestationevent.ParentRuntTime.StationDevice.WaterFlow * ConvFactor

                                    Else
                                        ConvFactor = 1
                                        FlowString = "gpm"

                                        Flow = singlestationevent.Duration / 60 * singlestationevent.ParentRuntTime.StationDevice.WaterFlow * ConvFactor
                                    End If
                                Case FlowUnit_e.Liters
                                    ConvFactor = 1
                                    defaultGUnit = I18n.GetString("EMUD_LITERS_141")

                                    Flow = singlestationevent.Duration / 60 * singlestationevent.ParentRuntTime.StationDevice.WaterFlow * ConvFactor
                                    FlowString = I18n.GetString("CTLA_LMIN_1271")
                            End Select
                        End If


                        ' Math.Round uses banker's rounding by default, so a midpoint such as 2.25
                        ' becomes 2.2. The row, the print item and the total all use this rounded
                        ' value.
                        Flow = Math.Round(Flow, 1)


                        lvwItem = New System.Windows.Forms.ListViewItem(siteString)

                        itemToDataSource = New ControllerEmulation.IrrigationPrintItem
                        itemToDataSource.Site = siteString
                        itemToDataSource.Controller = controllerString
                        itemToDataSource.Station = StationString
                        itemToDataSource.Date = DateString
                        itemToDataSource.StartTime = stime
                        itemToDataSource.Duration = duration
                        itemToDataSource.Program = strProgramName
                        itemToDataSource.Flow = CStr(Math.Round(Flow, 1))
                        itemToDataSource.Unit = FlowString
                        itemList.Add(itemToDataSource)

                        lvwItem.Tag = singlestationevent

                        lvwItem.SubItems.Add(controllerString)

                        lvwItem.SubItems.Add(StationString)

                        lvwItem.SubItems.Add(DateString)

                        lvwItem.SubItems.Add(stime)

                        lvwItem.SubItems.Add(duration)

                        lvwItem.SubItems.Add(strProgramName)

                        lvwItem.SubItems.Add(CStr(Math.Round(Flow, 1)))

                        lvwItem.SubItems.Add(FlowString)
                        ' The total adds the rounded row values and is stored in a Single, so it
                        ' can differ slightly from a sum of the unrounded flows.
                        Me.m_flTotalFlow = Me.m_flTotalFlow + Flow

                        Me.lvwInformation.Items.Add(lvwItem)
                        ' Only the events listed for CellDate are counted.
                        Me.m_nonWWCount += 1

                    End If

                End If

            Next

            Me.lblIrrEventCount.Text = CStr(Me.m_nonWWCount)


            Me.lblTotalFlowValue.Text = CStr(Math.Round(Me.m_flTotalFlow, 1))
            ' The unit label takes the unit text of the last row processed. With no matching rows
            ' it is Nothing, and the label shows empty text.
            Me.lblFlowUnits.Text = defaultGUnit

            Return itemList
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Turns every row of every table in the DataSet into a HistoricalIrrigationEvent and a list
    ''' row. When the controller ID is found in the current system, names, program and flow unit
    ''' come from the live objects, with row columns as fallbacks. Otherwise every name comes from
    ''' the row's SiteName, ControllerName, StationName and ProgramName columns. The flow always
    ''' uses the row's stored WaterFlow and Duration.
    ''' </summary>
    Private Function LoadIrrigationListViewHistorical() As System.Collections.IList

        Dim itemToDataSource As ControllerEmulation.IrrigationPrintItem
        Dim lvwItem As System.Windows.Forms.ListViewItem
        Dim histIrrEv As ControllerEmulation.HistoricalIrrigationEvent
        Dim theDataset As System.Data.DataSet
        Dim siteString As String
        Dim controllerString As String
        Dim StationString As String
        Dim DateString As String
        Dim Flow As Double

        Dim defaultGUnit As String
        Dim stime As String
        Dim duration As String
        Dim strProgramName As String
        Dim ConvFactor As Double
        Dim FlowString As String
        Dim theSite As CoreFramework.SiteBase
        Dim theController As CoreFramework.ControllerBase
        Dim theProgram As CoreFramework.ProgramBase
        Dim theStation As CoreFramework.Station
        Dim theSSG As CoreFramework.SSG
        Try
            Me.lvwInformation.Sorting = System.Windows.Forms.SortOrder.None

            ' ImportListviewItems only calls this with a DataSet, but the guard keeps a direct
            ' call from failing and returns an empty print list.
            If Me.DataSource Is Nothing Then
                Return New ArrayList
            End If

            'Determine how manmy records are in the datasource.  Use this for summary stats.
            If TypeOf Me.DataSource Is System.Data.DataSet Then

                ' The count covers every row of every table before any row is processed, so
                ' lblIrrEventCount shows that number even if a later row throws.
                For Each theTable As System.Data.DataTable In DirectCast(Me.DataSource, System.Data.DataSet).Tables
                    Me.m_nonWWCount += theTable.Rows.Count
                Next

            End If
            Dim itemList As New ControllerEmulation.IrrigationPrintItems

            theDataset = DirectCast(Me.DataSource, System.Data.DataSet)

            For Each tbl As System.Data.DataTable In theDataset.Tables
                For Each theRow As System.Data.DataRow In tbl.Rows
                    histIrrEv = New ControllerEmulation.HistoricalIrrigationEvent
                    ' Each of these columns must exist in every table, and each value must convert
                    ' to the event's property type. Otherwise the exception ends the load through
                    ' the outer Catch, keeping the rows already added.
                    histIrrEv.HistID = theRow.Item("HistID")
                    histIrrEv.ControllerID = theRow.Item("LocalID")
                    histIrrEv.ProgramLocalID = theRow.Item("ProgramLocalID")
                    histIrrEv.StationID = theRow.Item("StationID")
                    histIrrEv.StartTime = theRow.Item("StartTime")
                    histIrrEv.Duration = theRow.Item("Duration")
                    histIrrEv.WaterFlow = theRow.Item("WaterFlow")
                    histIrrEv.EventDate = theRow.Item("EventDate")
                    histIrrEv.WaterFlowSettings = theRow.Item("WaterFlowSetting")
                    histIrrEv.SSGID = theRow.Item("SSGID")
                    'Initialize local variables.

                    siteString = ""
                    ' The names, the factor and the flow are reset for every row, so a failed
                    ' lookup does not reuse the previous row's text or flow.
                    controllerString = ""
                    StationString = ""
                    ConvFactor = 1.0
                    Flow = 0
                    strProgramName = ""

                    ' Looks the controller up by the row's LocalID. If this returns Nothing, the
                    ' row's own stored name columns are used instead.
                    theController = Me.AnalysisMGR.SystemObject.GetControllerByID(histIrrEv.ControllerID)

                    If Not theController Is Nothing Then
                        theSite = theController.Site
                        theProgram = Nothing

                        ' The first program whose ProgramID equals the stored ProgramLocalID is
                        ' used; if none matches, theProgram stays Nothing.
                        For Each prog As CoreFramework.ProgramBase In theController.ProgramsList
                            If prog.ProgramID = histIrrEv.ProgramLocalID Then
                                theProgram = prog
                                Exit For
                            End If
                        Next

                        Dim theStationActivity As Object = Nothing


                        ' A positive SSGID means the event ran on an SSG, which is looked up only
                        ' on ACC controllers; otherwise the station is found by StationID. Either
                        ' way, theStationActivity stays Nothing when nothing matches.
                        If histIrrEv.SSGID > 0 Then
                            If TypeOf theController Is CoreFramework.ACCController Then
                                For Each theSSG In CType(theController, CoreFramework.ACCController).SSGList
                                    If theSSG.SSGID = histIrrEv.SSGID Then

                                        theStationActivity = theSSG

                                    End If

                                Next
                            End If
                        Else

                            For Each theStation In theController.StationList
                                If theStation.StationID = histIrrEv.StationID Then
                                    theStationActivity = theStation
                                    Exit For
                                End If

                            Next

                        End If

                        ' theSite comes from the controller, so a controller without a Site throws
                        ' here.
                        siteString = theSite.FullName
                        controllerString = theController.FullName
                        Try
                            If Not theStationActivity Is Nothing Then
                                ' fullname is resolved late on the Object. With no device found,
                                ' the row's StationName column is tried, and a missing column
                                ' leaves the empty string set above.
                                StationString = theStationActivity.fullname
                            Else
                                Try
                                    StationString = theRow.Item("StationName")
                                Catch ex As Exception

                                End Try

                            End If
                        Catch ex As Exception

                        End Try

                        DateString = histIrrEv.EventDate.ToShortDateString
                        stime = histIrrEv.StartTime.ToShortTimeString
                        duration = Format(histIrrEv.Duration \ 3600, "0") & ":" & Format((histIrrEv.Duration Mod 3600) \ 60, "00")
                        'Now, we need to find the program
                        Try
                            ' With theProgram Nothing this throws, and the empty Catch keeps
                            ' strProgramName empty, which leads to the fallbacks below.
                            strProgramName = theProgram.ProgramName
                        Catch ex As Exception

                        End Try
                        ' Fallback order: the program's own name, then ProgramNameFromIndex, then
                        ' the stored ProgramName column.
                        If Len(strProgramName) = 0 Then
                            If Not theProgram Is Nothing Then
                                strProgramName = ProgramNameFromIndex(theProgram.ProgramIndex)

                            Else
                                Try
                                    strProgramName = theRow.Item("ProgramName")
                                Catch ex As Exception

                                End Try

                            End If
                        End If

                        ' Here the unit comes from the controller's site system; the unmatched
                        ' branch below uses SystemObject.WaterFlowUnit instead.
                        Dim flowUnit As FlowUnit_e = theController.Site.System.WaterFlowUnit

                        ' Without a station or SSG, no flow is computed and Flow stays at 0. In
                        ' this branch the row's stored WaterFlow is used, while WaterFlowSetting
                        ' is read from the current device.
                        If Not theStationActivity Is Nothing Then
                            If TypeOf theStationActivity.Controller Is CoreFramework.ACCController Then
                                Select Case flowUnit
                                    Case FlowUnit_e.CubicMeters
                                        ConvFactor = 0.22712470704
                                        defaultGUnit = I18n.GetString("CTLA_CUBICME_1214")
                                        Flow = histIrrEv.Duration / 3600 * histIrrEv.WaterFlow * ConvFactor
                                        FlowString = I18n.GetString("CTLA_MHR_1270")
                                    Case FlowUnit_e.Gallons
                                        defaultGUnit = I18n.GetString("EMUD_GALLONS_140")
                                        If theStationActivity.WaterFlowSetting = WaterFlowSetting_e.GPH Then
                                            ConvFactor = 1.0 / 60

                                            FlowString = "gpm"
                                            Flow = histIrrEv.Duration * histIrrEv.WaterFlow * ConvFactor

                                        Else
                                            ConvFactor = 1

                                            FlowString = "gpm"
                                            Flow = histIrrEv.Duration / 60 * histIrrEv.WaterFlow * ConvFactor
                                        End If
                                    Case FlowUnit_e.Liters
                                        ConvFactor = 3.785
                                        defaultGUnit = I18n.GetString("EMUD_LITERS_141")
                                        Flow = histIrrEv.Duration / 60 * histIrrEv.WaterFlow * ConvFactor
                                        FlowString = I18n.GetString("CTLA_LMIN_1271")
                                End Select
                            Else


                                Select Case flowUnit
                                    Case FlowUnit_e.CubicMeters
                                        ConvFactor = 1.0
                                        defaultGUnit = I18n.GetString("CTLA_CUBICME_1214")
                                        Flow = histIrrEv.Duration / 3600 * histIrrEv.WaterFlow * ConvFactor
                                        FlowString = I18n.GetString("CTLA_MHR_1270")
                                    Case FlowUnit_e.Gallons
                                        defaultGUnit = I18n.GetString("EMUD_GALLONS_140")
                                        If theStationActivity.WaterFlowSetting = WaterFlowSetting_e.GPH Then
                                            ConvFactor = 1.0

                                            FlowString = "gpm"
                                            Flow = histIrrEv.Duration * histIrrEv.WaterFlow * ConvFactor

                                        Else
                                            ConvFactor = 1.0

                                            FlowString = "gpm"
                                            Flow = histIrrEv.Duration / 60 * histIrrEv.WaterFlow * ConvFactor
                                        End If
                                    Case FlowUnit_e.Liters
                                        ConvFactor = 1.0
                                        defaultGUnit = I18n.GetString("EMUD_LITERS_141")
                                        Flow = histIrrEv.Duration / 60 * histIrrEv.WaterFlow * ConvFactor
                                        FlowString = I18n.GetString("CTLA_LMIN_1271")
                                End Select
                            End If
                        End If


                    Else

                        ' The controller is unknown, so every name comes from the row, with DBNull
                        ' turned into an empty string. IIf evaluates both branches, so each of
                        ' these columns must exist even when its value is null.
                        siteString = IIf(theRow.IsNull("SiteName"), "", theRow.Item("SiteName"))
                        controllerString = IIf(theRow.IsNull("ControllerName"), "", theRow.Item("ControllerName"))
                        StationString = IIf(theRow.IsNull("StationName"), "", theRow.Item("StationName"))
                        strProgramName = IIf(theRow.IsNull("ProgramName"), "", theRow.Item("ProgramName"))
                        DateString = histIrrEv.EventDate.ToShortDateString
                        stime = histIrrEv.StartTime.ToShortTimeString
                        duration = Format(histIrrEv.Duration \ 3600, "0") & ":" & Format((histIrrEv.Duration Mod 3600) \ 60, "00")
                        ' The unit text follows the system-wide flow unit.
                        Select Case Me.AnalysisMGR.SystemObject.WaterFlowUnit
                            Case FlowUnit_e.Gallons

                                FlowString = "gpm"
                            Case FlowUnit_e.Liters
                                FlowString = I18n.GetString("CTLA_LMIN_1271")
                            Case FlowUnit_e.CubicMeters
                                FlowString = I18n.GetString("CTLA_MHR_1270")

                        End Select
                        ' In this branch ConvFactor stays at the 1.0 set above, so the flow is
                        ' minutes (hours for m3/h) times the stored flow. defaultGUnit is not set here.
                        If Me.AnalysisMGR.SystemObject.WaterFlowUnit = FlowUnit_e.CubicMeters Then
                            Flow = histIrrEv.Duration / 3600 * histIrrEv.WaterFlow * ConvFactor
                        Else
                            Flow = histIrrEv.Duration / 60 * histIrrEv.WaterFlow * ConvFactor
                        End If
                    End If

                    ' Same one-decimal banker's rounding as the emulated loader; the row, the
                    ' print item and the total all use this value.
                    Flow = Math.Round(Flow, 1)

                    lvwItem = New System.Windows.Forms.ListViewItem(siteString)
                    itemToDataSource = New ControllerEmulation.IrrigationPrintItem
                    itemToDataSource.Site = siteString
                    itemToDataSource.Controller = controllerString
                    itemToDataSource.Station = StationString
                    itemToDataSource.Date = DateString
                    itemToDataSource.StartTime = stime
                    itemToDataSource.Duration = duration
                    itemToDataSource.Program = strProgramName
                    itemToDataSource.Flow = CStr(Math.Round(Flow, 1))
                    itemToDataSource.Unit = FlowString
                    itemList.Add(itemToDataSource)

                    ' The Tag keeps the event. lvwInformation_StateChanged turns it into a Nothing
                    ' SelectedNote, since it is not a Note.
                    lvwItem.Tag = histIrrEv
                    lvwItem.SubItems.Add(controllerString)
                    lvwItem.SubItems.Add(StationString)
                    lvwItem.SubItems.Add(DateString)
                    lvwItem.SubItems.Add(stime)
                    lvwItem.SubItems.Add(duration)
                    lvwItem.SubItems.Add(strProgramName)
                    lvwItem.SubItems.Add(CStr(Math.Round(Flow, 1)))
                    lvwItem.SubItems.Add(FlowString)
                    ' No count is added per row, because the tables were counted up front.
                    Me.m_flTotalFlow = Me.m_flTotalFlow + Flow

                    Me.lvwInformation.Items.Add(lvwItem)


                Next
            Next
            Me.lblIrrEventCount.Text = CStr(Me.m_nonWWCount)

            Me.lblTotalFlowValue.Text = CStr(Math.Round(Me.m_flTotalFlow, 1))
            ' Shows the unit of the last row that matched both a controller and a device; rows
            ' handled by the fallback branch do not change it.
            Me.lblFlowUnits.Text = defaultGUnit
            Return itemList
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Function
    ''' <summary>
    ''' Maps program indexes 1 to 6 to their resource texts. Any other index, or an exception,
    ''' returns Nothing, which the callers then store as the program name.
    ''' </summary>
    Private Function ProgramNameFromIndex(ByVal programIndex As Integer) As Object
        Try
            Select Case programIndex
                Case 1
                    Return I18n.GetString("SYNC_PROGRAM_698")
                Case 2
                    Return I18n.GetString("SYNC_PROGRAM_699")
                Case 3
                    Return I18n.GetString("SYNC_PROGRAM_700")
                Case 4
                    Return I18n.GetString("SYNC_PROGRAM_701")
                Case 5
                    Return I18n.GetString("SYNC_PROGRAM_702")
                Case 6
                    Return I18n.GetString("SYNC_PROGRAM_703")
            End Select
        Catch ex As Exception
        End Try
    End Function
#End Region

#Region " Control Events "

    ''' <summary>
    ''' The only place ImportListviewItems runs, so DataSource must be set before the form is shown;
    ''' a form shown without it stays empty.
    ''' </summary>
    Private Sub frmDisplayList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            If Not Me.DataSource Is Nothing Then
                ImportListviewItems()

            End If
        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Plain storage: assigning it after the form has loaded does not rebuild the list.
    ''' </summary>
    Public Property DataSource() As Object
        Get
            Return mobj_Datasource
        End Get
        Set(ByVal Value As Object)
            mobj_Datasource = Value
        End Set
    End Property
    ''' <summary>
    ''' Each click puts a two-character arrow on the clicked header and sorts by that column. A new
    ''' column starts ascending with "&gt; ", a second click on the same column switches to
    ''' descending with "&lt; ", and a third click goes back to ascending. For example, "Site"
    ''' becomes "&gt; Site", then "&lt; Site", then "&gt; Site".
    ''' </summary>
    Private Sub lvwInformation_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwInformation.ColumnClick

        Try

            Dim clickedCol As ColumnHeader = CType(Me.lvwInformation.Columns(e.Column), ColumnHeader)
            Dim order As SortOrder
            If Me.m_columnHeaderSortedBy Is Nothing Then
                order = SortOrder.Ascending
            Else
                If clickedCol.Equals(Me.m_columnHeaderSortedBy) Then
                    If Me.m_columnHeaderSortedBy.Text.StartsWith("> ") Then
                        order = SortOrder.Descending
                    Else
                        order = SortOrder.Ascending
                    End If
                Else
                    order = SortOrder.Ascending
                End If
                ' Removes the previous arrow before the new one is added, which relies on every
                ' stored header already having the two-character prefix.
                Me.m_columnHeaderSortedBy.Text = Me.m_columnHeaderSortedBy.Text.Substring(2)
            End If

            Me.m_columnHeaderSortedBy = clickedCol
            If order = SortOrder.Ascending Then
                Me.m_columnHeaderSortedBy.Text = "> " & Me.m_columnHeaderSortedBy.Text
            Else
                Me.m_columnHeaderSortedBy.Text = "< " & Me.m_columnHeaderSortedBy.Text
            End If

            Dim blnIsDate As Boolean

            ' Date-aware sorting is chosen by comparing the caption, minus its two-character
            ' arrow, to the Start Time and Date captions in the active language. Option Compare
            ' Text makes the match ignore case.
            If Me.m_columnHeaderSortedBy.Text.Substring(2) = I18n.GetString("FORM_STARTTI_62") OrElse Me.m_columnHeaderSortedBy.Text.Substring(2) = I18n.GetString("CTLA_DATE_1266") Then
                blnIsDate = True
            Else
                blnIsDate = False
            End If


            ' The comparer gets the column index, the direction and the date flag. Assigning it as
            ' ListViewItemSorter and calling Sort reorders the rows in place.
            Dim compareObject As New ListViewItemComparer()
            compareObject.ColumnNumber = e.Column
            compareObject.SortOrder = order
            compareObject.ObjectIsDate = blnIsDate
            Me.lvwInformation.ListViewItemSorter = compareObject
            Me.lvwInformation.Sort()


        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Closes with OK and IsEdit True in every view, not only notes; the caller pairs IsEdit with
    ''' SelectedNote.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            'Return Values to Orig Form here
            m_isEdit = True
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' The result is OK whichever answer is given, so the caller must read IsDelete to know whether
    ''' the deletion was confirmed.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            Me.DialogResult = DialogResult.OK
            If MessageBox.Show(I18n.GetString("FRMD_AREYOUS_1809"), I18n.GetString("FRMD_DELETEN_1810"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                m_isDelete = True
            Else
                m_isDelete = False
            End If
            Me.Close()
        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Runs on SelectedIndexChanged. When any row is selected, it enables OK and Delete and stores
    ''' the selected row's Tag as SelectedNote; with several rows selected, the last one scanned
    ''' wins.
    ''' </summary>
    Private Sub lvwInformation_StateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwInformation.SelectedIndexChanged

        Try

            If lvwInformation.Items.Count = 0 Then
                Exit Sub
            End If
            If Me.lvwInformation.SelectedItems.Count > 0 Then
                Dim i As Integer

                For i = 0 To Me.lvwInformation.Items.Count - 1

                    If Me.lvwInformation.Items(i).Selected = True Then
                        Me.btnOK.Enabled = True
                        Me.btnDelete.Enabled = True
                        Dim lvwItem As ListViewItem = Me.lvwInformation.Items(i)
                        Me.mobj_SelectedNote = TryCast(lvwItem.Tag, CoreFramework.Note)

                    End If

                Next

            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Closes with Cancel; IsEdit and IsDelete keep the values they had.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            DialogResult = DialogResult.Cancel
            Me.Close()

        Catch ex As Exception

            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Prints only when all of these hold: the loaded report produced at least one print item,
    ''' PrepareList succeeds and produces at least one column, and the printer control accepts both
    ''' lists. The preview dialog then opens modally over this form. If any check fails, nothing
    ''' visible happens.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            If (Not Me.m_PreparedListToPrint2 Is Nothing) AndAlso (Me.m_PreparedListToPrint2.Count > 0) Then

                If PrepareList() Then

                    If (Not Me.mcol_SiteInfoColsForPrinting Is Nothing) AndAlso (Me.mcol_SiteInfoColsForPrinting.Count > 0) Then

                        If Me.CtlUltraReportPrinter1.CanShowPreview(Me.m_PreparedListToPrint2, Me.mcol_SiteInfoColsForPrinting) Then

                            Me.CtlUltraReportPrinter1.UltraPrintPreviewDialog1.ShowDialog(Me)

                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)

        End Try
    End Sub
End Class
