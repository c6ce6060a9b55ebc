Partial Class frmSkipDays
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents colSkipDays As System.Windows.Forms.ColumnHeader
    Friend WithEvents panelBottom As System.Windows.Forms.Panel
    Friend WithEvents btnResetChanges As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents panelTop As System.Windows.Forms.Panel
    Friend WithEvents cboControllers As System.Windows.Forms.ComboBox
    Friend WithEvents lblControllers As System.Windows.Forms.Label
    Friend WithEvents panelMGRPs As System.Windows.Forms.Panel
    Friend WithEvents chkShowUnassignedPrograms As System.Windows.Forms.CheckBox
    Friend WithEvents lstBoxMGRPs As System.Windows.Forms.ListBox
    Friend WithEvents lblByMGRP As System.Windows.Forms.Label
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents panelFCPs As System.Windows.Forms.Panel
    Friend WithEvents lblByPrograms As System.Windows.Forms.Label
    Friend WithEvents gridPrograms As System.Windows.Forms.DataGrid
    Friend WithEvents udSkipDays As Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlFenlazoUpDown
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents btnApplyAll As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSkipDays))
        Me.colSkipDays = New System.Windows.Forms.ColumnHeader
        Me.panelBottom = New System.Windows.Forms.Panel
        Me.btnResetChanges = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.panelTop = New System.Windows.Forms.Panel
        Me.cboControllers = New System.Windows.Forms.ComboBox
        Me.lblControllers = New System.Windows.Forms.Label
        Me.panelMGRPs = New System.Windows.Forms.Panel
        Me.btnClearSelected = New System.Windows.Forms.Button
        Me.chkShowUnassignedPrograms = New System.Windows.Forms.CheckBox
        Me.lstBoxMGRPs = New System.Windows.Forms.ListBox
        Me.lblByMGRP = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.panelFCPs = New System.Windows.Forms.Panel
        Me.btnApplyAll = New System.Windows.Forms.Button
        Me.lblByPrograms = New System.Windows.Forms.Label
        Me.gridPrograms = New System.Windows.Forms.DataGrid
        Me.udSkipDays = New Fenlazo.Surveyor.SurveyorGraphics.Controls.ctlFenlazoUpDown
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.panelBottom.SuspendLayout()
        Me.panelTop.SuspendLayout()
        Me.panelMGRPs.SuspendLayout()
        Me.panelFCPs.SuspendLayout()
        CType(Me.gridPrograms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udSkipDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.panelBottom.TabIndex = 34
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
        Me.btnSave.Location = New System.Drawing.Point(345, 6)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 24)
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
        Me.panelTop.TabIndex = 55
        '
        'cboControllers
        '
        Me.cboControllers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboControllers.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboControllers.Location = New System.Drawing.Point(92, 8)
        Me.cboControllers.Name = "cboControllers"
        Me.cboControllers.Size = New System.Drawing.Size(404, 21)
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
        Me.panelMGRPs.Size = New System.Drawing.Size(160, 328)
        Me.panelMGRPs.TabIndex = 56
        '
        'btnClearSelected
        '
        Me.btnClearSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearSelected.Enabled = False
        Me.btnClearSelected.Location = New System.Drawing.Point(8, 274)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(108, 24)
        Me.btnClearSelected.TabIndex = 8
        Me.btnClearSelected.Text = "Clear Selected"
        '
        'chkShowUnassignedPrograms
        '
        Me.chkShowUnassignedPrograms.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowUnassignedPrograms.Location = New System.Drawing.Point(8, 302)
        Me.chkShowUnassignedPrograms.Name = "chkShowUnassignedPrograms"
        Me.chkShowUnassignedPrograms.Size = New System.Drawing.Size(148, 16)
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
        Me.lstBoxMGRPs.Size = New System.Drawing.Size(147, 225)
        Me.lstBoxMGRPs.TabIndex = 5
        '
        'lblByMGRP
        '
        Me.lblByMGRP.AutoSize = True
        Me.lblByMGRP.BackColor = System.Drawing.SystemColors.Control
        Me.lblByMGRP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblByMGRP.Location = New System.Drawing.Point(7, 9)
        Me.lblByMGRP.Name = "lblByMGRP"
        Me.lblByMGRP.Size = New System.Drawing.Size(121, 16)
        Me.lblByMGRP.TabIndex = 4
        Me.lblByMGRP.Text = "Management Groups: "
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Location = New System.Drawing.Point(160, 44)
        Me.Splitter2.MinExtra = 15
        Me.Splitter2.MinSize = 160
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 328)
        Me.Splitter2.TabIndex = 57
        Me.Splitter2.TabStop = False
        '
        'panelFCPs
        '
        Me.panelFCPs.Controls.Add(Me.btnApplyAll)
        Me.panelFCPs.Controls.Add(Me.lblByPrograms)
        Me.panelFCPs.Controls.Add(Me.gridPrograms)
        Me.panelFCPs.Controls.Add(Me.udSkipDays)
        Me.panelFCPs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelFCPs.DockPadding.All = 2
        Me.panelFCPs.Location = New System.Drawing.Point(165, 44)
        Me.panelFCPs.Name = "panelFCPs"
        Me.panelFCPs.Size = New System.Drawing.Size(341, 328)
        Me.panelFCPs.TabIndex = 58
        '
        'btnApplyAll
        '
        Me.btnApplyAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyAll.Location = New System.Drawing.Point(192, 6)
        Me.btnApplyAll.Name = "btnApplyAll"
        Me.btnApplyAll.TabIndex = 14
        Me.btnApplyAll.Text = "Apply All"
        '
        'lblByPrograms
        '
        Me.lblByPrograms.AutoSize = True
        Me.lblByPrograms.BackColor = System.Drawing.SystemColors.Control
        Me.lblByPrograms.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblByPrograms.Location = New System.Drawing.Point(8, 8)
        Me.lblByPrograms.Name = "lblByPrograms"
        Me.lblByPrograms.Size = New System.Drawing.Size(83, 16)
        Me.lblByPrograms.TabIndex = 11
        Me.lblByPrograms.Text = "Filtered FCPs: "
        '
        'gridPrograms
        '
        Me.gridPrograms.AllowSorting = False
        Me.gridPrograms.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridPrograms.CaptionVisible = False
        Me.gridPrograms.DataMember = ""
        Me.gridPrograms.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.gridPrograms.Location = New System.Drawing.Point(6, 36)
        Me.gridPrograms.Name = "gridPrograms"
        Me.gridPrograms.Size = New System.Drawing.Size(330, 282)
        Me.gridPrograms.TabIndex = 12
        '
        'udSkipDays
        '
        Me.udSkipDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.udSkipDays.Location = New System.Drawing.Point(269, 7)
        Me.udSkipDays.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.udSkipDays.Name = "udSkipDays"
        Me.udSkipDays.Size = New System.Drawing.Size(66, 20)
        Me.udSkipDays.TabIndex = 13
        Me.udSkipDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmSkipDays
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(506, 412)
        Me.Controls.Add(Me.panelFCPs)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.panelMGRPs)
        Me.Controls.Add(Me.panelTop)
        Me.Controls.Add(Me.panelBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSkipDays"
        Me.Text = "Program Skip Days"
        Me.panelBottom.ResumeLayout(False)
        Me.panelTop.ResumeLayout(False)
        Me.panelMGRPs.ResumeLayout(False)
        Me.panelFCPs.ResumeLayout(False)
        CType(Me.gridPrograms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udSkipDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
