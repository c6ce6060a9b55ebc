<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlRetrieveContainer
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
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.CtlProgramming1 = New RenvaVio.ctlProgramming
        Me.CtlRuntimes1 = New RenvaVio.ctlRuntimes
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.CtlACCNonWaterWindows1 = New RenvaVio.ctlACCNonWaterWindows
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.CtlControllerSettings1 = New RenvaVio.ctlControllerSettings
        Me.CtlACCSensor1 = New RenvaVio.ctlACCSensor
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.CtlStationSettings1 = New RenvaVio.ctlStationSettings
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.CtlNoDataToDisplay1 = New RenvaVio.ctlNoDataToDisplay
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.CtlProgramming1)
        Me.UltraTabPageControl2.Controls.Add(Me.CtlRuntimes1)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(2, 24)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(851, 646)
        '
        'CtlProgramming1
        '
        Me.CtlProgramming1.Controller = Nothing
        Me.CtlProgramming1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlProgramming1.Location = New System.Drawing.Point(0, 0)
        Me.CtlProgramming1.Name = "CtlProgramming1"
        Me.CtlProgramming1.Size = New System.Drawing.Size(851, 646)
        Me.CtlProgramming1.SlotWidth = 91
        Me.CtlProgramming1.TabIndex = 4
        '
        'CtlRuntimes1
        '
        Me.CtlRuntimes1.Controller = Nothing
        Me.CtlRuntimes1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlRuntimes1.Location = New System.Drawing.Point(0, 0)
        Me.CtlRuntimes1.Name = "CtlRuntimes1"
        Me.CtlRuntimes1.ShowCycleAndSoak = True
        Me.CtlRuntimes1.Size = New System.Drawing.Size(851, 646)
        Me.CtlRuntimes1.TabIndex = 3
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.CtlACCNonWaterWindows1)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(851, 646)
        '
        'CtlACCNonWaterWindows1
        '
        Me.CtlACCNonWaterWindows1.Controller = Nothing
        Me.CtlACCNonWaterWindows1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlACCNonWaterWindows1.Location = New System.Drawing.Point(0, 0)
        Me.CtlACCNonWaterWindows1.Name = "CtlACCNonWaterWindows1"
        Me.CtlACCNonWaterWindows1.Padding = New System.Windows.Forms.Padding(1)
        Me.CtlACCNonWaterWindows1.Size = New System.Drawing.Size(851, 646)
        Me.CtlACCNonWaterWindows1.TabIndex = 0
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.SplitContainer1)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(851, 646)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.CtlControllerSettings1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.CtlACCSensor1)
        Me.SplitContainer1.Size = New System.Drawing.Size(851, 646)
        Me.SplitContainer1.SplitterDistance = 100
        Me.SplitContainer1.TabIndex = 1
        '
        'CtlControllerSettings1
        '
        Me.CtlControllerSettings1.BackColor = System.Drawing.SystemColors.Control
        Me.CtlControllerSettings1.CmdTreeNode = Nothing
        Me.CtlControllerSettings1.Controller = Nothing
        Me.CtlControllerSettings1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlControllerSettings1.Location = New System.Drawing.Point(0, 0)
        Me.CtlControllerSettings1.Name = "CtlControllerSettings1"
        Me.CtlControllerSettings1.Size = New System.Drawing.Size(100, 646)
        Me.CtlControllerSettings1.TabIndex = 0
        '
        'CtlACCSensor1
        '
        Me.CtlACCSensor1.Controller = Nothing
        Me.CtlACCSensor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlACCSensor1.Location = New System.Drawing.Point(0, 0)
        Me.CtlACCSensor1.Name = "CtlACCSensor1"
        Me.CtlACCSensor1.Size = New System.Drawing.Size(747, 646)
        Me.CtlACCSensor1.TabIndex = 0
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.CtlStationSettings1)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(851, 646)
        '
        'CtlStationSettings1
        '
        Me.CtlStationSettings1.Controller = Nothing
        Me.CtlStationSettings1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStationSettings1.Location = New System.Drawing.Point(0, 0)
        Me.CtlStationSettings1.Name = "CtlStationSettings1"
        Me.CtlStationSettings1.RetrieveDisplayType = IMSCore.IMMSEnums.RetrieveStationSSGDisplayType_e.BasicSettings
        Me.CtlStationSettings1.RetrieveMode = False
        Me.CtlStationSettings1.Size = New System.Drawing.Size(851, 646)
        Me.CtlStationSettings1.TabIndex = 0
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl4)
        Me.UltraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(855, 672)
        Me.UltraTabControl1.TabIndex = 0
        UltraTab1.Key = "Scheduling"
        UltraTab1.TabPage = Me.UltraTabPageControl2
        UltraTab1.Text = GenericCommManager.I18n.GetString("CTLR_CONTROL_1601")
        UltraTab2.Key = "NonWaterWindows"
        UltraTab2.TabPage = Me.UltraTabPageControl4
        UltraTab2.Text = GenericCommManager.I18n.GetString("CTLR_CONTROL_1602")
        UltraTab3.Key = "ControllerHardware"
        UltraTab3.TabPage = Me.UltraTabPageControl1
        UltraTab3.Text = GenericCommManager.I18n.GetString("CTLR_CONTROL_1603")
        UltraTab4.Key = "StationSettings"
        UltraTab4.TabPage = Me.UltraTabPageControl3
        UltraTab4.Text = GenericCommManager.I18n.GetString("CTLR_STATION_1604")
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(851, 646)
        '
        'CtlNoDataToDisplay1
        '
        Me.CtlNoDataToDisplay1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CtlNoDataToDisplay1.Location = New System.Drawing.Point(299, 308)
        Me.CtlNoDataToDisplay1.Name = "CtlNoDataToDisplay1"
        Me.CtlNoDataToDisplay1.Size = New System.Drawing.Size(256, 56)
        Me.CtlNoDataToDisplay1.TabIndex = 2
        Me.CtlNoDataToDisplay1.Visible = False
        '
        'ctlRetrieveContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CtlNoDataToDisplay1)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.Name = "ctlRetrieveContainer"
        Me.Size = New System.Drawing.Size(855, 672)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.UltraTabPageControl3.ResumeLayout(False)
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents CtlControllerSettings1 As RenvaVio.ctlControllerSettings
    Friend WithEvents CtlACCSensor1 As RenvaVio.ctlACCSensor
    Friend WithEvents CtlRuntimes1 As RenvaVio.ctlRuntimes
    Friend WithEvents CtlProgramming1 As RenvaVio.ctlProgramming
    Friend WithEvents CtlNoDataToDisplay1 As RenvaVio.ctlNoDataToDisplay
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents CtlStationSettings1 As RenvaVio.ctlStationSettings
    Friend WithEvents CtlACCNonWaterWindows1 As RenvaVio.ctlACCNonWaterWindows

End Class
