' Edits the schedule of one non-water window held as a NonWaterWindow, or as a NonWaterWindowACC
' when the controller is an ACCController. Calling ShowDialog(ctrl) or setting Controller, NonWW
' or AccNonWW reloads the controls through FillFrmFromObject. OK writes the control values back
' into the held object and closes the form. Cancel instead sets the flag read through Cancelled.
' Option Compare Text makes every string comparison here case-insensitive, including the enum-name
' tests and the localized repeat-text matching.
Option Compare Text
Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports GenericCommManager

Public Class frmWaterWindowProperties
    Private m_hand As New UnexpectedExceptionHandler("frmWaterWindowProperties")
    Private m_nonww As NonWaterWindow
    Private m_nonwwACC As NonWaterWindowACC
    Private m_ctlr As ControllerBase

    Public Event NonwwNote(ByVal sender As Object, ByVal desp As String)
    ''' <summary>
    ''' True only while FillFrmFromObject is copying values into the controls; the Finally block
    ''' resets it.
    ''' </summary>
    Private Prefill As Boolean

#Region "constructor"
    Sub New()
        MyBase.New()
        InitializeComponent()
        InitCombo()
    End Sub
#End Region

    Private Sub InitCombo()
        Dim rt As NonWaterWindow.RepeatType_rt
        Dim ts As NonWaterWindow.RepeatType_rt()
        Dim desp As String
        Try
            ts = [Enum].GetValues(GetType(NonWaterWindow.RepeatType_rt))

            ' Adds one item per RepeatType_rt member in GetValues order. FillFrmFromObject later
            ' uses the enum value as the combo index, so the two orders must stay aligned.
            For Each rt In ts
                If "Once" = rt.ToString Then
                    desp = I18n.GetString("FRMD_ONCE_1803")
                ElseIf "Daily" = rt.ToString Then
                    desp = I18n.GetString("FRMD_DAILY_1801")
                ElseIf "Weekly" = rt.ToString Then
                    desp = I18n.GetString("FRMD_WEEKLY_1804")
                ElseIf "Monthly" = rt.ToString Then
                    desp = I18n.GetString("FRMD_MONTHLY_1802")
                ElseIf "Anually" = rt.ToString Then
                    desp = I18n.GetString("FRMD_ANUALLY_1800")
                End If
                cboRepeat.Items.Add(desp)
            Next
        Catch ex As Exception
            m_hand.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' An overload of the base ShowDialog: the plain ShowDialog() skips loading the controller into
    ''' the form.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef ctrl As ControllerBase) As DialogResult
        ' The controller is stored before filling so the ACCController test picks the right
        ' branch.
        m_ctlr = ctrl
        FillFrmFromObject()
        Return MyBase.ShowDialog()
    End Function

    Public Property Controller() As ControllerBase
        Get
            Return m_ctlr
        End Get
        Set(ByVal value As ControllerBase)
            m_ctlr = value
            ' Each setter reloads the form, so the last assignment decides what is shown. A fill
            ' whose matching object is still Nothing returns without touching the controls.
            FillFrmFromObject()
        End Set
    End Property

    Public Property NonWW() As NonWaterWindow
        Get
            Return m_nonww
        End Get
        Set(ByVal value As NonWaterWindow)
            m_nonww = value
            FillFrmFromObject()
        End Set
    End Property

    Public Property AccNonWW() As NonWaterWindowACC
        Get
            Return m_nonwwACC
        End Get
        Set(ByVal value As NonWaterWindowACC)
            m_nonwwACC = value
            FillFrmFromObject()
        End Set
    End Property


    Private m_cancel As Boolean
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return m_cancel
        End Get
    End Property

    Private Sub FillFrmFromObject()

        Try
            Prefill = True

            ' We can add any controller type as parameter to this function
            If TypeOf m_ctlr Is ACCController Then
                ' Exit Sub inside Try still runs the Finally block, so Prefill is reset.
                If m_nonwwACC Is Nothing Then Exit Sub
                timStartTime.Time = m_nonwwACC.StartTime.ToShortTimeString
                timEndTime.Time = m_nonwwACC.EndTime.ToShortTimeString
                ' Round-tripping through the short date string drops the time part, so the picker
                ' holds midnight of the start day.
                dtpStartDate.Value = CDate(m_nonwwACC.StartTime.ToShortDateString)
                txtDescription.Text = DirectCast(m_nonwwACC, NonWaterWindow).Note
                chkBoxEnabled.Checked = m_nonwwACC.InUse
                ' For ACC controllers the end group box gets a different caption, and the repeat
                ' combo is not loaded in this branch.
                grbEndDateAndTime.Text = I18n.GetString("FRMW_PROGRAM_1903")
            Else
                If m_nonww Is Nothing Then Exit Sub

                chkBoxEnabled.Checked = m_nonww.InUse
                timStartTime.Time = m_nonww.StartTime.ToShortTimeString
                timEndTime.Time = m_nonww.EndTime.ToShortTimeString
                dtpStartDate.Value = CDate(m_nonww.StartTime.ToShortDateString)
                txtDescription.Text = m_nonww.Note
                ' Relies on the combo item at each index being the text for the enum value with
                ' that number.
                cboRepeat.SelectedIndex = CInt(m_nonww.RepeatType)
            End If
        Catch ex As Exception
            m_hand.HandleException(ex, True)
        Finally
            Prefill = False
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim lStrDate As String
        Dim rt As Integer
        Try
            ' We can add any controller type as parameter to this function
            If TypeOf Controller Is ACCController Then
                ' The start is rebuilt from the date text plus the time control's text and parsed
                ' by CDate with the current culture.
                lStrDate = dtpStartDate.Value.ToShortDateString & " " & _
                timStartTime.Time
                m_nonwwACC.StartTime = CDate(lStrDate)
                ' The end takes the start's date plus only the end time-of-day. For example, a
                ' start of 22:00 and an end of 06:00 give an end earlier than the start on the
                ' same day.
                m_nonwwACC.EndTime = m_nonwwACC.StartTime.Date + CDate(timEndTime.Time).TimeOfDay
                DirectCast(m_nonwwACC, NonWaterWindow).Note = txtDescription.Text
                m_nonwwACC.InUse = chkBoxEnabled.Checked
            Else
                lStrDate = dtpStartDate.Value.ToShortDateString & " " & _
                timStartTime.Time
                m_nonww.StartTime = CDate(lStrDate)
                m_nonww.EndTime = m_nonww.StartTime.Date + CDate(timEndTime.Time).TimeOfDay

                m_nonww.Note = txtDescription.Text
                ' The selected text is matched back to a member through the same I18n keys used to
                ' fill the combo. If none matches, rt stays 0.
                If I18n.GetString("FRMD_ONCE_1803") = Me.cboRepeat.SelectedItem Then
                    rt = NonWaterWindow.RepeatType_rt.Once
                ElseIf I18n.GetString("FRMD_DAILY_1801") = Me.cboRepeat.SelectedItem Then
                    rt = NonWaterWindow.RepeatType_rt.Daily
                ElseIf I18n.GetString("FRMD_WEEKLY_1804") = Me.cboRepeat.SelectedItem Then
                    rt = NonWaterWindow.RepeatType_rt.Weekly
                ElseIf I18n.GetString("FRMD_MONTHLY_1802") = Me.cboRepeat.SelectedItem Then
                    rt = NonWaterWindow.RepeatType_rt.Monthly
                ElseIf I18n.GetString("FRMD_ANUALLY_1800") = Me.cboRepeat.SelectedItem Then
                    rt = NonWaterWindow.RepeatType_rt.Anually
                End If
                m_nonww.RepeatType = rt
                m_nonww.InUse = chkBoxEnabled.Checked
            End If

            Me.Close()
        Catch ex As Exception
            ' If the button carries its own DialogResult, resetting it to None keeps the modal
            ' dialog open after an error.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            m_hand.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nothing in this class sets the flag back to False, so it stays True for the rest of the
        ' form's life once Cancel is clicked.
        m_cancel = True
        Me.Close()
    End Sub
End Class
