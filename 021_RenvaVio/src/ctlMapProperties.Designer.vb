<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlMapProperties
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlMapProperties))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSetAsRootMap = New System.Windows.Forms.Button
        Me.btnNewMap = New System.Windows.Forms.Button
        Me.btnDeleteMap = New System.Windows.Forms.Button
        Me.btnAssignments = New System.Windows.Forms.Button
        Me.btnEditMapSet = New System.Windows.Forms.Button
        Me.btnLoadMap = New System.Windows.Forms.Button
        Me.pnlAllControlsContainer = New System.Windows.Forms.Panel
        Me.pnlButtonsMain = New System.Windows.Forms.Panel
        Me.pnlSetAsRoot = New System.Windows.Forms.Panel
        Me.lblSetAsRoot = New System.Windows.Forms.Label
        Me.pnlButtonsLeft = New System.Windows.Forms.Panel
        Me.pnlMapDesContainer = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.lblMapName = New System.Windows.Forms.Label
        Me.UltraComboEditorMapDesignation = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.lblMapDesignation = New System.Windows.Forms.Label
        Me.Splitter7 = New System.Windows.Forms.Splitter
        Me.Splitter6 = New System.Windows.Forms.Splitter
        Me.pnlAllControlsContainer.SuspendLayout()
        Me.pnlButtonsMain.SuspendLayout()
        Me.pnlSetAsRoot.SuspendLayout()
        Me.pnlButtonsLeft.SuspendLayout()
        Me.pnlMapDesContainer.SuspendLayout()
        CType(Me.UltraComboEditorMapDesignation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSetAsRootMap
        '
        Me.btnSetAsRootMap.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnSetAsRootMap.Image = CType(resources.GetObject("btnSetAsRootMap.Image"), System.Drawing.Image)
        Me.btnSetAsRootMap.Location = New System.Drawing.Point(155, 6)
        Me.btnSetAsRootMap.Name = "btnSetAsRootMap"
        Me.btnSetAsRootMap.Size = New System.Drawing.Size(37, 25)
        Me.btnSetAsRootMap.TabIndex = 67
        Me.btnSetAsRootMap.UseVisualStyleBackColor = True
        '
        'btnNewMap
        '
        Me.btnNewMap.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnNewMap.Image = CType(resources.GetObject("btnNewMap.Image"), System.Drawing.Image)
        Me.btnNewMap.Location = New System.Drawing.Point(3, 6)
        Me.btnNewMap.Name = "btnNewMap"
        Me.btnNewMap.Size = New System.Drawing.Size(23, 23)
        Me.btnNewMap.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.btnNewMap, "New Map")
        Me.btnNewMap.UseVisualStyleBackColor = True
        '
        'btnDeleteMap
        '
        Me.btnDeleteMap.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnDeleteMap.Image = CType(resources.GetObject("btnDeleteMap.Image"), System.Drawing.Image)
        Me.btnDeleteMap.Location = New System.Drawing.Point(95, 6)
        Me.btnDeleteMap.Name = "btnDeleteMap"
        Me.btnDeleteMap.Size = New System.Drawing.Size(23, 23)
        Me.btnDeleteMap.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.btnDeleteMap, "Delete")
        Me.btnDeleteMap.UseVisualStyleBackColor = True
        '
        'btnAssignments
        '
        Me.btnAssignments.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnAssignments.Image = CType(resources.GetObject("btnAssignments.Image"), System.Drawing.Image)
        Me.btnAssignments.Location = New System.Drawing.Point(72, 6)
        Me.btnAssignments.Name = "btnAssignments"
        Me.btnAssignments.Size = New System.Drawing.Size(23, 23)
        Me.btnAssignments.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.btnAssignments, "Site Assignments")
        Me.btnAssignments.UseVisualStyleBackColor = True
        '
        'btnEditMapSet
        '
        Me.btnEditMapSet.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnEditMapSet.Image = CType(resources.GetObject("btnEditMapSet.Image"), System.Drawing.Image)
        Me.btnEditMapSet.Location = New System.Drawing.Point(49, 6)
        Me.btnEditMapSet.Name = "btnEditMapSet"
        Me.btnEditMapSet.Size = New System.Drawing.Size(23, 23)
        Me.btnEditMapSet.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.btnEditMapSet, "Edit Map Set")
        Me.btnEditMapSet.UseVisualStyleBackColor = True
        '
        'btnLoadMap
        '
        Me.btnLoadMap.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnLoadMap.Image = CType(resources.GetObject("btnLoadMap.Image"), System.Drawing.Image)
        Me.btnLoadMap.Location = New System.Drawing.Point(26, 6)
        Me.btnLoadMap.Name = "btnLoadMap"
        Me.btnLoadMap.Size = New System.Drawing.Size(23, 23)
        Me.btnLoadMap.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.btnLoadMap, "Load Map")
        Me.btnLoadMap.UseVisualStyleBackColor = True
        '
        'pnlAllControlsContainer
        '
        Me.pnlAllControlsContainer.Controls.Add(Me.pnlButtonsMain)
        Me.pnlAllControlsContainer.Controls.Add(Me.pnlMapDesContainer)
        Me.pnlAllControlsContainer.Controls.Add(Me.Splitter7)
        Me.pnlAllControlsContainer.Controls.Add(Me.Splitter6)
        Me.pnlAllControlsContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAllControlsContainer.Location = New System.Drawing.Point(0, 0)
        Me.pnlAllControlsContainer.Name = "pnlAllControlsContainer"
        Me.pnlAllControlsContainer.Size = New System.Drawing.Size(789, 45)
        Me.pnlAllControlsContainer.TabIndex = 71
        '
        'pnlButtonsMain
        '
        Me.pnlButtonsMain.Controls.Add(Me.pnlSetAsRoot)
        Me.pnlButtonsMain.Controls.Add(Me.pnlButtonsLeft)
        Me.pnlButtonsMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlButtonsMain.Location = New System.Drawing.Point(460, 5)
        Me.pnlButtonsMain.Name = "pnlButtonsMain"
        Me.pnlButtonsMain.Size = New System.Drawing.Size(329, 35)
        Me.pnlButtonsMain.TabIndex = 73
        '
        'pnlSetAsRoot
        '
        Me.pnlSetAsRoot.Controls.Add(Me.btnSetAsRootMap)
        Me.pnlSetAsRoot.Controls.Add(Me.lblSetAsRoot)
        Me.pnlSetAsRoot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSetAsRoot.Location = New System.Drawing.Point(120, 0)
        Me.pnlSetAsRoot.Name = "pnlSetAsRoot"
        Me.pnlSetAsRoot.Size = New System.Drawing.Size(209, 35)
        Me.pnlSetAsRoot.TabIndex = 72
        '
        'lblSetAsRoot
        '
        Me.lblSetAsRoot.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSetAsRoot.BackColor = System.Drawing.Color.Gainsboro
        Me.lblSetAsRoot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSetAsRoot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetAsRoot.Location = New System.Drawing.Point(5, 7)
        Me.lblSetAsRoot.Name = "lblSetAsRoot"
        Me.lblSetAsRoot.Size = New System.Drawing.Size(144, 22)
        Me.lblSetAsRoot.TabIndex = 67
        Me.lblSetAsRoot.Text = "Set As Root:"
        Me.lblSetAsRoot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlButtonsLeft
        '
        Me.pnlButtonsLeft.Controls.Add(Me.btnNewMap)
        Me.pnlButtonsLeft.Controls.Add(Me.btnDeleteMap)
        Me.pnlButtonsLeft.Controls.Add(Me.btnAssignments)
        Me.pnlButtonsLeft.Controls.Add(Me.btnEditMapSet)
        Me.pnlButtonsLeft.Controls.Add(Me.btnLoadMap)
        Me.pnlButtonsLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlButtonsLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlButtonsLeft.Name = "pnlButtonsLeft"
        Me.pnlButtonsLeft.Size = New System.Drawing.Size(120, 35)
        Me.pnlButtonsLeft.TabIndex = 70
        '
        'pnlMapDesContainer
        '
        Me.pnlMapDesContainer.Controls.Add(Me.Splitter1)
        Me.pnlMapDesContainer.Controls.Add(Me.lblMapName)
        Me.pnlMapDesContainer.Controls.Add(Me.UltraComboEditorMapDesignation)
        Me.pnlMapDesContainer.Controls.Add(Me.TextBox1)
        Me.pnlMapDesContainer.Controls.Add(Me.lblMapDesignation)
        Me.pnlMapDesContainer.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlMapDesContainer.Location = New System.Drawing.Point(0, 5)
        Me.pnlMapDesContainer.Name = "pnlMapDesContainer"
        Me.pnlMapDesContainer.Size = New System.Drawing.Size(460, 35)
        Me.pnlMapDesContainer.TabIndex = 72
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(455, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 35)
        Me.Splitter1.TabIndex = 69
        Me.Splitter1.TabStop = False
        '
        'lblMapName
        '
        Me.lblMapName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMapName.BackColor = System.Drawing.Color.Gainsboro
        Me.lblMapName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMapName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMapName.Location = New System.Drawing.Point(5, 5)
        Me.lblMapName.Name = "lblMapName"
        Me.lblMapName.Size = New System.Drawing.Size(86, 22)
        Me.lblMapName.TabIndex = 53
        Me.lblMapName.Text = "Map Name:"
        Me.lblMapName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UltraComboEditorMapDesignation
        '
        Me.UltraComboEditorMapDesignation.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UltraComboEditorMapDesignation.Location = New System.Drawing.Point(315, 6)
        Me.UltraComboEditorMapDesignation.Name = "UltraComboEditorMapDesignation"
        Me.UltraComboEditorMapDesignation.Size = New System.Drawing.Size(136, 21)
        Me.UltraComboEditorMapDesignation.TabIndex = 62
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TextBox1.Location = New System.Drawing.Point(92, 6)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(137, 20)
        Me.TextBox1.TabIndex = 54
        '
        'lblMapDesignation
        '
        Me.lblMapDesignation.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMapDesignation.BackColor = System.Drawing.Color.Gainsboro
        Me.lblMapDesignation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMapDesignation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMapDesignation.Location = New System.Drawing.Point(233, 5)
        Me.lblMapDesignation.Name = "lblMapDesignation"
        Me.lblMapDesignation.Size = New System.Drawing.Size(80, 22)
        Me.lblMapDesignation.TabIndex = 60
        Me.lblMapDesignation.Text = "Designation:"
        Me.lblMapDesignation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter7
        '
        Me.Splitter7.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter7.Enabled = False
        Me.Splitter7.Location = New System.Drawing.Point(0, 40)
        Me.Splitter7.Name = "Splitter7"
        Me.Splitter7.Size = New System.Drawing.Size(789, 5)
        Me.Splitter7.TabIndex = 71
        Me.Splitter7.TabStop = False
        '
        'Splitter6
        '
        Me.Splitter6.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter6.Enabled = False
        Me.Splitter6.Location = New System.Drawing.Point(0, 0)
        Me.Splitter6.Name = "Splitter6"
        Me.Splitter6.Size = New System.Drawing.Size(789, 5)
        Me.Splitter6.TabIndex = 70
        Me.Splitter6.TabStop = False
        '
        'ctlMapProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlAllControlsContainer)
        Me.Name = "ctlMapProperties"
        Me.Size = New System.Drawing.Size(789, 45)
        Me.pnlAllControlsContainer.ResumeLayout(False)
        Me.pnlButtonsMain.ResumeLayout(False)
        Me.pnlSetAsRoot.ResumeLayout(False)
        Me.pnlButtonsLeft.ResumeLayout(False)
        Me.pnlMapDesContainer.ResumeLayout(False)
        Me.pnlMapDesContainer.PerformLayout()
        CType(Me.UltraComboEditorMapDesignation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlAllControlsContainer As System.Windows.Forms.Panel
    Friend WithEvents Splitter6 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter7 As System.Windows.Forms.Splitter
    Friend WithEvents pnlButtonsMain As System.Windows.Forms.Panel
    Friend WithEvents pnlSetAsRoot As System.Windows.Forms.Panel
    Friend WithEvents btnSetAsRootMap As System.Windows.Forms.Button
    Friend WithEvents lblSetAsRoot As System.Windows.Forms.Label
    Friend WithEvents pnlButtonsLeft As System.Windows.Forms.Panel
    Friend WithEvents btnNewMap As System.Windows.Forms.Button
    Friend WithEvents btnDeleteMap As System.Windows.Forms.Button
    Friend WithEvents btnAssignments As System.Windows.Forms.Button
    Friend WithEvents btnEditMapSet As System.Windows.Forms.Button
    Friend WithEvents btnLoadMap As System.Windows.Forms.Button
    Friend WithEvents pnlMapDesContainer As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents lblMapName As System.Windows.Forms.Label
    Friend WithEvents UltraComboEditorMapDesignation As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lblMapDesignation As System.Windows.Forms.Label
End Class
