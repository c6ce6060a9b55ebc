''' <summary>
''' The "loading" notice frmComHistory shows in its middle panel while the reports are fetched:
''' a bordered panel with one line of text.
''' </summary>
Public Class ctlLoading
    Inherits System.Windows.Forms.UserControl

    Private ReadOnly _lbl As New Label

    Public Sub New()
        MyBase.New()
        Me.Size = New Size(220, 48)
        Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Me.BackColor = SystemColors.Info
        _lbl.Dock = DockStyle.Fill
        _lbl.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.Add(_lbl)
    End Sub

    Public Property Message() As String
        Get
            Return _lbl.Text
        End Get
        Set(ByVal value As String)
            _lbl.Text = value
        End Set
    End Property

End Class
