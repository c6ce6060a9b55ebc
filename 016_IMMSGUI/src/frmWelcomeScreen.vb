Imports System.Resources
Imports GenericCommManager

Partial Public Class frmWelcomeScreen

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblVersion.Text = ""
        Try
            ApplyI18n()
        Catch ex As Exception
            Dim exHandler As New L337Toolkit.UnexpectedExceptionHandler("frmSplash")
            exHandler.HandleException(ex, True)
        End Try


    End Sub


    Private Sub ApplyI18n()
        ' The assignments run in order, so one failing lookup skips every caption after it.
        Try
            btnExit.Text = I18n.GetString("FRMD_EXIT_160")
            btnCopyright.Text = I18n.GetString("FRMW_COPYRIG_1079")
            lblVersion.Text = I18n.GetString("FRMG_VERSION_971")
            lblCopyright.Text = I18n.GetString("FRMW_HUNTERI_1080")
            Me.Text = I18n.GetString("FRMW_HUNTERI_1081")
        Catch ex As Exception
            Dim exHandler As New L337Toolkit.UnexpectedExceptionHandler("frmSplash")
            exHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub btnCopyright_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyright.Click
        MessageBox.Show(String.Format(I18n.GetString("FRMW_COPYRIG_1082"), Chr(169), vbCrLf, vbCrLf, vbCrLf, vbCrLf), I18n.GetString("FRMW_IMMS_1083"), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub lnkFenlazo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkFenlazo.LinkClicked
        Try
            System.Diagnostics.Process.Start("www.vendor.example")
        Catch ex As Exception
            Dim exHandler As New L337Toolkit.UnexpectedExceptionHandler("frmSplash")
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub frmWelcomeScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pbxTitle.Focus()
    End Sub

    Sub pnlOuter_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        pbxTitle.Focus()
    End Sub

#Region "KeyPress for Version Nos. Text Box"


    Private Sub txtBoxVersion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBoxVersion.KeyPress
        Try
            ' Marking each key press as handled discards the typed character, so typing cannot
            ' change the text.
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
