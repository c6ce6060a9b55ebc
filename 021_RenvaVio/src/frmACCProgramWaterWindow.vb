' Edits the start time, end time and note of one NonWaterWindowACC object in place, in a modal
' dialog. The caller assigns AccNonWW, then calls the ShowDialog overload, which fills the
' controls before showing the form. Load snapshots the original values. Time edits and key presses
' in the note write to the object immediately and redraw the indicator. OK writes the final
' values, Cancel restores the snapshot, and Cancelled reports which button was used.
Imports L337Toolkit
Imports IMSCore.CoreFramework
Public Class frmACCProgramWaterWindow

    Private _eh As L337Toolkit.UnexpectedExceptionHandler = _
     New UnexpectedExceptionHandler("frmWaterWindowProperties")

    Private _AccNonWW As NonWaterWindowACC
    Private _controller As ControllerBase
    Public _cancelPressed As Boolean
    Private _tmpStartTime As Date
    Private _tmpEndTime As Date
    Private _tmpNote As String
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Shadows the base ShowDialog and returns nothing, so callers read Cancelled instead of a
    ''' DialogResult; the controls are filled before the modal loop starts.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByRef ctrl As IMSCore.CoreFramework.ControllerBase)
        Me._controller = ctrl
        DisplayNonWW()
        MyBase.ShowDialog()

    End Sub

    Public Property Controller() As IMSCore.CoreFramework.ControllerBase
        Get
            Return Me._controller
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.ControllerBase)
            Me._controller = Value
            ' Setting the controller also refreshes the controls, which does nothing while
            ' AccNonWW is still Nothing.
            DisplayNonWW()
        End Set
    End Property
    Public Property AccNonWW() As NonWaterWindowACC
        Get
            Return Me._AccNonWW
        End Get
        Set(ByVal Value As NonWaterWindowACC)
            Me._AccNonWW = Value
            DisplayNonWW()
        End Set
    End Property

    ''' <summary>
    ''' Only the OK and Cancel handlers set the flag, so closing the form any other way leaves
    ''' whatever value it already held.
    ''' </summary>
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return _cancelPressed
        End Get
    End Property

    Private Sub DisplayNonWW()
        Try
            If _AccNonWW Is Nothing Then Return
            CtlNoWaterWindowIndicator1.NonWaterWindow = _AccNonWW
            lblProgram.Text = _AccNonWW.Program.ProgramName
            ' ToShortTimeString drops seconds and the date, so a start of 14:05:30 comes back from
            ' OK as 14:05 on the date TimeValue uses.
            timeStartTime.Time = _AccNonWW.StartTime.ToShortTimeString
            timeEndTime.Time = _AccNonWW.EndTime.ToShortTimeString

            txtDescription.Text = _AccNonWW.Note
        Catch ex As Exception
            _eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Dim startTime As String = timeStartTime.Time
            Dim endTime As String = timeEndTime.Time
            ' TimeValue sets the date part to 1 January of year 1; a string it cannot parse
            ' throws, the handler reports it, and the form stays open.
            _AccNonWW.StartTime = TimeValue(startTime)
            _AccNonWW.EndTime = TimeValue(endTime)
            _AccNonWW.Note = txtDescription.Text
            _cancelPressed = False
            Me.Close()
        Catch ex As Exception
            _eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' The start and end times and the Note written by the key handler are reverted here.
        _AccNonWW.StartTime = _tmpStartTime
        _AccNonWW.EndTime = _tmpEndTime
        _AccNonWW.Note = _tmpNote
        ' This undoes the writes that UpdateFields and the key handler made while the dialog was
        ' open.
        _cancelPressed = True
        Me.Close()
    End Sub

    
    Private Sub timeEndTime_ValueChanged(ByVal sender As Object) Handles timeEndTime.ValueChanged

        Try
            ' Either time control changing rewrites both times on the object at once, before OK is
            ' pressed.
            UpdateFields()

        Catch ex As Exception
            _eh.HandleException(ex, True)
        End Try

    End Sub

    Private Sub timeStartTime_ValueChanged(ByVal sender As Object) Handles timeStartTime.ValueChanged
        Try
            UpdateFields()

        Catch ex As Exception
            _eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub UpdateFields()
        Try
            Dim startTime As String = timeStartTime.Time
            Dim endTime As String = timeEndTime.Time
            _AccNonWW.StartTime = TimeValue(startTime)
            _AccNonWW.EndTime = TimeValue(endTime)

            CtlNoWaterWindowIndicator1.NonWaterWindow = _AccNonWW
            ' Reassigning the object and calling Refresh makes the indicator redraw with the new
            ' times.
            CtlNoWaterWindowIndicator1.Refresh()

        Catch ex As Exception
            _eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtDescription_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDescription.KeyPress
        Try
            Dim count As Integer
            count = Len(txtDescription.Text)
            ' A count above 250 (for example a pasted block of 300 characters) is cut to its first
            ' 250 characters, and the key is swallowed.
            If count > 250 Then
                MsgBox(GenericCommManager.I18n.GetString("FRMA_THENUMB_1744"))
                txtDescription.Text = Microsoft.VisualBasic.Left(txtDescription.Text, 250)
                e.Handled = True
                Exit Sub
            ElseIf count = 250 Then
                If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Back) Then
                    txtDescription.Text.Remove(count - 1, 1)
                Else
                    ' At exactly 250 characters, printable keys are blocked while control keys
                    ' still pass.
                    If Not Char.IsControl(e.KeyChar) Then e.Handled = True
                    _AccNonWW.Note = txtDescription.Text
                End If
            Else
                ' KeyPress runs before the key is inserted, so Note lags one keystroke: typing
                ' "abc" leaves "ab" until OK copies the full text.
                _AccNonWW.Note = txtDescription.Text
            End If
        Catch ex As Exception
            _eh.HandleException(ex, True)
        End Try

    End Sub
    
    Private Sub frmWaterWindowProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Captures the times and note Cancel restores, so AccNonWW must be assigned before the form loads,
        ' because Load reads it without a check.
        _tmpStartTime = _AccNonWW.StartTime
        _tmpEndTime = _AccNonWW.EndTime
        _tmpNote = _AccNonWW.Note
    End Sub
End Class
