Option Compare Text

Imports GenericCommManager
Partial Class ctlStationDelay

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ctlTime As ctlMMHHSS

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ctlTime = New RenvaVio.ctlMMHHSS
        '
        'ctlTime
        '
        Me.ctlTime.BackColor = System.Drawing.SystemColors.Control
        Me.ctlTime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlTime.Location = New System.Drawing.Point(0, 0)
        Me.ctlTime.Name = "ctlTime"
        Me.ctlTime.Size = New System.Drawing.Size(72, 20)
        Me.ctlTime.TabIndex = 0
        Me.ctlTime.Time = System.TimeSpan.Parse("00:00:00")
        '
        'ctlStationDelay
        '
        Me.Name = "ctlStationDelay"
        Me.Size = New System.Drawing.Size(136, 43)
        TextDisplay = I18n.GetString("CTLS_HHMM_1686")
        TextHeader = I18n.GetString("FRMG_STATION_955")

    End Sub

End Class
