Imports IMSCore
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlRetrievedControllerInfo
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents CtlControllerGlobals1 As ctlControllerGlobals
    Friend WithEvents SplitContainer1 As ctlFlickerFreeSplitContainer
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents Label11 As System.Windows.Forms.Label

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlBottom As ctlFlickerFreePanel
    Friend WithEvents pnlControllerInfo As ctlFlickerFreePanel
    Friend WithEvents pnlControllerProperties As ctlFlickerFreePanel
    Friend WithEvents pnlPropertyDisplayContainer As ctlFlickerFreePanel
    Friend WithEvents pnlDisplayArea As ctlFlickerFreePanel
    Friend WithEvents pnlContactInfo As ctlFlickerFreePanel
    Friend WithEvents pnlProgramNames As ctlFlickerFreePanel
    Friend WithEvents pnlStationParameters As ctlFlickerFreePanel
    Friend WithEvents pnlSSGParameters As ctlFlickerFreePanel
    Friend WithEvents pnlPMVOperation As ctlFlickerFreePanel
    Friend WithEvents pnlProgramHeader As ctlFlickerFreePanel
    Friend WithEvents pnlCustomManuals As ctlFlickerFreePanel
    Friend WithEvents CtlRetrievedProgramHeaders1 As ctlRetrievedProgramHeaders
    Friend WithEvents lblViewedObject As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlRetrievedControllerInfo))
        Me.lblSelectedObjectHeader = New System.Windows.Forms.Label()
        Me.pnlTopRight = New ctlFlickerFreePanel()
        Me.pnlHeader = New ctlFlickerFreePanel()
        Me.pnlGlobals = New ctlFlickerFreePanel()
        Me.pnlOtherGlobals = New ctlFlickerFreePanel()
        Me.CtlProgramHeader1 = New ctlProgramHeader()
        Me.lblGlobals = New System.Windows.Forms.Label()
        Me.pnlBottom = New ctlFlickerFreePanel()
        Me.pnlBottomRight = New ctlFlickerFreePanel()
        Me.lblCurrentViewValue = New System.Windows.Forms.Label()
        Me.lblCurrentView = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnPerformRetrieve = New System.Windows.Forms.Button()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.pnlBottomLeft = New ctlFlickerFreePanel()
        Me.btnToggleView = New System.Windows.Forms.Button()
        Me.pbxNormalMode = New System.Windows.Forms.PictureBox()
        Me.pbxRetrieveMode = New System.Windows.Forms.PictureBox()
        Me.pnlControllerInfo = New ctlFlickerFreePanel()
        Me.pnlPropertyDisplayContainer = New ctlFlickerFreePanel()
        Me.pnlDisplayArea = New ctlFlickerFreePanel()
        Me.pnlPMVOperation = New ctlFlickerFreePanel()
        Me.CtlPMVSettings1 = New ctlPMVSettings()
        Me.pnlCustomManuals = New ctlFlickerFreePanel()
        Me.CtlcustomManuals1 = New ctlcustomManualRules()
        Me.pnlEmptyController = New ctlFlickerFreePanel()
        Me.CtlNoDataToDisplay1 = New ctlNoDataToDisplay()
        Me.pnlProgramNames = New ctlFlickerFreePanel()
        Me.pnlProgramNameValues = New ctlFlickerFreePanel()
        Me.pnlProgramNamesEmpty = New ctlFlickerFreePanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.pnlProgNamesCol2 = New ctlFlickerFreePanel()
        Me.txtProgName6 = New System.Windows.Forms.TextBox()
        Me.txtProgName5 = New System.Windows.Forms.TextBox()
        Me.txtProgName4 = New System.Windows.Forms.TextBox()
        Me.txtProgName3 = New System.Windows.Forms.TextBox()
        Me.txtProgName2 = New System.Windows.Forms.TextBox()
        Me.txtProgName1 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.pnlProgramNamesCol1 = New ctlFlickerFreePanel()
        Me.lblProgramName6 = New System.Windows.Forms.Label()
        Me.lblProgramName5 = New System.Windows.Forms.Label()
        Me.lblProgramName4 = New System.Windows.Forms.Label()
        Me.lblProgramName3 = New System.Windows.Forms.Label()
        Me.lblProgramName2 = New System.Windows.Forms.Label()
        Me.lblProgramName1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlContactInfo = New ctlFlickerFreePanel()
        Me.pnlContactInfoContainer = New ctlFlickerFreePanel()
        Me.pnlCIEmpty = New ctlFlickerFreePanel()
        Me.lblCIEmpty4 = New System.Windows.Forms.Label()
        Me.lblCIEmpty3 = New System.Windows.Forms.Label()
        Me.lblCIEmpty2 = New System.Windows.Forms.Label()
        Me.lblCIEmpty1 = New System.Windows.Forms.Label()
        Me.lblCIEmptyHeader = New System.Windows.Forms.Label()
        Me.pnlCIMiddle = New ctlFlickerFreePanel()
        Me.txtContactInfo4 = New System.Windows.Forms.TextBox()
        Me.txtContactInfo3 = New System.Windows.Forms.TextBox()
        Me.txtContactInfo2 = New System.Windows.Forms.TextBox()
        Me.txtContactInfo1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlCILeft = New ctlFlickerFreePanel()
        Me.lblLine4 = New System.Windows.Forms.Label()
        Me.lblLine3 = New System.Windows.Forms.Label()
        Me.lblLine2 = New System.Windows.Forms.Label()
        Me.lblLine1 = New System.Windows.Forms.Label()
        Me.lblLinesHeader = New System.Windows.Forms.Label()
        Me.pnlFlowAndClickSensors = New ctlFlickerFreePanel()
        Me.CtlACCSensor1 = New ctlACCSensor()
        Me.pnlRuntimes = New ctlFlickerFreePanel()
        Me.CtlRuntimes1 = New ctlRuntimes()
        Me.pnlStationParameters = New ctlFlickerFreePanel()
        Me.CtlStationSettings1 = New ctlStationSettings()
        Me.pnlProgramHeader = New ctlFlickerFreePanel()
        Me.CtlRetrievedProgramHeaders1 = New ctlRetrievedProgramHeaders()
        Me.pnlSSGParameters = New ctlFlickerFreePanel()
        Me.lblViewedObject = New System.Windows.Forms.Label()
        Me.pnlControllerProperties = New ctlFlickerFreePanel()
        Me.SplitContainer1 = New ctlFlickerFreeSplitContainer()
        Me.CtlLeftTreeview1 = New ctlLeftTreeview()
        Me.Splitter4 = New System.Windows.Forms.Splitter()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CtlControllerGlobals1 = New ctlControllerGlobals()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Splitter5 = New System.Windows.Forms.Splitter()
        Me.pnlLeft = New ctlFlickerFreePanel()
        Me.Splitter6 = New System.Windows.Forms.Splitter()
        Me.lblSystem = New System.Windows.Forms.Label()
        Me.pnlRight = New ctlFlickerFreePanel()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.splLeftRight = New System.Windows.Forms.Splitter()
        Me.pnlTopRight.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.pnlGlobals.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlBottomRight.SuspendLayout()
        Me.pnlBottomLeft.SuspendLayout()
        CType(Me.pbxNormalMode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxRetrieveMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlControllerInfo.SuspendLayout()
        Me.pnlPropertyDisplayContainer.SuspendLayout()
        Me.pnlDisplayArea.SuspendLayout()
        Me.pnlPMVOperation.SuspendLayout()
        Me.pnlCustomManuals.SuspendLayout()
        Me.pnlEmptyController.SuspendLayout()
        Me.pnlProgramNames.SuspendLayout()
        Me.pnlProgramNameValues.SuspendLayout()
        Me.pnlProgramNamesEmpty.SuspendLayout()
        Me.pnlProgNamesCol2.SuspendLayout()
        Me.pnlProgramNamesCol1.SuspendLayout()
        Me.pnlContactInfo.SuspendLayout()
        Me.pnlContactInfoContainer.SuspendLayout()
        Me.pnlCIEmpty.SuspendLayout()
        Me.pnlCIMiddle.SuspendLayout()
        Me.pnlCILeft.SuspendLayout()
        Me.pnlFlowAndClickSensors.SuspendLayout()
        Me.pnlRuntimes.SuspendLayout()
        Me.pnlStationParameters.SuspendLayout()
        Me.pnlProgramHeader.SuspendLayout()
        Me.pnlControllerProperties.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSelectedObjectHeader
        '
        Me.lblSelectedObjectHeader.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblSelectedObjectHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSelectedObjectHeader.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedObjectHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelectedObjectHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblSelectedObjectHeader.Name = "lblSelectedObjectHeader"
        Me.lblSelectedObjectHeader.Size = New System.Drawing.Size(1032, 26)
        Me.lblSelectedObjectHeader.TabIndex = 19
        Me.lblSelectedObjectHeader.Text = GenericCommManager.I18n.GetString("CTLR_RETRIEV_1605")
        Me.lblSelectedObjectHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlTopRight
        '
        Me.pnlTopRight.Controls.Add(Me.pnlHeader)
        Me.pnlTopRight.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopRight.Location = New System.Drawing.Point(2, 2)
        Me.pnlTopRight.Name = "pnlTopRight"
        Me.pnlTopRight.Size = New System.Drawing.Size(796, 148)
        Me.pnlTopRight.TabIndex = 20
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHeader.Controls.Add(Me.pnlGlobals)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(796, 148)
        Me.pnlHeader.TabIndex = 27
        '
        'pnlGlobals
        '
        Me.pnlGlobals.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlGlobals.Controls.Add(Me.pnlOtherGlobals)
        Me.pnlGlobals.Controls.Add(Me.CtlProgramHeader1)
        Me.pnlGlobals.Controls.Add(Me.lblGlobals)
        Me.pnlGlobals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGlobals.Location = New System.Drawing.Point(0, 0)
        Me.pnlGlobals.Name = "pnlGlobals"
        Me.pnlGlobals.Size = New System.Drawing.Size(796, 148)
        Me.pnlGlobals.TabIndex = 30
        '
        'pnlOtherGlobals
        '
        Me.pnlOtherGlobals.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlOtherGlobals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOtherGlobals.Location = New System.Drawing.Point(0, 147)
        Me.pnlOtherGlobals.Name = "pnlOtherGlobals"
        Me.pnlOtherGlobals.Size = New System.Drawing.Size(794, 0)
        Me.pnlOtherGlobals.TabIndex = 25
        '
        'CtlProgramHeader1
        '
        Me.CtlProgramHeader1.Controller = Nothing
        Me.CtlProgramHeader1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlProgramHeader1.Loaded = False
        Me.CtlProgramHeader1.Location = New System.Drawing.Point(0, 21)
        Me.CtlProgramHeader1.Name = "CtlProgramHeader1"
        Me.CtlProgramHeader1.Size = New System.Drawing.Size(794, 126)
        Me.CtlProgramHeader1.TabIndex = 24
        '
        'lblGlobals
        '
        Me.lblGlobals.BackColor = System.Drawing.Color.SlateGray
        Me.lblGlobals.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGlobals.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblGlobals.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGlobals.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGlobals.Location = New System.Drawing.Point(0, 0)
        Me.lblGlobals.Name = "lblGlobals"
        Me.lblGlobals.Size = New System.Drawing.Size(794, 21)
        Me.lblGlobals.TabIndex = 22
        Me.lblGlobals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlBottom
        '
        Me.pnlBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBottom.Controls.Add(Me.pnlBottomRight)
        Me.pnlBottom.Controls.Add(Me.Splitter3)
        Me.pnlBottom.Controls.Add(Me.pnlBottomLeft)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 912)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(1032, 40)
        Me.pnlBottom.TabIndex = 22
        '
        'pnlBottomRight
        '
        Me.pnlBottomRight.Controls.Add(Me.lblCurrentViewValue)
        Me.pnlBottomRight.Controls.Add(Me.lblCurrentView)
        Me.pnlBottomRight.Controls.Add(Me.btnSave)
        Me.pnlBottomRight.Controls.Add(Me.btnClear)
        Me.pnlBottomRight.Controls.Add(Me.btnExit)
        Me.pnlBottomRight.Controls.Add(Me.btnPerformRetrieve)
        Me.pnlBottomRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottomRight.Location = New System.Drawing.Point(237, 0)
        Me.pnlBottomRight.Name = "pnlBottomRight"
        Me.pnlBottomRight.Size = New System.Drawing.Size(793, 38)
        Me.pnlBottomRight.TabIndex = 5
        '
        'lblCurrentViewValue
        '
        Me.lblCurrentViewValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentViewValue.BackColor = System.Drawing.Color.Lavender
        Me.lblCurrentViewValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCurrentViewValue.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentViewValue.Location = New System.Drawing.Point(227, 3)
        Me.lblCurrentViewValue.Name = "lblCurrentViewValue"
        Me.lblCurrentViewValue.Size = New System.Drawing.Size(192, 32)
        Me.lblCurrentViewValue.TabIndex = 2
        Me.lblCurrentViewValue.Text = GenericCommManager.I18n.GetString("CTLR_ACTIVEC_1606")
        Me.lblCurrentViewValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCurrentView
        '
        Me.lblCurrentView.BackColor = System.Drawing.Color.Lavender
        Me.lblCurrentView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCurrentView.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentView.Location = New System.Drawing.Point(151, 3)
        Me.lblCurrentView.Name = "lblCurrentView"
        Me.lblCurrentView.Size = New System.Drawing.Size(76, 32)
        Me.lblCurrentView.TabIndex = 1
        Me.lblCurrentView.Text = GenericCommManager.I18n.GetString("CTLR_VIEW_1607")
        Me.lblCurrentView.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Enabled = False
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnSave.Location = New System.Drawing.Point(549, 3)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(150, 34)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = GenericCommManager.I18n.GetString("CTLR_SAVERET_1608")
        Me.ToolTip1.SetToolTip(Me.btnSave, GenericCommManager.I18n.GetString("CTLR_SAVERET_1609"))
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Enabled = False
        Me.btnClear.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.Location = New System.Drawing.Point(419, 3)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(130, 34)
        Me.btnClear.TabIndex = 0
        Me.btnClear.Text = GenericCommManager.I18n.GetString("CTLR_CLEARRE_1610")
        Me.ToolTip1.SetToolTip(Me.btnClear, GenericCommManager.I18n.GetString("CTLR_THISWIL_1611"))
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 9.75!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(687, 3)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(115, 34)
        Me.btnExit.TabIndex = 0
        Me.btnExit.Text = GenericCommManager.I18n.GetString("CTLR_EXITSCR_1612")
        Me.ToolTip1.SetToolTip(Me.btnExit, GenericCommManager.I18n.GetString("CTLR_EXITRET_1613"))
        '
        'btnPerformRetrieve
        '
        Me.btnPerformRetrieve.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPerformRetrieve.Enabled = False
        Me.btnPerformRetrieve.Image = CType(resources.GetObject("btnPerformRetrieve.Image"), System.Drawing.Image)
        Me.btnPerformRetrieve.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPerformRetrieve.Location = New System.Drawing.Point(3, 3)
        Me.btnPerformRetrieve.Name = "btnPerformRetrieve"
        Me.btnPerformRetrieve.Size = New System.Drawing.Size(146, 34)
        Me.btnPerformRetrieve.TabIndex = 0
        Me.btnPerformRetrieve.Text = GenericCommManager.I18n.GetString("CTLR_RETRIEV_1614")
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter3.Location = New System.Drawing.Point(232, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(5, 38)
        Me.Splitter3.TabIndex = 2
        Me.Splitter3.TabStop = False
        '
        'pnlBottomLeft
        '
        Me.pnlBottomLeft.Controls.Add(Me.btnToggleView)
        Me.pnlBottomLeft.Controls.Add(Me.pbxNormalMode)
        Me.pnlBottomLeft.Controls.Add(Me.pbxRetrieveMode)
        Me.pnlBottomLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBottomLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlBottomLeft.Name = "pnlBottomLeft"
        Me.pnlBottomLeft.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlBottomLeft.Size = New System.Drawing.Size(232, 38)
        Me.pnlBottomLeft.TabIndex = 1
        '
        'btnToggleView
        '
        Me.btnToggleView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnToggleView.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnToggleView.Location = New System.Drawing.Point(66, 2)
        Me.btnToggleView.Name = "btnToggleView"
        Me.btnToggleView.Size = New System.Drawing.Size(164, 34)
        Me.btnToggleView.TabIndex = 36
        Me.btnToggleView.Text = GenericCommManager.I18n.GetString("CTLR_TOGGLEV_1615")
        '
        'pbxNormalMode
        '
        Me.pbxNormalMode.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pbxNormalMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbxNormalMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.pbxNormalMode.Image = CType(resources.GetObject("pbxNormalMode.Image"), System.Drawing.Image)
        Me.pbxNormalMode.Location = New System.Drawing.Point(34, 2)
        Me.pbxNormalMode.Name = "pbxNormalMode"
        Me.pbxNormalMode.Size = New System.Drawing.Size(32, 34)
        Me.pbxNormalMode.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbxNormalMode.TabIndex = 35
        Me.pbxNormalMode.TabStop = False
        '
        'pbxRetrieveMode
        '
        Me.pbxRetrieveMode.BackColor = System.Drawing.Color.LightGreen
        Me.pbxRetrieveMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbxRetrieveMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.pbxRetrieveMode.Image = CType(resources.GetObject("pbxRetrieveMode.Image"), System.Drawing.Image)
        Me.pbxRetrieveMode.Location = New System.Drawing.Point(2, 2)
        Me.pbxRetrieveMode.Name = "pbxRetrieveMode"
        Me.pbxRetrieveMode.Size = New System.Drawing.Size(32, 34)
        Me.pbxRetrieveMode.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbxRetrieveMode.TabIndex = 34
        Me.pbxRetrieveMode.TabStop = False
        Me.pbxRetrieveMode.Visible = False
        '
        'pnlControllerInfo
        '
        Me.pnlControllerInfo.Controls.Add(Me.pnlPropertyDisplayContainer)
        Me.pnlControllerInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlControllerInfo.Location = New System.Drawing.Point(2, 154)
        Me.pnlControllerInfo.Name = "pnlControllerInfo"
        Me.pnlControllerInfo.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlControllerInfo.Size = New System.Drawing.Size(796, 726)
        Me.pnlControllerInfo.TabIndex = 23
        '
        'pnlPropertyDisplayContainer
        '
        Me.pnlPropertyDisplayContainer.Controls.Add(Me.pnlDisplayArea)
        Me.pnlPropertyDisplayContainer.Controls.Add(Me.lblViewedObject)
        Me.pnlPropertyDisplayContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPropertyDisplayContainer.Location = New System.Drawing.Point(5, 5)
        Me.pnlPropertyDisplayContainer.Name = "pnlPropertyDisplayContainer"
        Me.pnlPropertyDisplayContainer.Size = New System.Drawing.Size(786, 716)
        Me.pnlPropertyDisplayContainer.TabIndex = 2
        '
        'pnlDisplayArea
        '
        Me.pnlDisplayArea.BackColor = System.Drawing.SystemColors.Control
        Me.pnlDisplayArea.Controls.Add(Me.pnlPMVOperation)
        Me.pnlDisplayArea.Controls.Add(Me.pnlCustomManuals)
        Me.pnlDisplayArea.Controls.Add(Me.pnlEmptyController)
        Me.pnlDisplayArea.Controls.Add(Me.pnlProgramNames)
        Me.pnlDisplayArea.Controls.Add(Me.pnlContactInfo)
        Me.pnlDisplayArea.Controls.Add(Me.pnlFlowAndClickSensors)
        Me.pnlDisplayArea.Controls.Add(Me.pnlRuntimes)
        Me.pnlDisplayArea.Controls.Add(Me.pnlStationParameters)
        Me.pnlDisplayArea.Controls.Add(Me.pnlProgramHeader)
        Me.pnlDisplayArea.Controls.Add(Me.pnlSSGParameters)
        Me.pnlDisplayArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDisplayArea.Location = New System.Drawing.Point(0, 21)
        Me.pnlDisplayArea.Name = "pnlDisplayArea"
        Me.pnlDisplayArea.Size = New System.Drawing.Size(786, 695)
        Me.pnlDisplayArea.TabIndex = 22
        '
        'pnlPMVOperation
        '
        Me.pnlPMVOperation.BackColor = System.Drawing.SystemColors.Control
        Me.pnlPMVOperation.Controls.Add(Me.CtlPMVSettings1)
        Me.pnlPMVOperation.Location = New System.Drawing.Point(8, 80)
        Me.pnlPMVOperation.Name = "pnlPMVOperation"
        Me.pnlPMVOperation.Size = New System.Drawing.Size(432, 152)
        Me.pnlPMVOperation.TabIndex = 4
        '
        'CtlPMVSettings1
        '
        Me.CtlPMVSettings1.Controller = Nothing
        Me.CtlPMVSettings1.Location = New System.Drawing.Point(8, 8)
        Me.CtlPMVSettings1.Name = "CtlPMVSettings1"
        Me.CtlPMVSettings1.Size = New System.Drawing.Size(392, 69)
        Me.CtlPMVSettings1.TabIndex = 0
        '
        'pnlCustomManuals
        '
        Me.pnlCustomManuals.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCustomManuals.Controls.Add(Me.CtlcustomManuals1)
        Me.pnlCustomManuals.Location = New System.Drawing.Point(184, 152)
        Me.pnlCustomManuals.Name = "pnlCustomManuals"
        Me.pnlCustomManuals.Size = New System.Drawing.Size(344, 224)
        Me.pnlCustomManuals.TabIndex = 10
        '
        'CtlcustomManuals1
        '
        Me.CtlcustomManuals1.Controller = Nothing
        Me.CtlcustomManuals1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlcustomManuals1.Location = New System.Drawing.Point(0, 0)
        Me.CtlcustomManuals1.Name = "CtlcustomManuals1"
        Me.CtlcustomManuals1.Size = New System.Drawing.Size(344, 224)
        Me.CtlcustomManuals1.TabIndex = 0
        '
        'pnlEmptyController
        '
        Me.pnlEmptyController.Controls.Add(Me.CtlNoDataToDisplay1)
        Me.pnlEmptyController.Location = New System.Drawing.Point(0, 55)
        Me.pnlEmptyController.Name = "pnlEmptyController"
        Me.pnlEmptyController.Size = New System.Drawing.Size(408, 248)
        Me.pnlEmptyController.TabIndex = 12
        '
        'CtlNoDataToDisplay1
        '
        Me.CtlNoDataToDisplay1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CtlNoDataToDisplay1.Location = New System.Drawing.Point(81, 96)
        Me.CtlNoDataToDisplay1.Name = "CtlNoDataToDisplay1"
        Me.CtlNoDataToDisplay1.Size = New System.Drawing.Size(256, 64)
        Me.CtlNoDataToDisplay1.TabIndex = 0
        '
        'pnlProgramNames
        '
        Me.pnlProgramNames.BackColor = System.Drawing.SystemColors.Control
        Me.pnlProgramNames.Controls.Add(Me.pnlProgramNameValues)
        Me.pnlProgramNames.Location = New System.Drawing.Point(96, 8)
        Me.pnlProgramNames.Name = "pnlProgramNames"
        Me.pnlProgramNames.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlProgramNames.Size = New System.Drawing.Size(448, 240)
        Me.pnlProgramNames.TabIndex = 1
        '
        'pnlProgramNameValues
        '
        Me.pnlProgramNameValues.Controls.Add(Me.pnlProgramNamesEmpty)
        Me.pnlProgramNameValues.Controls.Add(Me.pnlProgNamesCol2)
        Me.pnlProgramNameValues.Controls.Add(Me.pnlProgramNamesCol1)
        Me.pnlProgramNameValues.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProgramNameValues.Location = New System.Drawing.Point(2, 2)
        Me.pnlProgramNameValues.Name = "pnlProgramNameValues"
        Me.pnlProgramNameValues.Size = New System.Drawing.Size(444, 236)
        Me.pnlProgramNameValues.TabIndex = 0
        '
        'pnlProgramNamesEmpty
        '
        Me.pnlProgramNamesEmpty.Controls.Add(Me.Label3)
        Me.pnlProgramNamesEmpty.Controls.Add(Me.Label4)
        Me.pnlProgramNamesEmpty.Controls.Add(Me.Label5)
        Me.pnlProgramNamesEmpty.Controls.Add(Me.Label6)
        Me.pnlProgramNamesEmpty.Controls.Add(Me.Label8)
        Me.pnlProgramNamesEmpty.Controls.Add(Me.Label9)
        Me.pnlProgramNamesEmpty.Controls.Add(Me.Label10)
        Me.pnlProgramNamesEmpty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProgramNamesEmpty.Location = New System.Drawing.Point(320, 0)
        Me.pnlProgramNamesEmpty.Name = "pnlProgramNamesEmpty"
        Me.pnlProgramNamesEmpty.Size = New System.Drawing.Size(124, 236)
        Me.pnlProgramNamesEmpty.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Gainsboro
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(0, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 21)
        Me.Label3.TabIndex = 28
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Gainsboro
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(0, 105)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(124, 21)
        Me.Label4.TabIndex = 27
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Gainsboro
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(0, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(124, 21)
        Me.Label5.TabIndex = 26
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Gainsboro
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(0, 63)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 21)
        Me.Label6.TabIndex = 25
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Gainsboro
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(0, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(124, 21)
        Me.Label8.TabIndex = 24
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Gainsboro
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(0, 21)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(124, 21)
        Me.Label9.TabIndex = 23
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Silver
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label10.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(124, 21)
        Me.Label10.TabIndex = 22
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlProgNamesCol2
        '
        Me.pnlProgNamesCol2.Controls.Add(Me.txtProgName6)
        Me.pnlProgNamesCol2.Controls.Add(Me.txtProgName5)
        Me.pnlProgNamesCol2.Controls.Add(Me.txtProgName4)
        Me.pnlProgNamesCol2.Controls.Add(Me.txtProgName3)
        Me.pnlProgNamesCol2.Controls.Add(Me.txtProgName2)
        Me.pnlProgNamesCol2.Controls.Add(Me.txtProgName1)
        Me.pnlProgNamesCol2.Controls.Add(Me.Label7)
        Me.pnlProgNamesCol2.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlProgNamesCol2.Location = New System.Drawing.Point(128, 0)
        Me.pnlProgNamesCol2.Name = "pnlProgNamesCol2"
        Me.pnlProgNamesCol2.Size = New System.Drawing.Size(192, 236)
        Me.pnlProgNamesCol2.TabIndex = 1
        '
        'txtProgName6
        '
        Me.txtProgName6.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgName6.Location = New System.Drawing.Point(0, 126)
        Me.txtProgName6.Multiline = True
        Me.txtProgName6.Name = "txtProgName6"
        Me.txtProgName6.Size = New System.Drawing.Size(192, 21)
        Me.txtProgName6.TabIndex = 29
        '
        'txtProgName5
        '
        Me.txtProgName5.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgName5.Location = New System.Drawing.Point(0, 105)
        Me.txtProgName5.Multiline = True
        Me.txtProgName5.Name = "txtProgName5"
        Me.txtProgName5.Size = New System.Drawing.Size(192, 21)
        Me.txtProgName5.TabIndex = 28
        '
        'txtProgName4
        '
        Me.txtProgName4.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgName4.Location = New System.Drawing.Point(0, 84)
        Me.txtProgName4.Multiline = True
        Me.txtProgName4.Name = "txtProgName4"
        Me.txtProgName4.Size = New System.Drawing.Size(192, 21)
        Me.txtProgName4.TabIndex = 27
        '
        'txtProgName3
        '
        Me.txtProgName3.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgName3.Location = New System.Drawing.Point(0, 63)
        Me.txtProgName3.Multiline = True
        Me.txtProgName3.Name = "txtProgName3"
        Me.txtProgName3.Size = New System.Drawing.Size(192, 21)
        Me.txtProgName3.TabIndex = 26
        '
        'txtProgName2
        '
        Me.txtProgName2.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgName2.Location = New System.Drawing.Point(0, 42)
        Me.txtProgName2.Multiline = True
        Me.txtProgName2.Name = "txtProgName2"
        Me.txtProgName2.Size = New System.Drawing.Size(192, 21)
        Me.txtProgName2.TabIndex = 25
        '
        'txtProgName1
        '
        Me.txtProgName1.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtProgName1.Location = New System.Drawing.Point(0, 21)
        Me.txtProgName1.Multiline = True
        Me.txtProgName1.Name = "txtProgName1"
        Me.txtProgName1.Size = New System.Drawing.Size(192, 21)
        Me.txtProgName1.TabIndex = 24
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Silver
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label7.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(192, 21)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = GenericCommManager.I18n.GetString("FRMC_NAME_294")
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlProgramNamesCol1
        '
        Me.pnlProgramNamesCol1.Controls.Add(Me.lblProgramName6)
        Me.pnlProgramNamesCol1.Controls.Add(Me.lblProgramName5)
        Me.pnlProgramNamesCol1.Controls.Add(Me.lblProgramName4)
        Me.pnlProgramNamesCol1.Controls.Add(Me.lblProgramName3)
        Me.pnlProgramNamesCol1.Controls.Add(Me.lblProgramName2)
        Me.pnlProgramNamesCol1.Controls.Add(Me.lblProgramName1)
        Me.pnlProgramNamesCol1.Controls.Add(Me.Label1)
        Me.pnlProgramNamesCol1.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlProgramNamesCol1.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgramNamesCol1.Name = "pnlProgramNamesCol1"
        Me.pnlProgramNamesCol1.Size = New System.Drawing.Size(128, 236)
        Me.pnlProgramNamesCol1.TabIndex = 0
        '
        'lblProgramName6
        '
        Me.lblProgramName6.BackColor = System.Drawing.Color.White
        Me.lblProgramName6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgramName6.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramName6.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramName6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgramName6.Location = New System.Drawing.Point(0, 126)
        Me.lblProgramName6.Name = "lblProgramName6"
        Me.lblProgramName6.Size = New System.Drawing.Size(128, 21)
        Me.lblProgramName6.TabIndex = 28
        Me.lblProgramName6.Text = GenericCommManager.I18n.GetString("CTLR_PROGRAM_1616")
        Me.lblProgramName6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProgramName5
        '
        Me.lblProgramName5.BackColor = System.Drawing.Color.White
        Me.lblProgramName5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgramName5.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramName5.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramName5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgramName5.Location = New System.Drawing.Point(0, 105)
        Me.lblProgramName5.Name = "lblProgramName5"
        Me.lblProgramName5.Size = New System.Drawing.Size(128, 21)
        Me.lblProgramName5.TabIndex = 27
        Me.lblProgramName5.Text = GenericCommManager.I18n.GetString("CTLR_PROGRAM_1617")
        Me.lblProgramName5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProgramName4
        '
        Me.lblProgramName4.BackColor = System.Drawing.Color.White
        Me.lblProgramName4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgramName4.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramName4.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramName4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgramName4.Location = New System.Drawing.Point(0, 84)
        Me.lblProgramName4.Name = "lblProgramName4"
        Me.lblProgramName4.Size = New System.Drawing.Size(128, 21)
        Me.lblProgramName4.TabIndex = 26
        Me.lblProgramName4.Text = GenericCommManager.I18n.GetString("CTLR_PROGRAM_1618")
        Me.lblProgramName4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProgramName3
        '
        Me.lblProgramName3.BackColor = System.Drawing.Color.White
        Me.lblProgramName3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgramName3.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramName3.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramName3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgramName3.Location = New System.Drawing.Point(0, 63)
        Me.lblProgramName3.Name = "lblProgramName3"
        Me.lblProgramName3.Size = New System.Drawing.Size(128, 21)
        Me.lblProgramName3.TabIndex = 25
        Me.lblProgramName3.Text = GenericCommManager.I18n.GetString("CTLR_PROGRAM_1619")
        Me.lblProgramName3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProgramName2
        '
        Me.lblProgramName2.BackColor = System.Drawing.Color.White
        Me.lblProgramName2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgramName2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramName2.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramName2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgramName2.Location = New System.Drawing.Point(0, 42)
        Me.lblProgramName2.Name = "lblProgramName2"
        Me.lblProgramName2.Size = New System.Drawing.Size(128, 21)
        Me.lblProgramName2.TabIndex = 24
        Me.lblProgramName2.Text = GenericCommManager.I18n.GetString("CTLR_PROGRAM_1620")
        Me.lblProgramName2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProgramName1
        '
        Me.lblProgramName1.BackColor = System.Drawing.Color.White
        Me.lblProgramName1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProgramName1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProgramName1.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_REGULAR"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramName1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProgramName1.Location = New System.Drawing.Point(0, 21)
        Me.lblProgramName1.Name = "lblProgramName1"
        Me.lblProgramName1.Size = New System.Drawing.Size(128, 21)
        Me.lblProgramName1.TabIndex = 23
        Me.lblProgramName1.Text = GenericCommManager.I18n.GetString("CTLR_PROGRAM_1621")
        Me.lblProgramName1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Silver
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 21)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = GenericCommManager.I18n.GetString("CTLR_PROGRAM_1622")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlContactInfo
        '
        Me.pnlContactInfo.BackColor = System.Drawing.SystemColors.Control
        Me.pnlContactInfo.Controls.Add(Me.pnlContactInfoContainer)
        Me.pnlContactInfo.Location = New System.Drawing.Point(0, 25)
        Me.pnlContactInfo.Name = "pnlContactInfo"
        Me.pnlContactInfo.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlContactInfo.Size = New System.Drawing.Size(552, 200)
        Me.pnlContactInfo.TabIndex = 0
        Me.pnlContactInfo.Visible = False
        '
        'pnlContactInfoContainer
        '
        Me.pnlContactInfoContainer.Controls.Add(Me.pnlCIEmpty)
        Me.pnlContactInfoContainer.Controls.Add(Me.pnlCIMiddle)
        Me.pnlContactInfoContainer.Controls.Add(Me.pnlCILeft)
        Me.pnlContactInfoContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContactInfoContainer.Location = New System.Drawing.Point(2, 2)
        Me.pnlContactInfoContainer.Name = "pnlContactInfoContainer"
        Me.pnlContactInfoContainer.Size = New System.Drawing.Size(548, 196)
        Me.pnlContactInfoContainer.TabIndex = 29
        '
        'pnlCIEmpty
        '
        Me.pnlCIEmpty.Controls.Add(Me.lblCIEmpty4)
        Me.pnlCIEmpty.Controls.Add(Me.lblCIEmpty3)
        Me.pnlCIEmpty.Controls.Add(Me.lblCIEmpty2)
        Me.pnlCIEmpty.Controls.Add(Me.lblCIEmpty1)
        Me.pnlCIEmpty.Controls.Add(Me.lblCIEmptyHeader)
        Me.pnlCIEmpty.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCIEmpty.Location = New System.Drawing.Point(336, 0)
        Me.pnlCIEmpty.Name = "pnlCIEmpty"
        Me.pnlCIEmpty.Size = New System.Drawing.Size(212, 196)
        Me.pnlCIEmpty.TabIndex = 36
        '
        'lblCIEmpty4
        '
        Me.lblCIEmpty4.BackColor = System.Drawing.Color.Gainsboro
        Me.lblCIEmpty4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCIEmpty4.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCIEmpty4.Location = New System.Drawing.Point(0, 81)
        Me.lblCIEmpty4.Name = "lblCIEmpty4"
        Me.lblCIEmpty4.Size = New System.Drawing.Size(212, 20)
        Me.lblCIEmpty4.TabIndex = 35
        Me.lblCIEmpty4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCIEmpty3
        '
        Me.lblCIEmpty3.BackColor = System.Drawing.Color.Gainsboro
        Me.lblCIEmpty3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCIEmpty3.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCIEmpty3.Location = New System.Drawing.Point(0, 61)
        Me.lblCIEmpty3.Name = "lblCIEmpty3"
        Me.lblCIEmpty3.Size = New System.Drawing.Size(212, 20)
        Me.lblCIEmpty3.TabIndex = 34
        Me.lblCIEmpty3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCIEmpty2
        '
        Me.lblCIEmpty2.BackColor = System.Drawing.Color.Gainsboro
        Me.lblCIEmpty2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCIEmpty2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCIEmpty2.Location = New System.Drawing.Point(0, 41)
        Me.lblCIEmpty2.Name = "lblCIEmpty2"
        Me.lblCIEmpty2.Size = New System.Drawing.Size(212, 20)
        Me.lblCIEmpty2.TabIndex = 33
        Me.lblCIEmpty2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCIEmpty1
        '
        Me.lblCIEmpty1.BackColor = System.Drawing.Color.Gainsboro
        Me.lblCIEmpty1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCIEmpty1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCIEmpty1.Location = New System.Drawing.Point(0, 21)
        Me.lblCIEmpty1.Name = "lblCIEmpty1"
        Me.lblCIEmpty1.Size = New System.Drawing.Size(212, 20)
        Me.lblCIEmpty1.TabIndex = 32
        Me.lblCIEmpty1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCIEmptyHeader
        '
        Me.lblCIEmptyHeader.BackColor = System.Drawing.Color.Silver
        Me.lblCIEmptyHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCIEmptyHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCIEmptyHeader.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCIEmptyHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCIEmptyHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblCIEmptyHeader.Name = "lblCIEmptyHeader"
        Me.lblCIEmptyHeader.Size = New System.Drawing.Size(212, 21)
        Me.lblCIEmptyHeader.TabIndex = 31
        Me.lblCIEmptyHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlCIMiddle
        '
        Me.pnlCIMiddle.Controls.Add(Me.txtContactInfo4)
        Me.pnlCIMiddle.Controls.Add(Me.txtContactInfo3)
        Me.pnlCIMiddle.Controls.Add(Me.txtContactInfo2)
        Me.pnlCIMiddle.Controls.Add(Me.txtContactInfo1)
        Me.pnlCIMiddle.Controls.Add(Me.Label2)
        Me.pnlCIMiddle.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCIMiddle.Location = New System.Drawing.Point(104, 0)
        Me.pnlCIMiddle.Name = "pnlCIMiddle"
        Me.pnlCIMiddle.Size = New System.Drawing.Size(232, 196)
        Me.pnlCIMiddle.TabIndex = 35
        '
        'txtContactInfo4
        '
        Me.txtContactInfo4.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtContactInfo4.Location = New System.Drawing.Point(0, 81)
        Me.txtContactInfo4.Name = "txtContactInfo4"
        Me.txtContactInfo4.Size = New System.Drawing.Size(232, 20)
        Me.txtContactInfo4.TabIndex = 29
        Me.txtContactInfo4.Tag = "4"
        Me.txtContactInfo4.Text = "VENDOR.EXAMPLE"
        '
        'txtContactInfo3
        '
        Me.txtContactInfo3.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtContactInfo3.Location = New System.Drawing.Point(0, 61)
        Me.txtContactInfo3.Name = "txtContactInfo3"
        Me.txtContactInfo3.Size = New System.Drawing.Size(232, 20)
        Me.txtContactInfo3.TabIndex = 28
        Me.txtContactInfo3.Tag = "3"
        Me.txtContactInfo3.Text = "1-800-555-0100"
        '
        'txtContactInfo2
        '
        Me.txtContactInfo2.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtContactInfo2.Location = New System.Drawing.Point(0, 41)
        Me.txtContactInfo2.Name = "txtContactInfo2"
        Me.txtContactInfo2.Size = New System.Drawing.Size(232, 20)
        Me.txtContactInfo2.TabIndex = 27
        Me.txtContactInfo2.Tag = "2"
        Me.txtContactInfo2.Text = GenericCommManager.I18n.GetString("CTLR_SANMARC_1623")
        '
        'txtContactInfo1
        '
        Me.txtContactInfo1.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtContactInfo1.Location = New System.Drawing.Point(0, 21)
        Me.txtContactInfo1.Name = "txtContactInfo1"
        Me.txtContactInfo1.Size = New System.Drawing.Size(232, 20)
        Me.txtContactInfo1.TabIndex = 26
        Me.txtContactInfo1.Tag = "1"
        Me.txtContactInfo1.Text = GenericCommManager.I18n.GetString("CTLR_HUNTERI_1624")
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Silver
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(232, 21)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = GenericCommManager.I18n.GetString("FRMA_VALUE_859")
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlCILeft
        '
        Me.pnlCILeft.Controls.Add(Me.lblLine4)
        Me.pnlCILeft.Controls.Add(Me.lblLine3)
        Me.pnlCILeft.Controls.Add(Me.lblLine2)
        Me.pnlCILeft.Controls.Add(Me.lblLine1)
        Me.pnlCILeft.Controls.Add(Me.lblLinesHeader)
        Me.pnlCILeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCILeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlCILeft.Name = "pnlCILeft"
        Me.pnlCILeft.Size = New System.Drawing.Size(104, 196)
        Me.pnlCILeft.TabIndex = 33
        '
        'lblLine4
        '
        Me.lblLine4.BackColor = System.Drawing.Color.White
        Me.lblLine4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLine4.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLine4.Location = New System.Drawing.Point(0, 81)
        Me.lblLine4.Name = "lblLine4"
        Me.lblLine4.Size = New System.Drawing.Size(104, 20)
        Me.lblLine4.TabIndex = 35
        Me.lblLine4.Text = GenericCommManager.I18n.GetString("CTLC_LINE4_1319")
        Me.lblLine4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLine3
        '
        Me.lblLine3.BackColor = System.Drawing.Color.White
        Me.lblLine3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLine3.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLine3.Location = New System.Drawing.Point(0, 61)
        Me.lblLine3.Name = "lblLine3"
        Me.lblLine3.Size = New System.Drawing.Size(104, 20)
        Me.lblLine3.TabIndex = 34
        Me.lblLine3.Text = GenericCommManager.I18n.GetString("CTLC_LINE3_1320")
        Me.lblLine3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLine2
        '
        Me.lblLine2.BackColor = System.Drawing.Color.White
        Me.lblLine2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLine2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLine2.Location = New System.Drawing.Point(0, 41)
        Me.lblLine2.Name = "lblLine2"
        Me.lblLine2.Size = New System.Drawing.Size(104, 20)
        Me.lblLine2.TabIndex = 33
        Me.lblLine2.Text = GenericCommManager.I18n.GetString("CTLC_LINE2_1321")
        Me.lblLine2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLine1
        '
        Me.lblLine1.BackColor = System.Drawing.Color.White
        Me.lblLine1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLine1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLine1.Location = New System.Drawing.Point(0, 21)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(104, 20)
        Me.lblLine1.TabIndex = 32
        Me.lblLine1.Text = GenericCommManager.I18n.GetString("CTLC_LINE1_1322")
        Me.lblLine1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLinesHeader
        '
        Me.lblLinesHeader.BackColor = System.Drawing.Color.Silver
        Me.lblLinesHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLinesHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLinesHeader.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLinesHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLinesHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblLinesHeader.Name = "lblLinesHeader"
        Me.lblLinesHeader.Size = New System.Drawing.Size(104, 21)
        Me.lblLinesHeader.TabIndex = 31
        Me.lblLinesHeader.Text = GenericCommManager.I18n.GetString("CTLR_LINES_1625")
        Me.lblLinesHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlFlowAndClickSensors
        '
        Me.pnlFlowAndClickSensors.Controls.Add(Me.CtlACCSensor1)
        Me.pnlFlowAndClickSensors.Location = New System.Drawing.Point(0, 0)
        Me.pnlFlowAndClickSensors.Name = "pnlFlowAndClickSensors"
        Me.pnlFlowAndClickSensors.Size = New System.Drawing.Size(424, 512)
        Me.pnlFlowAndClickSensors.TabIndex = 11
        '
        'CtlACCSensor1
        '
        Me.CtlACCSensor1.Controller = Nothing
        Me.CtlACCSensor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlACCSensor1.Location = New System.Drawing.Point(0, 0)
        Me.CtlACCSensor1.Name = "CtlACCSensor1"
        Me.CtlACCSensor1.Size = New System.Drawing.Size(424, 512)
        Me.CtlACCSensor1.TabIndex = 0
        '
        'pnlRuntimes
        '
        Me.pnlRuntimes.BackColor = System.Drawing.SystemColors.Control
        Me.pnlRuntimes.Controls.Add(Me.CtlRuntimes1)
        Me.pnlRuntimes.Location = New System.Drawing.Point(48, 24)
        Me.pnlRuntimes.Name = "pnlRuntimes"
        Me.pnlRuntimes.Size = New System.Drawing.Size(336, 296)
        Me.pnlRuntimes.TabIndex = 9
        '
        'CtlRuntimes1
        '
        Me.CtlRuntimes1.Controller = Nothing
        Me.CtlRuntimes1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlRuntimes1.Location = New System.Drawing.Point(0, 0)
        Me.CtlRuntimes1.Name = "CtlRuntimes1"
        Me.CtlRuntimes1.ShowCycleAndSoak = True
        Me.CtlRuntimes1.Size = New System.Drawing.Size(336, 296)
        Me.CtlRuntimes1.TabIndex = 0
        '
        'pnlStationParameters
        '
        Me.pnlStationParameters.BackColor = System.Drawing.SystemColors.Control
        Me.pnlStationParameters.Controls.Add(Me.CtlStationSettings1)
        Me.pnlStationParameters.Location = New System.Drawing.Point(184, 8)
        Me.pnlStationParameters.Name = "pnlStationParameters"
        Me.pnlStationParameters.Size = New System.Drawing.Size(192, 112)
        Me.pnlStationParameters.TabIndex = 2
        '
        'CtlStationSettings1
        '
        Me.CtlStationSettings1.Controller = Nothing
        Me.CtlStationSettings1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStationSettings1.Location = New System.Drawing.Point(0, 0)
        Me.CtlStationSettings1.Name = "CtlStationSettings1"
        Me.CtlStationSettings1.RetrieveDisplayType = IMMSEnums.RetrieveStationSSGDisplayType_e.Station
        Me.CtlStationSettings1.RetrieveMode = False
        Me.CtlStationSettings1.Size = New System.Drawing.Size(192, 112)
        Me.CtlStationSettings1.TabIndex = 0
        '
        'pnlProgramHeader
        '
        Me.pnlProgramHeader.BackColor = System.Drawing.SystemColors.Control
        Me.pnlProgramHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProgramHeader.Controls.Add(Me.CtlRetrievedProgramHeaders1)
        Me.pnlProgramHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProgramHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlProgramHeader.Name = "pnlProgramHeader"
        Me.pnlProgramHeader.Size = New System.Drawing.Size(786, 695)
        Me.pnlProgramHeader.TabIndex = 8
        '
        'CtlRetrievedProgramHeaders1
        '
        Me.CtlRetrievedProgramHeaders1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlRetrievedProgramHeaders1.LastProgramIndex = 0
        Me.CtlRetrievedProgramHeaders1.Location = New System.Drawing.Point(0, 0)
        Me.CtlRetrievedProgramHeaders1.Name = "CtlRetrievedProgramHeaders1"
        Me.CtlRetrievedProgramHeaders1.SelectedController = Nothing
        Me.CtlRetrievedProgramHeaders1.Size = New System.Drawing.Size(784, 693)
        Me.CtlRetrievedProgramHeaders1.TabIndex = 0
        '
        'pnlSSGParameters
        '
        Me.pnlSSGParameters.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSSGParameters.Location = New System.Drawing.Point(272, 8)
        Me.pnlSSGParameters.Name = "pnlSSGParameters"
        Me.pnlSSGParameters.Size = New System.Drawing.Size(80, 64)
        Me.pnlSSGParameters.TabIndex = 3
        '
        'lblViewedObject
        '
        Me.lblViewedObject.BackColor = System.Drawing.Color.SlateGray
        Me.lblViewedObject.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblViewedObject.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblViewedObject.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViewedObject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblViewedObject.Location = New System.Drawing.Point(0, 0)
        Me.lblViewedObject.Name = "lblViewedObject"
        Me.lblViewedObject.Size = New System.Drawing.Size(786, 21)
        Me.lblViewedObject.TabIndex = 21
        Me.lblViewedObject.Text = GenericCommManager.I18n.GetString("CTLR_SELECTE_1626")
        Me.lblViewedObject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlControllerProperties
        '
        Me.pnlControllerProperties.Controls.Add(Me.SplitContainer1)
        Me.pnlControllerProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlControllerProperties.Location = New System.Drawing.Point(3, 28)
        Me.pnlControllerProperties.Name = "pnlControllerProperties"
        Me.pnlControllerProperties.Size = New System.Drawing.Size(226, 851)
        Me.pnlControllerProperties.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = False
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.CtlLeftTreeview1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.CtlControllerGlobals1)
        Me.SplitContainer1.Size = New System.Drawing.Size(226, 851)
        Me.SplitContainer1.SplitterDistance = 600
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 30
        Me.SplitContainer1.TabStop = False
        '
        'CtlLeftTreeview1
        '
        Me.CtlLeftTreeview1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlLeftTreeview1.HomeMode = True
        Me.CtlLeftTreeview1.IMMSSelected = Nothing
        Me.CtlLeftTreeview1.Location = New System.Drawing.Point(0, 0)
        Me.CtlLeftTreeview1.Name = "CtlLeftTreeview1"
        Me.CtlLeftTreeview1.RetrievedControllers = CType(resources.GetObject("CtlLeftTreeview1.RetrievedControllers"), System.Collections.Generic.List(Of IMSCore.CoreFramework.ACCController))
        Me.CtlLeftTreeview1.RetrievedControllersMode = False
        Me.CtlLeftTreeview1.RetrieveMode = False
        Me.CtlLeftTreeview1.Size = New System.Drawing.Size(226, 320)
        Me.CtlLeftTreeview1.System_IMMS = Nothing
        Me.CtlLeftTreeview1.TabIndex = 22
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter4.Enabled = False
        Me.Splitter4.Location = New System.Drawing.Point(0, 21)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(226, 4)
        Me.Splitter4.TabIndex = 30
        Me.Splitter4.TabStop = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.SlateGray
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(226, 21)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = GenericCommManager.I18n.GetString("CTLR_RETRIEV_1627")
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CtlControllerGlobals1
        '
        Me.CtlControllerGlobals1.Controller = Nothing
        Me.CtlControllerGlobals1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlControllerGlobals1.Loaded = False
        Me.CtlControllerGlobals1.Location = New System.Drawing.Point(0, 0)
        Me.CtlControllerGlobals1.Name = "CtlControllerGlobals1"
        Me.CtlControllerGlobals1.Size = New System.Drawing.Size(226, 345)
        Me.CtlControllerGlobals1.TabIndex = 27
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter5.Enabled = False
        Me.Splitter5.Location = New System.Drawing.Point(0, 908)
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(1032, 4)
        Me.Splitter5.TabIndex = 29
        Me.Splitter5.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.pnlControllerProperties)
        Me.pnlLeft.Controls.Add(Me.Splitter6)
        Me.pnlLeft.Controls.Add(Me.lblSystem)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 26)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlLeft.Size = New System.Drawing.Size(232, 882)
        Me.pnlLeft.TabIndex = 30
        '
        'Splitter6
        '
        Me.Splitter6.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter6.Enabled = False
        Me.Splitter6.Location = New System.Drawing.Point(3, 24)
        Me.Splitter6.Name = "Splitter6"
        Me.Splitter6.Size = New System.Drawing.Size(226, 4)
        Me.Splitter6.TabIndex = 29
        Me.Splitter6.TabStop = False
        '
        'lblSystem
        '
        Me.lblSystem.BackColor = System.Drawing.Color.SlateGray
        Me.lblSystem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSystem.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSystem.Font = New System.Drawing.Font(GenericCommManager.I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), 8.25!, GenericCommManager.I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSystem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSystem.Location = New System.Drawing.Point(3, 3)
        Me.lblSystem.Name = "lblSystem"
        Me.lblSystem.Size = New System.Drawing.Size(226, 21)
        Me.lblSystem.TabIndex = 21
        Me.lblSystem.Text = GenericCommManager.I18n.GetString("CTLR_SYTEM_1628")
        Me.lblSystem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.pnlControllerInfo)
        Me.pnlRight.Controls.Add(Me.Splitter2)
        Me.pnlRight.Controls.Add(Me.pnlTopRight)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(232, 26)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlRight.Size = New System.Drawing.Size(800, 882)
        Me.pnlRight.TabIndex = 32
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Enabled = False
        Me.Splitter2.Location = New System.Drawing.Point(2, 150)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(796, 4)
        Me.Splitter2.TabIndex = 30
        Me.Splitter2.TabStop = False
        '
        'splLeftRight
        '
        Me.splLeftRight.BackColor = System.Drawing.Color.LightSteelBlue
        Me.splLeftRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splLeftRight.Location = New System.Drawing.Point(232, 26)
        Me.splLeftRight.Name = "splLeftRight"
        Me.splLeftRight.Size = New System.Drawing.Size(5, 882)
        Me.splLeftRight.TabIndex = 33
        Me.splLeftRight.TabStop = False
        '
        'ctlRetrievedControllerInfo
        '
        Me.Controls.Add(Me.splLeftRight)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.Splitter5)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.lblSelectedObjectHeader)
        Me.Name = "ctlRetrievedControllerInfo"
        Me.Size = New System.Drawing.Size(1032, 952)
        Me.pnlTopRight.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlGlobals.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottomRight.ResumeLayout(False)
        Me.pnlBottomLeft.ResumeLayout(False)
        CType(Me.pbxNormalMode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxRetrieveMode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlControllerInfo.ResumeLayout(False)
        Me.pnlPropertyDisplayContainer.ResumeLayout(False)
        Me.pnlDisplayArea.ResumeLayout(False)
        Me.pnlPMVOperation.ResumeLayout(False)
        Me.pnlCustomManuals.ResumeLayout(False)
        Me.pnlEmptyController.ResumeLayout(False)
        Me.pnlProgramNames.ResumeLayout(False)
        Me.pnlProgramNameValues.ResumeLayout(False)
        Me.pnlProgramNamesEmpty.ResumeLayout(False)
        Me.pnlProgNamesCol2.ResumeLayout(False)
        Me.pnlProgNamesCol2.PerformLayout()
        Me.pnlProgramNamesCol1.ResumeLayout(False)
        Me.pnlContactInfo.ResumeLayout(False)
        Me.pnlContactInfoContainer.ResumeLayout(False)
        Me.pnlCIEmpty.ResumeLayout(False)
        Me.pnlCIMiddle.ResumeLayout(False)
        Me.pnlCIMiddle.PerformLayout()
        Me.pnlCILeft.ResumeLayout(False)
        Me.pnlFlowAndClickSensors.ResumeLayout(False)
        Me.pnlRuntimes.ResumeLayout(False)
        Me.pnlStationParameters.ResumeLayout(False)
        Me.pnlProgramHeader.ResumeLayout(False)
        Me.pnlControllerProperties.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnPerformRetrieve As System.Windows.Forms.Button
    Friend WithEvents pnlBottomLeft As ctlFlickerFreePanel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents pnlBottomRight As ctlFlickerFreePanel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlHeader As ctlFlickerFreePanel
    Friend WithEvents pnlGlobals As ctlFlickerFreePanel
    Friend WithEvents lblGlobals As System.Windows.Forms.Label
    Friend WithEvents CtlProgramHeader1 As ctlProgramHeader
    Friend WithEvents pnlOtherGlobals As ctlFlickerFreePanel
    Friend WithEvents CtlStationSettings1 As ctlStationSettings
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents pbxNormalMode As System.Windows.Forms.PictureBox
    Public WithEvents pbxRetrieveMode As System.Windows.Forms.PictureBox
    Friend WithEvents btnToggleView As System.Windows.Forms.Button
    Friend WithEvents lblSelectedObjectHeader As System.Windows.Forms.Label
    Friend WithEvents pnlProgramNameValues As ctlFlickerFreePanel
    Friend WithEvents pnlProgramNamesCol1 As ctlFlickerFreePanel
    Friend WithEvents pnlProgNamesCol2 As ctlFlickerFreePanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblProgramName1 As System.Windows.Forms.Label
    Friend WithEvents lblProgramName2 As System.Windows.Forms.Label
    Friend WithEvents lblProgramName3 As System.Windows.Forms.Label
    Friend WithEvents lblProgramName4 As System.Windows.Forms.Label
    Friend WithEvents lblProgramName5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtProgName1 As System.Windows.Forms.TextBox
    Friend WithEvents txtProgName2 As System.Windows.Forms.TextBox
    Friend WithEvents txtProgName3 As System.Windows.Forms.TextBox
    Friend WithEvents txtProgName4 As System.Windows.Forms.TextBox
    Friend WithEvents txtProgName5 As System.Windows.Forms.TextBox
    Friend WithEvents lblProgramName6 As System.Windows.Forms.Label
    Friend WithEvents txtProgName6 As System.Windows.Forms.TextBox
    Friend WithEvents CtlACCSensor1 As ctlACCSensor
    Friend WithEvents pnlFlowAndClickSensors As ctlFlickerFreePanel
    Friend WithEvents CtlPMVSettings1 As ctlPMVSettings
    Friend WithEvents CtlRuntimes1 As ctlRuntimes
    Friend WithEvents CtlcustomManuals1 As ctlcustomManualRules
    Friend WithEvents pnlRuntimes As ctlFlickerFreePanel
    Friend WithEvents pnlContactInfoContainer As ctlFlickerFreePanel
    Friend WithEvents pnlCILeft As ctlFlickerFreePanel
    Friend WithEvents lblLine4 As System.Windows.Forms.Label
    Friend WithEvents lblLine3 As System.Windows.Forms.Label
    Friend WithEvents lblLine2 As System.Windows.Forms.Label
    Friend WithEvents lblLine1 As System.Windows.Forms.Label
    Friend WithEvents lblLinesHeader As System.Windows.Forms.Label
    Friend WithEvents pnlCIMiddle As ctlFlickerFreePanel
    Friend WithEvents txtContactInfo4 As System.Windows.Forms.TextBox
    Friend WithEvents txtContactInfo3 As System.Windows.Forms.TextBox
    Friend WithEvents txtContactInfo2 As System.Windows.Forms.TextBox
    Friend WithEvents txtContactInfo1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlCIEmpty As ctlFlickerFreePanel
    Friend WithEvents lblCIEmpty4 As System.Windows.Forms.Label
    Friend WithEvents lblCIEmpty3 As System.Windows.Forms.Label
    Friend WithEvents lblCIEmpty2 As System.Windows.Forms.Label
    Friend WithEvents lblCIEmpty1 As System.Windows.Forms.Label
    Friend WithEvents lblCIEmptyHeader As System.Windows.Forms.Label
    Friend WithEvents pnlProgramNamesEmpty As ctlFlickerFreePanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents pnlEmptyController As ctlFlickerFreePanel
    Friend WithEvents CtlNoDataToDisplay1 As ctlNoDataToDisplay
    Friend WithEvents pnlTopRight As ctlFlickerFreePanel
    Friend WithEvents pnlLeft As ctlFlickerFreePanel
    Friend WithEvents lblSystem As System.Windows.Forms.Label
    Friend WithEvents CtlLeftTreeview1 As ctlLeftTreeview
    Friend WithEvents Splitter6 As System.Windows.Forms.Splitter
    Friend WithEvents pnlRight As ctlFlickerFreePanel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents splLeftRight As System.Windows.Forms.Splitter
    Friend WithEvents lblCurrentView As System.Windows.Forms.Label
    Friend WithEvents lblCurrentViewValue As System.Windows.Forms.Label
End Class
