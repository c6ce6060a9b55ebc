Partial Class ctlHomeScreenStatusPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlHomeScreenStatusPanel))
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlBottomMiddle = New System.Windows.Forms.Panel
        Me.pnlRetrieve = New System.Windows.Forms.Panel
        Me.lblLastRetrieve = New System.Windows.Forms.Label
        Me.pnlLastComm = New System.Windows.Forms.Panel
        Me.lblLastComm = New System.Windows.Forms.Label
        Me.spl4 = New System.Windows.Forms.Splitter
        Me.pnlBottomRightMain = New System.Windows.Forms.Panel
        Me.pnlLastET = New System.Windows.Forms.Panel
        Me.lblMisc1 = New System.Windows.Forms.Label
        Me.pnlBottomRight = New System.Windows.Forms.Panel
        Me.CtlCommEnabled1 = New RenvaVio.ctlCommEnabled
        Me.spl3 = New System.Windows.Forms.Splitter
        Me.pnlBottomLeft = New System.Windows.Forms.Panel
        Me.pnlLastFlow = New System.Windows.Forms.Panel
        Me.pnlLastFlowTop = New System.Windows.Forms.Panel
        Me.lblLastFlow = New System.Windows.Forms.Label
        Me.pnlActiveStations = New System.Windows.Forms.Panel
        Me.lblActiveStations = New System.Windows.Forms.Label
        Me.splHorizontal = New System.Windows.Forms.Splitter
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlToolbar = New System.Windows.Forms.Panel
        Me.tbarMain = New System.Windows.Forms.ToolStrip
        Me.tbarBtnRetrieveMode = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbarBtnGetAlarmsStatus = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tbarBtnGetETRain = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tbarBtnSyncHistory = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.tbarBtnViewLastActivity = New System.Windows.Forms.ToolStripButton
        Me.tbarBtnViewETSources = New System.Windows.Forms.ToolStripButton
        Me.tbarBtnViewStationLog = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.pnlSelectedObjectProperties = New System.Windows.Forms.Panel
        Me.pnlSelectedSiteOrController = New System.Windows.Forms.Panel
        Me.lblProp1 = New System.Windows.Forms.Label
        Me.spl2 = New System.Windows.Forms.Splitter
        Me.lblProp2 = New System.Windows.Forms.Label
        Me.spl1 = New System.Windows.Forms.Splitter
        Me.pnlSelectedObject = New System.Windows.Forms.Panel
        Me.lblSelectedObjectValue = New System.Windows.Forms.Label
        Me.lblSelectedObject = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlBottom.SuspendLayout()
        Me.pnlBottomMiddle.SuspendLayout()
        Me.pnlRetrieve.SuspendLayout()
        Me.pnlLastComm.SuspendLayout()
        Me.pnlBottomRightMain.SuspendLayout()
        Me.pnlLastET.SuspendLayout()
        Me.pnlBottomRight.SuspendLayout()
        Me.pnlBottomLeft.SuspendLayout()
        Me.pnlLastFlow.SuspendLayout()
        Me.pnlLastFlowTop.SuspendLayout()
        Me.pnlActiveStations.SuspendLayout()
        Me.pnlToolbar.SuspendLayout()
        Me.tbarMain.SuspendLayout()
        Me.pnlSelectedObjectProperties.SuspendLayout()
        Me.pnlSelectedSiteOrController.SuspendLayout()
        Me.pnlSelectedObject.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.pnlBottomMiddle)
        Me.pnlBottom.Controls.Add(Me.spl4)
        Me.pnlBottom.Controls.Add(Me.pnlBottomRightMain)
        Me.pnlBottom.Controls.Add(Me.spl3)
        Me.pnlBottom.Controls.Add(Me.pnlBottomLeft)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, -17)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(824, 52)
        Me.pnlBottom.TabIndex = 3
        Me.pnlBottom.Visible = False
        '
        'pnlBottomMiddle
        '
        Me.pnlBottomMiddle.Controls.Add(Me.pnlRetrieve)
        Me.pnlBottomMiddle.Controls.Add(Me.pnlLastComm)
        Me.pnlBottomMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottomMiddle.Location = New System.Drawing.Point(202, 0)
        Me.pnlBottomMiddle.Name = "pnlBottomMiddle"
        Me.pnlBottomMiddle.Size = New System.Drawing.Size(394, 52)
        Me.pnlBottomMiddle.TabIndex = 10
        '
        'pnlRetrieve
        '
        Me.pnlRetrieve.Controls.Add(Me.lblLastRetrieve)
        Me.pnlRetrieve.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRetrieve.Location = New System.Drawing.Point(0, 26)
        Me.pnlRetrieve.Name = "pnlRetrieve"
        Me.pnlRetrieve.Size = New System.Drawing.Size(394, 26)
        Me.pnlRetrieve.TabIndex = 4
        '
        'lblLastRetrieve
        '
        Me.lblLastRetrieve.BackColor = System.Drawing.Color.Honeydew
        Me.lblLastRetrieve.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLastRetrieve.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLastRetrieve.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLastRetrieve.Location = New System.Drawing.Point(0, 0)
        Me.lblLastRetrieve.Name = "lblLastRetrieve"
        Me.lblLastRetrieve.Size = New System.Drawing.Size(394, 26)
        Me.lblLastRetrieve.TabIndex = 11
        Me.lblLastRetrieve.Text = "CTLH_LASTRET_1528 CTLC_NA_2149"
        Me.lblLastRetrieve.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlLastComm
        '
        Me.pnlLastComm.Controls.Add(Me.lblLastComm)
        Me.pnlLastComm.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLastComm.Location = New System.Drawing.Point(0, 0)
        Me.pnlLastComm.Name = "pnlLastComm"
        Me.pnlLastComm.Size = New System.Drawing.Size(394, 26)
        Me.pnlLastComm.TabIndex = 3
        '
        'lblLastComm
        '
        Me.lblLastComm.BackColor = System.Drawing.Color.Honeydew
        Me.lblLastComm.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLastComm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLastComm.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLastComm.Location = New System.Drawing.Point(0, 0)
        Me.lblLastComm.Name = "lblLastComm"
        Me.lblLastComm.Size = New System.Drawing.Size(394, 26)
        Me.lblLastComm.TabIndex = 10
        Me.lblLastComm.Text = "CTLH_LASTCOM_1503"
        Me.lblLastComm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spl4
        '
        Me.spl4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.spl4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spl4.Dock = System.Windows.Forms.DockStyle.Right
        Me.spl4.Enabled = False
        Me.spl4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.spl4.Location = New System.Drawing.Point(596, 0)
        Me.spl4.MinExtra = 200
        Me.spl4.MinSize = 223
        Me.spl4.Name = "spl4"
        Me.spl4.Size = New System.Drawing.Size(5, 52)
        Me.spl4.TabIndex = 9
        Me.spl4.TabStop = False
        '
        'pnlBottomRightMain
        '
        Me.pnlBottomRightMain.Controls.Add(Me.pnlLastET)
        Me.pnlBottomRightMain.Controls.Add(Me.pnlBottomRight)
        Me.pnlBottomRightMain.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlBottomRightMain.Location = New System.Drawing.Point(601, 0)
        Me.pnlBottomRightMain.Name = "pnlBottomRightMain"
        Me.pnlBottomRightMain.Size = New System.Drawing.Size(223, 52)
        Me.pnlBottomRightMain.TabIndex = 8
        '
        'pnlLastET
        '
        Me.pnlLastET.Controls.Add(Me.lblMisc1)
        Me.pnlLastET.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLastET.Location = New System.Drawing.Point(0, 0)
        Me.pnlLastET.Name = "pnlLastET"
        Me.pnlLastET.Size = New System.Drawing.Size(223, 26)
        Me.pnlLastET.TabIndex = 8
        '
        'lblMisc1
        '
        Me.lblMisc1.BackColor = System.Drawing.Color.Honeydew
        Me.lblMisc1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMisc1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMisc1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMisc1.Location = New System.Drawing.Point(0, 0)
        Me.lblMisc1.Name = "lblMisc1"
        Me.lblMisc1.Size = New System.Drawing.Size(223, 26)
        Me.lblMisc1.TabIndex = 10
        Me.lblMisc1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBottomRight
        '
        Me.pnlBottomRight.Controls.Add(Me.CtlCommEnabled1)
        Me.pnlBottomRight.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomRight.Location = New System.Drawing.Point(0, 26)
        Me.pnlBottomRight.Name = "pnlBottomRight"
        Me.pnlBottomRight.Size = New System.Drawing.Size(223, 26)
        Me.pnlBottomRight.TabIndex = 7
        '
        'CtlCommEnabled1
        '
        Me.CtlCommEnabled1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlCommEnabled1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlCommEnabled1.Location = New System.Drawing.Point(0, 0)
        Me.CtlCommEnabled1.Name = "CtlCommEnabled1"
        Me.CtlCommEnabled1.SelectedObject = Nothing
        Me.CtlCommEnabled1.Size = New System.Drawing.Size(223, 26)
        Me.CtlCommEnabled1.TabIndex = 0
        '
        'spl3
        '
        Me.spl3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.spl3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spl3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.spl3.Location = New System.Drawing.Point(197, 0)
        Me.spl3.MinExtra = 100
        Me.spl3.MinSize = 203
        Me.spl3.Name = "spl3"
        Me.spl3.Size = New System.Drawing.Size(5, 52)
        Me.spl3.TabIndex = 3
        Me.spl3.TabStop = False
        '
        'pnlBottomLeft
        '
        Me.pnlBottomLeft.Controls.Add(Me.pnlLastFlow)
        Me.pnlBottomLeft.Controls.Add(Me.pnlActiveStations)
        Me.pnlBottomLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBottomLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlBottomLeft.Name = "pnlBottomLeft"
        Me.pnlBottomLeft.Size = New System.Drawing.Size(197, 52)
        Me.pnlBottomLeft.TabIndex = 2
        '
        'pnlLastFlow
        '
        Me.pnlLastFlow.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLastFlow.Controls.Add(Me.pnlLastFlowTop)
        Me.pnlLastFlow.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLastFlow.Location = New System.Drawing.Point(0, 26)
        Me.pnlLastFlow.Name = "pnlLastFlow"
        Me.pnlLastFlow.Size = New System.Drawing.Size(197, 26)
        Me.pnlLastFlow.TabIndex = 5
        '
        'pnlLastFlowTop
        '
        Me.pnlLastFlowTop.Controls.Add(Me.lblLastFlow)
        Me.pnlLastFlowTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLastFlowTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlLastFlowTop.Name = "pnlLastFlowTop"
        Me.pnlLastFlowTop.Size = New System.Drawing.Size(197, 26)
        Me.pnlLastFlowTop.TabIndex = 4
        '
        'lblLastFlow
        '
        Me.lblLastFlow.BackColor = System.Drawing.Color.Silver
        Me.lblLastFlow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLastFlow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLastFlow.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLastFlow.Location = New System.Drawing.Point(0, 0)
        Me.lblLastFlow.Name = "lblLastFlow"
        Me.lblLastFlow.Size = New System.Drawing.Size(197, 26)
        Me.lblLastFlow.TabIndex = 6
        Me.lblLastFlow.Text = "CTLH_LASTFLO_1527 CTLC_NA_2149"
        Me.lblLastFlow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlActiveStations
        '
        Me.pnlActiveStations.Controls.Add(Me.lblActiveStations)
        Me.pnlActiveStations.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlActiveStations.Location = New System.Drawing.Point(0, 0)
        Me.pnlActiveStations.Name = "pnlActiveStations"
        Me.pnlActiveStations.Size = New System.Drawing.Size(197, 26)
        Me.pnlActiveStations.TabIndex = 4
        '
        'lblActiveStations
        '
        Me.lblActiveStations.BackColor = System.Drawing.Color.Silver
        Me.lblActiveStations.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblActiveStations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblActiveStations.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblActiveStations.Location = New System.Drawing.Point(0, 0)
        Me.lblActiveStations.Name = "lblActiveStations"
        Me.lblActiveStations.Size = New System.Drawing.Size(197, 26)
        Me.lblActiveStations.TabIndex = 7
        Me.lblActiveStations.Text = "CTLH_ACTIVES_1525 CTLC_NA_2149"
        Me.lblActiveStations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'splHorizontal
        '
        Me.splHorizontal.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splHorizontal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splHorizontal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splHorizontal.Enabled = False
        Me.splHorizontal.Location = New System.Drawing.Point(0, -21)
        Me.splHorizontal.Name = "splHorizontal"
        Me.splHorizontal.Size = New System.Drawing.Size(824, 4)
        Me.splHorizontal.TabIndex = 4
        Me.splHorizontal.TabStop = False
        '
        'pnlToolbar
        '
        Me.pnlToolbar.Controls.Add(Me.tbarMain)
        Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.Size = New System.Drawing.Size(824, 36)
        Me.pnlToolbar.TabIndex = 10
        '
        'tbarMain
        '
        Me.tbarMain.AutoSize = False
        Me.tbarMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbarBtnRetrieveMode, Me.ToolStripSeparator1, Me.tbarBtnGetAlarmsStatus, Me.ToolStripSeparator2, Me.tbarBtnGetETRain, Me.ToolStripSeparator3, Me.tbarBtnSyncHistory, Me.ToolStripSeparator6, Me.tbarBtnViewLastActivity, Me.tbarBtnViewETSources, Me.tbarBtnViewStationLog, Me.ToolStripSeparator4})
        Me.tbarMain.Location = New System.Drawing.Point(0, 0)
        Me.tbarMain.Name = "tbarMain"
        Me.tbarMain.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.tbarMain.Size = New System.Drawing.Size(824, 33)
        Me.tbarMain.TabIndex = 0
        Me.tbarMain.Text = "ToolStrip1"
        '
        'tbarBtnRetrieveMode
        '
        Me.tbarBtnRetrieveMode.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbarBtnRetrieveMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbarBtnRetrieveMode.Image = CType(resources.GetObject("tbarBtnRetrieveMode.Image"), System.Drawing.Image)
        Me.tbarBtnRetrieveMode.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbarBtnRetrieveMode.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbarBtnRetrieveMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnRetrieveMode.Name = "tbarBtnRetrieveMode"
        Me.tbarBtnRetrieveMode.Size = New System.Drawing.Size(163, 30)
        Me.tbarBtnRetrieveMode.Text = "CTLH_RETRIEV_1506"
        Me.tbarBtnRetrieveMode.ToolTipText = "CTLH_ENTERRE_1507"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 33)
        '
        'tbarBtnGetAlarmsStatus
        '
        Me.tbarBtnGetAlarmsStatus.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbarBtnGetAlarmsStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbarBtnGetAlarmsStatus.Image = CType(resources.GetObject("tbarBtnGetAlarmsStatus.Image"), System.Drawing.Image)
        Me.tbarBtnGetAlarmsStatus.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbarBtnGetAlarmsStatus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnGetAlarmsStatus.Name = "tbarBtnGetAlarmsStatus"
        Me.tbarBtnGetAlarmsStatus.Size = New System.Drawing.Size(166, 30)
        Me.tbarBtnGetAlarmsStatus.Text = "CTLH_GETALAR_1508"
        Me.tbarBtnGetAlarmsStatus.ToolTipText = "CTLH_GETALAR_1508"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 33)
        '
        'tbarBtnGetETRain
        '
        Me.tbarBtnGetETRain.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbarBtnGetETRain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbarBtnGetETRain.Image = CType(resources.GetObject("tbarBtnGetETRain.Image"), System.Drawing.Image)
        Me.tbarBtnGetETRain.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbarBtnGetETRain.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnGetETRain.Name = "tbarBtnGetETRain"
        Me.tbarBtnGetETRain.Size = New System.Drawing.Size(176, 30)
        Me.tbarBtnGetETRain.Text = "CTLE_GETETRA_1406"
        Me.tbarBtnGetETRain.ToolTipText = "CTLH_GETCURR_1509"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 33)
        '
        'tbarBtnSyncHistory
        '
        Me.tbarBtnSyncHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbarBtnSyncHistory.Image = CType(resources.GetObject("tbarBtnSyncHistory.Image"), System.Drawing.Image)
        Me.tbarBtnSyncHistory.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbarBtnSyncHistory.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnSyncHistory.Name = "tbarBtnSyncHistory"
        Me.tbarBtnSyncHistory.Size = New System.Drawing.Size(28, 30)
        Me.tbarBtnSyncHistory.Text = "ToolStripButton1"
        Me.tbarBtnSyncHistory.ToolTipText = "CTLH_VIEWCOM_1511"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 33)
        '
        'tbarBtnViewLastActivity
        '
        Me.tbarBtnViewLastActivity.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbarBtnViewLastActivity.Image = CType(resources.GetObject("tbarBtnViewLastActivity.Image"), System.Drawing.Image)
        Me.tbarBtnViewLastActivity.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbarBtnViewLastActivity.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnViewLastActivity.Name = "tbarBtnViewLastActivity"
        Me.tbarBtnViewLastActivity.Size = New System.Drawing.Size(28, 30)
        Me.tbarBtnViewLastActivity.Text = "ToolStripButton1"
        Me.tbarBtnViewLastActivity.ToolTipText = "CTLH_VIEWLAS_1512"
        Me.tbarBtnViewLastActivity.Visible = False
        '
        'tbarBtnViewETSources
        '
        Me.tbarBtnViewETSources.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbarBtnViewETSources.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbarBtnViewETSources.Image = CType(resources.GetObject("tbarBtnViewETSources.Image"), System.Drawing.Image)
        Me.tbarBtnViewETSources.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbarBtnViewETSources.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnViewETSources.Name = "tbarBtnViewETSources"
        Me.tbarBtnViewETSources.Size = New System.Drawing.Size(178, 30)
        Me.tbarBtnViewETSources.Text = "CTLH_SOURCES_1513"
        Me.tbarBtnViewETSources.ToolTipText = "CTLH_VIEWETS_1514"
        '
        'tbarBtnViewStationLog
        '
        Me.tbarBtnViewStationLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbarBtnViewStationLog.Image = CType(resources.GetObject("tbarBtnViewStationLog.Image"), System.Drawing.Image)
        Me.tbarBtnViewStationLog.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbarBtnViewStationLog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbarBtnViewStationLog.Name = "tbarBtnViewStationLog"
        Me.tbarBtnViewStationLog.Size = New System.Drawing.Size(154, 20)
        Me.tbarBtnViewStationLog.Text = "CTLE_STATION_1403"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 33)
        '
        'pnlSelectedObjectProperties
        '
        Me.pnlSelectedObjectProperties.Controls.Add(Me.pnlSelectedSiteOrController)
        Me.pnlSelectedObjectProperties.Controls.Add(Me.spl1)
        Me.pnlSelectedObjectProperties.Controls.Add(Me.pnlSelectedObject)
        Me.pnlSelectedObjectProperties.Controls.Add(Me.Splitter1)
        Me.pnlSelectedObjectProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSelectedObjectProperties.Location = New System.Drawing.Point(0, 36)
        Me.pnlSelectedObjectProperties.Name = "pnlSelectedObjectProperties"
        Me.pnlSelectedObjectProperties.Size = New System.Drawing.Size(824, 28)
        Me.pnlSelectedObjectProperties.TabIndex = 11
        Me.pnlSelectedObjectProperties.Visible = False
        '
        'pnlSelectedSiteOrController
        '
        Me.pnlSelectedSiteOrController.Controls.Add(Me.lblProp1)
        Me.pnlSelectedSiteOrController.Controls.Add(Me.spl2)
        Me.pnlSelectedSiteOrController.Controls.Add(Me.lblProp2)
        Me.pnlSelectedSiteOrController.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSelectedSiteOrController.Location = New System.Drawing.Point(245, 4)
        Me.pnlSelectedSiteOrController.Name = "pnlSelectedSiteOrController"
        Me.pnlSelectedSiteOrController.Size = New System.Drawing.Size(579, 24)
        Me.pnlSelectedSiteOrController.TabIndex = 17
        '
        'lblProp1
        '
        Me.lblProp1.BackColor = System.Drawing.Color.Lavender
        Me.lblProp1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProp1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProp1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProp1.Location = New System.Drawing.Point(0, 0)
        Me.lblProp1.Name = "lblProp1"
        Me.lblProp1.Size = New System.Drawing.Size(319, 24)
        Me.lblProp1.TabIndex = 21
        Me.lblProp1.Text = "CTLH_COMTYPE_1515"
        Me.lblProp1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spl2
        '
        Me.spl2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.spl2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spl2.Dock = System.Windows.Forms.DockStyle.Right
        Me.spl2.Enabled = False
        Me.spl2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.spl2.Location = New System.Drawing.Point(319, 0)
        Me.spl2.MinExtra = 200
        Me.spl2.MinSize = 255
        Me.spl2.Name = "spl2"
        Me.spl2.Size = New System.Drawing.Size(5, 24)
        Me.spl2.TabIndex = 20
        Me.spl2.TabStop = False
        '
        'lblProp2
        '
        Me.lblProp2.BackColor = System.Drawing.Color.Lavender
        Me.lblProp2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProp2.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblProp2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProp2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProp2.Location = New System.Drawing.Point(324, 0)
        Me.lblProp2.Name = "lblProp2"
        Me.lblProp2.Size = New System.Drawing.Size(255, 24)
        Me.lblProp2.TabIndex = 19
        Me.lblProp2.Text = "CTLH_CONTROL_1520 <01>"
        Me.lblProp2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'spl1
        '
        Me.spl1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.spl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spl1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.spl1.Location = New System.Drawing.Point(240, 4)
        Me.spl1.MinExtra = 100
        Me.spl1.MinSize = 240
        Me.spl1.Name = "spl1"
        Me.spl1.Size = New System.Drawing.Size(5, 24)
        Me.spl1.TabIndex = 16
        Me.spl1.TabStop = False
        '
        'pnlSelectedObject
        '
        Me.pnlSelectedObject.Controls.Add(Me.lblSelectedObjectValue)
        Me.pnlSelectedObject.Controls.Add(Me.lblSelectedObject)
        Me.pnlSelectedObject.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSelectedObject.Location = New System.Drawing.Point(0, 4)
        Me.pnlSelectedObject.Name = "pnlSelectedObject"
        Me.pnlSelectedObject.Size = New System.Drawing.Size(240, 24)
        Me.pnlSelectedObject.TabIndex = 13
        '
        'lblSelectedObjectValue
        '
        Me.lblSelectedObjectValue.BackColor = System.Drawing.Color.Lavender
        Me.lblSelectedObjectValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSelectedObjectValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSelectedObjectValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedObjectValue.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelectedObjectValue.Location = New System.Drawing.Point(70, 0)
        Me.lblSelectedObjectValue.Name = "lblSelectedObjectValue"
        Me.lblSelectedObjectValue.Size = New System.Drawing.Size(170, 24)
        Me.lblSelectedObjectValue.TabIndex = 15
        Me.lblSelectedObjectValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSelectedObject
        '
        Me.lblSelectedObject.BackColor = System.Drawing.Color.Silver
        Me.lblSelectedObject.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSelectedObject.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSelectedObject.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelectedObject.Location = New System.Drawing.Point(0, 0)
        Me.lblSelectedObject.Name = "lblSelectedObject"
        Me.lblSelectedObject.Size = New System.Drawing.Size(70, 24)
        Me.lblSelectedObject.TabIndex = 13
        Me.lblSelectedObject.Text = "CTLH_SELECTE_1517"
        Me.lblSelectedObject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Enabled = False
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(824, 4)
        Me.Splitter1.TabIndex = 9
        Me.Splitter1.TabStop = False
        '
        'ctlHomeScreenStatusPanel
        '
        Me.Controls.Add(Me.pnlSelectedObjectProperties)
        Me.Controls.Add(Me.pnlToolbar)
        Me.Controls.Add(Me.splHorizontal)
        Me.Controls.Add(Me.pnlBottom)
        Me.Name = "ctlHomeScreenStatusPanel"
        Me.Size = New System.Drawing.Size(824, 35)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottomMiddle.ResumeLayout(False)
        Me.pnlRetrieve.ResumeLayout(False)
        Me.pnlLastComm.ResumeLayout(False)
        Me.pnlBottomRightMain.ResumeLayout(False)
        Me.pnlLastET.ResumeLayout(False)
        Me.pnlBottomRight.ResumeLayout(False)
        Me.pnlBottomLeft.ResumeLayout(False)
        Me.pnlLastFlow.ResumeLayout(False)
        Me.pnlLastFlowTop.ResumeLayout(False)
        Me.pnlActiveStations.ResumeLayout(False)
        Me.pnlToolbar.ResumeLayout(False)
        Me.tbarMain.ResumeLayout(False)
        Me.tbarMain.PerformLayout()
        Me.pnlSelectedObjectProperties.ResumeLayout(False)
        Me.pnlSelectedSiteOrController.ResumeLayout(False)
        Me.pnlSelectedObject.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents spl3 As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottomLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlLastFlow As System.Windows.Forms.Panel
    Friend WithEvents pnlLastFlowTop As System.Windows.Forms.Panel
    Friend WithEvents lblLastFlow As System.Windows.Forms.Label
    Friend WithEvents pnlActiveStations As System.Windows.Forms.Panel
    Friend WithEvents lblActiveStations As System.Windows.Forms.Label
    Friend WithEvents splHorizontal As System.Windows.Forms.Splitter
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents tbarMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tbarBtnRetrieveMode As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbarBtnGetAlarmsStatus As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbarBtnGetETRain As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbarBtnSyncHistory As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbarBtnViewLastActivity As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlBottomRight As System.Windows.Forms.Panel
    Friend WithEvents pnlSelectedObjectProperties As System.Windows.Forms.Panel
    Friend WithEvents pnlSelectedSiteOrController As System.Windows.Forms.Panel
    Friend WithEvents lblProp1 As System.Windows.Forms.Label
    Friend WithEvents spl2 As System.Windows.Forms.Splitter
    Friend WithEvents lblProp2 As System.Windows.Forms.Label
    Friend WithEvents spl1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlSelectedObject As System.Windows.Forms.Panel
    Friend WithEvents lblSelectedObjectValue As System.Windows.Forms.Label
    Friend WithEvents lblSelectedObject As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents tbarBtnViewETSources As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbarBtnViewStationLog As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CtlCommEnabled1 As RenvaVio.ctlCommEnabled
    Friend WithEvents pnlBottomMiddle As System.Windows.Forms.Panel
    Friend WithEvents pnlRetrieve As System.Windows.Forms.Panel
    Friend WithEvents lblLastRetrieve As System.Windows.Forms.Label
    Friend WithEvents pnlLastComm As System.Windows.Forms.Panel
    Friend WithEvents lblLastComm As System.Windows.Forms.Label
    Friend WithEvents spl4 As System.Windows.Forms.Splitter
    Friend WithEvents pnlLastET As System.Windows.Forms.Panel
    Friend WithEvents lblMisc1 As System.Windows.Forms.Label
    Friend WithEvents pnlBottomRightMain As System.Windows.Forms.Panel

End Class
