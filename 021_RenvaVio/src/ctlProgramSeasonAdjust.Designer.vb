Partial Class ctlProgramSeasonAdjust
    Inherits System.Windows.Forms.UserControl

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

    Friend WithEvents lblNonET As Infragistics.Win.Misc.UltraLabel

    Friend WithEvents udProgramSeasonAdjust As System.Windows.Forms.NumericUpDown

    Friend WithEvents lblUseGlobal As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents btnUseGlobalValue As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblNonET = New Infragistics.Win.Misc.UltraLabel
        Me.udProgramSeasonAdjust = New System.Windows.Forms.NumericUpDown
        Me.lblUseGlobal = New Infragistics.Win.Misc.UltraLabel
        Me.btnUseGlobalValue = New System.Windows.Forms.Button
        CType(Me.udProgramSeasonAdjust, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNonET
        '
        Me.lblNonET.BackColor = System.Drawing.Color.White
        Me.lblNonET.Location = New System.Drawing.Point(0, 0)
        Me.lblNonET.Name = "lblNonET"
        Me.lblNonET.Size = New System.Drawing.Size(77, 20)
        Me.lblNonET.TabIndex = 3
        Me.lblNonET.Text = GenericCommManager.I18n.GetString("CTLP_NA_1598")
        Me.lblNonET.Visible = False
        '
        'udProgramSeasonAdjust
        '
        Me.udProgramSeasonAdjust.Location = New System.Drawing.Point(0, 0)
        Me.udProgramSeasonAdjust.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.udProgramSeasonAdjust.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udProgramSeasonAdjust.Name = "udProgramSeasonAdjust"
        Me.udProgramSeasonAdjust.Size = New System.Drawing.Size(56, 20)
        Me.udProgramSeasonAdjust.TabIndex = 4
        Me.udProgramSeasonAdjust.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udProgramSeasonAdjust.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'lblUseGlobal
        '
        Me.lblUseGlobal.BackColor = System.Drawing.Color.White
        Me.lblUseGlobal.Location = New System.Drawing.Point(64, 0)
        Me.lblUseGlobal.Name = "lblUseGlobal"
        Me.lblUseGlobal.Size = New System.Drawing.Size(32, 20)
        Me.lblUseGlobal.TabIndex = 5
        '
        'btnUseGlobalValue
        '
        Me.btnUseGlobalValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUseGlobalValue.Location = New System.Drawing.Point(108, 0)
        Me.btnUseGlobalValue.Name = "btnUseGlobalValue"
        Me.btnUseGlobalValue.Size = New System.Drawing.Size(20, 20)
        Me.btnUseGlobalValue.TabIndex = 6
        Me.btnUseGlobalValue.Text = GenericCommManager.I18n.GetString("CTLP_G_2085")
        '
        'ctlProgramSeasonAdjust
        '
        Me.Controls.Add(Me.btnUseGlobalValue)
        Me.Controls.Add(Me.lblUseGlobal)
        Me.Controls.Add(Me.udProgramSeasonAdjust)
        Me.Controls.Add(Me.lblNonET)
        Me.Name = "ctlProgramSeasonAdjust"
        Me.Size = New System.Drawing.Size(128, 20)
        CType(Me.udProgramSeasonAdjust, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
