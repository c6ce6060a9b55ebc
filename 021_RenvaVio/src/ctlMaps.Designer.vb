<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlMaps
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
        Dim UltraToolbarMaps As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbarMaps")
        Dim LoadMap1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadMap")
        Dim NewMap1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NewMap")
        Dim DeleteMap1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteMap")
        Dim SetAsRootMap As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SetAsRootMap")
        Dim SaveMapAs As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SaveMapAs")
        Dim LoadMap As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadMap")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim NewMap As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NewMap")
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim DeleteMap As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("DeleteMap")
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim SetAsRootMap1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SetAsRootMap")
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim SaveAs As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SaveMapAs")
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlMaps))
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlMaps = New System.Windows.Forms.Panel
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me._pnlMaps_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.imgListMaps = New System.Windows.Forms.ImageList(Me.components)
        Me._pnlMaps_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._pnlMaps_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._pnlMaps_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.pnlMaps.SuspendLayout()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(221, 12)
        Me.pnlTop.TabIndex = 4
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 12)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(221, 5)
        Me.Splitter1.TabIndex = 5
        Me.Splitter1.TabStop = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 256)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(221, 10)
        Me.pnlBottom.TabIndex = 7
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 251)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(221, 5)
        Me.Splitter2.TabIndex = 8
        Me.Splitter2.TabStop = False
        '
        'pnlMaps
        '
        Me.pnlMaps.Controls.Add(Me.UltraGrid1)
        Me.pnlMaps.Controls.Add(Me._pnlMaps_Toolbars_Dock_Area_Left)
        Me.pnlMaps.Controls.Add(Me._pnlMaps_Toolbars_Dock_Area_Right)
        Me.pnlMaps.Controls.Add(Me._pnlMaps_Toolbars_Dock_Area_Top)
        Me.pnlMaps.Controls.Add(Me._pnlMaps_Toolbars_Dock_Area_Bottom)
        Me.pnlMaps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMaps.Location = New System.Drawing.Point(0, 17)
        Me.pnlMaps.Name = "pnlMaps"
        Me.pnlMaps.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlMaps.Size = New System.Drawing.Size(221, 234)
        Me.pnlMaps.TabIndex = 9
        '
        'UltraGrid1
        '
        Me.UltraGrid1.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        Me.UltraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.UltraGrid1.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.UltraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.UltraGrid1.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.UltraGrid1.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.UltraGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGrid1.Location = New System.Drawing.Point(3, 3)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(215, 201)
        Me.UltraGrid1.TabIndex = 0
        '
        '_pnlMaps_Toolbars_Dock_Area_Left
        '
        Me._pnlMaps_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._pnlMaps_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._pnlMaps_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._pnlMaps_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pnlMaps_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(3, 3)
        Me._pnlMaps_Toolbars_Dock_Area_Left.Name = "_pnlMaps_Toolbars_Dock_Area_Left"
        Me._pnlMaps_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 201)
        Me._pnlMaps_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me.pnlMaps
        Me.UltraToolbarsManager1.ImageListSmall = Me.imgListMaps
        Me.UltraToolbarsManager1.ShowQuickCustomizeButton = False
        UltraToolbarMaps.DockedColumn = 0
        UltraToolbarMaps.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        UltraToolbarMaps.DockedRow = 0
        UltraToolbarMaps.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {LoadMap1, NewMap1, DeleteMap1, SetAsRootMap, SaveMapAs})
        UltraToolbarMaps.Text = "UltraToolbarMaps"
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbarMaps})
        Appearance5.Image = "open.ico"
        LoadMap.SharedProps.AppearancesSmall.Appearance = Appearance5
        LoadMap.SharedProps.Caption = "Load Map"
        LoadMap.SharedProps.CustomizerCaption = "Load Map"
        LoadMap.SharedProps.ToolTipText = "Load Map"
        LoadMap.SharedProps.Visible = False
        Appearance6.Image = "NewMap.ico"
        NewMap.SharedProps.AppearancesSmall.Appearance = Appearance6
        NewMap.SharedProps.Caption = "New Map"
        NewMap.SharedProps.CustomizerCaption = "New Map"
        NewMap.SharedProps.ToolTipText = "New Map"
        NewMap.SharedProps.Visible = False
        Appearance7.Image = "Delete.ico"
        DeleteMap.SharedProps.AppearancesSmall.Appearance = Appearance7
        DeleteMap.SharedProps.Caption = "Delete Map"
        DeleteMap.SharedProps.CustomizerCaption = "Delete Map"
        DeleteMap.SharedProps.ToolTipText = "Delete Map"
        Appearance8.Image = "SetAsRootMap.ico"
        SetAsRootMap1.SharedProps.AppearancesSmall.Appearance = Appearance8
        SetAsRootMap1.SharedProps.Caption = "Set As Root Map"
        SetAsRootMap1.SharedProps.CustomizerCaption = "Set As Root Map"
        SetAsRootMap1.SharedProps.ToolTipText = "Set As Root Map"
        SetAsRootMap1.SharedProps.Visible = False
        Appearance9.Image = "SaveAs.ico"
        SaveAs.SharedProps.AppearancesSmall.Appearance = Appearance9
        SaveAs.SharedProps.Caption = "Save As"
        SaveAs.SharedProps.CustomizerCaption = "Save As"
        SaveAs.SharedProps.ToolTipText = "Save As"
        SaveAs.SharedProps.Visible = False
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {LoadMap, NewMap, DeleteMap, SetAsRootMap1, SaveAs})
        '
        'imgListMaps
        '
        Me.imgListMaps.ImageStream = CType(resources.GetObject("imgListMaps.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListMaps.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListMaps.Images.SetKeyName(0, "NewMap.ico")
        Me.imgListMaps.Images.SetKeyName(1, "open.ico")
        Me.imgListMaps.Images.SetKeyName(2, "Delete.ico")
        Me.imgListMaps.Images.SetKeyName(3, "commfailure.ico")
        Me.imgListMaps.Images.SetKeyName(4, "SetAsRootMap.ico")
        Me.imgListMaps.Images.SetKeyName(5, "SaveAs.ico")
        '
        '_pnlMaps_Toolbars_Dock_Area_Right
        '
        Me._pnlMaps_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._pnlMaps_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._pnlMaps_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._pnlMaps_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pnlMaps_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(218, 3)
        Me._pnlMaps_Toolbars_Dock_Area_Right.Name = "_pnlMaps_Toolbars_Dock_Area_Right"
        Me._pnlMaps_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 201)
        Me._pnlMaps_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_pnlMaps_Toolbars_Dock_Area_Top
        '
        Me._pnlMaps_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._pnlMaps_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._pnlMaps_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._pnlMaps_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pnlMaps_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(3, 3)
        Me._pnlMaps_Toolbars_Dock_Area_Top.Name = "_pnlMaps_Toolbars_Dock_Area_Top"
        Me._pnlMaps_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(215, 0)
        Me._pnlMaps_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_pnlMaps_Toolbars_Dock_Area_Bottom
        '
        Me._pnlMaps_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._pnlMaps_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._pnlMaps_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._pnlMaps_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._pnlMaps_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(3, 204)
        Me._pnlMaps_Toolbars_Dock_Area_Bottom.Name = "_pnlMaps_Toolbars_Dock_Area_Bottom"
        Me._pnlMaps_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(215, 27)
        Me._pnlMaps_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'ctlMaps
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlMaps)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "ctlMaps"
        Me.Size = New System.Drawing.Size(221, 266)
        Me.pnlMaps.ResumeLayout(False)
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlMaps As System.Windows.Forms.Panel
    Friend WithEvents _pnlMaps_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _pnlMaps_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _pnlMaps_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _pnlMaps_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents imgListMaps As System.Windows.Forms.ImageList
    Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid

End Class
