''' <summary>
''' Panel shown over a data view when there is nothing to show.
''' </summary>
Public Class ctlNoData
    Inherits System.Windows.Forms.UserControl

    Private lblMessage As New Label

    Public Sub New()
        lblMessage.Dock = DockStyle.Fill
        lblMessage.BorderStyle = BorderStyle.Fixed3D
        lblMessage.BackColor = Color.LightSlateGray
        lblMessage.ForeColor = Color.Navy
        lblMessage.Font = New Font("Microsoft Sans Serif", 12.0!, FontStyle.Bold)
        lblMessage.TextAlign = ContentAlignment.MiddleCenter
        lblMessage.Text = "No Data to Display"
        Me.Controls.Add(lblMessage)
    End Sub
End Class
