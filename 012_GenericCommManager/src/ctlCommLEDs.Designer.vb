Partial Class ctlCommLEDs
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlLEDs As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlLEDs = New System.Windows.Forms.Panel
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.pnlLEDs.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlLEDs
        '
        Me.pnlLEDs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLEDs.Controls.Add(Me.pnlTop)
        Me.pnlLEDs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLEDs.Location = New System.Drawing.Point(2, 2)
        Me.pnlLEDs.Name = "pnlLEDs"
        Me.pnlLEDs.Size = New System.Drawing.Size(146, 146)
        Me.pnlLEDs.TabIndex = 0
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.pnlRight)
        Me.pnlTop.Controls.Add(Me.pnlLeft)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(144, 32)
        Me.pnlTop.TabIndex = 0
        '
        'pnlLeft
        '
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(72, 32)
        Me.pnlLeft.TabIndex = 0
        '
        'pnlRight
        '
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlRight.Location = New System.Drawing.Point(72, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(72, 32)
        Me.pnlRight.TabIndex = 1
        '
        'ctlCommLEDs
        '
        Me.Controls.Add(Me.pnlLEDs)
        Me.DockPadding.All = 2
        Me.Name = "ctlCommLEDs"
        Me.pnlLEDs.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
