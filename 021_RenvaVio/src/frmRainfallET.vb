' Collects an ET amount and a rainfall amount from two numeric inputs and writes both onto the
' shared controller before closing. Cancel writes zero to both instead. A caller reads the values
' back from the controller after the form closes.
Option Compare Text
Imports System.Windows.Forms
Public Class frmRainfallET

    Private WithEvents _controller As IMSCore.CoreFramework.ControllerBase
    Public Property Controller() As IMSCore.CoreFramework.ControllerBase
        Get
            Return _controller : End Get
        Set(ByVal value As IMSCore.CoreFramework.ControllerBase)
            _controller = value
        End Set
    End Property

    ''' <summary>
    ''' Exceptions raised in either button handler are passed here with True, so the form reports
    ''' them instead of letting them escape.
    ''' </summary>
    Private eh As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("frmRainfallET")

    Private Sub btnAdjust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjust.Click
        Try

            ' Controller must be assigned before the form is shown. Otherwise _controller is
            ' Nothing, this line throws, and the form stays open.
            _controller.ETAmount = Me.nudETAmount.Value
            _controller.Rainfall = Me.nudRainAmount.Value
            Me.Close()

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try

            ' Zeroing both values means a caller that checks the controller afterwards sees no
            ' adjustment, not values left over from an earlier use.
            _controller.ETAmount = 0
            _controller.Rainfall = 0
            Me.Close()

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try

    End Sub
End Class
