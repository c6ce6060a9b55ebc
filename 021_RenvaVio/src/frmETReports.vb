' A form that shows a reporting control. When the form first appears, it passes the ACCController
' held in its Tag to the control and asks the control to fill itself. OK closes the form. Any
' failure in either step goes to the form's exception handler.
Option Compare Text

Imports L337Toolkit
Imports IMSCore.CoreFramework

Public Class frmETReports
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    ' Error handler
    Private _errorHandler As UnexpectedExceptionHandler = _
            New UnexpectedExceptionHandler("frmETReports")


    Private Sub frmETReports_Shown(ByVal sender As Object, _
                    ByVal e As EventArgs) Handles MyBase.Shown
        Try
            ' The caller must put an ACCController in Tag before showing the form, because any
            ' other type makes CType throw. The controller is assigned before Populate so that
            ' Populate runs with it already set.
            CtlETReporting1.Controller = CType(Me.Tag, ACCController)
            CtlETReporting1.Populate()
        Catch ex As Exception
            _errorHandler.HandleException(ex, False)
        End Try
    End Sub


    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            Me.Close()
        Catch ex As Exception
            _errorHandler.HandleException(ex, False)
        End Try
    End Sub
#End Region

End Class
