' A form that shows an IMMSSystem in a tree view control and closes on OK. Assigning SystemObject
' stores the system and passes it on to the tree view, so the caller must set it for the tree to
' have anything to show.
Option Compare Text
Option Explicit On
Option Strict On


Imports L337Toolkit
Imports IMSCore.CoreFramework

Public Class frmETSources
    Inherits System.Windows.Forms.Form

    ' Error handler
    Private _errorHandler As UnexpectedExceptionHandler = _
            New UnexpectedExceptionHandler("frmETSources")

    Private WithEvents _systemObject As IMMSSystem

    Public Property SystemObject() As IMMSSystem
        Get
            Return _systemObject
        End Get
        Set(ByVal value As IMMSSystem)
            ' The field is stored before it is passed to the tree view. If the control's setter
            ' throws, the getter still returns the new value even though the tree may not show it.
            _systemObject = value
            Try
                CtlUltraTreeView1.SystemObject = value
            Catch ex As Exception
                _errorHandler.HandleException(ex, True)
            End Try
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Me.Close()
        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
