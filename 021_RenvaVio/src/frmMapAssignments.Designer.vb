Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMapAssignments
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CtlMapAssignments1 = New RenvaVio.ctlMapAssignments
        Me.SuspendLayout()
        '
        'CtlMapAssignments1
        '
        Me.CtlMapAssignments1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlMapAssignments1.Location = New System.Drawing.Point(4, 4)
        Me.CtlMapAssignments1.Name = "CtlMapAssignments1"
        Me.CtlMapAssignments1.Size = New System.Drawing.Size(314, 456)
        Me.CtlMapAssignments1.SystemReference = Nothing
        Me.CtlMapAssignments1.TabIndex = 0
        '
        'frmMapAssignments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 464)
        Me.Controls.Add(Me.CtlMapAssignments1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmMapAssignments"
        Me.Opacity = 0.5
        Me.Padding = New System.Windows.Forms.Padding(4)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Map Assignments"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CtlMapAssignments1 As RenvaVio.ctlMapAssignments
End Class
