<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOverviewReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOverviewReport))
        Me.crvOverview = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.SuspendLayout()
        '
        'crvOverview
        '
        Me.crvOverview.ActiveViewIndex = -1
        Me.crvOverview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crvOverview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.crvOverview.Location = New System.Drawing.Point(0, 0)
        Me.crvOverview.Name = "crvOverview"
        Me.crvOverview.SelectionFormula = ""
        Me.crvOverview.Size = New System.Drawing.Size(969, 479)
        Me.crvOverview.TabIndex = 0
        Me.crvOverview.ViewTimeSelectionFormula = ""
        '
        'frmOverviewReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(969, 479)
        Me.Controls.Add(Me.crvOverview)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmOverviewReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GenericCommManager.I18n.GetString("FRMO_OVERVIE_1875")
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents crvOverview As CrystalDecisions.Windows.Forms.CrystalReportViewer
End Class
