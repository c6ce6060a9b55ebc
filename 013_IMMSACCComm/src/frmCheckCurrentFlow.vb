''' <summary>
''' A dialog that keeps its eight value labels in a fixed array and hides itself, either from its OK
''' button or through DoHide.
''' </summary>
Public Class frmCheckCurrentFlow

    Private Delegate Sub HideCallBack()

    ' Unexpeted exception ecommodation object
    Private UEH As New L337Toolkit.UnexpectedExceptionHandler("frmCheckCurrentFlow")

    Private machinectrl As IMSCore.CoreFramework.ACCController
    ''' <summary>
    ''' Eight slots, 0 to 7: the four to-date periods first, then the four previous periods.
    ''' </summary>
    Private labelarray(7) As Label

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Init()
    End Sub

    Private Sub Init()
        Try
            labelarray(0) = lblTodayVal
            labelarray(1) = lblWeekToDateVal
            labelarray(2) = lblmonthToDateVal
            labelarray(3) = lblYearToDateVal
            labelarray(4) = lblYesterdayVal
            labelarray(5) = lblLastWeekVal
            labelarray(6) = lblLastMonthVal
            labelarray(7) = lblLastYearVal
        Catch ex As Exception
            UEH.HandleException(ex, True)
        End Try
    End Sub

    Public Sub DoHide()
        Try
            ' BeginInvoke queues Hide on the form's UI thread and returns at once, so DoHide can
            ' be called from another thread.
            Me.BeginInvoke(New HideCallBack(AddressOf Me.Hide))
        Catch ex As Exception
            UEH.HandleException(ex)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Hiding rather than closing leaves the form and its labels in place.
            DoHide()
        Catch ex As Exception
            UEH.HandleException(ex, True)
        End Try
    End Sub

End Class
