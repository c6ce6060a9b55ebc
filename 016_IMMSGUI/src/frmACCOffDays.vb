Imports GenericCommManager

''' <summary>
''' The off-days dialog of the controller and site off-days commands: the number of days (0 to 31)
''' the controller stays off, handed on as DaysOFF. IsSiCi marks the conventional controller's
''' rain off days.
''' </summary>
Public Class frmACCOffDays
    Inherits System.Windows.Forms.Form

    Private ReadOnly udDaysOff As New NumericUpDown() With {.Location = New Point(150, 15), .Minimum = 0, .Maximum = 31}
    Private ReadOnly btnOK As New Button() With {.Location = New Point(100, 55), .DialogResult = DialogResult.OK}
    Private ReadOnly btnCancel As New Button() With {.Location = New Point(185, 55), .DialogResult = DialogResult.Cancel}

    Public Property IsSiCi As Boolean

    Public Sub New()
        Text = I18n.GetString("FRMA_RAINOFF_850")
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        ClientSize = New Size(275, 90)
        btnOK.Text = I18n.GetString("FRMA_OK_150")
        btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
        Controls.AddRange(New Control() {udDaysOff, btnOK, btnCancel})
        AcceptButton = btnOK : CancelButton = btnCancel
    End Sub

    Public ReadOnly Property DaysOFF As Integer
        Get
            Return CInt(udDaysOff.Value)
        End Get
    End Property
End Class
