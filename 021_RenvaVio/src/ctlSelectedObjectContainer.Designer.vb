Imports Infragistics.Win.Misc
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSelectedObjectContainer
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.CtlControllerGlobals1 = New RenvaVio.ctlControllerGlobals
        Me.CtlSiteGlobals1 = New RenvaVio.ctlSiteGlobals
        Me.UltraExpandableGroupBox1 = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel1 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.ultraEGB_Maps = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.ultraEGB_MapsPanel = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.CtlMapPropertiesVert1 = New RenvaVio.ctlMapPropertiesVert
        CType(Me.UltraExpandableGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraExpandableGroupBox1.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel1.SuspendLayout()
        CType(Me.ultraEGB_Maps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ultraEGB_Maps.SuspendLayout()
        Me.ultraEGB_MapsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CtlControllerGlobals1
        '
        Me.CtlControllerGlobals1.BackColor = System.Drawing.Color.Transparent
        Me.CtlControllerGlobals1.Controller = Nothing
        Me.CtlControllerGlobals1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlControllerGlobals1.Loaded = False
        Me.CtlControllerGlobals1.Location = New System.Drawing.Point(0, 208)
        Me.CtlControllerGlobals1.Name = "CtlControllerGlobals1"
        Me.CtlControllerGlobals1.Size = New System.Drawing.Size(381, 267)
        Me.CtlControllerGlobals1.SystemReference = Nothing
        Me.CtlControllerGlobals1.TabIndex = 0
        Me.CtlControllerGlobals1.Visible = False
        '
        'CtlSiteGlobals1
        '
        Me.CtlSiteGlobals1.BackColor = System.Drawing.Color.Transparent
        Me.CtlSiteGlobals1.CmdTreeNode = Nothing
        Me.CtlSiteGlobals1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CtlSiteGlobals1.Location = New System.Drawing.Point(0, 0)
        Me.CtlSiteGlobals1.Name = "CtlSiteGlobals1"
        Me.CtlSiteGlobals1.SiteReference = Nothing
        Me.CtlSiteGlobals1.Size = New System.Drawing.Size(381, 208)
        Me.CtlSiteGlobals1.SystemReference = Nothing
        Me.CtlSiteGlobals1.TabIndex = 1
        Me.CtlSiteGlobals1.Visible = False
        '
        'UltraExpandableGroupBox1
        '
        Appearance1.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance1.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraExpandableGroupBox1.ContentAreaAppearance = Appearance1
        Me.UltraExpandableGroupBox1.Controls.Add(Me.UltraExpandableGroupBoxPanel1)
        Me.UltraExpandableGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraExpandableGroupBox1.ExpandedSize = New System.Drawing.Size(387, 584)
        Me.UltraExpandableGroupBox1.ExpansionIndicator = Infragistics.Win.Misc.GroupBoxExpansionIndicator.Far
        Appearance2.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance2.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalBump
        Me.UltraExpandableGroupBox1.HeaderAppearance = Appearance2
        Me.UltraExpandableGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UltraExpandableGroupBox1.Name = "UltraExpandableGroupBox1"
        Me.UltraExpandableGroupBox1.Size = New System.Drawing.Size(387, 584)
        Me.UltraExpandableGroupBox1.TabIndex = 3
        Me.UltraExpandableGroupBox1.Text = "Selected"
        Me.UltraExpandableGroupBox1.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraExpandableGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'UltraExpandableGroupBoxPanel1
        '
        Me.UltraExpandableGroupBoxPanel1.Controls.Add(Me.CtlControllerGlobals1)
        Me.UltraExpandableGroupBoxPanel1.Controls.Add(Me.CtlSiteGlobals1)
        Me.UltraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraExpandableGroupBoxPanel1.Location = New System.Drawing.Point(3, 20)
        Me.UltraExpandableGroupBoxPanel1.Name = "UltraExpandableGroupBoxPanel1"
        Me.UltraExpandableGroupBoxPanel1.Size = New System.Drawing.Size(381, 561)
        Me.UltraExpandableGroupBoxPanel1.TabIndex = 0
        '
        'ultraEGB_Maps
        '
        Me.ultraEGB_Maps.Controls.Add(Me.ultraEGB_MapsPanel)
        Me.ultraEGB_Maps.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ultraEGB_Maps.ExpandedSize = New System.Drawing.Size(387, 92)
        Me.ultraEGB_Maps.ExpansionIndicator = Infragistics.Win.Misc.GroupBoxExpansionIndicator.Far
        Appearance3.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance3.BackColor2 = System.Drawing.Color.LightSlateGray
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalBump
        Me.ultraEGB_Maps.HeaderAppearance = Appearance3
        Me.ultraEGB_Maps.Location = New System.Drawing.Point(0, 492)
        Me.ultraEGB_Maps.Name = "ultraEGB_Maps"
        Me.ultraEGB_Maps.Size = New System.Drawing.Size(387, 92)
        Me.ultraEGB_Maps.TabIndex = 4
        Me.ultraEGB_Maps.Text = "Map"
        Me.ultraEGB_Maps.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        Me.ultraEGB_Maps.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003
        '
        'ultraEGB_MapsPanel
        '
        Me.ultraEGB_MapsPanel.Controls.Add(Me.CtlMapPropertiesVert1)
        Me.ultraEGB_MapsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ultraEGB_MapsPanel.Location = New System.Drawing.Point(3, 20)
        Me.ultraEGB_MapsPanel.Name = "ultraEGB_MapsPanel"
        Me.ultraEGB_MapsPanel.Size = New System.Drawing.Size(381, 69)
        Me.ultraEGB_MapsPanel.TabIndex = 0
        '
        'CtlMapPropertiesVert1
        '
        Me.CtlMapPropertiesVert1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlMapPropertiesVert1.Location = New System.Drawing.Point(0, 0)
        Me.CtlMapPropertiesVert1.Name = "CtlMapPropertiesVert1"
        Me.CtlMapPropertiesVert1.Size = New System.Drawing.Size(381, 69)
        Me.CtlMapPropertiesVert1.SystemReference = Nothing
        Me.CtlMapPropertiesVert1.TabIndex = 0
        '
        'ctlSelectedObjectContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ultraEGB_Maps)
        Me.Controls.Add(Me.UltraExpandableGroupBox1)
        Me.Name = "ctlSelectedObjectContainer"
        Me.Size = New System.Drawing.Size(387, 584)
        CType(Me.UltraExpandableGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraExpandableGroupBox1.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel1.ResumeLayout(False)
        CType(Me.ultraEGB_Maps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ultraEGB_Maps.ResumeLayout(False)
        Me.ultraEGB_MapsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CtlControllerGlobals1 As Global.RenvaVio.ctlControllerGlobals
    Friend WithEvents CtlSiteGlobals1 As Global.RenvaVio.ctlSiteGlobals
    Friend WithEvents UltraExpandableGroupBox1 As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents UltraExpandableGroupBoxPanel1 As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Friend WithEvents ultraEGB_Maps As Infragistics.Win.Misc.UltraExpandableGroupBox
    Friend WithEvents ultraEGB_MapsPanel As Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
    Public WithEvents CtlMapPropertiesVert1 As Global.RenvaVio.ctlMapPropertiesVert

End Class
