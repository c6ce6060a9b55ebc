Option Compare Text

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports IMSCore.CoreFramework
Imports IMSCore
Imports L337Toolkit

''' <summary>
''' Draws a 24-hour bar on pnlWindowSurface with the no-water period hatched, or a centered "not
''' set" text when no period is in use. All positions scale with the panel's current width and
''' height.
''' </summary>
Public Class ctlNoWaterWindowIndicator
    Inherits System.Windows.Forms.UserControl
#Region "Member Variables"
    Private mNonWaterWindow As NonWaterWindow
    Private mobjUnexpectedExceptionHandler As New UnexpectedExceptionHandler("ctlNoWaterWindowIndicator")
#End Region
#Region "Events"
    Public Event IndicatorClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event IndicatorSingleClicked(ByVal sender As Object, ByVal e As EventArgs)
#End Region
#Region "Constructor"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Enable double buffering to prevent flickering of the graphics object
        Try
            ' A failure to set the paint styles is swallowed so the control still loads, only
            ' without double buffering.
            Me.EnableDoubleBuffering()
        Catch ex As Exception
            'don't let errors here prevent something from loading
        End Try
    End Sub
#End Region
#Region "Properties"
    Public Sub EnableDoubleBuffering()
        ' These styles apply to the user control itself, while the bar is painted by the
        ' pnlWindowSurface Paint handler.
        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        Me.UpdateStyles()
    End Sub
    '''--------------------------------------------------------------------------------
    ''' <summary>
    '''     Gets or sets a NonWaterWindow object that defines the properties displayed
    '''     by this control instance.
    ''' </summary>
    '''--------------------------------------------------------------------------------
    Public Property NonWaterWindow() As NonWaterWindow
        Get
            Return Me.mNonWaterWindow
        End Get
        Set(ByVal Value As NonWaterWindow)
            ' Nothing is accepted here, and the paint then shows the "not set" text. Refresh
            ' repaints at once, child panels included, so the new window is visible before the
            ' setter returns.
            Me.mNonWaterWindow = Value

            'Just refresh. The paint event should always render the indicator
            'It is not necessary to repaint it as a single function, although
            'this control already exists in memory and this is all that is
            'requested from the property
            Me.Refresh()
        End Set
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' Expects the PaintEventArgs of pnlWindowSurface, because every coordinate is taken from that
    ''' panel's size. Errors go to the exception handler instead of being raised to the caller.
    ''' </summary>
    Public Sub RenderSurface(ByVal e As PaintEventArgs)
        Dim clrSelectedLT As Color
        Dim clrSelectedDK As Color
        Dim g As Graphics
        Dim fntTimes As Font

        Try
            g = e.Graphics

            'Clear the surface
            g.Clear(Color.FromArgb(CType(225, Byte), Color.LightSteelBlue))

            clrSelectedLT = Color.LightCoral
            clrSelectedDK = Color.IndianRed

            ' LightCoral hatch lines on IndianRed. The same brush fills every piece, so a period
            ' split at midnight looks like one continuous band.
            Using useHighPrecision As New HatchBrush(HatchStyle.LightUpwardDiagonal, clrSelectedLT, clrSelectedDK)
                Using pbrFont As New SolidBrush(Color.Black)
                    'If a window object is passed, draw the window based on the parameters
                    'Otherwise, draw the default pattern
                    If Not (NonWaterWindow Is Nothing) Then

                        ' A window that exists but is not in use is drawn as "not set", the same
                        ' as no window.
                        If CType(mNonWaterWindow, NonWaterWindow).InUse Then

                            Dim rectFill As RectangleF
                            Dim rectFill1 As RectangleF
                            Dim rectFill2 As RectangleF
                            'Fill in the no water window. This included 6 distinct pieces
                            'due to the human readable nature of the object representation
                            'but ease of computational difficulty. In a 24 hour (military) representation
                            'of the time, the actual computations are very simple. However,
                            'when reversing the start and end times, the fill logic becomes a bit more complex
                            Dim tsStart As TimeSpan
                            Dim tsEnd As TimeSpan

                            ' Only the time of day counts. The dates on StartTime and EndTime are
                            ' dropped, so a period always lies within one 24-hour cycle.
                            tsStart = CType(mNonWaterWindow, NonWaterWindow).StartTime.TimeOfDay
                            tsEnd = CType(mNonWaterWindow, NonWaterWindow).EndTime.TimeOfDay
                            ' Pixels per hour are Width / 24. With a 240-pixel panel, 08:00 to
                            ' 14:00 is 6 hours, so 60 pixels. Equal start and end give zero width
                            ' and nothing is hatched.
                            Dim intWidth As Single = CType(Math.Abs(tsEnd.TotalHours - tsStart.TotalHours _
                                                              ) * (Me.pnlWindowSurface.Width / 24), Single)

                            'If the end total hour is less than the starttime, reverse the fill
                            'This will give a smooth bridge over midnight
                            '11:30 PM - 1:30 AM would be represented by: (\\\\\\\\\\\\-------------\\\\\\\\\\\)
                            'a continuous bar
                            'Check if times of day overlap midnight (ex. 11/29/06 11:36:54PM to 11/30/06 8:14PM
                            If DateTime.Compare(TimeValue(CStr(mNonWaterWindow.EndTime)), TimeValue(CStr(mNonWaterWindow.StartTime))) < 0 Then

                                'This is an overlap. Get the ending hour first. This is the one
                                'that needs to be filled from Midnight to current.
                                Dim intXEndHour As Single = CType(tsEnd.TotalHours * (Me.pnlWindowSurface.Width / 24), Single)

                                ' Here intWidth is the unhatched gap between end and start, and
                                ' rectFill marks that gap without being drawn. For 240 pixels and
                                ' 23:30 to 01:30 the gap is 22 hours, 220 pixels, and the end lies
                                ' at 15. So 0 to 15 and 235 to 240 are hatched (width 240 - (220 +
                                ' 15) = 5).
                                rectFill = New RectangleF(CType(intXEndHour, Single), 0, intWidth, _
                                    CType(Me.pnlWindowSurface.Height - 1, Single))

                                'start at 0:00 military and draw to the end time, since it's reversed
                                rectFill1 = New RectangleF(0, 0, intXEndHour, CType(Me.pnlWindowSurface.Height - 1, Single))

                                'Start at the starting time and go until the end of the window (24 hours construct)
                                rectFill2 = New RectangleF(intXEndHour + intWidth, 0, _
                                    Me.pnlWindowSurface.Width - (rectFill.Width + rectFill1.Width), _
                                        CType(Me.pnlWindowSurface.Height - 1, Single))

                                g.FillRectangle(useHighPrecision, rectFill1)
                                g.FillRectangle(useHighPrecision, rectFill2)
                            Else 'Normal fill
                                'Draw box fill from 24 hour start time to endtime
                                Dim intXStart As Single = CType(tsStart.TotalHours * (Me.pnlWindowSurface.Width / 24), Single)

                                rectFill = New RectangleF(CType(intXStart, Single), 0, intWidth, _
                                    CType(Me.pnlWindowSurface.Height - 1, Single))

                                g.FillRectangle(useHighPrecision, rectFill)
                            End If

                            ' Ticks at quarters of the width give labels for 6, 12 and 18 hours,
                            ' and none is drawn at 0 or 24. Labels are drawn after the fill so
                            ' they stay on top of the hatch.
                            Dim sngIntervalValue As Single = CType(Me.pnlWindowSurface.Width / 4, Single)

                            '// Create font.
                            '//Text size starts out at control height at normal scaling
                            fntTimes = New Font(Me.Font.FontFamily, CType(((Me.pnlWindowSurface.Height - 1) * 0.75), Single), _
                                GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), GraphicsUnit.Pixel)

                            ' The font is 75% of Height - 1 in pixels, for example 12 pixels for a
                            ' 17-pixel panel. The text is centered vertically using the font's
                            ' line height.
                            Dim sngYLocation As Single = CType((Me.pnlWindowSurface.Height - fntTimes.Height) / 2, Single)
                            Dim sngText As Single = 0
                            For intCount As Integer = 1 To 3

                                sngText = intCount * sngIntervalValue

                                'Draw a string on the line (x, y time value)
                                Dim shsHour As Short = CType((intCount * 6), Short)
                                ' In 24-hour mode all three branches draw the bare hour: 6, 12,
                                ' 18. Each label is centered on its tick by subtracting half its
                                ' measured width.
                                If IMMSTools.Is24HourFormat Then
                                    If shsHour > 12 Then
                                        Dim struMilitary As String = CType(shsHour, String)
                                        Dim rectStringSize As SizeF = g.MeasureString(struMilitary, fntTimes)
                                        g.DrawString(struMilitary, fntTimes, pbrFont, CType((sngText - (rectStringSize.Width / 2)), Single), sngYLocation)
                                    ElseIf shsHour = 12 Then
                                        Dim struMilitary As String = CType(shsHour, String)
                                        Dim rectStringSize As SizeF = g.MeasureString(struMilitary, fntTimes)
                                        g.DrawString(struMilitary, fntTimes, pbrFont, CType((sngText - (rectStringSize.Width / 2)), Single), sngYLocation)
                                    Else
                                        Dim struMilitary As String = CType(shsHour, String)
                                        Dim rectStringSize As SizeF = g.MeasureString(struMilitary, fntTimes)
                                        g.DrawString(struMilitary, fntTimes, pbrFont, CType((sngText - (rectStringSize.Width / 2)), Single), sngYLocation)
                                    End If
                                Else
                                    ' In 12-hour mode 18 becomes "6 PM", 12 stays "12 PM" and 6
                                    ' gives "6 AM", with the suffix taken from FormatAMPMValue.
                                    If shsHour > 12 Then
                                        Dim struMilitary As String = CType((shsHour - 12), String) & " " & GenericCommManager.I18n.FormatAMPMValue("PM")
                                        Dim rectStringSize As SizeF = g.MeasureString(struMilitary, fntTimes)
                                        g.DrawString(struMilitary, fntTimes, pbrFont, CType((sngText - (rectStringSize.Width / 2)), Single), sngYLocation)
                                    ElseIf shsHour = 12 Then
                                        Dim struMilitary As String = CType(shsHour, String) & " " & GenericCommManager.I18n.FormatAMPMValue("PM")
                                        Dim rectStringSize As SizeF = g.MeasureString(struMilitary, fntTimes)
                                        g.DrawString(struMilitary, fntTimes, pbrFont, CType((sngText - (rectStringSize.Width / 2)), Single), sngYLocation)
                                    Else
                                        Dim struMilitary As String = CType(shsHour, String) & " " & GenericCommManager.I18n.FormatAMPMValue("AM")
                                        Dim rectStringSize As SizeF = g.MeasureString(struMilitary, fntTimes)
                                        g.DrawString(struMilitary, fntTimes, pbrFont, CType((sngText - (rectStringSize.Width / 2)), Single), sngYLocation)
                                    End If
                                End If

                            Next
                            fntTimes.Dispose()
                        Else
                            '//Draw temporary 'not set' string, since there is not currently
                            '//nofirewindow data

                            '//Create font.
                            Dim fntNotInUse As New Font(Me.Font.FontFamily, _
                                   CType(((Me.pnlWindowSurface.Height - 1) * 0.65), Single), _
                                   CType((GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD") Or _
                                   GenericCommManager.I18n.GetFontStyle("FNT_STYLE_ITALIC")), FontStyle), _
                                   GraphicsUnit.Pixel)
                            '//Measure the string to see how big the image needs to be.
                            Dim strNone As String = GenericCommManager.I18n.GetString("MDLD_NOTSET_380")
                            ' The text is 65% of Height - 1. It is centered horizontally but drawn
                            ' from the top edge, not centered vertically.
                            Dim stringSize As SizeF = g.MeasureString(strNone, fntNotInUse)
                            '//Center string horizontally
                            '//Draw string to screen.
                            g.DrawString(strNone, fntNotInUse, pbrFont, CType(((Me.pnlWindowSurface.Width / 2) - (stringSize.Width / 2)), Single), 0)
                            fntNotInUse.Dispose()
                        End If
                    Else

                        '//Draw temporary 'not set' string, since there is not currently
                        '//nofirewindow data

                        '//Create font.
                        Dim fntNotInUse As New Font(Me.Font.FontFamily, _
                               CType(((Me.pnlWindowSurface.Height - 1) * 0.65), Single), _
                               CType((GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD") Or _
                               GenericCommManager.I18n.GetFontStyle("FNT_STYLE_ITALIC")), FontStyle), _
                               GraphicsUnit.Pixel)
                        '//Measure the string to see how big the image needs to be.
                        Dim strNone As String = GenericCommManager.I18n.GetString("MDLD_NOTSET_380")
                        ' This is the same "not set" drawing as for a window that is not in use,
                        ' so change both together.
                        Dim stringSize As SizeF = g.MeasureString(strNone, fntNotInUse)
                        '//Center string horizontally
                        '//Draw string to screen.
                        g.DrawString(strNone, fntNotInUse, pbrFont, CType(((Me.pnlWindowSurface.Width / 2) - (stringSize.Width / 2)), Single), 0)
                        fntNotInUse.Dispose()
                    End If
                End Using
            End Using
        Catch ex As Exception
            Me.mobjUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' RenderSurface already handles its own errors, so this catch only covers anything that
    ''' escapes it.
    ''' </summary>
    Private Sub pnlWindowSurface_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlWindowSurface.Paint
        Try
            Me.RenderSurface(e)
        Catch ex As Exception
            Me.mobjUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' The outer panel is cleared to white, and with its docking padding of 2 this shows as a white
    ''' frame around the bar.
    ''' </summary>
    Private Sub pnlOuterPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlOuterPanel.Paint
        Dim g As Graphics = e.Graphics

        'Clear to white
        g.Clear(Color.White)
    End Sub
    ''' <summary>
    ''' Double-clicks on the bar or the control raise IndicatorClicked with the control as sender.
    ''' Windows Forms raises Click on the first click, so IndicatorSingleClicked fires before it.
    ''' </summary>
    Private Sub pnlWindowSurface_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlWindowSurface.DoubleClick, MyBase.DoubleClick
        RaiseEvent IndicatorClicked(Me, e)
    End Sub

    ''' <summary>
    ''' The sender is the control, not the panel.
    ''' </summary>
    Private Sub pnlWindowSurface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlWindowSurface.Click, MyBase.Click
        RaiseEvent IndicatorSingleClicked(Me, e)
    End Sub
#End Region

End Class
