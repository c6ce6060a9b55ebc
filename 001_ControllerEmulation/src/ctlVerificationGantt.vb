' Draws a scrollable one-day Gantt chart of emulated controller program runs, with header rows for
' systems, sites and controllers and salmon bars for non water windows. PopulateDatabase resets
' the layout counters, saves its arguments and walks the given controller, site, system or
' collection, handing each emulator or header object to GetGraphData. GetGraphData appends
' rectangles to GraphicsDatabase and, through the window helpers, to NonWWGraphicsDB. The shared
' gridlineYOffset places rows, while currentRow numbers each added graphic for its hex key and for
' the count posted to the host. OnPaint draws the grid, then both databases shifted by
' ActiveRowIndex, then the hovered bar, and a resize repeats PopulateDatabase because every x
' position was computed from the control width.
Imports System.Windows.Forms.ControlPaint
Imports System.Math
Imports L337Toolkit

Public Class ctlVerificationGantt
    'Public declerations
    Public Structure ZoomTransform
        ''' <summary>
        ''' Transform of the graphics image
        ''' </summary>
        ''' <remarks></remarks>
        Public Transform As PointF
        ''' <summary>
        ''' Scale divisor paired with Transform; the structure only groups the two values and has no
        ''' logic of its own.
        ''' </summary>
        Public ZoomDecimal As Single
        ''' <summary>
        ''' Creates new Zoom Transform structure
        ''' </summary>
        ''' <param name="pt">Point transform</param>
        ''' <param name="zoomDec">Zoom decimal amount</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal pt As PointF, ByVal zoomDec As Single)
            Transform = pt
            ZoomDecimal = zoomDec
        End Sub
    End Structure
    ''' <summary>
    ''' Raised once at the end of each PopulateDatabase with currentRow, after all graphics are
    ''' built; a handler can use it as the scroll range for ActiveRowIndex, which has no upper clamp
    ''' of its own.
    ''' </summary>
    Public Event PostRowCount(ByVal sender As Object, ByVal rowCount As Integer)
    ' Private declerations
    '========================================================================
    ' Data base object that holds onto drawing canvas
    ' of the bars and the data. Countains transform properties for zooming
    ' and panning.
    '========================================================================
    Private GraphicsDB, _nonWWGraphicsDB, _graphicsRowItems, _violationsDB As EmuGraphicObjectsDB
    '========================================================================
    ' Emulator that is being displayed
    '========================================================================
    Private emu As Emulator
    '========================================================================
    ' Current drawing row for the graph
    '========================================================================
    Private currentRow As Integer
    '========================================================================
    ' System data (needed to re-create the display easily on a resize)
    '========================================================================
    Private sysDataObj As Object
    ''' <summary>
    ''' Saved 1-based day index; together with sysDataObj, sysDataDate and sysDataNumDays it is
    ''' passed unchanged back into PopulateDatabase by the Resize handler.
    ''' </summary>
    Private sysDataDay As Integer
    Private sysDataDate As Date
    ''' <summary>
    ''' Stored and replayed on resize only; PopulateDatabase saves numDays but lays out the single
    ''' day picked by iDay.
    ''' </summary>
    Private sysDataNumDays As Integer = 1
    '========================================================================
    ' Date day to display on the brivanix
    '========================================================================
    Private displayDay As Date
    Private Const BarHeight As Single = 5.0
    'Nonwater window transformations
    Private gtfNonWW As Drawing2D.Matrix
    '========================================================================
    ' Sets the height of a single row
    '========================================================================
    Private _rowHeight As Single = 18
    '========================================================================
    ' Horizontal offset of the grid
    '========================================================================
    Private posX As Single = 0
    '========================================================================
    ' Interval between bar evaluation of program events
    '========================================================================
    Private evalInterval As Single = 60
    '========================================================================
    ' Index of the day being displayed
    '========================================================================
    Private _activeDay As Integer
    '========================================================================
    ' Vertical position of the next row of bars
    '========================================================================
    Private gridlineYOffset As Single
    'Data structure to list all the Non Water Windows
    Private nonWaterWindowList As New List(Of INonWaterWindow)
    ''' <summary>
    ''' Semi-transparent (alpha 125) hairline pen shared by the grid lines and the hour boxes; it is
    ''' created once and reused on every paint.
    ''' </summary>
    Private lineColor As Pen = New Pen(Color.FromArgb(125, SystemColors.ControlDarkDark), 0.15F)
    Private programHeaderBackColor As Color = Color.DarkGray
    Private _maxPrograms As Integer = 18
    Private _columnZeroBackColor As Color = Color.DarkGray
    '========================================================================
    ' Current highlighted program bar item
    '========================================================================
    Private _selectedProgramItem As BrivanixGraphicObject
    ''' <summary>
    ''' Bottom edge of the last laid-out row in world units; copied from gridlineYOffset after each
    ''' row and divided by RowHeight in RowCount.
    ''' </summary>
    Private yOffset As Single
    ''' <summary>
    ''' Recreated on every drawHourBoxes call, with the previous instance disposed first, so only
    ''' one font handle is held at a time.
    ''' </summary>
    Private hourFont As Font
    Private hourBrush As New SolidBrush(Color.Black)
    ''' <summary>
    ''' Divisor for EffectiveGridColumnWidth. DrawGrid still draws 24 vertical lines, so with a
    ''' larger value the lines cover only part of the width, and with a smaller one the extra lines
    ''' fall past the right edge and are skipped.
    ''' </summary>
    Private _hoursToDisplay As Integer = 24
    ''' <summary>
    ''' Mouse interaction state; OnMouseUp resets it to Normal and OnMouseMove hit-tests only while
    ''' it is Normal.
    ''' </summary>
    Private _mode As Mode = Mode.Normal
    ''' <summary>
    ''' Index of the row scrolled to the top; kept non-negative by ActiveRowIndex.
    ''' </summary>
    Private _activeRow As Integer = 0
    ''' <summary>
    ''' Last row index DrawGrid draws a horizontal line for, inclusive. It starts at 200, so before
    ''' any population the grid shows 201 lines; PopulateDatabase then sets it to currentRow.
    ''' </summary>
    Private _activeRowHeight As Integer = 200
    ''' <summary>
    ''' Vertical scroll offset, recomputed at each paint as minus ActiveRowIndex times RowHeight and
    ''' shared by DrawGrid and DrawControl so grid lines and bars scroll together. Example: row 2
    ''' with RowHeight 18 gives -36.
    ''' </summary>
    Private _transformY As Single
    ''' <summary>
    ''' Exception handler the catch blocks report to, except those that swallow errors silently; the
    ''' label passed here tags its reports.
    ''' </summary>
    Private _callback As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("EmuDisplay")

    'Private enum for setting the current mode that we are in
    Private Enum Mode
        ''' <summary>
        ''' OnMouseMove returns early for every value except Normal.
        ''' </summary>
        Normal
        Panning
        Zooming
        BarMove
        BarSelect
    End Enum
    '========================================================================
    ' Current repeat type for Non Water Windows
    '========================================================================
    Private Enum RepeatType_rt
        ''' <summary>
        ''' Declaration order fixes the numeric values 0 to 4 that IsForceActive maps repeatType
        ''' onto; reordering these members changes which rule a window gets.
        ''' </summary>
        Once
        Daily
        Weekly
        Monthly
        Anually
    End Enum
    'Subs and functions
    Public Sub New()
        InitializeComponent()
        ' Created here so painting and hit-testing have a database before the first
        ' PopulateDatabase; the window and row-item databases stay Nothing until then, which
        ' DrawControl checks for.
        GraphicsDB = New EmuGraphicObjectsDB
        ' Must run at construction so the very first paint already goes through the buffered
        ' OnPaint path.
        Me.EnableDoubleBuffering()
    End Sub

    ''' <summary>
    ''' Gets or sets control top location
    ''' </summary>
    ''' <remarks></remarks>
    Public Property XOffset() As Single
        Get
            Return posX
        End Get
        Set(ByVal Value As Single)
            posX = Value
        End Set
    End Property
    ''' <summary>
    ''' Handle to the database of drawing objects and the method setting those options
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ViolationsDB() As EmuGraphicObjectsDB
        Get
            Return Me._violationsDB
        End Get
        Set(ByVal Value As EmuGraphicObjectsDB)
            Me._violationsDB = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the non water window bars; PopulateDatabase replaces it with a new database each run,
    ''' and DrawControl paints it after GraphicsDatabase, so window bars sit on top of program bars.
    ''' </summary>
    Public Property NonWWGraphicsDB() As EmuGraphicObjectsDB
        Get
            Return Me._nonWWGraphicsDB
        End Get
        Set(ByVal Value As EmuGraphicObjectsDB)
            Me._nonWWGraphicsDB = Value
        End Set
    End Property
    ''' <summary>
    ''' Header rows and program bars; replaced on every PopulateDatabase, after which ActiveRowIndex
    ''' is reapplied so the new database's Transform matches the scroll.
    ''' </summary>
    Public Property GraphicsDatabase() As EmuGraphicObjectsDB
        Get
            Return Me.GraphicsDB
        End Get
        Set(ByVal Value As EmuGraphicObjectsDB)
            Me.GraphicsDB = Value
        End Set
    End Property
    ''' <summary>
    ''' Handle to the database of the row itmes that display what is on the left side of the screen on the grid
    ''' </summary>
    ''' <remarks></remarks>
    Public Property GraphicsRowItems() As EmuGraphicObjectsDB
        Get
            Return Me._graphicsRowItems
        End Get
        Set(ByVal Value As EmuGraphicObjectsDB)
            Me._graphicsRowItems = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets double buffering with all painting done in OnPaint, so the frequent Refresh calls from
    ''' mouse moves and rebuilds repaint into a buffer instead of drawing straight to the screen.
    ''' </summary>
    Public Sub EnableDoubleBuffering()
        ' Set the value of the double-buffering style bits to true.
        Me.SetStyle(ControlStyles.DoubleBuffer Or _
    ControlStyles.UserPaint Or _
    ControlStyles.AllPaintingInWmPaint, _
    True)
        ' Applies the style bits just changed; without it the new styles would not take effect.
        Me.UpdateStyles()
    End Sub
    ''' <summary>
    ''' Gets the total number of rows in the gantt
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property RowCount() As Integer
        Get
            Try
                ' Integer division of the laid-out height by the row height, plus one. Example:
                ' yOffset 90 and RowHeight 18 give 5 + 1 = 6. CLng rounds first, so a RowHeight
                ' below 0.5 becomes 0, throws DivideByZeroException and yields 1.
                Return (CLng(yOffset) \ CLng(RowHeight)) + 1
            Catch ex As DivideByZeroException
                Return 1
            Catch ex As Exception
                Return 1
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Appends a left-column rectangle for sysDev, XOffset wide and one row tall, at world y 0
    ''' because yPos is never assigned, then counts it in currentRow and yOffset; gridlineYOffset is
    ''' left alone. Any exception is swallowed, so the counters may advance with no rectangle added.
    ''' </summary>
    Public Sub PopulateRowItem(ByRef sysDev As Object, ByRef iDay As Integer, ByRef grProps As EmuGraphicStyle2)
        Try
            currentRow += 1
            Dim xPos As Single = 0
            Dim rHeight As Single = Me.RowHeight
            Dim yPos As Single
            Dim ptStart As New PointF(xPos, yPos)
            yOffset += Me.RowHeight
            Dim sz As New SizeF(Me.XOffset, rHeight)
            'Clone the properties
            grProps = CType(grProps.Clone, EmuGraphicStyle2)
            grProps.FillColor = Color.LightSteelBlue
            grProps.LineColor = Color.Black
            grProps.LineWidth = 1
            Dim rectProg As New EmuRectangleGraphic(ptStart, grProps, sz)
            rectProg.ObjectRef = sysDev
            ' Keys are the running counter in hex, so the 26th graphic gets "1A".
            rectProg.Key = Hex(currentRow)

            Me.GraphicsDatabase.GraphicObjects.Add(rectProg)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds every graphic for one day of sysDev and repaints. iDay is 1-based relative to
    ''' stDate; numDays is only saved. The chart shows no bars until this runs, and the Resize
    ''' handler re-runs it with the saved arguments.
    ''' </summary>
    Public Sub PopulateDatabase(ByVal sysDev As Object, ByVal iDay As Integer, ByVal stDate As Date, ByVal numDays As Integer)
        Dim grProps As EmuGraphicStyle2
        Try
            currentRow = 0                      'Clear out the current row being drawn.
            ' All three layout cursors restart at zero so the new layout begins at the top of
            ' world space.
            yOffset = 0
            gridlineYOffset = 0
            'Save off the system data to quickly re-create the gantt on a re-size.
            sysDataDay = iDay
            ' Saved before the walk below, so a resize can retry the rebuild even if this run
            ' throws partway.
            sysDataObj = sysDev
            sysDataDate = stDate
            sysDataNumDays = numDays
            ' iDay 1 yields stDate itself and iDay 3 the date two days later; AddNonWaterWindowBar
            ' tests repeating windows against this date.
            displayDay = stDate.AddDays(iDay - 1)
            Me.GraphicsDatabase = New EmuGraphicObjectsDB()
            ' The new database takes the scroll of the current active row.
            Me.ActiveRowIndex = Me.ActiveRowIndex
            Me.NonWWGraphicsDB = New EmuGraphicObjectsDB()
            Me.GraphicsRowItems = New EmuGraphicObjectsDB()
            ' A fresh list lets windows drawn during an earlier population be drawn again;
            ' GetTimeBarLines uses it to skip windows already drawn.
            Me.nonWaterWindowList = New List(Of INonWaterWindow)
            ' The previously highlighted object belonged to the discarded database.
            Me._selectedProgramItem = Nothing

            '================================== RUN TIME ==================================
            Dim iSiteIdx As Integer
            ' One style object is shared by every GetGraphData call below; the helpers take it
            ' ByRef and may replace it with clones or new styles, so each call starts from
            ' whatever the previous one left.
            grProps = New EmuGraphicStyle2
            'IF the system we are working with is a single controller then..
            If TypeOf (sysDev) Is IController Then
                GetGraphData(sysDev.emulator, iDay, grProps)
            ElseIf TypeOf sysDev Is ISiteObject Then
                For iSiteIdx = 0 To sysDev.sitecontrollers.count - 1
                    GetGraphData(sysDev.sitecontrollers(iSiteIdx).emulator, iDay, grProps)
                Next
            ElseIf TypeOf sysDev Is ISystem Then
                For iSysIdx As Integer = 0 To sysDev.systemsites.count - 1
                    For iSiteIdx = 0 To sysDev.systemsites(iSysIdx).sitecontrollers.count - 1
                        GetGraphData(sysDev.systemsites(iSysIdx).sitecontrollers(iSiteIdx).emulator, iDay, grProps)
                    Next
                Next
            ElseIf TypeOf sysDev Is System.Collections.ICollection Then

                ' Items are tested in this order, so an item matching more than one interface
                ' takes the first branch. A site or system item is passed itself, so GetGraphData
                ' draws its header row and its own windows but not its controllers' bands.
                For i As Integer = 0 To sysDev.count - 1   ' 0 Based array
                    Dim emulatorPrograms As Emulator
                    If TypeOf sysDev(i) Is IController Then
                        emulatorPrograms = sysDev(i).emulator
                        GetGraphData(emulatorPrograms, iDay, grProps)
                    ElseIf TypeOf sysDev(i) Is ISiteObject Then
                        GetGraphData(sysDev(i), iDay, grProps)
                    ElseIf TypeOf sysDev(i) Is ISystem Then
                        GetGraphData(sysDev(i), iDay, grProps)
                    End If
                Next i
            End If
            'we have populated the bars..Now ask the control painter to re-draw the Gantt chart.
            _activeRowHeight = currentRow           'What is the current threshold for the number of rows we can view?
            RaiseEvent PostRowCount(Me, currentRow)   'Who ever raised this can now set new max value for scroll bar.
            ' Repaints synchronously so the new databases show at once.
            Me.Refresh()
        Catch ex As Exception
            _callback.HandleException(ex, False)

        End Try
    End Sub
    ''' <summary>
    ''' Places one window bar inside the current header row, a quarter row high, and hands it to
    ''' AddNonWaterWindowBar, which decides whether it shows on displayDay. The x position comes
    ''' from the start time of day and the width from the hour span, at Width/24 units per hour.
    ''' </summary>
    Private Sub GetNonWaterWindowGraphData(ByRef nwwObject As Object, _
                             ByRef iDay As Integer, _
                             ByRef grProps As EmuGraphicStyle2)
        Dim rowHeight As Single = Me.RowHeight
        Dim sz As SizeF
        Dim xPos As Single
        Dim barHours As Single 'Duration in hours
        Dim ptStart As PointF
        Try
            xPos = 0                                                                'Place the rectangle at zero

            ' DateDiff compares the two times of day on the start's date and returns a whole
            ' number, so minutes are not part of the bar length. The week arguments only matter
            ' for week intervals.
            barHours = DateDiff(DateInterval.Hour, CType(nwwObject, INonWaterWindow).StartTime, CType(nwwObject, INonWaterWindow).StartTime.Date.Add(CType(nwwObject, INonWaterWindow).EndTime.TimeOfDay), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

            ' A negative span means the end time of day is earlier than the start, so the window
            ' crosses midnight and is split in two bars. Example: 22:00 to 02:00 gives -20; with
            ' Width 480 the bars are x 0 to 40 and x 440 to 480.
            If barHours < 0 Then
                For k As Integer = 0 To 1
                    Select Case k
                        Case 0
                            barHours = CType(nwwObject, INonWaterWindow).EndTime.TimeOfDay.TotalHours
                            ' Vertical placement inside the row: with RowHeight 18 the bar starts
                            ' 7.3 below the row top and is 4.5 high.
                            ptStart = New PointF(0, gridlineYOffset + 1 + rowHeight * 0.5 - rowHeight * 0.15)
                            ' This half uses the end time's fractional hours, so minutes do count
                            ' here, unlike the DateDiff span.
                            sz = New SizeF(barHours * ((Me.Width - posX) / 24), rowHeight * 0.25)
                            AddNonWaterWindowBar(CType(nwwObject, INonWaterWindow), grProps, sz, ptStart)

                        Case 1
                            ' Hours from the start time to midnight, for example 24 - 22 = 2.
                            barHours = Abs(24.0 - CType(nwwObject, INonWaterWindow).StartTime.TimeOfDay.TotalHours)
                            ' The x position scales by the full Width while the widths scale by
                            ' Width minus posX; the two agree only while posX is 0.
                            ptStart = New PointF(CType(nwwObject, INonWaterWindow).StartTime.TimeOfDay.TotalHours * (Me.Width / 24.0), gridlineYOffset + 1 + rowHeight * 0.5 - rowHeight * 0.15)
                            sz = New SizeF(barHours * ((Me.Width - posX) / 24), rowHeight * 0.25)
                            AddNonWaterWindowBar(CType(nwwObject, INonWaterWindow), grProps, sz, ptStart)

                    End Select
                Next
            Else
                'Get the start position and offset of the graph object
                ptStart = New PointF(CType(nwwObject, INonWaterWindow).StartTime.TimeOfDay.TotalHours * (Me.Width / 24.0), gridlineYOffset + 1 + rowHeight * 0.5 - rowHeight * 0.15)
                ' A span of 0, for example 08:10 to 08:50, still adds a bar, but with zero width.
                sz = New SizeF(barHours * ((Me.Width - posX) / 24), rowHeight * 0.25)
                AddNonWaterWindowBar(CType(nwwObject, INonWaterWindow), grProps, sz, ptStart)
            End If


        Catch ex As Exception
            ' Failures in either branch are reported, and bars already added for this window stay
            ' in NonWWGraphicsDB.
            _callback.HandleException(ex, True)
        End Try

    End Sub
    '============================================
    ' Name: IsForceActive
    ' Inputs: Non Water Window, current date 
    ' Outputs: True or false
    ' What: Determines if the NWW should be shown on the Gantt
    '===========================================
    Private Function IsForceActive(ByVal nwWindow As INonWaterWindow, ByVal currentDate As Date) As Boolean
        ' Decides from the window's repeat rule whether it appears on currentDate; times of day
        ' are ignored. Any failure, including an object without a repeatType member, is reported
        ' and the function returns False.
        Try
            Dim startDate As Date = nwWindow.StartTime.Date()
            Dim bShow As Boolean = False
            ' repeatType is read late-bound from the runtime object; a value outside 0 to 4
            ' matches no case and leaves bShow False.
            Select Case CType(CObj(nwWindow).repeatType, RepeatType_rt)
                Case RepeatType_rt.Once
                    ' A once-only window that crosses midnight shows on both its start date and
                    ' its end date.
                    If nwWindow.StartTime.Date = currentDate.Date() Or nwWindow.EndTime.Date = currentDate.Date Then
                        bShow = True
                    End If
                Case RepeatType_rt.Daily
                    bShow = True
                Case RepeatType_rt.Weekly
                    ' Only the weekday is compared, so a weekly window also shows on matching
                    ' weekdays before its start date.
                    If startDate.DayOfWeek = currentDate.DayOfWeek Then
                        bShow = True
                    End If
                Case RepeatType_rt.Monthly
                    ' Matching the start date itself, or a later date with the same day of month;
                    ' a window starting on the 31st therefore shows only in months that have a
                    ' 31st.
                    If (DateValue(currentDate) = DateValue(startDate)) Then
                        bShow = True
                    ElseIf (currentDate.Date >= startDate) Then
                        If DateAndTime.Day(currentDate) = DateAndTime.Day(startDate) Then
                            bShow = True
                        End If
                    End If

                Case RepeatType_rt.Anually
                    ' Needs a year at or after the start year plus the same month and day, so a
                    ' window starting on 29 February shows only in leap years.
                    If Year(currentDate) >= Year(startDate) Then
                        If (Month(currentDate) = Month(startDate) And DateAndTime.Day(currentDate) = DateAndTime.Day(startDate)) Then
                            bShow = True
                        End If
                    End If
            End Select
            Return bShow
        Catch ex As Exception
            _callback.HandleException(ex, True)
        End Try
    End Function
    '===================================================================
    ' What: Assigns variables used to draw the NWW and if the needed 
    ' info is available
    ' starts drawing
    '===================================================================
    Private Sub AddNonWaterWindowBar(ByVal nwWindow As INonWaterWindow, _
                             ByRef grProps As EmuGraphicStyle2, _
                             ByVal barSize As SizeF, _
                             ByVal barLocation As PointF)
        ' Adds one window bar to NonWWGraphicsDB only when IsForceActive accepts displayDay; the
        ' caller has already computed the geometry. Failures are swallowed, so a missing image
        ' list entry or a Nothing database drops the bar without any report.
        Try
            If IsForceActive(nwWindow, displayDay) Then
                ' The counter advances per bar, not per row, so keys stay distinct across both
                ' databases and the posted row count includes window bars.
                currentRow += 1
                ' A new style object replaces the caller's grProps through the ByRef parameter.
                grProps = New EmuGraphicStyle2
                grProps.Fill = True
                grProps.FillColor = Color.FromArgb(130, Color.Salmon)
                grProps.LineColor = Color.FromArgb(200, Color.Navy)
                grProps.LineWidth = 0.05
                Dim rectProg As New EmuRectangleGraphic(barLocation, grProps, barSize)
                Dim name As String = ""
                rectProg.Text = name
                rectProg.ObjectRef = nwWindow
                rectProg.GraphicProperties = grProps
                ' Every window bar carries the first image of ImageList1; that list must hold at
                ' least one image.
                rectProg.Image = Me.ImageList1.Images(0)
                rectProg.Key = Hex(currentRow)
                rectProg.GraphicProperties.StringFormat.Alignment = StringAlignment.Near
                Me.NonWWGraphicsDB.GraphicObjects.Add(rectProg)
            End If
        Catch ex As Exception

        End Try
    End Sub
    '===================================================================
    ' What: Adds the header row of a controller and the bars of the
    ' controller's own Non Water Windows
    '===================================================================
    Private Sub AddControllerHeaderRow(ByRef sysObject As Object, ByRef iDay As Integer, ByRef grProps As EmuGraphicStyle2)
        ' Adds a full-width header row naming the controller, then draws the controller's own
        ' windows inside that row before advancing gridlineYOffset by one row.
        Dim rowHeight As Single
        Try
            rowHeight = Me.RowHeight
            ' Anything other than an Emulator adds nothing and leaves the row cursor where it is.
            If sysObject IsNot Nothing AndAlso TypeOf sysObject Is Emulator Then
                currentRow += 1
                Dim xPos As Single = 0
                ' The one-unit offsets keep the rectangle inside the grid line drawn at the row
                ' edge.
                Dim ptStart As New PointF(xPos + 1, gridlineYOffset + 1)
                Dim sz As New SizeF(Me.Width, rowHeight)
                grProps = New EmuGraphicStyle2
                grProps.Fill = True
                grProps.FillColor = Color.FromArgb(200, Color.LightSlateGray)
                grProps.LineColor = Color.FromArgb(10, Color.DarkBlue)
                grProps.LineWidth = 0.1
                Dim rowrect As New EmuRectangleGraphic(ptStart, grProps, sz)
                Dim name As String = "  Controller - " & CType(sysObject, Emulator).Controller.ControllerName
                rowrect.Text = name
                rowrect.ObjectRef = Nothing
                rowrect.GraphicProperties = grProps
                rowrect.Key = Hex(currentRow)
                rowrect.GraphicProperties.StringFormat.Alignment = StringAlignment.Near
                Me.GraphicsDatabase.GraphicObjects.Add(rowrect)
                Try
                    ' Only B family controllers with windows draw them here. The late-bound member
                    ' access sits in its own Try, so a controller without these members still gets
                    ' its header row and the row advance below.
                    If CType(sysObject.controller, IController).ControllerFamily = ControllerFamily_e.BControllerFamily AndAlso sysObject.controller.controllernonwaterwindows.count > 0 Then
                        For nwwIdx As Integer = 0 To sysObject.controller.controllernonwaterwindows.count - 1
                            GetNonWaterWindowGraphData(sysObject.controller.controllernonwaterwindows(nwwIdx), iDay, grProps)
                        Next
                    End If
                Catch ex As Exception

                End Try
                ' yOffset is kept equal to the row cursor so RowCount covers this header.
                gridlineYOffset += rowHeight
                yOffset = gridlineYOffset
            End If
        Catch ex As Exception
            _callback.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Lays out one object. For an emulator it adds the header row, one bar per band of the chosen
    ''' day and the window rows; for a system or site it adds a header row holding that object's own
    ''' windows. Rows advance through gridlineYOffset and every graphic through currentRow.
    ''' </summary>
    Private Sub GetGraphData(ByRef sysObject As Object, ByVal iDay As Integer, ByRef grProps As EmuGraphicStyle2)
        Dim rowHeight As Single
        Dim emulatorObj As Emulator
        Dim sz As SizeF
        Dim xPos As Object
        Try
            ' A Nothing entry adds nothing and leaves every counter unchanged.
            If sysObject Is Nothing Then Exit Sub
            If TypeOf sysObject Is Emulator Then
                ' emu keeps the last emulator processed; emulatorObj stays Nothing for any other
                ' object, which routes it to the header branches below.
                emu = sysObject
                emulatorObj = emu
            End If
            _activeDay = iDay
            ' Converts the 1-based day to the 0-based index into BandCollectionsByDay, treating 0
            ' and negatives as the first day; iDay is ByVal, so the caller's value is untouched,
            ' and _activeDay ends up holding this index.
            iDay -= 1
            If iDay < 0 Then iDay = 0
            _activeDay = iDay
            ' These writes land on the caller's shared style object, before any per-bar style
            ' replaces grProps.
            grProps.Fill = True
            grProps.LineColor = Color.Black
            rowHeight = Me.RowHeight
            If emulatorObj IsNot Nothing Then
                ' A controller without bands on this day gets no header row; GetTimeBarLines below
                ' still runs for it.
                If emulatorObj.BandCollectionsByDay(iDay).Count > 0 Then
                    AddControllerHeaderRow(sysObject, iDay, grProps)
                End If
                If emulatorObj.BandCollectionsByDay(iDay).Count > 0 Then
                    For barIdx As Integer = 0 To emulatorObj.BandCollectionsByDay(iDay).Count - 1
                        Dim band As StartTimeProgramBand = emulatorObj.BandCollectionsByDay(iDay)(barIdx)
                        currentRow += 1
                        ' Example: with Width 480 a band starting at 06:30 gives x 6.5 × 20 = 130,
                        ' and the point below adds 1.
                        xPos = band.StartTimeEmulated.TimeOfDay.TotalHours * (Me.Width / 24)
                        Dim ptStart As New PointF(xPos + 1, gridlineYOffset + 1)
                        ' Duration is in seconds: 5400 s is 1.5 hours, 30 units wide at Width 480
                        ' with posX 0; the bar fills the whole row height.
                        sz = New SizeF(band.Duration / 3600 * ((Me.Width - posX) / 24), rowHeight)
                        grProps = New EmuGraphicStyle2
                        If TypeOf band.ParentStartTime.ParentProgram Is IETProgram Then
                            If CType(band.ParentStartTime.ParentProgram, IETProgram).IsEnabledForET Then
                                ' Programs enabled for ET get their own style type in a fixed
                                ' aquamarine, while all other programs use the program's own
                                ' colour.
                                grProps = New ETProgramBandStyle
                                grProps.Fill = True
                                grProps.FillColor = Color.Aquamarine
                                grProps.LineColor = Color.Black
                                grProps.LineWidth = 1
                            Else
                                grProps.Fill = True
                                grProps.FillColor = band.ParentStartTime.ParentProgram.ProgramColor
                                grProps.LineColor = Color.Black
                                grProps.LineWidth = 1
                            End If
                        Else
                            grProps.Fill = True
                            grProps.FillColor = band.ParentStartTime.ParentProgram.ProgramColor
                            grProps.LineColor = Color.Black
                            grProps.LineWidth = 1
                        End If
                        Dim rowrect As New EmuRectangleGraphic(ptStart, grProps, sz)
                        Dim letterOffset As Byte = 64
                        rowrect.GraphicProperties = grProps
                        'Programs are labelled A, B, C... by their index
                        Dim name As String = Chr(band.ProgramIndex + letterOffset)
                        rowrect.Text = name
                        rowrect.ObjectRef = band
                        rowrect.Key = Hex(currentRow)
                        ' The program keeps a reference to its latest bar, so a program with
                        ' several bands ends up pointing at its last one.
                        band.ParentStartTime.ParentProgram.GraphicObject = rowrect
                        Me.GraphicsDatabase.GraphicObjects.Add(rowrect)
                        'Overlay the Non Water Window of the program on its bar.
                        If TypeOf band.ParentStartTime.ParentProgram Is IACCProgram AndAlso CType(band.ParentStartTime.ParentProgram, IACCProgram).NonWaterWindowRef IsNot Nothing AndAlso CType(band.ParentStartTime.ParentProgram, IACCProgram).NonWaterWindowRef.InUse Then
                            ' The window is drawn 5 units below this band row's top. xPos is
                            ' passed ByRef and overwritten by the helper; that is harmless because
                            ' the next band recomputes it.
                            AddProgramNonWaterWindowBars(CType(band.ParentStartTime.ParentProgram, IACCProgram), grProps, xPos, rowHeight, gridlineYOffset)
                        End If
                        'Move to the next row when the next band belongs to another program.
                        If emulatorObj.BandCollectionsByDay(iDay).Count > 1 Then
                            If barIdx < emulatorObj.BandCollectionsByDay(iDay).Count - 1 Then
                                ' Consecutive bands of the same program share a row: programs
                                ' ordered A, A, B put both A bands on one row and B on the next,
                                ' while A, B, A would give A two rows.
                                If emulatorObj.BandCollectionsByDay(iDay)(barIdx + 1).ParentStartTime.ParentProgram.ProgramIndex <> band.ParentStartTime.ParentProgram.ProgramIndex Then
                                    gridlineYOffset += rowHeight
                                End If
                            Else
                                ' The last band always closes its row.
                                gridlineYOffset += rowHeight
                            End If
                        Else
                            gridlineYOffset += rowHeight
                        End If
                        yOffset = gridlineYOffset
                    Next
                End If
                ' Runs after the bands so every remaining window gets its own row below them;
                ' windows already overlaid on a band row are skipped through nonWaterWindowList.
                ' It advances gridlineYOffset but not yOffset.
                GetTimeBarLines(emulatorObj, grProps)
            ElseIf TypeOf sysObject Is ISystem Then
                ' System header row; ISystem objects never reach the emulator branch because
                ' emulatorObj is Nothing for them.
                currentRow += 1
                xPos = 0
                Dim ptStart As New PointF(xPos + 1, gridlineYOffset + 1)
                sz = New SizeF(Me.Width, rowHeight)
                grProps = New EmuGraphicStyle2
                grProps.Fill = True
                grProps.FillColor = Color.FromArgb(150, Color.LightSlateGray)
                grProps.LineColor = Color.FromArgb(10, Color.DarkBlue)
                grProps.LineWidth = 0.1
                Dim rowrect As New EmuRectangleGraphic(ptStart, grProps, sz)
                Dim name As String = "IMMS System"
                rowrect.Text = name
                rowrect.ObjectRef = Nothing
                ' grProps is the same object rowrect receives next, so setting the alignment
                ' before the assignment has the same effect as after.
                grProps.StringFormat.Alignment = StringAlignment.Near
                rowrect.GraphicProperties = grProps
                rowrect.Key = Hex(currentRow)
                ' The system keeps a reference to its header graphic.
                CType(sysObject, ISystem).GraphicObject = rowrect
                Me.GraphicsDatabase.GraphicObjects.Add(rowrect)
                Try
                    ' NonWaterWindows is read late-bound inside its own Try, so a missing member
                    ' skips the windows but keeps the header and the row advance.
                    If sysObject.NonWaterWindows.count > 0 Then
                        For nwwIdx As Integer = 0 To sysObject.NonWaterWindows.count - 1
                            GetNonWaterWindowGraphData(sysObject.NonWaterWindows(nwwIdx), iDay, grProps)
                        Next
                    End If
                Catch ex As Exception

                End Try
                gridlineYOffset += rowHeight
                yOffset = gridlineYOffset
            ElseIf TypeOf sysObject Is ISiteObject Then
                ' Site header row, filled the same as the system row but with a black outline.
                currentRow += 1
                xPos = 0
                Dim ptStart As New PointF(xPos + 1, gridlineYOffset + 1)
                sz = New SizeF(Me.Width, rowHeight)
                grProps = New EmuGraphicStyle2
                grProps.Fill = True
                grProps.FillColor = Color.FromArgb(150, Color.LightSlateGray)
                grProps.LineColor = Color.FromArgb(10, Color.Black)
                grProps.LineWidth = 0.1
                Dim rowrect As New EmuRectangleGraphic(ptStart, grProps, sz)
                rowrect.GraphicProperties = grProps
                ' The site's ToString supplies the label, prefixed with one space.
                Dim name As String = sysObject.ToString()
                rowrect.Text = " " & name
                rowrect.ObjectRef = Nothing
                rowrect.Key = Hex(currentRow)
                rowrect.GraphicProperties.StringFormat.Alignment = StringAlignment.Near
                CType(sysObject, ISiteObject).GraphicObject = rowrect
                Me.GraphicsDatabase.GraphicObjects.Add(rowrect)
                Try
                    ' SiteNonWaterWindows is late-bound, with the same fallback as the system
                    ' branch.
                    If sysObject.SiteNonWaterWindows.count > 0 Then
                        For nwwIdx As Integer = 0 To sysObject.SiteNonWaterWindows.count - 1
                            GetNonWaterWindowGraphData(sysObject.SiteNonWaterWindows(nwwIdx), iDay, grProps)
                        Next
                    End If
                Catch ex As Exception

                End Try
                gridlineYOffset += rowHeight
                yOffset = gridlineYOffset
            End If
        Catch ex As Exception
            _callback.HandleException(ex, True)
        End Try
    End Sub
    '=================================================================================================================================
    ' Used to display a graphic of the Non Water Window information on the gantt chart. IF a controller has a program with an overlapping
    ' Non Water window the bars will look great on the chart when it is being animated.
    '=================================================================================================================================
    Private Function GetTimeBarLines(ByVal controller As Emulator, ByRef grProps As EmuGraphicStyle2) As Boolean
        ' Draws each in-use window of this controller's programs that is not yet in
        ' nonWaterWindowList on its own row, 5 units below the row top and a quarter row high. It
        ' returns True once any window is drawn and otherwise False.
        Dim _using As IACCProgram
        Dim sz As SizeF
        Dim xPos As Integer
        Try
            ' CInt rounds the row height, so a RowHeight of 18.6 gives bars sized from 19.
            Dim deviceHeight As Integer = CInt(RowHeight) 'Record the height of the row for this controller.
            For Each controllerProg As IProgram In controller.Controller.EmulatorPrograms

                If (TypeOf controllerProg Is IACCProgram) Then 'We can cast a BR PROGRAM TO ACC PROGRAm
                    _using = CType(controllerProg, IACCProgram)     'Cast the B_BProgram to an ACC Program
                    If (_using.NonWaterWindowRef Is Nothing = False) Then 'We have a Program that uses a NON Water Window Valid or not to show on Gantt chart
                        ' Each window is drawn here once and then added to
                        ' nonWaterWindowList.
                        If (nonWaterWindowList.Contains(_using.NonWaterWindowRef) = False) Then
                            ' InUse is tested only after the Contains check; a window not in use
                            ' is neither drawn nor listed, so another program sharing it tests it
                            ' again.
                            If _using.NonWaterWindowRef.InUse() Then
                                GetTimeBarLines = True
                                ' Listed before drawing, so a second program sharing the same
                                ' window finds it in the list and skips it.
                                nonWaterWindowList.Add(_using.NonWaterWindowRef)
                                Dim tNwwTimeStart As System.TimeSpan = _using.NonWaterWindowRef.StartTime.TimeOfDay()
                                Dim timeOfDay As System.TimeSpan = _using.NonWaterWindowRef.EndTime.TimeOfDay()   'Get the time of day Timespan from the nnon water window
                                ' Start later than end means the window crosses midnight and is
                                ' split into two bars on the same row.
                                If (tNwwTimeStart.TotalHours > timeOfDay.TotalHours) Then  'The window wraps around midnight.
                                    For k As Integer = 0 To 1
                                        Select Case k
                                            Case 0
                                                ' Converting TotalSeconds to Integer rounds to the
                                                ' nearest second.
                                                Dim iduration As Integer = timeOfDay.TotalSeconds    'Set the bar length for one side of 12 o'Clock AM
                                                Dim ptStart As PointF
                                                Dim rowrect As EmuRectangleGraphic
                                                currentRow += 1
                                                xPos = 0                                                                'Place the rectangle at zero
                                                ptStart = New PointF(xPos, gridlineYOffset + 5)
                                                sz = New SizeF(((iduration / 3600) * (Me.Width / 24)), deviceHeight * 0.25)
                                                ' Each bar gets a clone of the current style, and
                                                ' the caller's grProps ends up holding the last
                                                ' clone.
                                                grProps = CType(grProps.Clone(), EmuGraphicStyle2)
                                                grProps.FillColor = Color.FromArgb(145, Color.Salmon)
                                                grProps.LineColor = Color.Black
                                                grProps.LineWidth = 1
                                                rowrect = New EmuRectangleGraphic(ptStart, grProps, sz)
                                                rowrect.ObjectRef = _using 'Set the referance to be the program.
                                                rowrect.Image = Me.ImageList1.Images(0)
                                                rowrect.Key = Hex(currentRow)
                                                ' The window points at its latest bar, so in the
                                                ' split case the evening half, when drawn, replaces
                                                ' the morning half.
                                                _using.NonWaterWindowRef.GraphicObject = rowrect     'Set the grapic associated with the background.

                                                Me.NonWWGraphicsDB.GraphicObjects.Add(rowrect)

                                            Case 1
                                                Dim timeSpan As New TimeSpan(24, 0, 0)
                                                Dim maxSeconds As Object = timeSpan
                                                ' maxSeconds holds a boxed TimeSpan, so TotalSeconds
                                                ' is read late-bound and gives 86400; a 22:00 start
                                                ' leaves 86400 - 79200 = 7200 seconds, 2 hours.
                                                Dim iduration As Integer = maxSeconds.TotalSeconds - tNwwTimeStart.TotalSeconds 'Now get the total duration as a measure of 24 minus the time that was setup.  Hence wrap around.
                                                Dim ptStart As PointF
                                                Dim rowrect As EmuRectangleGraphic
                                                ' The counter advances even when this half ends up
                                                ' not drawn.
                                                currentRow += 1
                                                ' Only Draw the time bar if there is a reason to.
                                                If iduration > 0 Then
                                                    xPos = tNwwTimeStart.TotalHours * (Me.Width / 24)
                                                    ptStart = New PointF(xPos, gridlineYOffset + 5)
                                                    sz = New SizeF(((iduration / 3600) * (Me.Width / 24)), deviceHeight * 0.25)
                                                    grProps = CType(grProps.Clone, EmuGraphicStyle2)
                                                    grProps.FillColor = Color.FromArgb(145, Color.Salmon)
                                                    grProps.LineColor = Color.Black
                                                    grProps.LineWidth = 1
                                                    rowrect = New EmuRectangleGraphic(ptStart, grProps, sz)
                                                    rowrect.ObjectRef = _using 'Set the referance to be the program.
                                                    rowrect.Image = Me.ImageList1.Images(0)
                                                    rowrect.Key = Hex(currentRow)
                                                    _using.NonWaterWindowRef.GraphicObject = rowrect     'Set the grapic associated with the background.

                                                    Me.NonWWGraphicsDB.GraphicObjects.Add(rowrect)

                                                End If

                                        End Select
                                    Next
                                    ' Both halves share one row, so a single advance follows them.
                                    gridlineYOffset += deviceHeight         'Next row


                                Else
                                    ' Equal start and end times draw nothing and add no row, yet
                                    ' the window is already in the list.
                                    If (tNwwTimeStart.TotalHours < timeOfDay.TotalHours) Then
                                        ' Example: 06:00 to 09:30 gives 12600 seconds, 3.5 hours,
                                        ' 70 units at Width 480.
                                        Dim iduration As Integer = timeOfDay.TotalSeconds - tNwwTimeStart.TotalSeconds
                                        Dim ptStart As PointF
                                        Dim rowrect As EmuRectangleGraphic
                                        currentRow += 1
                                        xPos = tNwwTimeStart.TotalHours * (Me.Width / 24)
                                        ptStart = New PointF(xPos, gridlineYOffset + 5)
                                        sz = New SizeF(((iduration / 3600) * (Me.Width / 24)), deviceHeight * 0.25)
                                        grProps = CType(grProps.Clone, EmuGraphicStyle2)
                                        grProps.FillColor = Color.FromArgb(145, Color.Salmon)
                                        grProps.LineColor = Color.Black
                                        grProps.LineWidth = 1
                                        rowrect = New EmuRectangleGraphic(ptStart, grProps, sz)
                                        rowrect.ObjectRef = _using 'Set the referance to be the program.
                                        rowrect.Image = Me.ImageList1.Images(0)
                                        rowrect.Key = Hex(currentRow)
                                        _using.NonWaterWindowRef.GraphicObject = rowrect     'Set the grapic associated with the background.

                                        Me.NonWWGraphicsDB.GraphicObjects.Add(rowrect)
                                        gridlineYOffset += deviceHeight

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' On failure the function returns True if a window was already drawn, else False.
            _callback.HandleException(ex, True)
        End Try
    End Function
    '===================================================================
    ' What: Draws the Non Water Window of a program on top of the
    ' program bar row
    '===================================================================
    Private Sub AddProgramNonWaterWindowBars(ByRef accProgram As IACCProgram, ByRef grProps As EmuGraphicStyle2, ByRef xPos As Single, ByRef rowHeight As Single, ByRef yPos As Single)
        ' Draws a program's window over its band row at yPos plus 5, with the same
        ' split-at-midnight geometry as GetTimeBarLines. It checks neither InUse, IsForceActive
        ' nor the list before drawing, so every band of the program draws the window again. It
        ' then adds the window to nonWaterWindowList, which makes GetTimeBarLines skip it.
        Dim sz As SizeF
        Try
            ' Nothing is drawn or listed without a program and window reference.
            If accProgram Is Nothing OrElse accProgram.NonWaterWindowRef Is Nothing Then Exit Sub
            Dim tNwwTimeStart As System.TimeSpan = accProgram.NonWaterWindowRef.StartTime.TimeOfDay()
            Dim timeOfDay As System.TimeSpan = accProgram.NonWaterWindowRef.EndTime.TimeOfDay()
            If (tNwwTimeStart.TotalHours > timeOfDay.TotalHours) Then  'The window wraps around midnight.
                For k As Integer = 0 To 1
                    Select Case k
                        Case 0
                            Dim iduration As Integer = timeOfDay.TotalSeconds    'Set the bar length for one side of 12 o'Clock AM
                            currentRow += 1
                            ' xPos is ByRef, so this write also reaches the caller's variable.
                            xPos = 0                                                                'Place the rectangle at zero
                            Dim ptStart As New PointF(xPos, yPos + 5)
                            sz = New SizeF(((iduration / 3600) * (Me.Width / 24)), rowHeight * 0.25)
                            grProps = CType(grProps.Clone, EmuGraphicStyle2)
                            grProps.FillColor = Color.FromArgb(145, Color.Salmon)
                            grProps.LineColor = Color.Black
                            grProps.LineWidth = 1
                            Dim rowrect As New EmuRectangleGraphic(ptStart, grProps, sz)
                            rowrect.ObjectRef = accProgram
                            rowrect.Image = Me.ImageList1.Images(0)
                            rowrect.Key = Hex(currentRow)
                            accProgram.NonWaterWindowRef.GraphicObject = rowrect     'Set the grapic associated with the background.
                            Me.NonWWGraphicsDB.GraphicObjects.Add(rowrect)

                        Case 1
                            Dim timeSpan As New TimeSpan(24, 0, 0)
                            Dim maxSeconds As Object = timeSpan
                            ' Same late-bound 24-hour total as in GetTimeBarLines; a 23:00 start
                            ' leaves 3600 seconds.
                            Dim iduration As Integer = maxSeconds.TotalSeconds - tNwwTimeStart.TotalSeconds 'Now get the total duration as a measure of 24 minus the time that was setup.  Hence wrap around.
                            currentRow += 1
                            ' Only Draw the time bar if there is a reason to.
                            If iduration > 0 Then
                                xPos = tNwwTimeStart.TotalHours * (Me.Width / 24)
                                Dim ptStart As New PointF(xPos, yPos + 5)
                                sz = New SizeF(((iduration / 3600) * (Me.Width / 24)), rowHeight * 0.25)
                                grProps = CType(grProps.Clone, EmuGraphicStyle2)
                                grProps.FillColor = Color.FromArgb(145, Color.Salmon)
                                grProps.LineColor = Color.Black
                                grProps.LineWidth = 1
                                Dim rowrect As New EmuRectangleGraphic(ptStart, grProps, sz)
                                rowrect.ObjectRef = accProgram
                                rowrect.Image = Me.ImageList1.Images(0)
                                rowrect.Key = Hex(currentRow)
                                accProgram.NonWaterWindowRef.GraphicObject = rowrect     'Set the grapic associated with the background.
                                Me.NonWWGraphicsDB.GraphicObjects.Add(rowrect)
                            End If

                    End Select
                Next
            ElseIf (tNwwTimeStart.TotalHours < timeOfDay.TotalHours) Then
                Dim iduration As Integer = timeOfDay.TotalSeconds - tNwwTimeStart.TotalSeconds
                currentRow += 1
                xPos = tNwwTimeStart.TotalHours * (Me.Width / 24)
                Dim ptStart As New PointF(xPos, yPos + 5)
                sz = New SizeF(((iduration / 3600) * (Me.Width / 24)), rowHeight * 0.25)
                grProps = CType(grProps.Clone, EmuGraphicStyle2)
                grProps.FillColor = Color.FromArgb(145, Color.Salmon)
                grProps.LineColor = Color.Black
                grProps.LineWidth = 1
                Dim rowrect As New EmuRectangleGraphic(ptStart, grProps, sz)
                rowrect.ObjectRef = accProgram
                rowrect.Image = Me.ImageList1.Images(0)
                rowrect.Key = Hex(currentRow)
                accProgram.NonWaterWindowRef.GraphicObject = rowrect     'Set the grapic associated with the background.
                Me.NonWWGraphicsDB.GraphicObjects.Add(rowrect)
            End If
            ' Now add this Non Water Window to the list so that it cannot be added again.
            Me.nonWaterWindowList.Add(accProgram.NonWaterWindowRef)
        Catch ex As Exception
            _callback.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Row shown at the top. The setter clamps negatives to 0 but has no upper bound, moves
    ''' GraphicsDatabase.Transform to match and does not repaint; DrawControl reads the value at the
    ''' next paint.
    ''' </summary>
    Public Property ActiveRowIndex() As Integer
        Get
            Return _activeRow
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0                     'Lower limit
            _activeRow = Value                              'Return the active row
            Try
                If Not Me.GraphicsDatabase Is Nothing Then   'No use in continuing if graphics DB is null
                    ' Example: row 3 with RowHeight 18 gives a Transform of (0, -54);
                    ' NonWWGraphicsDB's transform is not changed here.
                    Me.GraphicsDatabase.Transform = New PointF(0, -(Me.ActiveRowIndex) * (Me.RowHeight))
                End If
            Catch ex As Exception

            End Try

        End Set
    End Property

    '==================================
    ' Name: RowHeight
    ' Inputs: Value as single
    ' Outputs: If value then set and return val row height
    ' What: The row height of the Gantt chart
    '==================================
    Public Property RowHeight() As Single
        Get
            Return _rowHeight
        End Get
        Set(ByVal Value As Single)
            ' Changing it does not rebuild: bars keep the heights they were built with until the
            ' next PopulateDatabase or resize, while the grid and scroll use the new value at the
            ' next paint.
            _rowHeight = Value
        End Set
    End Property
    Public Property ColumnZeroBackColor() As Color
        Get
            Return _columnZeroBackColor
        End Get
        Set(ByVal Value As Color)
            _columnZeroBackColor = Value
        End Set
    End Property
    Public Property HeaderBackColor() As Color
        Get
            Return programHeaderBackColor
        End Get
        Set(ByVal Value As Color)
            programHeaderBackColor = Value
        End Set
    End Property
    Public Property MaxPrograms() As Integer
        Get
            Return _maxPrograms
        End Get
        Set(ByVal Value As Integer)
            _maxPrograms = Value
        End Set
    End Property
    Public Property HoursToDisplay() As Integer
        Get
            Return _hoursToDisplay
        End Get
        Set(ByVal Value As Integer)
            _hoursToDisplay = Value
        End Set
    End Property
    ''' <summary>
    ''' Width of one hour column: Width 480 with posX 0 and 24 hours gives 20. A HoursToDisplay of 0
    ''' gives infinity from Single division rather than an exception.
    ''' </summary>
    Private ReadOnly Property EffectiveGridColumnWidth() As Single
        Get
            Return EffectiveGridWidth / HoursToDisplay
        End Get
    End Property
    ''' <summary>
    ''' Abs keeps the width positive if posX exceeds Width; on failure the property returns 0.
    ''' </summary>
    Private ReadOnly Property EffectiveGridWidth() As Single
        Get
            Try
                Return Abs(Me.Width - posX)
            Catch ex As Exception
                _callback.HandleException(ex, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Paints one hour column as two stacked boxes and writes its time label in the upper box and
    ''' AM or PM in the lower box.
    ''' </summary>
    Private Sub drawHourBoxes(ByVal g As Graphics, ByVal columnIndex As Integer, ByVal ColumnCount As Integer)
        Dim is12HourTimeFormat As Boolean
        Try
            ' The width is multiplied by ColumnCount and xPos by that width, so columnIndex counts
            ' in groups of ColumnCount hours.
            Dim colWidth As Single = EffectiveGridColumnWidth * ColumnCount
            ' With evalInterval 60 the boxes span 59, each half 29.5 high.
            Dim rowHeight As Single = evalInterval - 1 'we are drawing the row backgrounds

            'BOTTOM HalF (half hour in row)
            Dim xPos As Single = columnIndex * colWidth
            Dim yPos As Single = 0

            g.DrawRectangle(lineColor, xPos, yPos, colWidth, rowHeight / 2)
            'We are now going to paint the background of the grid cells.
            'the summer gantt has half hour boxes.
            'TOP HALF (first half hour in row)
            g.DrawRectangle(lineColor, xPos, rowHeight / 2, colWidth, rowHeight / 2)
            Dim div3Hour As String
            'We only paint the AM/PM text for every third hour.
            Dim hour As Integer = columnIndex * 1
            Dim hourStr As String = ""
            ' The label format follows the emulator's shared time format setting compared against
            ' the text "12 Hour".
            If EmulatorShared.GetTimeFormatSetting() = "12 Hour" Then
                ' Every third hour gets AM or PM: hour 0 shows "12:00" AM, hour 15 shows "3:00"
                ' PM.
                If hour Mod 3 = 0 Then
                    If hour = 0 Then
                        div3Hour = 12 & ":00"
                        hourStr = "AM"
                    ElseIf hour >= 12 Then
                        hourStr = "PM"
                        If hour = 12 Then
                            div3Hour = "12:00"
                        Else
                            div3Hour = hour - 12 & ":00"
                        End If
                    Else
                        div3Hour = hour.ToString & ":00"
                        hourStr = "AM"
                    End If
                    is12HourTimeFormat = True
                    'Dimension the upper half of the cell.
                Else
                    ' Other hours get the 12-hour time but leave hourStr empty, so the lower box
                    ' stays blank.
                    If hour = 0 Then
                        div3Hour = 12 & ":00"
                    ElseIf hour >= 12 Then
                        If hour = 12 Then
                            div3Hour = "12:00"
                        Else
                            div3Hour = hour - 12 & ":00"
                        End If
                    Else
                        div3Hour = hour.ToString & ":00"

                    End If
                End If
            Else
                ' 24-hour mode writes the hour as is, for example "15:00", with no AM or PM.
                div3Hour = (hour) & ":00"
            End If
            Dim rectUpperCell As New RectangleF(xPos, yPos, colWidth, rowHeight / 2)
            Dim rectLowerCell As New RectangleF(xPos, rowHeight / 2, colWidth, rowHeight / 2)
            If Me.hourFont IsNot Nothing Then Me.hourFont.Dispose()
            ' The font scales with the box: 29.5 × 0.53 is about 15.6.
            Me.hourFont = New Font(Me.Font.FontFamily, CSng(rectUpperCell.Height * 0.53), FontStyle.Regular)
            g.DrawString(div3Hour, Me.hourFont, hourBrush, rectUpperCell)
            ' Bold is used only for the AM/PM text of every third hour in 12-hour mode.
            If is12HourTimeFormat Then
                hourFont.Dispose()
                hourFont = New Font(Me.Font.FontFamily, CSng(rectUpperCell.Height * 0.53), FontStyle.Bold)
            End If
            g.DrawString(hourStr, Me.hourFont, hourBrush, rectLowerCell)
        Catch ex As Exception
            _callback.HandleException(ex, False)
        End Try
    End Sub
    Private Sub DrawGrid(ByVal g As Graphics)
        ' Draws horizontal row lines that scroll with _transformY and 24 fixed vertical hour
        ' lines. The one-unit left shift applied first stays on this Graphics, so the bars
        ' DrawControl paints afterwards are shifted by it too.
        Try
            'we start at the top -1 pixel as the top edge is handled by the control
            g.TranslateTransform(-1, 0)

            'Write the rows
            For i As Integer = 0 To _activeRowHeight
                Dim LINEOFFSET As Single = i * RowHeight + _transformY
                g.DrawLine(lineColor, 0, LINEOFFSET + 1, Me.Width - 1, LINEOFFSET + 1)
            Next i
            Dim colWidth As Single = EffectiveGridColumnWidth 'Comp the total width of the effective column
            ' Lines mark the right edge of each column: posX 0 with colWidth 20 puts the first at
            ' x 21; positions past Width are skipped.
            For columnIndex As Integer = 1 To 24
                Dim xPos As Single = posX + (columnIndex * (colWidth)) + 1

                If xPos <= Me.Width Then
                    g.DrawLine(lineColor, xPos, 0, xPos, Me.Height - 1)

                End If

            Next columnIndex
        Catch ex As Exception
            _callback.HandleException(ex, False)
        End Try

    End Sub
    '=================================================================================================================================
    ' Receives the graphic event and correctly draws it on the appropriate screen.
    ' as specified by the user and the computer program.
    '=================================================================================================================================
    Private Sub DrawControl(ByVal e As PaintEventArgs)
        ' Paints a whole frame in order: clear, border, grid, then program bars and window bars
        ' under one vertical scroll translation.
        Try
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            g.Clear(Me.BackColor)

            ' Bounds passed to DrawObjects stay in control coordinates even after the translations
            ' below.
            Dim boundRect As New RectangleF(0, 0, Me.Width, Me.Height)
            ControlPaint.DrawBorder3D(e.Graphics, New Rectangle(0, 0, Me.Width, Me.Height))
            ' Computed before DrawGrid so the grid and the bars use the same offset.
            _transformY = -(Me.ActiveRowIndex) * Me.RowHeight
            Me.DrawGrid(e.Graphics)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            'Everytime you transform the image, you have to reset the view port to it's original proportions.
            Dim sngPanX As Single = 1.0!
            Dim sngZoom As Single = 1.0!
            ' Adds to the one-unit left shift DrawGrid left on this Graphics, so bars scroll with
            ' the grid lines.
            e.Graphics.TranslateTransform(0, _transformY)
            If Not _
                    Me.GraphicsDatabase Is Nothing Then
                If Not Me.GraphicsDatabase.GraphicObjects Is Nothing AndAlso Me.GraphicsDatabase.GraphicObjects.Count > 0 Then
                    ' Pan and zoom are both passed as 1, so scrolling comes only from the
                    ' translation above.
                    Me.GraphicsDatabase.DrawObjects(e.Graphics, sngPanX, sngZoom, boundRect)
                End If

            End If
            If Me.NonWWGraphicsDB Is Nothing = False AndAlso Me.NonWWGraphicsDB.GraphicObjects Is Nothing = False Then
                If Me.NonWWGraphicsDB.GraphicObjects.Count > 0 Then
                    ' Painted second so window bars overlay program bars.
                    Me.NonWWGraphicsDB.DrawObjects(e.Graphics, sngPanX, sngZoom, boundRect)

                End If

            End If

        Catch ex As Exception
            _callback.HandleException(ex, True)
        End Try
    End Sub

    '========================================================================
    ' Converts the screen coordinates to graph data points.
    '========================================================================
    Private Function ConvertScreenPtToWorldSpace(ByVal pt As PointF) As PointF
        ' Maps a control point into GraphicsDatabase space by subtracting its Transform and
        ' dividing by ZoomDecimal. Example: Transform Y -54 (row 3, RowHeight 18) and a
        ' ZoomDecimal of 1 map screen y 10 to world y 64. Without a database, or on failure, it
        ' returns (0, 0).
        Dim ptGraphData As PointF
        Try
            If (Not Me.GraphicsDatabase Is Nothing) Then
                ptGraphData.X = (pt.X - Me.GraphicsDatabase.Transform.X) / Me.GraphicsDatabase.ZoomDecimal
                ptGraphData.Y = (pt.Y - Me.GraphicsDatabase.Transform.Y) / Me.GraphicsDatabase.ZoomDecimal
                Return ptGraphData
            End If

            Return New PointF(0, 0)


        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Bar positions and widths were computed from the control width at population time, so a
    ''' resize rebuilds everything from the saved arguments, which also raises PostRowCount again.
    ''' </summary>
    Private Sub DrawControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'Regenerate the graph.
        If Me.sysDataObj Is Nothing = False Then
            PopulateDatabase(CType(Me.sysDataObj, Object), Me.sysDataDay, Me.sysDataDate, Me.sysDataNumDays)
        Else
            ' With nothing populated yet, only the grid is repainted at the new size.
            Me.Refresh()
        End If
    End Sub

#Region "Mouse Event Triggers"

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Try
        Catch ex As Exception
            _callback.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the mode to Normal so hover highlighting resumes.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        Try
            If Not GraphicsDatabase Is Nothing Then
                _mode = Mode.Normal
                Exit Sub
            End If
            _mode = Mode.Normal
        Catch ex As Exception
            _callback.HandleException(ex, True)
        End Try

    End Sub
    '=================================================================================================================================
    ' When the mouse is moving this is called. The bar under the cursor becomes the highlighted bar.
    '=================================================================================================================================
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        Try
            ' Only GraphicsDatabase is searched, so headers and program bars can be highlighted
            ' but window bars cannot.
            If Not GraphicsDatabase Is Nothing Then
                'Check to see if the mouse is over a bar
                Select Case _mode
                    Case Mode.Panning, Mode.Zooming, Mode.BarMove, Mode.BarSelect
                        Exit Sub
                    Case Mode.Normal

                    Case Else
                        Exit Sub
                End Select
                ' The mouse point is converted with the database Transform so the hit test follows
                ' the scroll.
                Dim objItem As BrivanixGraphicObject = GraphicsDatabase.FindObject(ConvertScreenPtToWorldSpace(New PointF(e.X, e.Y)))
                If _
                Not objItem Is Nothing Then
                    _selectedProgramItem = objItem
                Else
                    _selectedProgramItem = Nothing
                End If
                ' Repaints on every mouse move, even when the highlighted object did not change.
                Me.Refresh()

            End If
        Catch ex As Exception
            _callback.HandleException(ex, True)
        End Try

    End Sub
#End Region
#Region "Animated Graphic Pan and Zoom"

    '===========================================================================
    ' Zoom and Pan Control Block
    '===========================================================================
    Public Property GraphicsTransform() As Drawing2D.Matrix
        Get
            Return gtfNonWW
        End Get
        Set(ByVal Value As Drawing2D.Matrix)
            gtfNonWW = Value
        End Set
    End Property
    Public Property ControlStatus() As GraphStatus
        Get
        End Get
        Set(ByVal Value As GraphStatus)
        End Set
    End Property
    Public Enum GraphStatus
        Idle

        Panning

        Zooming

    End Enum
#End Region

#Region "Overides"
    ''' <summary>
    ''' The highlight is drawn last, on top of everything, through the same Graphics that still
    ''' carries the translations DrawGrid and DrawControl applied, so it lines up with the bars.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Try
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Me.DrawControl(e)
            If Not _selectedProgramItem Is Nothing Then
                _selectedProgramItem.DrawHightlighted(e.Graphics)
            End If
        Catch ex As Exception
            _callback.HandleException(ex, False)
        End Try
    End Sub

#End Region

End Class
