' Dialog that lists a program's start times in an Infragistics grid and lets the user edit them
' through an overlay time-entry control. Assigning Program or calling the ShowDialog overload runs
' LoadStartTimes, which sorts the program's start times and fills StartTimeList with one row per
' time. Grid edit mode is always cancelled. BeforeEnterEditMode instead places the overlay over
' the StartTime cell and records the row in Row, and the overlay's Change event writes back to
' Program.ProgramStartTimes(Row) and to the grid. Pressing OK reruns the controller's emulator
' only when a change was made.
Option Compare Text
Option Explicit On
Option Strict On

Imports GenericCommManager

Public Class frmStartTimes
    ''' <summary>
    ''' Grid data source; each LoadStartTimes call clears and refills it.
    ''' </summary>
    Dim StartTimeList As New StartTimeMatrix
    Dim uex As New L337Toolkit.UnexpectedExceptionHandler("frmStartTimes")

    Dim _Program As IMSCore.CoreFramework.ProgramBase
    ''' <summary>
    ''' Set by the first edit in StartTimeEntry_Change and never reset in this form; it decides
    ''' whether OK reruns the emulator.
    ''' </summary>
    Dim _ProgramChanged As Boolean
    Dim WithEvents StartTimeEntry As New ctlStartTimeEntry
    ''' <summary>
    ''' Grid row index of the cell last opened for edit. It is also used as the index into
    ''' Program.ProgramStartTimes, which works because rows are loaded in the sorted order of that
    ''' collection.
    ''' </summary>
    Private Row As Integer

    Public Sub New()

        InitializeComponent()
        ' Must follow InitializeComponent, since it adds the overlay to grdStartTimes, which
        ' InitializeComponent creates.
        BuildStartTimes()

    End Sub

#Region "   Properties"

    Public Property Program() As IMSCore.CoreFramework.ProgramBase
        Get
            Return _Program
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.ProgramBase)
            _Program = Value
            ' Setting this to Nothing leaves the previous rows in place, because LoadStartTimes
            ' exits before clearing the list.
            LoadStartTimes()
        End Set
    End Property

#End Region

#Region "   Class Level Methods"

    Private Sub BuildStartTimes()

        ' The overlay is parented to the grid so the cell rectangles from the grid's UI elements
        ' can position it directly. It stays hidden until a StartTime cell is entered.
        Me.grdStartTimes.Controls.Add(Me.StartTimeEntry)
        Me.StartTimeEntry.Visible = False

    End Sub

#End Region

#Region "   Public Methods"

    Private Sub LoadStartTimes()

        Dim ProgramStartTime As ControllerEmulation.StartTime
        Dim count As Integer

        Try
            If Program Is Nothing Then
                Exit Sub
            End If

            StartTimeList.Clear()

            ' Only indices 1 to 6 set the caption; any other index leaves the label text as it
            ' was.
            Select Case Program.ProgramIndex
                Case 1
                    llblProgramStartTimes.Text = String.Format(I18n.GetString("FRMS_PROGRAM_1878"), Program.ToString())

                Case 2
                    llblProgramStartTimes.Text = String.Format(I18n.GetString("FRMS_PROGRAM_1879"), Program.ToString())

                Case 3
                    llblProgramStartTimes.Text = String.Format(I18n.GetString("FRMS_PROGRAM_1880"), Program.ToString())

                Case 4
                    llblProgramStartTimes.Text = String.Format(I18n.GetString("FRMS_PROGRAM_1881"), Program.ToString())

                Case 5
                    llblProgramStartTimes.Text = String.Format(I18n.GetString("FRMS_PROGRAM_1882"), Program.ToString())

                Case 6
                    llblProgramStartTimes.Text = String.Format(I18n.GetString("FRMS_PROGRAM_1883"), Program.ToString())

            End Select

            count = 1
            ' Sorts the program's own collection in place, so its order matches the grid rows
            ' built below; StartTimeEntry_Change relies on that match.
            Program.ProgramStartTimes.Sort()

            ' ET programs show only their first start time, numbered 1.
            If Program.IsETProgram() Then
                ProgramStartTime = CType(Program.ProgramStartTimes(0), ControllerEmulation.StartTime)
                LoadStartTimeItem(ProgramStartTime, 1) 'ensures numbering when loading back into the grid
            Else
                ' Other programs get rows numbered 1, 2, 3 and so on in sorted order, and that
                ' number becomes each row's Name and LocalID.
                For Each ProgramStartTime In Program.ProgramStartTimes
                    LoadStartTimeItem(ProgramStartTime, count)
                    count += 1
                Next
            End If

            'create the datasource and assign it to the grid
            Me.grdStartTimes.DataSource = StartTimeList
            Me.grdStartTimes.Refresh()

        Catch ex As Exception

            uex.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, ProgramIndex is the row number shown in Name and stored as LocalID, and it
    ''' defaults to 0. ActualStart comes from the parent band. It is the off text when the band is
    ''' off, the emulated time when its status is NORMAL or HALTED, and ---- for any other status or
    ''' when no parent band is found.
    ''' </summary>
    Private Sub LoadStartTimeItem(ByVal starttime As ControllerEmulation.StartTime, Optional ByVal ProgramIndex As Integer = 0)

        Dim StartTimeLocalID As Integer
        Dim ParentBand As ControllerEmulation.StartTimeProgramBand
        Dim objStartTime As ProgramStartTimeItem

        Try
            objStartTime = New ProgramStartTimeItem

            objStartTime.StartTime = IMSCore.IMMSTools.FormatStartTime(starttime.StartTime)
            StartTimeLocalID = starttime.ID

            ParentBand = Program.StartTimeProgramBands.GetParentStartTimeByID(StartTimeLocalID)
            If ParentBand Is Nothing = False Then
                If ParentBand.IsOff Then
                    objStartTime.ActualStart = I18n.GetString("EMUL_OFF_148")
                ElseIf ParentBand.Status = ControllerEmulation.ProgramEventStatus_e.NORMAL_e _
                   Or ParentBand.Status = ControllerEmulation.ProgramEventStatus_e.HALTED_e Then
                    objStartTime.ActualStart = IMSCore.IMMSTools.FormatStartTime(ParentBand.StartTimeEmulated.ToShortTimeString)
                Else
                    objStartTime.ActualStart = "----"
                End If
            Else
                objStartTime.ActualStart = "----"
            End If

            objStartTime.Name = String.Format(I18n.GetString("CTLP_STARTTI_1589"), ProgramIndex)
            objStartTime.LocalID = ProgramIndex

            StartTimeList.Add(objStartTime)

        Catch ex As Exception

            uex.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Sets the field rather than the property, so the start times load once before the form opens
    ''' modally.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByRef prog As IMSCore.CoreFramework.ProgramBase)

        _Program = prog
        LoadStartTimes()

        ShowDialog()

    End Sub

#End Region

#Region "   Form Events"

    ''' <summary>
    ''' Hides the overlay whenever the grid leaves a cell, so the overlay does not stay over a cell
    ''' that is no longer active.
    ''' </summary>
    Private Sub grdStartTimes_BeforeCellDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdStartTimes.BeforeCellDeactivate

        Try
            If StartTimeEntry.Visible Then
                StartTimeEntry.Hide()
            End If

        Catch ex As Exception

            uex.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Column keys are the property names of ProgramStartTimeItem, and LocalID is marked
    ''' Browsable(False), so it gets no column. The positions order the columns Name, StartTime,
    ''' ActualStart from left to right, and each column is then set to a width of 100.
    ''' </summary>
    Private Sub grdStartTimes_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdStartTimes.InitializeLayout

        Dim x As Integer

        Try
            Me.grdStartTimes.DisplayLayout.Bands(0).Columns("Name").Header.VisiblePosition = 1
            Me.grdStartTimes.DisplayLayout.Bands(0).Columns("Name").Header.Caption = I18n.GetString("FRMC_NAME_294")

            Me.grdStartTimes.DisplayLayout.Bands(0).Columns("StartTime").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            Me.grdStartTimes.DisplayLayout.Bands(0).Columns("StartTime").Header.VisiblePosition = 2
            Me.grdStartTimes.DisplayLayout.Bands(0).Columns("StartTime").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit
            Me.grdStartTimes.DisplayLayout.Bands(0).Columns("StartTime").Header.Caption = I18n.GetString("FRMD_STARTTI_1807")

            Me.grdStartTimes.DisplayLayout.Bands(0).Columns("ActualStart").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
            Me.grdStartTimes.DisplayLayout.Bands(0).Columns("ActualStart").Header.VisiblePosition = 3
            Me.grdStartTimes.DisplayLayout.Bands(0).Columns("ActualStart").Header.Caption = I18n.GetString("FRMS_ACTUALS_2089")

            For x = 0 To grdStartTimes.DisplayLayout.Bands(0).Columns.Count - 1
                grdStartTimes.DisplayLayout.Bands(0).Columns(x).Width = 100
            Next

        Catch ex As Exception
            uex.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' The grid never enters its own edit mode, because every path sets e.Cancel. Name cells are
    ''' refused outright. A StartTime cell gets the overlay placed on its inner rectangle and filled
    ''' with the cell text. An ActualStart cell only hides the overlay, which keeps that column
    ''' read-only.
    ''' </summary>
    Private Sub grdStartTimes_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdStartTimes.BeforeEnterEditMode

        Dim coreElement As Infragistics.Win.UIElement

        Try

            coreElement = grdStartTimes.ActiveCell.GetUIElement()

            If grdStartTimes.ActiveCell.Column.Key = "Name" Then
                e.Cancel = True
                Exit Sub
            End If

            ' ACC controllers step the overlay by 1 and all others by 15; ctlStartTimeEntry
            ' defines the unit of the step.
            If TypeOf Program.Controller Is IMSCore.CoreFramework.ACCController Then
                StartTimeEntry.Increment = 1
            Else
                StartTimeEntry.Increment = 15
            End If

            StartTimeEntry.Location = New Point(coreElement.RectInsideBorders.Left, coreElement.RectInsideBorders.Top)
            StartTimeEntry.Width = coreElement.RectInsideBorders.Width
            StartTimeEntry.Height = coreElement.RectInsideBorders.Height
            ' Recorded before the overlay opens, so StartTimeEntry_Change writes to this row.
            Row = Me.grdStartTimes.ActiveCell.Row.Index

            If Me.grdStartTimes.ActiveCell.Column.Key = "StartTime" Then
                Me.StartTimeEntry.Visible = True
                Me.StartTimeEntry.Focus()

                Me.StartTimeEntry.StartTime = Me.grdStartTimes.ActiveCell.Value.ToString
                Me.StartTimeEntry.SelectHourField()

                e.Cancel = True
                Exit Sub
            Else
                If StartTimeEntry.Visible Then
                    StartTimeEntry.Visible = False
                End If
                e.Cancel = True
                Exit Sub
            End If

        Catch ex As Exception
            uex.HandleException(ex, True)

        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' With no Program, or with no edit made, OK only closes the form.
        If Not (Program Is Nothing) AndAlso _ProgramChanged Then
            Program.Controller.RunEmulator(True)
        End If

        Close()

    End Sub

    Private Sub grdStartTimes_AfterExitEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdStartTimes.AfterExitEditMode
        Try

        Catch ex As Exception

            uex.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Runs on each overlay change. The raw value goes to the program's start time at Row, while
    ''' the grid shows it formatted. ActualStart is not recomputed here: it shows ---- when the new
    ''' time is off and the not-available text otherwise.
    ''' </summary>
    Private Sub StartTimeEntry_Change(ByVal sender As Object, ByVal starttime As String) Handles StartTimeEntry.Change

        Dim actualStartTime As String

        Try

            _ProgramChanged = True

            Program.ProgramStartTimes(Row).StartTime = starttime

            actualStartTime = IMSCore.IMMSTools.FormatStartTime(StartTimeEntry.StartTime)
            grdStartTimes.Rows(Row).Cells("StartTime").Value = actualStartTime

            ' Option Compare Text makes this match the off text regardless of case.
            If actualStartTime = I18n.GetString("EMUL_OFF_148") Then
                grdStartTimes.Rows(Row).Cells("ActualStart").Value = "----"
            Else
                grdStartTimes.Rows(Row).Cells("ActualStart").Value = I18n.GetString("FRMS_NA_2234")
            End If

        Catch ex As Exception

            uex.HandleException(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' Each arrow key or Tab exits edit mode, moves the active cell and asks for edit mode again,
    ''' which runs BeforeEnterEditMode to move the overlay to the new cell. Enter and Down both move
    ''' to the cell below. Right and Tab move to the next cell, and Left and Shift+Tab move to the
    ''' previous one.
    ''' </summary>
    Private Sub grdStartTimes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdStartTimes.KeyDown

        Dim key As Integer

        Try
            key = e.KeyValue

            If (key = Keys.Up) Then
                grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell)
                grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                e.Handled = True
            ElseIf (key = Keys.Enter Or key = Keys.Down) Then
                CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell)
                CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid).PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                e.Handled = True
            ElseIf key = Keys.Right Then
                grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab)
                grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                e.Handled = True
            ElseIf key = Keys.Left Then
                grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab)
                grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                e.Handled = True
            ElseIf key = Keys.Tab Then

                If e.Shift = False Then
                    grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                    grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab)
                    e.Handled = True
                    grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                Else
                    grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                    grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab)
                    grdStartTimes.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                    e.Handled = True
                End If

            End If

        Catch ex As Exception

            uex.HandleException(ex, True)

        End Try

    End Sub

#End Region

End Class
