Partial Class ctlMapStatusPanel
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents btnCreateSnapShot As System.Windows.Forms.Button
    Friend WithEvents btnSetMapBackground As System.Windows.Forms.Button
    Friend WithEvents btnScaleBackGround As System.Windows.Forms.Button
    Friend WithEvents btnMapOptions As System.Windows.Forms.Button
    Friend WithEvents btnToggleBackGround As System.Windows.Forms.Button
    Friend WithEvents btnClearLink As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents panelMapOptions As System.Windows.Forms.Panel
    Friend WithEvents toolTips As System.Windows.Forms.ToolTip
    Friend WithEvents panelLinkStatus As System.Windows.Forms.Panel
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents panelFarRight As System.Windows.Forms.Panel
    Friend WithEvents lblLowFilter As System.Windows.Forms.Label
    Friend WithEvents cboFilteredStations As System.Windows.Forms.ComboBox
    Friend WithEvents cboFilteredSGs As System.Windows.Forms.ComboBox
    Friend WithEvents lblHighFilter As System.Windows.Forms.Label
    Friend WithEvents cboFilterLGs As System.Windows.Forms.ComboBox
    Friend WithEvents cboFilterCTLRs As System.Windows.Forms.ComboBox
    Friend WithEvents panelMiddle As System.Windows.Forms.Panel
    Friend WithEvents panFarLeft As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlMapStatusPanel))
        Me.panelMapOptions = New System.Windows.Forms.Panel
        Me.panelLinkStatus = New System.Windows.Forms.Panel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.panelMiddle = New System.Windows.Forms.Panel
        Me.cboFilterCTLRs = New System.Windows.Forms.ComboBox
        Me.cboFilterLGs = New System.Windows.Forms.ComboBox
        Me.lblHighFilter = New System.Windows.Forms.Label
        Me.panelFarRight = New System.Windows.Forms.Panel
        Me.cboFilteredSGs = New System.Windows.Forms.ComboBox
        Me.cboFilteredStations = New System.Windows.Forms.ComboBox
        Me.lblLowFilter = New System.Windows.Forms.Label
        Me.btnClearLink = New System.Windows.Forms.Button
        Me.panFarLeft = New System.Windows.Forms.Panel
        Me.btnCreateSnapShot = New System.Windows.Forms.Button
        Me.btnSetMapBackground = New System.Windows.Forms.Button
        Me.btnScaleBackGround = New System.Windows.Forms.Button
        Me.btnMapOptions = New System.Windows.Forms.Button
        Me.btnToggleBackGround = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.toolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.panelMapOptions.SuspendLayout()
        Me.panelLinkStatus.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.panelMiddle.SuspendLayout()
        Me.panelFarRight.SuspendLayout()
        Me.panFarLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelMapOptions
        '
        Me.panelMapOptions.Controls.Add(Me.panelLinkStatus)
        Me.panelMapOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelMapOptions.Location = New System.Drawing.Point(0, 0)
        Me.panelMapOptions.Name = "panelMapOptions"
        Me.panelMapOptions.Size = New System.Drawing.Size(683, 32)
        Me.panelMapOptions.TabIndex = 2
        '
        'panelLinkStatus
        '
        Me.panelLinkStatus.Controls.Add(Me.SplitContainer1)
        Me.panelLinkStatus.Controls.Add(Me.btnClearLink)
        Me.panelLinkStatus.Controls.Add(Me.panFarLeft)
        Me.panelLinkStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelLinkStatus.Location = New System.Drawing.Point(0, 0)
        Me.panelLinkStatus.Name = "panelLinkStatus"
        Me.panelLinkStatus.Padding = New System.Windows.Forms.Padding(1)
        Me.panelLinkStatus.Size = New System.Drawing.Size(683, 32)
        Me.panelLinkStatus.TabIndex = 6
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(151, 1)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.panelMiddle)
        Me.SplitContainer1.Panel1MinSize = 125
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.panelFarRight)
        Me.SplitContainer1.Panel2MinSize = 125
        Me.SplitContainer1.Size = New System.Drawing.Size(507, 30)
        Me.SplitContainer1.SplitterDistance = 328
        Me.SplitContainer1.TabIndex = 18
        '
        'panelMiddle
        '
        Me.panelMiddle.Controls.Add(Me.cboFilterCTLRs)
        Me.panelMiddle.Controls.Add(Me.cboFilterLGs)
        Me.panelMiddle.Controls.Add(Me.lblHighFilter)
        Me.panelMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelMiddle.Location = New System.Drawing.Point(0, 0)
        Me.panelMiddle.Name = "panelMiddle"
        Me.panelMiddle.Padding = New System.Windows.Forms.Padding(2)
        Me.panelMiddle.Size = New System.Drawing.Size(328, 30)
        Me.panelMiddle.TabIndex = 10
        '
        'cboFilterCTLRs
        '
        Me.cboFilterCTLRs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboFilterCTLRs.ItemHeight = 13
        Me.cboFilterCTLRs.Location = New System.Drawing.Point(49, 2)
        Me.cboFilterCTLRs.Name = "cboFilterCTLRs"
        Me.cboFilterCTLRs.Size = New System.Drawing.Size(277, 21)
        Me.cboFilterCTLRs.TabIndex = 9
        '
        'cboFilterLGs
        '
        Me.cboFilterLGs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboFilterLGs.ItemHeight = 13
        Me.cboFilterLGs.Location = New System.Drawing.Point(49, 2)
        Me.cboFilterLGs.Name = "cboFilterLGs"
        Me.cboFilterLGs.Size = New System.Drawing.Size(277, 21)
        Me.cboFilterLGs.TabIndex = 18
        Me.toolTips.SetToolTip(Me.cboFilterLGs, "Linkable Object")
        '
        'lblHighFilter
        '
        Me.lblHighFilter.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblHighFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighFilter.Location = New System.Drawing.Point(2, 2)
        Me.lblHighFilter.Name = "lblHighFilter"
        Me.lblHighFilter.Size = New System.Drawing.Size(47, 26)
        Me.lblHighFilter.TabIndex = 17
        Me.lblHighFilter.Text = "  CTLR: "
        Me.lblHighFilter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panelFarRight
        '
        Me.panelFarRight.Controls.Add(Me.cboFilteredSGs)
        Me.panelFarRight.Controls.Add(Me.cboFilteredStations)
        Me.panelFarRight.Controls.Add(Me.lblLowFilter)
        Me.panelFarRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelFarRight.Location = New System.Drawing.Point(0, 0)
        Me.panelFarRight.Name = "panelFarRight"
        Me.panelFarRight.Padding = New System.Windows.Forms.Padding(2)
        Me.panelFarRight.Size = New System.Drawing.Size(175, 30)
        Me.panelFarRight.TabIndex = 17
        '
        'cboFilteredSGs
        '
        Me.cboFilteredSGs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboFilteredSGs.ItemHeight = 13
        Me.cboFilteredSGs.Location = New System.Drawing.Point(49, 2)
        Me.cboFilteredSGs.Name = "cboFilteredSGs"
        Me.cboFilteredSGs.Size = New System.Drawing.Size(124, 21)
        Me.cboFilteredSGs.TabIndex = 10
        '
        'cboFilteredStations
        '
        Me.cboFilteredStations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboFilteredStations.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cboFilteredStations.ItemHeight = 13
        Me.cboFilteredStations.Location = New System.Drawing.Point(49, 2)
        Me.cboFilteredStations.Name = "cboFilteredStations"
        Me.cboFilteredStations.Size = New System.Drawing.Size(124, 19)
        Me.cboFilteredStations.TabIndex = 21
        Me.toolTips.SetToolTip(Me.cboFilteredStations, "Linkable Object")
        '
        'lblLowFilter
        '
        Me.lblLowFilter.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLowFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLowFilter.Location = New System.Drawing.Point(2, 2)
        Me.lblLowFilter.Name = "lblLowFilter"
        Me.lblLowFilter.Size = New System.Drawing.Size(47, 26)
        Me.lblLowFilter.TabIndex = 20
        Me.lblLowFilter.Text = "  STA:"
        Me.lblLowFilter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClearLink
        '
        Me.btnClearLink.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClearLink.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.btnClearLink.FlatAppearance.MouseDownBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnClearLink.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSlateGray
        Me.btnClearLink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearLink.Image = CType(resources.GetObject("btnClearLink.Image"), System.Drawing.Image)
        Me.btnClearLink.Location = New System.Drawing.Point(658, 1)
        Me.btnClearLink.Name = "btnClearLink"
        Me.btnClearLink.Size = New System.Drawing.Size(24, 30)
        Me.btnClearLink.TabIndex = 22
        Me.toolTips.SetToolTip(Me.btnClearLink, "Clear Link")
        '
        'panFarLeft
        '
        Me.panFarLeft.Controls.Add(Me.btnCreateSnapShot)
        Me.panFarLeft.Controls.Add(Me.btnSetMapBackground)
        Me.panFarLeft.Controls.Add(Me.btnScaleBackGround)
        Me.panFarLeft.Controls.Add(Me.btnMapOptions)
        Me.panFarLeft.Controls.Add(Me.btnToggleBackGround)
        Me.panFarLeft.Controls.Add(Me.btnEdit)
        Me.panFarLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.panFarLeft.Location = New System.Drawing.Point(1, 1)
        Me.panFarLeft.Name = "panFarLeft"
        Me.panFarLeft.Size = New System.Drawing.Size(150, 30)
        Me.panFarLeft.TabIndex = 14
        '
        'btnCreateSnapShot
        '
        Me.btnCreateSnapShot.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCreateSnapShot.Image = CType(resources.GetObject("btnCreateSnapShot.Image"), System.Drawing.Image)
        Me.btnCreateSnapShot.Location = New System.Drawing.Point(125, 0)
        Me.btnCreateSnapShot.Name = "btnCreateSnapShot"
        Me.btnCreateSnapShot.Size = New System.Drawing.Size(25, 30)
        Me.btnCreateSnapShot.TabIndex = 28
        Me.toolTips.SetToolTip(Me.btnCreateSnapShot, "Create Map Snapshot")
        '
        'btnSetMapBackground
        '
        Me.btnSetMapBackground.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSetMapBackground.Image = CType(resources.GetObject("btnSetMapBackground.Image"), System.Drawing.Image)
        Me.btnSetMapBackground.Location = New System.Drawing.Point(100, 0)
        Me.btnSetMapBackground.Name = "btnSetMapBackground"
        Me.btnSetMapBackground.Size = New System.Drawing.Size(25, 30)
        Me.btnSetMapBackground.TabIndex = 27
        Me.toolTips.SetToolTip(Me.btnSetMapBackground, "Set Background Image")
        '
        'btnScaleBackGround
        '
        Me.btnScaleBackGround.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnScaleBackGround.Image = CType(resources.GetObject("btnScaleBackGround.Image"), System.Drawing.Image)
        Me.btnScaleBackGround.Location = New System.Drawing.Point(75, 0)
        Me.btnScaleBackGround.Name = "btnScaleBackGround"
        Me.btnScaleBackGround.Size = New System.Drawing.Size(25, 30)
        Me.btnScaleBackGround.TabIndex = 25
        Me.toolTips.SetToolTip(Me.btnScaleBackGround, "Scale Background Image")
        '
        'btnMapOptions
        '
        Me.btnMapOptions.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnMapOptions.Image = CType(resources.GetObject("btnMapOptions.Image"), System.Drawing.Image)
        Me.btnMapOptions.Location = New System.Drawing.Point(50, 0)
        Me.btnMapOptions.Name = "btnMapOptions"
        Me.btnMapOptions.Size = New System.Drawing.Size(25, 30)
        Me.btnMapOptions.TabIndex = 24
        Me.toolTips.SetToolTip(Me.btnMapOptions, "Map Options")
        '
        'btnToggleBackGround
        '
        Me.btnToggleBackGround.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnToggleBackGround.Image = CType(resources.GetObject("btnToggleBackGround.Image"), System.Drawing.Image)
        Me.btnToggleBackGround.Location = New System.Drawing.Point(25, 0)
        Me.btnToggleBackGround.Name = "btnToggleBackGround"
        Me.btnToggleBackGround.Size = New System.Drawing.Size(25, 30)
        Me.btnToggleBackGround.TabIndex = 23
        Me.toolTips.SetToolTip(Me.btnToggleBackGround, "Toggle Background Image")
        '
        'btnEdit
        '
        Me.btnEdit.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnEdit.Image = CType(resources.GetObject("btnEdit.Image"), System.Drawing.Image)
        Me.btnEdit.Location = New System.Drawing.Point(0, 0)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(25, 30)
        Me.btnEdit.TabIndex = 2
        Me.toolTips.SetToolTip(Me.btnEdit, "Change Edit Mode")
        '
        'ctlMapStatusPanel
        '
        Me.Controls.Add(Me.panelMapOptions)
        Me.Name = "ctlMapStatusPanel"
        Me.Size = New System.Drawing.Size(683, 34)
        Me.panelMapOptions.ResumeLayout(False)
        Me.panelLinkStatus.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.panelMiddle.ResumeLayout(False)
        Me.panelFarRight.ResumeLayout(False)
        Me.panFarLeft.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
