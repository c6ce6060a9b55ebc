' Paints a column of row labels as a user control made of a header panel, whose height follows
' HeaderHeight, and a rows panel drawn in pnlAllRows_Paint. For each row from 1 to Rows, the paint
' handler uses the matching entry of the assigned controller's EmulatorPrograms. It takes that
' program's full name, or else a letter from its ProgramIndex. When there is no controller or it
' has no programs, it falls back to A through F by row number. Labelled rows get their text at the
' row's top-left and a separator line along its bottom edge. Panel resizes and a new Controller
' repaint the control, while changes to Rows and RowHeight wait for the next paint.
Option Strict On
Option Explicit On

Imports L337Toolkit

Public Class EmuDisplayItemsColumn
    Inherits System.Windows.Forms.UserControl


    Public Enum EmuDisplayType
        BrivanixDisplay
        StackDisplay
    End Enum


    Private m_ehExceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("EmuDisplayHeader")
    Private m_penBO As System.Drawing.Pen = New Drawing.Pen(Drawing.Color.Black, 0.5)
    Private m_brushTextColor As System.Drawing.SolidBrush = New Drawing.SolidBrush(Color.Black)

    ''' <summary>
    ''' Number of rows the paint handler walks; values below 1 paint only the cleared background.
    ''' </summary>
    Private m_iRows As Int32 = 60
    Private m_iHeaderHeight As Int32 = 27
    Private m_bDisplayRowNumber As Boolean = True
    Private m_oController As IController
    ''' <summary>
    ''' Row pitch in pixels; row n spans from (n-1) times this to n times this.
    ''' </summary>
    Private m_fRowHeight As Single = 15.0!

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        '
        EnableDoubleBuffering()

    End Sub

    Public Sub EnableDoubleBuffering()
        ' Set the value of the double-buffering style bits to true.
        Me.SetStyle(ControlStyles.DoubleBuffer _
           Or ControlStyles.AllPaintingInWmPaint _
           Or ControlStyles.UserPaint, True)
        Me.UpdateStyles()
    End Sub

    Public Property Rows() As System.Int32
        Get
            Return m_iRows
        End Get
        Set(ByVal Value As System.Int32)
            m_iRows = Value
        End Set
    End Property

    Public Property RowHeight() As Single
        Get
            Return m_fRowHeight
        End Get
        Set(ByVal Value As Single)
            m_fRowHeight = Value
        End Set
    End Property

    Public Property HeaderHeight() As System.Int32
        Get
            Return m_iHeaderHeight
        End Get
        Set(ByVal Value As System.Int32)
            ' Any value is stored, but only a positive one resizes the header panel, whose Resize
            ' handler then refreshes the control.
            m_iHeaderHeight = Value
            If Value > 0 Then
                Me.pnlHeaderRow.Height = CType(Value, Integer)
            End If
        End Set
    End Property
    Private m_iCurrentDayIndex As Int32
    Public Property CurrentDayIndex() As System.Int32
        Get
            Return m_iCurrentDayIndex
        End Get
        Set(ByVal Value As System.Int32)
            m_iCurrentDayIndex = Value
        End Set
    End Property
    Public Property DisplayRowNumber() As Boolean
        Get
            Return m_bDisplayRowNumber
        End Get
        Set(ByVal Value As Boolean)
            m_bDisplayRowNumber = Value
        End Set
    End Property

    Public Property Controller() As IController
        Get
            Return m_oController
        End Get
        Set(ByVal oControllerOld As IController)
            m_oController = oControllerOld
            ' Invalidate(True) also marks the child panels, so the labels are redrawn from the new
            ' controller's programs.
            Me.Invalidate(True)
        End Set
    End Property


    Private Sub pnlAllRows_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlAllRows.Paint
        Dim strNum As String
        Dim prgProgram As IProgram
        Dim iRow As Int32
        Dim fPosY, fPosX As Single
        Dim exN, exN2 As Exception
        Dim sfReportRow As System.Drawing.StringFormat
        Dim sizeReportRow As SizeF
        Dim PositionReportRow As RectangleF
        Dim DrawFont2 As System.Drawing.Font

        Try
            e.Graphics.Clear(Me.pnlAllRows.BackColor)
            e.Graphics.TranslateTransform(0, 1) '1 is the element.bottom and.top value

            If Me.Rows < 1 Then Exit Sub
            ' This cancels the one-pixel shift applied above, so rows are drawn in the panel's own
            ' coordinates.
            e.Graphics.TranslateTransform(0, -1)
            For iRow = 1 To Me.Rows

                ' Bottom edge of the current row; for example, row 3 with RowHeight 15 gives 45,
                ' and its text goes at 30.
                fPosY = iRow * Me.RowHeight

                If Controller IsNot Nothing Then
                    Try

                        ' An empty program list falls back to the row letters, the same as a
                        ' missing controller.
                        If Controller.EmulatorPrograms.Count > 0 Then
                            Try
                                strNum = ""
                                ' Rows map to programs by position, so row 1 uses item 0; any
                                ' exception while fetching or casting leaves the label blank.
                                prgProgram = CType(Controller.EmulatorPrograms.Item(iRow - 1), IProgram)

                                If prgProgram IsNot Nothing Then
                                    ''same as .name for the controller but has event order by.
                                    strNum = (CType(prgProgram, IETProgram).FullName)

                                    ' The full name wins, and only an empty name falls back to a
                                    ' letter.
                                    If Len(strNum) = 0 Then

                                        ' ProgramIndex 1 to 6 maps to A to F; any other index
                                        ' shows the dotted text.
                                        Select Case prgProgram.ProgramIndex
                                            Case 1
                                                strNum = "A"
                                            Case 2
                                                strNum = "B"
                                            Case 3
                                                strNum = "C"
                                            Case 4
                                                strNum = "D"
                                            Case 5
                                                strNum = "E"
                                            Case 6
                                                strNum = "F"
                                            Case Else
                                                strNum = " .... "

                                        End Select
                                    End If
                                End If
                            Catch exN2
                                strNum = ""

                            End Try
                        Else
                            ''set the default in case we are in design mode but really not emulating
                            Select Case iRow
                                Case 1
                                    strNum = "A"
                                Case 2
                                    strNum = "B"
                                Case 3
                                    strNum = "C"
                                Case 4
                                    strNum = "D"
                                Case 5
                                    strNum = "E"
                                Case 6
                                    strNum = "F"
                                Case Else
                                    strNum = ""
                            End Select

                        End If
                    Catch exN

                        strNum = ""
                    End Try

                Else
                    ''set the default in case we are in design mode but really not emulating
                    Select Case iRow
                        Case 1
                            strNum = "A"
                        Case 2
                            strNum = "B"
                        Case 3
                            strNum = "C"
                        Case 4
                            strNum = "D"
                        Case 5
                            strNum = "E"
                        Case 6
                            strNum = "F"
                        Case Else
                            strNum = ""
                    End Select
                End If

                ' Rows with an empty label are skipped entirely, with no text and no separator
                ' line.
                If Len(strNum) > 0 Then

                    ' The label's measured height in lblBold's font sets the drawing size: a bold
                    ' pixel-sized font at 90 percent of that height, in the same family.
                    sizeReportRow = e.Graphics.MeasureString(strNum, Me.lblBold.Font)
                    PositionReportRow = New RectangleF(CType((pnlAllRows.Width - 1) / 2 - sizeReportRow.Width / 2, Single), CType(fPosY - Me.RowHeight, Single), CType(pnlAllRows.Width - 1, Single), RowHeight)
                    DrawFont2 = New Font(lblBold.Font.FontFamily, CType(sizeReportRow.Height * 0.9, Single), FontStyle.Bold, GraphicsUnit.Pixel)
                    sfReportRow = New System.Drawing.StringFormat()
                    sfReportRow.Alignment = Drawing.StringAlignment.Near

                    e.Graphics.DrawString(strNum, DrawFont2, m_brushTextColor, New PointF(2, CType(fPosY - Me.RowHeight, Single)), sfReportRow)
                    sfReportRow.Dispose()

                    ' Once a row's bottom reaches the panel height, painting stops after its text,
                    ' so no line is drawn there and later rows are not visited; with panel height
                    ' 40 and RowHeight 15, this happens at row 3.
                    If iRow * RowHeight >= pnlAllRows.Height Then
                        ' Exit Sub skips the normal disposal below, so the font is released here.
                        DrawFont2.Dispose()
                        Exit Sub
                    End If

                    ' fPosX is never assigned, so the separator runs from x 0 to the panel width
                    ' minus one.
                    e.Graphics.DrawLine(m_penBO, fPosX, fPosY, fPosX + pnlAllRows.Width - 1, fPosY)

                    DrawFont2.Dispose()
                End If
            Next
        Catch ex As Exception
            m_ehExceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    Private Sub Resize_HeaderRow(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlHeaderRow.Resize
        ' Refresh repaints the whole control, including the rows panel, whenever either panel
        ' changes size.
        Me.Refresh()
    End Sub

    Private Sub Resize_AllRows(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlAllRows.Resize
        Me.Refresh()
    End Sub
   
End Class
