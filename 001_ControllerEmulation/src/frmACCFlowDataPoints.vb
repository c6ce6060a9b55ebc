' Dialog that asks for a number of days. OK copies the up-down control's value into
' DaysToRetrieve; Cancel leaves that property at its earlier value, which is 1 unless set before
' showing.
Imports System.Windows.Forms
Partial Public Class frmACCFlowDataPoints
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backs DaysToRetrieve and stays 1 when the dialog is cancelled.
    ''' </summary>
    Dim myDaystoRetrieve As Short = 1

    Public Sub New()
        MyBase.New()


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' On a form shown with ShowDialog, setting DialogResult closes it and makes ShowDialog return
    ''' OK. Callers then read DaysToRetrieve.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
        DaysToRetrieve = Convert.ToInt16(udDays.Value)
    End Sub

    ''' <summary>
    ''' Cancel leaves DaysToRetrieve untouched.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Public Property DaysToRetrieve() As Short
        Get
            Return myDaystoRetrieve
        End Get
        Set(ByVal Value As Short)
            myDaystoRetrieve = Value
        End Set
    End Property
End Class
