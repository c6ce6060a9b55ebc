<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlExplorerBarMapGroup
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
        Dim UltraGroupBox4_ContentAreaAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlExplorerBarMapGroup))
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarGroup4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraExplorerBarGroup5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.UltraGroupBox4 = New RenvaVio.UltraGroupBoxCustom
        Me.CtlMapPropertiesVert1 = New RenvaVio.ctlMapPropertiesVert
        Me.UltraExplorerBarContainerControl4 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.CtlLayers1 = New RenvaVio.ctlLayers
        Me.UltraExplorerBarContainerControl3 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.UltraGroupBox3 = New RenvaVio.UltraGroupBoxCustom
        Me.CtlMapLinker1 = New RenvaVio.ctlMapLinker
        Me.UltraExplorerBarContainerControl5 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.grpBoxDefaultBlockSize = New System.Windows.Forms.GroupBox
        Me.pnlChangeSymbol = New System.Windows.Forms.Panel
        Me.btnChangeSymbol = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.btnMakeDefaultSize = New System.Windows.Forms.Button
        Me.CtlDrawingToolbar1 = New Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlDrawingToolbar
        Me.UltraExplorerBarContainerControl2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.UltraGroupBox1 = New RenvaVio.UltraGroupBoxCustom
        Me.chkLayers = New System.Windows.Forms.CheckBox
        Me.chkGraphicProperties = New System.Windows.Forms.CheckBox
        Me.chkDrawing = New System.Windows.Forms.CheckBox
        Me.chkLinkStatus = New System.Windows.Forms.CheckBox
        Me.UltraExplorerBar1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.ctlExplorerBarMapGroup_Fill_Panel = New System.Windows.Forms.Panel
        Me.imgListDrawing = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraExplorerBarContainerControl1.SuspendLayout()
        CType(Me.UltraGroupBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox4.SuspendLayout()
        Me.UltraExplorerBarContainerControl4.SuspendLayout()
        Me.UltraExplorerBarContainerControl3.SuspendLayout()
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox3.SuspendLayout()
        Me.UltraExplorerBarContainerControl5.SuspendLayout()
        Me.grpBoxDefaultBlockSize.SuspendLayout()
        Me.pnlChangeSymbol.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBarContainerControl2.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar1.SuspendLayout()
        Me.ctlExplorerBarMapGroup_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraGroupBox4)
        Me.UltraExplorerBarContainerControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(181, 364)
        Me.UltraExplorerBarContainerControl1.TabIndex = 0
        Me.UltraExplorerBarContainerControl1.Visible = False
        '
        'UltraGroupBox4
        '
        UltraGroupBox4_ContentAreaAppearance.BackColor = System.Drawing.Color.WhiteSmoke
        UltraGroupBox4_ContentAreaAppearance.BackColor2 = System.Drawing.Color.LightSlateGray
        UltraGroupBox4_ContentAreaAppearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        UltraGroupBox4_ContentAreaAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox4.ContentAreaAppearance = UltraGroupBox4_ContentAreaAppearance
        Me.UltraGroupBox4.Controls.Add(Me.CtlMapPropertiesVert1)
        Me.UltraGroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox4.Name = "UltraGroupBox4"
        Me.UltraGroupBox4.Size = New System.Drawing.Size(181, 364)
        Me.UltraGroupBox4.TabIndex = 5
        Me.UltraGroupBox4.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'CtlMapPropertiesVert1
        '
        Me.CtlMapPropertiesVert1.BackColor = System.Drawing.Color.Transparent
        Me.CtlMapPropertiesVert1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlMapPropertiesVert1.Location = New System.Drawing.Point(3, 0)
        Me.CtlMapPropertiesVert1.Name = "CtlMapPropertiesVert1"
        Me.CtlMapPropertiesVert1.Size = New System.Drawing.Size(175, 361)
        Me.CtlMapPropertiesVert1.SystemReference = Nothing
        Me.CtlMapPropertiesVert1.TabIndex = 0
        '
        'UltraExplorerBarContainerControl4
        '
        Me.UltraExplorerBarContainerControl4.Controls.Add(Me.CtlLayers1)
        Me.UltraExplorerBarContainerControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExplorerBarContainerControl4.Name = "UltraExplorerBarContainerControl4"
        Me.UltraExplorerBarContainerControl4.Size = New System.Drawing.Size(170, 150)
        Me.UltraExplorerBarContainerControl4.TabIndex = 3
        Me.UltraExplorerBarContainerControl4.Visible = False
        '
        'CtlLayers1
        '
        Me.CtlLayers1.Database = Nothing
        Me.CtlLayers1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlLayers1.Location = New System.Drawing.Point(0, 0)
        Me.CtlLayers1.Name = "CtlLayers1"
        Me.CtlLayers1.Size = New System.Drawing.Size(170, 150)
        Me.CtlLayers1.SystemReference = Nothing
        Me.CtlLayers1.TabIndex = 0
        '
        'UltraExplorerBarContainerControl3
        '
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.UltraGroupBox3)
        Me.UltraExplorerBarContainerControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExplorerBarContainerControl3.Name = "UltraExplorerBarContainerControl3"
        Me.UltraExplorerBarContainerControl3.Size = New System.Drawing.Size(181, 364)
        Me.UltraExplorerBarContainerControl3.TabIndex = 2
        Me.UltraExplorerBarContainerControl3.Visible = False
        '
        'UltraGroupBox3
        '
        Appearance11.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance11.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance11.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox3.ContentAreaAppearance = Appearance11
        Me.UltraGroupBox3.Controls.Add(Me.CtlMapLinker1)
        Me.UltraGroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox3.Name = "UltraGroupBox3"
        Me.UltraGroupBox3.Size = New System.Drawing.Size(181, 364)
        Me.UltraGroupBox3.TabIndex = 5
        Me.UltraGroupBox3.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'CtlMapLinker1
        '
        Me.CtlMapLinker1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlMapLinker1.Location = New System.Drawing.Point(3, 0)
        Me.CtlMapLinker1.Name = "CtlMapLinker1"
        Me.CtlMapLinker1.Size = New System.Drawing.Size(175, 361)
        Me.CtlMapLinker1.SystemReference = Nothing
        Me.CtlMapLinker1.TabIndex = 0
        '
        'UltraExplorerBarContainerControl5
        '
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.grpBoxDefaultBlockSize)
        Me.UltraExplorerBarContainerControl5.Controls.Add(Me.CtlDrawingToolbar1)
        Me.UltraExplorerBarContainerControl5.Location = New System.Drawing.Point(9, 97)
        Me.UltraExplorerBarContainerControl5.Name = "UltraExplorerBarContainerControl5"
        Me.UltraExplorerBarContainerControl5.Size = New System.Drawing.Size(181, 364)
        Me.UltraExplorerBarContainerControl5.TabIndex = 4
        '
        'grpBoxDefaultBlockSize
        '
        Me.grpBoxDefaultBlockSize.BackColor = System.Drawing.Color.Transparent
        Me.grpBoxDefaultBlockSize.Controls.Add(Me.pnlChangeSymbol)
        Me.grpBoxDefaultBlockSize.Controls.Add(Me.btnMakeDefaultSize)
        Me.grpBoxDefaultBlockSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpBoxDefaultBlockSize.Location = New System.Drawing.Point(0, 33)
        Me.grpBoxDefaultBlockSize.Name = "grpBoxDefaultBlockSize"
        Me.grpBoxDefaultBlockSize.Size = New System.Drawing.Size(181, 70)
        Me.grpBoxDefaultBlockSize.TabIndex = 6
        Me.grpBoxDefaultBlockSize.TabStop = False
        '
        'pnlChangeSymbol
        '
        Me.pnlChangeSymbol.Controls.Add(Me.btnChangeSymbol)
        Me.pnlChangeSymbol.Controls.Add(Me.PictureBox1)
        Me.pnlChangeSymbol.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlChangeSymbol.Location = New System.Drawing.Point(3, 38)
        Me.pnlChangeSymbol.Name = "pnlChangeSymbol"
        Me.pnlChangeSymbol.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlChangeSymbol.Size = New System.Drawing.Size(175, 28)
        Me.pnlChangeSymbol.TabIndex = 11
        '
        'btnChangeSymbol
        '
        Me.btnChangeSymbol.BackColor = System.Drawing.Color.Gainsboro
        Me.btnChangeSymbol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnChangeSymbol.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnChangeSymbol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChangeSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChangeSymbol.Location = New System.Drawing.Point(3, 3)
        Me.btnChangeSymbol.Name = "btnChangeSymbol"
        Me.btnChangeSymbol.Size = New System.Drawing.Size(143, 22)
        Me.btnChangeSymbol.TabIndex = 10
        Me.btnChangeSymbol.Text = "Change Symbol"
        Me.btnChangeSymbol.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Right
        Me.PictureBox1.Location = New System.Drawing.Point(146, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(26, 22)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'btnMakeDefaultSize
        '
        Me.btnMakeDefaultSize.BackColor = System.Drawing.Color.Gainsboro
        Me.btnMakeDefaultSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnMakeDefaultSize.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnMakeDefaultSize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMakeDefaultSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMakeDefaultSize.Location = New System.Drawing.Point(3, 16)
        Me.btnMakeDefaultSize.Name = "btnMakeDefaultSize"
        Me.btnMakeDefaultSize.Size = New System.Drawing.Size(175, 22)
        Me.btnMakeDefaultSize.TabIndex = 5
        Me.btnMakeDefaultSize.Text = "Use selected size"
        Me.btnMakeDefaultSize.UseVisualStyleBackColor = False
        '
        'CtlDrawingToolbar1
        '
        Me.CtlDrawingToolbar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CtlDrawingToolbar1.ButtonSize = New System.Drawing.Size(26, 26)
        Me.CtlDrawingToolbar1.ClientDB = Nothing
        Me.CtlDrawingToolbar1.DropDownArrows = True
        Me.CtlDrawingToolbar1.Location = New System.Drawing.Point(0, 0)
        Me.CtlDrawingToolbar1.MapObjectButtonTagsDict = CType(resources.GetObject("CtlDrawingToolbar1.MapObjectButtonTagsDict"), System.Collections.ArrayList)
        Me.CtlDrawingToolbar1.Name = "CtlDrawingToolbar1"
        Me.CtlDrawingToolbar1.ShowToolTips = True
        Me.CtlDrawingToolbar1.Size = New System.Drawing.Size(181, 33)
        Me.CtlDrawingToolbar1.TabIndex = 4
        '
        'UltraExplorerBarContainerControl2
        '
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.UltraGroupBox1)
        Me.UltraExplorerBarContainerControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExplorerBarContainerControl2.Name = "UltraExplorerBarContainerControl2"
        Me.UltraExplorerBarContainerControl2.Size = New System.Drawing.Size(181, 369)
        Me.UltraExplorerBarContainerControl2.TabIndex = 1
        Me.UltraExplorerBarContainerControl2.Visible = False
        '
        'UltraGroupBox1
        '
        Appearance10.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance10.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraGroupBox1.ContentAreaAppearance = Appearance10
        Me.UltraGroupBox1.Controls.Add(Me.chkLayers)
        Me.UltraGroupBox1.Controls.Add(Me.chkGraphicProperties)
        Me.UltraGroupBox1.Controls.Add(Me.chkDrawing)
        Me.UltraGroupBox1.Controls.Add(Me.chkLinkStatus)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(181, 369)
        Me.UltraGroupBox1.TabIndex = 4
        Me.UltraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'chkLayers
        '
        Me.chkLayers.AutoSize = True
        Me.chkLayers.BackColor = System.Drawing.Color.Transparent
        Me.chkLayers.Location = New System.Drawing.Point(6, 59)
        Me.chkLayers.Name = "chkLayers"
        Me.chkLayers.Size = New System.Drawing.Size(57, 17)
        Me.chkLayers.TabIndex = 3
        Me.chkLayers.Text = "Layers"
        Me.chkLayers.UseVisualStyleBackColor = False
        '
        'chkGraphicProperties
        '
        Me.chkGraphicProperties.AutoSize = True
        Me.chkGraphicProperties.BackColor = System.Drawing.Color.Transparent
        Me.chkGraphicProperties.Location = New System.Drawing.Point(6, 13)
        Me.chkGraphicProperties.Name = "chkGraphicProperties"
        Me.chkGraphicProperties.Size = New System.Drawing.Size(113, 17)
        Me.chkGraphicProperties.TabIndex = 1
        Me.chkGraphicProperties.Text = "Graphic Properties"
        Me.chkGraphicProperties.UseVisualStyleBackColor = False
        '
        'chkDrawing
        '
        Me.chkDrawing.AutoSize = True
        Me.chkDrawing.BackColor = System.Drawing.Color.Transparent
        Me.chkDrawing.Location = New System.Drawing.Point(6, 82)
        Me.chkDrawing.Name = "chkDrawing"
        Me.chkDrawing.Size = New System.Drawing.Size(65, 17)
        Me.chkDrawing.TabIndex = 0
        Me.chkDrawing.Text = "Drawing"
        Me.chkDrawing.UseVisualStyleBackColor = False
        Me.chkDrawing.Visible = False
        '
        'chkLinkStatus
        '
        Me.chkLinkStatus.AutoSize = True
        Me.chkLinkStatus.BackColor = System.Drawing.Color.Transparent
        Me.chkLinkStatus.Location = New System.Drawing.Point(6, 36)
        Me.chkLinkStatus.Name = "chkLinkStatus"
        Me.chkLinkStatus.Size = New System.Drawing.Size(79, 17)
        Me.chkLinkStatus.TabIndex = 2
        Me.chkLinkStatus.Text = "Link Status"
        Me.chkLinkStatus.UseVisualStyleBackColor = False
        '
        'UltraExplorerBar1
        '
        Me.UltraExplorerBar1.AnimationSpeed = Infragistics.Win.UltraWinExplorerBar.AnimationSpeed.Normal
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl2)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl3)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl4)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl5)
        Me.UltraExplorerBar1.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup1.Container = Me.UltraExplorerBarContainerControl1
        UltraExplorerBarGroup1.Key = "NewLoadMap"
        UltraExplorerBarGroup1.Settings.ContainerHeight = 85
        UltraExplorerBarGroup1.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        UltraExplorerBarGroup1.Text = "New/Load Map"
        UltraExplorerBarGroup2.Container = Me.UltraExplorerBarContainerControl4
        UltraExplorerBarGroup2.Key = "Layers"
        UltraExplorerBarGroup2.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        UltraExplorerBarGroup2.Text = "Layers"
        UltraExplorerBarGroup2.Visible = False
        UltraExplorerBarGroup3.Container = Me.UltraExplorerBarContainerControl3
        UltraExplorerBarGroup3.Key = "Links"
        UltraExplorerBarGroup3.Settings.ContainerHeight = 189
        UltraExplorerBarGroup3.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        UltraExplorerBarGroup3.Text = "Links"
        UltraExplorerBarGroup4.Container = Me.UltraExplorerBarContainerControl5
        UltraExplorerBarGroup4.Key = "Drawing"
        Appearance1.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance1.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance1.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraExplorerBarGroup4.Settings.AppearancesSmall.Appearance = Appearance1
        UltraExplorerBarGroup4.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        UltraExplorerBarGroup4.Text = "Drawing"
        UltraExplorerBarGroup4.Visible = False
        UltraExplorerBarGroup5.Container = Me.UltraExplorerBarContainerControl2
        UltraExplorerBarGroup5.Expanded = False
        UltraExplorerBarGroup5.Key = "Toolbars"
        UltraExplorerBarGroup5.Settings.ContainerHeight = 100
        UltraExplorerBarGroup5.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        UltraExplorerBarGroup5.Text = "Toolbars"
        Me.UltraExplorerBar1.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1, UltraExplorerBarGroup2, UltraExplorerBarGroup3, UltraExplorerBarGroup4, UltraExplorerBarGroup5})
        Me.UltraExplorerBar1.GroupSettings.AllowDrag = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar1.GroupSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar1.GroupSettings.AllowItemDrop = Infragistics.Win.DefaultableBoolean.[False]
        Appearance16.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance16.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance16.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraExplorerBar1.GroupSettings.AppearancesSmall.ActiveHeaderAppearance = Appearance16
        Appearance14.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance14.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance14.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraExplorerBar1.GroupSettings.AppearancesSmall.HeaderAppearance = Appearance14
        Appearance13.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance13.BackColor2 = System.Drawing.Color.LightSteelBlue
        Appearance13.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance13.FontData.SizeInPoints = 10.0!
        Me.UltraExplorerBar1.GroupSettings.AppearancesSmall.NavigationPaneHeaderAppearance = Appearance13
        Appearance15.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance15.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance15.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance15.BorderColor = System.Drawing.Color.DarkSlateGray
        Appearance15.FontData.ItalicAsString = "False"
        Appearance15.ForeColor = System.Drawing.Color.MediumBlue
        Me.UltraExplorerBar1.GroupSettings.AppearancesSmall.SelectedHeaderAppearance = Appearance15
        Me.UltraExplorerBar1.GroupSettings.HeaderVisible = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraExplorerBar1.GroupSettings.NavigationAllowHide = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar1.GroupSettings.NavigationPaneCollapsedGroupAreaText = ""
        Me.UltraExplorerBar1.GroupSpacing = 3
        Me.UltraExplorerBar1.ItemSettings.AllowDragCopy = Infragistics.Win.UltraWinExplorerBar.ItemDragStyle.Allow
        Me.UltraExplorerBar1.ItemSettings.AllowDragMove = Infragistics.Win.UltraWinExplorerBar.ItemDragStyle.Allow
        Me.UltraExplorerBar1.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar1.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar1.Margins.Bottom = 3
        Me.UltraExplorerBar1.Margins.Left = 3
        Me.UltraExplorerBar1.Margins.Right = 3
        Me.UltraExplorerBar1.Margins.Top = 3
        Me.UltraExplorerBar1.Name = "UltraExplorerBar1"
        Me.UltraExplorerBar1.NavigationAllowGroupReorder = False
        Me.UltraExplorerBar1.NavigationCurrentGroupAreaMinHeight = 150
        Appearance12.BackColor = System.Drawing.Color.Gainsboro
        Appearance12.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(156, Byte), Integer))
        Appearance12.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance12.FontData.SizeInPoints = 5.0!
        Me.UltraExplorerBar1.NavigationOverflowButtonAreaAppearance = Appearance12
        Appearance2.AlphaLevel = CType(150, Short)
        Appearance2.BorderColor = System.Drawing.Color.SlateGray
        Me.UltraExplorerBar1.NavigationSplitterAppearance = Appearance2
        Me.UltraExplorerBar1.ShowDefaultContextMenu = False
        Me.UltraExplorerBar1.Size = New System.Drawing.Size(199, 492)
        Me.UltraExplorerBar1.Style = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarStyle.ExplorerBar
        Me.UltraExplorerBar1.TabIndex = 0
        Me.UltraExplorerBar1.UseFlatMode = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraExplorerBar1.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.Outlook2003
        '
        'ctlExplorerBarMapGroup_Fill_Panel
        '
        Me.ctlExplorerBarMapGroup_Fill_Panel.Controls.Add(Me.UltraExplorerBar1)
        Me.ctlExplorerBarMapGroup_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ctlExplorerBarMapGroup_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlExplorerBarMapGroup_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.ctlExplorerBarMapGroup_Fill_Panel.Name = "ctlExplorerBarMapGroup_Fill_Panel"
        Me.ctlExplorerBarMapGroup_Fill_Panel.Size = New System.Drawing.Size(199, 492)
        Me.ctlExplorerBarMapGroup_Fill_Panel.TabIndex = 0
        '
        'imgListDrawing
        '
        Me.imgListDrawing.ImageStream = CType(resources.GetObject("imgListDrawing.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListDrawing.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListDrawing.Images.SetKeyName(0, "Control Zones.ico")
        Me.imgListDrawing.Images.SetKeyName(1, "Pipes.ico")
        Me.imgListDrawing.Images.SetKeyName(2, "Primitives.ico")
        Me.imgListDrawing.Images.SetKeyName(3, "[All Map Objects].ico")
        '
        'ctlExplorerBarMapGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ctlExplorerBarMapGroup_Fill_Panel)
        Me.Name = "ctlExplorerBarMapGroup"
        Me.Size = New System.Drawing.Size(199, 492)
        Me.UltraExplorerBarContainerControl1.ResumeLayout(False)
        CType(Me.UltraGroupBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox4.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl4.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl3.ResumeLayout(False)
        CType(Me.UltraGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox3.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl5.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl5.PerformLayout()
        Me.grpBoxDefaultBlockSize.ResumeLayout(False)
        Me.pnlChangeSymbol.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBarContainerControl2.ResumeLayout(False)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBar1.ResumeLayout(False)
        Me.ctlExplorerBarMapGroup_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraExplorerBar1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents CtlMapPropertiesVert1 As RenvaVio.ctlMapPropertiesVert
    Friend WithEvents chkGraphicProperties As System.Windows.Forms.CheckBox
    Friend WithEvents chkDrawing As System.Windows.Forms.CheckBox
    Friend WithEvents UltraExplorerBarContainerControl3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraGroupBox1 As UltraGroupBoxCustom
    Friend WithEvents UltraGroupBox3 As UltraGroupBoxCustom
    Friend WithEvents UltraGroupBox4 As UltraGroupBoxCustom
    Friend WithEvents chkLinkStatus As CheckBox
    Friend WithEvents UltraExplorerBarContainerControl4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents CtlLayers1 As RenvaVio.ctlLayers
    Friend WithEvents chkLayers As CheckBox
    Friend WithEvents CtlMapLinker1 As RenvaVio.ctlMapLinker
    Friend WithEvents UltraExplorerBarContainerControl5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents CtlDrawingToolbar1 As Fenlazo.Surveyor.SurveyorGraphics.MapToolbars.ctlDrawingToolbar
    Friend WithEvents ctlExplorerBarMapGroup_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents imgListDrawing As System.Windows.Forms.ImageList
    Friend WithEvents btnMakeDefaultSize As System.Windows.Forms.Button
    Friend WithEvents grpBoxDefaultBlockSize As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnChangeSymbol As System.Windows.Forms.Button
    Friend WithEvents pnlChangeSymbol As System.Windows.Forms.Panel

End Class
