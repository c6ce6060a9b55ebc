' Draws a 24-hour timeline of emulated program run bands for one controller day, with one row per
' program, and shows non-water windows as thin overlay bars. PopulateDatabase turns the emulator's
' bands into positioned rectangle graphics in two object databases, placing them by the control's
' current width and row height; Resize rebuilds them so they match the new size. OnPaint draws the
' background, the grid, then both databases, then the hovered object highlighted. OnMouseMove maps
' the pointer back through the database pan/zoom, hit-tests the non-water-window database before
' the band database, and sets the tooltip and highlight.
Imports System.Drawing.Drawing2D
Imports L337Toolkit

Partial Public Class EmuDisplay

#Region "Declarations"

    ''' <summary>
    ''' Holds one rectangle per emulated run band. PopulateDatabase replaces it on every rebuild, so
    ''' outside references to an older instance stop showing changes.
    ''' </summary>
    Private _graphicsDb As EmuGraphicObjectsDB
    ''' <summary>
    ''' Holds the thin non-water-window bars. It is kept apart from the band database so hit-testing
    ''' can check it first and painting can draw it on top.
    ''' </summary>
    Private _nonWWGraphicsDatabase As EmuGraphicObjectsDB ' non WW individual object database
    ''' <summary>
    ''' Emulator from the last successful PopulateDatabase call, kept so a resize can rebuild with
    ''' the same source.
    ''' </summary>
    Private _em As Emulator
    ''' <summary>
    ''' Running counter across both databases during one rebuild; its hex form gives each graphic
    ''' object a key that is unique within that rebuild.
    ''' </summary>
    Private MaxInstanceIndex As Integer
    ''' <summary>
    ''' Zero-based day index after PopulateDatabase has run; Resize adds 1 back because
    ''' PopulateDatabase expects a one-based day.
    ''' </summary>
    Private _controllerKey As Integer
    ''' <summary>
    ''' Pairs a pan offset with a zoom factor, the same two quantities that ConvertCoordinate reads
    ''' from the graphics database.
    ''' </summary>
    Public Structure ZoomTransform

        Public Transform As PointF
        Public ZoomDecimal As Single
        Public Sub New(ByVal pt As PointF, ByVal zoomDec As Single)

            Transform = pt
            ZoomDecimal = zoomDec

        End Sub
    End Structure
    ''' <summary>
    ''' Exposed through GraphicsTransform; the drawing code shown here resets the Graphics transform
    ''' and does not read this matrix.
    ''' </summary>
    Private _gTransform As System.Drawing.Drawing2D.Matrix

    ''' <summary>
    ''' Pixel height of one program row; bands are placed by it when built, and the grid reads it on
    ''' every paint.
    ''' </summary>
    Private _rowHeight As Single = 15
    ''' <summary>
    ''' Thin, semi-transparent pen (alpha 125, width 0.15) so grid lines stay faint under the bands.
    ''' </summary>
    Private _gridPen As New Pen(Color.FromArgb(125, SystemColors.ControlDarkDark), 0.15)
    Private _headerBackColor As Color = Color.DarkGray
    ''' <summary>
    ''' Number of program rows the grid draws lines for; with 18, DrawGrid draws 19 horizontal lines
    ''' so the last row is closed.
    ''' </summary>
    Private _maxPrograms As Integer = 18
    Private _columnZeroBackColor As Color = Color.DarkGray
    ''' <summary>
    ''' Object under the mouse, set by OnMouseMove and drawn highlighted by OnPaint;
    ''' PopulateDatabase clears it because the old objects are discarded.
    ''' </summary>
    Private _currentBrivanixObject As BrivanixGraphicObject
    ''' <summary>
    ''' Chosen once in the constructor from the culture's long time pattern; only the
    ''' non-water-window tooltip reads it.
    ''' </summary>
    Private _clockIs24Hr As Boolean = False
    ''' <summary>
    ''' Decides what OnMouseMove does; only Normal does hit-testing and tooltips.
    ''' </summary>
    Private _mode As EmuDisplay.Mode = Mode.Normal

    ''' <summary>
    ''' Shared handler used by most Catch blocks; the Boolean passed varies, with OnPaint passing
    ''' False while the mouse and populate paths pass True.
    ''' </summary>
    Private _errHandler As New UnexpectedExceptionHandler("EmuDisplay")

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Sets up empty databases, double buffering and the clock format; bands appear only after
    ''' PopulateDatabase is called with an emulator.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ' Default empty databases mean painting and mouse handling find databases before
        ' PopulateDatabase is first called.
        _graphicsDb = New EmuGraphicObjectsDB
        ' Without these defaults, OnMouseMove would call FindObject on a null non-water-window
        ' database before the first populate.
        _nonWWGraphicsDatabase = New EmuGraphicObjectsDB

        ' Enable double buffering
        EnableDoubleBuffering()

        ' A pattern containing "H" such as "HH:mm:ss" marks a 24-hour clock; one with only "h"
        ' such as "h:mm:ss tt" marks 12-hour. A pattern with neither leaves the default False.
        Dim pInfo As Globalization.DateTimeFormatInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo

        If Not pInfo Is Nothing Then

            ' Like is case-sensitive under the default Option Compare Binary, so "*H*" and "*h*"
            ' tell the two hour formats apart.
            If pInfo.LongTimePattern Like "*H*" Then
                _clockIs24Hr = True
            ElseIf pInfo.LongTimePattern Like "*h*" Then
                _clockIs24Hr = False
            End If
        End If

    End Sub
#End Region

#Region "Public Interfaces"

    ''' <summary>
    ''' Replaced wholesale by PopulateDatabase; anything set here from outside lasts only until the
    ''' next rebuild or resize.
    ''' </summary>
    Property NonWWGraphicsDB() As EmuGraphicObjectsDB
        Get
            Return _nonWWGraphicsDatabase
        End Get
        Set(ByVal Value As EmuGraphicObjectsDB)

            _nonWWGraphicsDatabase = Value

        End Set
    End Property 'NonWWGraphicsDB As EmuGraphicObjectsDB


    Property GraphicsDatabase() As EmuGraphicObjectsDB
        Get
            Return _graphicsDb
        End Get
        Set(ByVal Value As EmuGraphicObjectsDB)

            _graphicsDb = Value

        End Set
    End Property 'GraphicsDatabase As EmuGraphicObjectsDB


    ''' <summary>
    ''' Painting the whole control in WM_PAINT into a back buffer stops the full clear and gradient
    ''' refill from flickering on every mouse-move Refresh; UpdateStyles applies the new bits.
    ''' </summary>
    Public Sub EnableDoubleBuffering()
        ' Set the value of the double-buffering style bits to true.
        MyBase.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or _
           System.Windows.Forms.ControlStyles.DoubleBuffer Or System.Windows.Forms.ControlStyles.UserPaint, True)

        Me.UpdateStyles()
    End Sub

    ''' <summary>
    ''' Rebuilds both databases for one day. iDay is one-based: 1 selects the first day collection,
    ''' and 0 or less is clamped to the first. Pixel positions come from the current width and
    ''' RowHeight, so this has to run again after either changes.
    ''' </summary>
    Public Sub PopulateDatabase(ByVal emu As ControllerEmulation.Emulator, ByVal iDay As Integer)

        Try
            ' Reset before the null check, so even a call with no emulator restarts key numbering.
            MaxInstanceIndex = 0

            ' With no emulator the old databases and highlight are kept as they are, so a resize
            ' before the first real populate changes nothing.
            If emu Is Nothing Then Exit Sub

            _em = emu
            _controllerKey = iDay

            GraphicsDatabase = New EmuGraphicObjectsDB
            NonWWGraphicsDB = New EmuGraphicObjectsDB

            _currentBrivanixObject = Nothing

            ' Set an initial display style
            Dim ggs As New EmuGraphicStyle2

            ' Converts to the zero-based index used by BandCollectionsByDay: day 1 becomes 0. The
            ' clamp keeps day 0 or a negative value on the first collection.
            iDay -= 1  ' This converts the day value to 0 based index
            If iDay < 0 Then iDay = 0
            _controllerKey = iDay

            ggs.Fill = True
            ggs.LineColor = Color.Black

            ' Check whether "NO PROGRAMS" case
            Dim szf As New SizeF
            Dim rowHt As Single = Me.RowHeight

            ' Days beyond the collection get no run bands, though non-water windows below are
            ' still added. With 7 collections, iDay 6 is drawn and iDay 7 is skipped.
            If emu.BandCollectionsByDay.Count > 0 AndAlso emu.BandCollectionsByDay.Count - 1 >= iDay Then

                ' Set row height 
                rowHt = Me.RowHeight

                ' Set runtime bands
                For Each srtBand As StartTimeProgramBand In emu.BandCollectionsByDay(iDay)

                    ' Incremented before use, so the first key is "1".
                    MaxInstanceIndex += 1

                    ' Start Time
                    Dim rectLeft As Single
                    Dim rectTop As Single
                    Dim rectWidth As Single
                    Dim rectHeight As Single

                    ' Only the time of day is used, so the date part of the emulated start has no
                    ' effect on position.
                    Dim start As Date = srtBand.StartTimeEmulated
                    ' X scales hours across the full width: at width 480 each hour is 20 px, so a
                    ' 06:30 start gives 6.5 × 20 = 130.
                    Dim offset As TimeSpan = start.TimeOfDay()

                    ' Original time base
                    rectLeft = CSng(offset.TotalHours * (Me.Width / 24))
                    ' Rows are placed by the parent start time's one-based ProgramIndex, with 1 px
                    ' added to match the grid's 1 px offset: index 3 at height 15 gives 2 × 15 + 1
                    ' = 31.
                    rectTop = (srtBand.ParentStartTime.ProgramIndex - 1) * rowHt + 1
                    Dim locPt As New PointF(rectLeft, rectTop)

                    ' duration
                    rectWidth = (srtBand.Duration / 3600.0) * (Me.Width / 24)
                    ' Width, just computed from Duration in seconds, uses the same hour scale:
                    ' 5400 s is 1.5 h, so 30 px at width 480. The band fills the full row height.
                    rectHeight = rowHt
                    szf = New SizeF(rectWidth, rectHeight)

                    Dim s As String ' assigned to program index


                    ggs = New EmuGraphicStyle2
                    ' Programs that implement IETProgram and are enabled for ET get an Aquamarine
                    ' ETProgramBandStyle. Every other program is filled with its own ProgramColor.
                    ' All three paths use a black outline of width 1.
                    If TypeOf srtBand.ParentStartTime.ParentProgram Is IETProgram Then

                        If CType(srtBand.ParentStartTime.ParentProgram, IETProgram).IsEnabledForET Then
                            ' Program is enabled for ET
                            ggs = New ETProgramBandStyle
                            ggs.Fill = True
                            ggs.FillColor = Color.Aquamarine
                            ggs.LineColor = Color.Black
                            ggs.LineWidth = 1

                        Else
                            ggs.Fill = True
                            ggs.FillColor = srtBand.ParentStartTime.ParentProgram.ProgramColor
                            ggs.LineColor = Color.Black
                            ggs.LineWidth = 1

                        End If
                    Else
                        ggs.Fill = True
                        ggs.FillColor = srtBand.ParentStartTime.ParentProgram.ProgramColor
                        ggs.LineColor = Color.Black
                        ggs.LineWidth = 1


                    End If

                    ' ObjectRef keeps the source band so the tooltip can read its sub-events and
                    ' duration later.
                    Dim ggo As EmuRectangleGraphic = New EmuRectangleGraphic(locPt, ggs, szf)
                    ggo.ObjectRef = srtBand

                    ' The label is a letter from the band's own ProgramIndex: 1 gives "A", 3 gives
                    ' "C" (ASCII 64 + index).
                    s = Chr(srtBand.ProgramIndex + 64)

                    ggo.Text = s

                    ' Unique key
                    ggo.Key = Hex(MaxInstanceIndex)

                    ' Keys come from Hex of the counter, so the 10th object gets "A" and the 26th
                    ' gets "1A".
                    GraphicsDatabase.GraphicObjects.Add(ggo)

                Next
            End If

            ' Non-water-window bars are added only for the ACC controller family, and only for
            ' programs that implement IACCProgram and whose window is InUse.
            If emu.Controller.ControllerFamily = ControllerFamily_e.ACCFamily Then

                ' Now check add ACC non-water windows
                For Each cPrgm As IProgram In emu.Controller.EmulatorPrograms

                    If TypeOf cPrgm Is IACCProgram Then
                        Dim ccP As IACCProgram = CType(cPrgm, IACCProgram)

                        If ccP.NonWaterWindowRef.InUse Then

                            Dim timeSpanStart As System.TimeSpan = ccP.NonWaterWindowRef.StartTime.TimeOfDay
                            Dim timeSpanEnd As System.TimeSpan = ccP.NonWaterWindowRef.EndTime.TimeOfDay
                            Dim rectLeft As Single
                            Dim rectTop As Single
                            Dim rectWidth As Single
                            Dim rectHeight As Single

                            ' A start later than the end means the window crosses midnight and is
                            ' split into two bars. For 22:00 to 06:00 at width 480, one bar runs
                            ' from 0 for 6 h (120 px) and one from 440 px for 2 h (40 px). Equal
                            ' start and end match neither branch, so no bar is drawn.
                            If timeSpanStart.TotalHours > timeSpanEnd.TotalHours Then

                                ' Two graphics for this rectangle
                                For i As Integer = 0 To 1
                                    ' Case 0 draws the part from midnight to the end time; Case 1
                                    ' draws the part from the start time to midnight.
                                    Select Case i
                                        Case 0  ' End of day

                                            ' With the bar starting at x = 0, its length in
                                            ' seconds is the end time's seconds after midnight.
                                            Dim durSecs As Integer = CInt(timeSpanEnd.TotalSeconds)

                                            ' Set mini-band for tail end of program
                                            MaxInstanceIndex += 1

                                            rectLeft = 0
                                            ' The bar sits in the middle of the program's row: 0.5
                                            ' row down, less 0.15 row. For index 2 at height 15
                                            ' that is 15 + 7.5 − 2.25 = 20.25, and the bar's
                                            ' height is 0.25 row, or 3.75.
                                            rectTop = ((ccP.ProgramIndex - 1) * rowHt) + (rowHt * 0.5) - (rowHt * 0.15)
                                            Dim locPt As New PointF(rectLeft, rectTop)

                                            ' duration
                                            rectWidth = (durSecs / 3600.0) * (Me.Width / 24)
                                            rectHeight = rowHt * 0.25
                                            szf = New SizeF(rectWidth, rectHeight)

                                            ' The bar starts from a clone of the most recent band
                                            ' style and then sets its own translucent Salmon fill
                                            ' and black outline.
                                            ggs = CType(ggs.Clone, EmuGraphicStyle2)
                                            ggs.FillColor = Color.FromArgb(145, Color.Salmon)
                                            ggs.LineColor = Color.Black
                                            ggs.LineWidth = 1

                                            Dim ggo As EmuRectangleGraphic = New EmuRectangleGraphic(locPt, ggs, szf)
                                            ggo.ObjectRef = ccP

                                            ' The first ImageList1 image is attached to each bar.
                                            ggo.Image = Me.ImageList1.Images(0)

                                            ggo.Key = Hex(MaxInstanceIndex)

                                            NonWWGraphicsDB.GraphicObjects.Add(ggo)

                                        Case 1  ' Tail start to midnight

                                            ' Seconds left until midnight: 86400 minus the start's
                                            ' seconds, so a 22:00 start leaves 7200.
                                            Dim spanTest As New TimeSpan(24, 0, 0)  ' Time span of one day
                                            Dim tsO As Object = spanTest
                                            ' tsO is Object, so TotalSeconds is resolved by late
                                            ' binding, and the result is converted to Integer when
                                            ' assigned.
                                            Dim tMidnight As Integer = tsO.TotalSeconds - timeSpanStart.TotalSeconds
                                            MaxInstanceIndex += 1

                                            ' A start at exactly midnight leaves nothing to draw.
                                            ' The counter has already moved on, so that key number
                                            ' goes unused.
                                            If tMidnight > 0 Then
                                                rectLeft = CSng(timeSpanStart.TotalHours * (Me.Width / 24))
                                                rectTop = ((ccP.ProgramIndex - 1) * rowHt) + (rowHt * 0.5) - (rowHt * 0.15)
                                                Dim locPt As New PointF(rectLeft, rectTop)

                                                ' duration
                                                rectWidth = (tMidnight / 3600.0) * (Me.Width / 24)
                                                rectHeight = rowHt * 0.25
                                                szf = New SizeF(rectWidth, rectHeight)

                                                ggs = CType(ggs.Clone, EmuGraphicStyle2)
                                                ggs.FillColor = Color.FromArgb(145, Color.Salmon)
                                                ggs.LineColor = Color.Black
                                                ggs.LineWidth = 1

                                                Dim ggo As EmuRectangleGraphic = New EmuRectangleGraphic(locPt, ggs, szf)
                                                ggo.ObjectRef = ccP

                                                ggo.Image = Me.ImageList1.Images(0)

                                                ggo.Key = Hex(MaxInstanceIndex)

                                                NonWWGraphicsDB.GraphicObjects.Add(ggo)
                                            End If

                                    End Select

                                Next

                            ElseIf timeSpanStart.TotalHours < timeSpanEnd.TotalHours Then

                                ' Non-water window total duration
                                Dim durSecs As Integer = CInt(timeSpanEnd.TotalSeconds - timeSpanStart.TotalSeconds)

                                ' Set mini-band for the non-water window
                                MaxInstanceIndex += 1

                                ' Normal same-day window: one bar from start to end, e.g.
                                ' 08:00–10:00 at width 480 is x = 160, width 40.
                                rectLeft = CSng(timeSpanStart.TotalHours * (Me.Width / 24))
                                rectTop = ((ccP.ProgramIndex - 1) * rowHt) + (rowHt * 0.5) - (rowHt * 0.15)
                                Dim locPt As New PointF(rectLeft, rectTop)

                                ' duration
                                rectWidth = (durSecs / 3600.0) * (Me.Width / 24)
                                rectHeight = rowHt * 0.25
                                szf = New SizeF(rectWidth, rectHeight)

                                ggs = CType(ggs.Clone, EmuGraphicStyle2)
                                ggs.FillColor = Color.FromArgb(145, Color.Salmon)
                                ggs.LineColor = Color.Black
                                ggs.LineWidth = 1

                                Dim ggo As EmuRectangleGraphic = New EmuRectangleGraphic(locPt, ggs, szf)
                                ggo.ObjectRef = ccP

                                ggo.Image = Me.ImageList1.Images(0)

                                ggo.Key = Hex(MaxInstanceIndex)
                                NonWWGraphicsDB.GraphicObjects.Add(ggo)

                            End If


                        End If

                    End If

                Next

            End If

            ' Forces an immediate repaint so the new objects appear without waiting for an
            ' invalidation.
            Me.Refresh()

        Catch ex As Exception
            _errHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' Changing this takes effect on bands only at the next PopulateDatabase, but the grid uses the
    ''' new height at the next paint.
    ''' </summary>
    Property RowHeight() As Single
        Get
            Return _rowHeight
        End Get
        Set(ByVal Value As Single)

            _rowHeight = Value
        End Set
    End Property 'RowHeight As Single

    Property ColumnZeroBackColor() As Color
        Get
            Return _columnZeroBackColor
        End Get
        Set(ByVal Value As Color)

            _columnZeroBackColor = Value

        End Set
    End Property 'ColumnZeroBackColor As Color

    Property HeaderBackColor() As Color
        Get
            Return _headerBackColor
        End Get
        Set(ByVal Value As Color)

            _headerBackColor = Value

        End Set
    End Property 'HeaderBackColor As Color


    Property MaxPrograms() As Integer
        Get
            Return _maxPrograms
        End Get
        Set(ByVal Value As Integer)

            _maxPrograms = Value

        End Set
    End Property 'MaxPrograms As Integer

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Horizontal lines are at multiples of RowHeight plus 1 px, matching the band tops. The 24
    ''' vertical lines are at each hour's end, so at width 480 they fall every 20 px, ending at x =
    ''' 480.
    ''' </summary>
    Private Sub DrawGrid(ByVal gfx As Graphics)
        Dim rowSpace As Single
        Dim ptr As Integer
        Dim linePosX As Single
        Dim linePosY As Single

        Try

            For ptr = 0 To MaxPrograms
                linePosY = CSng(ptr * RowHeight)

                gfx.DrawLine(_gridPen, 0, linePosY + 1, Me.Width - 1, linePosY + 1)

            Next ptr

            rowSpace = CSng(Me.Width / 24)
            For ptr = 1 To 24

                linePosX = ptr * rowSpace

                gfx.DrawLine(_gridPen, linePosX, 0, linePosX, Me.Height - 1)

            Next ptr

        Catch ex As Exception
            _errHandler.HandleException(ex, True)
        End Try

    End Sub
    ''' <summary>
    ''' Paint order sets the layering: clear, gradient, 3D border, grid, run bands, then the
    ''' non-water-window bars on top so they show over the rows they cross.
    ''' </summary>
    Private Sub DrawControl(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim frontColor As Color
        Dim gradientBackColor As Color
        Dim gfx As Graphics

        Try
            ' Get reference to graphics
            gfx = e.Graphics
            ' Resetting the transform draws in plain client pixels, the same space
            ' PopulateDatabase used to place objects.
            e.Graphics.ResetTransform()

            ' HighSpeed is used for the background and grid; AntiAlias is turned on only after the
            ' grid, for the objects.
            gfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

            ' Fill background graphic
            gfx.Clear(Me.BackColor)

            ' Get gradient colors
            frontColor = Color.FromArgb(25, Me.BackColor)
            ' The gradient blends from a faint version of BackColor at the top to a translucent
            ' slate gray at the bottom.
            gradientBackColor = Color.FromArgb(85, Color.SlateGray)

            ' Display gradient
            Using backBrush As System.Drawing.Drawing2D.LinearGradientBrush = New LinearGradientBrush(New PointF(0, 0), _
                            New PointF(0, Me.Height), frontColor, gradientBackColor)

                gfx.FillRectangle(backBrush, New Rectangle(0, 0, Me.Width, Me.Height))
            End Using

            ' The full client rectangle, passed to DrawObjects as its drawing bounds.
            Dim bkRect As New RectangleF(0, 0, Me.Width, Me.Height)

            ControlPaint.DrawBorder3D(e.Graphics, New Rectangle(0, 0, Me.Width, Me.Height))

            ' Draw grid

            DrawGrid(e.Graphics)
            gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            ' Initial scale offset
            Dim xOff As Single = 1
            ' Both databases draw with the same offsets of 1, so bars and bands stay lined up with
            ' each other.
            Dim yOff As Single = 1

            ' Draw graphics objects
            If Not GraphicsDatabase Is Nothing AndAlso Not GraphicsDatabase.GraphicObjects Is Nothing AndAlso GraphicsDatabase.GraphicObjects.Count > 0 Then

                GraphicsDatabase.DrawObjects(e.Graphics, xOff, yOff, bkRect)

            End If
            ' Each database is drawn only when it and its object list exist and hold at least one
            ' object.
            If Not NonWWGraphicsDB Is Nothing AndAlso Not NonWWGraphicsDB.GraphicObjects Is Nothing AndAlso NonWWGraphicsDB.GraphicObjects.Count > 0 Then

                NonWWGraphicsDB.DrawObjects(e.Graphics, xOff, yOff, bkRect)

            End If

        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Turns a client-pixel point into database coordinates by undoing the pan and zoom: with
    ''' Transform (10, 0) and ZoomDecimal 2, the point (50, 30) becomes (20, 15).
    ''' </summary>
    Private Function ConvertCoordinate(ByVal pt As PointF) As PointF

        Dim tmpPoint As PointF

        Try
            If Not GraphicsDatabase Is Nothing Then

                ' Both hit-tests in OnMouseMove use this band database's Transform and zoom,
                ' including the one on the non-water-window database.
                tmpPoint.X = (pt.X - GraphicsDatabase.Transform.X) / GraphicsDatabase.ZoomDecimal
                tmpPoint.Y = (pt.Y - GraphicsDatabase.Transform.Y) / GraphicsDatabase.ZoomDecimal

                Return tmpPoint
            Else
                Return New PointF(0, 0)
            End If

        Catch ex As Exception
        End Try

    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Simply stores and returns the matrix; nothing shown here applies it.
    ''' </summary>
    Property GraphicsTransform() As Drawing2D.Matrix
        Get
            Return _gTransform
        End Get
        Set(ByVal Value As Drawing2D.Matrix)

            _gTransform = Value

        End Set
    End Property 'GraphicsTransform As Drawing2D.Matrix


    Enum GraphStatus

        Idle = 0
        Panning = 1
        Zooming = 2

    End Enum
    Private Enum Mode
        Normal = 0
        Panning = 1
        Zooming = 2
        BarMove = 3
        BarSelect = 4


    End Enum
    Property ControlStatus() As GraphStatus
        Get

        End Get
        Set(ByVal Value As GraphStatus)

        End Set
    End Property 'ControlStatus As GraphStatus

#End Region


    ''' <summary>
    ''' The highlight is drawn after DrawControl so the hovered object shows above both databases.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Try
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            ' Draw control
            DrawControl(e)

            If Not _currentBrivanixObject Is Nothing Then
                _currentBrivanixObject.DrawHightlighted(e.Graphics)
            End If

        Catch ex As Exception
            _errHandler.HandleException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Object positions are fixed in pixels when built, so a resize rebuilds them for the same
    ''' emulator and day. The +1 turns the stored zero-based day back into the one-based form
    ''' PopulateDatabase expects.
    ''' </summary>
    Private Sub EmuDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.PopulateDatabase(Me._em, Me._controllerKey + 1)
        Me.Refresh()   ' Force repaint
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try

        Catch ex As System.Exception
            _errHandler.HandleException(ex, True)
        End Try
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Try


        Catch ex As System.Exception
            _errHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the hover text from a graphic's ObjectRef: run bands give duration and total flow,
    ''' ACC programs give their non-water-window times, and anything else gives an empty string.
    ''' </summary>
    Private Overloads Function GetToolTipText(ByVal obj As Object) As String
        Dim selectedObject As StartTimeProgramBand
        Dim eaUnits As FlowUnit_e
        Dim flowTotal As Single
        Dim durationSpan As TimeSpan
        Dim ttStr As String
        Dim ss As Single
        Dim sEaBrand As String
        Dim sSubEvents As Integer
        Dim curSubEvent As EMUSubEvent
        Dim sData As String

        Try
            ' Flow is totalled only when there are sub-events; without them the result is the
            ' duration alone.
            If TypeOf obj Is StartTimeProgramBand Then

                selectedObject = CType(obj, StartTimeProgramBand)

                ' Initialize variables
                ss = 1.0F

                If selectedObject.SubEvents.Count > 0 Then
                    For Each curSubEvent In selectedObject.SubEvents

                        ' Each sub-event adds WaterFlow × its duration in minutes (multiplier ss
                        ' is 1): 10 per minute for 1800 s adds 300.
                        flowTotal += curSubEvent.WaterFlow * (curSubEvent.Duration / 60.0) * ss

                        ' Calc project flow for mode
                        If sSubEvents = 0 Then

                            ' The unit is taken from the first sub-event's station setting only.
                            ' GPM and GPH both count as gallons, and any other setting leaves the
                            ' unit name empty.
                            Select Case curSubEvent.ParentRuntTime.StationDevice.WaterFlowSetting

                                Case WaterFlowSetting_e.GPM, ControllerEmulation.WaterFlowSetting_e.GPH

                                    sEaBrand = "Gallons"
                                    eaUnits = FlowUnit_e.Gallons

                                Case WaterFlowSetting_e.LPM

                                    sEaBrand = "Liters"
                                    eaUnits = FlowUnit_e.Liters

                                Case ControllerEmulation.WaterFlowSetting_e.M3PH

                                    sEaBrand = "Cu. Meters"
                                    eaUnits = FlowUnit_e.CubicMeters

                                Case Else


                            End Select

                        End If

                        sSubEvents += 1

                    Next

                    ' Liters and cubic meters apply gallon-to-unit factors to the total; the
                    ' gallons case keeps the total as it is. A total of 300 under Liters becomes
                    ' 1135.5, shown as "1,136 Liters".
                    Select Case eaUnits

                        Case FlowUnit_e.Gallons


                        Case FlowUnit_e.CubicMeters

                            flowTotal *= 0.003785411784 'GalToCubicMtrConv

                        Case FlowUnit_e.Liters

                            flowTotal *= 3.785 'GalToLiter

                    End Select


                    sData = Format(flowTotal, "#,##0") & " " & sEaBrand

                    ' Duration is in seconds; FormatTimeSpan splits it into a value and a units
                    ' label that are joined with a space, e.g. "1:30 (h:mm)".
                    durationSpan = TimeSpan.FromSeconds(selectedObject.Duration)
                    Dim tspString As String = durationSpan.ToString
                    Dim aTimeString() As String = Me.FormatTimeSpan(durationSpan)
                    tspString = aTimeString(0) & " " & aTimeString(1)

                    ttStr = "Duration = " & tspString & ",  Flow = " & sData

                    Return ttStr

                Else

                    ' This branch computes sData but returns only the duration text.
                    sData = Format(flowTotal, "#,##0") & " " & sEaBrand

                    durationSpan = TimeSpan.FromSeconds(selectedObject.Duration)
                    Dim tspString As String = durationSpan.ToString
                    Dim aTimeString() As String = Me.FormatTimeSpan(durationSpan)
                    tspString = aTimeString(0) & " " & aTimeString(1)

                    ' Result for a band with no sub-events, e.g. "Duration = 5 min".
                    ttStr = "Duration = " & tspString
                    Return ttStr

                End If
            ElseIf TypeOf obj Is IACCProgram Then

                ' Check under 1 SCY case
                Dim nwwDuration As Integer = CInt(CType(obj, IACCProgram).NonWaterWindowRef.EndTime.TimeOfDay.TotalMinutes _
                                                - CType(obj, IACCProgram).NonWaterWindowRef.StartTime.TimeOfDay.TotalMinutes)

                ' Non-Water water duration flag                                
                If nwwDuration < 0 Then

                    ' A negative end-minus-start means the window crosses midnight, so it is
                    ' described as two windows split at midnight, e.g. 22:00–06:00 becomes
                    ' midnight to 06:00 and 22:00 to midnight. Equal times give zero and fall
                    ' through to the single-window text.
                    Return "Non Water Windows: (1) Start = 12:00 AM End =" & CType(obj, IACCProgram).NonWaterWindowRef.EndTime.ToShortTimeString() & _
                       ", (2) Start = " & CType(obj, IACCProgram).NonWaterWindowRef.StartTime.ToShortTimeString() & _
                       " End = 12:00 AM"

                ElseIf Me._clockIs24Hr Then
                    ' "H:mm" prints 24-hour times without a leading zero on the hour, e.g. "6:05"
                    ' or "22:00".
                    Return "Non Water Window: Start = " & CType(obj, IACCProgram).NonWaterWindowRef.StartTime.ToString("H:mm") & _
                       " End = " & CType(obj, IACCProgram).NonWaterWindowRef.EndTime.ToString("H:mm")
                Else
                    Return "Non Water Window: Start = " & CType(obj, IACCProgram).NonWaterWindowRef.StartTime.ToShortTimeString() & _
                   " End = " & CType(obj, IACCProgram).NonWaterWindowRef.EndTime.ToShortTimeString()
                End If
            Else
                Return ""


            End If

        Catch ex As Exception
            _errHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Converts timespan to a two element array holding string of correct
    ''' magnitude and units. Output is a two element array with a numeric
    ''' string and a units string
    ''' </summary>
    ''' <param name="span"></param>
    ''' <returns>Returns a two element array with a numeric
    ''' string and a units string</returns>
    ''' <remarks></remarks>
    Private Function FormatTimeSpan(ByVal span As TimeSpan) As String()

        ' Examples: 1 h 30 min gives "1:30" with "(h:mm)", 1 h 30 min 15 s gives "1:30:15", 2 h
        ' exactly gives "2:00:00" with "(h:mm:ss)", 45 s gives "00:45" with "(mm:ss)", and exactly
        ' 5 min gives "5" with "min".
        Dim A(0 To 1) As String

        Try
            ' These branches read the Hours, Minutes and Seconds components of the span, not its
            ' totals.
            If span.Hours > 0 Then


                If span.Minutes > 0 Then

                    If span.Seconds > 0 Then

                        A(0) = span.Hours.ToString & ":" & Format(span.Minutes, "00") & ":" & Format(span.Seconds, "00")
                        A(1) = "(h:mm:ss)"

                    Else

                        A(0) = span.Hours.ToString & ":" & Format(span.Minutes, "00")
                        A(1) = "(h:mm)"

                    End If
                Else

                    If span.Seconds > 0 Then

                        A(0) = span.Hours.ToString & ":" & Format(span.Minutes, "00") & ":" & Format(span.Seconds, "00")
                        A(1) = "(h:mm:ss)"

                    Else

                        A(0) = span.Hours.ToString & ":" & Format(span.Minutes, "00") & ":" & Format(span.Seconds, "00")
                        A(1) = "(h:mm:ss)"

                    End If
                End If
            ElseIf span.Minutes > 0 Then

                If span.Seconds > 0 Then
                    A(0) = Format(span.Minutes, "00") & ":" & Format(span.Seconds, "00")
                    A(1) = "(mm:ss)"

                Else

                    ' A whole number of minutes with no hours uses TotalMinutes converted to text,
                    ' so 5 minutes becomes "5".
                    A(0) = span.TotalMinutes
                    A(1) = "min"

                End If
            ElseIf span.Seconds > 0 Then

                ' Under a minute still uses the mm:ss form with a zero minute field, e.g. "00:45".
                A(0) = Format(span.Minutes, "00") & ":" & Format(span.Seconds, "00")
                A(1) = "(mm:ss)"

            Else
                ' A zero span reaches here and gives "0" with "min".
                A(0) = span.TotalMinutes
                A(1) = "min"

            End If

            Return A
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' In Normal mode, hit-tests the pointer, updates the hover highlight and tooltip, and
    ''' repaints. BarMove and BarSelect do nothing here.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim gObject As BrivanixGraphicObject
        Dim pt As PointF
        Dim ttData As String
        Dim tt As String

        Try
            If Not GraphicsDatabase Is Nothing Then

                Select Case Me._mode

                    Case Mode.BarMove, Mode.BarSelect

                    Case Mode.Normal

                        ' The pointer is mapped into database space before hit-testing so it still
                        ' lines up under any pan or zoom.
                        pt = ConvertCoordinate(New PointF(e.X, e.Y))

                        ' Non-water window check
                        gObject = NonWWGraphicsDB.FindObject(pt)
                        ' The thin non-water-window bars lie inside program rows that bands may
                        ' also cover, so checking them first lets the smaller target win.
                        If Not gObject Is Nothing Then

                            _currentBrivanixObject = gObject
                            ttData = GetToolTipText(gObject.ObjectRef)

                            If ttData.Length = 0 Then
                                ToolTip1.RemoveAll()
                            Else
                                ToolTip1.SetToolTip(Me, ttData)
                            End If
                            ' Repaints so OnPaint draws the new highlight, then stops so the band
                            ' database is not also tested.
                            Me.Refresh()

                            Exit Sub
                        End If

                        ' Checked only when no non-water-window bar is under the pointer.
                        gObject = GraphicsDatabase.FindObject(pt)

                        If Not gObject Is Nothing Then

                            _currentBrivanixObject = gObject
                            tt = GetToolTipText(gObject.ObjectRef)

                            If tt.Length = 0 Then
                                ToolTip1.RemoveAll()
                            Else
                                ToolTip1.SetToolTip(Me, tt)
                            End If

                        Else
                            ' Over empty space the highlight and tooltip are cleared, so nothing
                            ' stays highlighted after the pointer leaves a band.
                            _currentBrivanixObject = Nothing
                            ToolTip1.RemoveAll()
                        End If
                        Me.Refresh()

                End Select

            End If
        Catch ex As System.Exception
            _errHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
