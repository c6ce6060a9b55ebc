Option Compare Text
Imports GenericCommManager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRainfallET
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
        Me.nudRainAmount = New System.Windows.Forms.NumericUpDown()
        Me.nudETAmount = New System.Windows.Forms.NumericUpDown()
        Me.lblRainAmount = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnAdjust = New System.Windows.Forms.Button()
        CType(Me.nudRainAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudETAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nudRainAmount
        '
        Me.nudRainAmount.DecimalPlaces = 2
        Me.nudRainAmount.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudRainAmount.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudRainAmount.Location = New System.Drawing.Point(132, 64)
        Me.nudRainAmount.Maximum = New Decimal(New Integer() {1000, 0, 0, 131072})
        Me.nudRainAmount.Name = "nudRainAmount"
        Me.nudRainAmount.Size = New System.Drawing.Size(97, 22)
        Me.nudRainAmount.TabIndex = 37
        '
        'nudETAmount
        '
        Me.nudETAmount.DecimalPlaces = 2
        Me.nudETAmount.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudETAmount.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudETAmount.Location = New System.Drawing.Point(132, 22)
        Me.nudETAmount.Maximum = New Decimal(New Integer() {100, 0, 0, 131072})
        Me.nudETAmount.Name = "nudETAmount"
        Me.nudETAmount.Size = New System.Drawing.Size(97, 22)
        Me.nudETAmount.TabIndex = 35
        Me.nudETAmount.Value = New Decimal(New Integer() {20, 0, 0, 131072})
        '
        'lblRainAmount
        '
        Me.lblRainAmount.AutoSize = True
        Me.lblRainAmount.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRainAmount.Location = New System.Drawing.Point(27, 66)
        Me.lblRainAmount.Name = "lblRainAmount"
        Me.lblRainAmount.Size = New System.Drawing.Size(99, 16)
        Me.lblRainAmount.TabIndex = 36
        Me.lblRainAmount.Text = I18n.GetString("TEST_RAINAMO_216")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(27, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 16)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = I18n.GetString("TEST_ETAMOUN_215")
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(132, 116)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(97, 26)
        Me.btnCancel.TabIndex = 39
        Me.btnCancel.Text = I18n.GetString("FRMA_CANCEL_149")
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnAdjust
        '
        Me.btnAdjust.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdjust.Location = New System.Drawing.Point(30, 116)
        Me.btnAdjust.Name = "btnAdjust"
        Me.btnAdjust.Size = New System.Drawing.Size(84, 26)
        Me.btnAdjust.TabIndex = 40
        Me.btnAdjust.Text = I18n.GetString("TEST_ADJUST_231")
        Me.btnAdjust.UseVisualStyleBackColor = True
        '
        'frmRainfallET
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(258, 155)
        Me.Controls.Add(Me.btnAdjust)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.nudRainAmount)
        Me.Controls.Add(Me.nudETAmount)
        Me.Controls.Add(Me.lblRainAmount)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmRainfallET"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = I18n.GetString("FRMR_FRMRAIN_2087")
        CType(Me.nudRainAmount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudETAmount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nudRainAmount As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudETAmount As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRainAmount As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnAdjust As System.Windows.Forms.Button
End Class
