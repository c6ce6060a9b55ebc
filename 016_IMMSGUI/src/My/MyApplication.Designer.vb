Option Strict On
Option Explicit On


Namespace My

    Partial Friend Class MyApplication

        Private exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("ApplicationEvents")

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)
            Dim app As New IMMSGUI.IMMS()
            Try
            Catch ex As Exception
                exceptionHandler.HandleException(ex, True)
            End Try
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs)
            Try
                exceptionHandler.HandleException(e.Exception, True)
            Catch ex As Exception
            End Try
        End Sub

        Private Delegate Sub ActionDelegate()
    End Class
End Namespace
