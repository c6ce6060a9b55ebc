Partial Class ctlStationSettings
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim appearance4 As Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlStationSettings))
        Dim UltraGridBand3 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1)
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        appearance4 = New Infragistics.Win.Appearance
        Me.ultraGroupBoxCustom1 = New RenvaVio.UltraGroupBoxCustom
        Me.lblControllerStations = New System.Windows.Forms.Label
        Me.sptMid = New System.Windows.Forms.Splitter
        Me.pnlSSGGroup = New RenvaVio.ctlFlickerFreePanel
        Me.pnlMid = New RenvaVio.ctlFlickerFreePanel
        Me.btnRemoveStation = New System.Windows.Forms.Button
        Me.btnAddStation = New System.Windows.Forms.Button
        Me.pnlLeft = New RenvaVio.ctlFlickerFreePanel
        Me.pnlSSGs = New RenvaVio.ctlFlickerFreePanel
        Me.pnlSSGContainer = New RenvaVio.ctlFlickerFreePanel
        Me.grdSSGs = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.lblSSGs = New System.Windows.Forms.Label
        Me.pnlSSGAddDelete = New RenvaVio.ctlFlickerFreePanel
        Me.btnAddSSG = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.lblssgMembers = New System.Windows.Forms.Label
        Me.lvwSSGMembers = New System.Windows.Forms.ListView
        Me.pnlStationDevices = New RenvaVio.ctlFlickerFreePanel
        Me.gridStations = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlFlow = New RenvaVio.ctlFlickerFreePanel
        Me.pnlLock = New RenvaVio.ctlFlickerFreePanel
        Me.pnlMessage = New RenvaVio.ctlFlickerFreePanel
        Me.lblFlowColumnStatusMessage = New System.Windows.Forms.Label
        Me.btnHideShowSSGs = New System.Windows.Forms.Button
        Me.lblMessageIcon = New System.Windows.Forms.Label
        Me.lblFlowColumnsStatus = New System.Windows.Forms.Label
        Me.btnToggleFlowColumns = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlTopHeader = New RenvaVio.ctlFlickerFreePanel
        Me.pnlTopHeaderRight = New RenvaVio.ctlFlickerFreePanel
        Me.txtStationCount = New System.Windows.Forms.TextBox
        Me.lblStationCount = New System.Windows.Forms.Label
        Me.lblTrueCount = New System.Windows.Forms.Label
        Me.lblTrueCountValue = New System.Windows.Forms.Label
        Me.btnGetStatus = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlTopHeaderLeft = New RenvaVio.ctlFlickerFreePanel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lvwStations = New System.Windows.Forms.ListView
        Me.SplitContainer1 = New RenvaVio.ctlFlickerFreeSplitContainer
        Me.pnlRt = New RenvaVio.ctlFlickerFreePanel
        Me.lblAvailableStations = New System.Windows.Forms.Label
        Me.pnlMid.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlSSGs.SuspendLayout()
        Me.pnlSSGContainer.SuspendLayout()
        CType(Me.grdSSGs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSSGAddDelete.SuspendLayout()
        Me.pnlStationDevices.SuspendLayout()
        CType(Me.gridStations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFlow.SuspendLayout()
        Me.pnlLock.SuspendLayout()
        Me.pnlMessage.SuspendLayout()
        Me.pnlTopHeader.SuspendLayout()
        Me.pnlTopHeaderRight.SuspendLayout()
        Me.pnlTopHeaderLeft.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlRt.SuspendLayout()
        Me.ultraGroupBoxCustom1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ultraGroupBoxCustom1
        '
        Me.ultraGroupBoxCustom1.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'lblControllerStations
        '
        Me.lblControllerStations.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblControllerStations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblControllerStations.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControllerStations.Location = New System.Drawing.Point(0, 0)
        Me.lblControllerStations.Name = "lblControllerStations"
        Me.lblControllerStations.Size = New System.Drawing.Size(336, 25)
        Me.lblControllerStations.TabIndex = 2
        Me.lblControllerStations.Text = GenericCommManager.I18n.GetString("CTLS_CONTROL_1687")
        Me.lblControllerStations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'sptMid
        '
        Me.sptMid.BackColor = System.Drawing.Color.LightSteelBlue
        Me.sptMid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sptMid.Dock = System.Windows.Forms.DockStyle.Top
        Me.sptMid.Location = New System.Drawing.Point(0, 340)
        Me.sptMid.MinExtra = 250
        Me.sptMid.Name = "sptMid"
        Me.sptMid.Size = New System.Drawing.Size(704, 5)
        Me.sptMid.TabIndex = 17
        Me.sptMid.TabStop = False
        '
        'pnlSSGGroup
        '
        Me.pnlSSGGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSSGGroup.Location = New System.Drawing.Point(0, 345)
        Me.pnlSSGGroup.Name = "pnlSSGGroup"
        Me.pnlSSGGroup.Size = New System.Drawing.Size(704, 303)
        Me.pnlSSGGroup.TabIndex = 4
        '
        'pnlMid
        '
        Me.pnlMid.Controls.Add(Me.btnRemoveStation)
        Me.pnlMid.Controls.Add(Me.btnAddStation)
        Me.pnlMid.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlMid.Location = New System.Drawing.Point(0, 0)
        Me.pnlMid.Name = "pnlMid"
        Me.pnlMid.Size = New System.Drawing.Size(27, 303)
        Me.pnlMid.TabIndex = 23
        '
        'btnRemoveStation
        '
        Me.btnRemoveStation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveStation.Image = CType(resources.GetObject("btnRemoveStation.Image"), System.Drawing.Image)
        Me.btnRemoveStation.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRemoveStation.Location = New System.Drawing.Point(0, 224)
        Me.btnRemoveStation.Name = "btnRemoveStation"
        Me.btnRemoveStation.Size = New System.Drawing.Size(27, 26)
        Me.btnRemoveStation.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btnRemoveStation, GenericCommManager.I18n.GetString("CTLS_REMOVES_1688"))
        '
        'btnAddStation
        '
        Me.btnAddStation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddStation.Image = CType(resources.GetObject("btnAddStation.Image"), System.Drawing.Image)
        Me.btnAddStation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddStation.Location = New System.Drawing.Point(0, 198)
        Me.btnAddStation.Name = "btnAddStation"
        Me.btnAddStation.Size = New System.Drawing.Size(27, 26)
        Me.btnAddStation.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnAddStation, GenericCommManager.I18n.GetString("CTLS_ADDSTAT_1689"))
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.pnlSSGs)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(392, 303)
        Me.pnlLeft.TabIndex = 20
        '
        'pnlSSGs
        '
        Me.pnlSSGs.Controls.Add(Me.pnlSSGContainer)
        Me.pnlSSGs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSSGs.Location = New System.Drawing.Point(0, 0)
        Me.pnlSSGs.Name = "pnlSSGs"
        Me.pnlSSGs.Size = New System.Drawing.Size(392, 303)
        Me.pnlSSGs.TabIndex = 18
        '
        'pnlSSGContainer
        '
        Me.pnlSSGContainer.Controls.Add(Me.grdSSGs)
        Me.pnlSSGContainer.Controls.Add(Me.Splitter4)
        Me.pnlSSGContainer.Controls.Add(Me.lblSSGs)
        Me.pnlSSGContainer.Controls.Add(Me.pnlSSGAddDelete)
        Me.pnlSSGContainer.Controls.Add(Me.lblssgMembers)
        Me.pnlSSGContainer.Controls.Add(Me.lvwSSGMembers)
        Me.pnlSSGContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSSGContainer.Location = New System.Drawing.Point(0, 0)
        Me.pnlSSGContainer.Name = "pnlSSGContainer"
        Me.pnlSSGContainer.Size = New System.Drawing.Size(392, 303)
        Me.pnlSSGContainer.TabIndex = 20
        '
        'grdSSGs
        '
        Me.grdSSGs.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        UltraGridBand3.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        UltraGridBand3.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdSSGs.DisplayLayout.BandsSerializer.Add(UltraGridBand3)
        Me.grdSSGs.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.grdSSGs.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.grdSSGs.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.grdSSGs.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.grdSSGs.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdSSGs.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.grdSSGs.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.[Single]
        Me.grdSSGs.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grdSSGs.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grdSSGs.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide
        Me.grdSSGs.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.grdSSGs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSSGs.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdSSGs.Location = New System.Drawing.Point(0, 22)
        Me.grdSSGs.Name = "grdSSGs"
        Me.grdSSGs.Size = New System.Drawing.Size(392, 149)
        Me.grdSSGs.TabIndex = 22
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 171)
        Me.Splitter4.MinExtra = 250
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(392, 5)
        Me.Splitter4.TabIndex = 18
        Me.Splitter4.TabStop = False
        '
        'lblSSGs
        '
        Me.lblSSGs.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblSSGs.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSSGs.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSSGs.Location = New System.Drawing.Point(0, 0)
        Me.lblSSGs.Name = "lblSSGs"
        Me.lblSSGs.Size = New System.Drawing.Size(392, 22)
        Me.lblSSGs.TabIndex = 16
        Me.lblSSGs.Text = GenericCommManager.I18n.GetString("CTLS_SSGS_1690")
        Me.lblSSGs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlSSGAddDelete
        '
        Me.pnlSSGAddDelete.Controls.Add(Me.btnAddSSG)
        Me.pnlSSGAddDelete.Controls.Add(Me.btnDelete)
        Me.pnlSSGAddDelete.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSSGAddDelete.Location = New System.Drawing.Point(0, 176)
        Me.pnlSSGAddDelete.Name = "pnlSSGAddDelete"
        Me.pnlSSGAddDelete.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlSSGAddDelete.Size = New System.Drawing.Size(392, 24)
        Me.pnlSSGAddDelete.TabIndex = 19
        '
        'btnAddSSG
        '
        Me.btnAddSSG.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnAddSSG.Location = New System.Drawing.Point(205, 1)
        Me.btnAddSSG.Name = "btnAddSSG"
        Me.btnAddSSG.Size = New System.Drawing.Size(72, 22)
        Me.btnAddSSG.TabIndex = 1
        Me.btnAddSSG.Text = GenericCommManager.I18n.GetString("CTLS_ADDSSG_1691")
        Me.btnAddSSG.Visible = False
        '
        'btnDelete
        '
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDelete.Location = New System.Drawing.Point(277, 1)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(114, 22)
        Me.btnDelete.TabIndex = 0
        Me.btnDelete.Text = GenericCommManager.I18n.GetString("CTLS_CLEARSS_1692")
        Me.ToolTip1.SetToolTip(Me.btnDelete, GenericCommManager.I18n.GetString("CTLS_CLEARSA_1693"))
        '
        'lblssgMembers
        '
        Me.lblssgMembers.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblssgMembers.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblssgMembers.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblssgMembers.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblssgMembers.Location = New System.Drawing.Point(0, 200)
        Me.lblssgMembers.Name = "lblssgMembers"
        Me.lblssgMembers.Size = New System.Drawing.Size(392, 22)
        Me.lblssgMembers.TabIndex = 0
        Me.lblssgMembers.Text = GenericCommManager.I18n.GetString("CTLS_SSGMEMB_1694")
        Me.lblssgMembers.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvwSSGMembers
        '
        Me.lvwSSGMembers.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lvwSSGMembers.HideSelection = False
        Me.lvwSSGMembers.Location = New System.Drawing.Point(0, 222)
        Me.lvwSSGMembers.Name = "lvwSSGMembers"
        Me.lvwSSGMembers.Size = New System.Drawing.Size(392, 81)
        Me.lvwSSGMembers.TabIndex = 11
        Me.lvwSSGMembers.UseCompatibleStateImageBehavior = False
        Me.lvwSSGMembers.View = System.Windows.Forms.View.List
        '
        'pnlStationDevices
        '
        Me.pnlStationDevices.Controls.Add(Me.gridStations)
        Me.pnlStationDevices.Controls.Add(Me.pnlFlow)
        Me.pnlStationDevices.Controls.Add(Me.pnlTopHeader)
        Me.pnlStationDevices.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStationDevices.Location = New System.Drawing.Point(0, 0)
        Me.pnlStationDevices.Name = "pnlStationDevices"
        Me.pnlStationDevices.Size = New System.Drawing.Size(704, 340)
        Me.pnlStationDevices.TabIndex = 18
        '
        'gridStations
        '
        Me.gridStations.Cursor = System.Windows.Forms.Cursors.Hand
        UltraGridBand1.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        UltraGridBand1.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridStations.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        appearance4.BackColor = System.Drawing.Color.Gainsboro
        Me.gridStations.DisplayLayout.EmptyRowSettings.RowAppearance = appearance4
        Me.gridStations.DisplayLayout.EmptyRowSettings.ShowEmptyRows = True
        Me.gridStations.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.gridStations.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.gridStations.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridStations.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.gridStations.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.gridStations.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.gridStations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridStations.Location = New System.Drawing.Point(0, 30)
        Me.gridStations.Name = "gridStations"
        Me.gridStations.Size = New System.Drawing.Size(704, 278)
        Me.gridStations.TabIndex = 19
        '
        'pnlFlow
        '
        Me.pnlFlow.Controls.Add(Me.pnlLock)
        Me.pnlFlow.Controls.Add(Me.Splitter2)
        Me.pnlFlow.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFlow.Location = New System.Drawing.Point(0, 308)
        Me.pnlFlow.Name = "pnlFlow"
        Me.pnlFlow.Size = New System.Drawing.Size(704, 32)
        Me.pnlFlow.TabIndex = 6
        '
        'pnlLock
        '
        Me.pnlLock.Controls.Add(Me.pnlMessage)
        Me.pnlLock.Controls.Add(Me.lblFlowColumnsStatus)
        Me.pnlLock.Controls.Add(Me.btnToggleFlowColumns)
        Me.pnlLock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLock.Location = New System.Drawing.Point(5, 0)
        Me.pnlLock.Name = "pnlLock"
        Me.pnlLock.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlLock.Size = New System.Drawing.Size(699, 32)
        Me.pnlLock.TabIndex = 27
        '
        'pnlMessage
        '
        Me.pnlMessage.Controls.Add(Me.lblFlowColumnStatusMessage)
        Me.pnlMessage.Controls.Add(Me.btnHideShowSSGs)
        Me.pnlMessage.Controls.Add(Me.lblMessageIcon)
        Me.pnlMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMessage.Location = New System.Drawing.Point(174, 2)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(523, 28)
        Me.pnlMessage.TabIndex = 6
        '
        'lblFlowColumnStatusMessage
        '
        Me.lblFlowColumnStatusMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFlowColumnStatusMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFlowColumnStatusMessage.Location = New System.Drawing.Point(32, 0)
        Me.lblFlowColumnStatusMessage.Name = "lblFlowColumnStatusMessage"
        Me.lblFlowColumnStatusMessage.Size = New System.Drawing.Size(402, 28)
        Me.lblFlowColumnStatusMessage.TabIndex = 9
        Me.lblFlowColumnStatusMessage.Text = GenericCommManager.I18n.GetString("CTLS_INDICAT_1695")
        Me.lblFlowColumnStatusMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnHideShowSSGs
        '
        Me.btnHideShowSSGs.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHideShowSSGs.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnHideShowSSGs.FlatAppearance.BorderSize = 2
        Me.btnHideShowSSGs.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
        Me.btnHideShowSSGs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideShowSSGs.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHideShowSSGs.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnHideShowSSGs.Location = New System.Drawing.Point(434, 0)
        Me.btnHideShowSSGs.Name = "btnHideShowSSGs"
        Me.btnHideShowSSGs.Size = New System.Drawing.Size(89, 28)
        Me.btnHideShowSSGs.TabIndex = 8
        Me.btnHideShowSSGs.Text = GenericCommManager.I18n.GetString("CTLS_HIDESSG_1696")
        Me.btnHideShowSSGs.UseVisualStyleBackColor = True
        '
        'lblMessageIcon
        '
        Me.lblMessageIcon.BackColor = System.Drawing.SystemColors.Control
        Me.lblMessageIcon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMessageIcon.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMessageIcon.Image = CType(resources.GetObject("lblMessageIcon.Image"), System.Drawing.Image)
        Me.lblMessageIcon.Location = New System.Drawing.Point(0, 0)
        Me.lblMessageIcon.Name = "lblMessageIcon"
        Me.lblMessageIcon.Size = New System.Drawing.Size(32, 28)
        Me.lblMessageIcon.TabIndex = 0
        '
        'lblFlowColumnsStatus
        '
        Me.lblFlowColumnsStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFlowColumnsStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFlowColumnsStatus.Location = New System.Drawing.Point(29, 2)
        Me.lblFlowColumnsStatus.Name = "lblFlowColumnsStatus"
        Me.lblFlowColumnsStatus.Size = New System.Drawing.Size(145, 28)
        Me.lblFlowColumnsStatus.TabIndex = 5
        Me.lblFlowColumnsStatus.Text = GenericCommManager.I18n.GetString("CTLS_FLOWCOL_1697")
        Me.lblFlowColumnsStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnToggleFlowColumns
        '
        Me.btnToggleFlowColumns.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnToggleFlowColumns.ImageIndex = 0
        Me.btnToggleFlowColumns.ImageList = Me.ImageList1
        Me.btnToggleFlowColumns.Location = New System.Drawing.Point(2, 2)
        Me.btnToggleFlowColumns.Name = "btnToggleFlowColumns"
        Me.btnToggleFlowColumns.Size = New System.Drawing.Size(27, 28)
        Me.btnToggleFlowColumns.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnToggleFlowColumns, GenericCommManager.I18n.GetString("CTLS_LOCKUNL_1698"))
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Location = New System.Drawing.Point(0, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 32)
        Me.Splitter2.TabIndex = 26
        Me.Splitter2.TabStop = False
        '
        'pnlTopHeader
        '
        Me.pnlTopHeader.Controls.Add(Me.pnlTopHeaderRight)
        Me.pnlTopHeader.Controls.Add(Me.Splitter1)
        Me.pnlTopHeader.Controls.Add(Me.pnlTopHeaderLeft)
        Me.pnlTopHeader.Controls.Add(Me.Splitter3)
        Me.pnlTopHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopHeader.Name = "pnlTopHeader"
        Me.pnlTopHeader.Size = New System.Drawing.Size(704, 30)
        Me.pnlTopHeader.TabIndex = 4
        '
        'pnlTopHeaderRight
        '
        Me.pnlTopHeaderRight.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pnlTopHeaderRight.Controls.Add(Me.txtStationCount)
        Me.pnlTopHeaderRight.Controls.Add(Me.lblStationCount)
        Me.pnlTopHeaderRight.Controls.Add(Me.lblTrueCount)
        Me.pnlTopHeaderRight.Controls.Add(Me.lblTrueCountValue)
        Me.pnlTopHeaderRight.Controls.Add(Me.btnGetStatus)
        Me.pnlTopHeaderRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTopHeaderRight.Location = New System.Drawing.Point(341, 0)
        Me.pnlTopHeaderRight.Name = "pnlTopHeaderRight"
        Me.pnlTopHeaderRight.Size = New System.Drawing.Size(363, 25)
        Me.pnlTopHeaderRight.TabIndex = 26
        '
        'txtStationCount
        '
        Me.txtStationCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStationCount.Location = New System.Drawing.Point(96, 2)
        Me.txtStationCount.Name = "txtStationCount"
        Me.txtStationCount.Size = New System.Drawing.Size(91, 20)
        Me.txtStationCount.TabIndex = 15
        Me.txtStationCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblStationCount
        '
        Me.lblStationCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStationCount.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblStationCount.Location = New System.Drawing.Point(24, 2)
        Me.lblStationCount.Name = "lblStationCount"
        Me.lblStationCount.Size = New System.Drawing.Size(68, 20)
        Me.lblStationCount.TabIndex = 14
        Me.lblStationCount.Text = GenericCommManager.I18n.GetString("CTLC_STATION_1290")
        Me.lblStationCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTrueCount
        '
        Me.lblTrueCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTrueCount.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblTrueCount.Location = New System.Drawing.Point(202, 2)
        Me.lblTrueCount.Name = "lblTrueCount"
        Me.lblTrueCount.Size = New System.Drawing.Size(64, 21)
        Me.lblTrueCount.TabIndex = 13
        Me.lblTrueCount.Text = GenericCommManager.I18n.GetString("CTLC_ACTUALS_1289")
        Me.lblTrueCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTrueCountValue
        '
        Me.lblTrueCountValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTrueCountValue.BackColor = System.Drawing.Color.Honeydew
        Me.lblTrueCountValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTrueCountValue.Location = New System.Drawing.Point(272, 3)
        Me.lblTrueCountValue.Name = "lblTrueCountValue"
        Me.lblTrueCountValue.Size = New System.Drawing.Size(65, 20)
        Me.lblTrueCountValue.TabIndex = 12
        Me.lblTrueCountValue.Text = "<NA>"
        Me.lblTrueCountValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnGetStatus
        '
        Me.btnGetStatus.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnGetStatus.Image = CType(resources.GetObject("btnGetStatus.Image"), System.Drawing.Image)
        Me.btnGetStatus.Location = New System.Drawing.Point(339, 0)
        Me.btnGetStatus.Name = "btnGetStatus"
        Me.btnGetStatus.Size = New System.Drawing.Size(24, 25)
        Me.btnGetStatus.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.btnGetStatus, GenericCommManager.I18n.GetString("CTLC_COMMCHE_1286"))
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Location = New System.Drawing.Point(336, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 25)
        Me.Splitter1.TabIndex = 25
        Me.Splitter1.TabStop = False
        '
        'pnlTopHeaderLeft
        '
        Me.pnlTopHeaderLeft.Controls.Add(Me.lblControllerStations)
        Me.pnlTopHeaderLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTopHeaderLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopHeaderLeft.Name = "pnlTopHeaderLeft"
        Me.pnlTopHeaderLeft.Size = New System.Drawing.Size(336, 25)
        Me.pnlTopHeaderLeft.TabIndex = 24
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter3.Enabled = False
        Me.Splitter3.Location = New System.Drawing.Point(0, 25)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(704, 5)
        Me.Splitter3.TabIndex = 23
        Me.Splitter3.TabStop = False
        '
        'lvwStations
        '
        Me.lvwStations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwStations.HideSelection = False
        Me.lvwStations.Location = New System.Drawing.Point(0, 22)
        Me.lvwStations.Name = "lvwStations"
        Me.lvwStations.Size = New System.Drawing.Size(279, 281)
        Me.lvwStations.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.lvwStations, GenericCommManager.I18n.GetString("CTLS_LISTOFS_1699"))
        Me.lvwStations.UseCompatibleStateImageBehavior = False
        Me.lvwStations.View = System.Windows.Forms.View.List
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 345)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlLeft)
        Me.SplitContainer1.Panel1MinSize = 380
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlRt)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlMid)
        Me.SplitContainer1.Size = New System.Drawing.Size(704, 303)
        Me.SplitContainer1.SplitterDistance = 392
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 19
        '
        'pnlRt
        '
        Me.pnlRt.Controls.Add(Me.lvwStations)
        Me.pnlRt.Controls.Add(Me.lblAvailableStations)
        Me.pnlRt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRt.Location = New System.Drawing.Point(27, 0)
        Me.pnlRt.Name = "pnlRt"
        Me.pnlRt.Size = New System.Drawing.Size(279, 303)
        Me.pnlRt.TabIndex = 25
        '
        'lblAvailableStations
        '
        Me.lblAvailableStations.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblAvailableStations.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAvailableStations.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAvailableStations.Location = New System.Drawing.Point(0, 0)
        Me.lblAvailableStations.Name = "lblAvailableStations"
        Me.lblAvailableStations.Size = New System.Drawing.Size(279, 22)
        Me.lblAvailableStations.TabIndex = 12
        Me.lblAvailableStations.Text = GenericCommManager.I18n.GetString("CTLS_AVAILAB_1700")
        Me.lblAvailableStations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctlStationSettings
        '
        Me.ultraGroupBoxCustom1.Controls.Add(Me.SplitContainer1)
        Me.ultraGroupBoxCustom1.Controls.Add(Me.pnlSSGGroup)
        Me.ultraGroupBoxCustom1.Controls.Add(Me.sptMid)
        Me.ultraGroupBoxCustom1.Controls.Add(Me.pnlStationDevices)
        Me.Controls.Add(Me.ultraGroupBoxCustom1)
        Me.Name = "ctlStationSettings"
        Me.Size = New System.Drawing.Size(704, 648)
        Me.pnlMid.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlSSGs.ResumeLayout(False)
        Me.pnlSSGContainer.ResumeLayout(False)
        CType(Me.grdSSGs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSSGAddDelete.ResumeLayout(False)
        Me.pnlStationDevices.ResumeLayout(False)
        CType(Me.gridStations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFlow.ResumeLayout(False)
        Me.pnlLock.ResumeLayout(False)
        Me.pnlMessage.ResumeLayout(False)
        Me.pnlTopHeader.ResumeLayout(False)
        Me.pnlTopHeaderRight.ResumeLayout(False)
        Me.pnlTopHeaderRight.PerformLayout()
        Me.pnlTopHeaderLeft.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlRt.ResumeLayout(False)
        Me.ultraGroupBoxCustom1.ResumeLayout(False)
        Me.ultraGroupBoxCustom1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
