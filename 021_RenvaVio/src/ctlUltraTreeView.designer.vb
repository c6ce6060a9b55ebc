<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlUltraTreeView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlUltraTreeView))
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Me.mainToolbar = New System.Windows.Forms.ToolStrip()
        Me.btnSystemView = New System.Windows.Forms.ToolStripButton()
        Me.btnETView = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarLblCurrentView = New System.Windows.Forms.ToolStripLabel()
        Me.pnlEdit = New System.Windows.Forms.Panel()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblicon = New System.Windows.Forms.Label()
        Me.lblTip = New System.Windows.Forms.Label()
        Me.spltEdit = New System.Windows.Forms.SplitContainer()
        Me.trViewMain = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tbarBtnUnassign = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarLabelETSource = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbarLabelETDependent = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.pnltrViewTop = New System.Windows.Forms.Panel()
        Me.lblView = New System.Windows.Forms.Label()
        Me.trViewUnassigned = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.pnlUnassignedTop = New System.Windows.Forms.Panel()
        Me.lblUnassigned = New System.Windows.Forms.Label()
        Me.mainToolbar.SuspendLayout
        Me.pnlEdit.SuspendLayout
        Me.pnlBottom.SuspendLayout
        Me.spltEdit.Panel1.SuspendLayout
        Me.spltEdit.Panel2.SuspendLayout
        Me.spltEdit.SuspendLayout
        CType(Me.trViewMain,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel1.SuspendLayout
        Me.ToolStrip1.SuspendLayout
        Me.pnltrViewTop.SuspendLayout
        CType(Me.trViewUnassigned,System.ComponentModel.ISupportInitialize).BeginInit
        Me.pnlUnassignedTop.SuspendLayout
        Me.SuspendLayout
        '
        'mainToolbar
        '
        Me.mainToolbar.AutoSize = false
        Me.mainToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSystemView, Me.btnETView, Me.ToolStripSeparator1, Me.tbarLblCurrentView})
        Me.mainToolbar.Location = New System.Drawing.Point(0, 0)
        Me.mainToolbar.Name = "mainToolbar"
        Me.mainToolbar.Size = New System.Drawing.Size(636, 40)
        Me.mainToolbar.TabIndex = 1
        Me.mainToolbar.Text = "ToolStrip1"
        '
        'btnSystemView
        '
        Me.btnSystemView.AutoSize = false
        Me.btnSystemView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSystemView.Image = CType(resources.GetObject("btnSystemView.Image"),System.Drawing.Image)
        Me.btnSystemView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSystemView.Name = "btnSystemView"
        Me.btnSystemView.Size = New System.Drawing.Size(28, 37)
        Me.btnSystemView.Tag = "SystemView"
        Me.btnSystemView.Text = "ToolStripButton1"
        Me.btnSystemView.ToolTipText = GenericCommManager.I18n.GetString("CTLU_SYSTEMV_1729")
        '
        'btnETView
        '
        Me.btnETView.AutoSize = false
        Me.btnETView.BackColor = System.Drawing.SystemColors.Control
        Me.btnETView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnETView.Image = CType(resources.GetObject("btnETView.Image"),System.Drawing.Image)
        Me.btnETView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnETView.Name = "btnETView"
        Me.btnETView.Size = New System.Drawing.Size(28, 37)
        Me.btnETView.Tag = "ETView"
        Me.btnETView.ToolTipText = GenericCommManager.I18n.GetString("CTLC_ETSOURC_1326")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.AutoSize = false
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(8, 40)
        '
        'tbarLblCurrentView
        '
        Me.tbarLblCurrentView.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbarLblCurrentView.AutoSize = false
        Me.tbarLblCurrentView.BackColor = System.Drawing.Color.Lavender
        Me.tbarLblCurrentView.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.tbarLblCurrentView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbarLblCurrentView.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_TAHOMA_5"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.tbarLblCurrentView.ForeColor = System.Drawing.Color.RoyalBlue
        Me.tbarLblCurrentView.Name = "tbarLblCurrentView"
        Me.tbarLblCurrentView.Size = New System.Drawing.Size(200, 28)
        Me.tbarLblCurrentView.Text = GenericCommManager.I18n.GetString("CTLU_ETVIEW_1730")
        '
        'pnlEdit
        '
        Me.pnlEdit.Controls.Add(Me.pnlBottom)
        Me.pnlEdit.Controls.Add(Me.spltEdit)
        Me.pnlEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEdit.Location = New System.Drawing.Point(0, 40)
        Me.pnlEdit.Name = "pnlEdit"
        Me.pnlEdit.Size = New System.Drawing.Size(636, 392)
        Me.pnlEdit.TabIndex = 2
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.lblicon)
        Me.pnlBottom.Controls.Add(Me.lblTip)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 354)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(636, 38)
        Me.pnlBottom.TabIndex = 2
        '
        'lblicon
        '
        Me.lblicon.Image = CType(resources.GetObject("lblicon.Image"),System.Drawing.Image)
        Me.lblicon.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblicon.Location = New System.Drawing.Point(13, 10)
        Me.lblicon.Name = "lblicon"
        Me.lblicon.Size = New System.Drawing.Size(29, 17)
        Me.lblicon.TabIndex = 0
        Me.lblicon.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTip
        '
        Me.lblTip.AutoSize = true
        Me.lblTip.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTip.Location = New System.Drawing.Point(39, 13)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(335, 13)
        Me.lblTip.TabIndex = 0
        Me.lblTip.Text = GenericCommManager.I18n.GetString("CTLU_DRAGAND_1731")
        Me.lblTip.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spltEdit
        '
        Me.spltEdit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.spltEdit.BackColor = System.Drawing.SystemColors.Control
        Me.spltEdit.Location = New System.Drawing.Point(3, 3)
        Me.spltEdit.Name = "spltEdit"
        '
        'spltEdit.Panel1
        '
        Me.spltEdit.Panel1.Controls.Add(Me.trViewMain)
        Me.spltEdit.Panel1.Controls.Add(Me.Panel1)
        Me.spltEdit.Panel1.Controls.Add(Me.pnltrViewTop)
        '
        'spltEdit.Panel2
        '
        Me.spltEdit.Panel2.Controls.Add(Me.trViewUnassigned)
        Me.spltEdit.Panel2.Controls.Add(Me.pnlUnassignedTop)
        Me.spltEdit.Size = New System.Drawing.Size(630, 344)
        Me.spltEdit.SplitterDistance = 333
        Me.spltEdit.SplitterWidth = 6
        Me.spltEdit.TabIndex = 1
        '
        'trViewMain
        '
        Me.trViewMain.AllowDrop = true
        Me.trViewMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trViewMain.Location = New System.Drawing.Point(0, 27)
        Me.trViewMain.Name = "trViewMain"
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Single
        Me.trViewMain.Override = Override1
        Me.trViewMain.Size = New System.Drawing.Size(333, 284)
        Me.trViewMain.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ToolStrip1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 311)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(333, 33)
        Me.Panel1.TabIndex = 3
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbarBtnUnassign, Me.ToolStripSeparator2, Me.tbarLabelETSource, Me.ToolStripSeparator3, Me.tbarLabelETDependent, Me.ToolStripSeparator4})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(333, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbarBtnUnassign
        '
        Me.tbarBtnUnassign.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbarBtnUnassign.Image = CType(resources.GetObject("tbarBtnUnassign.Image"),System.Drawing.Image)
        Me.tbarBtnUnassign.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnUnassign.Name = "tbarBtnUnassign"
        Me.tbarBtnUnassign.Size = New System.Drawing.Size(113, 22)
        Me.tbarBtnUnassign.Text = GenericCommManager.I18n.GetString("CTLU_UNASSIG_1732")
        Me.tbarBtnUnassign.ToolTipText = GenericCommManager.I18n.GetString("CTLU_UNASSIG_1732")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tbarLabelETSource
        '
        Me.tbarLabelETSource.Image = CType(resources.GetObject("tbarLabelETSource.Image"),System.Drawing.Image)
        Me.tbarLabelETSource.Name = "tbarLabelETSource"
        Me.tbarLabelETSource.Size = New System.Drawing.Size(71, 22)
        Me.tbarLabelETSource.Text = GenericCommManager.I18n.GetString("CTLE_ETSOURC_1417")
        Me.tbarLabelETSource.ToolTipText = GenericCommManager.I18n.GetString("CTLE_ETSOURC_1417")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tbarLabelETDependent
        '
        Me.tbarLabelETDependent.Image = CType(resources.GetObject("tbarLabelETDependent.Image"),System.Drawing.Image)
        Me.tbarLabelETDependent.Name = "tbarLabelETDependent"
        Me.tbarLabelETDependent.Size = New System.Drawing.Size(91, 22)
        Me.tbarLabelETDependent.Text = GenericCommManager.I18n.GetString("CTLE_ETDEPEN_1419")
        Me.tbarLabelETDependent.ToolTipText = GenericCommManager.I18n.GetString("CTLE_ETDEPEN_1419")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'pnltrViewTop
        '
        Me.pnltrViewTop.Controls.Add(Me.lblView)
        Me.pnltrViewTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltrViewTop.Location = New System.Drawing.Point(0, 0)
        Me.pnltrViewTop.Name = "pnltrViewTop"
        Me.pnltrViewTop.Size = New System.Drawing.Size(333, 27)
        Me.pnltrViewTop.TabIndex = 1
        '
        'lblView
        '
        Me.lblView.BackColor = System.Drawing.Color.LightGray
        Me.lblView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblView.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblView.Location = New System.Drawing.Point(0, 0)
        Me.lblView.Name = "lblView"
        Me.lblView.Size = New System.Drawing.Size(333, 27)
        Me.lblView.TabIndex = 0
        Me.lblView.Text = GenericCommManager.I18n.GetString("CTLU_CURRENT_1733")
        Me.lblView.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'trViewUnassigned
        '
        Me.trViewUnassigned.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trViewUnassigned.Location = New System.Drawing.Point(0, 27)
        Me.trViewUnassigned.Name = "trViewUnassigned"
        Me.trViewUnassigned.Size = New System.Drawing.Size(291, 317)
        Me.trViewUnassigned.TabIndex = 3
        '
        'pnlUnassignedTop
        '
        Me.pnlUnassignedTop.Controls.Add(Me.lblUnassigned)
        Me.pnlUnassignedTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUnassignedTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlUnassignedTop.Name = "pnlUnassignedTop"
        Me.pnlUnassignedTop.Size = New System.Drawing.Size(291, 27)
        Me.pnlUnassignedTop.TabIndex = 2
        '
        'lblUnassigned
        '
        Me.lblUnassigned.BackColor = System.Drawing.Color.LightGray
        Me.lblUnassigned.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUnassigned.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblUnassigned.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblUnassigned.Location = New System.Drawing.Point(0, 0)
        Me.lblUnassigned.Name = "lblUnassigned"
        Me.lblUnassigned.Size = New System.Drawing.Size(291, 27)
        Me.lblUnassigned.TabIndex = 0
        Me.lblUnassigned.Text = GenericCommManager.I18n.GetString("CTLU_UNASSIG_1734")
        Me.lblUnassigned.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctlUltraTreeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlEdit)
        Me.Controls.Add(Me.mainToolbar)
        Me.Name = "ctlUltraTreeView"
        Me.Size = New System.Drawing.Size(636, 432)
        Me.mainToolbar.ResumeLayout(false)
        Me.mainToolbar.PerformLayout
        Me.pnlEdit.ResumeLayout(false)
        Me.pnlBottom.ResumeLayout(false)
        Me.pnlBottom.PerformLayout
        Me.spltEdit.Panel1.ResumeLayout(false)
        Me.spltEdit.Panel2.ResumeLayout(false)
        Me.spltEdit.ResumeLayout(false)
        CType(Me.trViewMain,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel1.ResumeLayout(false)
        Me.Panel1.PerformLayout
        Me.ToolStrip1.ResumeLayout(false)
        Me.ToolStrip1.PerformLayout
        Me.pnltrViewTop.ResumeLayout(false)
        CType(Me.trViewUnassigned,System.ComponentModel.ISupportInitialize).EndInit
        Me.pnlUnassignedTop.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents mainToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents btnSystemView As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnETView As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbarLblCurrentView As System.Windows.Forms.ToolStripLabel
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents spltEdit As System.Windows.Forms.SplitContainer
    Friend WithEvents pnltrViewTop As System.Windows.Forms.Panel
    Friend WithEvents lblView As System.Windows.Forms.Label
    Friend WithEvents pnlUnassignedTop As System.Windows.Forms.Panel
    Friend WithEvents lblUnassigned As System.Windows.Forms.Label
    Friend WithEvents lblTip As System.Windows.Forms.Label
    Friend WithEvents trViewUnassigned As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbarBtnUnassign As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents trViewMain As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents lblicon As System.Windows.Forms.Label
    Friend WithEvents tbarLabelETSource As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbarLabelETDependent As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator

End Class
