Option Compare Text
Public Class ctlUltraTab
    Inherits Infragistics.Win.UltraWinTabControl.UltraTabControl

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            '' Add any initialization after the InitializeComponent() call.

        Catch ex As Exception
            exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Set up right after MyBase.New and before InitializeComponent, so the constructor's Catch can
    ''' always use it.
    ''' </summary>
    Dim exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlUltraTab")

End Class
