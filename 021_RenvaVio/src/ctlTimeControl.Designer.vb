Partial Class ctlTimeControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents txtHour As System.Windows.Forms.TextBox
    Friend WithEvents txtMinute As System.Windows.Forms.TextBox
    Friend WithEvents lblCOLONHahaha As System.Windows.Forms.Label
    Friend WithEvents txtAMPM As System.Windows.Forms.TextBox
    Friend WithEvents panFrame As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtHour = New System.Windows.Forms.TextBox
        Me.txtMinute = New System.Windows.Forms.TextBox
        Me.panFrame = New System.Windows.Forms.Panel
        Me.txtAMPM = New System.Windows.Forms.TextBox
        Me.lblCOLONHahaha = New System.Windows.Forms.Label
        Me.panFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtHour
        '
        Me.txtHour.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHour.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtHour.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHour.Location = New System.Drawing.Point(0, 0)
        Me.txtHour.Name = "txtHour"
        Me.txtHour.Size = New System.Drawing.Size(18, 14)
        Me.txtHour.TabIndex = 0
        Me.txtHour.Text = "12"
        Me.txtHour.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMinute
        '
        Me.txtMinute.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMinute.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtMinute.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinute.Location = New System.Drawing.Point(28, 0)
        Me.txtMinute.Name = "txtMinute"
        Me.txtMinute.Size = New System.Drawing.Size(17, 14)
        Me.txtMinute.TabIndex = 1
        Me.txtMinute.Text = "00"
        '
        'panFrame
        '
        Me.panFrame.BackColor = System.Drawing.SystemColors.Window
        Me.panFrame.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFrame.Controls.Add(Me.txtAMPM)
        Me.panFrame.Controls.Add(Me.txtMinute)
        Me.panFrame.Controls.Add(Me.lblCOLONHahaha)
        Me.panFrame.Controls.Add(Me.txtHour)
        Me.panFrame.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panFrame.Location = New System.Drawing.Point(0, 0)
        Me.panFrame.Name = "panFrame"
        Me.panFrame.Size = New System.Drawing.Size(80, 21)
        Me.panFrame.TabIndex = 2
        '
        'txtAMPM
        '
        Me.txtAMPM.AutoCompleteCustomSource.AddRange(New String() {"AM", "PM"})
        Me.txtAMPM.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.txtAMPM.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.txtAMPM.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAMPM.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAMPM.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtAMPM.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAMPM.Location = New System.Drawing.Point(45, 0)
        Me.txtAMPM.MaxLength = 2
        Me.txtAMPM.Name = "txtAMPM"
        Me.txtAMPM.Size = New System.Drawing.Size(27, 14)
        Me.txtAMPM.TabIndex = 2
        Me.txtAMPM.Text = "AM"
        Me.txtAMPM.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCOLONHahaha
        '
        Me.lblCOLONHahaha.BackColor = System.Drawing.SystemColors.Window
        Me.lblCOLONHahaha.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCOLONHahaha.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCOLONHahaha.Location = New System.Drawing.Point(18, 0)
        Me.lblCOLONHahaha.Name = "lblCOLONHahaha"
        Me.lblCOLONHahaha.Size = New System.Drawing.Size(10, 17)
        Me.lblCOLONHahaha.TabIndex = 3
        Me.lblCOLONHahaha.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ctlTimeControl
        '
        Me.Controls.Add(Me.panFrame)
        Me.Name = "ctlTimeControl"
        Me.Size = New System.Drawing.Size(80, 21)
        Me.panFrame.ResumeLayout(False)
        Me.panFrame.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
