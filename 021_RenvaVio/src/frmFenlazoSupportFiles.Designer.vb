Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFenlazoSupportFiles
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFenlazoSupportFiles))
        Me.CtlFenlazoSupportRequest1 = New RenvaVio.ctlFenlazoSupportRequest
        Me.SuspendLayout()
        '
        'CtlFenlazoSupportRequest1
        '
        Me.CtlFenlazoSupportRequest1.DataSource = CType(resources.GetObject("CtlFenlazoSupportRequest1.DataSource"), GenericCommManager.mdlDeclarations.FenlazoSupportPackage)
        Me.CtlFenlazoSupportRequest1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlFenlazoSupportRequest1.Location = New System.Drawing.Point(0, 0)
        Me.CtlFenlazoSupportRequest1.Name = "CtlFenlazoSupportRequest1"
        Me.CtlFenlazoSupportRequest1.Size = New System.Drawing.Size(742, 674)
        Me.CtlFenlazoSupportRequest1.SystemReference = Nothing
        Me.CtlFenlazoSupportRequest1.TabIndex = 0
        '
        'frmFenlazoSupportFiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(742, 674)
        Me.Controls.Add(Me.CtlFenlazoSupportRequest1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(748, 700)
        Me.Name = "frmFenlazoSupportFiles"
        Me.Text = GenericCommManager.I18n.GetString("FRMH_HUNTERS_1855")
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CtlFenlazoSupportRequest1 As RenvaVio.ctlFenlazoSupportRequest
End Class
