<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomSyncMGR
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomSyncMGR))
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.CtlCustomSynchMGR1 = New GenericCommManager.ctlCustomSynchMGR
        Me.lblSyncIntervalFactor = New System.Windows.Forms.Label
        Me.udSyncIntervalFactor = New System.Windows.Forms.NumericUpDown
        Me.pnlBottom.SuspendLayout()
        CType(Me.udSyncIntervalFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.udSyncIntervalFactor)
        Me.pnlBottom.Controls.Add(Me.lblSyncIntervalFactor)
        Me.pnlBottom.Controls.Add(Me.btnExit)
        Me.pnlBottom.Controls.Add(Me.btnEdit)
        Me.pnlBottom.Controls.Add(Me.btnAdd)
        Me.pnlBottom.Controls.Add(Me.btnRemove)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 359)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(752, 48)
        Me.pnlBottom.TabIndex = 2
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(662, 11)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(83, 27)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = I18n.GetString("FRMD_EXIT_160")
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Location = New System.Drawing.Point(484, 11)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(83, 27)
        Me.btnEdit.TabIndex = 0
        Me.btnEdit.Text = I18n.GetString("FRMC_EDIT_327")
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(395, 11)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(83, 27)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = I18n.GetString("TEST_ADD_229")
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(573, 11)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(83, 27)
        Me.btnRemove.TabIndex = 0
        Me.btnRemove.Text = I18n.GetString("FRMC_REMOVE_328")
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'CtlCustomSynchMGR1
        '
        Me.CtlCustomSynchMGR1.ActiveRowIndex = 0
        Me.CtlCustomSynchMGR1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlCustomSynchMGR1.Location = New System.Drawing.Point(0, 0)
        Me.CtlCustomSynchMGR1.Name = "CtlCustomSynchMGR1"
        Me.CtlCustomSynchMGR1.Size = New System.Drawing.Size(752, 359)
        Me.CtlCustomSynchMGR1.SyncMGR = Nothing
        Me.CtlCustomSynchMGR1.TabIndex = 3
        '
        'lblSyncIntervalFactor
        '
        Me.lblSyncIntervalFactor.AutoSize = True
        Me.lblSyncIntervalFactor.Location = New System.Drawing.Point(16, 18)
        Me.lblSyncIntervalFactor.Name = "lblSyncIntervalFactor"
        Me.lblSyncIntervalFactor.Size = New System.Drawing.Size(102, 13)
        Me.lblSyncIntervalFactor.TabIndex = 3
        Me.lblSyncIntervalFactor.Text = I18n.GetString("FRMC_SYNCINT_329")
        Me.lblSyncIntervalFactor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'udSyncIntervalFactor
        '
        Me.udSyncIntervalFactor.Location = New System.Drawing.Point(146, 14)
        Me.udSyncIntervalFactor.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.udSyncIntervalFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udSyncIntervalFactor.Name = "udSyncIntervalFactor"
        Me.udSyncIntervalFactor.Size = New System.Drawing.Size(102, 20)
        Me.udSyncIntervalFactor.TabIndex = 4
        Me.udSyncIntervalFactor.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udSyncIntervalFactor.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'frmCustomSyncMGR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(752, 407)
        Me.Controls.Add(Me.CtlCustomSynchMGR1)
        Me.Controls.Add(Me.pnlBottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCustomSyncMGR"
        Me.Text = I18n.GetString("FRMC_DATABAS_330")
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        CType(Me.udSyncIntervalFactor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents CtlCustomSynchMGR1 As GenericCommManager.ctlCustomSynchMGR
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents udSyncIntervalFactor As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSyncIntervalFactor As System.Windows.Forms.Label
End Class
