' Shows a grid with one row per program of an ACC controller, listing each program's non-water
' window start time, end time and notes, with six indicator controls drawn over the grid for
' windows in use. Setting Controller hands the controller to the shared property dialog and calls
' Populate. Populate builds the grid's data source, then sets indicator visibility and button
' states. The grid's InitializeLayout handler styles the rows and places each visible indicator
' over its row's time columns. The Add, Edit and Delete buttons, the Delete key and indicator
' clicks all act on the active grid row, matching grid row, program list entry and indicator by
' the same position; Option Compare Text makes the string comparisons here, including the column
' key checks, case-insensitive.
Option Compare Text

Imports L337Toolkit
Imports IMSCore
Imports IMSCore.CoreFramework
Imports GenericCommManager
Imports Infragistics.Win.UltraWinGrid

Public Class ctlACCNonWaterWindows
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Every Try block in this control passes its exception to this handler with True as the second
    ''' argument.
    ''' </summary>
    Private _exceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlACCNonWaterWindows")


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim c As Control
        'Add any initialization after the InitializeComponent() call
        Try
            ' Only direct children of the control are visited; each indicator gets the 18-pixel
            ' height that HandleInitializeLayout also uses when it sets the indicator bounds.
            For Each c In Controls
                If TypeOf c Is ctlNoWaterWindowIndicator Then
                    c.Height = 18
                End If
            Next
            ' The click handlers read these Tag values back with Val and select grid row Tag - 1,
            ' so indicator N must keep Tag N.
            CtlNoWaterWindowIndicator1.Tag = 1
            CtlNoWaterWindowIndicator2.Tag = 2
            CtlNoWaterWindowIndicator3.Tag = 3
            CtlNoWaterWindowIndicator4.Tag = 4
            CtlNoWaterWindowIndicator5.Tag = 5
            CtlNoWaterWindowIndicator6.Tag = 6

            ' A full click on an indicator opens the edit dialog for its row, while the
            ' single-click event further down only selects the row.
            AddHandler CtlNoWaterWindowIndicator1.IndicatorClicked, AddressOf HandleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator2.IndicatorClicked, AddressOf HandleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator3.IndicatorClicked, AddressOf HandleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator4.IndicatorClicked, AddressOf HandleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator5.IndicatorClicked, AddressOf HandleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator6.IndicatorClicked, AddressOf HandleIndicatorClicked

            AddHandler CtlNoWaterWindowIndicator1.IndicatorSingleClicked, AddressOf HandleSingleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator2.IndicatorSingleClicked, AddressOf HandleSingleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator3.IndicatorSingleClicked, AddressOf HandleSingleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator4.IndicatorSingleClicked, AddressOf HandleSingleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator5.IndicatorSingleClicked, AddressOf HandleSingleIndicatorClicked
            AddHandler CtlNoWaterWindowIndicator6.IndicatorSingleClicked, AddressOf HandleSingleIndicatorClicked
            ' The order of insertion matters: item c of this list is the indicator for program c
            ' in ProgramsList and for grid row c.
            _indicators.Add(CtlNoWaterWindowIndicator1)
            _indicators.Add(CtlNoWaterWindowIndicator2)
            _indicators.Add(CtlNoWaterWindowIndicator3)
            _indicators.Add(CtlNoWaterWindowIndicator4)
            _indicators.Add(CtlNoWaterWindowIndicator5)
            _indicators.Add(CtlNoWaterWindowIndicator6)
            ' The last grid column stretches to fill the remaining width of the grid.
            ugdACCNWW.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn
            LocalizeUI()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' One dialog instance is reused for every add and edit; the Controller setter passes the
    ''' current controller to it.
    ''' </summary>
    Private WithEvents _frmWaterWindowProps As New frmACCProgramWaterWindow

#Region "Property and methods to handle communication with an ACC controller"
    Private _controller As ACCController

    ''' <summary>
    ''' Untyped ArrayList, so members of its items such as visible are resolved late-bound at run
    ''' time.
    ''' </summary>
    Dim _indicators As New ArrayList

    Public Property Controller() As ACCController
        Get
            Return _controller
        End Get
        Set(ByVal Value As ACCController)

            ' The controller is stored and forwarded to the dialog before Populate runs, because
            ' Populate reads _controller.
            _controller = Value
            _frmWaterWindowProps.Controller = Value
            Populate()
        End Set
    End Property

    '--** private SetVisibility **--
    Private Sub SetVisibility()
        ' Indicator c is shown only when program c exists, has a non-null window and that window
        ' is InUse; with no controller, all indicators are hidden. For example, with four
        ' programs, indicators 5 and 6 are always hidden.
        Try
            SuspendLayout()
            If _controller Is Nothing Then
                For Each ctlTemp As ctlNoWaterWindowIndicator In _indicators
                    ctlTemp.Visible = False
                Next
            Else
                Dim prg As ACCProgram
                For c As Integer = 0 To _indicators.Count - 1
                    ' Indicators past the end of the program list are hidden.
                    If c < _controller.ProgramsList.Count Then
                        prg = _controller.ProgramsList(c)
                        If Not prg.NonWaterWindowACC Is Nothing Then
                            If prg.NonWaterWindowACC.InUse Then
                                _indicators.Item(c).visible = True
                            Else
                                _indicators.Item(c).visible = False
                            End If
                        Else
                            _indicators.Item(c).visible = False
                        End If
                    Else
                        _indicators.Item(c).visible = False
                    End If
                Next
            End If
            ResumeLayout()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '--** public LocalizeUI() **--
    Public Sub LocalizeUI()
        Try
            ' The font family and style come from localized resources; the size is 8.25 points.
            ugdACCNWW.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            ugdACCNWW.Text = I18n.GetString("CTLA_ACCNONW_1219")
            btnAddAcc.Text = I18n.GetString("TEST_ADD_229")
            btnDeleteAcc.Text = I18n.GetString("ALAR_DELETE_836")
            btnEditAcc.Text = I18n.GetString("FRMC_EDIT_327")
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '--** public Populate **--
    Public Sub Populate()

        Try
            ' With no controller, all indicators are hidden and an empty matrix is bound so the
            ' grid clears; the button states are left as they were.
            If _controller Is Nothing Then
                SetVisibility()
                Me.ugdACCNWW.DataSource = New ACCNonWaterWindowsMatrix
                Return
            End If
            Dim WWMX As New ACCNonWaterWindowsMatrix
            Dim WWITEM As ACCNonWaterWindowsItems
            Dim prg As ACCProgram

            For iPrgCntr As Integer = 0 To _controller.ProgramsList.Count - 1
                WWITEM = New ACCNonWaterWindowsItems()
                prg = _controller.ProgramsList(iPrgCntr)
                ' Any program without a window gets a default one here: not in use, daily, with
                ' start and end both at midnight. Its ID is the site's next NonWaterWindow ID, and
                ' that counter is then incremented so the next new window gets a different ID.
                ' Populate therefore changes the model, and afterwards every program has a
                ' non-null NonWaterWindowACC, which the button handlers rely on.
                If prg.NonWaterWindowACC Is Nothing Then
                    Dim nwwndw As New NonWaterWindowACC
                    nwwndw.NonWaterWindowID = _controller.Site.System.NextID(IMMSEnums.TableType.NonWaterWindow)
                    nwwndw.Program = prg
                    nwwndw.InUse = False
                    nwwndw.ReferenceDate = Now
                    nwwndw.RepeatType = NonWaterWindow.RepeatType_rt.Daily
                    nwwndw.StartTime = TimeValue("12:00 AM")
                    nwwndw.EndTime = TimeValue("12:00 AM")
                    prg.NonWaterWindowACC = nwwndw
                    _controller.Site.System.NextID(IMMSEnums.TableType.NonWaterWindow) += 1
                End If
                ' A window that is not in use shows as a row with blank times and notes.
                If Not prg.NonWaterWindowACC.InUse Then
                    WWITEM.StartTime = ""
                    WWITEM.EndTime = ""
                    WWITEM.Notes = ""
                Else
                    ' In 24-hour mode, 14:05 shows as "14:05" and 9:00 as "9:00"; otherwise the
                    ' current culture's short time format is used.
                    If IMMSTools.Is24HourFormat() Then
                        WWITEM.StartTime = prg.NonWaterWindowACC.StartTime.ToString("H:mm")
                        WWITEM.EndTime = prg.NonWaterWindowACC.EndTime.ToString("H:mm")
                    Else
                        WWITEM.StartTime = prg.NonWaterWindowACC.StartTime.ToShortTimeString()
                        WWITEM.EndTime = prg.NonWaterWindowACC.EndTime.ToShortTimeString()
                    End If
                    WWITEM.Notes = prg.NonWaterWindowACC.Note
                End If
                ' Rows are added in ProgramsList order, so grid row index equals program list
                ' position.
                WWITEM.Name = prg.LetterandName
                WWMX.Add(WWITEM)
            Next
            ' Visibility is set before binding; assigning DataSource raises the grid's
            ' InitializeLayout event, which places the visible indicators.
            SetVisibility()
            Me.ugdACCNWW.DataSource = WWMX
            EnableDisableButtons()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '--** Handle InitializeLayout **--
    Private Sub HandleInitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugdACCNWW.InitializeLayout
        Dim c As Integer
        Dim nonWWind As ctlNoWaterWindowIndicator
        Dim colLen As Single
        Dim htCtl As Single
        Dim distFromTopRow As Single

        ' Columns are ordered Name, StartTime, EndTime, Notes and given localized captions, and
        ' each column first gets a width of 120.
        Try
            Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("Name").Header.VisiblePosition = 1
            CType(Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("Name").Header, Infragistics.Win.UltraWinGrid.HeaderBase).Caption = I18n.GetString("FRMC_NAME_294")

            Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("StartTime").Header.VisiblePosition = 2
            CType(Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("StartTime").Header, Infragistics.Win.UltraWinGrid.HeaderBase).Caption = I18n.GetString("FRMD_STARTTI_1807")

            Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("EndTime").Header.VisiblePosition = 3
            CType(Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("EndTime").Header, Infragistics.Win.UltraWinGrid.HeaderBase).Caption = I18n.GetString("FRMD_ENDTIME_1808")

            Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("Notes").Header.VisiblePosition = 4
            CType(Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("Notes").Header, Infragistics.Win.UltraWinGrid.HeaderBase).Caption = I18n.GetString("TOOL_NOTES_1126")

            For c = 0 To ugdACCNWW.DisplayLayout.Bands(0).Columns.Count - 1
                ugdACCNWW.DisplayLayout.Bands(0).Columns.Item(c).Width = 120
            Next c
            ' Without a controller, the rows are not styled and no indicator is placed.
            If _controller Is Nothing Then Exit Sub
            Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("Name").Width = 110
            Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("Notes").Width = 400

            For c = 0 To _controller.ProgramsList.Count - 1

                ' Rows alternate between white and light gray by index, and each row is 50 pixels
                ' high.
                If c Mod 2 = 0 Then
                    Me.ugdACCNWW.Rows(c).Appearance.BackColor = Color.White
                Else
                    Me.ugdACCNWW.Rows(c).Appearance.BackColor = Color.LightGray
                End If
                Me.ugdACCNWW.Rows(c).Height = 50
                ugdACCNWW.Rows(c).Appearance.TextVAlign = Infragistics.Win.VAlign.Middle

                ' Grid row c and indicator c are indexed by the same position c as the program
                ' list.
                If Not CType(_controller.ProgramsList.Item(c), ACCProgram).NonWaterWindowACC Is Nothing Then
                    If CType(_controller.ProgramsList.Item(c), ACCProgram).NonWaterWindowACC.InUse Then
                        nonWWind = _indicators.Item(c)
                        ' The indicator spans both time columns plus one pixel; with the default
                        ' widths of 120 this is 241 pixels.
                        colLen = Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("StartTime").Width + Me.ugdACCNWW.DisplayLayout.Bands(0).Columns("EndTime").Width + 1
                        htCtl = 18
                        ' This value is passed to SetBounds as the left coordinate, not as a
                        ' vertical offset.
                        distFromTopRow = 131
                        ' The top is c * 50 + (72 - c), so successive indicators are 49 pixels
                        ' apart: row 0 at 72, row 1 at 121, row 2 at 170, up to row 5 at 317.
                        Select Case c
                            Case 0
                                nonWWind.SetBounds(CInt(distFromTopRow), c * 50 + 72, CInt(colLen), CInt(htCtl))
                            Case 1
                                nonWWind.SetBounds(CInt(distFromTopRow), c * 50 + 71, CInt(colLen), CInt(htCtl))
                            Case 2
                                nonWWind.SetBounds(CInt(distFromTopRow), c * 50 + 70, CInt(colLen), CInt(htCtl))
                            Case 3
                                nonWWind.SetBounds(CInt(distFromTopRow), c * 50 + 69, CInt(colLen), CInt(htCtl))
                            Case 4
                                nonWWind.SetBounds(CInt(distFromTopRow), c * 50 + 68, CInt(colLen), CInt(htCtl))
                            Case 5
                                nonWWind.SetBounds(CInt(distFromTopRow), c * 50 + 67, CInt(colLen), CInt(htCtl))
                        End Select

                        ' The indicator is given the window object itself, not a copy of its
                        ' times.
                        nonWWind.NonWaterWindow = CType(_controller.ProgramsList.Item(c), ACCProgram).NonWaterWindowACC
                    End If
                End If
            Next
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '--** Handle Add Button click **--
    Private Sub btnAddAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAcc.Click
        ' Add uses the active row index directly as the ProgramsList position. Before the dialog
        ' opens, the window is marked Edited and InUse, and its reference, start and end times are
        ' set to now. A cancelled dialog sets InUse back to False, and either way Populate redraws
        ' the grid.
        Try
            '--** Check for a valid row **--
            Dim row As Integer = ugdACCNWW.ActiveRow.Index
            Dim prg As ACCProgram
            Try
                ' An IndexOutOfRangeException from this lookup or the steps after it is ignored
                ' without calling the exception handler.
                prg = _controller.ProgramsList.Item(row)

                If prg Is Nothing Then Exit Sub
                prg.NonWaterWindowACC.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Edited
                prg.NonWaterWindowACC.InUse = True
                prg.NonWaterWindowACC.ReferenceDate = Now
                prg.NonWaterWindowACC.StartTime = Now
                prg.NonWaterWindowACC.EndTime = Now
                _frmWaterWindowProps.AccNonWW = prg.NonWaterWindowACC
                _frmWaterWindowProps.ShowDialog()
                If Not _frmWaterWindowProps.Cancelled Then
                    prg.NonWaterWindowACC.InUse = True
                Else
                    prg.NonWaterWindowACC.InUse = False
                End If
                Populate()
            Catch ex As System.IndexOutOfRangeException

            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally

        End Try
    End Sub

    '--** Handle Edit Button Clicked **--
    Private Sub btnEditAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditAcc.Click
        ' Edit finds the program whose ProgramIndex - 1 equals the active row, then preloads the
        ' dialog's time pickers from that window's stored start and end times. If no program
        ' matches, the dialog still opens with whatever window it was last given.
        Try
            Dim k As Integer
            Dim prgN As ACCProgram
            Dim activeRow As Integer
            activeRow = ugdACCNWW.ActiveRow.Index
            For k = 0 To _controller.ProgramsList.Count - 1
                prgN = _controller.ProgramsList.Item(k)
                If prgN.ProgramIndex - 1 = activeRow Then
                    _frmWaterWindowProps.AccNonWW = prgN.NonWaterWindowACC
                    _frmWaterWindowProps.timeStartTime.Time = prgN.NonWaterWindowACC.StartTime
                    _frmWaterWindowProps.timeEndTime.Time = prgN.NonWaterWindowACC.EndTime
                End If
            Next k
            _frmWaterWindowProps.ShowDialog()
            ' When the dialog is cancelled, the grid is not refreshed.
            If _frmWaterWindowProps._cancelPressed Then Exit Sub
            Populate()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub btnDeleteAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAcc.Click
        ' Delete only marks the matching window as not in use and keeps the window object;
        ' Populate then blanks the row and hides its indicator.
        Try
            Dim prg As ACCProgram
            Dim index As Integer


            index = ugdACCNWW.ActiveRow.Index
            For c As Integer = 0 To _controller.ProgramsList.Count - 1
                prg = CType(_controller.ProgramsList.Item(c), ACCProgram)
                If (prg.ProgramIndex - 1) = index Then
                    prg.NonWaterWindowACC.InUse = False
                End If
            Next
            Populate()

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '--** EnableDisableButtons **--
    Private Sub EnableDisableButtons()
        ' Add is enabled only for a row whose window is not in use, and Edit and Delete only for a
        ' row whose window is in use. With no active row or no controller, the buttons keep their
        ' current state.
        Try
            If ugdACCNWW.ActiveRow Is Nothing Then Exit Sub
            If _controller Is Nothing Then Exit Sub

            Dim index As Integer = ugdACCNWW.ActiveRow.Index
            ' The active row index is used directly as the ProgramsList position here, the same
            ' row-to-program mapping that Populate builds.
            If (CType(_controller.ProgramsList.Item(index), ACCProgram)).NonWaterWindowACC.InUse Then
                btnAddAcc.Enabled = False
                btnEditAcc.Enabled = True
                btnDeleteAcc.Enabled = True
            Else
                btnAddAcc.Enabled = True
                btnEditAcc.Enabled = False
                btnDeleteAcc.Enabled = False
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    '--** Verifies Valid Cell **--
    Private Sub ugdACCNWW_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ugdACCNWW.BeforeEnterEditMode
        ' Button states are refreshed by the same rule as EnableDisableButtons, then editing is
        ' cancelled for all four data columns, so the grid never allows in-place editing.
        Try
            '--** Check for a valid row **--
            Dim row As Integer = ugdACCNWW.ActiveRow.Index

            If Not _controller.ProgramsList.Item(row) Is Nothing Then
                Dim prg As ACCProgram = _controller.ProgramsList.Item(row)

                If Not prg.NonWaterWindowACC.InUse Then
                    btnAddAcc.Enabled = True
                    btnEditAcc.Enabled = False
                    btnDeleteAcc.Enabled = False
                Else
                    btnAddAcc.Enabled = False
                    btnEditAcc.Enabled = True
                    btnDeleteAcc.Enabled = True
                End If
            End If
            If ugdACCNWW.ActiveCell.Column.Key = "Name" Or ugdACCNWW.ActiveCell.Column.Key = "StartTime" Or ugdACCNWW.ActiveCell.Column.Key = "EndTime" Or ugdACCNWW.ActiveCell.Column.Key = "Notes" Then
                e.Cancel = True
                Exit Sub
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

#Region "Controller Indicator Handling"
    ''' <summary>
    ''' Works like the Edit button, but leaves the dialog's time pickers as they are instead of
    ''' reloading them from the window.
    ''' </summary>
    Private Sub EditNonWW()
        Dim c As Integer
        Dim prg As ACCProgram
        Dim index As Integer
        Try
            index = ugdACCNWW.ActiveRow.Index
            For c = 0 To _controller.ProgramsList.Count - 1
                prg = CType(_controller.ProgramsList.Item(c), ACCProgram)
                If (prg.ProgramIndex - 1) = index Then
                    _frmWaterWindowProps.AccNonWW = prg.NonWaterWindowACC
                End If
            Next c
            _frmWaterWindowProps.ShowDialog()
            If _frmWaterWindowProps._cancelPressed Then Exit Sub
            Populate()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Tag values 1 to 6 select grid rows 0 to 5; any other value is ignored. sender.tag is
    ''' resolved late-bound.
    ''' </summary>
    Private Sub HandleSingleIndicatorClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim index As Integer = CInt(Val(sender.tag))
            If index >= 1 And index <= 6 Then
                ugdACCNWW.ActiveRow = ugdACCNWW.Rows(index - 1)
                EnableDisableButtons()
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Selects the indicator's row first, so that EditNonWW finds that row's program through
    ''' ActiveRow.
    ''' </summary>
    Private Sub HandleIndicatorClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim index As Integer = CInt(Val(sender.tag))
            If index >= 1 And index <= 6 Then
                ugdACCNWW.ActiveRow = ugdACCNWW.Rows(index - 1)
                EditNonWW()
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

    Private Sub HandleActiveRowChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugdACCNWW.AfterRowActivate
        Try
            ' Button states follow every change of the active row.
            EnableDisableButtons()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
        Exit Sub
    End Sub

    Private Sub ctlACCNonWaterWindows_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugdACCNWW.KeyDown
        Try
            ' The Delete key acts only while the Delete button is enabled, so it follows the same
            ' in-use rule as the button.
            If e.KeyCode = Keys.Delete Then
                If btnDeleteAcc.Enabled Then
                    btnDeleteAcc.PerformClick()
                End If
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region
End Class
