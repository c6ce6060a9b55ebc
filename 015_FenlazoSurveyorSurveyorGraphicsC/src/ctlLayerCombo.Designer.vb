Partial Class ctlLayerCombo

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'local layer combo
        '
        Me.SuspendLayout()
        Me.Dock = System.Windows.Forms.DockStyle.None
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "Layers"
        Me.Size = New System.Drawing.Size(288, 21)
        Me.TabIndex = 0
        Me.ResumeLayout(False)
    End Sub

End Class
