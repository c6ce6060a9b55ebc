Option Compare Text
Option Explicit On 
Option Strict On

Imports System.ComponentModel

Partial Public Class ctlProgramScheduleAndStarts

    'Variable used to store the program base that this control will be used to display and change 
    'the schedule and starts for
    Private m_program As IMSCore.CoreFramework.ProgramBase

    'Exception handler
    Private m_eh As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlPRogramScheduleAndStarts")

    'Event raised when the start times have changed.
    Public Event StartTimesChanged(ByVal sender As Object)
    'Event raised when the user wants to start the program manually
    Public Event RunProgram(ByVal sender As IMSCore.CoreFramework.ProgramBase, ByVal pt As Point)

    'Maximum length for program names
    Const c_MAXPROGRAMNAMELEN As Short = 12

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Try
            ' MaxLength only limits typing; text assigned in code, such as a loaded program name,
            ' is not cut to 12 characters.
            txtBoxProgramName.MaxLength = c_MAXPROGRAMNAMELEN
        Catch e As Exception
            m_eh.HandleException(e, True)
        End Try

    End Sub

    ''' <summary>
    ''' Gets/sets the program to display in the control
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Program() As IMSCore.CoreFramework.ProgramBase
        Get
            Return (m_program)
        End Get
        Set(ByVal value As IMSCore.CoreFramework.ProgramBase)
            ' Stored before the child controls are updated, and also when Nothing, so the getter
            ' and the child controls always see the same program.
            m_program = value

            Try
                ctlProgramWaterDays.Program = value
                ctlStartTimes.Program = value
                ' With no program, the letter, next date and name fields keep whatever they last
                ' showed.
                If value Is Nothing Then Exit Property

                'Figure out which program letter to show based on the program index
                Select Case m_program.ProgramIndex
                    ' An index outside 1 to 6 leaves the letter label unchanged.
                    Case 1
                        lblProgramLetter.Text = GenericCommManager.I18n.GetString("FRMG_A_944")
                    Case 2
                        lblProgramLetter.Text = GenericCommManager.I18n.GetString("FRMG_B_945")
                    Case 3
                        lblProgramLetter.Text = GenericCommManager.I18n.GetString("FRMG_C_946")
                    Case 4
                        lblProgramLetter.Text = GenericCommManager.I18n.GetString("FRMG_D_947")
                    Case 5
                        lblProgramLetter.Text = GenericCommManager.I18n.GetString("FRMG_E_949")
                    Case 6
                        lblProgramLetter.Text = GenericCommManager.I18n.GetString("FRMG_F_950")
                End Select

                'Display the next water date
                If value.NextWaterDate("1/1/1900") = "NONE" Then
                    ' Under Option Compare Text this match ignores case, so "none" also shows the
                    ' localized text.
                    lblNextWaterDate.Text = GenericCommManager.I18n.GetString("CTLP_NONE_2072")
                Else
                    ' The date is asked for a second time here; any value other than the sentinel
                    ' is shown as returned.
                    lblNextWaterDate.Text = value.NextWaterDate("1/1/1900")
                End If

                'show the program name for an accelerator program
                If TypeOf value Is IMSCore.CoreFramework.ACCProgram Then
                    'show the program name box
                    pnlProgramName.Visible = True


                    'Set the program name so users can change it
                    txtBoxProgramName.Text = value.ProgramName

                    ' 123 leaves room for all five 24-pixel panels; 99 below is 123 less the
                    ' hidden 24-pixel name panel.
                    Me.Height = 123
                Else
                    ' Cleared so a name from an earlier accelerator program is not left in the
                    ' hidden box.
                    txtBoxProgramName.Text = ""
                    pnlProgramName.Visible = False
                    Me.Height = 99
                End If
            Catch e As Exception
                m_eh.HandleException(e, True)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Called when the program water date property is changed so we can update the display
    ''' to show the new next water date
    ''' </summary>
    ''' <param name="NextWaterDate"></param>
    ''' <remarks></remarks>
    Private Sub NextWaterDateChanged(ByVal NextWaterDate As String) Handles ctlProgramWaterDays.SetNextWaterDate
        ' Keep this mapping in step with the one in the Program setter.
        Try
            'Set the next water date text
            If NextWaterDate = "NONE" Then
                lblNextWaterDate.Text = GenericCommManager.I18n.GetString("CTLP_NONE_2072")
            Else
                lblNextWaterDate.Text = NextWaterDate
            End If

        Catch e As Exception
            m_eh.HandleException(e, True)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the starts display to show the current list in memory for the program
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateStarts(ByVal sts As ControllerEmulation.StartTimes)
        Try
            If Program Is Nothing Then Exit Sub

            If sts Is Nothing = False Then
                ' The program's start list is replaced before the redraw; with no list given, only
                ' the redraw happens.
                Program.ProgramStartTimes = sts
                ctlStartTimes.ShowStarts()
            Else
                ctlStartTimes.ShowStarts()
            End If
        Catch e As Exception
            m_eh.HandleException(e, True)
        End Try
    End Sub

#Region "Event Handlers"
    ''' <summary>
    ''' Called when the start times displayed here have changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub ctlStartTimes_StartTimesChanged(ByVal sender As Object) Handles ctlStartTimes.StartTimesChanged
        Try
            'Tell listeners that the starts for the program have changed
            If Program Is Nothing = False Then
                ' Listeners receive this control as the sender, not the inner start-times control.
                RaiseEvent StartTimesChanged(Me)
            End If
        Catch e As Exception
            m_eh.HandleException(e, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False for anything outside 32 to 122 other than 8, and also after a handled
    ''' exception. And binds tighter than Or, so backspace passes on its own.
    ''' </summary>
    Private Function IsAcceptableChar(ByVal char1 As Char) As Boolean
        Try
            'only allow characters from space through lower case z, and backspace
            If Asc(char1) >= 32 And Asc(char1) <= 122 Or Asc(char1) = 8 Then
                Return True
            End If
        Catch e As Exception
            m_eh.HandleException(e, True)
        End Try
    End Function


    ''' <summary>
    ''' Ensures that all characters in the name are acceptable characters
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsAcceptableString(ByVal s As String) As Boolean
        ' An empty string counts as acceptable.
        Try
            For Each c As Char In s
                If Not IsAcceptableChar(c) Then
                    Return False
                End If
            Next
            Return True
        Catch e As Exception
            m_eh.HandleException(e, True)
        End Try
    End Function

    Private Sub txtBoxProgramName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBoxProgramName.Validating
        Try
            Dim s As String

            ' Trimming applies to the checks only; the name stored on Validated is the untrimmed
            ' text.
            s = Trim(Me.txtBoxProgramName.Text)
            If Len(s) = 0 Then
                'Allow an empty program name, we will use the program letter instead when programming.
                e.Cancel = False
                Exit Sub
            End If
            ' Pasted text skips KeyPress, so the whole string is checked again here; a cancel
            ' keeps focus in the box.
            If Not IsAcceptableString(s) Then
                e.Cancel = True
            End If
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtBoxProgramName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBoxProgramName.KeyPress
        Try
            If Asc(e.KeyChar) = 8 Then
                'allow the backspace key
                e.Handled = False
                Exit Sub
            End If
            If Not IsAcceptableChar(e.KeyChar) Then
                ' Rejected characters are dropped before they reach the box.
                e.Handled = True
            End If
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtBoxProgramName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBoxProgramName.Validated
        Try
            'Update the program in the emulation
            If TypeOf Program Is IMSCore.CoreFramework.ACCProgram Then
                ' Runs only when Validating was not cancelled; non-accelerator programs and
                ' Nothing are left alone.
                Program.ProgramName = Me.txtBoxProgramName.Text
            End If

        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Called when the user is right clicking on the program letter to start the program manually.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub lblProgramLetter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblProgramLetter.MouseDown
        Try
            ' The point is relative to the letter label, not to this control or the screen. Errors
            ' here are ignored without going to the exception handler.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                'we will show a menu to show the different program start options to show
                RaiseEvent RunProgram(Me.Program, New Point(e.X, e.Y))
            End If
        Catch
        End Try
    End Sub

End Class
