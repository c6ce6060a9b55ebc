Imports Fenlazo.Surveyor.SurveyorGraphics
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSemiAutoStart
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblController As System.Windows.Forms.Label
    Friend WithEvents cboControllers As System.Windows.Forms.ComboBox
    Friend WithEvents lstBoxPrograms As System.Windows.Forms.ListBox
    Friend WithEvents lblPrograms As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSemiAutoStart))
        Me.lblController = New System.Windows.Forms.Label
        Me.cboControllers = New System.Windows.Forms.ComboBox
        Me.lstBoxPrograms = New System.Windows.Forms.ListBox
        Me.lblPrograms = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblController
        '
        Me.lblController.AutoSize = True
        Me.lblController.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblController.Image = CType(resources.GetObject("lblController.Image"), System.Drawing.Image)
        Me.lblController.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblController.Location = New System.Drawing.Point(8, 18)
        Me.lblController.Name = "lblController"
        Me.lblController.Size = New System.Drawing.Size(134, 16)
        Me.lblController.TabIndex = 0
        Me.lblController.Text = "        Controller  Address:"
        '
        'cboControllers
        '
        Me.cboControllers.Location = New System.Drawing.Point(12, 40)
        Me.cboControllers.Name = "cboControllers"
        Me.cboControllers.Size = New System.Drawing.Size(260, 21)
        Me.cboControllers.TabIndex = 1
        '
        'lstBoxPrograms
        '
        Me.lstBoxPrograms.Location = New System.Drawing.Point(12, 108)
        Me.lstBoxPrograms.Name = "lstBoxPrograms"
        Me.lstBoxPrograms.Size = New System.Drawing.Size(260, 199)
        Me.lstBoxPrograms.TabIndex = 2
        '
        'lblPrograms
        '
        Me.lblPrograms.AutoSize = True
        Me.lblPrograms.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrograms.Image = CType(resources.GetObject("lblPrograms.Image"), System.Drawing.Image)
        Me.lblPrograms.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblPrograms.Location = New System.Drawing.Point(8, 84)
        Me.lblPrograms.Name = "lblPrograms"
        Me.lblPrograms.Size = New System.Drawing.Size(84, 16)
        Me.lblPrograms.TabIndex = 0
        Me.lblPrograms.Text = "        Programs:"
        '
        'btnStart
        '
        Me.btnStart.Enabled = False
        Me.btnStart.Location = New System.Drawing.Point(116, 320)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.TabIndex = 3
        Me.btnStart.Text = "Start"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(196, 320)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'frmSemiAutoStart
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(284, 354)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.lstBoxPrograms)
        Me.Controls.Add(Me.cboControllers)
        Me.Controls.Add(Me.lblController)
        Me.Controls.Add(Me.lblPrograms)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSemiAutoStart"
        Me.Text = " Start a SemiAuto Program"
        Me.ResumeLayout(False)

    End Sub

End Class
