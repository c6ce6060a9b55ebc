<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlNoWaterWindowIndicator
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

    Friend WithEvents pnlOuterPanel As System.Windows.Forms.Panel
    Friend WithEvents pnlWindowSurface As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlOuterPanel = New System.Windows.Forms.Panel()
        Me.pnlWindowSurface = New System.Windows.Forms.Panel()
        Me.pnlOuterPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlOuterPanel
        '
        Me.pnlOuterPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlOuterPanel.Controls.Add(Me.pnlWindowSurface)
        Me.pnlOuterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOuterPanel.DockPadding.All = 2
        Me.pnlOuterPanel.Location = New System.Drawing.Point(0, 0)
        Me.pnlOuterPanel.Name = "pnlOuterPanel"
        Me.pnlOuterPanel.Size = New System.Drawing.Size(256, 24)
        Me.pnlOuterPanel.TabIndex = 0
        '
        'pnlWindowSurface
        '
        Me.pnlWindowSurface.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWindowSurface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWindowSurface.Location = New System.Drawing.Point(2, 2)
        Me.pnlWindowSurface.Name = "pnlWindowSurface"
        Me.pnlWindowSurface.Size = New System.Drawing.Size(250, 18)
        Me.pnlWindowSurface.TabIndex = 0
        '
        'ctlNoWaterWindowIndicator
        '
        Me.Controls.Add(Me.pnlOuterPanel)
        Me.Name = "ctlNoWaterWindowIndicator"
        Me.Size = New System.Drawing.Size(256, 24)
        Me.pnlOuterPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
