' Shows a program's start times as a small grid of 15 by 8 cells, one cell per start time, centred
' in the control, and opens the start-time dialog when the control is clicked. Assigning Program
' sorts the program's start times, clears child controls and repaints. OnPaint reads the program
' directly on every paint and lays out 4, 8 or 10 cells in one or two rows. Cells that are not OFF
' are filled light green. For ET programs, painting forces every start time after the first to
' OFF, and with ET enabled the OFF cells are shaded.
Option Compare Text

Imports IMSCore
Imports DraraRen
Imports System.Drawing.Graphics
Imports RenvaVio.SimulationControls
Imports GenericCommManager
Imports DraraRen.Common
Imports ValviRex.SchedDefines
Imports ControllerEmulation
Public Class ctlStartTimesUsed
    Inherits System.Windows.Forms.UserControl


#Region "Dim's"

    ''' <summary>
    ''' Handles exceptions from the property, helper and click methods; the constructor, OnPaint and
    ''' OnResize swallow their exceptions instead.
    ''' </summary>
    Private uehError As L337Toolkit.UnexpectedExceptionHandler = _
        New L337Toolkit.UnexpectedExceptionHandler("ctlStartTimesUsed")
    Private mProgram As CoreFramework.ProgramBase

    ''' <summary>
    ''' Set only by ShowStarts; painting reads Program.ProgramStartTimes, not this field.
    ''' </summary>
    Private mStartTimes As StartTimes

    ''' <summary>
    ''' Cell outlines for the current layout: ten empty rectangles at first, reallocated by OnPaint
    ''' to the start-time count for 4, 8 or 10 start times, and left as they were for any other
    ''' count.
    ''' </summary>
    Private mrectList(9) As RectangleF

#End Region

#Region "Public Events"

    Public Event StartTimesChanged(ByVal sender As Object)

#End Region


#Region "Private Helper funcs"

    Private Sub SetLength(ByVal iLength As Short)
        Try
            ' Removing every child control between SuspendLayout and ResumeLayout lets layout run
            ' once instead of once per removal.
            Me.SuspendLayout()
            Me.Controls.Clear()

            Try
            Catch ex As Exception
            End Try

            Me.ResumeLayout()
        Catch e As Exception
            uehError.HandleException(e)
        End Try
    End Sub

#End Region

    Public Property Program() As CoreFramework.ProgramBase
        Get
            Return mProgram
        End Get
        Set(ByVal Value As CoreFramework.ProgramBase)
            mProgram = Value
            ' Runs on every assignment; assigning Nothing resets to the four-cell default, and
            ' painting then draws only the background.
            ShowProgramStarts()
        End Set
    End Property

    Private Sub ShowProgramStarts()
        Try
            If mProgram Is Nothing Then
                SetLength(4)
                SetAccessibility()
            Else
                ' Sorting reorders the program's own collection, and OnPaint relies on that order
                ' when it treats index 0 as the first ET start.
                mProgram.ProgramStartTimes.Sort()
                SetLength(mProgram.ProgramStartTimes.Count)
            End If
            Refresh()
        Catch e As Exception
            uehError.HandleException(e)
        End Try
    End Sub

    Private Sub SetAccessibility()
        Try
            Try

            Catch ex As Exception

            End Try
        Catch e As Exception
            uehError.HandleException(e)
        End Try
    End Sub


    Public Sub ShowStarts()
        Try
            If mProgram Is Nothing Then
                Exit Sub
            End If

            ' Sorts before caching so that mStartTimes refers to the ordered collection;
            ' Invalidate(True) also repaints child controls.
            Program.ProgramStartTimes.Sort()

            mStartTimes = Program.ProgramStartTimes

            Invalidate(True)
        Catch e As Exception
            uehError.HandleException(e)
        End Try
    End Sub


    Private Sub mnuConfigureStartTimes_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Program Is Nothing Then
                Exit Sub
            End If

            Dim form As New frmStartTimes
            form.ShowDialog(Program)


            ' Raised after the dialog returns, whatever the user chose, so listeners can see
            ' unchanged start times.
            RaiseEvent StartTimesChanged(Me)
        Catch ex As Exception
            uehError.HandleException(ex)
        End Try
    End Sub


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        Try
            SetLength(4)
            ' A click anywhere on the control opens the configuration dialog; with no Program the
            ' click does nothing.
            AddHandler Me.Click, AddressOf mnuConfigureStartTimes_Click
        Catch ex As Exception

        End Try
    End Sub

#Region "Drawing Routines"

    Private Sub OnPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            Dim g As Graphics = e.Graphics

            g.Clear(BackColor)

            ' iRows holds the cells per row and iCols the number of rows, as the centring math
            ' below uses them; any other count keeps a width of four cells for centring.
            Dim iRows As Int32 = 4
            Dim iCols As Int32 = 1

            If Not Program Is Nothing Then

                Dim count As Int32 = Program.ProgramStartTimes.Count

                Dim x As Single = 0
                Dim y As Single = 0

                Select Case count
                    Case 4
                        iRows = 4
                        iCols = 1

                        ReDim mrectList(count - 1)

                        For i As Int32 = 0 To count - 1
                            Dim rect As RectangleF = New RectangleF(x, y, 15, 8)
                            mrectList(i) = rect

                            x += 15
                        Next
                    Case 8
                        iRows = 4
                        iCols = 2

                        ReDim mrectList(count - 1)

                        For i As Int32 = 0 To count - 1

                            ' Wraps halfway through: for 8 cells, i = 4 restarts at x = 0, y = 8,
                            ' giving two rows of four at x = 0, 15, 30 and 45.
                            If i = (count / 2) Then
                                x = 0
                                y = 8
                            End If

                            Dim rect As RectangleF = New RectangleF(x, y, 15, 8)
                            mrectList(i) = rect

                            x += 15
                        Next
                    Case 10
                        iRows = 5
                        iCols = 2

                        ReDim mrectList(count - 1)

                        For i As Int32 = 0 To (count - 1)

                            ' For 10 cells, i = 5 starts the second row, giving two rows of five.
                            If i = (count / 2) Then
                                x = 0
                                y = 8
                            End If

                            Dim rect As RectangleF = New RectangleF(x, y, 15, 8)
                            mrectList(i) = rect

                            x += 15
                        Next

                    Case Else
                        iCols = 1
                End Select

                ' The container limits TranslateTransform to this drawing, and EndContainer
                ' restores the previous transform.
                Dim ct As Drawing2D.GraphicsContainer = g.BeginContainer

                ' Centres horizontally: with Width 100 and four cells per row, fX = (100 - 60) / 2
                ' = 20; a negative offset is clamped to 0 so the grid stays at the left edge.
                Dim fX As Single = (Me.Width - (15 * iRows)) / 2

                If fX < 0 Then fX = 0

                ' With two rows and Height 20, fY = (20 - 16) / 2 = 2.
                Dim fY As Single = (Me.Height - (8 * iCols)) / 2

                If fY < 0 Then fY = 0

                g.TranslateTransform(fX, fY)

                Using backBrush As New SolidBrush(BackColor)
                    ' Each slot gets a background and a black outline first, so every slot is
                    ' visible even when nothing is drawn over it.
                    g.FillRectangles(backBrush, mrectList)
                End Using
                g.DrawRectangles(Pens.Black, mrectList)

                x = 0
                y = 0


                'Make sure all times AFTER the initial ET STart time are set to OFF
                If mProgram.IsETProgram Then
                    ' Painting changes the program: after the sort, every start time past index 0
                    ' that is not OFF is set to the localized OFF string.
                    mProgram.ProgramStartTimes.Sort()

                    For iST = 1 To mProgram.ProgramStartTimes.Count - 1
                        If Not mProgram.ProgramStartTimes(iST).IsOff Then
                            mProgram.ProgramStartTimes(iST).StartTime = I18n.GetString("EMUL_OFF_148")
                        End If
                    Next
                End If

                Dim cnt As Int32 = 0

                For Each st As StartTime In Program.ProgramStartTimes
                    'Add a row if needed
                    Select Case iRows
                        Case 4
                            ' cnt counts every start time, drawn or not, so with 4 per row the
                            ' fifth item (cnt = 4) begins the second row; a list of four never
                            ' reaches this.
                            If cnt = iRows Then
                                x = 0
                                y = 8
                            End If

                        Case 5
                            If cnt = iRows Then
                                x = 0
                                y = 8
                            End If
                    End Select

                    ' x advances only when a cell is drawn, so the drawn cells pack to the left
                    ' past any skipped OFF entries.
                    If Not st.IsOFF Then

                        Dim rect As RectangleF = New RectangleF(x, y, 15, 8)

                        ' Shrinking by one unit on each side keeps the fill inside the black
                        ' outline drawn from mrectList.
                        rect.Inflate(-1, -1)

                        g.FillRectangle(Brushes.LightGreen, rect)


                        Using pen As Pen = New Pen(Color.DarkGreen, 0.2)
                            ' Inset alignment keeps the thin pen stroke inside the rectangle's
                            ' bounds.
                            pen.Alignment = Drawing2D.PenAlignment.Inset
                            g.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height)
                        End Using

                        x += 15

                    ElseIf (mProgram.IsETProgram AndAlso ApplicationFeaturesManager.ETEnabled) Then

                        Dim rect As RectangleF = New RectangleF(x, y, 15, 8)

                        rect.Inflate(-1, -1)

                        'Mark the off differently than those OFF and truly unprogrammed.
                        If (st Is mProgram.ProgramStartTimes(0)) Then
                            'Set different color for OFF time due to ET duration
                            g.FillRectangle(Brushes.WhiteSmoke, rect)
                            Using pen As Pen = New Pen(Color.Gray, 0.2)
                                g.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height)
                            End Using
                        Else
                            g.FillRectangle(Brushes.DarkGray, rect)
                            Using pen As Pen = New Pen(Color.Black, 0.2)
                                g.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height)
                            End Using
                        End If


                        x += 15
                    End If

                    cnt = cnt + 1
                Next


                ' Restores the transform that was in place before TranslateTransform.
                g.EndContainer(ct)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
