<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlMapPropertiesVert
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbarMap")
        Dim EditMode As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("EditMode", "")
        Dim NewMapTool As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NewMap")
        Dim LoadMapTool As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadMap")
        Dim Assignments As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Assignments")
        Dim EditMapSet As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("EditMapSet")
        Dim DeleteMapTool As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteMap")
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NewMap")
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlMapPropertiesVert))
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadMap")
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteMap")
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("EditMapSet")
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim StateButtonTool1 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("EditMode", "")
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Assignments")
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblMapName = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.grpBoxCoordinates = New System.Windows.Forms.GroupBox
        Me.chkSelectedOnly = New System.Windows.Forms.CheckBox
        Me.pnlCoords = New System.Windows.Forms.Panel
        Me.lblCoordinates = New System.Windows.Forms.Label
        Me.btnFlipCoords = New System.Windows.Forms.Button
        Me.UltraComboEditorMapDesignation = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.lblMapDesignation = New System.Windows.Forms.Label
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.pnlResetMap = New System.Windows.Forms.Panel
        Me.btnResetMap = New System.Windows.Forms.Button
        Me.lblResetMap = New System.Windows.Forms.Label
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.grpBoxCoordinates.SuspendLayout()
        Me.pnlCoords.SuspendLayout()
        CType(Me.UltraComboEditorMapDesignation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlResetMap.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMapName
        '
        Me.lblMapName.BackColor = System.Drawing.Color.Transparent
        Me.lblMapName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMapName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMapName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMapName.Location = New System.Drawing.Point(3, 0)
        Me.lblMapName.Name = "lblMapName"
        Me.lblMapName.Size = New System.Drawing.Size(307, 24)
        Me.lblMapName.TabIndex = 53
        Me.lblMapName.Text = "Map Name:"
        Me.lblMapName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBox1.Location = New System.Drawing.Point(3, 24)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(307, 20)
        Me.TextBox1.TabIndex = 54
        '
        'UltraGroupBox1
        '
        Appearance1.BackColor = System.Drawing.Color.Gainsboro
        Appearance1.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox1.Appearance = Appearance1
        Me.UltraGroupBox1.Controls.Add(Me.pnlResetMap)
        Me.UltraGroupBox1.Controls.Add(Me.grpBoxCoordinates)
        Me.UltraGroupBox1.Controls.Add(Me.UltraComboEditorMapDesignation)
        Me.UltraGroupBox1.Controls.Add(Me.lblMapDesignation)
        Me.UltraGroupBox1.Controls.Add(Me.TextBox1)
        Me.UltraGroupBox1.Controls.Add(Me.lblMapName)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 27)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(313, 231)
        Me.UltraGroupBox1.TabIndex = 71
        '
        'grpBoxCoordinates
        '
        Me.grpBoxCoordinates.BackColor = System.Drawing.Color.Transparent
        Me.grpBoxCoordinates.Controls.Add(Me.chkSelectedOnly)
        Me.grpBoxCoordinates.Controls.Add(Me.pnlCoords)
        Me.grpBoxCoordinates.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpBoxCoordinates.Location = New System.Drawing.Point(3, 89)
        Me.grpBoxCoordinates.Name = "grpBoxCoordinates"
        Me.grpBoxCoordinates.Padding = New System.Windows.Forms.Padding(4)
        Me.grpBoxCoordinates.Size = New System.Drawing.Size(307, 71)
        Me.grpBoxCoordinates.TabIndex = 68
        Me.grpBoxCoordinates.TabStop = False
        Me.grpBoxCoordinates.Visible = False
        '
        'chkSelectedOnly
        '
        Me.chkSelectedOnly.AutoSize = True
        Me.chkSelectedOnly.Dock = System.Windows.Forms.DockStyle.Right
        Me.chkSelectedOnly.Location = New System.Drawing.Point(211, 42)
        Me.chkSelectedOnly.Name = "chkSelectedOnly"
        Me.chkSelectedOnly.Size = New System.Drawing.Size(92, 25)
        Me.chkSelectedOnly.TabIndex = 72
        Me.chkSelectedOnly.Text = "Selected Only"
        Me.chkSelectedOnly.UseVisualStyleBackColor = True
        '
        'pnlCoords
        '
        Me.pnlCoords.Controls.Add(Me.lblCoordinates)
        Me.pnlCoords.Controls.Add(Me.btnFlipCoords)
        Me.pnlCoords.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCoords.Location = New System.Drawing.Point(4, 17)
        Me.pnlCoords.Name = "pnlCoords"
        Me.pnlCoords.Size = New System.Drawing.Size(299, 25)
        Me.pnlCoords.TabIndex = 71
        '
        'lblCoordinates
        '
        Me.lblCoordinates.BackColor = System.Drawing.Color.Transparent
        Me.lblCoordinates.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCoordinates.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCoordinates.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCoordinates.Location = New System.Drawing.Point(0, 0)
        Me.lblCoordinates.Name = "lblCoordinates"
        Me.lblCoordinates.Size = New System.Drawing.Size(248, 24)
        Me.lblCoordinates.TabIndex = 71
        Me.lblCoordinates.Text = "Coordinates:"
        Me.lblCoordinates.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFlipCoords
        '
        Me.btnFlipCoords.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFlipCoords.Location = New System.Drawing.Point(248, 0)
        Me.btnFlipCoords.Name = "btnFlipCoords"
        Me.btnFlipCoords.Size = New System.Drawing.Size(51, 25)
        Me.btnFlipCoords.TabIndex = 66
        Me.btnFlipCoords.Text = "Flip"
        Me.btnFlipCoords.UseVisualStyleBackColor = True
        '
        'UltraComboEditorMapDesignation
        '
        Me.UltraComboEditorMapDesignation.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraComboEditorMapDesignation.Location = New System.Drawing.Point(3, 68)
        Me.UltraComboEditorMapDesignation.Name = "UltraComboEditorMapDesignation"
        Me.UltraComboEditorMapDesignation.Size = New System.Drawing.Size(307, 21)
        Me.UltraComboEditorMapDesignation.TabIndex = 65
        Me.UltraComboEditorMapDesignation.Visible = False
        '
        'lblMapDesignation
        '
        Me.lblMapDesignation.BackColor = System.Drawing.Color.Transparent
        Me.lblMapDesignation.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMapDesignation.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMapDesignation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMapDesignation.Location = New System.Drawing.Point(3, 44)
        Me.lblMapDesignation.Name = "lblMapDesignation"
        Me.lblMapDesignation.Size = New System.Drawing.Size(307, 24)
        Me.lblMapDesignation.TabIndex = 64
        Me.lblMapDesignation.Text = "Designation:"
        Me.lblMapDesignation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMapDesignation.Visible = False
        '
        '_ctlMapPropertiesVert_Toolbars_Dock_Area_Left
        '
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.WhiteSmoke
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 27)
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left.Name = "_ctlMapPropertiesVert_Toolbars_Dock_Area_Left"
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 231)
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Appearance10.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance10.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraToolbarsManager1.DockAreaAppearance = Appearance10
        Me.UltraToolbarsManager1.DockWithinContainer = Me
        Me.UltraToolbarsManager1.RuntimeCustomizationOptions = Infragistics.Win.UltraWinToolbars.RuntimeCustomizationOptions.None
        Me.UltraToolbarsManager1.ShowQuickCustomizeButton = False
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {EditMode, NewMapTool, LoadMapTool, Assignments, EditMapSet, DeleteMapTool})
        UltraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Text = "UltraToolbarMap"
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        Appearance6.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance6.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraToolbarsManager1.ToolbarSettings.Appearance = Appearance6
        Appearance7.Image = CType(resources.GetObject("Appearance14.Image"), Object)
        ButtonTool1.SharedProps.AppearancesSmall.Appearance = Appearance7
        ButtonTool1.SharedProps.Caption = "New Map"
        Appearance8.Image = CType(resources.GetObject("Appearance15.Image"), Object)
        ButtonTool2.SharedProps.AppearancesSmall.Appearance = Appearance8
        ButtonTool2.SharedProps.Caption = "Load Map"
        Appearance9.Image = CType(resources.GetObject("Appearance16.Image"), Object)
        ButtonTool3.SharedProps.AppearancesSmall.Appearance = Appearance9
        ButtonTool3.SharedProps.Caption = "Delete"
        Appearance16.Image = CType(resources.GetObject("Appearance17.Image"), Object)
        ButtonTool4.SharedProps.AppearancesSmall.Appearance = Appearance16
        ButtonTool4.SharedProps.Caption = "List Maps"
        Appearance17.Image = CType(resources.GetObject("Appearance13.Image"), Object)
        StateButtonTool1.SharedProps.AppearancesSmall.Appearance = Appearance17
        Appearance18.Image = CType(resources.GetObject("Appearance18.Image"), Object)
        StateButtonTool1.SharedProps.AppearancesSmall.PressedAppearance = Appearance18
        StateButtonTool1.SharedProps.Caption = "Edit Mode"
        Appearance19.Image = CType(resources.GetObject("Appearance20.Image"), Object)
        ButtonTool5.SharedProps.AppearancesSmall.Appearance = Appearance19
        ButtonTool5.SharedProps.Caption = "Assignments"
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, StateButtonTool1, ButtonTool5})
        '
        '_ctlMapPropertiesVert_Toolbars_Dock_Area_Right
        '
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.WhiteSmoke
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(313, 27)
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right.Name = "_ctlMapPropertiesVert_Toolbars_Dock_Area_Right"
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 231)
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_ctlMapPropertiesVert_Toolbars_Dock_Area_Top
        '
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.WhiteSmoke
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top.Name = "_ctlMapPropertiesVert_Toolbars_Dock_Area_Top"
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(313, 27)
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom
        '
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.WhiteSmoke
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 258)
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom.Name = "_ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom"
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(313, 0)
        Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'pnlResetMap
        '
        Me.pnlResetMap.BackColor = System.Drawing.Color.Transparent
        Me.pnlResetMap.Controls.Add(Me.lblResetMap)
        Me.pnlResetMap.Controls.Add(Me.btnResetMap)
        Me.pnlResetMap.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlResetMap.Location = New System.Drawing.Point(3, 160)
        Me.pnlResetMap.Name = "pnlResetMap"
        Me.pnlResetMap.Size = New System.Drawing.Size(307, 25)
        Me.pnlResetMap.TabIndex = 73
        '
        'btnResetMap
        '
        Me.btnResetMap.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnResetMap.Location = New System.Drawing.Point(211, 0)
        Me.btnResetMap.Name = "btnResetMap"
        Me.btnResetMap.Size = New System.Drawing.Size(96, 25)
        Me.btnResetMap.TabIndex = 74
        Me.btnResetMap.Text = "Reset"
        Me.btnResetMap.UseVisualStyleBackColor = True
        '
        'lblResetMap
        '
        Me.lblResetMap.BackColor = System.Drawing.Color.Transparent
        Me.lblResetMap.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblResetMap.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblResetMap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResetMap.Location = New System.Drawing.Point(0, 0)
        Me.lblResetMap.Name = "lblResetMap"
        Me.lblResetMap.Size = New System.Drawing.Size(211, 24)
        Me.lblResetMap.TabIndex = 75
        Me.lblResetMap.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctlMapPropertiesVert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Controls.Add(Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom)
        Me.Name = "ctlMapPropertiesVert"
        Me.Size = New System.Drawing.Size(313, 258)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        Me.grpBoxCoordinates.ResumeLayout(False)
        Me.grpBoxCoordinates.PerformLayout()
        Me.pnlCoords.ResumeLayout(False)
        CType(Me.UltraComboEditorMapDesignation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlResetMap.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblMapName As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _ctlMapPropertiesVert_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ctlMapPropertiesVert_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ctlMapPropertiesVert_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ctlMapPropertiesVert_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraComboEditorMapDesignation As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblMapDesignation As System.Windows.Forms.Label
    Friend WithEvents grpBoxCoordinates As System.Windows.Forms.GroupBox
    Friend WithEvents btnFlipCoords As System.Windows.Forms.Button
    Friend WithEvents pnlCoords As System.Windows.Forms.Panel
    Friend WithEvents lblCoordinates As System.Windows.Forms.Label
    Friend WithEvents chkSelectedOnly As System.Windows.Forms.CheckBox
    Friend WithEvents pnlResetMap As System.Windows.Forms.Panel
    Friend WithEvents btnResetMap As System.Windows.Forms.Button
    Friend WithEvents lblResetMap As System.Windows.Forms.Label

End Class
