Option Compare Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlExplorerBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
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
        Dim SelectedPropertiesUltraExplorerBarGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim MapUltraExplorerBarGroup As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.btnConfigureHardware = New System.Windows.Forms.Button
        Me.CtlSiteGlobals1 = New RenvaVio.ctlSiteGlobals
        Me.CtlControllerGlobals1 = New RenvaVio.ctlControllerGlobals
        Me.UltraExplorerBarContainerControl2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
        Me.CtlExplorerBarMapGroup1 = New RenvaVio.ctlExplorerBarMapGroup
        Me.UltraExplorerBar1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.UltraExplorerBarContainerControl1.SuspendLayout()
        Me.UltraExplorerBarContainerControl2.SuspendLayout()
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExplorerBar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.btnConfigureHardware)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.CtlSiteGlobals1)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.CtlControllerGlobals1)
        Me.UltraExplorerBarContainerControl1.Location = New System.Drawing.Point(6, 28)
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(525, 482)
        Me.UltraExplorerBarContainerControl1.TabIndex = 0
        '
        'btnConfigureHardware
        '
        Me.btnConfigureHardware.BackColor = System.Drawing.Color.Transparent
        Me.btnConfigureHardware.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnConfigureHardware.FlatAppearance.BorderColor = System.Drawing.Color.LightSlateGray
        Me.btnConfigureHardware.FlatAppearance.BorderSize = 2
        Me.btnConfigureHardware.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.btnConfigureHardware.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnConfigureHardware.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfigureHardware.Location = New System.Drawing.Point(0, 0)
        Me.btnConfigureHardware.Name = "btnConfigureHardware"
        Me.btnConfigureHardware.Size = New System.Drawing.Size(525, 25)
        Me.btnConfigureHardware.TabIndex = 3
        Me.btnConfigureHardware.Text = "Button1"
        Me.btnConfigureHardware.UseVisualStyleBackColor = False
        '
        'CtlSiteGlobals1
        '
        Me.CtlSiteGlobals1.BackColor = System.Drawing.Color.Transparent
        Me.CtlSiteGlobals1.CmdTreeNode = Nothing
        Me.CtlSiteGlobals1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlSiteGlobals1.Location = New System.Drawing.Point(0, 0)
        Me.CtlSiteGlobals1.Name = "CtlSiteGlobals1"
        Me.CtlSiteGlobals1.SiteReference = Nothing
        Me.CtlSiteGlobals1.Size = New System.Drawing.Size(525, 482)
        Me.CtlSiteGlobals1.SystemReference = Nothing
        Me.CtlSiteGlobals1.TabIndex = 0
        '
        'CtlControllerGlobals1
        '
        Me.CtlControllerGlobals1.BackColor = System.Drawing.Color.Transparent
        Me.CtlControllerGlobals1.Controller = Nothing
        Me.CtlControllerGlobals1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlControllerGlobals1.Loaded = False
        Me.CtlControllerGlobals1.Location = New System.Drawing.Point(0, 0)
        Me.CtlControllerGlobals1.Name = "CtlControllerGlobals1"
        Me.CtlControllerGlobals1.Size = New System.Drawing.Size(525, 482)
        Me.CtlControllerGlobals1.SystemReference = Nothing
        Me.CtlControllerGlobals1.TabIndex = 1
        '
        'UltraExplorerBarContainerControl2
        '
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.CtlExplorerBarMapGroup1)
        Me.UltraExplorerBarContainerControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExplorerBarContainerControl2.Name = "UltraExplorerBarContainerControl2"
        Me.UltraExplorerBarContainerControl2.Size = New System.Drawing.Size(525, 482)
        Me.UltraExplorerBarContainerControl2.TabIndex = 1
        Me.UltraExplorerBarContainerControl2.Visible = False
        '
        'CtlExplorerBarMapGroup1
        '
        Me.CtlExplorerBarMapGroup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlExplorerBarMapGroup1.Location = New System.Drawing.Point(0, 0)
        Me.CtlExplorerBarMapGroup1.MapSurface1 = Nothing
        Me.CtlExplorerBarMapGroup1.Name = "CtlExplorerBarMapGroup1"
        Me.CtlExplorerBarMapGroup1.SelectedObject = Nothing
        Me.CtlExplorerBarMapGroup1.Size = New System.Drawing.Size(525, 482)
        Me.CtlExplorerBarMapGroup1.SystemReference = Nothing
        Me.CtlExplorerBarMapGroup1.TabIndex = 0
        '
        'UltraExplorerBar1
        '
        Me.UltraExplorerBar1.AnimationSpeed = Infragistics.Win.UltraWinExplorerBar.AnimationSpeed.Fast
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.UltraExplorerBar1.Controls.Add(Me.UltraExplorerBarContainerControl2)
        Me.UltraExplorerBar1.Dock = System.Windows.Forms.DockStyle.Fill
        SelectedPropertiesUltraExplorerBarGroup.Container = Me.UltraExplorerBarContainerControl1
        SelectedPropertiesUltraExplorerBarGroup.Key = "SelectedProperties"
        SelectedPropertiesUltraExplorerBarGroup.Settings.ContainerHeight = 150
        SelectedPropertiesUltraExplorerBarGroup.Text = "Selected Properties"
        MapUltraExplorerBarGroup.Container = Me.UltraExplorerBarContainerControl2
        MapUltraExplorerBarGroup.Key = "Map"
        MapUltraExplorerBarGroup.Text = "Map Properties"
        Me.UltraExplorerBar1.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {SelectedPropertiesUltraExplorerBarGroup, MapUltraExplorerBarGroup})
        Appearance11.BackColor = System.Drawing.Color.Gainsboro
        Appearance11.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance11.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraExplorerBar1.GroupSettings.AppearancesSmall.Appearance = Appearance11
        Appearance12.BackColor = System.Drawing.Color.Gainsboro
        Appearance12.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraExplorerBar1.GroupSettings.AppearancesSmall.HeaderAppearance = Appearance12
        Appearance13.BackColor = System.Drawing.Color.Gainsboro
        Appearance13.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance13.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance13.ForeColor = System.Drawing.Color.Brown
        Me.UltraExplorerBar1.GroupSettings.AppearancesSmall.SelectedHeaderAppearance = Appearance13
        Me.UltraExplorerBar1.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ExplorerBar
        Me.UltraExplorerBar1.GroupSpacing = 5
        Me.UltraExplorerBar1.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar1.Name = "UltraExplorerBar1"
        Me.UltraExplorerBar1.Size = New System.Drawing.Size(537, 538)
        Me.UltraExplorerBar1.Style = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarStyle.ExplorerBar
        Me.UltraExplorerBar1.TabIndex = 3
        Me.UltraExplorerBar1.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.Office2007
        '
        'ctlExplorerBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UltraExplorerBar1)
        Me.Name = "ctlExplorerBar"
        Me.Size = New System.Drawing.Size(537, 538)
        Me.UltraExplorerBarContainerControl1.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl2.ResumeLayout(False)
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExplorerBar1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CtlControllerGlobals1 As ctlControllerGlobals
    Friend WithEvents CtlSiteGlobals1 As ctlSiteGlobals
    Friend WithEvents CtlExplorerBarMapGroup1 As ctlExplorerBarMapGroup
    Friend WithEvents UltraExplorerBar1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents btnConfigureHardware As System.Windows.Forms.Button

End Class
