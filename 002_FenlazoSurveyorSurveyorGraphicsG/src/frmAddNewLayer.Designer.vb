Partial Class frmAddNewLayer

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOkay As System.Windows.Forms.Button
    Friend WithEvents txtLayerName As System.Windows.Forms.TextBox
    Friend WithEvents grpType As System.Windows.Forms.GroupBox
    Friend WithEvents optionCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optPipeLayer As System.Windows.Forms.RadioButton
    Friend WithEvents optMGRPLayer As System.Windows.Forms.RadioButton
    Friend WithEvents lblEnterLayerName As System.Windows.Forms.Label

    'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddNewLayer))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOkay = New System.Windows.Forms.Button
        Me.txtLayerName = New System.Windows.Forms.TextBox
        Me.grpType = New System.Windows.Forms.GroupBox
        Me.optionCustom = New System.Windows.Forms.RadioButton
        Me.optPipeLayer = New System.Windows.Forms.RadioButton
        Me.optMGRPLayer = New System.Windows.Forms.RadioButton
        Me.lblEnterLayerName = New System.Windows.Forms.Label
        Me.grpType.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(397, 69)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'btnOkay
        '
        Me.btnOkay.Enabled = False
        Me.btnOkay.Location = New System.Drawing.Point(319, 69)
        Me.btnOkay.Name = "btnOkay"
        Me.btnOkay.Size = New System.Drawing.Size(72, 24)
        Me.btnOkay.TabIndex = 4
        Me.btnOkay.Text = "OK"
        '
        'txtLayerName
        '
        Me.txtLayerName.Location = New System.Drawing.Point(16, 40)
        Me.txtLayerName.Name = "txtLayerName"
        Me.txtLayerName.Size = New System.Drawing.Size(453, 20)
        Me.txtLayerName.TabIndex = 0
        '
        'grpType
        '
        Me.grpType.Controls.Add(Me.optionCustom)
        Me.grpType.Controls.Add(Me.optPipeLayer)
        Me.grpType.Controls.Add(Me.optMGRPLayer)
        Me.grpType.Location = New System.Drawing.Point(19, 107)
        Me.grpType.Name = "grpType"
        Me.grpType.Size = New System.Drawing.Size(453, 72)
        Me.grpType.TabIndex = 3
        Me.grpType.TabStop = False
        Me.grpType.Text = " Enter Layer Type "
        Me.grpType.Visible = False
        '
        'optionCustom
        '
        Me.optionCustom.Checked = True
        Me.optionCustom.Location = New System.Drawing.Point(22, 32)
        Me.optionCustom.Name = "optionCustom"
        Me.optionCustom.Size = New System.Drawing.Size(64, 24)
        Me.optionCustom.TabIndex = 1
        Me.optionCustom.TabStop = True
        Me.optionCustom.Text = "Custom"
        '
        'optPipeLayer
        '
        Me.optPipeLayer.Image = CType(resources.GetObject("optPipeLayer.Image"), System.Drawing.Image)
        Me.optPipeLayer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optPipeLayer.Location = New System.Drawing.Point(121, 32)
        Me.optPipeLayer.Name = "optPipeLayer"
        Me.optPipeLayer.Size = New System.Drawing.Size(104, 24)
        Me.optPipeLayer.TabIndex = 2
        Me.optPipeLayer.Text = "         Pipe Layer"
        '
        'optMGRPLayer
        '
        Me.optMGRPLayer.Image = CType(resources.GetObject("optMGRPLayer.Image"), System.Drawing.Image)
        Me.optMGRPLayer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optMGRPLayer.Location = New System.Drawing.Point(253, 32)
        Me.optMGRPLayer.Name = "optMGRPLayer"
        Me.optMGRPLayer.Size = New System.Drawing.Size(184, 24)
        Me.optMGRPLayer.TabIndex = 3
        Me.optMGRPLayer.Text = "        Management Group Layer"
        '
        'lblEnterLayerName
        '
        Me.lblEnterLayerName.Location = New System.Drawing.Point(16, 16)
        Me.lblEnterLayerName.Name = "lblEnterLayerName"
        Me.lblEnterLayerName.Size = New System.Drawing.Size(128, 23)
        Me.lblEnterLayerName.TabIndex = 4
        Me.lblEnterLayerName.Text = "Enter New Layer Name:"
        '
        'frmAddNewLayer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(481, 103)
        Me.Controls.Add(Me.lblEnterLayerName)
        Me.Controls.Add(Me.grpType)
        Me.Controls.Add(Me.txtLayerName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOkay)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddNewLayer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add New Layer"
        Me.grpType.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
