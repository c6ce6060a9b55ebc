<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlControllerHardware
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.spltMain = New System.Windows.Forms.SplitContainer
        Me.CtlControllerSettings1 = New RenvaVio.ctlControllerSettings
        Me.CtlACCSensor1 = New RenvaVio.ctlACCSensor
        Me.spltMain.Panel1.SuspendLayout()
        Me.spltMain.Panel2.SuspendLayout()
        Me.spltMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'spltMain
        '
        Me.spltMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.spltMain.Location = New System.Drawing.Point(0, 0)
        Me.spltMain.Name = "spltMain"
        '
        'spltMain.Panel1
        '
        Me.spltMain.Panel1.Controls.Add(Me.CtlControllerSettings1)
        '
        'spltMain.Panel2
        '
        Me.spltMain.Panel2.Controls.Add(Me.CtlACCSensor1)
        Me.spltMain.Panel2MinSize = 50
        Me.spltMain.Size = New System.Drawing.Size(842, 577)
        Me.spltMain.SplitterDistance = 418
        Me.spltMain.TabIndex = 0
        '
        'CtlControllerSettings1
        '
        Me.CtlControllerSettings1.BackColor = System.Drawing.SystemColors.Control
        Me.CtlControllerSettings1.CmdTreeNode = Nothing
        Me.CtlControllerSettings1.Controller = Nothing
        Me.CtlControllerSettings1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlControllerSettings1.Location = New System.Drawing.Point(0, 0)
        Me.CtlControllerSettings1.Name = "CtlControllerSettings1"
        Me.CtlControllerSettings1.Size = New System.Drawing.Size(418, 577)
        Me.CtlControllerSettings1.TabIndex = 0
        '
        'CtlACCSensor1
        '
        Me.CtlACCSensor1.Controller = Nothing
        Me.CtlACCSensor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlACCSensor1.Location = New System.Drawing.Point(0, 0)
        Me.CtlACCSensor1.Name = "CtlACCSensor1"
        Me.CtlACCSensor1.Size = New System.Drawing.Size(420, 577)
        Me.CtlACCSensor1.TabIndex = 0
        '
        'ctlControllerHardware
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spltMain)
        Me.Name = "ctlControllerHardware"
        Me.Size = New System.Drawing.Size(842, 577)
        Me.spltMain.Panel1.ResumeLayout(False)
        Me.spltMain.Panel2.ResumeLayout(False)
        Me.spltMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents spltMain As System.Windows.Forms.SplitContainer
    Public WithEvents CtlControllerSettings1 As RenvaVio.ctlControllerSettings
    Friend WithEvents CtlACCSensor1 As RenvaVio.ctlACCSensor

End Class
