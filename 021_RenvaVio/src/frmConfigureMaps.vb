' Hosts the CtlMaps1 control in a semi-transparent window with a localized exit button, and hands
' the control the same IMMSSystem that callers assign to the form.
Imports IMSCore.CoreFramework
Imports L337Toolkit

Public Class frmConfigureMaps

    Private _SystemRef As IMMSSystem
    ''' <summary>
    ''' Every catch block in the form reports through this handler, which is tagged with the form's
    ''' name.
    ''' </summary>
    Private _exceptionHandler As New UnexpectedExceptionHandler("frmConfigureMaps")

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetCaptions()
        Try
            ' At 0.7 opacity, windows behind the form stay partly visible.
            Me.Opacity = 0.7
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    Public Property SystemReference() As IMMSSystem
        Get
            Return _SystemRef
        End Get
        Set(ByVal Value As IMMSSystem)
            _SystemRef = Value
            ' The same reference is forwarded to the embedded control, so form and control share
            ' one system.
            CtlMaps1.SystemReference = Value
        End Set
    End Property

    Private Sub SetCaptions()

        Try
            ' The caption comes from the shared localization table by key.
            btnExit.Text = GenericCommManager.I18n.GetString("FRMD_EXIT_160")
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            Me.Close()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
