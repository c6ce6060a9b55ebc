Partial Class frmPercentScale

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPercentScale))
        Me.colSkipDays = New System.Windows.Forms.ColumnHeader
        Me.panelTop = New System.Windows.Forms.Panel
        Me.cboControllers = New System.Windows.Forms.ComboBox
        Me.lblControllers = New System.Windows.Forms.Label
        Me.udPercentScale = New Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlFenlazoUpDown
        Me.panelBottom = New System.Windows.Forms.Panel
        Me.btnResetChanges = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.panelMGRPs = New System.Windows.Forms.Panel
        Me.btnClearSelected = New System.Windows.Forms.Button
        Me.chkShowUnassignedPrograms = New System.Windows.Forms.CheckBox
        Me.lstBoxMGRPs = New System.Windows.Forms.ListBox
        Me.lblByMGRP = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.panelFCPs = New System.Windows.Forms.Panel
        Me.btnApply = New System.Windows.Forms.Button
        Me.gridPrograms = New Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlScrollLessDataGrid
        Me.lblByPrograms = New System.Windows.Forms.Label
        Me.panelTop.SuspendLayout()
        CType(Me.udPercentScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelBottom.SuspendLayout()
        Me.panelMGRPs.SuspendLayout()
        Me.panelFCPs.SuspendLayout()
        CType(Me.gridPrograms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panelTop
        '
        Me.panelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelTop.Controls.Add(Me.cboControllers)
        Me.panelTop.Controls.Add(Me.lblControllers)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.DockPadding.All = 2
        Me.panelTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(506, 44)
        Me.panelTop.TabIndex = 11
        '
        'cboControllers
        '
        Me.cboControllers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboControllers.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboControllers.Location = New System.Drawing.Point(92, 8)
        Me.cboControllers.Name = "cboControllers"
        Me.cboControllers.Size = New System.Drawing.Size(402, 21)
        Me.cboControllers.TabIndex = 10
        '
        'lblControllers
        '
        Me.lblControllers.AutoSize = True
        Me.lblControllers.BackColor = System.Drawing.SystemColors.Control
        Me.lblControllers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControllers.Location = New System.Drawing.Point(10, 9)
        Me.lblControllers.Name = "lblControllers"
        Me.lblControllers.Size = New System.Drawing.Size(59, 16)
        Me.lblControllers.TabIndex = 11
        Me.lblControllers.Text = "Controller:"
        '
        'udPercentScale
        '
        Me.udPercentScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.udPercentScale.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.udPercentScale.Location = New System.Drawing.Point(254, 7)
        Me.udPercentScale.Maximum = New Decimal(New Integer() {250, 0, 0, 0})
        Me.udPercentScale.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udPercentScale.Name = "udPercentScale"
        Me.udPercentScale.Size = New System.Drawing.Size(60, 20)
        Me.udPercentScale.TabIndex = 13
        Me.udPercentScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udPercentScale.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'panelBottom
        '
        Me.panelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelBottom.Controls.Add(Me.btnResetChanges)
        Me.panelBottom.Controls.Add(Me.btnSave)
        Me.panelBottom.Controls.Add(Me.btnCancel)
        Me.panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelBottom.DockPadding.All = 2
        Me.panelBottom.Location = New System.Drawing.Point(0, 372)
        Me.panelBottom.Name = "panelBottom"
        Me.panelBottom.Size = New System.Drawing.Size(506, 40)
        Me.panelBottom.TabIndex = 27
        '
        'btnResetChanges
        '
        Me.btnResetChanges.Location = New System.Drawing.Point(8, 6)
        Me.btnResetChanges.Name = "btnResetChanges"
        Me.btnResetChanges.Size = New System.Drawing.Size(104, 24)
        Me.btnResetChanges.TabIndex = 7
        Me.btnResetChanges.Text = "Reset Changes"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(344, 6)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(76, 24)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(421, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'panelMGRPs
        '
        Me.panelMGRPs.Controls.Add(Me.btnClearSelected)
        Me.panelMGRPs.Controls.Add(Me.chkShowUnassignedPrograms)
        Me.panelMGRPs.Controls.Add(Me.lstBoxMGRPs)
        Me.panelMGRPs.Controls.Add(Me.lblByMGRP)
        Me.panelMGRPs.Dock = System.Windows.Forms.DockStyle.Left
        Me.panelMGRPs.DockPadding.All = 2
        Me.panelMGRPs.Location = New System.Drawing.Point(0, 44)
        Me.panelMGRPs.Name = "panelMGRPs"
        Me.panelMGRPs.Size = New System.Drawing.Size(176, 328)
        Me.panelMGRPs.TabIndex = 28
        '
        'btnClearSelected
        '
        Me.btnClearSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearSelected.Enabled = False
        Me.btnClearSelected.Location = New System.Drawing.Point(8, 270)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(108, 24)
        Me.btnClearSelected.TabIndex = 7
        Me.btnClearSelected.Text = "Clear Selected"
        '
        'chkShowUnassignedPrograms
        '
        Me.chkShowUnassignedPrograms.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowUnassignedPrograms.Location = New System.Drawing.Point(8, 300)
        Me.chkShowUnassignedPrograms.Name = "chkShowUnassignedPrograms"
        Me.chkShowUnassignedPrograms.Size = New System.Drawing.Size(164, 20)
        Me.chkShowUnassignedPrograms.TabIndex = 6
        Me.chkShowUnassignedPrograms.Text = "Show Unassigned FCPs"
        '
        'lstBoxMGRPs
        '
        Me.lstBoxMGRPs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstBoxMGRPs.Location = New System.Drawing.Point(7, 39)
        Me.lstBoxMGRPs.Name = "lstBoxMGRPs"
        Me.lstBoxMGRPs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstBoxMGRPs.Size = New System.Drawing.Size(163, 225)
        Me.lstBoxMGRPs.TabIndex = 5
        '
        'lblByMGRP
        '
        Me.lblByMGRP.BackColor = System.Drawing.SystemColors.Control
        Me.lblByMGRP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblByMGRP.Location = New System.Drawing.Point(7, 9)
        Me.lblByMGRP.Name = "lblByMGRP"
        Me.lblByMGRP.Size = New System.Drawing.Size(162, 21)
        Me.lblByMGRP.TabIndex = 4
        Me.lblByMGRP.Text = "Management Groups:"
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Location = New System.Drawing.Point(176, 44)
        Me.Splitter2.MinExtra = 15
        Me.Splitter2.MinSize = 160
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 328)
        Me.Splitter2.TabIndex = 30
        Me.Splitter2.TabStop = False
        '
        'panelFCPs
        '
        Me.panelFCPs.Controls.Add(Me.btnApply)
        Me.panelFCPs.Controls.Add(Me.gridPrograms)
        Me.panelFCPs.Controls.Add(Me.lblByPrograms)
        Me.panelFCPs.Controls.Add(Me.udPercentScale)
        Me.panelFCPs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelFCPs.DockPadding.All = 2
        Me.panelFCPs.Location = New System.Drawing.Point(181, 44)
        Me.panelFCPs.Name = "panelFCPs"
        Me.panelFCPs.Size = New System.Drawing.Size(325, 328)
        Me.panelFCPs.TabIndex = 31
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(177, 6)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabIndex = 16
        Me.btnApply.Text = "Apply All"
        '
        'gridPrograms
        '
        Me.gridPrograms.CaptionVisible = False
        Me.gridPrograms.DataMember = ""
        Me.gridPrograms.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridPrograms.Location = New System.Drawing.Point(6, 36)
        Me.gridPrograms.Name = "gridPrograms"
        Me.gridPrograms.Size = New System.Drawing.Size(312, 282)
        Me.gridPrograms.TabIndex = 15
        '
        'lblByPrograms
        '
        Me.lblByPrograms.AutoSize = True
        Me.lblByPrograms.BackColor = System.Drawing.SystemColors.Control
        Me.lblByPrograms.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblByPrograms.Location = New System.Drawing.Point(5, 8)
        Me.lblByPrograms.Name = "lblByPrograms"
        Me.lblByPrograms.Size = New System.Drawing.Size(83, 16)
        Me.lblByPrograms.TabIndex = 11
        Me.lblByPrograms.Text = "Filtered FCPs: "
        '
        'frmPercentScale
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(506, 412)
        Me.Controls.Add(Me.panelFCPs)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.panelMGRPs)
        Me.Controls.Add(Me.panelBottom)
        Me.Controls.Add(Me.panelTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPercentScale"
        Me.Text = "Program % Scale"
        Me.panelTop.ResumeLayout(False)
        CType(Me.udPercentScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelBottom.ResumeLayout(False)
        Me.panelMGRPs.ResumeLayout(False)
        Me.panelFCPs.ResumeLayout(False)
        CType(Me.gridPrograms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkUseProgramScales As System.Windows.Forms.CheckBox
    Friend WithEvents colSkipDays As System.Windows.Forms.ColumnHeader
    Friend WithEvents panelTop As System.Windows.Forms.Panel
    Friend WithEvents cboControllers As System.Windows.Forms.ComboBox
    Friend WithEvents lblControllers As System.Windows.Forms.Label
    Friend WithEvents panelBottom As System.Windows.Forms.Panel
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents panelMGRPs As System.Windows.Forms.Panel
    Friend WithEvents lstBoxMGRPs As System.Windows.Forms.ListBox
    Friend WithEvents lblByMGRP As System.Windows.Forms.Label
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents panelFCPs As System.Windows.Forms.Panel
    Friend WithEvents lblByPrograms As System.Windows.Forms.Label
    Friend WithEvents chkShowUnassignedPrograms As System.Windows.Forms.CheckBox
    Friend WithEvents btnResetChanges As System.Windows.Forms.Button
    Friend WithEvents udPercentScale As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlFenlazoUpDown
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents gridPrograms As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlScrollLessDataGrid
    Friend WithEvents btnApply As System.Windows.Forms.Button

End Class
