' Paints a two-row hour header as a user control, with one column for each hour from 0 up to
' HoursToDisplay minus one. OnPaint clears the surface and passes its Graphics to
' DrawReportTimeLineHeader. That method calls DrawHeaderBlock once per hour to draw the column's
' two stacked cells, its hour label and any AM/PM suffix. The label format follows the shared
' time-format setting and the HoursOnly flag. Resizing and changing HoursOnly repaint at once, and
' drawing errors go to the exception handler rather than out of the paint path.
Option Explicit On
Option Strict On

Imports L337Toolkit

Public Class EmuDisplayHeader
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Number of hour columns; the control width is split evenly among them.
    ''' </summary>
    Private m_iHoursToDisplay As Int32 = 24
    Private m_ehExceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("EmuDisplayHeader")
    Private m_bHoursOnly As Boolean = False
    Private m_penBO As System.Drawing.Pen = New Drawing.Pen(Drawing.Color.Black, 0.15)
    ''' <summary>
    ''' Disposed and recreated in every header block, so the font built in the constructor is
    ''' replaced before any text is drawn.
    ''' </summary>
    Private m_fntHeaders As System.Drawing.Font
    Private m_brushTextColor As System.Drawing.SolidBrush = New Drawing.SolidBrush(Color.Black)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        '
        EnableDoubleBuffering()
        ' Swaps in a regular-style copy of the control font; its FontFamily is what the label
        ' fonts are later built from.
        Me.Font = New Drawing.Font(Me.Font, FontStyle.Regular)
        m_fntHeaders = New Drawing.Font(Me.Font, FontStyle.Underline Or FontStyle.Italic Or FontStyle.Bold)

    End Sub

    ''' <summary>
    ''' Setting this does not repaint, so the new column count appears only at the next paint,
    ''' unlike HoursOnly.
    ''' </summary>
    Public Property HoursToDisplay() As System.Int32
        Get
            Return m_iHoursToDisplay
        End Get
        Set(ByVal Value As System.Int32)
            m_iHoursToDisplay = Value
        End Set
    End Property

    Private Sub DrawReportTimeLineHeader(ByVal grfx As Drawing.Graphics)

        Dim index As Int32
        Dim iBlock As Int32
        Try
            ' For returning all whole hours
            iBlock = 1
            For index = 0 To Me.HoursToDisplay - 1
                DrawHeaderBlock(grfx, index, iBlock)
            Next

        Catch ex As Exception
            Me.m_ehExceptionHandler.HandleException(ex, False)
        End Try


    End Sub
    Private Sub DrawHeaderBlock(ByVal grfx As Drawing.Graphics, ByVal Index As Int32, ByVal urShour As Int32)

        Dim bUnderline As Boolean
        Dim fWidth, leftpos As Single
        Dim fTopRect, fBottomR As RectangleF
        Dim strTime, strSuffix As String
        Dim iTime As Int32
        Dim iTopY As Single
        Dim iTopX As Single
        Try

            ' For example, Width 480 with 24 hours and a step of 1 gives columns 20 wide, so index
            ' 5 starts at x 100.
            fWidth = CType(Me.Width / (Me.HoursToDisplay / urShour), Single)
            ' Height minus one keeps the bottom border inside the control; each cell is half of
            ' this, so Height 41 gives two cells 20 high.
            iTopY = CType(Me.Height - 1, Single)
            leftpos = Index * fWidth

            ' iTopX is never assigned, so the top cell starts at y 0 and the bottom cell begins
            ' where it ends.
            grfx.DrawRectangle(m_penBO, leftpos, iTopX, fWidth, iTopY / 2)
            grfx.DrawRectangle(m_penBO, leftpos, iTopY / 2, fWidth, iTopY / 2)

            iTime = Index * 1
            strSuffix = ""

            ' Only the exact string 12 Hour selects AM/PM labels; any other setting uses the
            ' 24-hour branch below.
            If EmulatorShared.GetTimeFormatSetting = "12 Hour" Then
                If Me.HoursOnly Then

                    ' Every third hour (0, 3, 6, ...) gets an AM/PM suffix and the larger bold
                    ' suffix font; the other hours leave strSuffix empty, so their bottom cell
                    ' shows nothing.
                    If (iTime Mod 3) = 0 Then
                        ' Hour 0 shows as 12 AM, hour 12 keeps 12 but takes PM, and later hours
                        ' drop by 12, so 15 shows 3 PM.
                        If iTime = 0 Then
                            strTime = CType(12, String)
                            strSuffix = "AM"
                        ElseIf iTime >= 12 Then
                            strSuffix = "PM"
                            If iTime = 12 Then
                                strTime = "12"
                            Else
                                strTime = CStr(iTime - 12)
                            End If
                        Else
                            strTime = CType(iTime, String)
                            strSuffix = "AM"
                        End If
                        bUnderline = True
                    Else
                        If iTime = 0 Then
                            strTime = CType(12, String)
                        ElseIf iTime >= 12 Then
                            If iTime = 12 Then
                                strTime = "12"
                            Else
                                strTime = CStr(iTime - 12)
                            End If
                        Else
                            strTime = iTime.ToString
                        End If
                    End If
                Else
                    ' Same rules as above with :00 appended, so hour 0 shows 12:00 AM and hour 21
                    ' shows 9:00 PM.
                    If (iTime Mod 3) = 0 Then
                        If iTime = 0 Then
                            strTime = CType(12, String) & ":00"
                            strSuffix = "AM"
                        ElseIf iTime >= 12 Then
                            strSuffix = "PM"
                            If iTime = 12 Then
                                strTime = "12:00"
                            Else
                                strTime = CStr(iTime - 12) & ":00"
                            End If
                        Else
                            strTime = iTime.ToString & ":00"
                            strSuffix = "AM"
                        End If
                        bUnderline = True
                    Else
                        If iTime = 0 Then
                            strTime = CType(12, String) & ":00"
                        ElseIf iTime >= 12 Then
                            If iTime = 12 Then
                                strTime = "12:00"
                            Else
                                strTime = CStr(iTime - 12) & ":00"
                            End If
                        Else
                            strTime = iTime.ToString & ":00"
                        End If
                    End If
                End If
            Else
                'military time
                If Me.HoursOnly Then
                    ' In 24-hour mode the raw hour is shown with no suffix, for example 15 or
                    ' 15:00.
                    strTime = CType(iTime, String)
                Else
                    strTime = CType(iTime, String) & ":00"
                End If
            End If

            fTopRect = New RectangleF(leftpos, iTopX, fWidth, iTopY / 2)
            fBottomR = New RectangleF(leftpos, iTopY / 2, fWidth, iTopY / 2)
            If m_fntHeaders IsNot Nothing Then m_fntHeaders.Dispose()
            ' Top-cell labels always use a fixed 7-point regular font in the control's font
            ' family.
            m_fntHeaders = New Drawing.Font(Me.Font.FontFamily, 7.0!, FontStyle.Regular)

            grfx.DrawString(strTime, m_fntHeaders, m_brushTextColor, fTopRect)

            ' For suffix hours the font is sized from the cell, so a cell 20 high gives a bold
            ' 9-point suffix.
            If bUnderline Then
                m_fntHeaders.Dispose()
                m_fntHeaders = New Drawing.Font(Me.Font.FontFamily, CType(fTopRect.Height * 0.45, Single), FontStyle.Bold)
            End If
            grfx.DrawString(strSuffix, m_fntHeaders, m_brushTextColor, fBottomR)
        Catch ex As Exception
            Me.m_ehExceptionHandler.HandleException(ex, False)
        End Try
    End Sub


    Public Property HoursOnly() As Boolean
        Get
            Return m_bHoursOnly
        End Get
        Set(ByVal Value As Boolean)
            m_bHoursOnly = Value
            ' Refresh repaints immediately, so the new label format shows at once.
            Refresh()
        End Set
    End Property

    Public Sub EnableDoubleBuffering()
        ' Set the value of the double-buffering style bits to true.
        Me.SetStyle(ControlStyles.DoubleBuffer _
           Or ControlStyles.AllPaintingInWmPaint _
           Or ControlStyles.UserPaint, True)
        Me.UpdateStyles()
    End Sub

    Private Sub Resize_Object(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try

            ' Column widths depend on Width, so every resize needs a full repaint.
            Refresh()

        Catch ex As Exception
            Me.m_ehExceptionHandler.HandleException(ex, False)

        End Try
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            e.Graphics.Clear(Me.BackColor)
            DrawReportTimeLineHeader(e.Graphics)
        Catch ex As Exception
            Me.m_ehExceptionHandler.HandleException(ex, False)
        End Try
    End Sub


End Class
