' Hosts a support request control, hands it the system reference set on the form, and closes the
' form when the control raises its close event.
Option Compare Text

Imports IMSCore.CoreFramework
Imports GenericCommManager.Gentask
Imports BellaNia
Imports GenericCommManager.mdlDeclarations

Public Class frmFenlazoSupportFiles
    Dim ProtectedException As New L337Toolkit.UnexpectedExceptionHandler("IMMSNet")

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property SystemReference() As IMMSSystem
        Get
            Return _SystemReference
        End Get
        Set(ByVal value As IMMSSystem)
            _SystemReference = value
            ' The control only learns the system reference through this setter.
            Me.CtlFenlazoSupportRequest1.SystemReference = _SystemReference
        End Set
    End Property

    Private _SystemReference As IMMSSystem

    ''' <summary>
    ''' The Package argument is ignored; the control's event only closes the form.
    ''' </summary>
    Private Sub GeneratePackage(ByVal Package As Object) Handles CtlFenlazoSupportRequest1.CloseForm
        Try
            Me.Close()
        Catch ex As Exception
            ' Errors from closing go to the shared handler instead of back to the control.
            ProtectedException.HandleException(ex, True)
        End Try

    End Sub

End Class
