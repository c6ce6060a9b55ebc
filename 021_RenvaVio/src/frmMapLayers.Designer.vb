Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMapLayers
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
        Me.CtlLayers1 = New RenvaVio.ctlLayers
        Me.SuspendLayout()
        '
        'CtlLayers1
        '
        Me.CtlLayers1.Database = Nothing
        Me.CtlLayers1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlLayers1.Location = New System.Drawing.Point(0, 0)
        Me.CtlLayers1.Name = "CtlLayers1"
        Me.CtlLayers1.Size = New System.Drawing.Size(286, 260)
        Me.CtlLayers1.SystemReference = Nothing
        Me.CtlLayers1.TabIndex = 0
        '
        'frmMapLayers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(286, 260)
        Me.Controls.Add(Me.CtlLayers1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMapLayers"
        Me.Text = "Layers"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CtlLayers1 As RenvaVio.ctlLayers
End Class
