Partial Class ctlStartTimesList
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents CtlStartTimeEntry1 As RenvaVio.ctlStartTimeEntry
    Friend WithEvents lblActualStart As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblEndTime As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtBoxFocus As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CtlStartTimeEntry1 = New RenvaVio.ctlStartTimeEntry()
        Me.lblActualStart = New Infragistics.Win.Misc.UltraLabel()
        Me.lblEndTime = New Infragistics.Win.Misc.UltraLabel()
        Me.txtBoxFocus = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'CtlStartTimeEntry1
        '
        Me.CtlStartTimeEntry1.BackColor = System.Drawing.Color.White
        Me.CtlStartTimeEntry1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlStartTimeEntry1.Increment = 0
        Me.CtlStartTimeEntry1.Location = New System.Drawing.Point(0, 0)
        Me.CtlStartTimeEntry1.Name = "CtlStartTimeEntry1"
        Me.CtlStartTimeEntry1.Size = New System.Drawing.Size(110, 23)
        Me.CtlStartTimeEntry1.StartTime = "12:00 AM"
        Me.CtlStartTimeEntry1.TabIndex = 3
        '
        'lblActualStart
        '
        Me.lblActualStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblActualStart.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblActualStart.Location = New System.Drawing.Point(0, 23)
        Me.lblActualStart.Name = "lblActualStart"
        Me.lblActualStart.Size = New System.Drawing.Size(110, 23)
        Me.lblActualStart.TabIndex = 4
        Me.lblActualStart.Text = "<actual start>"
        '
        'lblEndTime
        '
        Me.lblEndTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblEndTime.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblEndTime.Location = New System.Drawing.Point(0, 46)
        Me.lblEndTime.Name = "lblEndTime"
        Me.lblEndTime.Size = New System.Drawing.Size(110, 23)
        Me.lblEndTime.TabIndex = 5
        Me.lblEndTime.Text = "<end time>"
        '
        'txtBoxFocus
        '
        Me.txtBoxFocus.Location = New System.Drawing.Point(150, 40)
        Me.txtBoxFocus.Name = "txtBoxFocus"
        Me.txtBoxFocus.Size = New System.Drawing.Size(24, 20)
        Me.txtBoxFocus.TabIndex = 6
        Me.txtBoxFocus.Text = "TextBox1"
        '
        'ctlStartTimesList
        '
        Me.Controls.Add(Me.lblEndTime)
        Me.Controls.Add(Me.lblActualStart)
        Me.Controls.Add(Me.CtlStartTimeEntry1)
        Me.Controls.Add(Me.txtBoxFocus)
        Me.Name = "ctlStartTimesList"
        Me.Size = New System.Drawing.Size(110, 69)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
