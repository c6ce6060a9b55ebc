Imports IMSCore.CoreFramework

''' <summary>
''' Edits a controller's ET manual irrigation deficit rules: for each manual mode, whether the ET
''' deficit applies. Each mode is one check box, named as the rules object names it.
''' </summary>
Public Class frmETManIrrRules
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each entry is both the text of its check box and the name of a Boolean property read through
    ''' CallByName and passed to InitToTrue or InitToFalse, so it must match a property name on the
    ''' rules object exactly or the late-bound call fails at run time. Their order is the order of
    ''' the list.
    ''' </summary>
    Private ReadOnly m_Modes() As String = {"ManualOneStationMode", "ManualProgramMode", "CustomManualProgramMode", _
        "ICRManualSingleStationMode", "ICRManualProgramMode", "MaintenanceRadioManualSingleStationMode", "MaintenanceRadioManualSSGMode"}
    ''' <summary>
    ''' Holds the controller being edited. OK writes through the rules object that this controller
    ''' returns.
    ''' </summary>
    Private m_Controller As ControllerBase
    Private WithEvents lstModes As New CheckedListBox
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    ''' <summary>
    ''' The whole layout is built in code. It is a fixed-size dialog whose list fills the top and
    ''' whose two buttons sit at its bottom right.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(360, 230)
        lstModes.SetBounds(8, 8, 344, 180)
        ' One click toggles a box; without this, the first click only selects the row.
        lstModes.CheckOnClick = True
        btnOK.SetBounds(196, 196, 75, 25)
        btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        btnCancel.SetBounds(277, 196, 75, 25)
        btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        ' Enter presses OK and Esc presses Cancel, so both keys go through the same handlers as
        ' the buttons.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lstModes, btnOK, btnCancel})
    End Sub

    ''' <summary>
    ''' Setting the controller rebuilds the list, so it must be set before the dialog is shown.
    ''' </summary>
    Public Property Controller() As ControllerBase
        Get
            Return m_Controller
        End Get
        Set(ByVal value As ControllerBase)
            m_Controller = value
            ' The list is cleared before the checks. With Nothing or a controller without rules
            ' the list stays empty and the title is left as it was.
            lstModes.Items.Clear()
            If value Is Nothing OrElse value.ETManualIrrigationDeficitRules Is Nothing Then Exit Property
            Me.Text = value.FullName
            For Each mode As String In m_Modes
                ' Each box starts with the mode's current value.
                lstModes.Items.Add(mode, CBool(CallByName(value.ETManualIrrigationDeficitRules, mode, CallType.Get)))
            Next
        End Set
    End Property

    ''' <summary>Writes back only the modes whose check changed.</summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Without a controller or rules nothing is written, but the dialog still returns OK.
        If m_Controller IsNot Nothing AndAlso m_Controller.ETManualIrrigationDeficitRules IsNot Nothing Then
            Dim rules As ETManualIrrigationDeficitRules = m_Controller.ETManualIrrigationDeficitRules
            For i As Integer = 0 To lstModes.Items.Count - 1
                Dim mode As String = CStr(lstModes.Items(i))
                Dim isOn As Boolean = lstModes.GetItemChecked(i)
                ' Only differing modes are written. For example, a mode loaded as True and left
                ' checked makes no call, while one loaded as True and unchecked calls InitToFalse.
                If isOn <> CBool(CallByName(rules, mode, CallType.Get)) Then
                    If isOn Then rules.InitToTrue(mode) Else rules.InitToFalse(mode)
                End If
            Next
        End If
        ' Setting DialogResult closes the modal dialog and hands OK back to ShowDialog.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel writes nothing, so any checks changed in the list are dropped.
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
