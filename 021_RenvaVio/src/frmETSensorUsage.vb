' A modal yes/no dialog. The caller sets InitialValue before showing it, and the Load handler
' ticks the matching option button. OK returns DialogResult.Yes or No depending on optYes, while
' Cancel returns DialogResult.Cancel. Setting DialogResult on a modal form closes it, so neither
' button handler calls Close. Exceptions in any handler go to the form's handler with True.
Option Compare Text
Option Explicit On
Option Strict On

Imports L337Toolkit

Public Class frmETSensorUsage
    Inherits System.Windows.Forms.Form

    ' Error handler
    Private _errorHandler As New UnexpectedExceptionHandler("frmETSensorUsage")

    ''' <summary>
    ''' Read only in the Load handler, so changing it after the form has loaded does not move the
    ''' option buttons.
    ''' </summary>
    Private _initialValue As Boolean

    Public Property InitialValue() As Boolean
        Get
            Return _initialValue
        End Get
        Set(ByVal Value As Boolean)
            _initialValue = Value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            ' Yes is returned only when optYes is checked; every other state returns No.
            If optYes.Checked Then
                Me.DialogResult = Windows.Forms.DialogResult.Yes
            ElseIf Not optYes.Checked Then
                Me.DialogResult = Windows.Forms.DialogResult.No
            Else
                Me.DialogResult = Windows.Forms.DialogResult.No
            End If

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try

            Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmETSensorUsage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Both buttons are set explicitly so that exactly one starts checked, whatever the
            ' designer defaults are.
            If InitialValue Then
                optYes.Checked = True
                optNo.Checked = False
            Else
                optNo.Checked = True
                optYes.Checked = False
            End If

        Catch ex As Exception
            _errorHandler.HandleException(ex, True)
        End Try
    End Sub


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        StartPosition = Windows.Forms.FormStartPosition.CenterScreen
    End Sub

End Class
