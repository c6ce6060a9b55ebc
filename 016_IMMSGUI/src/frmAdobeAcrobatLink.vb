' Form with a link that opens a download page in the default browser and a button that closes the
' form. After the link is clicked, the button caption changes to the localized OK text, whether or
' not the browser started.
Option Explicit On 

Imports L337Toolkit
Imports GenericCommManager

Public Class frmAdobeAcrobatLink

    Private lExh As New UnexpectedExceptionHandler("frmAdobeAcrobatLink")

#Region " Constructors "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Passing a web address to Process.Start lets the shell open it in the default
            ' browser.
            System.Diagnostics.Process.Start("http://www.adobe.com/products/reader/")
            btnCancel.Text = I18n.GetString("FRMA_OK_150")
        Catch ex As Exception
            ' The caption is also set on failure, so the button reads the same either way.
            btnCancel.Text = I18n.GetString("FRMA_OK_150")
            lExh.HandleException(ex, True)
        End Try


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            lExh.HandleException(ex, True)
        End Try
    End Sub
End Class
