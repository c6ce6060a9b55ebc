Partial Class frmStationSel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStationMsg = New System.Windows.Forms.Label
        Me.lstStations = New System.Windows.Forms.ListBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblStationMsg
        '
        Me.lblStationMsg.AutoSize = True
        Me.lblStationMsg.Location = New System.Drawing.Point(16, 8)
        Me.lblStationMsg.Name = "lblStationMsg"
        Me.lblStationMsg.Size = New System.Drawing.Size(126, 16)
        Me.lblStationMsg.TabIndex = 2
        Me.lblStationMsg.Text = GenericCommManager.I18n.GetString("FRMS_SELECTS_1056")
        '
        'lstStations
        '
        Me.lstStations.Location = New System.Drawing.Point(14, 32)
        Me.lstStations.Name = "lstStations"
        Me.lstStations.Size = New System.Drawing.Size(160, 225)
        Me.lstStations.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(16, 272)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 27)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = GenericCommManager.I18n.GetString("FRMA_OK_150")
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(88, 272)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 27)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = GenericCommManager.I18n.GetString("FRMA_CANCEL_149")
        '
        'frmStationSel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(186, 311)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lstStations)
        Me.Controls.Add(Me.lblStationMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStationSel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = GenericCommManager.I18n.GetString("FRMS_STATION_1057")
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblStationMsg As System.Windows.Forms.Label
    Friend WithEvents lstStations As System.Windows.Forms.ListBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
