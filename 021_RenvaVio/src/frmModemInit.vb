Imports DraraRen
Imports GenericCommManager

''' <summary>
''' Edits the shared ACCSettings object passed in by the caller and writes it back on OK.
''' </summary>
Public Class frmModemInit
    Dim exHandler As New L337Toolkit.UnexpectedExceptionHandler("frmModemInit")
    Dim ffaccsetts As GlobalUtility.ACCSettings
    Const cfAccSettingsFile As String = "\ACCSettings.xml"

    Public Sub New(ByVal setts As GlobalUtility.ACCSettings)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            SetGUIText()
            ' Must be assigned before LoadSettings, which reads the modem timeout from this
            ' object.
            ffaccsetts = setts
            LoadSettings(setts.ModemInitialization)
            txtDialSubCommand.Text = setts.DialSubCommand
            Me.StartPosition = FormStartPosition.CenterParent
            txtModemInitValue.Focus()
            txtModemInitValue.Select()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub SetGUIText()
        Try
            lblModemInit.Text = I18n.GetString("FRMA_MODEMIN_2026")
            btnOK.Text = I18n.GetString("FRMA_OK_150")
            btnExit.Text = I18n.GetString("FRMD_EXIT_160")
            Me.Text = I18n.GetString("CTLH_MODEM_1519")
            lblModemTimeout.Text = I18n.GetString("MODEM_INACTIVE_TMR")
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub
    '************************************************************************************************
    '   Subroutine:  LoadSettings
    '
    '   Description: This subroutine loads the modem initialization string and modem timeout
    '                settings into the form.
    '
    '************************************************************************************************
    Private Sub LoadSettings(ByVal openstr As String)
        Try
            txtModemInitValue.Text = openstr
            ' NumericUpDown throws if the stored timeout lies outside its 70 to 295 range. The
            ' init string above is already shown when that happens.
            nudModTimeout.Value = ffaccsetts.ModemLockTimeout
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub
    '************************************************************************************************
    '   Subroutine:  btnOK_Click
    '
    '   Description: This subroutine saves the modem initialization string and dialing option 
    '                settings to the ACCSettings XML file.
    '
    '************************************************************************************************
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            'save modem init to xml
            ffaccsetts.ModemInitialization = Trim(txtModemInitValue.Text)
            ' Leading and trailing spaces are stripped, and an empty box saves an empty string.
            ffaccsetts.DialSubCommand = Trim(txtDialSubCommand.Text)
            ' The control limits the value to whole numbers from 70 to 295, so CInt does no
            ' rounding here.
            ffaccsetts.ModemLockTimeout = CInt(nudModTimeout.Value)
            ' The form closes only after the save succeeds. On an exception it stays open and
            ' keeps the operator's edits.
            GlobalUtility.SaveACCSettingsXML(ffaccsetts)
            Me.Close()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub
    '************************************************************************************************
    '   Subroutine:  btnExit_Click
    '
    '   Description: This subroutine closes this form.
    '
    '************************************************************************************************
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            Me.Close()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
