<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmModemInit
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
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtModemInitValue = New System.Windows.Forms.TextBox()
        Me.lblModemInit = New System.Windows.Forms.Label()
        Me.lblDialSubcommand = New System.Windows.Forms.Label()
        Me.txtDialSubCommand = New System.Windows.Forms.TextBox()
        Me.lblModemTimeout = New System.Windows.Forms.Label()
        Me.nudModTimeout = New System.Windows.Forms.NumericUpDown()
        CType(Me.nudModTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(362, 98)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 5
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(288, 98)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtModemInitValue
        '
        Me.txtModemInitValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtModemInitValue.Location = New System.Drawing.Point(12, 25)
        Me.txtModemInitValue.Name = "txtModemInitValue"
        Me.txtModemInitValue.Size = New System.Drawing.Size(425, 22)
        Me.txtModemInitValue.TabIndex = 1
        '
        'lblModemInit
        '
        Me.lblModemInit.AutoSize = True
        Me.lblModemInit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModemInit.Location = New System.Drawing.Point(12, 9)
        Me.lblModemInit.Name = "lblModemInit"
        Me.lblModemInit.Size = New System.Drawing.Size(111, 13)
        Me.lblModemInit.TabIndex = 4
        Me.lblModemInit.Text = "Current Init String:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lblDialSubcommand
        '
        Me.lblDialSubcommand.AutoSize = True
        Me.lblDialSubcommand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDialSubcommand.Location = New System.Drawing.Point(12, 54)
        Me.lblDialSubcommand.Name = "lblDialSubcommand"
        Me.lblDialSubcommand.Size = New System.Drawing.Size(74, 13)
        Me.lblDialSubcommand.TabIndex = 4
        Me.lblDialSubcommand.Text = "Dial Option:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtDialSubCommand
        '
        Me.txtDialSubCommand.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDialSubCommand.Location = New System.Drawing.Point(12, 70)
        Me.txtDialSubCommand.Name = "txtDialSubCommand"
        Me.txtDialSubCommand.Size = New System.Drawing.Size(96, 22)
        Me.txtDialSubCommand.TabIndex = 2
        Me.txtDialSubCommand.Text = "DT"
        '
        'lblModemTimeout
        '
        Me.lblModemTimeout.AutoSize = True
        Me.lblModemTimeout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblModemTimeout.Location = New System.Drawing.Point(286, 53)
        Me.lblModemTimeout.Name = "lblModemTimeout"
        Me.lblModemTimeout.Size = New System.Drawing.Size(100, 13)
        Me.lblModemTimeout.TabIndex = 8
        Me.lblModemTimeout.Text = "Modem Timeout:"
        '
        'nudModTimeout
        '
        Me.nudModTimeout.Location = New System.Drawing.Point(288, 70)
        Me.nudModTimeout.Maximum = New Decimal(New Integer() {295, 0, 0, 0})
        Me.nudModTimeout.Minimum = New Decimal(New Integer() {70, 0, 0, 0})
        Me.nudModTimeout.Name = "nudModTimeout"
        Me.nudModTimeout.Size = New System.Drawing.Size(75, 20)
        Me.nudModTimeout.TabIndex = 3
        Me.nudModTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudModTimeout.Value = New Decimal(New Integer() {70, 0, 0, 0})
        '
        'frmModemInit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(449, 131)
        Me.Controls.Add(Me.nudModTimeout)
        Me.Controls.Add(Me.lblModemTimeout)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtDialSubCommand)
        Me.Controls.Add(Me.lblDialSubcommand)
        Me.Controls.Add(Me.txtModemInitValue)
        Me.Controls.Add(Me.lblModemInit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmModemInit"
        Me.Text = "Modem Init String"
        CType(Me.nudModTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtModemInitValue As System.Windows.Forms.TextBox
    Friend WithEvents lblModemInit As System.Windows.Forms.Label
    Friend WithEvents lblDialSubcommand As System.Windows.Forms.Label
    Friend WithEvents txtDialSubCommand As System.Windows.Forms.TextBox
    Friend WithEvents lblModemTimeout As System.Windows.Forms.Label
    Friend WithEvents nudModTimeout As System.Windows.Forms.NumericUpDown
End Class
