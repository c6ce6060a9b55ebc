''' <summary>
''' Displays one day cell of a month calendar grid. The cell shows the weekday and day number, grey
''' shading for days outside the shown month, highlights for today and for the selected day, and up
''' to four corner icons: predicted or historical irrigation, alarms, non-water windows and notes.
''' Callers fill the per-day lists through AddRecord or the list properties, and every Has flag
''' setter invalidates the control. pnlDisplay_Paint then draws each icon whose Has flag and
''' matching shared Show flag are both set. The grid-wide state is Shared, so every cell reads the
''' same values: zero date, control date, selected index, filter flags, analysis manager and icon
''' rectangles. The shared RefreshDisplayDates event makes every constructed cell rerun
''' SetDisplayDate. A double-click maps the stored point to a corner through GetSelectionIndex and
''' opens the list or note dialog for that corner, reporting note changes through NoteAdded,
''' NoteEdited and NoteDeleted.
''' </summary>
Public Class ctlSingleDayView
    Inherits System.Windows.Forms.UserControl

#Region " User Control Events "

    ''' <summary>
    ''' Shared event: each instance subscribes its own SetDisplayDate in AdjustToolTips, so one
    ''' raise from any cell recomputes text and colours in every cell constructed so far, not only
    ''' in the raising one.
    ''' </summary>
    Public Shared Event RefreshDisplayDates()
    ''' <summary>
    ''' Raised with the note the user chose to delete or emptied; NotesForDay is not changed in this
    ''' control when it is raised, so the handler must act on the note.
    ''' </summary>
    Public Event NoteDeleted(ByVal sender As Object, ByVal ntObj As IMSCore.CoreFramework.Note)
    ''' <summary>
    ''' Raised after the new-note dialog returns a note with a non-empty message.
    ''' </summary>
    Public Event NoteAdded(ByVal sender As Object, ByVal ntObj As IMSCore.CoreFramework.Note)
    ''' <summary>
    ''' Raised from EditNote after the note's date has been set to this cell's DisplayDate.
    ''' </summary>
    Public Event NoteEdited(ByVal sender As Object, ByVal ntObj As IMSCore.CoreFramework.Note)

#End Region

#Region " User Control Data Members "

    ''' <summary>
    ''' Most Catch blocks in the control pass their exception here, tagged with the control's name.
    ''' </summary>
    Private m_ExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlSingleDayView")
    ''' <summary>
    ''' Shared filter object; assigning it through Filters also copies its four flags into the
    ''' shared Show flags below.
    ''' </summary>
    Private Shared m_flgFilters As New IMSCore.OverviewFilters

    ''' <summary>
    ''' The four Show flags start True, so all icon kinds are drawn until Filters or a Show property
    ''' turns one off; being Shared, a change applies to every cell.
    ''' </summary>
    Private Shared m_flgWater As Boolean = True
    Private Shared m_flgAlarms As Boolean = True
    Private Shared m_flgNonWater As Boolean = True
    Private Shared m_flgNotes As Boolean = True

    ''' <summary>
    ''' Per-cell date, recomputed in SetDisplayDate as ZeroDate plus IndexNumber days.
    ''' </summary>
    Private m_dtmDisplayDay As DateTime
    ''' <summary>
    ''' Shared date whose month is treated as the month on display; cells in any other month are
    ''' shaded grey.
    ''' </summary>
    Private Shared m_dtmControlDate As DateTime
    ''' <summary>
    ''' Shared date that grid index 0 stands for; every cell offsets from it.
    ''' </summary>
    Private Shared m_dtmZeroDate As DateTime
    ''' <summary>
    ''' Shared index of the selected cell, compared with IndexNumber in SetDisplayDate; it starts at
    ''' the Integer default 0, so a cell with IndexNumber 0 shows as selected until a click changes
    ''' it.
    ''' </summary>
    Private Shared m_intControlDate As Integer

    ''' <summary>
    ''' Predicted irrigation bands for this day, filled by AddRecord or rebuilt from the emulators
    ''' by LoadIrrigationForDay.
    ''' </summary>
    Private m_objDayCollections As New ControllerEmulation.StartTimeProgramBands
    Private m_objAlarmsCollection As New IMMSControlsSupport.AlarmsList
    Private m_objNonWaterWindowsCollection As New IMMSControlsSupport.NonWaterWindowsList
    Private m_NoteCollection As New IMSCore.CoreFramework.NotesList
    ''' <summary>
    ''' Historical events list; ClearDataSources empties it, while the double-click handler reads
    ''' historical rows directly from the database.
    ''' </summary>
    Private m_colHistoricalEvents As New IMSCore.CoreFramework.HistoricalEventsColl
    ''' <summary>
    ''' Pixel gap kept between an icon and the panel's right or bottom edge; the left and top gap is
    ''' the literal 5 used next to it.
    ''' </summary>
    Private Const ICON_MARGIN As Integer = 5

    ''' <summary>
    ''' Position of this cell in the grid; SetDisplayDate adds it to ZeroDate as a day count.
    ''' </summary>
    Private m_intIndexNumber As Integer

    ''' <summary>
    ''' The Has flags record whether data exists for the day; an icon is drawn only when its Has
    ''' flag and the matching Show flag are both True.
    ''' </summary>
    Private m_flgHasAlarms As Boolean = False
    Private m_flgHasIrrigationEvents As Boolean = False
    Private m_flgHasNonWaterWindows As Boolean = False
    Private m_flgHasNotes As Boolean = False
    Private m_flgHasHistoricalEvents As Boolean = False

    ''' <summary>
    ''' Shared corner rectangles in the order top-left, top-right, bottom-left, bottom-right,
    ''' matching the icon positions in paint and return values 1 to 4 of GetSelectionIndex. Because
    ''' they are shared, the last cell to run AdjustToolTips or Resize sets them for all cells.
    ''' </summary>
    Private Shared m_rectBounds(3) As Rectangle
    ''' <summary>
    ''' Point tested by the double-click handler to find which corner was hit.
    ''' </summary>
    Private m_ptCurrentPoint As Point

    Private Shared m_objIMMSSystem As IMSCore.CoreFramework.IMMSSystem
    Private Shared m_objAnalyzer As IMSCore.AnalysisManager


    ''' <summary>
    ''' Recurrence type of the last note that AddRecord accepted; paint uses it to choose the badge
    ''' letter and colour.
    ''' </summary>
    Private m_eNoteType As NoteGraphicType_e

    ''' <summary>
    ''' Set by the notes branch of the double-click handler before it calls EditNote, which does
    ''' nothing while this is False.
    ''' </summary>
    Private m_flgNoteSelected As Boolean
    'List of images for notes
    Private Enum NoteGraphicType_e
        Once
        Weekly
        Monthly
        Yearly
        Mixed
    End Enum


#End Region

#Region " User Control Properties "

    ''' <summary>
    ''' Shared manager; it must be assigned before a double-click or LoadIrrigationForDay, both of
    ''' which read InludedControllers from it.
    ''' </summary>
    Public Shared Property AnalysisMGR() As IMSCore.AnalysisManager
        Get
            Return m_objAnalyzer
        End Get
        Set(ByVal value As IMSCore.AnalysisManager)
            m_objAnalyzer = value
        End Set
    End Property

    Public Shared Property Filters() As IMSCore.OverviewFilters
        Get
            Return m_flgFilters
        End Get
        Set(ByVal value As IMSCore.OverviewFilters)
            'Assign values only if NOT nothing
            If value IsNot Nothing Then
                ' A Nothing value is ignored, so the previous filter object and flags stay in
                ' force.
                m_flgFilters = value
                m_flgWater = value.WaterFilter
                m_flgAlarms = value.AlarmFilter
                m_flgNonWater = value.NonWaterWindowFilter
                m_flgNotes = value.NotesFilter
            End If
        End Set
    End Property


    ''' <summary>
    ''' Routes a record to the matching per-day list by its runtime type; Select Case True takes the
    ''' first Case that holds, and a type matching none is ignored. Alarms and non-water windows are
    ''' appended without a duplicate check, while a note is added only if the list does not already
    ''' contain it. Any exception goes to the handler.
    ''' </summary>
    Public Sub AddRecord(ByVal obj As Object)
        Try
            Select Case True
                Case TypeOf obj Is ControllerEmulation.BasicProgramEvent
                    ' Adding a band does not set HasIrrigationEvents, so the irrigation icon
                    ' appears only once that flag is set, for example by LoadIrrigationForDay.
                    Me.IrrigationForDay.Add(CType(obj, ControllerEmulation.StartTimeProgramBand))
                Case TypeOf obj Is IMSCore.CoreFramework.AlarmACC
                    Me.AlarmsForDay.Add(obj)
                    Me.HasAlarms = True
                Case TypeOf obj Is IMSCore.CoreFramework.Alarm
                    Me.AlarmsForDay.Add(obj)
                    Me.HasAlarms = True
                Case TypeOf obj Is IMSCore.CoreFramework.NonWaterWindow
                    Me.NonWaterWindowsForDay.Add(obj)
                    Me.HasNonWaterWindows = True
                Case TypeOf obj Is IMSCore.CoreFramework.Note
                    If Not Me.NotesForDay.Contains(obj) Then
                        Me.NotesForDay.Add(CType(obj, IMSCore.CoreFramework.Note))
                        ' A recurrence value without a Case here leaves m_eNoteType as the
                        ' previous note set it.
                        Select Case CType(obj, IMSCore.CoreFramework.Note).Recurrence
                            Case IMSCore.IMMSEnums.EnumNoteRecurrence.Once
                                m_eNoteType = NoteGraphicType_e.Once
                            Case IMSCore.IMMSEnums.EnumNoteRecurrence.Weekly
                                m_eNoteType = NoteGraphicType_e.Weekly
                            Case IMSCore.IMMSEnums.EnumNoteRecurrence.Monthly
                                m_eNoteType = NoteGraphicType_e.Monthly
                            Case IMSCore.IMMSEnums.EnumNoteRecurrence.Yearly
                                m_eNoteType = NoteGraphicType_e.Yearly
                        End Select
                        ' The HasNotes setter invalidates the control, so the note icon is
                        ' repainted at once.
                        Me.HasNotes = True
                    End If
            End Select
        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        End Try
    End Sub
    ''' <summary>
    ''' The Show setters change only the shared flag; they trigger no repaint, and the Filters
    ''' object keeps the values it had.
    ''' </summary>
    Public Shared Property ShowIrrigation() As Boolean
        Get
            Return m_flgWater
        End Get
        Set(ByVal value As Boolean)
            m_flgWater = value
        End Set
    End Property
    Public Shared Property ShowAlarms() As Boolean
        Get
            Return m_flgAlarms
        End Get
        Set(ByVal value As Boolean)
            m_flgAlarms = value
        End Set
    End Property
    Public Shared Property ShowNonWaterWindows() As Boolean
        Get
            Return m_flgNonWater
        End Get
        Set(ByVal value As Boolean)
            m_flgNonWater = value
        End Set
    End Property
    Public Shared Property ShowNotes() As Boolean
        Get
            Return m_flgNotes
        End Get
        Set(ByVal value As Boolean)
            m_flgNotes = value
        End Set
    End Property

    ''' <summary>
    ''' Each Has setter calls Invalidate(True), so the control and its child panels repaint with the
    ''' new icon state.
    ''' </summary>
    Public Property HasIrrigationEvents() As Boolean
        Get
            Return m_flgHasIrrigationEvents
        End Get
        Set(ByVal value As Boolean)
            m_flgHasIrrigationEvents = value
            Me.Invalidate(True)
        End Set
    End Property
    Public Property HasHistoricalEvents() As Boolean
        Get
            Return m_flgHasHistoricalEvents
        End Get
        Set(ByVal value As Boolean)
            m_flgHasHistoricalEvents = value
            Me.Invalidate(True)
        End Set
    End Property
    Public Property HasAlarms() As Boolean
        Get
            Return m_flgHasAlarms
        End Get
        Set(ByVal value As Boolean)
            m_flgHasAlarms = value
            Me.Invalidate(True)
        End Set
    End Property
    Public Property HasNonWaterWindows() As Boolean
        Get
            Return m_flgHasNonWaterWindows
        End Get
        Set(ByVal value As Boolean)
            m_flgHasNonWaterWindows = value
            Me.Invalidate(True)
        End Set
    End Property
    Public Property HasNotes() As Boolean
        Get
            Return m_flgHasNotes
        End Get
        Set(ByVal value As Boolean)
            m_flgHasNotes = value
            Me.Invalidate(True)
        End Set
    End Property

    ''' <summary>
    ''' SetDisplayDate compares only the Month of this date, not its year.
    ''' </summary>
    Public Shared Property ControlDate() As DateTime
        Get
            Return m_dtmControlDate
        End Get

        Set(ByVal Value As DateTime)
            m_dtmControlDate = Value
        End Set
    End Property

    Public Shared Property ZeroDate() As DateTime
        Get
            Return m_dtmZeroDate
        End Get

        Set(ByVal Value As DateTime)
            m_dtmZeroDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the index does not recompute DisplayDate; that happens on the next
    ''' RefreshDisplayDates, raised by UpdateForMonth or by a click.
    ''' </summary>
    Public Property IndexNumber() As Integer
        Get
            Return m_intIndexNumber
        End Get

        Set(ByVal Value As Integer)
            m_intIndexNumber = Value
        End Set
    End Property

    Public ReadOnly Property DisplayDate() As DateTime
        Get
            Return m_dtmDisplayDay
        End Get
    End Property

    ''' <summary>
    ''' Layers three colour rules in order: current or other month, then today, then the selected
    ''' cell for the outer panels. Later steps override earlier ones. Example: IndexNumber 10 gives
    ''' ZeroDate plus ten days.
    ''' </summary>
    Private Sub SetDisplayDate()
        Dim strNumber As String
        Try
            m_dtmDisplayDay = m_dtmZeroDate.AddDays(m_intIndexNumber)

            'Set the text information
            lblWeekdayName.Text = CType(m_dtmDisplayDay, DateTime).ToString("dddd")
            lblDay.Text = CStr(CType(m_dtmDisplayDay, DateTime).Day)

            'Check if our date lands in the current month  
            'being displayed on the month's display if 
            'not sunk down the display

            'Determint Month change
            If m_dtmDisplayDay.Month = m_dtmControlDate.Month Then
                'Month == Month 
                pnlDisplay.BackColor = System.Drawing.Color.White
                ' Only the month numbers are compared, so a day from the same month of another
                ' year would also count as current and stay white.
                lblWeekdayName.BackColor = System.Drawing.Color.White
            Else
                'Month != Month
                pnlDisplay.BackColor = System.Drawing.Color.LightGray
                lblWeekdayName.BackColor = System.Drawing.Color.LightGray
            End If

            ' This runs after the month shading, so today's colours override grey. Day, month
            ' and year are compared.
            If m_dtmDisplayDay.Day() = Now.Day Then
                'Now.day = display day
                'Check Month
                If m_dtmDisplayDay.Month() = Now.Month() AndAlso m_dtmDisplayDay.Year() = Now.Year() Then
                    'Now month == display month
                    pnlDisplay.BackColor = Color.LightGoldenrodYellow
                    lblWeekdayName.BackColor = Color.LightGreen
                End If
            End If

            'Determine the selected day
            If m_intControlDate = m_intIndexNumber Then
                ' The selected cell gets a yellow and gold border; other cells copy pnlDisplay's
                ' colour, which already reflects the grey or today step, so their border blends
                ' in.
                pnlOutterPanel.BackColor = Color.Yellow
                pnlDarkColor.BackColor = System.Drawing.Color.Gold

            Else
                pnlOutterPanel.BackColor = pnlDisplay.BackColor
                pnlDarkColor.BackColor = pnlDisplay.BackColor

            End If
            ' Raises the display panel above the outer panels and repaints it immediately rather
            ' than waiting for the message queue.
            pnlDisplay.BringToFront()
            pnlDisplay.Refresh()


        Catch exc As Exception
            strNumber = m_ExceptionHandler.ToString()
            m_ExceptionHandler.HandleException(exc, True)
        End Try
    End Sub
    ''' <summary>
    ''' Empties all five lists and clears every Has flag; each setter invalidates the control, and
    ''' Windows merges those pending invalidations into the next paint.
    ''' </summary>
    Public Sub ClearDataSources()
        'Clear the collecitons
        Try


            ' The list objects are emptied in place, so any reference held by a caller is emptied
            ' too.
            Me.IrrigationForDay.Clear()
            Me.AlarmsForDay.Clear()
            Me.NonWaterWindowsForDay.Clear()
            Me.NotesForDay.Clear()

            Me.HistoricalIrrigationEvents.Clear()

            'Turn off display
            Me.HasIrrigationEvents = False
            Me.HasHistoricalEvents = False
            Me.HasAlarms = False
            Me.HasNonWaterWindows = False
            Me.HasNotes = False

        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        End Try
    End Sub


    Public Property IrrigationForDay() As ControllerEmulation.StartTimeProgramBands
        Get
            Return m_objDayCollections
        End Get

        Set(ByVal Value As ControllerEmulation.StartTimeProgramBands)
            m_objDayCollections = Value
        End Set
    End Property


    Public Property HistoricalIrrigationEvents() As IMSCore.CoreFramework.HistoricalEventsColl
        Get
            Return m_colHistoricalEvents
        End Get

        Set(ByVal Value As IMSCore.CoreFramework.HistoricalEventsColl)
            m_colHistoricalEvents = Value
        End Set
    End Property


    Public Property AlarmsForDay() As IMMSControlsSupport.AlarmsList
        Get
            Return m_objAlarmsCollection
        End Get

        Set(ByVal Value As IMMSControlsSupport.AlarmsList)
            m_objAlarmsCollection = Value
        End Set
    End Property

    Public Property NonWaterWindowsForDay() As IMMSControlsSupport.NonWaterWindowsList
        Get
            Return m_objNonWaterWindowsCollection
        End Get

        Set(ByVal Value As IMMSControlsSupport.NonWaterWindowsList)
            m_objNonWaterWindowsCollection = Value
        End Set
    End Property

    Public Property NotesForDay() As IMSCore.CoreFramework.NotesList
        Get
            Return m_NoteCollection
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.NotesList)
            m_NoteCollection = Value
        End Set
    End Property

#End Region

#Region " User Control Implementation "

    ''' <summary>
    ''' Called only from the constructor, so each instance subscribes to the shared event once. It
    ''' hides the picture boxes because paint draws the icons directly, then fills the shared corner
    ''' rectangles the same way the Resize handler does.
    ''' </summary>
    Private Sub AdjustToolTips()
        'initialize RefreshDisplayDates
        AddHandler RefreshDisplayDates, AddressOf SetDisplayDate

        Dim intTopHz As Integer
        Dim intBottomVt As Integer

        Dim rectTopLeft As Rectangle
        Dim rectTopRight As Rectangle
        Dim rectBottomLeft As Rectangle
        Dim rectBottomRight As Rectangle
        Try

            'set the shape of the icons based on the graphic
            Me.picWater.Visible = False
            Me.picAlarm.Visible = False
            Me.picNonWater.Visible = False
            Me.picNote.Visible = False


            'Get the size of the icon image
            Dim imgIconSize As Integer = imgLstDayView.Images(0).Width
            Dim imgIconVstSize As Integer = imgLstDayView.Images(1).Height

            'Get the width of the daycell
            intTopHz = Me.pnlDisplay.Width
            intBottomVt = Me.pnlDisplay.Height

            'Set the bounds
            rectTopLeft = New Rectangle(5, 5, imgIconSize, imgIconVstSize)
            ' Width comes from image 0 and height from image 1. For example, with 16-pixel icons
            ' on the 102 by 86 designer panel, the right-hand rectangles start at x 81 and the
            ' bottom ones at y 65.
            rectTopRight = New Rectangle((intTopHz - imgIconSize - ICON_MARGIN), 5, imgIconSize, imgIconVstSize)
            rectBottomLeft = New Rectangle(5, (intBottomVt - imgIconVstSize - ICON_MARGIN), imgIconSize, imgIconVstSize)
            rectBottomRight = New Rectangle((intTopHz - imgIconSize - ICON_MARGIN), (intBottomVt - imgIconVstSize - ICON_MARGIN), imgIconSize, imgIconVstSize)

            m_rectBounds(0) = rectTopLeft
            m_rectBounds(1) = rectTopRight
            m_rectBounds(2) = rectBottomLeft
            m_rectBounds(3) = rectBottomRight


        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        End Try

    End Sub
    ''' <summary>
    ''' Raising the shared event from any single cell refreshes every cell, which is how the grid
    ''' picks up a new ZeroDate or ControlDate.
    ''' </summary>
    Public Sub UpdateForMonth()
        RaiseEvent RefreshDisplayDates()
    End Sub
    Private Sub pnlOutterPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblWeekdayName.Click, pnlOutterPanel.Click, pnlDarkColor.Click, lblDay.Click, pnlDisplay.Click
        ' A click anywhere on the cell stores this index as the shared selection; the raise then
        ' recolours all cells, so the previously selected cell reverts to its plain colours.
        m_intControlDate = m_intIndexNumber
        RaiseEvent RefreshDisplayDates()
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first because AdjustToolTips reads imgLstDayView and the size
    ''' of pnlDisplay.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            'Enable double buffering 
            Me.EnableDoubleBuffering()

            'Adjust the tooltips
            Me.AdjustToolTips()
        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        End Try

        AddHandler pnlDisplay.MouseDown, AddressOf pnlDisplay_MouseDown
    End Sub

    Public Sub EnableDoubleBuffering()
        Try
            'Help reduce flicker
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
            Me.UpdateStyles()
        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        End Try


    End Sub

    ''' <summary>
    ''' Returns 1 to 4 for the first corner rectangle that contains the point, checked in the order
    ''' 0 to 3. With no match the function keeps the Integer default 0, which the double-click
    ''' handler treats as a request for a new note. Example: with rectangles at x 81 and y 65 for
    ''' 16-pixel icons, the point 85, 70 lies in rectangle 3 and returns 4, the notes corner.
    ''' </summary>
    Private Function GetSelectionIndex(ByVal point As Point) As Integer
        Try
            'Get the selection index based based on int datastatus
            If Me.m_rectBounds(0).Contains(point) Then
                GetSelectionIndex = 1
                Exit Function
            End If
            If Me.m_rectBounds(1).Contains(point) Then
                GetSelectionIndex = 2
                Exit Function
            End If
            If Me.m_rectBounds(2).Contains(point) Then
                GetSelectionIndex = 3
                Exit Function
            End If
            If Me.m_rectBounds(3).Contains(point) Then
                GetSelectionIndex = 4
                Exit Function
            End If
        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds IrrigationForDay from each included controller's emulator and sets
    ''' HasIrrigationEvents to match whether any band was found.
    ''' </summary>
    Private Sub LoadIrrigationForDay()
        'unify to provde the irrigation for this 
        'day for the screen....

        Dim timeCurrent As DateTime
        Dim collDayBands As ControllerEmulation.StartTimeProgramBands
        Dim objBand As ControllerEmulation.StartTimeProgramBand
        Dim ctlController As IMSCore.CoreFramework.ControllerBase
        Dim intProgCount As Integer

        Try
            'Add day to set time than loop until we get all days on the indexed date object
            timeCurrent = Me.DisplayDate

            'Now Extract bands from the current program on the current day
            Me.IrrigationForDay.Clear()



            'loop through all included controllers
            For Each ctlController In Me.AnalysisMGR.InludedControllers

                'Loop through all progams
                For intProgCount = 1 To 1

                    'Skip if this controller does not have a dedicated emulator
                    If ctlController.Emulator Is Nothing Then
                        ' Continue For moves to the next pass of the inner loop; since that loop
                        ' runs once, this skips the controller.
                        Continue For
                    End If

                    'First thing we need to check is that the date being passed
                    'is today or forward since what is already completed is moot for this control
                    Try
                        ' DateValue(CStr(Now)) is today at midnight, so days before today get no
                        ' predicted bands, while today and later days do.
                        If timeCurrent >= DateValue(CStr(Now)) Then
                            'Continue as probably is and get the bands for the day

                            'Get this program's day collection for the selected
                            collDayBands = ctlController.Emulator.BandCollectionsByDay(intProgCount - 1)

                            'Check land count
                            If collDayBands IsNot Nothing Then
                                If collDayBands.Count > 0 Then
                                    'Get the current band for the day
                                    For Each objBand In collDayBands
                                        ' Only bands with a positive duration are kept.
                                        If objBand.Duration > 0 Then
                                            IrrigationForDay.Add(objBand)
                                        End If
                                    Next

                                End If

                            End If 'Collection of day bands
                        End If 'Can we process this date
                    Catch ex As Exception
                        'Simply skks
                    End Try
                Next
            Next 'loop through the controllers

            ' The flag follows the rebuilt list, so the icon disappears when no band qualifies.
            If Me.IrrigationForDay.Count > 0 Then
                Me.HasIrrigationEvents = True
            Else
                Me.HasIrrigationEvents = False
            End If

        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the dialog for the corner under the stored point. Corner 1 shows irrigation, 2 alarms,
    ''' 3 non-water windows and 4 notes, and no corner starts a new note. A branch does nothing when
    ''' its Show flag is off or its Has flag is not set.
    ''' </summary>
    Private Sub ToolTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlDisplay.DoubleClick
        'Set the index to the proper location
        Dim intIndex As Integer

        Dim dlgListDisplay As frmDisplayList
        Dim cnHistEvents As System.Data.SqlClient.SqlConnection
        Dim ds As System.Data.DataSet
        Dim converted As Boolean = False
        Dim csHistEvents As System.Data.DataTable
        Dim dtMergedHist As System.Data.DataTable

        Dim dlgNoteInput As frmNoteInput
        Dim dlgNotesDisplayList As frmDisplayList

        Try
            'find the current index of the point
            intIndex = Me.GetSelectionIndex(Me.m_ptCurrentPoint)
            ' Cleared first so that EditNote stays inert unless the notes branch sets it again.
            m_flgNoteSelected = False

            'Determine what should be doneL
            Select Case intIndex
                Case 0  'Note?
                    If ShowNotes Then

                        dlgNoteInput = New frmNoteInput(Me.DisplayDate)
                        dlgNoteInput.RefDate = Me.DisplayDate   'DateTime if a new note is required
                        dlgNoteInput.NoteReference = Nothing
                        dlgNoteInput.ShowDialog()

                        If dlgNoteInput.DialogResult = DialogResult.OK Then
                            'Did we get a note in there?
                            If CType(Len(dlgNoteInput.NoteReference.NoteMessage), Boolean) Then
                                ' Len of the message converts to True when it is non-zero, so an
                                ' empty note raises nothing.
                                RaiseEvent NoteAdded(Me, dlgNoteInput.NoteReference)
                            End If
                        End If
                    End If
                Case 1  'Irrigation
                    If ShowIrrigation Then
                        If HasIrrigationEvents Then
                            'Setup the display list building and fill it proper items
                            dlgListDisplay = New frmDisplayList(Me.AnalysisMGR, Me.DisplayDate)
                            ' Reruns the watering-window analysis for this single day before
                            ' LoadIrrigationForDay rebuilds the bands from the emulators.
                            Me.AnalysisMGR.RunAnalysisForSelectedControllers(Me.DisplayDate, Me.DisplayDate, ControllerEmulation.EmulationOptions_e.WateringWindow, Me.AnalysisMGR.InludedControllers)
                            LoadIrrigationForDay()
                            dlgListDisplay.DataSource = Me.IrrigationForDay
                            dlgListDisplay.ShowDialog()
                            Try
                                If dlgListDisplay IsNot Nothing Then
                                    dlgListDisplay.Dispose()
                                End If
                            Catch exc As Exception

                            End Try
                        ElseIf HasHistoricalEvents Then
                            ' The historical path is taken only when there are no predicted
                            ' events; the connection is disposed in the Finally below.
                            cnHistEvents = New System.Data.SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

                            Try
                                'Setup the display list building and fill it proper items
                                dlgListDisplay = New frmDisplayList(Me.AnalysisMGR, Me.DisplayDate)

                                ds = New System.Data.DataSet("HistoricalIrrigation")
                                dtMergedHist = New System.Data.DataTable("HistoricalIrrigation")

                                For Each ctlBase As IMSCore.CoreFramework.ControllerBase In Me.AnalysisMGR.InludedControllers
                                    ' Each controller returns its own table for the day; tables
                                    ' that are not Nothing are merged into one.
                                    csHistEvents = ctlBase.GetHistoricalIrrigationEventsForDay(Me.DisplayDate.Date, ctlBase.ControllerID, cnHistEvents, False)
                                    'Do an initial check on the first table for content
                                    If csHistEvents IsNot Nothing AndAlso csHistEvents.Rows.Count > 0 Then
                                        ' Becomes True once any controller returns rows and stays
                                        ' True for the remaining controllers.
                                        converted = True
                                    End If

                                    If csHistEvents IsNot Nothing Then
                                        dtMergedHist.Merge(csHistEvents)
                                    End If

                                Next
                                ' The merged table is attached only when some controller had rows;
                                ' otherwise the dialog receives Nothing.
                                If converted Then
                                    ds.Tables.Add(dtMergedHist)
                                End If

                                If converted Then
                                    dlgListDisplay.DataSource = ds
                                Else
                                    dlgListDisplay.DataSource = Nothing
                                End If

                                'now signal display
                                dlgListDisplay.ShowDialog()

                                Try
                                    If dlgListDisplay IsNot Nothing Then
                                        dlgListDisplay.Dispose()
                                    End If
                                Catch exc As Exception

                                End Try

                            Finally
                                If cnHistEvents IsNot Nothing Then cnHistEvents.Dispose()
                            End Try
                        End If
                    End If
                Case 2  'Alarms and "On Today"
                    If ShowAlarms Then
                        If HasAlarms Then
                            'Setup the display list building and fill it proper items
                            dlgListDisplay = New frmDisplayList(Me.AnalysisMGR, Me.DisplayDate)

                            'Get the alarms
                            cnHistEvents = New System.Data.SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)


                            Try
                                ' The list is cleared and reloaded from the database, so the
                                ' dialog shows stored alarms rather than those added through
                                ' AddRecord.
                                Me.AlarmsForDay.Clear()
                                Dim dtStart As DateTime
                                Dim dtEnd As DateTime

                                dtStart = Me.DisplayDate.Date
                                ' 86399 seconds after midnight is 23:59:59 of the same day, so the
                                ' query range covers the whole displayed day.
                                dtEnd = dtStart.AddSeconds(86399)

                                For Each ctlBase As IMSCore.CoreFramework.ControllerBase In Me.AnalysisMGR.InludedControllers

                                    Dim lstAlm As List(Of IMSCore.CoreFramework.Alarm) = IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetAlarmsByControllerAndDate(cnHistEvents, ctlBase, dtStart, dtEnd)
                                    If lstAlm IsNot Nothing AndAlso lstAlm.Count > 0 Then
                                        Me.AlarmsForDay.AddRange(lstAlm.ToArray())
                                    End If
                                Next
                            Finally
                                If cnHistEvents IsNot Nothing Then cnHistEvents.Dispose()
                            End Try
                            dlgListDisplay.DataSource = Me.AlarmsForDay
                            dlgListDisplay.ShowDialog()
                            Try
                                If dlgListDisplay IsNot Nothing Then
                                    dlgListDisplay.Dispose()
                                End If
                            Catch exc As Exception

                            End Try
                        End If
                    End If

                Case 3  'Watering Windows
                    If ShowNonWaterWindows Then
                        If HasNonWaterWindows Then
                            'Setup the display list building and fill it proper items
                            dlgListDisplay = New frmDisplayList(Me.AnalysisMGR, Me.DisplayDate)

                            ' Non-water windows are shown as collected, with no reload.
                            dlgListDisplay.DataSource = Me.NonWaterWindowsForDay
                            dlgListDisplay.ShowDialog()

                            Try
                                If dlgListDisplay IsNot Nothing Then
                                    dlgListDisplay.Dispose()
                                End If
                            Catch exc As Exception

                            End Try
                        End If
                    End If
                Case 4  'Notes
                    If ShowNotes Then
                        ' With no notes, a Note is built with the localized default message, the
                        ' current time, Once recurrence and New status.
                        If Me.NotesForDay.Count = 0 Then
                            'Open a new note
                            m_flgNoteSelected = True
                            Dim nt As New IMSCore.CoreFramework.Note
                            nt.NoteMessage = GenericCommManager.I18n.GetString("CTLS_NOTE_1664")
                            nt.NoteDate = Now
                            nt.Recurrence = IMSCore.IMMSEnums.EnumNoteRecurrence.Once
                            nt.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.New
                        Else
                            'Build new diaolg
                            dlgNotesDisplayList = New frmDisplayList(Me.AnalysisMGR, Me.DisplayDate)
                            'Fill the notes
                            dlgNotesDisplayList.DataSource = Me. _
                             NotesForDay
                            dlgNotesDisplayList.ShowDialog()
                            ' Acts only when a note was picked and the dialog did not end with
                            ' Cancel.
                            If Not dlgNotesDisplayList.SelectedNote Is Nothing AndAlso dlgNotesDisplayList.DialogResult <> Windows.Forms.DialogResult.Cancel Then
                                'ReEnable the ok btn
                                dlgNotesDisplayList.btnOK.Enabled = True
                                dlgNotesDisplayList.btnDelete.Enabled = True

                                ' IsEdit opens the note dialog through EditNote; IsDelete raises
                                ' NoteDeleted; any other outcome clears the selection flag.
                                If dlgNotesDisplayList.IsEdit Then
                                    m_flgNoteSelected = True
                                    EditNote(dlgNotesDisplayList.SelectedNote)
                                ElseIf dlgNotesDisplayList.IsDelete Then
                                    RaiseEvent NoteDeleted(Me, dlgNotesDisplayList.SelectedNote)
                                    dlgNotesDisplayList.DataSource = Me. _
                                     NotesForDay
                                Else
                                    m_flgNoteSelected = False
                                End If
                            End If
                            Try
                                If dlgNotesDisplayList IsNot Nothing Then
                                    dlgNotesDisplayList.Dispose()
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Case Else
            End Select
        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        Finally
            ' Only the note-input dialog from corner 0 is disposed here; the list dialogs are
            ' disposed inside their own branches.
            If dlgNoteInput IsNot Nothing Then dlgNoteInput.Dispose()
        End Try
    End Sub

    Public Shared Property SysObject() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return m_objIMMSSystem
        End Get
        Set(ByVal value As IMSCore.CoreFramework.IMMSSystem)
            m_objIMMSSystem = value
        End Set
    End Property


    ''' <summary>
    ''' Edits or creates a note and returns it, or returns Nothing on cancel, on deletion or when
    ''' m_flgNoteSelected is False.
    ''' </summary>
    Private Function EditNote(ByVal currNote As IMSCore.CoreFramework.Note) As IMSCore.CoreFramework.Note
        Dim dlgNote As frmNoteInput
        Dim dtToUse As DateTime
        Dim newDlgNote As frmNoteInput
        Try

            If Me.m_flgNoteSelected = True Then
                'Basically if no note display the diaolge
                If Me.NotesForDay.Count > 0 Then
                    ' The dialog opens on the note's own date, while RefDate carries the cell's
                    ' date.
                    dtToUse = currNote.NoteDate
                    'Setup call
                    dlgNote = New frmNoteInput(dtToUse)
                    dlgNote.RefDate = Me.DisplayDate
                    dlgNote.NoteReference = currNote
                    dlgNote.ShowDialog()
                    ' Cancelling returns Nothing without raising any event.
                    If dlgNote.DialogResult <> DialogResult.OK Then
                        Return Nothing
                    End If

                    'Fire off if
                    If CType(Len(dlgNote.NoteReference.NoteMessage), Boolean) = False Then
                        ' An emptied message counts as a deletion: HasNotes is cleared and
                        ' NoteDeleted is raised with that note.
                        Me.HasNotes = False
                        RaiseEvent NoteDeleted(Me, dlgNote.NoteReference)
                        Return Nothing
                    Else
                        ' The edited note is moved to the displayed day before NoteEdited is
                        ' raised.
                        dlgNote.NoteReference.NoteDate = Me.DisplayDate
                        RaiseEvent NoteEdited(Me, dlgNote.NoteReference)
                        Return dlgNote.NoteReference
                    End If
                Else
                    'No note was in place so simply create a new note with Message as New
                    newDlgNote = New frmNoteInput(Me.DisplayDate)
                    ' This branch runs when the list is empty and opens a blank note dialog.
                    newDlgNote.RefDate = Me.DisplayDate
                    newDlgNote.NoteReference = Nothing
                    newDlgNote.ShowDialog()

                    ' DialogResult is not checked here; the outcome depends on the message length
                    ' alone.
                    If CType(Len(newDlgNote.NoteReference.NoteMessage), Boolean) = False Then
                        RaiseEvent NoteDeleted(Me, newDlgNote.NoteReference)
                    Else
                        RaiseEvent NoteAdded(Me, newDlgNote.NoteReference)
                    End If

                    Return newDlgNote.NoteReference

                End If

            End If
        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        Finally
            If dlgNote IsNot Nothing Then dlgNote.Dispose()
            If newDlgNote IsNot Nothing Then newDlgNote.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Clears the panel to its back colour, then draws each icon whose Has and Show flags are both
    ''' set, plus a recurrence letter on the note icon. Exceptions are swallowed so a failed paint
    ''' leaves the cell blank rather than showing the handler.
    ''' </summary>
    Private Sub pnlDisplay_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlDisplay.Paint
        Dim sbcBrush As SolidBrush
        Dim fntMessage As Font
        Dim sngLoc As Single
        Dim sngTop As Single

        Try
            'Pormpt user through includeed properties
            'Basically clear the original image and a bounding box
            e.Graphics.Clear(Me.pnlDisplay.BackColor)

            'Display all itms
            If Me.HasIrrigationEvents AndAlso Me.ShowIrrigation Then
                'Watering window event
                e.Graphics.DrawImage(Me.imgLstDayView.Images.Item(0), New PointF(5, 5))
            End If

            ' Image 4 is drawn at the same top-left spot after image 0, so when both flags are set
            ' the historical icon covers the predicted one.
            If Me.HasHistoricalEvents AndAlso Me.ShowIrrigation Then
                'Watering window event
                e.Graphics.DrawImage(Me.imgLstDayView.Images.Item(4), New PointF(5, 5))
            End If

            ' The corner positions here use each image's own size with the 5-pixel margins,
            ' matching m_rectBounds when the images share the size used there.
            If Me.HasAlarms AndAlso Me.ShowAlarms Then
                'Alarm
                e.Graphics.DrawImage(Me.imgLstDayView.Images.Item(1), New PointF(Me.pnlDisplay.Width - Me.imgLstDayView.Images.Item(1).Width - 5, 5))
            End If

            If Me.HasNonWaterWindows AndAlso Me.ShowNonWaterWindows Then
                'non water window
                e.Graphics.DrawImage(Me.imgLstDayView.Images.Item(2), New PointF(5, Me.pnlDisplay.Height - Me.imgLstDayView.Images.Item(2).Height - 5))
            End If

            If Me.HasNotes AndAlso Me.ShowNotes Then
                'Note
                e.Graphics.DrawImage(Me.imgLstDayView.Images.Item(3), New PointF(Me.pnlDisplay.Width - Me.imgLstDayView.Images.Item(3).Width - 5, Me.pnlDisplay.Height - Me.imgLstDayView.Images.Item(3).Height - 5))

                'Add Day View For Notes
                fntMessage = New Font(Me.Font.FontFamily, 10, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), GraphicsUnit.Pixel)

                With fntMessage
                    ' Badge anchor is the note icon's top-left corner. Example: on a 102 by 86
                    ' panel with a 16-pixel icon, sngLoc is 81 and sngTop 65, so the letter is
                    ' drawn at 83, 67.
                    sngLoc = New PointF((Me.pnlDisplay.Width - Me.imgLstDayView.Images.Item(3).Width - 5), Me.pnlDisplay.Height - Me.imgLstDayView.Images.Item(3).Height - 5).X
                    sngTop = New PointF((Me.pnlDisplay.Width - Me.imgLstDayView.Images.Item(3).Width - 5), Me.pnlDisplay.Height - Me.imgLstDayView.Images.Item(3).Height - 5).Y
                    ' With more than one note only the icon is drawn, since m_eNoteType reflects
                    ' just the last note added.
                    If Me.NotesForDay.Count > 1 Then
                        'Do nothing
                    Else
                        Try
                            ' Once shows a black 1; weekly, monthly and yearly show localized
                            ' letters in steel blue, tomato and olive green.
                            Select Case m_eNoteType
                                Case NoteGraphicType_e.Once
                                    sbcBrush = New SolidBrush(Color.Black)
                                    e.Graphics.DrawString("1", fntMessage, sbcBrush, sngLoc + 2, sngTop + 2)
                                Case NoteGraphicType_e.Weekly
                                    sbcBrush = New SolidBrush(Color.SteelBlue)
                                    e.Graphics.DrawString(GenericCommManager.I18n.GetString("CTLS_W_2214"), fntMessage, sbcBrush, sngLoc + 2, sngTop + 2)
                                Case NoteGraphicType_e.Monthly
                                    sbcBrush = New SolidBrush(Color.Tomato)
                                    e.Graphics.DrawString(GenericCommManager.I18n.GetString("CTLS_M_2215"), fntMessage, sbcBrush, sngLoc + 2, sngTop + 2)
                                Case NoteGraphicType_e.Yearly
                                    sbcBrush = New SolidBrush(Color.DarkOliveGreen)
                                    e.Graphics.DrawString(GenericCommManager.I18n.GetString("CTLS_Y_2216"), fntMessage, sbcBrush, sngLoc + 2, sngTop + 2)
                                Case Else
                            End Select
                        Catch ex As Exception

                        Finally
                            sbcBrush.Dispose()
                        End Try

                    End If
                End With
                ' The font is created on each paint that shows notes and disposed here.
                fntMessage.Dispose()
            End If



        Catch exc As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Recomputes the shared corner rectangles from the current pnlDisplay size, as AdjustToolTips
    ''' does, so hit-testing follows the new layout.
    ''' </summary>
    Private Sub ctlSingleDayView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try

            Dim intTopHz As Integer
            Dim intBottomVt As Integer

            Dim rectTopLeft As Rectangle
            Dim rectTopRight As Rectangle
            Dim rectBottomLeft As Rectangle
            Dim rectBottomRight As Rectangle


            'Get the size of the icon image
            Dim imgIconSize As Integer = imgLstDayView.Images(0).Width
            Dim imgIconVstSize As Integer = imgLstDayView.Images(1).Height

            'Get the width of the daycell
            intTopHz = Me.pnlDisplay.Width
            intBottomVt = Me.pnlDisplay.Height

            'Set the bounds
            rectTopLeft = New Rectangle(5, 5, imgIconSize, imgIconVstSize)
            rectTopRight = New Rectangle((intTopHz - imgIconSize - ICON_MARGIN), 5, imgIconSize, imgIconVstSize)
            rectBottomLeft = New Rectangle(5, (intBottomVt - imgIconVstSize - ICON_MARGIN), imgIconSize, imgIconVstSize)
            rectBottomRight = New Rectangle((intTopHz - imgIconSize - ICON_MARGIN), (intBottomVt - imgIconVstSize - ICON_MARGIN), imgIconSize, imgIconVstSize)

            m_rectBounds(0) = rectTopLeft
            m_rectBounds(1) = rectTopRight
            m_rectBounds(2) = rectBottomLeft
            m_rectBounds(3) = rectBottomRight

            ' Refresh repaints at once so the icons move to the new corners.
            Me.Refresh()
        Catch exc As Exception
            m_ExceptionHandler.HandleException(exc, True)
        End Try

    End Sub

#End Region

End Class
