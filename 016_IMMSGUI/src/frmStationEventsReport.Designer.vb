<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStationEventsReport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Me.StationEventsViewer = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.pnlReport = New System.Windows.Forms.Panel
        Me.pnlReport.SuspendLayout()
        Me.SuspendLayout()
        '
        'StationEventsViewer
        '
        Me.StationEventsViewer.ActiveViewIndex = -1
        Me.StationEventsViewer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StationEventsViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StationEventsViewer.Location = New System.Drawing.Point(0, 0)
        Me.StationEventsViewer.Name = "StationEventsViewer"
        Me.StationEventsViewer.SelectionFormula = ""
        Me.StationEventsViewer.Size = New System.Drawing.Size(921, 746)
        Me.StationEventsViewer.TabIndex = 0
        Me.StationEventsViewer.ViewTimeSelectionFormula = ""
        '
        'pnlReport
        '
        Me.pnlReport.Controls.Add(Me.StationEventsViewer)
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReport.Location = New System.Drawing.Point(0, 0)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(921, 746)
        Me.pnlReport.TabIndex = 1
        '
        'frmStationEventsReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(921, 746)
        Me.Controls.Add(Me.pnlReport)
        Me.Name = "frmStationEventsReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = GenericCommManager.I18n.GetString("FRMS_STATION_1055")
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlReport.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StationEventsViewer As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
End Class
