<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlMapLinker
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
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlMapLinker))
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraGroupBox1 = New RenvaVio.UltraGroupBoxCustom
        Me.optSitesAndControllers = New System.Windows.Forms.RadioButton
        Me.optViewAll = New System.Windows.Forms.RadioButton
        Me.ugbTreeview = New Infragistics.Win.Misc.UltraGroupBox
        Me.treeLinker = New Infragistics.Win.UltraWinTree.UltraTree
        Me.imlLeftTree = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ugbStations = New Infragistics.Win.Misc.UltraGroupBox
        Me.treeStations = New Infragistics.Win.UltraWinTree.UltraTree
        Me.gridStations = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.ugbTreeview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugbTreeview.SuspendLayout()
        CType(Me.treeLinker, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.ugbStations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ugbStations.SuspendLayout()
        CType(Me.treeStations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridStations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraGroupBox1
        '
        Appearance1.BackColor = System.Drawing.Color.Gainsboro
        Appearance1.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance1.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox1.ContentAreaAppearance = Appearance1
        Me.UltraGroupBox1.ContentPadding.Left = 8
        Me.UltraGroupBox1.ContentPadding.Right = 8
        Me.UltraGroupBox1.Controls.Add(Me.optSitesAndControllers)
        Me.UltraGroupBox1.Controls.Add(Me.optViewAll)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Appearance2.BackColor = System.Drawing.Color.Gainsboro
        Appearance2.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance2.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.FontData.BoldAsString = "True"
        Appearance2.FontData.SizeInPoints = 8.5!
        Appearance2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.UltraGroupBox1.HeaderAppearance = Appearance2
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 367)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(224, 58)
        Me.UltraGroupBox1.TabIndex = 4
        Me.UltraGroupBox1.Text = "View Options"
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'optSitesAndControllers
        '
        Me.optSitesAndControllers.AutoSize = True
        Me.optSitesAndControllers.BackColor = System.Drawing.Color.Transparent
        Me.optSitesAndControllers.Checked = True
        Me.optSitesAndControllers.Dock = System.Windows.Forms.DockStyle.Right
        Me.optSitesAndControllers.Location = New System.Drawing.Point(94, 17)
        Me.optSitesAndControllers.Name = "optSitesAndControllers"
        Me.optSitesAndControllers.Size = New System.Drawing.Size(56, 38)
        Me.optSitesAndControllers.TabIndex = 43
        Me.optSitesAndControllers.TabStop = True
        Me.optSitesAndControllers.Text = "Simple"
        Me.optSitesAndControllers.UseVisualStyleBackColor = False
        '
        'optViewAll
        '
        Me.optViewAll.AutoSize = True
        Me.optViewAll.BackColor = System.Drawing.Color.Transparent
        Me.optViewAll.Dock = System.Windows.Forms.DockStyle.Right
        Me.optViewAll.Location = New System.Drawing.Point(150, 17)
        Me.optViewAll.Name = "optViewAll"
        Me.optViewAll.Size = New System.Drawing.Size(63, 38)
        Me.optViewAll.TabIndex = 42
        Me.optViewAll.Text = "Stations"
        Me.optViewAll.UseVisualStyleBackColor = False
        '
        'ugbTreeview
        '
        Appearance9.BackColor = System.Drawing.Color.Gainsboro
        Appearance9.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ugbTreeview.ContentAreaAppearance = Appearance9
        Me.ugbTreeview.Controls.Add(Me.treeLinker)
        Me.ugbTreeview.Dock = System.Windows.Forms.DockStyle.Fill
        Appearance10.BackColor = System.Drawing.Color.Gainsboro
        Appearance10.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance10.FontData.BoldAsString = "True"
        Appearance10.FontData.SizeInPoints = 8.5!
        Me.ugbTreeview.HeaderAppearance = Appearance10
        Me.ugbTreeview.Location = New System.Drawing.Point(0, 0)
        Me.ugbTreeview.Name = "ugbTreeview"
        Me.ugbTreeview.Size = New System.Drawing.Size(224, 188)
        Me.ugbTreeview.TabIndex = 5
        Me.ugbTreeview.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'treeLinker
        '
        Appearance11.BackColor = System.Drawing.Color.Transparent
        Appearance11.ForeColor = System.Drawing.Color.DarkBlue
        Me.treeLinker.Appearance = Appearance11
        Me.treeLinker.AutoDragExpandDelay = 1000
        Me.treeLinker.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.treeLinker.DisplayStyle = Infragistics.Win.UltraWinTree.UltraTreeDisplayStyle.WindowsVista
        Me.treeLinker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeLinker.DrawsFocusRect = Infragistics.Win.DefaultableBoolean.True
        Me.treeLinker.ExpansionIndicatorColor = System.Drawing.Color.MidnightBlue
        Me.treeLinker.FullRowSelect = True
        Me.treeLinker.HideSelection = False
        Me.treeLinker.ImageList = Me.imlLeftTree
        Me.treeLinker.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.treeLinker.Location = New System.Drawing.Point(3, 0)
        Me.treeLinker.Name = "treeLinker"
        Me.treeLinker.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        Me.treeLinker.Scrollable = Infragistics.Win.UltraWinTree.Scrollbar.Vertical
        Me.treeLinker.Size = New System.Drawing.Size(218, 185)
        Me.treeLinker.TabIndex = 2
        '
        'imlLeftTree
        '
        Me.imlLeftTree.ImageStream = CType(resources.GetObject("imlLeftTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlLeftTree.TransparentColor = System.Drawing.Color.Transparent
        Me.imlLeftTree.Images.SetKeyName(0, "")
        Me.imlLeftTree.Images.SetKeyName(1, "")
        Me.imlLeftTree.Images.SetKeyName(2, "")
        Me.imlLeftTree.Images.SetKeyName(3, "")
        Me.imlLeftTree.Images.SetKeyName(4, "")
        Me.imlLeftTree.Images.SetKeyName(5, "")
        Me.imlLeftTree.Images.SetKeyName(6, "")
        Me.imlLeftTree.Images.SetKeyName(7, "ObjectLinked.ico")
        Me.imlLeftTree.Images.SetKeyName(8, "RedCheck.ico")
        Me.imlLeftTree.Images.SetKeyName(9, "[Remote Control Valve].ico")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ugbTreeview)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ugbStations)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gridStations)
        Me.SplitContainer1.Size = New System.Drawing.Size(224, 367)
        Me.SplitContainer1.SplitterDistance = 188
        Me.SplitContainer1.TabIndex = 6
        '
        'ugbStations
        '
        Appearance3.BackColor = System.Drawing.Color.Gainsboro
        Appearance3.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance3.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ugbStations.ContentAreaAppearance = Appearance3
        Me.ugbStations.Controls.Add(Me.treeStations)
        Me.ugbStations.Dock = System.Windows.Forms.DockStyle.Fill
        Appearance4.BackColor = System.Drawing.Color.Gainsboro
        Appearance4.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance4.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance4.FontData.BoldAsString = "True"
        Appearance4.FontData.SizeInPoints = 8.5!
        Appearance4.TextHAlignAsString = "Center"
        Me.ugbStations.HeaderAppearance = Appearance4
        Me.ugbStations.Location = New System.Drawing.Point(0, 0)
        Me.ugbStations.Name = "ugbStations"
        Me.ugbStations.Size = New System.Drawing.Size(224, 175)
        Me.ugbStations.TabIndex = 6
        Me.ugbStations.Text = "Stations"
        Me.ugbStations.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'treeStations
        '
        Me.treeStations.AllowAutoDragScrolling = False
        Me.treeStations.AllowDrop = True
        Appearance12.BackColor = System.Drawing.Color.Transparent
        Appearance12.ForeColor = System.Drawing.Color.DarkBlue
        Me.treeStations.Appearance = Appearance12
        Me.treeStations.AutoDragExpandDelay = 1000
        Me.treeStations.AutoScrollHorizontal = Infragistics.Win.DefaultableBoolean.True
        Me.treeStations.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.treeStations.DisplayStyle = Infragistics.Win.UltraWinTree.UltraTreeDisplayStyle.WindowsVista
        Me.treeStations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeStations.DrawsFocusRect = Infragistics.Win.DefaultableBoolean.True
        Me.treeStations.ExpansionIndicatorColor = System.Drawing.Color.MidnightBlue
        Me.treeStations.FullRowSelect = True
        Me.treeStations.HideExpansionIndicators = Infragistics.Win.UltraWinTree.HideExpansionIndicators.ShowWhenChildrenExist
        Me.treeStations.HideSelection = False
        Me.treeStations.ImageList = Me.imlLeftTree
        Me.treeStations.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.treeStations.Location = New System.Drawing.Point(3, 17)
        Me.treeStations.Name = "treeStations"
        Me.treeStations.NodeConnectorColor = System.Drawing.SystemColors.ControlDark
        Me.treeStations.Scrollable = Infragistics.Win.UltraWinTree.Scrollbar.Vertical
        Me.treeStations.Size = New System.Drawing.Size(218, 155)
        Me.treeStations.TabIndex = 2
        '
        'gridStations
        '
        Appearance7.BackColor = System.Drawing.Color.Gainsboro
        Appearance7.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance7.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.gridStations.DisplayLayout.Appearance = Appearance7
        Me.gridStations.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Appearance14.BackColor = System.Drawing.Color.Gainsboro
        Appearance14.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance14.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.gridStations.DisplayLayout.CaptionAppearance = Appearance14
        Me.gridStations.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridStations.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.gridStations.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridStations.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridStations.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Appearance13.BackColor = System.Drawing.Color.Gainsboro
        Appearance13.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance13.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.gridStations.DisplayLayout.Override.HeaderAppearance = Appearance13
        Me.gridStations.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridStations.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Me.gridStations.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridStations.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.gridStations.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.gridStations.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        Me.gridStations.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridStations.ImageList = Me.imlLeftTree
        Me.gridStations.Location = New System.Drawing.Point(0, 0)
        Me.gridStations.Name = "gridStations"
        Me.gridStations.Size = New System.Drawing.Size(224, 65)
        Me.gridStations.TabIndex = 0
        Me.gridStations.Visible = False
        '
        'ctlMapLinker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.Name = "ctlMapLinker"
        Me.Size = New System.Drawing.Size(224, 425)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        CType(Me.ugbTreeview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugbTreeview.ResumeLayout(False)
        CType(Me.treeLinker, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.ugbStations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ugbStations.ResumeLayout(False)
        CType(Me.treeStations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridStations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraGroupBox1 As RenvaVio.UltraGroupBoxCustom
    Friend WithEvents ugbTreeview As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents treeLinker As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents gridStations As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents imlLeftTree As System.Windows.Forms.ImageList
    Friend WithEvents ugbStations As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents treeStations As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents optViewAll As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents optSitesAndControllers As System.Windows.Forms.RadioButton

End Class
